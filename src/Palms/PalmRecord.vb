' Represents a palm template and its images by reusing the finger record class, passing True to
' its base constructor, and labels itself with the template's position.
Imports Neurotec.Biometrics
Imports Neurotec.Images
Imports Neurotec.Samples.Fingers

Namespace Palms
Public Class PalmRecord
    Inherits FingerRecord
    Public Sub New(rec As NFRecord, originalImg As NImage, image As NImage)
        MyBase.New(rec, originalImg, image, True)
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("Palm [{0}]", Template.Position)
    End Function
End Class

End Namespace
