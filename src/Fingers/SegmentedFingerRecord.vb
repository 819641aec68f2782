Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Gui
Imports Neurotec.Drawing
Imports Neurotec.Images
Imports Neurotec.Biometrics.Tools

Namespace Fingers
	'Holds information that describes a segmented fingerprint image and the fingers found in this image.
	'Even though individual finger information is stored as separate instances of FingerRecord class in the SegmentedFingers list,
	'this class instance provides global information (finger positions in the image and resulting template) that is used to draw outlines
	'around segmented fingers on the source image.
	Friend Class SegmentedFingerRecord
		Inherits FingerRecord
		Private _segmentedFingers As List(Of FingerRecord)
		Private _segments As List(Of NFSegment)
		Private _position As NFPosition

		' Gets or sets list of Fingers that has been found in segmented fingerprint image
		Public Property SegmentedFingers() As List(Of FingerRecord)
			Get
				Return _segmentedFingers
			End Get
			Set(ByVal value As List(Of FingerRecord))
				_segmentedFingers = value
			End Set
		End Property

		' Gets or sets list of NFSegment structures that describes each segmented finger.
		Public Property Segments() As List(Of NFSegment)
			Get
				Return _segments
			End Get
			Set(ByVal value As List(Of NFSegment))
				_segments = value
			End Set
		End Property

		''' <summary>
		''' The arrays are copied into new lists, so later changes to the caller's arrays do not
		''' reach this record. The base record gets no template, and position is kept so ToString
		''' has a label until a template exists.
		''' </summary>
		Public Sub New(ByVal position As NFPosition, ByVal originalBmp As NImage, ByVal bmp As NImage, ByVal segmentedFingers() As FingerRecord, ByVal segments() As NFSegment)
			MyBase.New(Nothing, originalBmp, bmp, False)
			_segmentedFingers = New List(Of FingerRecord)(segmentedFingers)
			_segments = New List(Of NFSegment)(segments)
			_position = position
		End Sub

		''' <summary>
		''' Without a template of its own, each segmented finger adds its own record. Otherwise a
		''' copy of Template is added instead. The Fingers collection is created first if tmpl has
		''' none.
		''' </summary>
		Public Overrides Sub AddToTemplate(ByVal tmpl As NTemplate)

			If tmpl.Fingers Is Nothing Then
				tmpl.AddFingers()
			End If

			If Template Is Nothing Then

				For Each fr As FingerRecord In _segmentedFingers
					fr.AddToTemplate(tmpl)
				Next
			Else
				tmpl.Fingers.Records.AddCopy(Template)
			End If

		End Sub


		Public Overrides Function CreateView(ByVal hostPanel As Panel) As Object

			' With no segment list, an NFView shows the image with the template drawn over it.
			' With segments, a zoomed PictureBox is used so pbox_Paint can draw each finger's
			' outline.
			If _segments Is Nothing Then
				Dim v As New NFView()
				v.Image = _image.ToBitmap()
				v.Template = Template
				v.Dock = DockStyle.Fill
				v.AutoScroll = True
				hostPanel.Controls.Add(v)
				hostPanel.PerformLayout()
				hostPanel.Invalidate()
				Return v
			Else
				Dim box As New PictureBox()
				box.Dock = DockStyle.Fill
				box.SizeMode = PictureBoxSizeMode.Zoom
				AddHandler box.Paint, AddressOf pbox_Paint
				box.Image = _image.ToBitmap()
				hostPanel.Controls.Add(box)
				hostPanel.PerformLayout()
				hostPanel.Invalidate()
				Return box
			End If

		End Function

		Public Overrides Function ToString() As String
			If Template IsNot Nothing Then
				Return String.Format("Finger [{0}]", Template.Position)
			Else
				Return String.Format("Finger [{0}]", _position)
			End If
		End Function

		Private Sub pbox_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)

			Dim box As PictureBox = TryCast(sender, PictureBox)
			Dim img As NImage = _image
			If Not img Is Nothing Then
				If _segments IsNot Nothing Then
					Dim xOffset As Single
					Dim yOffset As Single
					Dim xScale As Single = 1
					Dim yScale As Single = 1

					' Zoom mode fits the whole image and keeps its aspect ratio, so one scale, the
					' larger of the two ratios, applies to both axes. For example, an 800x600
					' image in a 400x400 box gives ratios 2 and 1.5, so the scale is 2. The drawn
					' size is then 400x300, and yOffset is (400 - 300) / 2 = 50.
					yScale = Math.Max(CSng(img.Width) / box.ClientSize.Width, CSng(img.Height) / box.ClientSize.Height)
					xScale = yScale
					xOffset = (box.ClientSize.Width - (CSng(img.Width) / xScale)) / 2
					yOffset = (box.ClientSize.Height - (CSng(img.Height) / yScale)) / 2
					For i As Integer = 0 To _segments.Count - 1
						' There are five points because the last one repeats TopLeft. DrawLines
						' does not close the shape by itself, and without the repeat the left edge
						' would be missing.
						Dim points As PointF() = New PointF(4) {}
						points(0) = _segments(i).TopLeft
						points(1) = _segments(i).TopRight
						points(2) = _segments(i).BottomRight
						points(3) = _segments(i).BottomLeft
						points(4) = _segments(i).TopLeft

						' Segment corners are in image pixels. They are scaled down first, then
						' shifted by the centring offset.
						For j As Integer = 0 To points.Length - 1
							points(j).X /= xScale
							points(j).Y /= yScale
							points(j).X += xOffset
							points(j).Y += yOffset
						Next

						Using pen As New Pen(Color.Red)
							e.Graphics.DrawLines(pen, points)
						End Using
					Next
				End If
			End If
		End Sub

		''' <summary>
		''' Each record in SegmentedFingers is disposed along with this one, so they must not be
		''' used after this call.
		''' </summary>
		Public Overrides Sub Dispose()
			If _segmentedFingers IsNot Nothing Then
				For Each finger As FingerRecord In _segmentedFingers
					finger.Dispose()
				Next
			End If
		End Sub
	End Class
End Namespace
