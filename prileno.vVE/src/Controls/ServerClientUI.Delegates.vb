' Declares the callback signatures for the ServerClientUI control: public ones that outside code
' can handle, and private ones usable only inside the class.
Imports prileno.vVE.BL.vSphereAPI

Namespace Controls
    Partial Public Class ServerClientUI
        Inherits System.Windows.Forms.UserControl

#Region "Delegates"

        ''' <summary>
        ''' ByRef lets the handler fill or replace the VirtualEnvironment, and the caller sees that
        ''' change after invoking.
        ''' </summary>
        Public Delegate Sub FillEnvironmentClassEventHandler(ByRef VE2Fill As VirtualEnvironment)
        ''' <summary>
        ''' The handler reports the outcome by assigning Successful, which the invoker reads back.
        ''' </summary>
        Public Delegate Sub SaveDatasEventHandler(ByRef Successful As Boolean)

        Public Delegate Sub VMNotFoundEventHandler()
        Public Delegate Sub VMOnCreateEventHandler(VEEnvironment As VirtualEnvironment, TaskIdentifier As String)
        Public Delegate Sub VmPropertiesRefreshedEventHandler(virtualMachine As VirtualMachine)
        Public Delegate Sub OpenConsoleEventHandler(CurrentConnector As VEConnector, CurrentEnvironment As VirtualEnvironment, VMIdentifier As String)
        ''' <summary>
        ''' Each ByRef parameter can be set by the handler and read by the caller afterwards.
        ''' </summary>
        Public Delegate Sub GetFollowUpTaskInfoEventHandler(ByRef HasFollowUp As Boolean, ByRef FollowUpID As String, ByRef FollowUpDescription As String)
        Public Delegate Sub CloningStartedEventHandler(TreenoteItemID As Integer, templateName As String)
        Public Delegate Sub CloneTaskFinishEventHandler(CreatedVM As VirtualMachine)

        ''' <summary>
        ''' Private, so only code inside ServerClientUI can use these four delegate types.
        ''' </summary>
        Private Delegate Sub SetCursorDelegate(NewCursor As Cursor)
        Private Delegate Sub GetVE(ByRef VEInstanz As VirtualEnvironment)
        Private Delegate Sub SetMenusDelegate()
        Private Delegate Sub SetAssignCreate()

#End Region 'Delegates

    End Class
End Namespace
