' Shows a task, event and alarm view for one virtual-environment item, hosted in a TaskEvents
' control that fills the form's panel. Initialze sets the window icon for the environment type,
' initializes and docks the control, and labels the OK button. SetParameter then builds the window
' title from a resource string plus the item's name and passes the connector, environment, item
' and lock flag on to the control. Whenever the form closes, the control's settings are saved.
Imports prileno.vCCCommonLib
Imports prileno.WinCommonLibC.Controls
Imports prileno.vSIT
Imports prileno.vCCAPI.Resources
Imports prileno.vVELogic
Imports prileno.vVE.Controls

Namespace Dialogs

    Class TaskEventsDialog
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' One TaskEvents instance is created with the form and reused for its whole lifetime.
        ''' </summary>
        Private m_conProps As prileno.vVE.Controls.TaskEvents = New prileno.vVE.Controls.TaskEvents

        Friend Sub Initialze(ByVal VEType As VirtualEnvironmentType)
            ' For any environment type other than these three, the icon is left unchanged.
            Select Case VEType
                Case VirtualEnvironmentType.VirtualMachineXen
                    Me.Icon = New System.Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vcxscategorie.ico"))
                Case VirtualEnvironmentType.VirtualMachineVMware
                    Me.Icon = New System.Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vvmcategorie.ico"))
                Case VirtualEnvironmentType.VirtualMachineMicrosoft
                    Me.Icon = New System.Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vmshcategorie.ico"))
            End Select

            m_conProps.Initialize(VEType)

            Me.panFill.Controls.Add(m_conProps)

            m_conProps.Dock = DockStyle.Fill

            btnOK.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Ok)
        End Sub

        Friend Sub SetParameter(ByVal VEClass As VEConnector, ByVal CurrentEnvironment As VirtualEnvironment, ByVal ObjectItem As VEStructureItem, ByVal UIIsLocked As Boolean)
            If VEClass.MyType = VirtualEnvironmentType.VirtualMachineMicrosoft Then
                ' Colons and ampersands are stripped from the label text so it reads as a title.
                ' For example, a label "&Tasks:" for an item named "VM1" gives "Tasks - VM1".
                Me.Text = m_conProps.MainResources.GetString("TasksEventsAlarmsMSH").Replace(":", String.Empty).Replace("&", String.Empty) & " - " & ObjectItem.Name
            Else
                Me.Text = m_conProps.MainResources.GetString("TasksEventsAlarms").Replace(":", String.Empty).Replace("&", String.Empty) & " - " & ObjectItem.Name
            End If
            m_conProps.SetItemParameter(VEClass, CurrentEnvironment, ObjectItem, UIIsLocked)
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

            Me.Close()

        End Sub

        ''' <summary>
        ''' OK only closes the form, so saving here covers every way of closing, including OK.
        ''' </summary>
        Private Sub TaskEventsDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
            m_conProps.SaveSettings()
        End Sub
    End Class

End Namespace
