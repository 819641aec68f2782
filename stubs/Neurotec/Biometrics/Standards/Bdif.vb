' Stand-in for the SDK's standards enumerations (Neurotec.Biometrics.Standards BdifStandard, ANValidationLevel),
' plus the stand-in's own helpers for the record readers: a big-endian reader of the records' binary
' headers, the image data that a record view holds, the standards' finger codes and minutiae vectors.
Imports System.IO
Imports Neurotec.Images

Namespace Neurotec.Biometrics.Standards
	''' <summary>
	''' Which of the two layouts of a biometric data interchange record to read.
	''' </summary>
	Public Enum BdifStandard
		Iso = 1
		Ansi = 2
	End Enum

	Public Enum ANValidationLevel
		Standard = 1
	End Enum

	''' <summary>
	''' The standards' finger position and impression type codes, and finger records made from minutiae.
	''' </summary>
	Friend Module StandardCodes
		''' <summary>
		''' Codes 11 and 12 are the plain thumbs; the other codes (fingers 0-10, plain four fingers and
		''' thumbs 13-15, palms 20-36, multiple fingers 40-49) have the same values in NFPosition.
		''' </summary>
		Public Function Position(ByVal code As Long) As NFPosition
			If code = 11 Then Return NFPosition.PlainRightThumb
			If code = 12 Then Return NFPosition.PlainLeftThumb
			Return CType(code, NFPosition)
		End Function

		''' <summary>
		''' Code 1 is live-scan rolled and 2 non-live-scan plain; the other codes (0, 3, latent 4-7,
		''' swipe 8, palms 10-15) have the same values in NFImpressionType.
		''' </summary>
		Public Function Impression(ByVal code As Long) As NFImpressionType
			If code = 1 Then Return NFImpressionType.LiveScanRolled
			If code = 2 Then Return NFImpressionType.NonliveScanPlain
			Return CType(code, NFImpressionType)
		End Function

		''' <summary>
		''' A finger record whose vector counts the minutiae in each cell of a 16x16 grid laid over
		''' the box around them (so it does not depend on the units or the offset), zero-mean and unit norm.
		''' </summary>
		Public Function MinutiaeRecord(ByVal position As NFPosition, ByVal impression As NFImpressionType, ByVal width As Integer, ByVal height As Integer, ByVal points As List(Of Point)) As NFRecord
			Dim grid(255) As Double
			If points.Count > 0 Then
				Dim left As Integer = points.Min(Function(p) p.X), top As Integer = points.Min(Function(p) p.Y)
				Dim w As Integer = points.Max(Function(p) p.X) - left + 1, h As Integer = points.Max(Function(p) p.Y) - top + 1
				For Each p As Point In points
					grid(((p.Y - top) * 16 \ h) * 16 + (p.X - left) * 16 \ w) += 1
				Next
			End If
			Return New NFRecord(position, impression, width, height, FeatureMath.Normalize(grid))
		End Function
	End Module

	''' <summary>
	''' Reads the big-endian numbers of a binary record; a read past the record's end throws.
	''' </summary>
	Friend NotInheritable Class BdifReader
		Private ReadOnly _data As Byte()
		Private _position As Integer
		Private _end As Integer

		Public Sub New(ByVal data As Byte())
			If data Is Nothing Then Throw New ArgumentNullException("data")
			_data = data
			_end = data.Length
		End Sub

		Public ReadOnly Property Position() As Integer
			Get
				Return _position
			End Get
		End Property

		''' <summary>
		''' Checks the format identifier (e.g. "FMR" and a zero byte) and the version (e.g. " 20" and a zero byte).
		''' </summary>
		Public Sub ReadHeader(ByVal format As String, ByVal version As String)
			If Text.Encoding.ASCII.GetString(ReadBytes(4)) <> format & ChrW(0) Then Throw New ArgumentException(String.Format("The data is not a {0} record.", format))
			Dim found As String = Text.Encoding.ASCII.GetString(ReadBytes(4)).TrimEnd(ChrW(0))
			If found <> version Then Throw New ArgumentException(String.Format("{0} record version ""{1}"" is not read here (only ""{2}"").", format, found, version))
		End Sub

		''' <summary>
		''' Ends the record at the record length its header gives.
		''' </summary>
		Public Sub Limit(ByVal length As Long)
			If length < _position OrElse length > _data.Length Then Throw New ArgumentException(String.Format("The record length {0} does not fit the {1} bytes given.", length, _data.Length))
			_end = CInt(length)
		End Sub

		''' <summary>
		''' An unsigned big-endian number of byteCount bytes.
		''' </summary>
		Public Function ReadNumber(ByVal byteCount As Integer) As Long
			Need(byteCount)
			Dim value As Long = 0
			For i As Integer = 1 To byteCount
				value = (value << 8) Or _data(_position)
				_position += 1
			Next
			Return value
		End Function

		Public Function ReadBytes(ByVal count As Long) As Byte()
			Need(count)
			Dim bytes(CInt(count) - 1) As Byte
			Array.Copy(_data, _position, bytes, 0, bytes.Length)
			_position += bytes.Length
			Return bytes
		End Function

		Public Sub Skip(ByVal count As Long)
			Need(count)
			_position += CInt(count)
		End Sub

		Private Sub Need(ByVal count As Long)
			If count < 0 OrElse _position + count > _end Then Throw New ArgumentException(String.Format("The record is cut short or holds a bad length (at byte {0}).", _position))
		End Sub
	End Class

	''' <summary>
	''' The image data of one record view: codec Nothing when System.Drawing reads it (PNG, JPEG,
	''' BMP), "raw" for 8-bit grey pixels row by row, else the name of a codec not read here.
	''' </summary>
	Friend NotInheritable Class RecordImage
		Private ReadOnly _data As Byte()
		Private ReadOnly _codec As String
		Private ReadOnly _width As Integer
		Private ReadOnly _height As Integer

		Public Sub New(ByVal data As Byte(), ByVal codec As String, ByVal width As Integer, ByVal height As Integer)
			_data = data
			_codec = codec
			_width = width
			_height = height
		End Sub

		Public Function ToNImage() As NImage
			If _codec = "raw" Then Return New NGrayscaleImage(_width, _height, _data)
			If _codec IsNot Nothing Then Throw New NotSupportedException(String.Format("{0} image data cannot be decoded here.", _codec))
			Try
				Using stream As New MemoryStream(_data), bmp As New Bitmap(stream)
					Return New NImage(bmp)
				End Using
			Catch ex As ArgumentException
				Throw New ArgumentException("The record's image data cannot be decoded.", ex)
			End Try
		End Function
	End Class
End Namespace
