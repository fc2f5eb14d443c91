Imports System.Windows.Forms

''' <summary>
''' Plays the user's part in the modal dialogs a job opens: each step waits until a form of its type
''' is the topmost one shown and then acts on it, after the dialog's own code has run. A step that
''' fails, or steps left after a minute, close every dialog, and Verify reports it.
''' </summary>
Public NotInheritable Class WizardUser
    Implements IDisposable

    Private ReadOnly m_Steps As New Queue(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private WithEvents m_Timer As New Timer With {.Interval = 100}
    Private ReadOnly m_Started As Date = Date.UtcNow
    Private m_Failure As Exception
    Private m_Running As Boolean

    Public Function [Then](Of T As Form)(ByVal act As Action(Of T)) As WizardUser
        Return [Then](Function(f) TypeOf f Is T, Sub(f) act(DirectCast(f, T)))
    End Function

    ''' <summary>A step on the dialog of that class name (for the module's Friend dialogs).</summary>
    Public Function [Then](ByVal dialogClass As String, ByVal act As Action(Of Form)) As WizardUser
        Return [Then](Function(f) f.GetType().Name = dialogClass, act)
    End Function

    Private Function [Then](ByVal isFor As Func(Of Form, Boolean), ByVal act As Action(Of Form)) As WizardUser
        m_Steps.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(isFor, act))
        m_Timer.Start()
        Return Me
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        If m_Running Then Return
        If m_Steps.Count = 0 Then
            m_Timer.Stop()
            Return
        End If
        If (Date.UtcNow - m_Started).TotalSeconds > 60 Then
            Fail(New TimeoutException(m_Steps.Count & " steps left"))
            Return
        End If
        Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
        If top Is Nothing OrElse Not m_Steps.Peek.Key(top) Then Return
        Dim [step] As Action(Of Form) = m_Steps.Dequeue().Value
        m_Running = True
        top.BeginInvoke(New MethodInvoker(Sub()
                                              m_Running = False
                                              Try
                                                  [step](top)
                                              Catch ex As Exception
                                                  Fail(ex)
                                              End Try
                                          End Sub))
    End Sub

    Private Sub Fail(ByVal ex As Exception)
        If m_Failure Is Nothing Then m_Failure = ex
        m_Steps.Clear()
        For Each f As Form In Application.OpenForms.Cast(Of Form).Reverse().ToList()
            If f.Modal Then f.DialogResult = DialogResult.Abort
        Next
    End Sub

    ''' <summary>Throws what stopped the steps, and fails when steps are left.</summary>
    Public Sub Verify()
        If m_Failure IsNot Nothing Then Throw New Exception("A step failed", m_Failure)
        Assert.Empty(m_Steps)
    End Sub

    ''' <summary>The control of that name on the form or page.</summary>
    Public Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return parent.Controls.Find(name, True).OfType(Of T).First()
    End Function

    ''' <summary>The wizard page shown.</summary>
    Public Shared Function Page(Of T As Control)(ByVal wizard As Form) As T
        Return All(Of T)(wizard).First(Function(c) c.Visible)
    End Function

    ''' <summary>Every control of that type on the form or page.</summary>
    Public Shared Function All(Of T As Control)(ByVal parent As Control) As IEnumerable(Of T)
        Dim found As New List(Of T)
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then found.Add(DirectCast(child, T))
            found.AddRange(All(Of T)(child))
        Next
        Return found
    End Function

    ''' <summary>The first steps of a clone wizard: the new machine's name, then the first datastore picked.</summary>
    Public Function CloneNamed(ByVal name As String) As WizardUser
        [Then](Of prileno.vCCCommonLib.Dialogs.DialogWizardTemplate)(Sub(w)
                                                                          Find(Of TextBox)(w, "txtName").Text = name
                                                                          Click(w.buttonNext)
                                                                      End Sub)
        [Then](Of prileno.vCCCommonLib.Dialogs.DialogWizardTemplate)(Sub(w) BrowseTarget(w, prileno.vVE.VEStructureTypes.Datastore))
        Return [Then]("SelectStorageAndDatastore", Sub(d) Click(Find(Of Button)(d, "m_OkButton")))
    End Function

    ''' <summary>The Hyper-V volume of the target: the first folder of the host's first volume.</summary>
    Public Function PickVolumeFolder() As WizardUser
        [Then](Of prileno.vCCCommonLib.Dialogs.DialogWizardTemplate)(Sub(w) BrowseTarget(w, prileno.vVE.VEStructureTypes.Volume))
        Return [Then](Of prileno.vVE.Dialogs.SelectDiskVolumeAndPath)(Sub(d)
                                                                           Dim folders As TreeView = Find(Of TreeView)(d, "m_FolderPathTreeView")
                                                                           folders.Nodes(0).Expand()
                                                                           folders.SelectedNode = folders.Nodes(0).Nodes(0)
                                                                           Click(Find(Of Button)(d, "m_OkButton"))
                                                                       End Sub)
    End Function

    ''' <summary>Clicks the browse button of that row of the target (VEProperties) shown on the form.</summary>
    Public Shared Sub BrowseTarget(ByVal form As Form, ByVal row As prileno.vVE.VEStructureTypes)
        Click(All(Of Button)(Page(Of prileno.vVE.Controls.VEProperties)(form)).First(Function(b) row.Equals(b.Tag)))
    End Sub

    ''' <summary>Clicks the button the way a user does: only when it is enabled.</summary>
    Public Shared Sub Click(ByVal button As Button)
        Assert.True(button.Enabled, button.Name & " is disabled")
        button.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
    End Sub

End Class
