' Copies the matching threshold and fusion type between Settings.Default and an NMatcher. Loading
' skips any value that fails to read or apply and keeps the matcher's own value; saving writes
' both and persists them at once.
Imports Neurotec.Biometrics
Namespace Matching
Friend Class Tools
    Public Shared Sub LoadMatcherSettings(ByVal matcher As NMatcher)
        Dim appSettings As Settings = Settings.Default

        Try
            matcher.MatchingThreshold = appSettings.MatchingThreshold
        Catch
        End Try

        Try
            matcher.FusionType = appSettings.FusionType
        Catch
        End Try

    End Sub

    Public Shared Sub SaveMatcherSettings(ByVal matcher As NMatcher)
        Dim appSettings As Settings = Settings.Default

        appSettings.MatchingThreshold = matcher.MatchingThreshold
        appSettings.FusionType = matcher.FusionType
        appSettings.Save()
    End Sub

End Class
End Namespace
