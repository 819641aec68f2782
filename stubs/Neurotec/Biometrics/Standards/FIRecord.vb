' Stand-in for the SDK's finger image record (Neurotec.Biometrics.Standards FIRecord, FirFingerView): ANSI INCITS
' 381-2004 and ISO/IEC 19794-4:2005.
' Read: the general record header (format identifier "FIR\0", version "010\0", 6-byte record length, ANSI's CBEFF
' product identifier, capture device id, image acquisition level, number of finger images, scale units, scan and
' image resolutions, pixel depth, image compression algorithm, reserved); per finger image the record header
' (data block length, finger position, count of views, view number, image quality, impression type, line length,
' line count, reserved) and the image data. PNG and JPEG data (and 8-bit uncompressed pixels) become images;
' WSQ, JPEG 2000 and bit-packed data are refused with an error.
Namespace Neurotec.Biometrics.Standards
	Public Class FIRecord
		Implements IDisposable

		Private ReadOnly _fingerViews As New List(Of FirFingerView)()

		Public Sub New(ByVal data As Byte(), ByVal standard As BdifStandard)
			Dim reader As New BdifReader(data)
			reader.ReadHeader("FIR", "010")
			reader.Limit(reader.ReadNumber(6))
			If standard = BdifStandard.Ansi Then reader.Skip(4) ' CBEFF product identifier
			reader.Skip(4) ' capture device id, image acquisition level
			Dim count As Integer = CInt(reader.ReadNumber(1))
			reader.Skip(9) ' scale units, scan and image resolutions
			Dim depth As Integer = CInt(reader.ReadNumber(1))
			Dim codec As String = Nothing
			Select Case reader.ReadNumber(1)
				Case 0 : codec = If(depth = 8, "raw", String.Format("Uncompressed {0}-bit", depth))
				Case 1 : codec = "Bit-packed"
				Case 2 : codec = "WSQ"
				Case 4 : codec = "JPEG 2000"
			End Select
			reader.Skip(2) ' reserved
			For i As Integer = 1 To count
				Dim start As Integer = reader.Position
				Dim length As Long = reader.ReadNumber(4)
				Dim position As NFPosition = StandardCodes.Position(reader.ReadNumber(1))
				reader.Skip(3) ' count of views, view number, image quality
				Dim impression As NFImpressionType = StandardCodes.Impression(reader.ReadNumber(1))
				Dim width As Integer = CInt(reader.ReadNumber(2)), height As Integer = CInt(reader.ReadNumber(2))
				reader.Skip(1) ' reserved
				Dim image As New RecordImage(reader.ReadBytes(start + length - reader.Position), codec, width, height)
				_fingerViews.Add(New FirFingerView(position, impression, image))
			Next
		End Sub

		Public ReadOnly Property FingerViews() As IList(Of FirFingerView)
			Get
				Return _fingerViews.AsReadOnly()
			End Get
		End Property

		''' <summary>
		''' The record holds only managed bytes.
		''' </summary>
		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class

	Public Class FirFingerView
		Private ReadOnly _position As NFPosition
		Private ReadOnly _impressionType As NFImpressionType
		Private ReadOnly _image As RecordImage

		Friend Sub New(ByVal position As NFPosition, ByVal impressionType As NFImpressionType, ByVal image As RecordImage)
			_position = position
			_impressionType = impressionType
			_image = image
		End Sub

		Public ReadOnly Property Position() As NFPosition
			Get
				Return _position
			End Get
		End Property

		Public ReadOnly Property ImpressionType() As NFImpressionType
			Get
				Return _impressionType
			End Get
		End Property

		''' <summary>
		''' A new image decoded from the view's data; the caller disposes it.
		''' </summary>
		Public Function ToNImage() As Neurotec.Images.NImage
			Return _image.ToNImage()
		End Function
	End Class
End Namespace
