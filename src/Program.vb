Imports Neurotec.Licensing

''' <summary>
''' Starts the program: obtains the licences, applies the stored connection and biometric
''' settings, loads the local database and shows the main form.
''' </summary>
Public NotInheritable Class Program
	''' <summary>
	''' The components the pages check with NLicense.IsComponentActivated.
	''' </summary>
	Private Const Components As String = "Biometrics.FingerExtraction,Biometrics.FingerMatching,Biometrics.FingerSegmentation," & _
		"Biometrics.FaceExtraction,Biometrics.FaceMatching,Biometrics.IrisExtraction,Biometrics.IrisMatching," & _
		"Biometrics.PalmExtraction,Biometrics.PalmMatching,Biometrics.VoiceExtraction,Biometrics.VoiceMatching," & _
		"Biometrics.Standards.Fingers,Biometrics.Standards.FingerTemplates,Biometrics.Standards.Faces,Biometrics.Standards.Irises"

	Private Sub New()
	End Sub

	<STAThread()> _
	Public Shared Sub Main()
		Application.EnableVisualStyles()
		Application.SetCompatibleTextRenderingDefault(False)

		' Without a licence the pages disable what it covers; the program goes on.
		Try
			NLicense.ObtainComponents("/local", "5000", Components)
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		Try
			Connection.ConnectionSettingsForm.ApplySettings()
			WizardData.LocalDatabase = Database.Load(Database.DefaultPath)
			LoadSettings()
			Application.Run(New MainForm())
		Finally
			Devices.Instance.Dispose()
			NLicense.ReleaseComponents(Components)
		End Try
	End Sub

	''' <summary>
	''' Applies the stored extractor settings, and the stored matcher settings to the local
	''' matcher when the matching is local.
	''' </summary>
	Friend Shared Sub LoadSettings()
		Fingers.Tools.LoadExtractorSettings()
		Palms.Tools.LoadExtractorSettings()
		Irises.Tools.LoadExtractorSettings()
		Voices.Tools.LoadExtractorSettings()
		Dim enrollSize, identificationSize As Neurotec.Biometrics.NleTemplateSize
		Dim detectAll As Boolean
		Faces.Tools.LoadExtractorSettings(enrollSize, identificationSize, detectAll)
		If WizardData.UseLocalDb Then LoadMatcherSettings(LocalMatcher.Instance.Matcher)
	End Sub

	''' <summary>
	''' Applies the stored general and per-modality matching settings to matcher.
	''' </summary>
	Friend Shared Sub LoadMatcherSettings(ByVal matcher As Neurotec.Biometrics.NMatcher)
		Matching.Tools.LoadMatcherSettings(matcher)
		Fingers.Tools.LoadMatcherSettings(matcher)
		Faces.Tools.LoadMatcherSettings(matcher)
		Irises.Tools.LoadMatcherSettings(matcher)
		Palms.Tools.LoadMatcherSettings(matcher)
		Voices.Tools.LoadMatcherSettings(matcher)
	End Sub
End Class
