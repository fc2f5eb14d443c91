' Declares per-instance state for a user control and builds it through the designer's
' InitializeComponent, with base disposal always following.
Imports prileno.vVE.API
Imports prileno.vVE.API.vdcVE
Imports prileno.vVE.Common
Imports prileno.vVE.Controls.CmdButton
Imports prileno.vVE.Panes
Imports prileno.prilenoLib.Reusable
Imports prileno.prilenoLib.Reusable.IconLib

Namespace Controls

    Partial Public Class ServerClientUI
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Both identifiers start as empty strings rather than Nothing.
        ''' </summary>
        Private m_strTaskID As String = String.Empty
        Private m_strVMIdentifier As String = String.Empty

        ''' <summary>
        ''' Field initializers create these objects for each instance before the constructor body
        ''' runs.
        ''' </summary>
        Private m_ctlSummit As SummitControl = New SummitControl()
        Private m_objClientUI As CreatedServerClientUI = New CreatedServerClientUI()

        'Required by the Windows Form Designer

        Public Sub New()
            InitializeComponent()
        End Sub

        'UserControl overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Components are released only on explicit disposal, and only if any exist.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
