Imports C1.Win.C1FlexGrid
Imports prileno.vCCAPI.User
Imports prileno.vCCCommonLib.Database
Imports prileno.vCCCommonLib.Factory

Namespace Global.prileno.vCCCommonLib.Helper

    ''' <summary>
    ''' The common look of the module's grids, and the width and visibility of their columns kept
    ''' per user. The layout is stored as "name:width:visible;" per column in UserSetting4 of the
    ''' user setting of the given type (a grid's page ID is passed as that type).
    ''' </summary>
    Public NotInheritable Class FlexGridHelper

        Private Const COLUMN_SEPARATOR As Char = ";"c
        Private Const VALUE_SEPARATOR As Char = ":"c

        Private Sub New()
        End Sub

        Public Shared Sub SetFlexGridStyle(ByVal Grid As C1FlexGrid)
            Grid.ExtendLastCol = True
            Grid.FocusRect = FocusRectEnum.Inset
        End Sub

        ''' <summary>
        ''' Applies the saved layout; returns False when none is saved for the user.
        ''' </summary>
        Public Shared Function CustomizeFlexGridWithProperties(ByVal Grid As C1FlexGrid, ByVal SettingType As UserSettingTypes) As Boolean
            Dim setting As UserSetting = UserSettingsDb.GetUserSettings(vCCUser.GetUserIdentity.FullName, SettingType)
            If setting Is Nothing OrElse Not setting.UserSettingExists OrElse String.IsNullOrEmpty(setting.UserSetting4) Then Return False
            For Each columnLayout As String In setting.UserSetting4.Split(New Char() {COLUMN_SEPARATOR}, StringSplitOptions.RemoveEmptyEntries)
                Dim values() As String = columnLayout.Split(VALUE_SEPARATOR)
                Dim width As Integer
                If values.Length = 3 AndAlso Grid.Cols.Contains(values(0)) AndAlso Integer.TryParse(values(1), width) Then
                    Grid.Cols(values(0)).Width = width
                    Grid.Cols(values(0)).Visible = (values(2) = "1")
                End If
            Next
            Return True
        End Function

        Public Shared Sub SaveFlexGridProperties(ByVal Grid As C1FlexGrid, ByVal SettingType As UserSettingTypes)
            Dim layout As New System.Text.StringBuilder
            For Each col As Column In Grid.Cols
                If String.IsNullOrEmpty(col.Name) Then Continue For
                layout.Append(col.Name).Append(VALUE_SEPARATOR).Append(col.Width).Append(VALUE_SEPARATOR).Append(If(col.Visible, "1", "0")).Append(COLUMN_SEPARATOR)
            Next
            Dim setting As New UserSetting
            setting.UserSetting4 = layout.ToString
            UserSettingsDb.SaveUserSettings(vCCUser.GetUserIdentity.FullName, SettingType, setting)
        End Sub

    End Class
End Namespace
