Imports Neurotec.Biometrics
Imports Neurotec.IO
Imports Neurotec.Samples.Fingers

''' <summary>
''' The matcher used against the local database and inside a template. Its NMatcher is the one
''' the settings panels configure.
''' </summary>
Public Class LocalMatcher
	Private ReadOnly _matcher As New NMatcher()
	Private _canceled As Boolean

	Private Sub New()
	End Sub

	Public Shared ReadOnly Instance As New LocalMatcher()

	Public ReadOnly Property Matcher() As NMatcher
		Get
			Return _matcher
		End Get
	End Property

	''' <summary>
	''' Stops a running identification, which then throws.
	''' </summary>
	Public Sub Cancel()
		_canceled = True
	End Sub

	''' <summary>
	''' Returns the score, 0 when the two do not match.
	''' </summary>
	Public Function Verify(ByVal template() As Byte, ByVal otherTemplate As NTemplate, ByRef details As NMatchingDetails) As Integer
		Return _matcher.Verify(template, otherTemplate.Save().ToByteArray(), details)
	End Function

	''' <summary>
	''' Compares two saved records (or templates); returns the score, 0 when they do not match.
	''' </summary>
	Public Function Verify(ByVal record As NBuffer, ByVal otherRecord As NBuffer, ByRef details As NMatchingDetails) As Integer
		Return _matcher.Verify(record, otherRecord, details)
	End Function

	''' <summary>
	''' True when the fingerprint matches the template of any of the records.
	''' </summary>
	Public Function RecordsContainsFingerprint(ByVal records() As FingerRecord, ByVal fingerprint As NFRecord) As Boolean
		Dim details As NMatchingDetails = Nothing
		For Each rec As FingerRecord In records
			If Verify(fingerprint.Save(), rec.Template.Save(), details) > 0 Then Return True
		Next
		Return False
	End Function

	''' <summary>
	''' Matches the template against every record of the database, reporting the percentage done
	''' and the matches found so far after each record. Returns the matches, best score first.
	''' Cancel stops it with an exception.
	''' </summary>
	Public Function Identify(ByVal template As NTemplate, ByVal database As Database, ByVal progress As IdentificationProgressDelegate) As MatchingResult()
		_canceled = False
		Dim probe() As Byte = template.Save().ToByteArray()
		Dim ids() As String = database.Ids.ToArray()
		Dim results As New List(Of MatchingResult)()
		For i As Integer = 0 To ids.Length - 1
			If _canceled Then Throw New OperationCanceledException("Identification was canceled.")
			Dim details As NMatchingDetails = Nothing
			Dim score As Integer = _matcher.Verify(probe, database.Records(ids(i)).Template, details)
			If score > 0 Then results.Add(New MatchingResult(ids(i), score, details))
			progress((i + 1) * 100 \ ids.Length, results.Count)
		Next
		Return results.OrderByDescending(Function(r) r.Score).ToArray()
	End Function
End Class
