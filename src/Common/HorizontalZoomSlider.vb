Namespace Common
	''' <summary>
	''' Carries the new zoom, where 1.0 is 100%.
	''' </summary>
	Public Class ZoomEventArgs
		Inherits EventArgs

		Private ReadOnly _zoomValue As Single

		Public Sub New(ByVal zoomValue As Single)
			_zoomValue = zoomValue
		End Sub

		Public ReadOnly Property ZoomValue() As Single
			Get
				Return _zoomValue
			End Get
		End Property
	End Class

	''' <summary>
	''' A track bar and a number box in percent that together set a zoom value.
	''' </summary>
	Partial Public Class HorizontalZoomSlider
		Public Event ZoomValueChanged(ByVal sender As Object, ByVal e As ZoomEventArgs)

		Private _updating As Boolean

		Public Sub New()
			InitializeComponent()
		End Sub

		''' <summary>
		''' The zoom, where 1.0 is 100%.
		''' </summary>
		Public Property ZoomValue() As Single
			Get
				Return CSng(numUpDown.Value) / 100.0F
			End Get
			Set(ByVal value As Single)
				Dim percent As Decimal = Math.Max(numUpDown.Minimum, Math.Min(numUpDown.Maximum, CDec(Math.Round(value * 100.0F))))
				numUpDown.Value = percent
			End Set
		End Property

		Private Sub trackZoom_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles trackZoom.ValueChanged
			If Not _updating Then numUpDown.Value = trackZoom.Value
		End Sub

		Private Sub numUpDown_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles numUpDown.ValueChanged
			_updating = True
			trackZoom.Value = CInt(numUpDown.Value)
			_updating = False
			RaiseEvent ZoomValueChanged(Me, New ZoomEventArgs(ZoomValue))
		End Sub
	End Class
End Namespace
