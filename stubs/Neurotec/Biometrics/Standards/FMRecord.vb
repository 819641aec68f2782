' Stand-in for the SDK's finger minutiae record (Neurotec.Biometrics.Standards FMRecord): ANSI INCITS 378-2004
' and ISO/IEC 19794-2:2005.
' Read: the record header (format identifier "FMR\0", version " 20\0", record length - ANSI: 2 bytes, or 0 and
' 4 bytes; ISO: 4 bytes -, ANSI's CBEFF product identifier, capture equipment, image size, resolutions,
' number of finger views); per view the finger position, impression type, finger quality, number of minutiae,
' each minutia (type and x in 2 bytes, reserved bits and y in 2 bytes, angle, quality) and the extended data
' block (length, skipped). Only the minutiae positions feed the finger record's feature vector.
Imports Neurotec.IO

Namespace Neurotec.Biometrics.Standards
	Public Class FMRecord
		Private ReadOnly _records As New List(Of NFRecord)()

		Public Sub New(ByVal buffer As NBuffer, ByVal standard As BdifStandard)
			Dim reader As New BdifReader(buffer.ToByteArray())
			reader.ReadHeader("FMR", " 20")
			Dim length As Long
			If standard = BdifStandard.Iso Then
				length = reader.ReadNumber(4)
			Else
				length = reader.ReadNumber(2)
				If length = 0 Then length = reader.ReadNumber(4)
				reader.Skip(4) ' CBEFF product identifier
			End If
			reader.Limit(length)
			reader.Skip(2) ' capture equipment compliance and id
			Dim width As Integer = CInt(reader.ReadNumber(2)), height As Integer = CInt(reader.ReadNumber(2))
			reader.Skip(4) ' x and y resolution
			Dim views As Integer = CInt(reader.ReadNumber(1))
			reader.Skip(1) ' reserved
			For i As Integer = 1 To views
				Dim position As NFPosition = StandardCodes.Position(reader.ReadNumber(1))
				Dim impression As NFImpressionType = StandardCodes.Impression(reader.ReadNumber(1) And &HF) ' the high 4 bits are the view number
				Dim quality As Byte = CByte(reader.ReadNumber(1))
				Dim points As New List(Of Point)()
				For j As Long = 1 To reader.ReadNumber(1)
					' The top two bits of x are the minutia type, those of y are reserved.
					Dim x As Integer = CInt(reader.ReadNumber(2) And &H3FFF), y As Integer = CInt(reader.ReadNumber(2) And &H3FFF)
					reader.Skip(2) ' angle, minutia quality
					points.Add(New Point(x, y))
				Next
				reader.Skip(reader.ReadNumber(2)) ' extended data block
				Dim record As NFRecord = StandardCodes.MinutiaeRecord(position, impression, width, height, points)
				record.Quality = quality
				_records.Add(record)
			Next
		End Sub

		''' <summary>
		''' A template holding a finger record per finger view.
		''' </summary>
		Public Function ToNTemplate() As NTemplate
			Dim template As New NTemplate()
			For Each record As NFRecord In _records
				template.AddFingers().Records.AddCopy(record)
			Next
			Return template
		End Function
	End Class
End Namespace
