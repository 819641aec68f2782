' Stand-in for the SDK's biometric views (Neurotec.Biometrics.Gui): finger, face and iris views that draw their image with a simple overlay.
Imports Neurotec.Gui

Namespace Neurotec.Biometrics.Gui
	Public Enum ShownImage
		Original = 0
		Result = 1
	End Enum

	Public Enum MinutiaNumberDiplayFormat
		None = 0
		Normal = 1
	End Enum

	''' <summary>
	''' Shows the original image or the result image, as ShownImage says.
	''' </summary>
	Public Class NFingerView
		Inherits NView

		Private _resultImage As Bitmap
		Private _shownImage As ShownImage = Global.Neurotec.Biometrics.Gui.ShownImage.Original

		Public Property ResultImage() As Bitmap
			Get
				Return _resultImage
			End Get
			Set(ByVal value As Bitmap)
				_resultImage = value
				UpdateView()
			End Set
		End Property

		Public Property ShownImage() As ShownImage
			Get
				Return _shownImage
			End Get
			Set(ByVal value As ShownImage)
				_shownImage = value
				UpdateView()
			End Set
		End Property

		Protected Overrides ReadOnly Property ShownBitmap() As Bitmap
			Get
				Return If(_shownImage = Global.Neurotec.Biometrics.Gui.ShownImage.Result, _resultImage, Image)
			End Get
		End Property
	End Class

	''' <summary>
	''' A finger view that keeps its template and the colours and font a designer sets; the stand-in
	''' draws no minutiae, so they are plain properties.
	''' </summary>
	Public Class NFView
		Inherits NFingerView

		Public Property Template As NFRecord
		Public Property MinutiaColor As Color = Color.Red
		Public Property NeighborMinutiaColor As Color = Color.Orange
		Public Property SelectedMinutiaColor As Color = Color.Magenta
		Public Property SingularPointColor As Color = Color.Red
		Public Property SelectedSingularPointColor As Color = Color.Magenta
		Public Property TreeColor As Color = Color.Crimson
		Public Property TreeWidth As Integer = 2
		Public Property TreeMinutiaNumberDiplayFormat As MinutiaNumberDiplayFormat = MinutiaNumberDiplayFormat.None
		Public Property TreeMinutiaNumberFont As Font
	End Class

	''' <summary>
	''' Draws each detected face's rectangle and eye centres over the image.
	''' </summary>
	Public Class NLView
		Inherits NView

		Private _detectionDetails As NleDetectionDetails()

		Public Property DetectionDetails() As NleDetectionDetails()
			Get
				Return _detectionDetails
			End Get
			Set(ByVal value As NleDetectionDetails())
				_detectionDetails = value
				Invalidate()
			End Set
		End Property

		Public Property FaceIds As String()

		Protected Overrides Sub DrawOverlay(ByVal g As Graphics)
			If _detectionDetails Is Nothing Then Return
			Using pen As Pen = ScreenPen(Color.Lime, 2)
				For Each details As NleDetectionDetails In _detectionDetails
					If details Is Nothing OrElse Not details.FaceAvailable Then Continue For
					g.DrawRectangle(pen, details.Face)
					For Each eye As Point In New Point() {details.LeftEyeCenter, details.RightEyeCenter}
						If Not eye.IsEmpty Then g.DrawEllipse(pen, eye.X - 3, eye.Y - 3, 6, 6)
					Next
				Next
			End Using
		End Sub
	End Class

	''' <summary>
	''' Draws the inner and outer iris boundaries of SegmentationDetails over the image.
	''' </summary>
	Public Class NEView
		Inherits NView

		Private _segmentationDetails As NeeSegmentationDetails

		Public Property OuterBoundaryColor As Color = Color.Yellow
		Public Property OuterBoundaryWidth As Integer = 2

		Public Property SegmentationDetails() As NeeSegmentationDetails
			Get
				Return _segmentationDetails
			End Get
			Set(ByVal value As NeeSegmentationDetails)
				_segmentationDetails = value
				Invalidate()
			End Set
		End Property

		Protected Overrides Sub DrawOverlay(ByVal g As Graphics)
			Dim d As NeeSegmentationDetails = _segmentationDetails
			If d Is Nothing Then Return
			Using outer As Pen = ScreenPen(OuterBoundaryColor, OuterBoundaryWidth), inner As Pen = ScreenPen(Color.Red, OuterBoundaryWidth)
				Circle(g, outer, d.OuterBoundaryCenter, d.OuterBoundaryRadius)
				Circle(g, inner, d.InnerBoundaryCenter, d.InnerBoundaryRadius)
			End Using
		End Sub

		Private Shared Sub Circle(ByVal g As Graphics, ByVal pen As Pen, ByVal center As Point, ByVal radius As Integer)
			If radius > 0 Then g.DrawEllipse(pen, center.X - radius, center.Y - radius, 2 * radius, 2 * radius)
		End Sub
	End Class
End Namespace
