' Stand-in for the SDK's iris image record (Neurotec.Biometrics.Standards IIRecord, IirIrisImage): ANSI INCITS
' 379-2004 and ISO/IEC 19794-6:2005 (rectilinear images).
' Read: the general header (format identifier "IIR\0", version "010\0", 4-byte record length, capture device id,
' number of iris biometric subtypes, record header length, image property bits and iris diameter skipped, image
' format, raw image width and height, intensity depth; the rest of the header, up to the record header length it
' gives, skipped); per subtype the subtype header (eye, number of images) and per image the image header (sequence
' number, quality, rotation angle and uncertainty skipped; image length) and the image data. JPEG data (and 8-bit
' raw grey pixels) becomes an image; raw colour, JPEG-LS and JPEG 2000 are refused with an error.
Namespace Neurotec.Biometrics.Standards
	Public Class IIRecord
		Implements IDisposable

		Private ReadOnly _irisImages As New List(Of IirIrisImage)()

		''' <summary>
		''' Both standards are read alike; the header length field says where the subtypes begin.
		''' </summary>
		Public Sub New(ByVal data As Byte(), ByVal standard As BdifStandard)
			Dim reader As New BdifReader(data)
			reader.ReadHeader("IIR", "010")
			reader.Limit(reader.ReadNumber(4))
			reader.Skip(2) ' capture device id
			Dim subtypes As Integer = CInt(reader.ReadNumber(1))
			Dim headerLength As Long = reader.ReadNumber(2)
			reader.Skip(4) ' image property bit field, iris diameter
			Dim format As Long = reader.ReadNumber(2)
			Dim width As Integer = CInt(reader.ReadNumber(2)), height As Integer = CInt(reader.ReadNumber(2))
			Dim depth As Long = reader.ReadNumber(1)
			Dim codec As String = Nothing
			Select Case format
				Case 2 : codec = If(depth = 8, "raw", String.Format("Raw {0}-bit", depth))
				Case 4 : codec = "Raw colour"
				Case 10, 12 : codec = "JPEG-LS"
				Case 14, 16 : codec = "JPEG 2000"
			End Select
			reader.Skip(headerLength - reader.Position) ' image transformation, device unique identifier, ...
			For i As Integer = 1 To subtypes
				reader.Skip(1) ' biometric subtype (eye)
				For j As Long = 1 To reader.ReadNumber(2)
					reader.Skip(7) ' sequence number, quality, rotation angle, rotation uncertainty
					_irisImages.Add(New IirIrisImage(New RecordImage(reader.ReadBytes(reader.ReadNumber(4)), codec, width, height)))
				Next
			Next
		End Sub

		Public ReadOnly Property IrisImages() As IList(Of IirIrisImage)
			Get
				Return _irisImages.AsReadOnly()
			End Get
		End Property

		''' <summary>
		''' The record holds only managed bytes.
		''' </summary>
		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class

	Public Class IirIrisImage
		Private ReadOnly _image As RecordImage

		Friend Sub New(ByVal image As RecordImage)
			_image = image
		End Sub

		''' <summary>
		''' A new image decoded from the iris image's data; the caller disposes it.
		''' </summary>
		Public Function ToNImage() As Neurotec.Images.NImage
			Return _image.ToNImage()
		End Function
	End Class
End Namespace
