' Stand-in for the SDK's matcher (Neurotec.Biometrics NMatcher, NMatchingDetails and the per-modality details): compares feature vectors of the same modality by cosine similarity.
Imports System.IO
Imports Neurotec.IO

Namespace Neurotec.Biometrics
	''' <summary>
	''' Scores every probe record against the gallery records of its modality: cosine similarity s
	''' gives 0 below 0.95 and (s - 0.95) * 20000 above, so the same sample scores 1000; record scores
	''' below the modality's threshold (FacesMatchingThresholdNew, IrisesMatchingThreshold, else
	''' MatchingThreshold) count as 0. A modality scores the sum of its probe records' best scores,
	''' the overall score fuses the modalities as FusionType says and counts as 0 below
	''' MatchingThreshold. The speeds, maximal rotations and FingersMode have no meaning for the
	''' stand-in's features and are only stored.
	''' </summary>
	Public Class NMatcher
		Implements IDisposable

		Private Const MinSimilarity As Double = 0.95

		Public Property MatchingThreshold As Integer = 48
		Public Property FusionType As NMFusionType = NMFusionType.FuseAlways
		Public Property FacesMatchingSpeed As NMatchingSpeed = NMatchingSpeed.Low
		Public Property FacesMatchingThresholdNew As Integer = 48
		Public Property FingersMatchingSpeed As NMatchingSpeed = NMatchingSpeed.Low
		Public Property FingersMode As UInteger
		Public Property FingersMaximalRotation As Byte = 128
		''' <summary>Matched finger records (scoring FingersMinMatchedCountThreshold or more) needed, at most as many as the probe has, for a finger score.</summary>
		Public Property FingersMinMatchedCount As Integer = 1
		Public Property FingersMinMatchedCountThreshold As Integer = 24
		Public Property IrisesMatchingSpeed As NMatchingSpeed = NMatchingSpeed.Low
		Public Property IrisesMatchingThreshold As Integer = 48
		Public Property IrisesMaximalRotation As Byte = 11
		Public Property IrisesMinMatchedCount As Integer = 1
		Public Property IrisesMinMatchedCountThreshold As Integer = 24
		Public Property PalmsMatchingSpeed As NMatchingSpeed = NMatchingSpeed.Low
		Public Property PalmsMaximalRotation As Byte = 128
		Public Property PalmsMinMatchedCount As Integer = 1
		Public Property PalmsMinMatchedCountThreshold As Integer = 24
		''' <summary>When set, a voice record is only compared with records of the same phrase.</summary>
		Public Property VoicesUniquePhrasesOnly As Boolean = True

		''' <summary>
		''' Each argument is a saved NTemplate or a saved single record. Returns the overall score.
		''' </summary>
		Public Function Verify(ByVal probe As Byte(), ByVal gallery As Byte(), ByRef details As NMatchingDetails) As Integer
			details = Match(New NTemplate(probe), New NTemplate(gallery))
			Return details.Score
		End Function

		Public Function Verify(ByVal probe As NBuffer, ByVal gallery As NBuffer, ByRef details As NMatchingDetails) As Integer
			Return Verify(probe.ToByteArray(), gallery.ToByteArray(), details)
		End Function

		Private Function Match(ByVal probe As NTemplate, ByVal gallery As NTemplate) As NMatchingDetails
			Dim d As New NMatchingDetails()
			Dim score As Integer
			d.Fingers = MatchPart(Of NFMatchingDetails, NFRecord)(probe.Fingers, gallery.Fingers, MatchingThreshold, FingersMinMatchedCount, FingersMinMatchedCountThreshold, score)
			d.FingersScore = score
			If Both(probe.Fingers, gallery.Fingers) Then d.BiometricType = d.BiometricType Or NBiometricType.Finger
			d.Palms = MatchPart(Of NFMatchingDetails, NFRecord)(probe.Palms, gallery.Palms, MatchingThreshold, PalmsMinMatchedCount, PalmsMinMatchedCountThreshold, score)
			d.PalmsScore = score
			If Both(probe.Palms, gallery.Palms) Then d.BiometricType = d.BiometricType Or NBiometricType.Palm
			d.Faces = MatchPart(Of NLMatchingDetails, NLRecord)(probe.Faces, gallery.Faces, FacesMatchingThresholdNew, 1, 0, score)
			d.FacesScore = score
			If Both(probe.Faces, gallery.Faces) Then d.BiometricType = d.BiometricType Or NBiometricType.Face
			d.Irises = MatchPart(Of NEMatchingDetails, NERecord)(probe.Irises, gallery.Irises, IrisesMatchingThreshold, IrisesMinMatchedCount, IrisesMinMatchedCountThreshold, score)
			d.IrisesScore = score
			If Both(probe.Irises, gallery.Irises) Then d.BiometricType = d.BiometricType Or NBiometricType.Iris
			d.Voices = MatchPart(Of NSMatchingDetails, NSRecord)(probe.Voices, gallery.Voices, MatchingThreshold, 1, 0, score)
			d.VoicesScore = score
			If Both(probe.Voices, gallery.Voices) Then d.BiometricType = d.BiometricType Or NBiometricType.Voice

			Dim total As Integer = d.FingersScore + d.PalmsScore + d.FacesScore + d.IrisesScore + d.VoicesScore
			If FusionType = NMFusionType.SelectByFaceThenFuse AndAlso (d.BiometricType And NBiometricType.Face) <> 0 AndAlso d.FacesScore = 0 Then total = 0
			If FusionType = NMFusionType.SelectByIrisThenFuse AndAlso (d.BiometricType And NBiometricType.Iris) <> 0 AndAlso d.IrisesScore = 0 Then total = 0
			d.Score = If(total < MatchingThreshold, 0, total)
			Return d
		End Function

		Private Shared Function Both(Of T As NRecord)(ByVal a As NTemplatePart(Of T), ByVal b As NTemplatePart(Of T)) As Boolean
			Return a IsNot Nothing AndAlso b IsNot Nothing AndAlso a.Records.Count > 0 AndAlso b.Records.Count > 0
		End Function

		''' <summary>
		''' One details entry per probe record: the gallery record with the best score (record scores
		''' below threshold count as 0), or -1. The part's score is 0 unless Min(minMatched, probe
		''' records) of them matched with a score of minMatchedThreshold or more.
		''' </summary>
		Private Function MatchPart(Of TD As {NXMatchingDetails, New}, T As NRecord)(ByVal probe As NTemplatePart(Of T), ByVal gallery As NTemplatePart(Of T), ByVal threshold As Integer, ByVal minMatched As Integer, ByVal minMatchedThreshold As Integer, ByRef score As Integer) As TD()
			score = 0
			If probe Is Nothing Then Return New TD() {}
			Dim result(probe.Records.Count - 1) As TD
			Dim matched As Integer = 0
			For i As Integer = 0 To result.Length - 1
				result(i) = New TD() With {.MatchedIndex = -1}
				If gallery Is Nothing Then Continue For
				For j As Integer = 0 To gallery.Records.Count - 1
					Dim s As Integer = RecordScore(probe.Records(i), gallery.Records(j), threshold)
					If s > result(i).Score Then
						result(i).Score = s
						result(i).MatchedIndex = j
					End If
				Next
				If result(i).MatchedIndex <> -1 Then
					If result(i).Score >= minMatchedThreshold Then matched += 1
					score += result(i).Score
				End If
			Next
			If matched < Math.Min(minMatched, result.Length) Then score = 0
			Return result
		End Function

		Private Function RecordScore(ByVal a As NRecord, ByVal b As NRecord, ByVal threshold As Integer) As Integer
			If VoicesUniquePhrasesOnly AndAlso TypeOf a Is NSRecord AndAlso DirectCast(a, NSRecord).PhraseId <> DirectCast(b, NSRecord).PhraseId Then Return 0
			Dim similarity As Double = FeatureMath.Similarity(a.Features, b.Features)
			If similarity < MinSimilarity Then Return 0
			Dim score As Integer = CInt(Math.Round((similarity - MinSimilarity) * 20000))
			Return If(score < threshold, 0, score)
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class

	''' <summary>
	''' How one probe record matched: the index of the best gallery record of its modality (or -1) and its score.
	''' </summary>
	Public MustInherit Class NXMatchingDetails
		Public Property MatchedIndex As Integer = -1
		Public Property Score As Integer
	End Class

	Public Class NFMatchingDetails
		Inherits NXMatchingDetails
	End Class

	Public Class NLMatchingDetails
		Inherits NXMatchingDetails
	End Class

	Public Class NEMatchingDetails
		Inherits NXMatchingDetails
	End Class

	Public Class NSMatchingDetails
		Inherits NXMatchingDetails
	End Class

	''' <summary>
	''' The outcome of one Verify. Bytes: "SMDT", version 1, BiometricType, the overall and the five
	''' modality scores, then per modality (fingers, palms, faces, irises, voices) a count and
	''' (MatchedIndex, Score) pairs.
	''' </summary>
	Public Class NMatchingDetails
		Private Const Magic As Integer = &H54444D53
		Private Const Version As Integer = 1

		Public Property BiometricType As NBiometricType
		Public Property Score As Integer
		Public Property FacesScore As Integer
		Public Property FingersScore As Integer
		Public Property IrisesScore As Integer
		Public Property PalmsScore As Integer
		Public Property VoicesScore As Integer
		Public Property Faces As NLMatchingDetails() = New NLMatchingDetails() {}
		Public Property Fingers As NFMatchingDetails() = New NFMatchingDetails() {}
		Public Property Irises As NEMatchingDetails() = New NEMatchingDetails() {}
		Public Property Palms As NFMatchingDetails() = New NFMatchingDetails() {}
		Public Property Voices As NSMatchingDetails() = New NSMatchingDetails() {}

		Friend Sub New()
		End Sub

		''' <summary>
		''' Reads what Save wrote; other bytes throw an ArgumentException.
		''' </summary>
		Public Sub New(ByVal buffer As NBuffer)
			Dim data As Byte() = buffer.ToByteArray()
			Try
				Using reader As New BinaryReader(New MemoryStream(data, False))
					If reader.ReadInt32() <> Magic OrElse reader.ReadInt32() <> Version Then Throw New ArgumentException("The bytes are not matching details.")
					BiometricType = CType(reader.ReadInt32(), NBiometricType)
					Score = reader.ReadInt32()
					FingersScore = reader.ReadInt32()
					PalmsScore = reader.ReadInt32()
					FacesScore = reader.ReadInt32()
					IrisesScore = reader.ReadInt32()
					VoicesScore = reader.ReadInt32()
					Fingers = ReadEntries(Of NFMatchingDetails)(reader)
					Palms = ReadEntries(Of NFMatchingDetails)(reader)
					Faces = ReadEntries(Of NLMatchingDetails)(reader)
					Irises = ReadEntries(Of NEMatchingDetails)(reader)
					Voices = ReadEntries(Of NSMatchingDetails)(reader)
					If reader.BaseStream.Position <> data.Length Then Throw New ArgumentException("The bytes go on past the matching details.")
				End Using
			Catch ex As EndOfStreamException
				Throw New ArgumentException("The matching details bytes are cut short.", ex)
			End Try
		End Sub

		Private Shared Function ReadEntries(Of T As {NXMatchingDetails, New})(ByVal reader As BinaryReader) As T()
			Dim entries(NRecord.ReadCount(reader, 8) - 1) As T
			For i As Integer = 0 To entries.Length - 1
				entries(i) = New T() With {.MatchedIndex = reader.ReadInt32(), .Score = reader.ReadInt32()}
			Next
			Return entries
		End Function

		Public Function Save() As NBuffer
			Using stream As New MemoryStream(), writer As New BinaryWriter(stream)
				writer.Write(Magic)
				writer.Write(Version)
				For Each value As Integer In New Integer() {CInt(BiometricType), Score, FingersScore, PalmsScore, FacesScore, IrisesScore, VoicesScore}
					writer.Write(value)
				Next
				For Each entries As NXMatchingDetails() In New NXMatchingDetails()() {Fingers, Palms, Faces, Irises, Voices}
					writer.Write(entries.Length)
					For Each entry As NXMatchingDetails In entries
						writer.Write(entry.MatchedIndex)
						writer.Write(entry.Score)
					Next
				Next
				writer.Flush()
				Return New NBuffer(stream.ToArray())
			End Using
		End Function
	End Class
End Namespace
