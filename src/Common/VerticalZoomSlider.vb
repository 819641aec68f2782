' A control class whose constructor only calls InitializeComponent.
Namespace Common
Partial Public Class VerticalZoomSlider

	Public Sub New()
		InitializeComponent()
	End Sub

End Class
End Namespace
