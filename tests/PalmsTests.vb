Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Gui
Imports Neurotec.Devices
Imports Neurotec.Samples
Imports Neurotec.Samples.Fingers
Imports Neurotec.Samples.Palms

''' <summary>
''' The palm capture page from image files and from the palm scanner stand-in, opened inside a
''' wizard (its licence is refused, so it is built directly).
''' </summary>
<Collection("WizardData")>
Public Class PalmsTests
	Implements IDisposable

	''' <summary>
	''' Messages are collected and answered with Yes; tests assert on what was shown.
	''' </summary>
	Private ReadOnly _messages As List(Of String) = CaptureMessages(DialogResult.Yes)
	Private _wizard As WizardForm
	Private _page As AddPalmsPage

	''' <summary>
	''' CloseWizard is given a condition that holds once no capture is running. The scanner is then
	''' unplugged, so the next test starts clean.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		CloseWizard(_wizard, Function() Not Capturing())
		PlugDevice("NEUROTEC_STUB_PSCANNER", Nothing, "_palmScanners", NDeviceType.PalmScanner)
	End Sub

	''' <summary>
	''' The scanner argument is the image file the plugged scanner returns. Nothing plugs no
	''' scanner, and the page then starts on the file source.
	''' </summary>
	Private Sub Open(ByVal scanner As String)
		PlugDevice("NEUROTEC_STUB_PSCANNER", scanner, "_palmScanners", NDeviceType.PalmScanner)
		_page = New AddPalmsPage()
		_wizard = OpenPage(WizardScenario.Enroll, _page)
	End Sub

	Private Function Ctl(Of T)(ByVal name As String) As T
		Return Control(Of T)(_page, name)
	End Function

	Private Function Capturing() As Boolean
		' Capture runs on this BackgroundWorker, so IsBusy tells whether a scan or a retry loop is
		' still going.
		Return Ctl(Of ComponentModel.BackgroundWorker)("bwCapture").IsBusy
	End Function

	''' <summary>
	''' Picks the first right-hand part in its list, as a user would, and returns it.
	''' </summary>
	Private Function ChoosePart() As NFPosition
		Dim rightHand As ComboBox = Ctl(Of ComboBox)("cbRightHand")
		rightHand.SelectedIndex = 0
		' The combo's items wrap each position in Wrapper(Of NFPosition).
		Dim position As NFPosition = CType(rightHand.SelectedItem, Wrapper(Of NFPosition)).Value
		' Choosing in the combo must also select that single part in the selector.
		Assert.Equal(New NFPosition() {position}, Ctl(Of FingerSelector)("palmSelector").SelectedPositions)
		Return position
	End Function

	''' <summary>
	''' The one palm listed, which must also be on the view.
	''' </summary>
	Private Function ShownPalm() As PalmRecord
		' Exactly one record must be listed, and it must be a PalmRecord.
		Dim palm As PalmRecord = Assert.IsType(Of PalmRecord)(Assert.Single(Ctl(Of FingerRecordList)("palmList").Records))
		Assert.True(Ctl(Of Panel)("panelFView").Visible)
		Assert.NotNull(Ctl(Of NFView)("nfView").Image)
		Return palm
	End Function

	<Fact()> _
	Public Sub NoPartChosenShowsTheHint()
		Open(SaveTemp(NoiseImage(31)))
		Dim selector As FingerSelector = Ctl(Of FingerSelector)("palmSelector")
		' A click on the chosen part clears it.
		For Each position As NFPosition In selector.SelectedPositions
			' Every selected part is cleared, so none is chosen when capture is clicked.
			selector.Palms.Item(position).Selected = False
		Next
		Click(Ctl(Of Button)("btnCapture"))
		' The hint is read from the ToolTip's private window. The text is compared exactly,
		' spelling included.
		Assert.Equal("Please select whitch palm part to capture", GetField(Of Control)(Ctl(Of ToolTip)("toolTip"), "tooltip_window").Text)
		Assert.False(Capturing())
		Assert.Equal(0, Ctl(Of FingerRecordList)("palmList").RecordCount)
	End Sub

	<Fact()> _
	Public Sub FileGivesThePalmOfTheChosenPartAndNextHandsItOn()
		Open(Nothing)
		Assert.True(Ctl(Of RadioButton)("rbFiles").Checked)
		Dim position As NFPosition = ChoosePart()
		' The answer is set up before the click, so the file dialog that the capture opens is
		' answered.
		AnswerFileDialog(Ctl(Of OpenFileDialog)("openFileDialog"), SaveTemp(NoiseImage(32)))
		Click(Ctl(Of Button)("btnCapture"))
		Assert.Empty(_messages)
		Dim palm As PalmRecord = ShownPalm()
		Assert.Equal(position, palm.Template.Position)
		' A palm read from a file is marked as a non-live-scan palm; the scanner test expects
		' LiveScanPalm instead.
		Assert.Equal(NFImpressionType.NonLiveScanPalm, palm.Template.ImpressionType)

		ClickNext(_wizard)
		' Next must hand on this very record, not a copy.
		Assert.Same(palm, Assert.Single(WizardData.Palms))
	End Sub

	<Fact()> _
	Public Sub ScannerGivesThePalmOfTheChosenPart()
		Open(SaveTemp(NoiseImage(33)))
		Dim position As NFPosition = ChoosePart()
		Click(Ctl(Of Button)("btnCapture"))
		Assert.Equal("Stop capturing", Ctl(Of Button)("btnCapture").Text)
		' Both must hold: the worker has finished and the palm has been listed.
		Assert.True(WaitFor(Function() Not Capturing() AndAlso Ctl(Of FingerRecordList)("palmList").RecordCount = 1))
		Assert.Empty(_messages)
		Dim palm As PalmRecord = ShownPalm()
		Assert.Equal(position, palm.Template.Position)
		Assert.Equal(NFImpressionType.LiveScanPalm, palm.Template.ImpressionType)
		Assert.Equal("Start capturing", Ctl(Of Button)("btnCapture").Text)
	End Sub

	<Fact()> _
	Public Sub BlankImageFileIsRefused()
		Open(Nothing)
		AnswerFileDialog(Ctl(Of OpenFileDialog)("openFileDialog"), SaveTemp(BlankImage()))
		Click(Ctl(Of Button)("btnCapture"))
		Assert.StartsWith("Template extraction failed: ", Assert.Single(_messages))
		Assert.Equal(0, Ctl(Of FingerRecordList)("palmList").RecordCount)
	End Sub

	''' <summary>
	''' A refused scan is retried until the user stops capturing.
	''' </summary>
	<Fact()> _
	Public Sub BlankScanIsRefusedUntilCapturingStops()
		' A blank image from the scanner makes every extraction fail.
		Open(SaveTemp(BlankImage()))
		Dim capture As Button = Ctl(Of Button)("btnCapture")
		Click(capture)
		' Waits only for the first failure message; the worker may still be retrying.
		Assert.True(WaitFor(Function() _messages.Count > 0))
		Assert.StartsWith("Template extraction failed: ", _messages(0))
		' Clicking again stops the capture; the check covers a worker that has already stopped.
		If Capturing() Then Click(capture)
		Assert.True(WaitFor(Function() Not Capturing()))
		Assert.Equal("Start capturing", capture.Text)
		' After stopping, the source choice is enabled again and the button is reset.
		Assert.True(Ctl(Of GroupBox)("gbSource").Enabled)
		Assert.Equal(0, Ctl(Of FingerRecordList)("palmList").RecordCount)
	End Sub
End Class
