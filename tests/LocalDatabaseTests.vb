Imports System.IO
Imports Neurotec.Biometrics
Imports Neurotec.Images
Imports Neurotec.Samples
Imports Neurotec.Samples.Fingers
Imports Neurotec.Samples.Matching

''' <summary>
''' Enrolling, identifying and verifying against the local database, driven through the wizard
''' pages as a user would drive them.
''' </summary>
<Collection("WizardData")>
Public Class LocalDatabaseTests
	Implements IDisposable

	''' <summary>
	''' Each test instance gets its own new folder under the temp path, so database files never
	''' collide between tests. Dispose removes the whole folder, not just this file.
	''' </summary>
	Private ReadOnly _dbPath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "db.xml")
	''' <summary>
	''' Messages the tested code shows are collected here and answered with Yes.
	''' SummaryRemovesTheSelectedRecord relies on that answer to confirm "Remove item?". Dispose
	''' clears Utilities.MessageHandler again.
	''' </summary>
	Private ReadOnly _messages As List(Of String) = CaptureMessages(DialogResult.Yes)
	''' <summary>
	''' Set only by StartWizard, so tests that never open a wizard leave it Nothing and Dispose
	''' skips it.
	''' </summary>
	Private _wizard As WizardForm

	''' <summary>
	''' WizardData is shared state, and the "WizardData" collection keeps xUnit from running these
	''' tests in parallel. Every field a test reads is reset here, so nothing carries over from an
	''' earlier test.
	''' </summary>
	Public Sub New()
		WizardData.ClearData()
		WizardData.ClearNewTemplates()
		WizardData.ErrorMessage = ""
		WizardData.CancelButtonWizardPage = ""
		WizardData.EnrollmentResult = Nothing
		WizardData.LocalMatchingResults = Nothing
		WizardData.CheckForDuplicatesBeforeEnrollment = False
		WizardData.UseLocalDb = True
		' Loading a path that does not exist yet gives an empty database; DatabaseSurvivesARestart
		' checks this with a missing file.
		WizardData.LocalDatabase = Database.Load(_dbPath)
	End Sub

	''' <summary>
	''' The message handler is cleared and the wizard disposed before the folder goes.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		Utilities.MessageHandler = Nothing
		If _wizard IsNot Nothing Then _wizard.Dispose()
		' The delete is recursive because tests also write saved.dat and template.dat beside the
		' database. The check covers tests where nothing created the folder.
		If Directory.Exists(Path.GetDirectoryName(_dbPath)) Then Directory.Delete(Path.GetDirectoryName(_dbPath), True)
	End Sub

