' Stand-in for the SDK's face image record (Neurotec.Biometrics.Standards FCRecord, FcrFaceImage): ANSI INCITS
' 385-2004 and ISO/IEC 19794-5:2005, which lay the record out alike.
' Read: the facial record header (format identifier "FAC\0", version "010\0", 4-byte record length, number of
' facial images); per image the facial information block (facial record data length, number of feature points;
' gender, eye and hair colour, feature mask, expression, pose angles and their uncertainty skipped), the feature
' points (skipped), the image information block (face image type, image data type; width, height, colour space,
' source type, device type, quality skipped) and the image data. JPEG data becomes an image; JPEG 2000 is refused
' with an error.
Namespace Neurotec.Biometrics.Standards
	Public Class FCRecord
		Implements IDisposable

		Private ReadOnly _faceImages As New List(Of FcrFaceImage)()

		''' <summary>
		''' Both standards are read alike.
		''' </summary>
		Public Sub New(ByVal data As Byte(), ByVal standard As BdifStandard)
			Dim reader As New BdifReader(data)
			reader.ReadHeader("FAC", "010")
			reader.Limit(reader.ReadNumber(4))
			Dim count As Integer = CInt(reader.ReadNumber(2))
			For i As Integer = 1 To count
				Dim start As Integer = reader.Position
				Dim length As Long = reader.ReadNumber(4)
				Dim featurePoints As Long = reader.ReadNumber(2)
				reader.Skip(14) ' gender, eye colour, hair colour, feature mask, expression, pose angles, uncertainty
				reader.Skip(8 * featurePoints)
				reader.Skip(1) ' face image type
				Dim codec As String = If(reader.ReadNumber(1) = 1, "JPEG 2000", Nothing)
				reader.Skip(10) ' width, height, colour space, source type, device type, quality
				_faceImages.Add(New FcrFaceImage(New RecordImage(reader.ReadBytes(start + length - reader.Position), codec, 0, 0)))
			Next
		End Sub

		Public ReadOnly Property FaceImages() As IList(Of FcrFaceImage)
			Get
				Return _faceImages.AsReadOnly()
			End Get
		End Property

		''' <summary>
		''' The record holds only managed bytes.
		''' </summary>
		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class

	Public Class FcrFaceImage
		Private ReadOnly _image As RecordImage

		Friend Sub New(ByVal image As RecordImage)
			_image = image
		End Sub

		''' <summary>
		''' A new image decoded from the face image's data; the caller disposes it.
		''' </summary>
		Public Function ToNImage() As Neurotec.Images.NImage
			Return _image.ToNImage()
		End Function
	End Class
End Namespace
