Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Gui
Imports Neurotec.Images

Namespace Faces
''' <summary>
''' Wraps a face template and, when there is one, the image it came from and its detection details.
''' </summary>
Public Class FaceRecord
    Inherits AbstractBiometricRecord

    Private ReadOnly _template As NLTemplate
    Private ReadOnly _details As NleDetectionDetails()

    Public ReadOnly Property Template As NLTemplate
        Get
            Return _template
        End Get
    End Property

    ''' <summary>
    ''' The image and the details may be Nothing, as for faces loaded from a saved template.
    ''' </summary>
    Public Sub New(ByVal tmpl As NLTemplate, ByVal img As NImage, ByVal details As NleDetectionDetails())
        _template = tmpl
        _image = img
        _details = details
    End Sub

    Public Overrides Sub AddToTemplate(ByVal tmpl As NTemplate)
        ' The Faces part is created on demand; the records go in as copies, so this object still
        ' owns _template.
        If tmpl.Faces Is Nothing Then tmpl.AddFaces()
        If _template IsNot Nothing Then
            For Each rec As NLRecord In _template.Records
                tmpl.Faces.Records.AddCopy(rec)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The view is added to hostPanel; without an image it stays empty.
    ''' </summary>
    Public Overrides Function CreateView(ByVal hostPanel As Panel) As Object
        Dim view As New NLView()
        view.AutoScroll = True
        If _image IsNot Nothing Then view.Image = _image.ToBitmap()
        view.DetectionDetails = _details
        view.Dock = DockStyle.Fill
        hostPanel.Controls.Add(view)
        hostPanel.PerformLayout()
        Return view
    End Function

    Public Overrides Function ToString() As String
        Return "Face"
    End Function

    Public Overrides Sub Dispose()
        If _template IsNot Nothing Then _template.Dispose()
        MyBase.Dispose()
    End Sub
End Class
End Namespace