#Region "Helpers"
	''' <summary>
	''' A finger record extracted by the stand-in extractor from a noise image; each seed gives
	''' another finger.
	''' </summary>
	Friend Shared Function NewFinger(ByVal seed As Integer) As FingerRecord
		' The bitmap is disposed when Using ends. The NImage built from it outlives it and serves
		' as both images of the returned record.
		Using bmp As Bitmap = NoiseImage(seed, 64, 64)
			Dim image As NImage = NImage.FromBitmap(bmp)
			Dim status As NfeExtractionStatus
			Dim record As NFRecord = New NFExtractor().Extract(image.ToGrayscale(), NFPosition.RightIndexFinger, NFImpressionType.LiveScanPlain, status)
			' Failing here keeps a bad extraction from surfacing later as a puzzling match
			' failure.
			Assert.Equal(NfeExtractionStatus.TemplateCreated, status)
			Return New FingerRecord(record, image, image)
		End Using
	End Function

	''' <summary>
	''' Builds a template holding only this finger. Tests use it both for enrolling and as the
	''' probe, so a finger is matched against itself.
	''' </summary>
	Private Shared Function TemplateOf(ByVal finger As FingerRecord) As NTemplate
		Dim template As New NTemplate()
		finger.AddToTemplate(template)
		Return template
	End Function

	Private Sub Enroll(ByVal id As String, ByVal finger As FingerRecord)
		' Writes straight to the database without the wizard. DatabaseSurvivesARestart shows the
		' stored bytes land in the file at _dbPath.
		WizardData.LocalDatabase.Add(New Record(id, TemplateOf(finger).Save().ToByteArray()))
	End Sub

	''' <summary>
	''' Shows the wizard at its first page, as Start does without blocking.
	''' </summary>
	Private Sub StartWizard(ByVal scenario As WizardScenario, ByVal ParamArray pages() As WizardPage)
		' The scenario is set before any page is shown, so the first page already sees it.
		WizardData.Scenario = scenario
		_wizard = New WizardForm(pages)
		_wizard.Show()
		' Result pages do their work when shown. Several tests read ResultText straight after this
		' call without clicking anything.
		_wizard.ShowPage(0, False)
	End Sub

	Private Sub ClickNext()
		' Runs the Next button's click handler with the form as sender, as a real click would.
		CallMethod(_wizard, "btnNext_Click", _wizard, EventArgs.Empty)
	End Sub

	''' <summary>
	''' Pumps messages until the wizard reaches the page (matching runs on its own thread).
	''' </summary>
	Private Sub WaitForPage(ByVal index As Integer)
		' The assertion fails the test if WaitFor does not see the page number reached.
		Assert.True(WaitFor(Function() _wizard.CurrentPageNumber = index))
	End Sub

	Private Function ResultText() As String
		' Reads the current page, so callers must first be on a results page that has this
		' RichTextBox.
		Return GetField(Of RichTextBox)(_wizard.GetCurrentPage(), "rtbResults").Text
	End Function

	''' <summary>
	''' Runs the action, which opens a modal dialog, and answers the dialog once it is shown.
	''' </summary>
	Private Shared Sub WithDialog(ByVal action As Action, ByVal findDialog As Func(Of Form), ByVal answer As Action(Of Form))
		' The action blocks inside a modal message loop, so the dialog is answered from a 50 ms
		' WinForms timer whose ticks that loop still dispatches.
		Dim timer As New Timer() With {.Interval = 50}
		AddHandler timer.Tick, Sub()
			                       Dim dialog As Form = findDialog()
			                       ' In early ticks the dialog may not exist yet or may not be
			                       ' shown; polling simply continues.
			                       If dialog Is Nothing OrElse Not dialog.Visible Then Return
			                       ' The timer stops before answering, so no further tick can
			                       ' answer a second time while answer runs.
			                       timer.Stop()
			                       answer(dialog)
		                       End Sub
		timer.Start()
		Try
			action()
		Finally
			' Disposed even when the action throws, so no stray tick fires into a later test.
			timer.Dispose()
		End Try
	End Sub

	''' <summary>
	''' Runs the action, which opens the file dialog, and types the file name into it (Mono's
	''' dialog) as a user would.
	''' </summary>
	Private Shared Sub WithFileDialog(ByVal action As Action, ByVal fileDialog As FileDialog, ByVal fileName As String)
		' Mono's dialog otherwise opens in the folder it last remembered, which may be gone.
		fileDialog.InitialDirectory = Path.GetDirectoryName(fileName)
		' The dialog's private form, name box and open/save button are reached by field name.
		' Typing the name and clicking closes the dialog, which lets the action return.
		WithDialog(action, Function() GetField(Of Form)(fileDialog, "form"),
		           Sub(form)
			           GetField(Of ComboBox)(fileDialog, "fileNameComboBox").Text = fileName
			           GetField(Of Button)(fileDialog, "openSaveButton").PerformClick()
		           End Sub)
	End Sub
#End Region

	<Fact>
	Public Sub EnrollFromSummaryPageAddsTheTemplateUnderItsId()
		' The full path: the typed id goes from the summary page into enrollment, which then shows
		' page 1.
		Dim finger As FingerRecord = NewFinger(1)
		WizardData.NewFingers.Add(finger)
		StartWizard(WizardScenario.Enroll, New SummaryPage(), New EnrollmentResultsPage())
		GetField(Of TextBox)(_wizard.GetCurrentPage(), "_tbTemplateId").Text = "alice"

		ClickNext()

		Assert.Equal(1, _wizard.CurrentPageNumber)
		Assert.Equal("Person enrolled successfully with id=alice", ResultText())
		Dim details As NMatchingDetails = Nothing
		' The database is reloaded from disk to prove enrollment was saved. A positive verify
		' score shows the stored template is this finger.
		Assert.True(LocalMatcher.Instance.Verify(Database.Load(_dbPath).Records("alice").Template, TemplateOf(finger), details) > 0)
	End Sub

	<Fact>
	Public Sub EnrollingAnExistingIdFails()
		' Enrolled directly, so only the wizard's second attempt is under test.
		Enroll("alice", NewFinger(1))
		WizardData.TemplateId = "alice"
		WizardData.Template = TemplateOf(NewFinger(2))
		' Showing the results page alone runs enrollment with WizardData.TemplateId and Template.
		StartWizard(WizardScenario.Enroll, New EnrollmentResultsPage())

		Assert.Equal("Record with specified id (alice) already exists in the local database.", ResultText())
		' The file on disk must still hold only the first record.
		Assert.Equal(1, Database.Load(_dbPath).Ids.Count())
	End Sub

	<Fact>
	Public Sub DuplicateCheckRefusesTheSameTemplateUnderANewId()
		' The same finger is offered under a new id with the duplicate check on, so matching must
		' find the earlier record.
		Dim finger As FingerRecord = NewFinger(1)
		Enroll("alice", finger)
		WizardData.TemplateId = "bob"
		WizardData.Template = TemplateOf(finger)
		WizardData.CheckForDuplicatesBeforeEnrollment = True
		StartWizard(WizardScenario.Enroll, New MatchingProgressPage(), New EnrollmentResultsPage())

		' The progress page matches on its own thread and moves to page 1 without a click.
		WaitForPage(1)

		Assert.StartsWith("Person enrollment was not completed.", ResultText())
		Assert.Contains("Matched with id=alice", ResultText())
		' Records gives Nothing for an id that is not stored, which proves bob was never added.
		Assert.Null(WizardData.LocalDatabase.Records("bob"))
	End Sub

	<Fact>
	Public Sub DuplicateCheckWithoutMatchesEnrolls()
		' A different finger under a new id: the duplicate check finds nothing and enrollment goes
		' ahead.
		Enroll("alice", NewFinger(1))
		WizardData.TemplateId = "bob"
		WizardData.Template = TemplateOf(NewFinger(2))
		WizardData.CheckForDuplicatesBeforeEnrollment = True
		StartWizard(WizardScenario.Enroll, New MatchingProgressPage(), New EnrollmentResultsPage())

		WaitForPage(1)

		Assert.Equal("Person enrolled successfully with id=bob", ResultText())
		Assert.NotNull(WizardData.LocalDatabase.Records("bob"))
	End Sub

	<Fact>
	Public Sub IdentificationFindsTheEnrolledTemplate()
		Dim finger As FingerRecord = NewFinger(1)
		' Bob is enrolled first, so alice being found is not just a matter of her being the first
		' record.
		Enroll("bob", NewFinger(2))
		Enroll("alice", finger)
		WizardData.Template = TemplateOf(finger)
		StartWizard(WizardScenario.Identify, New MatchingProgressPage(), New ResultsPage())

		WaitForPage(1)

		Dim text As String = ResultText()
		' The first line carries a positive score. The indented details line follows, with the
		' newline allowed as either CRLF or LF.
		Assert.Matches("^Matched with id=alice, score=[1-9]\d*\r?\n    Fingerprint match details: score = [1-9]", text)
		Assert.Contains("fingerprint index 0: matched with index 0", text)
		Assert.DoesNotContain("bob", text)
	End Sub

	<Fact>
	Public Sub IdentificationOfAnUnrelatedTemplateFindsNothing()
		Enroll("alice", NewFinger(1))
		WizardData.Template = TemplateOf(NewFinger(2))
		StartWizard(WizardScenario.Identify, New MatchingProgressPage(), New ResultsPage())

		WaitForPage(1)

		Assert.Equal("No matches found", ResultText().Trim())
	End Sub

	<Fact>
	Public Sub CancelStopsIdentification()
		' Three records, so a matcher that ignored cancellation would report progress more than
		' once.
		For i As Integer = 1 To 3
			Enroll("id" & i, NewFinger(i))
		Next
		Dim reports As Integer = 0
		' Cancels on the first progress report.
		Dim progress As IdentificationProgressDelegate = Sub(percent, found)
			                                                 reports += 1
			                                                 LocalMatcher.Instance.Cancel()
		                                                 End Sub

		' Called directly on the matcher rather than through the wizard, so the exception reaches
		' the test.
		Assert.Throws(Of OperationCanceledException)(Function() LocalMatcher.Instance.Identify(TemplateOf(NewFinger(1)), WizardData.LocalDatabase, progress))
		' Exactly one report means the matcher stopped before reporting again.
		Assert.Equal(1, reports)
	End Sub

	<Fact>
	Public Sub VerificationAgainstTheChosenRecord()
		Dim finger As FingerRecord = NewFinger(1)
		Enroll("alice", finger)
		WizardData.TemplateId = "alice"
		WizardData.Template = TemplateOf(finger)
		StartWizard(WizardScenario.Verify, New ResultsPage())

		Assert.Matches("^Verified against id=alice\r?\n    Fingerprint match details: score = [1-9]", ResultText())
	End Sub

	<Fact>
	Public Sub VerificationAgainstAnUnknownId()
		WizardData.TemplateId = "nobody"
		WizardData.Template = TemplateOf(NewFinger(1))
		StartWizard(WizardScenario.Verify, New ResultsPage())

		Assert.Equal("Record with specified id (nobody) not found in the local database. Please check if template ID is correct.", ResultText())
	End Sub

	<Fact>
	Public Sub DatabaseSurvivesARestart()
		' The exact bytes are kept so the round trip can be compared byte for byte.
		Dim bytes() As Byte = TemplateOf(NewFinger(1)).Save().ToByteArray()
		WizardData.LocalDatabase.Add(New Record("alice", bytes))

		' A second Load of the same path reads the file back as a fresh start of the program
		' would.
		Dim reloaded As Database = Database.Load(_dbPath)

		Assert.Equal(New String() {"alice"}, reloaded.Ids.ToArray())
		Assert.Equal(bytes, reloaded.Records("alice").Template)
		Assert.Empty(Database.Load(_dbPath & ".missing").Ids)
	End Sub

	<Fact>
	Public Sub BrowserPicksTheTemplateId()
		' Two records, so the browser has more than one id to choose from and the picked one is
		' checked.
		Enroll("alice", NewFinger(1))
		Enroll("bob", NewFinger(2))
		WizardData.NewFingers.Add(NewFinger(3))
		Dim page As New SummaryPage()
		StartWizard(WizardScenario.Verify, page, New ResultsPage())

		' The browser is modal and found through Application.OpenForms. The double click must end
		' it for the action to return.
		WithDialog(Sub() CallMethod(page, "btnShowDatabase_Click", page, EventArgs.Empty), Function() Application.OpenForms.OfType(Of LocalDatabaseBrowserForm)().FirstOrDefault(),
		           Sub(form)
			           GetField(Of ListBox)(form, "_lbRecords").SelectedItem = "bob"
			           CallMethod(form, "lbRecords_DoubleClick", form, EventArgs.Empty)
		           End Sub)

		Assert.Equal("bob", GetField(Of TextBox)(page, "_tbTemplateId").Text)
	End Sub

	<Fact>
	Public Sub EmptyTemplateIdTurnsTheBoxRed()
		WizardData.NewFingers.Add(NewFinger(1))
		StartWizard(WizardScenario.Enroll, New SummaryPage(), New EnrollmentResultsPage())

		' With no id typed, Next must keep the wizard on page 0.
		ClickNext()

		Assert.Equal(0, _wizard.CurrentPageNumber)
		Assert.Equal(Color.Red, GetField(Of TextBox)(_wizard.GetCurrentPage(), "_tbTemplateId").BackColor)
		' Nothing is enrolled when the id is missing.
		Assert.Empty(WizardData.LocalDatabase.Ids)
	End Sub

	<Fact>
	Public Sub SummaryRemovesTheSelectedRecord()
		' The first finger is kept and the second one, at list index 1, is removed.
		Dim kept As FingerRecord = NewFinger(1)
		WizardData.NewFingers.Add(kept)
		WizardData.NewFingers.Add(NewFinger(2))
		Dim page As New SummaryPage()
		StartWizard(WizardScenario.Enroll, page, New EnrollmentResultsPage())
		Dim list As ListView = GetField(Of ListView)(page, "_listView")
		list.Items(1).Selected = True

		' The confirmation is answered Yes by the captured handler, so the removal goes through.
		CallMethod(page, "btnRemove_Click", page, EventArgs.Empty)

		Assert.Equal("Remove item?", _messages.Single())
		Assert.Equal(New FingerRecord() {kept}, WizardData.Fingers.ToArray())
		Assert.Equal(1, list.Items.Count)
	End Sub

	<Fact>
	Public Sub SummarySavesTheTemplateFile()
		WizardData.NewFingers.Add(NewFinger(1))
		Dim page As New SummaryPage()
		StartWizard(WizardScenario.Enroll, page, New EnrollmentResultsPage())
		Dim file As String = Path.Combine(Path.GetDirectoryName(_dbPath), "saved.dat")
		' The folder may not exist yet, because loading a missing database does not create it.
		Directory.CreateDirectory(Path.GetDirectoryName(file))

		WithFileDialog(Sub() CallMethod(page, "btnSave_Click", page, EventArgs.Empty), GetField(Of FileDialog)(page, "saveFileDialog"), file)

		' The saved file must read back as a template holding one finger, and no error message may
		' appear.
		Dim saved As New NTemplate(System.IO.File.ReadAllBytes(file))
		Assert.Equal(1, saved.Fingers.Records.Count)
		Assert.Empty(_messages)
	End Sub

	<Fact>
	Public Sub LoadTemplateFromFileLeadsToTheSummary()
		Dim file As String = Path.Combine(Path.GetDirectoryName(_dbPath), "template.dat")
		Directory.CreateDirectory(Path.GetDirectoryName(file))
		System.IO.File.WriteAllBytes(file, TemplateOf(NewFinger(1)).Save().ToByteArray())
		Dim page As New SelectModalityPage()
		StartWizard(WizardScenario.Enroll, page, New SummaryPage(), New EnrollmentResultsPage())
		' Choosing "load" makes Next open the template file dialog instead of going to capture.
		GetField(Of RadioButton)(page, "_rBtnLoad").Checked = True

		' After the file is read the wizard goes straight to the summary, which lists the loaded
		' finger.
		WithFileDialog(AddressOf ClickNext, GetField(Of FileDialog)(page, "openTemplateDialog"), file)

		Assert.Equal("SummaryPage", _wizard.GetCurrentPage().Name)
		Assert.Equal(1, WizardData.Fingers.Count)
		Assert.Equal(1, GetField(Of ListView)(_wizard.GetCurrentPage(), "_listView").Items.Count)
	End Sub
End Class
