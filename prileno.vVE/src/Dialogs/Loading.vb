' Shows a loading window whose progress bar cycles while a BackgroundWorker keeps reporting
' progress. TimerStart attaches the handlers and starts the worker with the caller's UI culture.
' The worker reports every 500 milliseconds until cancelled, and each report advances the bar on
' the UI thread. TimerStop, also called when the form closes, requests cancellation or disposes an
' idle worker, and the completion handler detaches and disposes a worker that was stopped while
' running.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports prileno.vCCAPI.Resources
Imports prileno.vCCCommonLib.ModuleAccess

Namespace Dialogs
Public Class Loading

#Region "Felder"

    Private m_UICulture As Globalization.CultureInfo

#End Region 'Felder

#Region "Ctor"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' add any initialization after the InitializeComponent() call.

        ' Linke Oberecke
        Dim resManager As System.Resources.ResourceManager
        ' The window title and icon come from the vVEResources assembly; the info label uses the
        ' shared Update string.
        resManager = New System.Resources.ResourceManager("prileno.vVEResources.MainStringResources", Reflection.Assembly.Load("vVEResources"))
        Me.Icon = New Icon(Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.ve.ico"))
        Me.Text = resManager.GetString("LoadingWindowTitle")

        Me.lblInfo.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Update)

    End Sub

#End Region 'Ctor

#Region "Publik"

    Friend Sub TimerStop()

        ' A running worker is only asked to cancel, and its RunWorkerCompleted handler detaches
        ' and disposes it; an idle one is cleaned up here. The field is cleared in both cases, so
        ' the next TimerStart builds a new worker.
        If bgwLoader IsNot Nothing Then
            If bgwLoader.IsBusy Then
                bgwLoader.CancelAsync()
            Else
                RemoveHandler bgwLoader.DoWork, AddressOf bgwLoader_DoWork
                RemoveHandler bgwLoader.ProgressChanged, AddressOf bgwLoader_ProgressChanged
                RemoveHandler bgwLoader.RunWorkerCompleted, AddressOf bgwLoader_RunWorkerCompleted
                bgwLoader.Dispose()
            End If
            bgwLoader = Nothing
        End If

    End Sub

    Friend Sub TimerStart()

        If bgwLoader Is Nothing Then
            bgwLoader = New BackgroundWorker()
        End If

        With bgwLoader
            .WorkerReportsProgress = True
            .WorkerSupportsCancellation = True
            ' Handlers are attached only when a run starts, matching their removal on completion
            ' or stop.
            If Not bgwLoader.IsBusy() Then
                AddHandler .DoWork, AddressOf bgwLoader_DoWork
                AddHandler .ProgressChanged, AddressOf bgwLoader_ProgressChanged
                AddHandler .RunWorkerCompleted, AddressOf bgwLoader_RunWorkerCompleted
                .RunWorkerAsync(Thread.CurrentThread.CurrentUICulture)
            End If
        End With


    End Sub

    Private Sub bgwLoader_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        If TypeOf e.Argument Is Globalization.CultureInfo Then
            ' Applies the starting thread's UI culture to the worker thread.
            Thread.CurrentThread.CurrentUICulture = DirectCast(e.Argument, Globalization.CultureInfo)
        End If

        If TypeOf sender Is BackgroundWorker Then
            Dim bgw As BackgroundWorker
            bgw = DirectCast(sender, BackgroundWorker)
            ' Cancellation is checked every 500 milliseconds, so a stop takes effect after at most
            ' one more sleep; the progress handler does not read the value 11.
            While Not bgw.CancellationPending
                bgw.ReportProgress(11)
                Thread.Sleep(500)
            End While
        End If

    End Sub

    Private Sub bgwLoader_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        ' Wraps to zero at Maximum so the bar keeps cycling; e.g. with Maximum 100 and Step 10, it
        ' climbs to 100 and then restarts at 10.
        If prbShowProgress.Value = prbShowProgress.Maximum Then
            prbShowProgress.Value = 0
        End If
        prbShowProgress.PerformStep()
        prbShowProgress.Refresh()
        Me.Refresh()
    End Sub

    Private Sub bgwLoader_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        prbShowProgress.Value = 0

        If TypeOf sender Is BackgroundWorker Then
            With DirectCast(sender, BackgroundWorker)
                RemoveHandler .DoWork, AddressOf bgwLoader_DoWork
                RemoveHandler .ProgressChanged, AddressOf bgwLoader_ProgressChanged
                RemoveHandler .RunWorkerCompleted, AddressOf bgwLoader_RunWorkerCompleted
                .Dispose()
            End With
        End If


    End Sub

    Private Sub Loading_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Any exception from stopping is ignored so the form still closes.
        Try
            TimerStop()
        Catch ex As Exception

        End Try


    End Sub

#End Region 'Publik

End Class
End Namespace
