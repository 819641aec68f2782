Imports Neurotec.Biometrics

Namespace Voices
''' <summary>
''' The voice extraction settings that Voices.Settings holds, applied through Tools.Extractor.
''' </summary>
Partial Public Class ExtractorParametersPanel
	Inherits UserControl
	Implements SettingsPanelInterface

	Public Sub New()
		InitializeComponent()
		LoadSettings()
	End Sub

	Public ReadOnly Property DisplayName() As String Implements SettingsPanelInterface.DisplayName
		Get
			Return "Voices"
		End Get
	End Property

	''' <summary>
	''' Each value is applied in its own Try, so a rejected value is reported and the others are
	''' still applied and saved. The reload then shows what the extractor holds.
	''' </summary>
	Public Sub SaveSettings() Implements SettingsPanelInterface.SaveSettings
		Dim extractor As NSExtractor = Tools.Extractor
		Try
			extractor.MaxPhraseDurationRaw = Convert.ToInt32(nudMaxPhraseDuration.Value)
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		Try
			extractor.MaxPauseDurationRaw = Convert.ToInt32(nudMaxPauseDuration.Value)
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		Try
			extractor.UseSpeakerDetection = chbUseSpeakerDetection.Checked
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		Tools.SaveExtractorSettings()
		LoadSettings()
	End Sub

	Private Sub UpdateSettingsUsingExtractor(ByVal extractor As NSExtractor)
		nudMaxPhraseDuration.Value = extractor.MaxPhraseDurationRaw
		nudMaxPauseDuration.Value = extractor.MaxPauseDurationRaw
		chbUseSpeakerDetection.Checked = extractor.UseSpeakerDetection
	End Sub

	Public Sub LoadSettings() Implements SettingsPanelInterface.LoadSettings
		Tools.LoadExtractorSettings()
		UpdateSettingsUsingExtractor(Tools.Extractor)
	End Sub

	''' <summary>
	''' A fresh extractor supplies the defaults; Tools.Extractor changes only on SaveSettings.
	''' </summary>
	Public Sub LoadDefaultSettings() Implements SettingsPanelInterface.LoadDefaultSettings
		UpdateSettingsUsingExtractor(New NSExtractor())
	End Sub
End Class
End Namespace
