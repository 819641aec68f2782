Imports Neurotec.Biometrics

Namespace Voices
''' <summary>
''' The voice matching setting that Voices.Settings holds: the local matcher's in local mode, the
''' stored setting for remote matching otherwise.
''' </summary>
Partial Public Class MatcherParametersPanel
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

	Public Sub SaveSettings() Implements SettingsPanelInterface.SaveSettings
		If WizardData.UseLocalDb Then
			Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
			Try
				matcher.VoicesUniquePhrasesOnly = chbUniquePhrasesOnly.Checked
			Catch ex As Exception
				Utilities.ShowError(ex)
			End Try
			Tools.SaveMatcherSettings(matcher)
		Else
			Settings.Default.MatcherUniquePhrasesOnly = chbUniquePhrasesOnly.Checked
			Settings.Default.Save()
		End If
	End Sub

	Public Sub LoadSettings() Implements SettingsPanelInterface.LoadSettings
		If WizardData.UseLocalDb Then
			Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
			Tools.LoadMatcherSettings(matcher)
			chbUniquePhrasesOnly.Checked = matcher.VoicesUniquePhrasesOnly
		Else
			' The default goes in first, so a stored value that fails to read leaves it shown.
			LoadDefaultSettings()
			Try
				chbUniquePhrasesOnly.Checked = Settings.Default.MatcherUniquePhrasesOnly
			Catch
			End Try
		End If
	End Sub

	Public Sub LoadDefaultSettings() Implements SettingsPanelInterface.LoadDefaultSettings
		Using matcher As New NMatcher()
			chbUniquePhrasesOnly.Checked = matcher.VoicesUniquePhrasesOnly
		End Using
	End Sub
End Class
End Namespace
