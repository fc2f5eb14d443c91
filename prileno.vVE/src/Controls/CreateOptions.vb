' Holds the auto-start ("power on") check box for new virtual machines and translates between it,
' a saved settings dictionary keyed by VESettings, and a PropertiesToCommit object. The saved
' AutoStart value is a CheckState number stored as a string ("0" or "1"). LoadData fills the box
' from either source and then sets whether it is enabled. IsChanged and GetChanges compare the box
' against that stored string. IsChanged only reports whether a save is needed, while GetChanges
' builds ChangedSetting entries with readable old and new values for logging.
Option Explicit On
Option Strict On

Imports vCCP = prileno.vCCAPI.TabPage

Namespace Controls
Partial Friend Class CreateOptions
    Private m_Resources As System.Resources.ResourceManager

    Friend ReadOnly Property PowerOn() As Boolean
        Get
            PowerOn = chkPowerOn.Checked
        End Get
    End Property

    ''' <summary>
    ''' Copies only the check state into the caller's object; no other PropertiesToCommit member is
    ''' touched.
    ''' </summary>
    Friend Sub FillPropertiesClass(ByRef PropertiesClass As PropertiesToCommit)
        With PropertiesClass
            .PowerOn = chkPowerOn.Checked
        End With
    End Sub

    Friend Sub GetChanges(ByRef MACAddress As String, _
                          ByVal SavedSettings As Dictionary(Of VESettings, String), _
                          ByRef ChangedValuesList As List(Of ChangedSetting))
        ' With no saved AutoStart entry, the box is compared against Unchecked, formatted as "0".
        Dim intChecked As String = CType(CheckState.Unchecked, Integer).ToString("d")
        Dim oChangedSetting As New ChangedSetting()

        If SavedSettings.ContainsKey(VESettings.AutoStart) = True Then intChecked = SavedSettings(VESettings.AutoStart)

        ' Example: saved "1" with the box unchecked gives 0 <> 1, so a change is recorded with old
        ' log value "True" and new log value "False".
        If (chkPowerOn.CheckState <> Convert.ToInt32(intChecked)) Then
            oChangedSetting.SetProperties(VESettings.AutoStart, _
                                          chkPowerOn.Text, String.Empty, _
                                          CType(chkPowerOn.CheckState, Integer).ToString("d"), True)

            oChangedSetting.NewLogValue = chkPowerOn.Checked.ToString
            If Convert.ToInt32(intChecked) = CheckState.Checked Then
                oChangedSetting.OldLogValue = True.ToString
            Else
                oChangedSetting.OldLogValue = False.ToString
            End If
            ' A clone is added rather than oChangedSetting itself.
            ChangedValuesList.Add(DirectCast(oChangedSetting.Clone(), ChangedSetting))
        End If
    End Sub

    Friend Sub Initialize(ByVal MainResources As System.Resources.ResourceManager)
        m_Resources = MainResources

        ' set text for power on as new vm label
        chkPowerOn.Text = MainResources.GetString("PowerOnVM")
    End Sub

    ''' <summary>
    ''' Check if any Settings were changed to save them later
    ''' </summary>
    ''' <returns>SaveValidateResults: 
    ''' Nothing: No changes in settings, 
    ''' Save: there are changes in settings
    ''' </returns>
    Friend Function IsChanged(ByRef ErrorMessage As String, _
                              ByVal SavedSettings As Dictionary(Of VESettings, String), _
                              ByVal MACAddress As String) As vCCP.SaveValidateResults

        Dim Result As vCCP.SaveValidateResults

        ' With no saved AutoStart entry and the box unchecked, nothing needs saving. With no entry
        ' but the box checked, a save is needed.
        If SavedSettings.ContainsKey(VESettings.AutoStart) = True OrElse chkPowerOn.Checked = True Then
            If SavedSettings.ContainsKey(VESettings.AutoStart) = True Then
                Dim chk As String = CType(chkPowerOn.CheckState, Integer).ToString("d")
                ' Compares the stored string with the current state's number, ignoring case.
                ' Example: saved "0" and the box checked gives "1", so the result is Save.
                If String.Compare(SavedSettings(VESettings.AutoStart), chk, True) <> 0 Then
                    Return vCCP.SaveValidateResults.Save
                End If
            Else
                Return vCCP.SaveValidateResults.Save
            End If
        End If
        ' Result is never assigned, so this returns the enum's default value, which the summary
        ' treats as "no changes".
        Return Result
    End Function

    Friend Sub LoadData(ByVal MACAddress As String, _
                        ByVal SavedSettings As Dictionary(Of VESettings, String), _
                        ByVal UIIsLocked As Boolean)

        ' When SavedSettings is Nothing, the box keeps whatever state it already had.
        If SavedSettings Is Nothing = False Then
            If SavedSettings.ContainsKey(VESettings.AutoStart) = True Then
                chkPowerOn.CheckState = CType(Convert.ToInt32(SavedSettings(VESettings.AutoStart)), CheckState)
            Else
                chkPowerOn.CheckState = CheckState.Unchecked
            End If
        End If
        ' LockUI writes its argument straight to Enabled, so UIIsLocked becomes the check box's
        ' Enabled value.
        LockUI(UIIsLocked)

    End Sub

    Friend Sub LoadData(ByVal Properties As PropertiesToCommit)
        If Properties Is Nothing Then
            chkPowerOn.Checked = False
        Else
            With Properties
                chkPowerOn.Checked = .PowerOn
            End With
        End If
        ' Loading from a PropertiesToCommit always leaves the check box enabled.
        LockUI(True)
    End Sub

    Friend Sub LockUI(ByVal Unlock As Boolean)
        chkPowerOn.Enabled = Unlock
    End Sub

End Class
End Namespace
