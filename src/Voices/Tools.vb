' Keeps one shared voice extractor, created on first access, and moves its phrase duration, pause
' duration and speaker detection options, plus a matcher's unique-phrases option, between the live
' objects and the application's stored settings. Load methods push stored values onto the objects,
' while save methods read them back and persist the settings.
Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Gui
Imports Neurotec.Gui


Namespace Voices
Class Tools

	Private Shared _extractor As NSExtractor
	Public Shared ReadOnly Property Extractor() As NSExtractor
		Get
			' Created on first read, so every later caller gets this same instance and the
			' settings loaded onto it.
			If _extractor Is Nothing Then
				_extractor = New NSExtractor
			End If

			Return _extractor
		End Get
	End Property

	Public Shared Sub LoadExtractorSettings()
		Dim defaults As Settings = Settings.Default

		Dim currentExtractor As NSExtractor = Tools.Extractor

		' Each value is assigned in its own Try block, so a value the extractor rejects does not
		' stop the rest from being applied.
		Try
			currentExtractor.MaxPhraseDurationRaw = defaults.ExtractorMaxPhraseDurationRaw
		Catch
		End Try

		Try
			currentExtractor.UseSpeakerDetection = defaults.ExtractorUseSpeakerDetection
		Catch
		End Try

		Try
			currentExtractor.MaxPauseDurationRaw = defaults.ExtractorPauseDurationRaw
		Catch
		End Try
	End Sub

	Public Shared Sub SaveExtractorSettings()
		Dim defaults As Settings = Settings.Default
		Dim currentExtractor As NSExtractor = Tools.Extractor

		defaults.ExtractorMaxPhraseDurationRaw = currentExtractor.MaxPhraseDurationRaw
		defaults.ExtractorUseSpeakerDetection = currentExtractor.UseSpeakerDetection
		defaults.ExtractorPauseDurationRaw = currentExtractor.MaxPauseDurationRaw
		defaults.Save()
	End Sub

	Public Shared Sub LoadMatcherSettings(ByVal matcher As NMatcher)
		Dim defaults As Settings = Settings.Default
		Try
			matcher.VoicesUniquePhrasesOnly = defaults.MatcherUniquePhrasesOnly
		Catch
		End Try
	End Sub

	Public Shared Sub SaveMatcherSettings(ByVal matcher As NMatcher)
		Dim defaults As Settings = Settings.Default
		defaults.MatcherUniquePhrasesOnly = matcher.VoicesUniquePhrasesOnly

		defaults.Save()
	End Sub

End Class
End Namespace
