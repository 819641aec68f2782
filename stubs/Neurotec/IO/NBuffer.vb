' Stand-in for the SDK's byte buffer (Neurotec.IO).
Namespace Neurotec.IO
	Public Class NBuffer
		Private ReadOnly _data As Byte()

		Public Sub New(ByVal data As Byte())
			If data Is Nothing Then Throw New ArgumentNullException("data")
			_data = CType(data.Clone(), Byte())
		End Sub

		Public ReadOnly Property Size() As Integer
			Get
				Return _data.Length
			End Get
		End Property

		Public Function ToByteArray() As Byte()
			Return CType(_data.Clone(), Byte())
		End Function
	End Class
End Namespace
