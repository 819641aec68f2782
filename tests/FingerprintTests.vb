Imports System.Reflection
Imports Neurotec.Biometrics
Imports Neurotec.Devices
Imports Neurotec.Samples
Imports Neurotec.Samples.Fingers
Imports Neurotec.Samples.LatentFingerprints
Imports Neurotec.Samples.TenPrintCards

''' <summary>
''' The fingerprint page (built directly inside a wizard, as its licence is refused), the hand
''' drawing, the latent fingerprint editor and the ten-print card form.
''' </summary>
<Collection("WizardData")>
Public Class FingerprintTests
	Implements IDisposable

	Private _messages As List(Of String) = CaptureMessages(DialogResult.Yes)
	Private _wizard As WizardForm
	Private _page As AddFingerprintsPage

	Public Sub Dispose() Implements IDisposable.Dispose
		Fingers.Tools.Extractor.Reset()
		' A capture left running by a failed test is stopped as the user would.
		If _page IsNot Nothing AndAlso Capturing() Then Click(Ctl(Of Button)("btnCapture"))
		CloseWizard(_wizard, Function() True)
	End Sub

	''' <summary>
	''' Opens the page with the scanner stand-in playing scan (Nothing: no scanner), and picks the
	''' file source when scan is Nothing.
	''' </summary>
	Private Sub Open(ByVal scan As String)
		PlugDevice("NEUROTEC_STUB_FSCANNER", scan, "_fingerScanners", NDeviceType.FingerScanner)
		_page = New AddFingerprintsPage()
		_wizard = OpenPage(WizardScenario.Enroll, _page)
		Assert.Equal(scan Is Nothing, Ctl(Of RadioButton)("rbFiles").Checked)
	End Sub

	Private Function Ctl(Of T)(ByVal name As String) As T
		Return Control(Of T)(_page, name)
	End Function

	''' <summary>
	''' Chooses a scenario by its name in the page's private enum. A slap scenario is offered only
	''' with the segmentation licence, so it is put into the list the way the licensed page would.
	''' </summary>
	Private Sub ChooseScenario(ByVal name As String)
		Dim scenario As Object = [Enum].Parse(GetType(AddFingerprintsPage).GetNestedType("Scenario", BindingFlags.NonPublic), name)
		Dim list As ComboBox = Ctl(Of ComboBox)("cbScenario")
		If Not list.Items.Contains(scenario) Then list.Items.Add(scenario)
		list.SelectedItem = scenario
	End Sub

	Private Sub LoadImage(ByVal bmp As Bitmap)
		AnswerFileDialog(Ctl(Of OpenFileDialog)("openFileDialog"), SaveTemp(bmp))
		Click(Ctl(Of Button)("btnLoadImage"))
	End Sub

	Private Function Enrolled() As FingerRecord()
		Return Ctl(Of FingerRecordList)("enrolledFingers").Records
	End Function

	Private Function Capturing() As Boolean
		Return Ctl(Of Button)("btnCapture").Text = "Stop capturing"
	End Function

	''' <summary>
	''' Noise whose grey values span only lo..hi.
	''' </summary>
	Private Shared Function Faint(ByVal seed As Integer, ByVal lo As Integer, ByVal hi As Integer) As Bitmap
		Dim bmp As Bitmap = NoiseImage(seed)
		For y As Integer = 0 To bmp.Height - 1
			For x As Integer = 0 To bmp.Width - 1
				Dim v As Integer = lo + bmp.GetPixel(x, y).R * (hi - lo) \ 255
				bmp.SetPixel(x, y, Color.FromArgb(v, v, v))
			Next
		Next
		Return bmp
	End Function

	<Theory()> _
	<InlineData("PlainFinger", False)> _
	<InlineData("RolledFinger", True)> _
	<InlineData("AllPlainFingers", False)> _
	<InlineData("AllRolledFingers", True)> _
	Public Sub FilesFillTheListWithTheScenariosPositions(ByVal scenario As String, ByVal rolled As Boolean)
		Open(Nothing)
		ChooseScenario(scenario)
		Dim expected As NFPosition() = If(scenario.StartsWith("All"), FingerSelector.FingerPositions, {NFPosition.Unknown})
		For i As Integer = 0 To expected.Length - 1
			LoadImage(NoiseImage(100 + i))
			Click(Ctl(Of Button)("btnNext"))
		Next
		Assert.Empty(_messages)
		Assert.Equal(expected, Enrolled().Select(Function(r) r.Template.Position).ToArray())
		Assert.All(Enrolled(), Sub(r) Assert.Equal(rolled, NBiometricTypes.IsImpressionTypeRolled(r.Template.ImpressionType)))
		ClickNext(_wizard)
		Assert.Equal(expected, WizardData.Fingers.Select(Function(r) r.Template.Position).ToArray())
	End Sub

	''' <summary>
	''' A slap is cut into one record per finger present; a finger marked amputated is left out.
	''' </summary>
	<Theory()> _
	<InlineData(False)> _
	<InlineData(True)> _
	Public Sub SlapGivesOneRecordPerFinger(ByVal ringAmputated As Boolean)
		Open(Nothing)
		ChooseScenario("Slaps")
		Dim slap As MultiFinger = CType(Ctl(Of FingerSelector)("fSelector").Slaps(NFPosition.PlainLeftFourFingers), MultiFinger)
		slap(NFPosition.LeftRingFinger).Amputated = ringAmputated
		LoadImage(NoiseImage(200, 160, 160))
		Assert.Empty(_messages)
		Assert.IsType(Of SegmentedFingerRecord)(Assert.Single(Enrolled()))
		ClickNext(_wizard)
		Dim expected As New List(Of NFPosition) From {NFPosition.LeftLittleFinger, NFPosition.LeftRingFinger, NFPosition.LeftMiddleFinger, NFPosition.LeftIndexFinger}
		If ringAmputated Then expected.Remove(NFPosition.LeftRingFinger)
		Assert.Equal(expected.ToArray(), WizardData.Fingers.Select(Function(r) r.Template.Position).ToArray())
	End Sub

	<Fact()> _
	Public Sub RemovingOneFingerOfASlapDropsOnlyThatFinger()
		Open(Nothing)
		ChooseScenario("Slaps")
		LoadImage(NoiseImage(200, 160, 160))
		Dim list As FingerRecordList = Ctl(Of FingerRecordList)("enrolledFingers")
		Dim tree As TreeView = Control(Of TreeView)(list, "treeView")
		Dim slap As TreeNode = tree.Nodes(0)
		tree.SelectedNode = slap.Nodes(0)
		Click(Control(Of Button)(list, "btnRemove"))
		Dim expected As NFPosition() = {NFPosition.LeftRingFinger, NFPosition.LeftMiddleFinger, NFPosition.LeftIndexFinger}
		Assert.Equal(expected, slap.Nodes.Cast(Of TreeNode)().Select(Function(n) CType(n.Tag, FingerRecord).Template.Position).ToArray())
		ClickNext(_wizard)
		Assert.Equal(expected, WizardData.Fingers.Select(Function(r) r.Template.Position).ToArray())
	End Sub

	<Fact()> _
	Public Sub RemovingTheOnlyFingerOfASlapEmptiesTheList()
		Open(Nothing)
		ChooseScenario("Slaps")
		Dim slap As MultiFinger = CType(Ctl(Of FingerSelector)("fSelector").Slaps(NFPosition.PlainLeftFourFingers), MultiFinger)
		For Each position As NFPosition In {NFPosition.LeftLittleFinger, NFPosition.LeftRingFinger, NFPosition.LeftMiddleFinger}
			slap(position).Amputated = True
		Next
		LoadImage(NoiseImage(201, 160, 160))
		Dim list As FingerRecordList = Ctl(Of FingerRecordList)("enrolledFingers")
		Dim tree As TreeView = Control(Of TreeView)(list, "treeView")
		tree.SelectedNode = Assert.Single(tree.Nodes(0).Nodes.Cast(Of TreeNode)())
		Click(Control(Of Button)(list, "btnRemove"))
		Assert.Equal(0, list.RecordCount)
		Assert.False(Control(Of Button)(list, "btnRemove").Enabled)
	End Sub

	<Fact()> _
	Public Sub ScannerCapturesAFingerWithAPreview()
		Open(SaveTemp(NoiseImage(300)))
		ChooseScenario("PlainFinger")
		Click(Ctl(Of Button)("btnCapture"))
		Dim preview As Boolean = False
		Assert.True(WaitFor(Function()
								preview = preview OrElse Ctl(Of Label)("labelStatus").Text = "Status: Ok"
								Return Not Capturing()
							End Function))
		Assert.True(preview)
		Assert.Empty(_messages)
		Dim record As FingerRecord = Assert.Single(Enrolled())
		Assert.Equal(NFPosition.Unknown, record.Template.Position)
		Assert.Equal(NFImpressionType.LiveScanPlain, record.Template.ImpressionType)
	End Sub

	''' <summary>
	''' A scanned rolled print keeps the impression it was captured with, for an unknown finger and
	''' for a finger of the list.
	''' </summary>
	<Theory()> _
	<InlineData("RolledFinger")> _
	<InlineData("AllRolledFingers")> _
	Public Sub ScannedRolledPrintIsRecordedAsRolled(ByVal scenario As String)
		Open(SaveTemp(NoiseImage(302)))
		ChooseScenario(scenario)
		Click(Ctl(Of Button)("btnCapture"))
		Assert.True(WaitFor(Function() Enrolled().Length > 0))
		Assert.Equal(NFImpressionType.LiveScanRolled, Enrolled()(0).Template.ImpressionType)
	End Sub

	''' <summary>
	''' Next during a capture cancels the scan in progress, so the next finger is scanned and the
	''' skipped one gets nothing.
	''' </summary>
	<Fact()> _
	Public Sub NextDuringCaptureSkipsTheFingerBeingScanned()
		Open(SaveTemp(NoiseImage(301)))
		_messages = CaptureMessages(DialogResult.No)
		Dim selector As FingerSelector = Ctl(Of FingerSelector)("fSelector")
		Click(Ctl(Of Button)("btnCapture"))
		Assert.True(WaitFor(Function() Ctl(Of Label)("labelFinger1").Text = "LeftLittleFinger: Ok"))
		Click(Ctl(Of Button)("btnNext"))
		Assert.True(WaitFor(Function() selector.Fingers(NFPosition.LeftRingFinger).Record IsNot Nothing))
		Click(Ctl(Of Button)("btnCapture"))
		Assert.False(Capturing())
		Assert.Equal({NFPosition.LeftRingFinger}, Enrolled().Select(Function(r) r.Template.Position).ToArray())
	End Sub

	<Theory()> _
	<InlineData(False, "Template extraction failed. Reason - too few minutiae." & vbLf & "Please use fingerprint image with better quality or change minimal minutia count in Settings->Extraction->Fingerprints->Minimal minutia count")> _
	<InlineData(True, "Template extraction failed. Reason - quality check failed." & vbLf & "Please use fingerprint image with better quality or adjust quality threshold in Settings->Extraction->Fingerprints->Quality threshold")> _
	Public Sub PoorImageIsRefusedWithItsReason(ByVal useQuality As Boolean, ByVal message As String)
		Fingers.Tools.Extractor.UseQuality = useQuality
		Open(Nothing)
		ChooseScenario("AllPlainFingers")
		' Grey values 125..131 are too faint for minutiae; 100..160 pass them but score quality 35.
		LoadImage(If(useQuality, Faint(400, 100, 160), Faint(400, 125, 131)))
		Assert.Equal(message, Assert.Single(_messages))
		Assert.Empty(Enrolled())
	End Sub

	<Fact()> _
	Public Sub SamePrintTwiceAsksBeforeAddingIt()
		Open(Nothing)
		_messages = CaptureMessages(DialogResult.No)
		ChooseScenario("PlainFinger")
		LoadImage(NoiseImage(500))
		LoadImage(NoiseImage(500))
		Assert.Equal("Template already contains this finger, use it anyway?", Assert.Single(_messages))
		Assert.Single(Enrolled())
	End Sub

	''' <summary>
	''' A left click on a fingertip of the drawing makes it the finger to load; a right click opens
	''' the menu, whose Amputated item marks it, and the menu then shows it checked.
	''' </summary>
	<Fact()> _
	Public Sub ClickOnTheDrawingSelectsAFingerAndTheMenuAmputatesIt()
		Open(Nothing)
		ChooseScenario("AllPlainFingers")
		Dim selector As FingerSelector = Ctl(Of FingerSelector)("fSelector")
		Dim hand As Control = Control(Of Control)(selector, "leftHand")
		Dim tip As Point = FindPoint(hand, 2)
		Dim index As Finger = selector.Fingers(NFPosition.LeftIndexFinger)
		Assert.False(index.Highlight)
		CallMethod(hand, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, tip.X, tip.Y, 0))
		Assert.True(index.Highlight)
		Assert.False(selector.Fingers(NFPosition.LeftLittleFinger).Highlight)

		Dim menu As ContextMenuStrip = Ctl(Of ContextMenuStrip)("myContextMenuStrip")
		Dim amputated As ToolStripMenuItem = Ctl(Of ToolStripMenuItem)("amputatedToolStripMenuItem")
		CallMethod(hand, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, tip.X, tip.Y, 0))
		Assert.True(menu.Visible)
		Assert.False(amputated.Checked)
		amputated.PerformClick()
		menu.Close()
		Assert.True(index.Amputated)
		Assert.True(CType(selector.Slaps(NFPosition.PlainLeftFourFingers), MultiFinger)(NFPosition.LeftIndexFinger).Amputated)
		CallMethod(hand, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, tip.X, tip.Y, 0))
		Assert.True(amputated.Checked)
		menu.Close()
	End Sub

	''' <summary>
	''' A point of the hand control on the shape with the given PositionEx value.
	''' </summary>
	Private Shared Function FindPoint(ByVal hand As Control, ByVal position As Integer) As Point
		For y As Integer = 0 To hand.ClientSize.Height - 1 Step 2
			For x As Integer = 0 To hand.ClientSize.Width - 1 Step 2
				Dim hit As IList = CType(CallMethod(hand, "HitTest", New Point(x, y)), IList)
				If hit.Cast(Of Object)().Any(Function(p) CInt(p) = position) Then Return New Point(x, y)
			Next
		Next
		Throw New InvalidOperationException("No shape for position " & position)
	End Function

	''' <summary>
	''' The Summary page's editor turns the image a quarter and extracts it again; OK puts both
	''' in place of the record.
	''' </summary>
	<Fact()> _
	Public Sub LatentEditorReturnsTheEditedImageAndANewTemplate()
		Open(Nothing)
		ChooseScenario("PlainFinger")
		LoadImage(NoiseImage(600, 160, 128))
		ClickNext(_wizard)
		Dim summary As SummaryPage = Assert.IsType(Of SummaryPage)(_wizard.GetCurrentPage())
		Dim before As FingerRecord = Assert.Single(WizardData.Fingers)
		Control(Of ListView)(summary, "listView").Items(0).Selected = True
		WhenShown(Of LatentFingerprintEditorForm)(Sub(editor)
												  Click(Control(Of Button)(editor, "btnRotate"))
												  Click(Control(Of Button)(editor, "btnExtract"))
												  Control(Of Button)(editor, "btnOk").PerformClick()
											  End Sub)
		Click(Control(Of Button)(summary, "btnFingerEditor"))
		Assert.Empty(_messages)
		Dim after As FingerRecord = Assert.Single(WizardData.Fingers)
		Assert.NotSame(before, after)
		Assert.Equal({128UI, 160UI}, {after.Image.Width, after.Image.Height})
		Assert.Equal(NFPosition.Unknown, after.Template.Position)
		Assert.NotEqual(before.Template.Features, after.Template.Features)
	End Sub

	''' <summary>
	''' A card of 5 x 5 boxes: two rows of text, the right hand's rolled prints, the left hand's,
	''' then the slaps.
	''' </summary>
	<Fact()> _
	Public Sub TenPrintCardGivesTheTenRolledFingers()
		Dim card As New Bitmap(500, 800)
		Using g As Graphics = Graphics.FromImage(card)
			g.Clear(Color.White)
			For i As Integer = 0 To 9
				g.DrawImage(NoiseImage(700 + i, 100, 160), (i Mod 5) * 100, (2 + i \ 5) * 160)
			Next
		End Using
		Using form As New TenPrintCardForm()
			WhenShown(Of TenPrintCardForm)(Sub(f)
											  AnswerFileDialog(Control(Of OpenFileDialog)(f, "openFileDialog"), SaveTemp(card))
											  Click(Control(Of Button)(f, "btnOpen"))
											  Click(Control(Of Button)(f, "btnOk"))
										  End Sub)
			Assert.Equal(DialogResult.OK, form.ShowDialog())
			Assert.Empty(_messages)
			Assert.Equal({NFPosition.RightThumb, NFPosition.RightIndexFinger, NFPosition.RightMiddleFinger, NFPosition.RightRingFinger, NFPosition.RightLittleFinger, NFPosition.LeftThumb, NFPosition.LeftIndexFinger, NFPosition.LeftMiddleFinger, NFPosition.LeftRingFinger, NFPosition.LeftLittleFinger}, form.Results.Select(Function(r) r.rec.Position).ToArray())
			Assert.All(form.Results, Sub(r) Assert.Equal(NFImpressionType.NonliveScanRolled, r.rec.ImpressionType))
		End Using
	End Sub
End Class
