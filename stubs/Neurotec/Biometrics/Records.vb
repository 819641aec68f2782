' Stand-in for the SDK's biometric records (Neurotec.Biometrics NFRecord, NERecord, NLRecord, NSRecord): what the stand-in extractors measured plus a small feature vector.
Imports System.IO
Imports Neurotec.IO

Namespace Neurotec.Biometrics
	''' <summary>
	''' What every record kind shares: the feature vector, Save and the record's part of the byte format.
	''' </summary>
	Public MustInherit Class NRecord
		Inherits NObject

		''' <summary>
		''' The SDK's records hold modality data such as an NFRecord's minutiae; here each record
		''' kind is reduced to this copied vector, and NMatcher compares only it.
		''' </summary>
		Private ReadOnly _features As Single()

		Protected Sub New(ByVal features As Single())
			If features Is Nothing Then Throw New ArgumentNullException("features")
			_features = CType(features.Clone(), Single())
		End Sub

		Public ReadOnly Property Features() As Single()
			Get
				Return _features
			End Get
		End Property

		''' <summary>
		''' Saves a template that holds only this record, so New NTemplate and NMatcher.Verify read it.
		''' </summary>
		Public Function Save() As NBuffer
			Dim template As New NTemplate()
			AddTo(template)
			Return template.Save()
		End Function

		Friend MustOverride Sub AddTo(ByVal template As NTemplate)

		''' <summary>
		''' Writes the record's own fields, then its features.
		''' </summary>
		Friend MustOverride Sub Write(ByVal writer As BinaryWriter)

		Protected Sub WriteFeatures(ByVal writer As BinaryWriter)
			writer.Write(_features.Length)
			For Each f As Single In _features
				writer.Write(f)
			Next
		End Sub

		Friend Shared Function ReadFeatures(ByVal reader As BinaryReader) As Single()
			Dim features(ReadCount(reader, 4) - 1) As Single
			For i As Integer = 0 To features.Length - 1
				features(i) = reader.ReadSingle()
			Next
			Return features
		End Function

		''' <summary>
		''' Reads a count and throws when that many items of itemSize bytes cannot follow.
		''' </summary>
		Friend Shared Function ReadCount(ByVal reader As BinaryReader, ByVal itemSize As Integer) As Integer
			Dim count As Integer = reader.ReadInt32()
			If count < 0 OrElse CLng(count) * itemSize > reader.BaseStream.Length - reader.BaseStream.Position Then
				Throw New ArgumentException("The template bytes hold a bad count.")
			End If
			Return count
		End Function
	End Class

	''' <summary>
	''' A finger or palm record; palm positions or impressions go to a template's Palms part.
	''' </summary>
	Public Class NFRecord
		Inherits NRecord

		Private ReadOnly _position As NFPosition
		Private ReadOnly _impressionType As NFImpressionType
		Private ReadOnly _width As Integer
		Private ReadOnly _height As Integer

		Public Sub New(ByVal position As NFPosition, ByVal impression As NFImpressionType, ByVal width As Integer, ByVal height As Integer, ByVal features As Single())
			MyBase.New(features)
			_position = position
			_impressionType = impression
			_width = width
			_height = height
		End Sub

		''' <summary>
		''' Reads what Save wrote: a template holding exactly one finger or palm record.
		''' </summary>
		Public Sub New(ByVal buffer As NBuffer)
			Me.New(SingleRecord(buffer))
		End Sub

		Private Sub New(ByVal other As NFRecord)
			Me.New(other.Position, other.ImpressionType, other.Width, other.Height, other.Features)
			Quality = other.Quality
		End Sub

		Private Shared Function SingleRecord(ByVal buffer As NBuffer) As NFRecord
			Dim template As New NTemplate(buffer.ToByteArray())
			Dim records As New List(Of NFRecord)()
			If template.Fingers IsNot Nothing Then records.AddRange(template.Fingers.Records)
			If template.Palms IsNot Nothing Then records.AddRange(template.Palms.Records)
			If records.Count <> 1 Then Throw New ArgumentException("The buffer holds no single finger record.")
			Return records(0)
		End Function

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

		Public ReadOnly Property Width() As Integer
			Get
				Return _width
			End Get
		End Property

		Public ReadOnly Property Height() As Integer
			Get
				Return _height
			End Get
		End Property

		''' <summary>
		''' Contrast quality 0..100 that the extractor measured.
		''' </summary>
		Public Property Quality As Byte

		Public Overrides Function Clone() As Object
			Return New NFRecord(Me)
		End Function

		Friend Overrides Sub AddTo(ByVal template As NTemplate)
			If NBiometricTypes.IsPositionPalm(_position) OrElse NBiometricTypes.IsImpressionTypePalm(_impressionType) Then
				template.AddPalms().Records.Add(Me)
			Else
				template.AddFingers().Records.Add(Me)
			End If
		End Sub

		Friend Overrides Sub Write(ByVal writer As BinaryWriter)
			writer.Write(CInt(_position))
			writer.Write(CInt(_impressionType))
			writer.Write(_width)
			writer.Write(_height)
			writer.Write(Quality)
			WriteFeatures(writer)
		End Sub

		Friend Shared Function Read(ByVal reader As BinaryReader) As NFRecord
			Dim position As NFPosition = CType(reader.ReadInt32(), NFPosition)
			Dim impression As NFImpressionType = CType(reader.ReadInt32(), NFImpressionType)
			Dim width As Integer = reader.ReadInt32(), height As Integer = reader.ReadInt32()
			Dim quality As Byte = reader.ReadByte()
			Return New NFRecord(position, impression, width, height, ReadFeatures(reader)) With {.Quality = quality}
		End Function
	End Class

	Public Class NERecord
		Inherits NRecord

		Private ReadOnly _position As NEPosition
		Private ReadOnly _width As Integer
		Private ReadOnly _height As Integer

		Public Sub New(ByVal position As NEPosition, ByVal width As Integer, ByVal height As Integer, ByVal features As Single())
			MyBase.New(features)
			_position = position
			_width = width
			_height = height
		End Sub

		Public ReadOnly Property Position() As NEPosition
			Get
				Return _position
			End Get
		End Property

		Public ReadOnly Property Width() As Integer
			Get
				Return _width
			End Get
		End Property

		Public ReadOnly Property Height() As Integer
			Get
				Return _height
			End Get
		End Property

		Public Overrides Function Clone() As Object
			Return New NERecord(_position, _width, _height, Features)
		End Function

		Friend Overrides Sub AddTo(ByVal template As NTemplate)
			template.AddIrises().Records.Add(Me)
		End Sub

		Friend Overrides Sub Write(ByVal writer As BinaryWriter)
			writer.Write(CInt(_position))
			writer.Write(_width)
			writer.Write(_height)
			WriteFeatures(writer)
		End Sub

		Friend Shared Function Read(ByVal reader As BinaryReader) As NERecord
			Dim position As NEPosition = CType(reader.ReadInt32(), NEPosition)
			Dim width As Integer = reader.ReadInt32(), height As Integer = reader.ReadInt32()
			Return New NERecord(position, width, height, ReadFeatures(reader))
		End Function
	End Class

	Public Class NLRecord
		Inherits NRecord

		Public Sub New(ByVal features As Single())
			MyBase.New(features)
		End Sub

		Public Overrides Function Clone() As Object
			Return New NLRecord(Features)
		End Function

		Friend Overrides Sub AddTo(ByVal template As NTemplate)
			template.AddFaces().Records.Add(Me)
		End Sub

		Friend Overrides Sub Write(ByVal writer As BinaryWriter)
			WriteFeatures(writer)
		End Sub

		Friend Shared Function Read(ByVal reader As BinaryReader) As NLRecord
			Return New NLRecord(ReadFeatures(reader))
		End Function
	End Class

	Public Class NSRecord
		Inherits NRecord

		Private ReadOnly _phraseId As Integer

		Public Sub New(ByVal phraseId As Integer, ByVal features As Single())
			MyBase.New(features)
			_phraseId = phraseId
		End Sub

		Public ReadOnly Property PhraseId() As Integer
			Get
				Return _phraseId
			End Get
		End Property

		Public Overrides Function Clone() As Object
			Return New NSRecord(_phraseId, Features)
		End Function

		Friend Overrides Sub AddTo(ByVal template As NTemplate)
			template.AddVoices().Records.Add(Me)
		End Sub

		Friend Overrides Sub Write(ByVal writer As BinaryWriter)
			writer.Write(_phraseId)
			WriteFeatures(writer)
		End Sub

		Friend Shared Function Read(ByVal reader As BinaryReader) As NSRecord
			Dim phraseId As Integer = reader.ReadInt32()
			Return New NSRecord(phraseId, ReadFeatures(reader))
		End Function
	End Class
End Namespace
