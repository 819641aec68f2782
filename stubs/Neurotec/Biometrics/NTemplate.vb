' Stand-in for the SDK's templates (Neurotec.Biometrics NTemplate and its NFTemplate, NLTemplate, NETemplate, NSTemplate parts), saved in a byte format of the stand-in's own.
Imports System.IO
Imports Neurotec.IO

Namespace Neurotec.Biometrics
	''' <summary>
	''' The records of one template part.
	''' </summary>
	Public Class NRecordCollection(Of T As NRecord)
		Implements IEnumerable(Of T)

		Private ReadOnly _items As New List(Of T)()

		Public ReadOnly Property Count() As Integer
			Get
				Return _items.Count
			End Get
		End Property

		Default Public ReadOnly Property Item(ByVal index As Integer) As T
			Get
				Return _items(index)
			End Get
		End Property

		Public Sub Add(ByVal record As T)
			If record Is Nothing Then Throw New ArgumentNullException("record")
			_items.Add(record)
		End Sub

		''' <summary>
		''' Adds a deep copy, so the caller keeps ownership of record.
		''' </summary>
		Public Sub AddCopy(ByVal record As T)
			Add(DirectCast(record.Clone(), T))
		End Sub

		Public Sub RemoveAt(ByVal index As Integer)
			_items.RemoveAt(index)
		End Sub

		Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
			Return _items.GetEnumerator()
		End Function

		Private Function GetObjectEnumerator() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
			Return _items.GetEnumerator()
		End Function
	End Class

	Public MustInherit Class NTemplatePart(Of T As NRecord)
		Inherits NObject

		Private ReadOnly _records As New NRecordCollection(Of T)()

		Public ReadOnly Property Records() As NRecordCollection(Of T)
			Get
				Return _records
			End Get
		End Property

		Protected Function CopyTo(ByVal part As NTemplatePart(Of T)) As Object
			For Each record As T In _records
				part.Records.AddCopy(record)
			Next
			Return part
		End Function
	End Class

	''' <summary>
	''' The finger part or the palm part of a template.
	''' </summary>
	Public Class NFTemplate
		Inherits NTemplatePart(Of NFRecord)

		Public Overrides Function Clone() As Object
			Return CopyTo(New NFTemplate())
		End Function
	End Class

	Public Class NLTemplate
		Inherits NTemplatePart(Of NLRecord)

		Public Overrides Function Clone() As Object
			Return CopyTo(New NLTemplate())
		End Function
	End Class

	Public Class NETemplate
		Inherits NTemplatePart(Of NERecord)

		Public Overrides Function Clone() As Object
			Return CopyTo(New NETemplate())
		End Function
	End Class

	Public Class NSTemplate
		Inherits NTemplatePart(Of NSRecord)

		Public Overrides Function Clone() As Object
			Return CopyTo(New NSTemplate())
		End Function
	End Class

	''' <summary>
	''' Finger, palm, face, iris and voice parts, each Nothing until added. Bytes: "STPL", version
	''' 1, then per part in that order a present flag and, when present, a record count and the
	''' records (own fields, feature count, features).
	''' </summary>
	Public Class NTemplate
		Inherits NObject

		Private Const Magic As Integer = &H4C505453
		Private Const Version As Integer = 1

		Private _fingers As NFTemplate
		Private _palms As NFTemplate
		Private _faces As NLTemplate
		Private _irises As NETemplate
		Private _voices As NSTemplate

		Public Sub New()
		End Sub

		''' <summary>
		''' Reads bytes that Save wrote; other bytes throw an ArgumentException.
		''' </summary>
		Public Sub New(ByVal data As Byte())
			If data Is Nothing Then Throw New ArgumentNullException("data")
			Try
				Using reader As New BinaryReader(New MemoryStream(data, False))
					If reader.ReadInt32() <> Magic OrElse reader.ReadInt32() <> Version Then Throw New ArgumentException("The bytes are not a template.")
					If reader.ReadBoolean() Then ReadPart(reader, AddFingers(), AddressOf NFRecord.Read)
					If reader.ReadBoolean() Then ReadPart(reader, AddPalms(), AddressOf NFRecord.Read)
					If reader.ReadBoolean() Then ReadPart(reader, AddFaces(), AddressOf NLRecord.Read)
					If reader.ReadBoolean() Then ReadPart(reader, AddIrises(), AddressOf NERecord.Read)
					If reader.ReadBoolean() Then ReadPart(reader, AddVoices(), AddressOf NSRecord.Read)
					If reader.BaseStream.Position <> data.Length Then Throw New ArgumentException("The template bytes go on past the template.")
				End Using
			Catch ex As EndOfStreamException
				Throw New ArgumentException("The template bytes are cut short.", ex)
			End Try
		End Sub

		Private Shared Sub ReadPart(Of T As NRecord)(ByVal reader As BinaryReader, ByVal part As NTemplatePart(Of T), ByVal read As Func(Of BinaryReader, T))
			Dim count As Integer = NRecord.ReadCount(reader, 4)
			For i As Integer = 1 To count
				part.Records.Add(read(reader))
			Next
		End Sub

		Public Function Save() As NBuffer
			Using stream As New MemoryStream(), writer As New BinaryWriter(stream)
				writer.Write(Magic)
				writer.Write(Version)
				WritePart(writer, _fingers)
				WritePart(writer, _palms)
				WritePart(writer, _faces)
				WritePart(writer, _irises)
				WritePart(writer, _voices)
				writer.Flush()
				Return New NBuffer(stream.ToArray())
			End Using
		End Function

		Private Shared Sub WritePart(Of T As NRecord)(ByVal writer As BinaryWriter, ByVal part As NTemplatePart(Of T))
			writer.Write(part IsNot Nothing)
			If part Is Nothing Then Return
			writer.Write(part.Records.Count)
			For Each record As T In part.Records
				record.Write(writer)
			Next
		End Sub

		Public ReadOnly Property Fingers() As NFTemplate
			Get
				Return _fingers
			End Get
		End Property

		Public ReadOnly Property Palms() As NFTemplate
			Get
				Return _palms
			End Get
		End Property

		Public ReadOnly Property Faces() As NLTemplate
			Get
				Return _faces
			End Get
		End Property

		Public ReadOnly Property Irises() As NETemplate
			Get
				Return _irises
			End Get
		End Property

		Public ReadOnly Property Voices() As NSTemplate
			Get
				Return _voices
			End Get
		End Property

		''' <summary>
		''' Creates the finger part when there is none; returns it.
		''' </summary>
		Public Function AddFingers() As NFTemplate
			If _fingers Is Nothing Then _fingers = New NFTemplate()
			Return _fingers
		End Function

		Public Function AddPalms() As NFTemplate
			If _palms Is Nothing Then _palms = New NFTemplate()
			Return _palms
		End Function

		Public Function AddFaces() As NLTemplate
			If _faces Is Nothing Then _faces = New NLTemplate()
			Return _faces
		End Function

		Public Function AddIrises() As NETemplate
			If _irises Is Nothing Then _irises = New NETemplate()
			Return _irises
		End Function

		Public Function AddVoices() As NSTemplate
			If _voices Is Nothing Then _voices = New NSTemplate()
			Return _voices
		End Function

		Public Overrides Function Clone() As Object
			Return New NTemplate(Save().ToByteArray())
		End Function
	End Class
End Namespace
