''' <summary>
''' Offers the three scenarios and the connection settings. Each scenario runs a new wizard.
''' </summary>
Public Class MainForm
	Public Sub New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' Clears the previous run's data and builds the scenario's page list.
	''' </summary>
	Friend Shared Function CreateWizard(ByVal scenario As WizardScenario) As WizardForm
		' Clears the previous run's shared WizardData, its error message and its cancel page
		' before Scenario is set, so the new wizard's pages start from empty data.
		WizardData.ClearData()
		WizardData.ClearNewTemplates()
		WizardData.ErrorMessage = ""
		WizardData.CancelButtonWizardPage = ""
		WizardData.Scenario = scenario
		' Pages run in the order given. Enroll ends on EnrollmentResultsPage, which enrolls before
		' it shows the result. Identify puts MatchingProgressPage before the results. Verify, or
		' any other value, takes Case Else.
		Select Case scenario
			Case WizardScenario.Enroll
				Return New WizardForm(New SelectModalityPage(), New SummaryPage(), New EnrollmentResultsPage())
			Case WizardScenario.Identify
				Return New WizardForm(New SelectModalityPage(), New SummaryPage(), New Matching.MatchingProgressPage(), New ResultsPage())
			Case Else
				Return New WizardForm(New SelectModalityPage(), New SummaryPage(), New ResultsPage())
		End Select
	End Function

	Private Sub RunWizard(ByVal scenario As WizardScenario)
		' The wizard is disposed once Start returns.
		Using wizard As WizardForm = CreateWizard(scenario)
			wizard.Start()
		End Using
	End Sub

	Private Sub btnEnroll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEnroll.Click
		RunWizard(WizardScenario.Enroll)
	End Sub

	Private Sub btnIdentify_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnIdentify.Click
		RunWizard(WizardScenario.Identify)
	End Sub

	Private Sub btnVerify_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnVerify.Click
		RunWizard(WizardScenario.Verify)
	End Sub

	Private Sub btnConnection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConnection.Click
		' The dialog's OK saves and applies the connection settings itself, so nothing is read
		' back here.
		Using form As New Connection.ConnectionSettingsForm()
			form.ShowDialog(Me)
		End Using
	End Sub
End Class
