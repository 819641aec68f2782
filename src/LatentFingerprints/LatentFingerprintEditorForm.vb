Imports Neurotec.Biometrics
Imports Neurotec.Images

Namespace LatentFingerprints
	''' <summary>
	''' Shows a fingerprint image with its template, lets the user turn the image or stretch its
	''' contrast, and extracts the template again from the edited image. OK hands back both.
	''' </summary>
	Public Class LatentFingerprintEditorForm
		Private _image As NGrayscaleImage
		Private _template As NFRecord

		Public Sub New()
			InitializeComponent()
		End Sub

		''' <summary>
		''' The image being edited, kept as a grey copy of the one given.
		''' </summary>
		Public Property FingerprintImage() As NImage
			Get
				Return _image
			End Get
			Set(ByVal value As NImage)
				_image = Utilities.ConvertImage(value)
				nfView.Image = _image.ToBitmap()
			End Set
		End Property

		Public Property Template() As NFRecord
			Get
				Return _template
			End Get
			Set(ByVal value As NFRecord)
				_template = value
				nfView.Template = value
			End Set
		End Property

		Public Property FingerprintPosition() As NFPosition
		Public Property ImpressionType() As NFImpressionType
		''' <summary>
		''' Chooses the palm extractor instead of the finger one.
		''' </summary>
		Public Property IsPalm() As Boolean

		''' <summary>
		''' Turns the image a quarter clockwise.
		''' </summary>
		Private Sub btnRotate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRotate.Click
			Dim w As Integer = CInt(_image.Width), h As Integer = CInt(_image.Height), p As Byte() = _image.Pixels
			Dim rotated(p.Length - 1) As Byte
			For i As Integer = 0 To rotated.Length - 1
				rotated(i) = p((h - 1 - i Mod h) * w + i \ h)
			Next
			FingerprintImage = New NGrayscaleImage(h, w, rotated)
		End Sub

		''' <summary>
		''' Spreads the grey values over the whole 0-255 range; an image of one grey stays as it is.
		''' </summary>
		Private Sub btnStretch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStretch.Click
			Dim low As Integer = _image.Pixels.Min(), high As Integer = _image.Pixels.Max()
			If high > low Then FingerprintImage = New NGrayscaleImage(CInt(_image.Width), CInt(_image.Height), _image.Pixels.Select(Function(p) CByte((p - low) * 255 \ (high - low))).ToArray())
		End Sub

		''' <summary>
		''' On failure the status is shown and the previous template stays.
		''' </summary>
		Private Sub btnExtract_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExtract.Click
			Dim extractor As NFExtractor = If(IsPalm, Palms.Tools.Extractor, Fingers.Tools.Extractor)
			Dim status As NfeExtractionStatus
			Dim record As NFRecord = extractor.Extract(_image, FingerprintPosition, ImpressionType, status)
			If status <> NfeExtractionStatus.TemplateCreated Then
				Utilities.ShowError("Template extraction failed: {0}", status)
			Else
				Template = record
			End If
		End Sub
	End Class
End Namespace
