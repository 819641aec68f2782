Public Class Wrapper(Of wrapperType)
	Private _value As wrapperType
	Private _displayName As String

	Public ReadOnly Property Value() As wrapperType
		Get
			Return _value
		End Get
	End Property

	Public Sub New(ByVal value As wrapperType, ByVal displayName As String)
		Me._value = value
		Me._displayName = displayName
	End Sub

	''' <summary>
	''' List controls show ToString, so the display name appears instead of the wrapped value.
	''' </summary>
	Public Overrides Function ToString() As String
		Return Me._displayName
	End Function

	''' <summary>
	''' The hash follows the wrapped value and throws when that value is Nothing.
	''' </summary>
	Public Overrides Function GetHashCode() As Integer
		Return _value.GetHashCode()
	End Function

	''' <summary>
	''' Equal to a Wrapper with an equal value and to a raw value equal to the wrapped one, so
	''' that list controls find an item by either.
	''' </summary>
	Public Overrides Function Equals(ByVal obj As Object) As Boolean
		Dim other As Wrapper(Of wrapperType) = TryCast(obj, Wrapper(Of wrapperType))
		If other IsNot Nothing Then Return Object.Equals(_value, other._value)
		Return Object.Equals(_value, obj)
	End Function
End Class
