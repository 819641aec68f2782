' Stand-in for the SDK's slap segmentation (Neurotec.Biometrics.Tools NFSegment, NFSegmenter): cuts a slap image into equal vertical strips, one per finger present.
Imports Neurotec.Images

Namespace Neurotec.Biometrics.Tools
	''' <summary>
	''' One located finger: its position, whether it was found, and its box corners in image pixels.
	''' </summary>
	Public Structure NFSegment
		Public Property Position As NFPosition
		Public Property Status As NBiometricStatus
		Public Property TopLeft As PointF
		Public Property TopRight As PointF
		Public Property BottomRight As PointF
		Public Property BottomLeft As PointF
	End Structure

	Public NotInheritable Class NFSegmenter
		Private Sub New()
		End Sub

		''' <summary>
		''' Fingers left to right as a hand lies on the scanner (left four: little to index; right
		''' four: index to little; thumbs: left, right), minus the missing ones, each in its own
		''' strip. A strip is Ok when it has textured cells (its box is then around them), else BadObject.
		''' </summary>
		Public Shared Function Locate(ByVal image As NGrayscaleImage, ByVal position As NFPosition, ByVal missing As NFPosition()) As NFSegment()
			Dim fingers As NFPosition()
			Select Case position
				Case NFPosition.PlainLeftFourFingers
					fingers = {NFPosition.LeftLittleFinger, NFPosition.LeftRingFinger, NFPosition.LeftMiddleFinger, NFPosition.LeftIndexFinger}
				Case NFPosition.PlainRightFourFingers
					fingers = {NFPosition.RightIndexFinger, NFPosition.RightMiddleFinger, NFPosition.RightRingFinger, NFPosition.RightLittleFinger}
				Case NFPosition.PlainThumbs
					fingers = {NFPosition.LeftThumb, NFPosition.RightThumb}
				Case Else
					Throw New ArgumentException("Not a slap position: " & position.ToString(), "position")
			End Select
			Dim present As NFPosition() = fingers.Where(Function(p) missing Is Nothing OrElse Array.IndexOf(missing, p) < 0).ToArray()
			Dim width As Integer = CInt(image.Width)
			Dim segments(present.Length - 1) As NFSegment
			For i As Integer = 0 To present.Length - 1
				Dim left As Integer = i * width \ present.Length
				Dim strip As New Rectangle(left, 0, (i + 1) * width \ present.Length - left, CInt(image.Height))
				Dim box As Rectangle = FeatureMath.Union(FeatureMath.TexturedCells(image, strip))
				Dim found As Boolean = Not box.IsEmpty
				If Not found Then box = strip
				segments(i) = New NFSegment() With {.Position = present(i), .Status = If(found, NBiometricStatus.Ok, NBiometricStatus.BadObject),
					.TopLeft = New PointF(box.Left, box.Top), .TopRight = New PointF(box.Right, box.Top),
					.BottomRight = New PointF(box.Right, box.Bottom), .BottomLeft = New PointF(box.Left, box.Bottom)}
			Next
			Return segments
		End Function

		''' <summary>
		''' Crops the box around each segment's corners.
		''' </summary>
		Public Shared Function CutMultiple(ByVal image As NGrayscaleImage, ByVal segments As NFSegment()) As NGrayscaleImage()
			Return segments.Select(Function(s) Cut(image, s)).ToArray()
		End Function

		Private Shared Function Cut(ByVal image As NGrayscaleImage, ByVal segment As NFSegment) As NGrayscaleImage
			Dim corners As PointF() = {segment.TopLeft, segment.TopRight, segment.BottomRight, segment.BottomLeft}
			Dim box As Rectangle = Rectangle.FromLTRB(CInt(corners.Min(Function(c) c.X)), CInt(corners.Min(Function(c) c.Y)), CInt(corners.Max(Function(c) c.X)), CInt(corners.Max(Function(c) c.Y)))
			box.Intersect(FeatureMath.Bounds(image))
			Dim source As Byte() = image.Pixels, width As Integer = CInt(image.Width)
			Dim pixels(box.Width * box.Height - 1) As Byte
			For y As Integer = 0 To box.Height - 1
				Array.Copy(source, (box.Top + y) * width + box.Left, pixels, y * box.Width, box.Width)
			Next
			Return New NGrayscaleImage(box.Width, box.Height, pixels)
		End Function
	End Class
End Namespace
