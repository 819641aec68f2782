' Runs one identification on a worker thread when the wizard page opens and passes its progress
' and end back to the UI thread. PageOpened turns off every wizard button and starts the thread.
' The thread either calls the local matcher with a progress callback, or builds remote matcher
' parameters, starts a cluster task and waits on it while subscribed to the cluster client's
' progress event. Results and errors go into the shared WizardData, and IdentificationFinished,
' which runs in every outcome, posts a ShowNext call to the UI thread. Cancel reaches only the
' local matcher.
Imports System.Threading
Imports Neurotec.Biometrics

Namespace Matching
Partial Public Class MatchingProgressPage
    Inherits WizardPage

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Private Delegate Sub IdentificationFinishedDelegate()

    ''' <summary>
    ''' Called from the worker thread. BeginInvoke posts the same method to the UI thread without
    ''' waiting, so the worker can end while the page moves on.
    ''' </summary>
    Private Sub IdentificationFinished()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New IdentificationFinishedDelegate(AddressOf IdentificationFinished))
        Else
            _wizard.ShowNext()
        End If
    End Sub

    ''' <summary>
    ''' Serves both as the local matcher's callback and as the cluster client's event handler. Only
    ''' donePercents reaches the bar, and it must fall within the progress bar's Minimum..Maximum
    ''' range; templatesFound is not used.
    ''' </summary>
    Private Sub IdentificationProgressChanged(ByVal donePercents As Integer, ByVal templatesFound As Integer)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New IdentificationProgressDelegate(AddressOf IdentificationProgressChanged), donePercents, templatesFound)
        Else
            Me.pbIdentificationProgress.Value = donePercents
        End If
    End Sub

    ''' <summary>
    ''' Identifies WizardData.Template against the local database or through the matching server,
    ''' showing the progress; an error goes to WizardData.ErrorMessage. The wizard always moves on.
    ''' </summary>
    Private Sub IdentificationThread()
        Try
            If WizardData.UseLocalDb Then
                ' Blocks until the local identification returns or is cancelled, reporting
                ' progress through the callback on this worker thread.
                WizardData.LocalMatchingResults = LocalMatcher.Instance.Identify(WizardData.Template, WizardData.LocalDatabase, AddressOf IdentificationProgressChanged)
            Else
                Dim s As Settings = Settings.Default
                Dim task As ClusterClient.MatchingTask
                ' A short-lived matcher only carries the saved threshold and fusion type into the
                ' cluster parameters and is disposed once they are built. When the results limit
                ' is off, 0 is passed as the limit.
                Using matcher As New NMatcher()
                    Program.LoadMatcherSettings(matcher)
                    task = ClusterClient.Instance.StartMatchingTask(WizardData.Template.Save().ToByteArray(), s.Query, s.TaskMode, New Neurotec.Cluster.MatchingParameters(matcher), If(s.UseResultsLimit, s.ResultsLimit, 0))
                End Using
                ' The subscription covers only the wait, so progress events arriving during the
                ' task drive the bar.
                AddHandler ClusterClient.Instance.IdentificationProgressChanged, AddressOf IdentificationProgressChanged
                ClusterClient.Instance.WaitMatchingTaskResult(task)
                WizardData.ClusterTask = task
                RemoveHandler ClusterClient.Instance.IdentificationProgressChanged, AddressOf IdentificationProgressChanged
            End If
        Catch ex As Exception
            WizardData.ErrorMessage = ex.Message
        Finally
            ' Sits in Finally, so the wizard advances after success and after an error alike. An
            ' error is left in WizardData.ErrorMessage for the following page.
            IdentificationFinished()
        End Try
    End Sub

    Private Sub Cancel()
        If WizardData.UseLocalDb Then
            LocalMatcher.Instance.Cancel()
        End If

    End Sub

    Private Sub btnCancelIdentification_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancelIdentification.Click
        Cancel()
    End Sub

    Private Sub btnPrev_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cancel()
        _wizard.ShowPrev()
    End Sub

    Private Sub MatchingProgressPage_PageClosed(ByVal page As WizardPage) Handles Me.PageClosed

    End Sub

    Private Sub MatchingProgressPage_PageOpened(ByVal page As WizardPage, ByVal prevPageCanceled As Boolean) Handles Me.PageOpened

        ' All wizard buttons stay off during the run. The page leaves through
        ' IdentificationFinished, including after a local cancel makes Identify return.
        _wizard.ButtonCancelEnabled = False
        _wizard.ButtonNextEnabled = False
        _wizard.ButtonPreviousEnabled = False
        _wizard.ButtonSettingsEnabled = False

        ' A new thread is created each time the page opens. It is not a background thread, so it
        ' keeps the process alive until the identification returns.
        Dim t As New Threading.Thread(New ThreadStart(AddressOf IdentificationThread))
        t.Start()
    End Sub

End Class
End Namespace
