Imports Neurotec.Biometrics

Namespace Faces
''' <summary>
''' Shared helpers that copy face extractor and matcher options to and from the user settings.
''' </summary>
Friend Class Tools
	Private Shared _extractor As NLExtractor = Nothing

	''' <summary>
	''' Created on first use and then shared, so the pages and the settings panel act on one
	''' extractor.
	''' </summary>
	Public Shared ReadOnly Property Extractor() As NLExtractor
		Get
			If _extractor Is Nothing Then
				_extractor = New NLExtractor()
			End If
			Return _extractor
		End Get
	End Property

	''' <summary>
	''' The number of frames a live enrollment takes: the extractor's stream length, which the
	''' panel sets and LoadExtractorSettings restores.
	''' </summary>
	Public Shared ReadOnly Property LiveEnrolFrameCount() As Integer
		Get
			Return Extractor.MaxStreamDurationInFrames
		End Get
	End Property

	Public Shared ReadOnly Property EnrollTemplateSize() As NleTemplateSize
		Get
			Return Settings.Default.EnrollTemplateSize
		End Get
	End Property

	Public Shared ReadOnly Property IdentificationTemplateSize() As NleTemplateSize
		Get
			Return Settings.Default.IdentificationTemplateSize
		End Get
	End Property

	''' <summary>
	''' Applies the stored values to Extractor, each in its own Try, so a missing or rejected value
	''' keeps the extractor's own. The template sizes and the detect-all-features flag are not
	''' extractor values and are handed back instead.
	''' </summary>
	Public Shared Sub LoadExtractorSettings(ByRef enrollTemplateSize As NleTemplateSize, ByRef identificationTemplateSize As NleTemplateSize, ByRef detectAllFeatures As Boolean)
		Dim s As Settings = Settings.Default
		With Extractor
			Try
				.FaceConfidenceThreshold = s.ExtractorFaceConfidence
			Catch
			End Try
			Try
				.FaceQualityThreshold = s.ExtractorFaceQuality
			Catch
			End Try
			Try
				.MinIod = s.ExtractorMinIod
			Catch
			End Try
			Try
				.MaxIod = s.ExtractorMaxIod
			Catch
			End Try
			Try
				.MaxRollAngleDeviation = s.ExtractorMaxRollAngleDeviation
			Catch
			End Try
			Try
				.MaxYawAngleDeviation = s.ExtractorMaxYawAngle
			Catch
			End Try
			Try
				.FavorLargestFace = s.ExtractorFavorLargestFace
			Catch
			End Try
			Try
				.UseLivenessCheck = s.ExtractorUseLivenessCheck
			Catch
			End Try
			Try
				.LivenessThreshold = s.ExtractorLivenessCheckThreshold
			Catch
			End Try
			Try
				.MaxStreamDurationInFrames = s.ExtractorLiveEnrollFrameCount
			Catch
			End Try
		End With
		Try
			enrollTemplateSize = s.EnrollTemplateSize
		Catch
		End Try
		Try
			identificationTemplateSize = s.IdentificationTemplateSize
		Catch
		End Try
		Try
			detectAllFeatures = s.ExtractorDetectAllFeaturesNonLive
		Catch
		End Try
	End Sub

	''' <summary>
	''' Stores the extractor's present values, which are the ones it accepted, and the three
	''' arguments.
	''' </summary>
	Public Shared Sub SaveExtractorSettings(ByVal enrollTemplateSize As NleTemplateSize, ByVal identificationTemplateSize As NleTemplateSize, ByVal detectAllFeatures As Boolean)
		Dim s As Settings = Settings.Default
		With Extractor
			s.ExtractorFaceConfidence = .FaceConfidenceThreshold
			s.ExtractorFaceQuality = .FaceQualityThreshold
			s.ExtractorMinIod = .MinIod
			s.ExtractorMaxIod = .MaxIod
			s.ExtractorMaxRollAngleDeviation = .MaxRollAngleDeviation
			s.ExtractorMaxYawAngle = .MaxYawAngleDeviation
			s.ExtractorFavorLargestFace = .FavorLargestFace
			s.ExtractorUseLivenessCheck = .UseLivenessCheck
			s.ExtractorLivenessCheckThreshold = .LivenessThreshold
			s.ExtractorLiveEnrollFrameCount = .MaxStreamDurationInFrames
		End With
		s.EnrollTemplateSize = enrollTemplateSize
		s.IdentificationTemplateSize = identificationTemplateSize
		s.ExtractorDetectAllFeaturesNonLive = detectAllFeatures
		s.Save()
	End Sub

	Public Shared Sub LoadMatcherSettings(ByVal matcher As NMatcher)
		Dim s As Settings = Settings.Default
		' A rejected or missing value leaves the matcher's current setting in place.
		Try
			matcher.FacesMatchingSpeed = s.MatcherSpeed
		Catch
		End Try
		Try
			matcher.FacesMatchingThresholdNew = s.MatcherThreshold
		Catch
		End Try
	End Sub

	Public Shared Sub SaveMatcherSettings(ByVal matcher As NMatcher)
		Dim s As Settings = Settings.Default
		s.MatcherSpeed = matcher.FacesMatchingSpeed
		s.MatcherThreshold = matcher.FacesMatchingThresholdNew
		s.Save()
	End Sub
End Class
End Namespace
