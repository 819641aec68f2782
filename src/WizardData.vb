' Holds the shared state of a biometric enrollment wizard and turns matching outcomes into display
' text. For each modality, records are staged in a New list and then either committed to the
' matching main list by MoveNewTemplatesToTemplates or dropped by ClearNewTemplates.
' GetTemplateFromRecords builds one NTemplate from the committed lists only, and ClearData
' disposes them. ResultMessage picks a formatter based on Scenario and UseLocalDb: local matching
' results, a cluster matching task, or a local 1:1 verification of Template against the record
' named by TemplateId.
Imports Neurotec.Biometrics
Imports Neurotec.Cluster
Imports Neurotec.Devices
Imports System.Text
Imports Neurotec.IO
Imports Neurotec.Licensing
Imports Neurotec.Samples.Faces
Imports Neurotec.Samples.Fingers
Imports Neurotec.Samples.Irises
Imports Neurotec.Samples.Palms
Imports Neurotec.Samples.Voices

''' <summary>
''' class contains all data needed during enrollment
''' </summary>
Friend NotInheritable Class WizardData
	''' <summary>
	''' The private constructor means the class is used only through its shared members.
	''' </summary>
	Private Sub New()
	End Sub

	'only objects are used to represent templates in business object model
	'access these object during enrollment
	Public Shared ReadOnly NewFingers As New List(Of FingerRecord)()
	''' <summary>
	''' Each modality has a staging list (New prefix) and a committed list; only the committed lists
	''' feed GetTemplateFromRecords and are disposed by ClearData.
	''' </summary>
	Public Shared ReadOnly Fingers As New List(Of FingerRecord)()
	Public Shared ReadOnly NewPalms As New List(Of PalmRecord)()
	Public Shared ReadOnly Palms As New List(Of PalmRecord)()
	Public Shared ReadOnly NewIrises As New List(Of IrisRecord)()
	Public Shared ReadOnly Irises As New List(Of IrisRecord)()
	Public Shared ReadOnly NewFaces As New List(Of FaceRecord)()
	Public Shared ReadOnly Faces As New List(Of FaceRecord)()
	Public Shared ReadOnly NewVoices As New List(Of VoiceRecord)()
	Public Shared ReadOnly Voices As New List(Of VoiceRecord)()

	''' <summary>
	''' Appends the staged records to the committed lists and then empties the staging lists. The
	''' same objects now live in the committed lists, so clearing the staging lists does not dispose
	''' them.
	''' </summary>
	Public Shared Sub MoveNewTemplatesToTemplates()
		Fingers.AddRange(NewFingers)
		NewFingers.Clear()

		Palms.AddRange(NewPalms)
		NewPalms.Clear()

		Irises.AddRange(NewIrises)
		NewIrises.Clear()

		Faces.AddRange(NewFaces)
		NewFaces.Clear()

		Voices.AddRange(NewVoices)
		NewVoices.Clear()
	End Sub

	''' <summary>
	''' Drops the staged records without calling Dispose on them and leaves the committed lists
	''' unchanged.
	''' </summary>
	Public Shared Sub ClearNewTemplates()
		NewFingers.Clear()
		NewPalms.Clear()
		NewIrises.Clear()
		NewFaces.Clear()
		NewVoices.Clear()
	End Sub

	''' <summary>
	''' Builds a new template each call from the committed lists only, adding faces, fingers,
	''' irises, palms and voices in that order. Records still in the New lists are left out unless
	''' MoveNewTemplatesToTemplates ran first. If every list is empty, the template is empty.
	''' </summary>
	Public Shared Function GetTemplateFromRecords() As NTemplate
		Dim template As New NTemplate()
		For Each face As FaceRecord In Faces
			face.AddToTemplate(template)
		Next face
		For Each finger As FingerRecord In Fingers
			finger.AddToTemplate(template)
		Next finger
		For Each iris As IrisRecord In Irises
			iris.AddToTemplate(template)
		Next iris
		For Each palm As PalmRecord In Palms
			palm.AddToTemplate(template)
		Next palm
		For Each voice As VoiceRecord In Voices
			voice.AddToTemplate(template)
		Next voice
		Return template
	End Function


	''' <summary>
	''' ResultMessage reads this as the probe template in the Verify scenario; ClearData resets it
	''' to Nothing.
	''' </summary>
	Public Shared Property Template() As NTemplate
	''' <summary>
	''' Disposes every committed record before clearing its list, so those records must not be used
	''' afterwards. The staging lists are not touched here.
	''' </summary>
	Public Shared Sub ClearData()
		Template = Nothing
		'clear objects
		For Each finger As FingerRecord In Fingers
			finger.Dispose()
		Next finger
		Fingers.Clear()

		For Each palm As PalmRecord In Palms
			palm.Dispose()
		Next palm
		Palms.Clear()

		For Each iris As IrisRecord In Irises
			iris.Dispose()
		Next iris
		Irises.Clear()

		For Each face As FaceRecord In Faces
			face.Dispose()
		Next face
		Faces.Clear()

		For Each voice As VoiceRecord In Voices
			voice.Dispose()
		Next voice
		Voices.Clear()
	End Sub

	Public Shared Property UseLocalDb() As Boolean
	Public Shared Property AcceleratorMode() As Boolean

	Public Shared Property LocalDatabase() As Database
	Public Shared Property Scenario() As WizardScenario
	Public Shared Property CancelButtonWizardPage() As String
	Public Shared Property ClusterTask() As ClusterClient.MatchingTask
	Public Shared Property LocalMatchingResults() As MatchingResult()
	Public Shared Property EnrollmentResult() As String
	Public Shared Property TemplateId() As String
	''' <summary>
	''' Backed by an explicit shared field instead of an auto-property; the getter and setter only
	''' pass the value through.
	''' </summary>
	Public Shared Property CheckForDuplicatesBeforeEnrollment() As Boolean
		Get
			Return _checkForDuplicates
		End Get
		Set(ByVal value As Boolean)
			_checkForDuplicates = value
		End Set
	End Property
	Private Shared _checkForDuplicates As Boolean

	''' <summary>
	''' Returns True only when every bit of toCheck is set in flags. For example, with flags = Face
	''' Or Finger, checking Face gives True, but checking Face Or Iris gives False because the Iris
	''' bit is missing.
	''' </summary>
	Private Shared Function ContainsFlag(ByVal flags As NBiometricType, ByVal toCheck As NBiometricType) As Boolean
		Return (flags And toCheck) = toCheck
	End Function

	''' <summary>
	''' For each modality flag set in details.BiometricType, appends a header with that modality's
	''' score and then one line per entry. The index counts entry positions in the details list, and
	''' a MatchedIndex of -1 is written as "doesn't match".
	''' </summary>
	Private Shared Sub MatchDetailsToString(ByVal details As NMatchingDetails, ByVal taskDetails As StringBuilder)
		Dim index As Integer
		If ContainsFlag(details.BiometricType, NBiometricType.Face) Then
			taskDetails.Append("    Face match details:")
			taskDetails.AppendLine(String.Format(" score: {0}", details.FacesScore))
			index = 0
			For Each matchingDetails As NLMatchingDetails In details.Faces
				If matchingDetails.MatchedIndex <> -1 Then
					taskDetails.AppendLine(String.Format("    face index {0}: matched with index {1}, score = {2};", index, matchingDetails.MatchedIndex, matchingDetails.Score))
				Else
					taskDetails.AppendLine(String.Format("    face index {0}: doesn't match;", index))
				End If
				index += 1
			Next matchingDetails
		End If
		If ContainsFlag(details.BiometricType, NBiometricType.Finger) Then
			taskDetails.Append("    Fingerprint match details:")
			taskDetails.AppendLine(String.Format(" score = {0}", details.FingersScore))
			index = 0
			For Each matchingDetails As NFMatchingDetails In details.Fingers
				If matchingDetails.MatchedIndex <> -1 Then
					taskDetails.AppendLine(String.Format("    fingerprint index {0}: matched with index {1}, score = {2};", index, matchingDetails.MatchedIndex, matchingDetails.Score))
				Else
					taskDetails.AppendLine(String.Format("    fingerprint index {0}: doesn't match;", index))
				End If
				index += 1
			Next matchingDetails
		End If
		If ContainsFlag(details.BiometricType, NBiometricType.Iris) Then
			taskDetails.Append("    Irises match details:")
			taskDetails.AppendLine(String.Format(" score = {0}", details.IrisesScore))
			index = 0
			For Each matchingDetails As NEMatchingDetails In details.Irises
				If matchingDetails.MatchedIndex <> -1 Then
					taskDetails.AppendLine(String.Format("    irises index {0}: matched with index {1}, score = {2};", index, matchingDetails.MatchedIndex, matchingDetails.Score))
				Else
					taskDetails.AppendLine(String.Format("    irises index {0}: doesn't match;", index))
				End If
				index += 1
			Next matchingDetails
		End If
		If ContainsFlag(details.BiometricType, NBiometricType.Palm) Then
			taskDetails.Append("    Palmprint match details:")
			taskDetails.AppendLine(String.Format(" score = {0}", details.PalmsScore))
			index = 0
			' Palms are read as NFMatchingDetails, the same type used for fingerprints.
			For Each matchingDetails As NFMatchingDetails In details.Palms
				If matchingDetails.MatchedIndex <> -1 Then
					taskDetails.AppendLine(String.Format("    palmprint index {0}: matched with index {1}, score = {2};", index, matchingDetails.MatchedIndex, matchingDetails.Score))
				Else
					taskDetails.AppendLine(String.Format("    palmprint index {0}: doesn't match;", index))
				End If
				index += 1
			Next matchingDetails
		End If
		If ContainsFlag(details.BiometricType, NBiometricType.Voice) Then
			taskDetails.Append("    Voice match details:")
			taskDetails.AppendLine(String.Format(" score = {0}", details.VoicesScore))
			index = 0
			For Each matchingDetails As NSMatchingDetails In details.Voices
				If matchingDetails.MatchedIndex <> -1 Then
					taskDetails.AppendLine(String.Format("    voices index {0}: matched with index {1}, score = {2};", index, matchingDetails.MatchedIndex, matchingDetails.Score))
				Else
					taskDetails.AppendLine(String.Format("    voices index {0}: doesn't match;", index))
				End If
				index += 1
			Next matchingDetails
		End If
		' Only when none of the five modality flags is set does the method append the overall
		' details.Score, so the caller's line is never left without a score.
		If (Not ContainsFlag(details.BiometricType, NBiometricType.Face)) And (Not ContainsFlag(details.BiometricType, NBiometricType.Finger)) And (Not ContainsFlag(details.BiometricType, NBiometricType.Iris)) And (Not ContainsFlag(details.BiometricType, NBiometricType.Palm)) And (Not ContainsFlag(details.BiometricType, NBiometricType.Voice)) Then
			taskDetails.AppendLine(String.Format(" score = {0}", details.Score))
		End If
	End Sub

	''' <summary>
	''' A null array and an empty array both produce "No matches found". Each result always gets its
	''' id and score line, and the per-modality breakdown is added only when Details is present.
	''' </summary>
	Private Shared Function LocalMatchingResultsToString(ByVal results() As MatchingResult) As String
		Dim builder As New StringBuilder()
		If results Is Nothing Then
			builder.AppendLine("No matches found")
			Return builder.ToString()
		End If
		If results.Length < 1 Then
			builder.AppendLine("No matches found")
			Return builder.ToString()
		End If
		For Each result As MatchingResult In results
			builder.AppendLine(String.Format("Matched with id={0}, score={1}", result.RecordId, result.Score))
			If result.Details Is Nothing Then
				Continue For
			End If
			MatchDetailsToString(result.Details, builder)
		Next result
		Return builder.ToString()
	End Function

	''' <summary>
	''' For a Finished task with results, each result's md byte array is parsed into
	''' NMatchingDetails. Any parse exception is swallowed, so that result shows only its score, id
	''' and a blank line. Error state appends the task message, and a null task returns fixed text
	''' instead of throwing.
	''' </summary>
	Private Shared Function MatchingTaskToString(ByVal matchingTask As ClusterClient.MatchingTask) As String
		If matchingTask IsNot Nothing Then
			Dim builder As New StringBuilder()
			builder.AppendFormat("Task id: {0}", matchingTask.taskId)
			builder.AppendLine()
			builder.AppendFormat("State: {0}", matchingTask.state)
			builder.AppendLine()
			If matchingTask.state = ClusterClient.MatchingTask.TaskState.Finished Then
				' This text is appended without a line break, so it is the last thing written for
				' a Finished task with no results.
				If matchingTask.results Is Nothing OrElse matchingTask.results.Length <= 0 Then
					builder.Append("No matches found")
				End If
			End If
			' Rechecks the Finished state and non-empty results; this branch and the one above
			' cannot both run.
			If matchingTask.state = ClusterClient.MatchingTask.TaskState.Finished AndAlso (matchingTask.results IsNot Nothing) AndAlso matchingTask.results.Length > 0 Then
				builder.AppendLine()
				builder.AppendLine("Matching details:")
				For Each result As ClusterResults In matchingTask.results
					Dim details As NMatchingDetails = Nothing
					builder.AppendLine(String.Format("Score={0}", result.similarity))
					If (result.md IsNot Nothing) AndAlso (result.md.Length > 0) Then
						Try
							details = New NMatchingDetails(New NBuffer(result.md))
						Catch
						End Try
					End If
					builder.AppendLine(String.Format("Matched with id={0}", result.id))
					If details Is Nothing Then
						builder.AppendLine()
					Else
						MatchDetailsToString(details, builder)
						builder.AppendLine()
					End If
				Next result
			End If
			If matchingTask.state = ClusterClient.MatchingTask.TaskState.Error Then
				builder.AppendLine(String.Format("Message: {0}", matchingTask.msg))
			End If
			Return builder.ToString()
		End If
		Return "Matching task is NULL"
	End Function

	Private Shared Function VerificationResultsToString(ByVal md As NMatchingDetails, ByVal id As String) As String
		Dim builder As New StringBuilder()
		builder.AppendLine(String.Format("Verified against id={0}", id))
		MatchDetailsToString(md, builder)
		Return builder.ToString()
	End Function

	''' <summary>
	''' Identify and Enroll use LocalMatchingResults when UseLocalDb is set and ClusterTask
	''' otherwise. Verify works only with the local database. Any other scenario throws.
	''' </summary>
	Public Shared ReadOnly Property ResultMessage() As String
		Get
			If Scenario = WizardScenario.Identify OrElse Scenario = WizardScenario.Enroll Then
				If UseLocalDb Then
					Return LocalMatchingResultsToString(LocalMatchingResults)
				End If
				Return MatchingTaskToString(ClusterTask)
			End If
			Dim result As String
			If Scenario = WizardScenario.Verify Then
				If UseLocalDb Then
					' Looks up the record by TemplateId; a missing record returns an explanatory
					' message instead of attempting to match.
					Dim record As Record = LocalDatabase.Records(TemplateId)
					If record Is Nothing Then
						Return String.Format("Record with specified id ({0}) not found in the local database. Please check if template ID is correct.", TemplateId)
					End If
					Try
						Dim details As NMatchingDetails = Nothing
						' Compares the stored record's template with the shared Template and fills
						' details through the ByRef argument. Any exception from matching or
						' formatting becomes the returned text.
						LocalMatcher.Instance.Verify(record.Template, Template, details)
						result = VerificationResultsToString(details, TemplateId)
					Catch ex As System.Exception
						result = ex.Message
					End Try
				Else
					Return "Remote matcher doesn't support verification (1:1)."
				End If
			Else
				Throw New System.Exception("Result message not suported for selected scenario")
			End If

			Return result
		End Get
	End Property

	''' <summary>
	''' Starts as an empty string and is never written in this class.
	''' </summary>
	Public Shared ErrorMessage As String = ""
End Class
