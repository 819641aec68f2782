''' <summary>
''' Results page of the Enroll scenario: before the result is shown it enrolls WizardData.Template
''' under WizardData.TemplateId, locally or through the server, unless the duplicate check found
''' the template already in the database.
''' </summary>
Public Class EnrollmentResultsPage
	Inherits ResultsPage

	Protected Overrides Sub OnBeforeShowResults()
		' An error of the duplicate check is shown as it is.
		If WizardData.ErrorMessage <> "" Then Return

		If WizardData.CheckForDuplicatesBeforeEnrollment AndAlso DuplicatesFound() Then
			WizardData.ErrorMessage = "Person enrollment was not completed." & vbCrLf & "Reason: the duplicate check before enrollment did not pass." & vbCrLf & WizardData.ResultMessage
			Return
		End If

		Try
			Dim bytes() As Byte = WizardData.Template.Save().ToByteArray()
			If WizardData.UseLocalDb Then
				WizardData.LocalDatabase.Add(New Record(WizardData.TemplateId, bytes))
			Else
				ClusterClient.Instance.EnrollTemplate(WizardData.TemplateId, bytes, New Dictionary(Of String, String)())
			End If
			WizardData.EnrollmentResult = String.Format("Person enrolled successfully with id={0}", WizardData.TemplateId)
		Catch ex As Exception
			WizardData.ErrorMessage = ex.Message
		End Try
	End Sub

	''' <summary>
	''' True when the duplicate check found matches, or when the remote check did not finish.
	''' </summary>
	Private Shared Function DuplicatesFound() As Boolean
		If WizardData.UseLocalDb Then
			Return WizardData.LocalMatchingResults IsNot Nothing AndAlso WizardData.LocalMatchingResults.Length > 0
		End If
		Dim task As ClusterClient.MatchingTask = WizardData.ClusterTask
		Return task Is Nothing OrElse task.state <> ClusterClient.MatchingTask.TaskState.Finished OrElse (task.results IsNot Nothing AndAlso task.results.Length > 0)
	End Function
End Class
