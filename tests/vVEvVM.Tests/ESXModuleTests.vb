Imports System.Reflection
Imports prileno.CommonLib.License
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Modules
Imports prileno.vCCCommonLib.Factory
Imports prileno.vCCCommonLib.ModuleAccess
Imports prileno.vVE.vVM
Imports Vim25Api.StandIn

''' <summary>
''' The ESX module as the program joins it after the licence check, and its environment dialog.
''' </summary>
Public Class ESXModuleTests

    <Fact>
    Public Sub TheModuleRegistersWithItsStructureAndChangeLogs()
        Dim modules As New List(Of IModuleComplete)
        Dim allModules As New List(Of IModuleComplete)
        ' Both static module lists are replaced with fresh empty ones and the cache is cleared, so
        ' modules loaded by an earlier test cannot make the load or the lookups below pass.
        GetType(ModuleAccessor).GetField("m_Modules", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, modules)
        GetType(ModuleAccessor).GetField("m_AllModules", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, allModules)
        ModuleAccessor.ClearCache()
        ' the module DLLs and vVEResources.dll sit in the program's folder (the build folder, not the runner's copy)
        Dim moduleDll As String = New Uri(GetType(vVEESXModuleConstructor).Assembly.CodeBase).LocalPath
        ' The licence handler's folder is pointed at the folder holding the ESX module DLL.
        LicenseHandler.WebAppFolder = IO.Path.GetDirectoryName(moduleDll)
        ' One licensed entry is built for that DLL under the "vVEVMware" name, with
        ' Integer.MaxValue in both count arguments.
        Dim licensed As New ArrayList From {New LicenseModule(moduleDll, "vVEVMware", "7.0", String.Empty, Nothing, Integer.MaxValue, Integer.MaxValue, False, ProductType.Enterprise)}

        ' LoadModulesByList is private, so it is called through reflection on the licensed list
        ' and the two lists swapped in above; it must return True.
        Assert.True(CBool(GetType(ModuleAccessor).GetMethod("LoadModulesByList", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, New Object() {licensed, True, modules, allModules})))

        Assert.True(ModuleAccessor.IsModuleLoaded(ModuleTypes.vVEVMware))
        Dim esx As IModuleComplete = ModuleAccessor.GetModule(ModuleTypes.vVEVMware)
        Assert.False(String.IsNullOrEmpty(esx.ModuleName))
        Assert.NotNull(esx.ChangeLogResources)
        ' The ESX environment object type in the Infrastructure collection must name ESXDialogs as
        ' its new-object dialog.
        Assert.Equal("prileno.vVE.vVM.ESXDialogs", ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Infrastructure).GetItem(prileno.vCCAPI.ObjectTypes.vVE_ESXEnvironment).CustomNewDialogClass)
    End Sub

    <Fact>
    Public Sub TheDialogValidatesTheRightPasswordAndShowsTheErrorForAWrongOne()
        ' The Guid in "N" format is 32 hex digits; keeping 8 gives an 11-character name like "esx"
        ' plus 8 digits, which keeps this registration apart from other tests.
        Dim serverName As String = "esx" & Guid.NewGuid().ToString("N").Substring(0, 8)
        VSphereServers.Register(serverName, "root", "Pa55word")
        Dim isValid As Boolean

        Call New ESXDialogs().ValidateEnvironmentSettings(serverName, "root", "Pa55word", 443, isValid)
        Assert.True(isValid)

        ' With the flag reset, the last check fails only if the wrong-password call itself sets it
        ' to True.
        isValid = False
        ' Exactly one modal box, the error, must be answered.
        Assert.Equal(1, AnswerMessageBoxes(Sub() Call New ESXDialogs().ValidateEnvironmentSettings(serverName, "root", "wrong", 443, isValid)))
        Assert.False(isValid)
    End Sub

    ''' <summary>
    ''' Runs the action while a timer answers the message boxes it opens; returns how many it answered.
    ''' </summary>
    Private Shared Function AnswerMessageBoxes(action As Action) As Integer
        Dim count As Integer
        ' A Windows Forms timer ticks through the message loop, which a modal box keeps pumping
        ' while the action is blocked on it.
        Using timer As New Windows.Forms.Timer With {.Interval = 300}
            AddHandler timer.Tick, Sub()
                                       ' The forms are copied to a list because closing them
                                       ' changes OpenForms.
                                       For Each form As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
                                           If form.Modal Then
                                               count += 1
                                               ' Setting DialogResult on a modal form closes it,
                                               ' which ends the blocking call.
                                               form.DialogResult = Windows.Forms.DialogResult.OK
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return count
    End Function

End Class
