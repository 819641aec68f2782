' Keeps one shared palm extractor and copies extractor and matcher parameters to and from the
' application's stored Settings. Save methods copy the parameters into Settings and persist them
' with one Save call. Load methods apply each stored value in its own Try block, so a rejected
' value is skipped while the others still load.
Imports Neurotec.Biometrics
Imports Neurotec.Images
Imports System.Windows.Forms


Namespace Palms
Class Tools
	Private Shared _extractor As NFExtractor = Nothing
	Public Shared ReadOnly Property Extractor() As NFExtractor
		Get
			' Created on first read and reused afterwards, so later reads reach the same
			' configured instance.
			If _extractor Is Nothing Then
				_extractor = New NFExtractor(True)
			End If
			Return _extractor
		End Get
	End Property

	Public Shared Sub SaveExtractorSettings()
		Dim e As NFExtractor = Extractor
		Dim s As Settings = Settings.Default
		s.ExtractorMinimalMinutiaeCount = e.MinMinutiaCount
		s.ExtractorUseQuality = e.UseQuality
		s.ExtractorReturnedImage = e.ReturnedImage
		s.ExtractorRidgeCounts = e.ExtractedRidgeCounts
		s.Save()
	End Sub

	Public Shared Sub LoadExtractorSettings()
		Dim e As NFExtractor = Extractor
		Dim s As Settings = Settings.Default

		' Resetting first means a stored value that fails to apply leaves the default, not an
		' earlier setting.
		e.Reset()

		Try
			e.ReturnedImage = s.ExtractorReturnedImage
		Catch
		End Try
		Try
			e.UseQuality = s.ExtractorUseQuality
		Catch
		End Try
		Try
			e.MinMinutiaCount = s.ExtractorMinimalMinutiaeCount
		Catch
		End Try
		Try
			e.ExtractedRidgeCounts = s.ExtractorRidgeCounts
		Catch
		End Try
	End Sub

	''' <summary>
	''' The matcher is not reset, so a rejected value keeps its current setting.
	''' </summary>
	Public Shared Sub LoadMatcherSettings(ByVal matcher As NMatcher)
		Dim s As Settings = Settings.Default

		Try
			matcher.PalmsMatchingSpeed = s.MatcherSpeed
		Catch
		End Try

		Try
			matcher.PalmsMaximalRotation = s.MatcherMaximalRotation
		Catch
		End Try

		Try
			matcher.PalmsMinMatchedCount = s.MatcherMinimalMatchedPalmsCount
		Catch
		End Try

		Try
			matcher.PalmsMinMatchedCountThreshold = s.MatcherMinimalMatchedPalmsThreshold
		Catch
		End Try
	End Sub

	Public Shared Sub SaveMatcherSettings(ByVal matcher As NMatcher)
		Dim s As Settings = Settings.Default
		s.MatcherMaximalRotation = matcher.PalmsMaximalRotation
		s.MatcherMinimalMatchedPalmsCount = matcher.PalmsMinMatchedCount
		s.MatcherMinimalMatchedPalmsThreshold = matcher.PalmsMinMatchedCountThreshold
		s.MatcherSpeed = matcher.PalmsMatchingSpeed
		s.Save()
	End Sub

End Class
End Namespace
