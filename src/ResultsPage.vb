''' <summary>
''' Shows the wizard's outcome whenever the page becomes visible, and sets the wizard buttons when
''' it opens. On becoming visible it first runs the overridable hook, then shows any pending error
''' on pink, or else the enrollment or scenario result on green. On opening it enables Cancel,
''' disables Next and Settings, and enables Previous only for verify and identify.
''' </summary>
Public Class ResultsPage

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Empty hook that runs before WizardData is read, so overrides can prepare it.
    ''' </summary>
    Protected Overridable Sub OnBeforeShowResults()

    End Sub

    Private Sub ResultsPage_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Return

        OnBeforeShowResults()

        'Display enroll result or error (or scenario result if this is identification)
        If WizardData.ErrorMessage <> "" Then
            rtbResults.Text = WizardData.ErrorMessage
            ' Clearing the error means it is shown only once; the next showing displays the result
            ' instead.
            WizardData.ErrorMessage = ""
            rtbResults.BackColor = Drawing.Color.LightPink
        Else
            If WizardData.Scenario = WizardScenario.Enroll Then
                rtbResults.Text = WizardData.EnrollmentResult
            Else
                rtbResults.Text = WizardData.ResultMessage
            End If
            rtbResults.BackColor = Drawing.Color.LightSeaGreen
        End If
    End Sub

    Private Sub ResultsPage_PageOpened(ByVal page As WizardPage, ByVal prevPageCanceled As Boolean) Handles Me.PageOpened
        If _wizard Is Nothing Then Return

        'Set the state of the wizard buttons
        _wizard.ButtonPreviousEnabled = False
        If WizardData.Scenario = WizardScenario.Verify Then
            _wizard.ButtonPreviousEnabled = True
        End If

        If WizardData.Scenario = WizardScenario.Identify Then
            ' For identification, Previous goes back to the summary page rather than the page
            ' before.
            _wizard.SetPreviousButtonPage(_wizard.IndexOfPage("SummaryPage"))
            _wizard.ButtonPreviousEnabled = True
        End If

        _wizard.ButtonCancelEnabled = True
        _wizard.ButtonNextEnabled = False
        _wizard.ButtonSettingsEnabled = False
    End Sub
End Class
