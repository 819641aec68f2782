Imports Neurotec.Biometrics
Imports Neurotec.Devices
Imports Neurotec.Samples
Imports Neurotec.Samples.Irises

''' <summary>
''' The iris capture page from image files and from the scanner stand-in, opened inside a wizard
''' (its licence is refused, so it is built directly).
''' </summary>
<Collection("WizardData")>
Public Class IrisesTests
	Implements IDisposable

	''' <summary>
	''' Collects the text of every message box the page shows, each answered Yes; tests expect it
	''' empty or check the exact messages.
	''' </summary>
	Private ReadOnly _messages As List(Of String) = CaptureMessages(DialogResult.Yes)
	Private _wizard As WizardForm
	Private _page As AddIrisesPage

	Public Sub Dispose() Implements IDisposable.Dispose
		CloseWizard(_wizard, Function() Not Ctl(Of ComponentModel.BackgroundWorker)("bwCapture").IsBusy)
		PlugDevice("NEUROTEC_STUB_IRISSCANNER", Nothing, "_irisScanners", NDeviceType.IrisScanner)
	End Sub

	Private Sub Open(ByVal scanner As String)
		PlugDevice("NEUROTEC_STUB_IRISSCANNER", scanner, "_irisScanners", NDeviceType.IrisScanner)
		_page = New AddIrisesPage()
		_wizard = OpenPage(WizardScenario.Enroll, _page)
	End Sub

	Private Function Ctl(Of T)(ByVal name As String) As T
		Return Control(Of T)(_page, name)
	End Function

	''' <summary>
	''' Left gives the left box; every other position gives the right one.
	''' </summary>
	Private Function Eye(ByVal position As NEPosition) As IrisView
		Return Ctl(Of IrisView)(If(position = NEPosition.Left, "leftIrisBox", "rightIrisBox"))
	End Function

	''' <summary>
	''' Capture progress is read from the background worker's IsBusy, not from the button text.
	''' </summary>
	Private Function Capturing() As Boolean
		Return Ctl(Of ComponentModel.BackgroundWorker)("bwCapture").IsBusy
	End Function

	''' <summary>
	''' With the file source chosen, Capture opens the file dialog, so the answer is queued before
	''' the click.
	''' </summary>
	Private Sub OpenFile(ByVal path As String)
		AnswerFileDialog(Ctl(Of OpenFileDialog)("openFileDialog"), path)
		Click(Ctl(Of Button)("btnCapture"))
	End Sub

	<Fact()> _
	Public Sub FilesFillTheChosenEyeThenTheOtherAndNextHandsThemOnLeftFirst()
		Open(Nothing)
		Assert.True(Ctl(Of RadioButton)("rbFile").Checked)
		' A click on the right eye chooses it; the left one comes next.
		CallMethod(_page, "IrisBox_MouseClickIris", Eye(NEPosition.Right), New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
		OpenFile(SaveTemp(NoiseImage(21)))
		Assert.Empty(_messages)
		' Only the chosen right eye is filled, and the highlight moves to the left eye, which the
		' next file goes to.
		Assert.Equal(NEPosition.Right, Eye(NEPosition.Right).Record.Template.Position)
		Assert.False(Eye(NEPosition.Left).IsEnrolled)
		Assert.True(Eye(NEPosition.Left).Highlight)
		Assert.False(Eye(NEPosition.Right).Highlight)

		OpenFile(SaveTemp(NoiseImage(22)))
		Assert.Equal(NEPosition.Left, Eye(NEPosition.Left).Record.Template.Position)
		Assert.NotNull(Eye(NEPosition.Left).Image)
		ClickNext(_wizard)
		' The wizard data lists the left iris first, although the right one was loaded first.
		Assert.Equal(New NEPosition() {NEPosition.Left, NEPosition.Right}, WizardData.Irises.Select(Function(r) r.Template.Position).ToArray())
	End Sub

	<Fact()> _
	Public Sub BlankImageFileIsRefused()
		Open(Nothing)
		OpenFile(SaveTemp(BlankImage()))
		Assert.StartsWith("Template extraction failed: ", Assert.Single(_messages))
		Assert.False(Eye(NEPosition.Left).IsEnrolled)
	End Sub

	''' <summary>
	''' Both eyes come from one two-eye capture; after the right one is removed, the next capture
	''' takes that eye alone and leaves the left record as it was.
	''' </summary>
	<Fact()> _
	Public Sub ScannerCapturesBothEyesAtOnceThenARemovedEyeAlone()
		Open(SaveTemp(NoiseImage(23)))
		Assert.True(Ctl(Of RadioButton)("rbScanner").Checked)
		Click(Ctl(Of Button)("btnCapture"))
		Assert.True(WaitFor(Function() Not Capturing()))
		Assert.Empty(_messages)
		Dim left As IrisRecord = Eye(NEPosition.Left).Record
		Assert.Equal(NEPosition.Left, left.Template.Position)
		Assert.Equal(NEPosition.Right, Eye(NEPosition.Right).Record.Template.Position)
		Assert.Equal("Capture", Ctl(Of Button)("btnCapture").Text)

		' The remove item acts on the eye held in the menu's Tag, so the right eye is put there
		' before the click.
		Ctl(Of ContextMenuStrip)("myContextMenuStrip").Tag = Eye(NEPosition.Right)
		Ctl(Of ToolStripMenuItem)("removeToolStripMenuItem").PerformClick()
		Assert.False(Eye(NEPosition.Right).IsEnrolled)
		Click(Ctl(Of Button)("btnCapture"))
		Assert.True(WaitFor(Function() Not Capturing()))
		Assert.Equal(NEPosition.Right, Eye(NEPosition.Right).Record.Template.Position)
		' The same record object shows the second capture did not replace the left eye.
		Assert.Same(left, Eye(NEPosition.Left).Record)
		Assert.Empty(_messages)
	End Sub

	<Fact()> _
	Public Sub BlankScannerImageIsRefusedForEachEye()
		Open(SaveTemp(BlankImage()))
		Click(Ctl(Of Button)("btnCapture"))
		Assert.True(WaitFor(Function() Not Capturing()))
		' A blank scan fails extraction once for each eye, so two messages are expected.
		Assert.Equal(2, _messages.Count)
		Assert.All(_messages, Sub(m) Assert.StartsWith("Template extraction failed: ", m))
		Assert.False(Eye(NEPosition.Left).IsEnrolled OrElse Eye(NEPosition.Right).IsEnrolled)
	End Sub

	<Fact()> _
	Public Sub StopCapturingStopsTheScanner()
		Open(SaveTemp(NoiseImage(24)))
		Dim capture As Button = Ctl(Of Button)("btnCapture")
		Click(capture)
		Assert.Equal("Stop capturing", capture.Text)
		' A second click while capturing stops it at once: the worker is idle and the source box
		' is enabled again.
		Click(capture)
		Assert.False(Capturing())
		Assert.Equal("Capture", capture.Text)
		Assert.True(Ctl(Of GroupBox)("gbSource").Enabled)
		Assert.False(Eye(NEPosition.Left).IsEnrolled OrElse Eye(NEPosition.Right).IsEnrolled)
		Assert.Empty(_messages)
	End Sub
End Class
