Imports Neurotec.Biometrics
Namespace Matching
Friend Class Tools
    Public Shared Sub LoadMatcherSettings(ByVal matcher As NMatcher)
        Dim set1 As Settings = Settings.Default

        ' Each assignment is tried separately, so a missing or rejected stored value keeps the
        ' matcher's current setting.
        Try
            matcher.MatchingThreshold = set1.MatchingThreshold
        Catch
        End Try

        Try
            matcher.FusionType = set1.FusionType
        Catch
        End Try

    End Sub

    Public Shared Sub SaveMatcherSettings(ByVal matcher As NMatcher)
        Dim set1 As Settings = Settings.Default

        set1.MatchingThreshold = matcher.MatchingThreshold
        set1.FusionType = matcher.FusionType
        set1.Save()
    End Sub

End Class
End Namespace
