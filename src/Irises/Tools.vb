' Keeps one lazily created iris extractor for the application and copies extractor and matcher
' parameters to and from Settings.Default. Each Load method applies stored values one at a time
' inside its own empty Try, so a stored value that is invalid or missing is skipped and the target
' keeps its current value. Each Save method copies all values without checks and then calls Save
' to persist them. The matcher is passed in by the caller, while the extractor is always the
' shared one.
Imports Neurotec.Biometrics

Namespace Irises
Friend Class Tools
    Private Shared m_extractor As Neurotec.Biometrics.NEExtractor = Nothing

    ''' <summary>
    ''' The extractor is created on first access and then reused, so every caller shares its
    ''' settings.
    ''' </summary>
    Public Shared ReadOnly Property Extractor() As Neurotec.Biometrics.NEExtractor
        Get
            If m_extractor Is Nothing Then
                m_extractor = New Neurotec.Biometrics.NEExtractor()
            End If
            Return m_extractor
        End Get
    End Property

    Public Shared Sub LoadExtractorSettings()
        Dim appSettings As Settings = Settings.Default
        ' Going through the Extractor property creates the extractor if it does not exist yet.
        With Extractor
            Try
                .Deinterlace = appSettings.ExtractorDeinterlace
            Catch
            End Try
            Try
                .InnerBoundaryFrom = appSettings.ExtractorInnerBoundaryFrom
            Catch
            End Try
            Try
                .InnerBoundaryTo = appSettings.ExtractorInnerBoundaryTo
            Catch
            End Try
            Try
                .OuterBoundaryFrom = appSettings.ExtractorOuterBoundaryFrom
            Catch
            End Try
            Try
                .OuterBoundaryTo = appSettings.ExtractorOuterBoundaryTo
            Catch
            End Try
        End With
    End Sub

    Public Shared Sub SaveExtractorSettings()
        Dim appSettings As Settings = Settings.Default
        With Extractor
            ' These values come from the live extractor, so anything it rejected earlier is not
            ' stored here.
            appSettings.ExtractorDeinterlace = .Deinterlace
            appSettings.ExtractorInnerBoundaryFrom = .InnerBoundaryFrom
            appSettings.ExtractorInnerBoundaryTo = .InnerBoundaryTo
            appSettings.ExtractorOuterBoundaryFrom = .OuterBoundaryFrom
            appSettings.ExtractorOuterBoundaryTo = .OuterBoundaryTo
        End With
        appSettings.Save()
    End Sub

    ''' <summary>
    ''' Works on whatever matcher the caller passes. MatcherParametersPanel passes the shared local
    ''' matcher.
    ''' </summary>
    Public Shared Sub LoadMatcherSettings(ByVal matcher As NMatcher)
        Dim appSettings As Settings = Settings.Default
        Try
            matcher.IrisesMatchingSpeed = appSettings.MatcherSpeed
        Catch
        End Try
        Try
            matcher.IrisesMatchingThreshold = appSettings.MatcherThreshold
        Catch
        End Try
        Try
            matcher.IrisesMaximalRotation = appSettings.MatcherMaxRotation
        Catch
        End Try
        Try
            matcher.IrisesMinMatchedCount = appSettings.MatcherMinMatchedIrisCount
        Catch
        End Try
        Try
            matcher.IrisesMinMatchedCountThreshold = appSettings.MatcherMinMatchedIrisCountThreshold
        Catch
        End Try
    End Sub

    Public Shared Sub SaveMatcherSettings(ByVal matcher As NMatcher)
        Dim appSettings As Settings = Settings.Default
        appSettings.MatcherSpeed = matcher.IrisesMatchingSpeed
        appSettings.MatcherThreshold = matcher.IrisesMatchingThreshold
        appSettings.MatcherMaxRotation = matcher.IrisesMaximalRotation
        appSettings.MatcherMinMatchedIrisCount = matcher.IrisesMinMatchedCount
        appSettings.MatcherMinMatchedIrisCountThreshold = matcher.IrisesMinMatchedCountThreshold
        ' Save persists the user-scoped values, and a later LoadMatcherSettings reads them back
        ' into a matcher.
        appSettings.Save()
    End Sub
End Class
End Namespace
