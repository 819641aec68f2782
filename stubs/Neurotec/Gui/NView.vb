' Stand-in for the SDK's view base control and about box (Neurotec.Gui): a double-buffered, scrollable control that draws an image scaled by Zoom.
Namespace Neurotec.Gui
	''' <summary>
	''' Draws the shown image at the top left, scaled by Zoom, then the overlay of the derived view.
	''' The scroll area follows the scaled image size.
	''' </summary>
	Public Class NView
		Inherits ScrollableControl

		Private _image As Bitmap
		Private _zoom As Single = 1

		Public Sub New()
			SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
		End Sub

		Public Property Image() As Bitmap
			Get
				Return _image
			End Get
			Set(ByVal value As Bitmap)
				_image = value
				UpdateView()
			End Set
		End Property

		Public Property Zoom() As Single
			Get
				Return _zoom
			End Get
			Set(ByVal value As Single)
				_zoom = value
				UpdateView()
			End Set
		End Property

		''' <summary>
		''' The bitmap that is drawn; Image unless a derived view chooses another.
		''' </summary>
		Protected Overridable ReadOnly Property ShownBitmap() As Bitmap
			Get
				Return _image
			End Get
		End Property

		''' <summary>
		''' Called after anything that is drawn changes.
		''' </summary>
		Protected Sub UpdateView()
			Dim shown As Bitmap = ShownBitmap
			AutoScrollMinSize = If(shown Is Nothing, Size.Empty, New Size(CInt(shown.Width * _zoom), CInt(shown.Height * _zoom)))
			Invalidate()
		End Sub

		Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
			MyBase.OnPaint(e)
			Dim shown As Bitmap = ShownBitmap
			If shown Is Nothing Then Return
			e.Graphics.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
			e.Graphics.ScaleTransform(_zoom, _zoom)
			e.Graphics.DrawImage(shown, 0, 0, shown.Width, shown.Height)
			DrawOverlay(e.Graphics)
		End Sub

		''' <summary>
		''' Draws over the image, in image pixel coordinates.
		''' </summary>
		Protected Overridable Sub DrawOverlay(ByVal g As Graphics)
		End Sub

		''' <summary>
		''' A pen whose width stays the same on screen at any zoom.
		''' </summary>
		Protected Function ScreenPen(ByVal color As Color, ByVal width As Single) As Pen
			Return New Pen(color, width / Math.Max(_zoom, 0.01F))
		End Function
	End Class

	''' <summary>
	''' A small modal dialog naming the program, with an OK button.
	''' </summary>
	Public NotInheritable Class AboutBox
		Private Sub New()
		End Sub

		Public Shared Sub Show(ByVal owner As IWin32Window)
			Using form As New Form(), label As New Label(), ok As New Button()
				form.Text = "About"
				form.FormBorderStyle = FormBorderStyle.FixedDialog
				form.MinimizeBox = False
				form.MaximizeBox = False
				form.ShowInTaskbar = False
				form.StartPosition = FormStartPosition.CenterParent
				form.ClientSize = New Size(300, 110)
				label.Text = "Biometric enrollment wizard"
				label.TextAlign = ContentAlignment.MiddleCenter
				label.SetBounds(10, 15, 280, 40)
				ok.Text = "OK"
				ok.DialogResult = DialogResult.OK
				ok.SetBounds(112, 70, 75, 25)
				form.Controls.Add(label)
				form.Controls.Add(ok)
				form.AcceptButton = ok
				form.ShowDialog(owner)
			End Using
		End Sub
	End Class
End Namespace
