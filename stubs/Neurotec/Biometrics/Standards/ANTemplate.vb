' Stand-in for the SDK's ANSI/NIST-ITL 1-2000 transaction (Neurotec.Biometrics.Standards ANTemplate).
' Read: the Type-1 record (tagged text: LEN 1.001 and CNT 1.003, the list of the file's other records), Type-2
' records (tagged text, their fields read and not used) and Type-9 minutiae records (tagged text: IMP 9.003, FMT
' 9.004 and, with FMT "S", the standard minutiae fields FGP 9.006, MIN 9.010 and MRC 9.012 with each minutia's
' "XXXXYYYYTTT" position); every other record is skipped by its length (binary Types 3-8: a 4-byte big-endian
' length; tagged Types 10 and up: their LEN field). Each standard Type-9 record becomes a finger record made
' from its minutiae positions (images in Types 4, 13, 14 are not converted).
Imports Neurotec.IO

Namespace Neurotec.Biometrics.Standards
	Public Class ANTemplate
		Private Const FS As Char = ChrW(&H1C), GS As Char = ChrW(&H1D), RS As Char = ChrW(&H1E), US As Char = ChrW(&H1F)

		Private ReadOnly _records As New List(Of NFRecord)()

		Public Sub New(ByVal buffer As NBuffer, ByVal validationLevel As ANValidationLevel)
			Dim data As Byte() = buffer.ToByteArray()
			Dim offset As Integer = 0
			Dim content As String() = Field(ReadTagged(data, offset, 1), 1, 3).Split(RS)
			' CNT: "1" and the number of other records, then each record's type and IDC.
			Dim count As Integer = Number(Item(content(0), 1), "1.003")
			If count <> content.Length - 1 Then Throw New ArgumentException(String.Format("Field 1.003 counts {0} records but lists {1}.", count, content.Length - 1))
			For i As Integer = 1 To count
				Dim type As Integer = Number(Item(content(i), 0), "1.003")
				If type = 2 OrElse type >= 9 Then
					Dim fields As Dictionary(Of Integer, String) = ReadTagged(data, offset, type)
					If type = 9 AndAlso Field(fields, 9, 4) = "S" Then _records.Add(MinutiaeRecord(fields))
				Else
					If offset + 4 > data.Length Then Throw New ArgumentException(String.Format("The Type-{0} record is cut short.", type))
					Dim length As Long = (CLng(data(offset)) << 24) Or (CLng(data(offset + 1)) << 16) Or (CLng(data(offset + 2)) << 8) Or data(offset + 3)
					If length < 4 OrElse offset + length > data.Length Then Throw New ArgumentException(String.Format("The Type-{0} record's length {1} does not fit the file.", type, length))
					offset += CInt(length)
				End If
			Next
		End Sub

		''' <summary>
		''' A template holding a finger record per standard Type-9 record; throws when there is none.
		''' </summary>
		Public Function ToNTemplate() As NTemplate
			If _records.Count = 0 Then Throw New InvalidOperationException("The file holds no Type-9 record with standard minutiae.")
			Dim template As New NTemplate()
			For Each record As NFRecord In _records
				template.AddFingers().Records.AddCopy(record)
			Next
			Return template
		End Function

		''' <summary>
		''' Reads the tagged record of the given type at offset and moves past it. The fields (by
		''' number) of Types 1, 2 and 9 come back; other types are only skipped and give Nothing.
		''' </summary>
		Private Shared Function ReadTagged(ByVal data As Byte(), ByRef offset As Integer, ByVal type As Integer) As Dictionary(Of Integer, String)
			Dim latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)
			Dim lenEnd As Integer = Array.IndexOf(data, CByte(AscW(GS)), offset, Math.Min(32, data.Length - offset))
			Dim len As String() = If(lenEnd < 0, New String() {}, latin1.GetString(data, offset, lenEnd - offset).Split(":"c))
			If len.Length <> 2 OrElse len(0).Split("."c)(0) <> CStr(type) Then Throw New ArgumentException(String.Format("No Type-{0} record begins at byte {1}.", type, offset))
			Dim length As Integer = Number(len(1), type & ".001")
			If offset + length > data.Length OrElse length <= lenEnd - offset OrElse data(offset + length - 1) <> AscW(FS) Then Throw New ArgumentException(String.Format("The Type-{0} record's length {1} does not fit the file.", type, length))
			Dim fields As Dictionary(Of Integer, String) = Nothing
			If type = 1 OrElse type = 2 OrElse type = 9 Then
				fields = New Dictionary(Of Integer, String)()
				For Each text As String In latin1.GetString(data, offset, length - 1).Split(GS)
					Dim colon As Integer = text.IndexOf(":"c)
					Dim tag As String = If(colon < 0, text, text.Substring(0, colon))
					If colon < 0 OrElse Not tag.StartsWith(type & ".") Then Throw New ArgumentException(String.Format("Bad field ""{0}"" in the Type-{1} record.", tag, type))
					fields(Number(tag.Substring(tag.IndexOf("."c) + 1), tag)) = text.Substring(colon + 1)
				Next
			End If
			offset += length
			Return fields
		End Function

		''' <summary>
		''' The finger record of a Type-9 record holding standard minutiae; the record gives no image
		''' size, so Width and Height are 0.
		''' </summary>
		Private Shared Function MinutiaeRecord(ByVal fields As Dictionary(Of Integer, String)) As NFRecord
			Dim impression As NFImpressionType = StandardCodes.Impression(Number(Field(fields, 9, 3), "9.003"))
			Dim position As NFPosition = StandardCodes.Position(Number(Field(fields, 9, 6).Split(RS)(0), "9.006"))
			Dim count As Integer = Number(Field(fields, 9, 10), "9.010")
			Dim points As New List(Of Point)()
			If count > 0 Then
				For Each minutia As String In Field(fields, 9, 12).Split(RS)
					' Index, then X and Y in 0.01 mm and theta in degrees as "XXXXYYYYTTT", quality, type, ridge counts.
					Dim xyt As String = Item(minutia, 1)
					If xyt.Length <> 11 Then Throw New ArgumentException(String.Format("Bad minutia ""{0}"" in field 9.012.", xyt))
					points.Add(New Point(Number(xyt.Substring(0, 4), "9.012"), Number(xyt.Substring(4, 4), "9.012")))
				Next
			End If
			If points.Count <> count Then Throw New ArgumentException(String.Format("Field 9.010 counts {0} minutiae but 9.012 holds {1}.", count, points.Count))
			Return StandardCodes.MinutiaeRecord(position, impression, 0, 0, points)
		End Function

		Private Shared Function Field(ByVal fields As Dictionary(Of Integer, String), ByVal type As Integer, ByVal number As Integer) As String
			Dim value As String = Nothing
			If Not fields.TryGetValue(number, value) Then Throw New ArgumentException(String.Format("The Type-{0} record lacks field {0}.{1:000}.", type, number))
			Return value
		End Function

		''' <summary>
		''' The information item at index of a subfield.
		''' </summary>
		Private Shared Function Item(ByVal subfield As String, ByVal index As Integer) As String
			Dim items As String() = subfield.Split(US)
			If index >= items.Length Then Throw New ArgumentException(String.Format("Subfield ""{0}"" lacks item {1}.", subfield, index + 1))
			Return items(index)
		End Function

		Private Shared Function Number(ByVal text As String, ByVal field As String) As Integer
			Dim value As Integer
			If Not Integer.TryParse(text, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, value) Then Throw New ArgumentException(String.Format("Field {0} holds ""{1}"", not a number.", field, text))
			Return value
		End Function
	End Class
End Namespace
