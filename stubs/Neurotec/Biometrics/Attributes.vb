' Stand-in for the SDK's per-object capture attributes (Neurotec.Biometrics.NBiometricAttributes, NEAttributes) that scanners report.
Namespace Neurotec.Biometrics
	''' <summary>
	''' One finger or palm seen by a scanner, with its status.
	''' </summary>
	Public Class NBiometricAttributes
		Private ReadOnly _position As NFPosition
		Private ReadOnly _status As NBiometricStatus

		Public Sub New(ByVal position As NFPosition, ByVal status As NBiometricStatus)
			_position = position
			_status = status
		End Sub

		Public ReadOnly Property Position() As NFPosition
			Get
				Return _position
			End Get
		End Property

		Public ReadOnly Property Status() As NBiometricStatus
			Get
				Return _status
			End Get
		End Property
	End Class

	''' <summary>
	''' One eye in an iris scanner's image: which eye, and where it lies in the image.
	''' </summary>
	Public Class NEAttributes
		Private ReadOnly _position As NEPosition
		Private ReadOnly _boundingRect As Rectangle

		Public Sub New(ByVal position As NEPosition, ByVal boundingRect As Rectangle)
			_position = position
			_boundingRect = boundingRect
		End Sub

		Public ReadOnly Property Position() As NEPosition
			Get
				Return _position
			End Get
		End Property

		Public ReadOnly Property BoundingRect() As Rectangle
			Get
				Return _boundingRect
			End Get
		End Property
	End Class
End Namespace
