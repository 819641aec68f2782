Imports System.IO
Imports System.Reflection
Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Gui
Imports Neurotec.Devices
Imports Neurotec.Samples
Imports Neurotec.Samples.Faces

''' <summary>
''' The face capture page from an image file, the camera stand-in and a video file, opened inside a
''' wizard as the modality page would insert it (its licence is refused, so it is built directly).
''' </summary>
<Collection("WizardData")>
Public Class FacesTests
	Implements IDisposable

	Private ReadOnly _messages As List(Of String) = CaptureMessages(DialogResult.Yes)
	Private ReadOnly _enrollSize As NleTemplateSize = Settings.Default.EnrollTemplateSize
	Private ReadOnly _identificationSize As NleTemplateSize = Settings.Default.IdentificationTemplateSize
	Private _wizard As WizardForm
	Private _page As AddFacesPage

	Public Sub Dispose() Implements IDisposable.Dispose
		CloseWizard(_wizard, Function() Not GetField(Of ComponentModel.BackgroundWorker)(_page, "backgroundWorker").IsBusy)
		PlugDevice("NEUROTEC_STUB_CAMERA", Nothing, "_cameras", NDeviceType.Camera)
		Settings.Default.EnrollTemplateSize = _enrollSize
		Settings.Default.IdentificationTemplateSize = _identificationSize
	End Sub

	Private Sub Open(ByVal scenario As WizardScenario, ByVal camera As String)
		PlugDevice("NEUROTEC_STUB_CAMERA", camera, "_cameras", NDeviceType.Camera)
		_page = New AddFacesPage()
		_wizard = OpenPage(scenario, _page)
	End Sub

	Private Function Ctl(Of T)(ByVal name As String) As T
		Return Control(Of T)(_page, name)
	End Function

	Private Function FacesOnSummary() As FaceRecord
		ClickNext(_wizard)
		Assert.IsType(Of SummaryPage)(_wizard.GetCurrentPage())
		Dim listView As ListView = Control(Of ListView)(_wizard.GetCurrentPage(), "listView")
		Assert.Equal("Face", Assert.Single(listView.Items.Cast(Of ListViewItem)()).Text)
		' Selecting the row shows the record's own view.
		listView.Items(0).Selected = True
		Dim view As NLView = Assert.IsType(Of NLView)(Assert.Single(Control(Of Panel)(_wizard.GetCurrentPage(), "panelNView").Controls.Cast(Of Control)()))
		Assert.NotNull(view.Image)
		Return Assert.Single(WizardData.Faces)
	End Function

	<Fact()> _
	Public Sub ImageFileGivesAFaceThatNextHandsToTheSummary()
		Open(WizardScenario.Enroll, Nothing)
		Assert.True(Ctl(Of RadioButton)("rbFromFile").Checked)
		AnswerFileDialog(Ctl(Of OpenFileDialog)("openFileDialog"), SaveTemp(NoiseImage(11)))
		Click(Ctl(Of Button)("btnOpenFile"))

		Assert.Empty(_messages)
		Assert.Equal("Template created", Ctl(Of Label)("lblExtractionResult").Text)
		Assert.True(Ctl(Of Label)("lblExtractionResult").Visible)
		Dim view As NLView = Ctl(Of NLView)("nlView")
		Assert.NotNull(view.Image)
		Assert.True(view.DetectionDetails(0).FaceAvailable)
		Dim face As FaceRecord = FacesOnSummary()
		Assert.NotNull(face.Image)
		Assert.Equal(1, face.Template.Records.Count)
	End Sub

	<Fact()> _
	Public Sub BlankImageShowsTheFailure()
		Open(WizardScenario.Enroll, Nothing)
		AnswerFileDialog(Ctl(Of OpenFileDialog)("openFileDialog"), SaveTemp(BlankImage()))
		Click(Ctl(Of Button)("btnOpenFile"))

		Assert.StartsWith("Template extraction failed: ", Assert.Single(_messages))
		Assert.True(Ctl(Of Label)("lblExtractionResult").Visible)
		Assert.NotEqual("Template created", Ctl(Of Label)("lblExtractionResult").Text)
		ClickNext(_wizard)
		Assert.Empty(WizardData.Faces)
	End Sub

	''' <summary>
	''' Identification reads its own template size; the enrollment size is set apart from it.
	''' </summary>
	<Fact()> _
	Public Sub CameraShowsLiveFacesAndCapturesATemplateOfTheScenarioSize()
		Settings.Default.EnrollTemplateSize = NleTemplateSize.Large
		Settings.Default.IdentificationTemplateSize = NleTemplateSize.Small
		Open(WizardScenario.Identify, SaveTemp(NoiseImage(12)))
		Dim status As Label = Ctl(Of Label)("lblStatus")
		Assert.True(WaitFor(Function() status.Text = "Live view: 1 face(s) detected."))
		Assert.True(Ctl(Of CheckBox)("chbLiveView").Checked)
		Assert.False(Ctl(Of Label)("lblExtractionResult").Visible)
		Assert.NotNull(Ctl(Of NLView)("nlView").Image)

		Click(Ctl(Of Button)("btnCapture"))
		Assert.True(WaitFor(Function() status.Text = "Template created. Live view: 1 face(s) detected."))
		Assert.Equal(NleTemplateSize.Small, Faces.Tools.Extractor.TemplateSize)
		Assert.NotNull(FacesOnSummary().Image)
		Assert.Empty(_messages)
	End Sub

	<Fact()> _
	Public Sub VideoFilePlaysCapturesPausesAndSeeks()
		Open(WizardScenario.Enroll, Nothing)
		Click(Ctl(Of RadioButton)("rbVideo"))
		OpenVideo(40, 100)
		Dim position As TrackBar = Ctl(Of TrackBar)("trbPosition")
		Assert.Equal(4000, position.Maximum)

		Click(Ctl(Of Button)("btnCapture"))
		Assert.True(WaitFor(Function() Ctl(Of Label)("lblStatus").Text.StartsWith("Template created")))
		Assert.True(WaitFor(Function() position.Value > 0))

		Click(Ctl(Of Button)("btnPause"))
		WaitFor(Function() False, 300)
		Dim paused As Integer = position.Value
		WaitFor(Function() False, 700)
		Assert.Equal(paused, position.Value)

		' Dragged to 3450 ms, the video goes on from the frame shown then, at 3400 ms.
		position.Value = 3450
		CallMethod(position, "OnScroll", EventArgs.Empty)
		Click(Ctl(Of Button)("btnPause"))
		Assert.True(WaitFor(Function() position.Value <> 3450))
		Assert.InRange(position.Value, 3400, 3600)

		Click(Ctl(Of Button)("btnStop"))
		Assert.True(WaitFor(Function() Not Ctl(Of Button)("btnCapture").Enabled))
		Assert.NotNull(FacesOnSummary().Image)
		Assert.Empty(_messages)
	End Sub

	''' <summary>
	''' Play after the end of a video, or after Stop, plays it again from the start.
	''' </summary>
	<Fact()> _
	Public Sub PlayAfterTheEndOrStopReplaysTheVideoFromTheStart()
		Open(WizardScenario.Enroll, Nothing)
		Click(Ctl(Of RadioButton)("rbVideo"))
		OpenVideo(10, 100)
		Dim position As TrackBar = Ctl(Of TrackBar)("trbPosition")
		Dim stopped As Func(Of Boolean) = Function() Not Ctl(Of Button)("btnCapture").Enabled
		Assert.True(WaitFor(stopped))
		Click(Ctl(Of Button)("btnPlay"))
		Assert.True(WaitFor(Function() position.Value > 0))
		Assert.InRange(position.Value, 1, 400)

		Assert.True(WaitFor(Function() position.Value >= 500))
		Click(Ctl(Of Button)("btnStop"))
		Assert.True(WaitFor(stopped))
		Click(Ctl(Of Button)("btnPlay"))
		Assert.True(WaitFor(Function() position.Value > 0))
		Assert.InRange(position.Value, 1, 400)
	End Sub

	''' <summary>
	''' Another video opened while one is paused plays at once. Should the page wait for the paused
	''' one, a click on Pause after 10 s lets it go on, and the test fails.
	''' </summary>
	<Fact()> _
	Public Sub VideoOpenedWhileAnotherIsPausedPlays()
		Open(WizardScenario.Enroll, Nothing)
		Click(Ctl(Of RadioButton)("rbVideo"))
		OpenVideo(20, 100)
		Dim position As TrackBar = Ctl(Of TrackBar)("trbPosition")
		Assert.True(WaitFor(Function() position.Value > 0))
		Click(Ctl(Of Button)("btnPause"))

		Dim waited As Boolean = False
		Dim watchdog As New Timer() With {.Interval = 10000}
		AddHandler watchdog.Tick, Sub()
									  watchdog.Dispose()
									  waited = True
									  Click(Ctl(Of Button)("btnPause"))
								  End Sub
		watchdog.Start()
		OpenVideo(10, 200)
		watchdog.Dispose()
		Assert.False(waited)
		Assert.Equal(1000, position.Maximum)
		Assert.True(WaitFor(Function() position.Value > 0))
		Assert.Empty(_messages)
	End Sub

	''' <summary>
	''' Opens, through the page's file dialog, a video of count 64x64 noise frames (seeds after
	''' seed), each shown for 100 ms.
	''' </summary>
	Private Sub OpenVideo(ByVal count As Integer, ByVal seed As Integer)
		AnswerFileDialog(Ctl(Of OpenFileDialog)("openFileDialog"), WriteGif(Enumerable.Range(seed + 1, count).Select(Function(i) NoiseImage(i, 64, 64)).ToList(), 10))
		Click(Ctl(Of Button)("btnOpenFile"))
	End Sub

	''' <summary>
	''' Writes an animated GIF in 256 greys, each frame shown for delay hundredths of a second.
	''' System.Drawing here cannot write one, so the pixel codes go out uncompressed: a clear code
	''' every 250 pixels keeps them 9 bits wide.
	''' </summary>
	Private Shared Function WriteGif(ByVal frames As List(Of Bitmap), ByVal delay As Integer) As String
		Dim name As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".gif")
		Dim width As Integer = frames(0).Width, height As Integer = frames(0).Height
		Using out As New BinaryWriter(File.Create(name))
			out.Write(Text.Encoding.ASCII.GetBytes("GIF89a"))
			out.Write(CUShort(width)) : out.Write(CUShort(height))
			out.Write(New Byte() {&HF7, 0, 0})
			For i As Integer = 0 To 255
				out.Write(New Byte() {CByte(i), CByte(i), CByte(i)})
			Next
			' The looping block is what makes System.Drawing here read the frames as time frames.
			out.Write(New Byte() {&H21, &HFF, 11}) : out.Write(Text.Encoding.ASCII.GetBytes("NETSCAPE2.0")) : out.Write(New Byte() {3, 1, 0, 0, 0})
			For Each frame As Bitmap In frames
				out.Write(New Byte() {&H21, &HF9, 4, 0}) : out.Write(CUShort(delay)) : out.Write(New Byte() {0, 0})
				out.Write(CByte(&H2C)) : out.Write(0UI) : out.Write(CUShort(width)) : out.Write(CUShort(height)) : out.Write(New Byte() {0, 8})
				Dim data As New List(Of Byte)(), acc As Integer = 0, bits As Integer = 0, count As Integer = 0
				Dim emit As Action(Of Integer) = Sub(code)
													 acc = acc Or (code << bits)
													 bits += 9
													 While bits >= 8
														 data.Add(CByte(acc And 255))
														 acc >>= 8
														 bits -= 8
													 End While
												 End Sub
				For y As Integer = 0 To height - 1
					For x As Integer = 0 To width - 1
						If count Mod 250 = 0 Then emit(256)
						emit(frame.GetPixel(x, y).R)
						count += 1
					Next
				Next
				emit(257)
				If bits > 0 Then data.Add(CByte(acc And 255))
				For i As Integer = 0 To data.Count - 1 Step 255
					Dim n As Integer = Math.Min(255, data.Count - i)
					out.Write(CByte(n))
					out.Write(data.GetRange(i, n).ToArray())
				Next
				out.Write(CByte(0))
			Next
			out.Write(CByte(&H3B))
		End Using
		Return name
	End Function
End Class

''' <summary>
''' What the capture page tests (faces, irises, palms, voices) share: opening a page in a wizard,
''' plugging in a stand-in device, answering a file dialog and closing the wizard as a user does.
''' </summary>
Friend Module CapturePageSupport
	''' <summary>
	''' A control of owner by name; a control declared WithEvents is kept in a field with a leading
	''' underscore.
	''' </summary>
	Public Function Control(Of T)(ByVal owner As Object, ByVal name As String) As T
		Try
			Return GetField(Of T)(owner, name)
		Catch ex As MissingFieldException
			Return GetField(Of T)(owner, "_" & name)
		End Try
	End Function

	''' <summary>
	''' Names the stand-in device's sample (Nothing: no device) and gives the program a new device
	''' manager, as a restart would; Devices made its managers, which read the variable, only once.
	''' </summary>
	Public Sub PlugDevice(ByVal variable As String, ByVal sample As String, ByVal field As String, ByVal type As NDeviceType)
		Environment.SetEnvironmentVariable(variable, sample)
		GetType(Devices).GetField(field, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Devices.Instance, New NDeviceManager(type))
	End Sub

	''' <summary>
	''' The scenario's wizard with page inserted after the modality page, as that page does, and shown.
	''' </summary>
	Public Function OpenPage(ByVal scenario As WizardScenario, ByVal page As WizardPage) As WizardForm
		Dim wizard As WizardForm = MainForm.CreateWizard(scenario)
		wizard.InsertAfterPage("SelectModalityPage", page)
		wizard.Show()
		wizard.ShowPage(1, False)
		Return wizard
	End Function

	Public Sub ClickNext(ByVal wizard As WizardForm)
		Click(Control(Of Button)(wizard, "btnNext"))
	End Sub

	''' <summary>
	''' Closes the wizard with its Cancel path (the "Exit wizard?" question must be answered Yes),
	''' waits until stopped holds, then clears the wizard data.
	''' </summary>
	Public Sub CloseWizard(ByVal wizard As WizardForm, ByVal stopped As Func(Of Boolean))
		If wizard IsNot Nothing Then
			wizard.Close()
			WaitFor(stopped)
			wizard.Dispose()
		End If
		Utilities.MessageHandler = Nothing
		WizardData.ClearData()
		WizardData.ClearNewTemplates()
		If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
	End Sub

	''' <summary>
	''' Where AnswerFileDialog puts the files; Mono's file dialog lists its folder when it opens, and
	''' stalls on the crowded temporary folder. One per test run, as runs may overlap.
	''' </summary>
	Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "NeurotecSamples.CaptureTests." & Process.GetCurrentProcess().Id)

	''' <summary>
	''' Answers the next showing of dialog with the file, moved to its own folder, as a user opening
	''' that folder, typing the name and pressing Open (the dialog's parts are those of Mono's).
	''' </summary>
	Public Sub AnswerFileDialog(ByVal dialog As FileDialog, ByVal file As String)
		' A folder of its own per answer: Mono's dialog deadlocks when Open is pressed while it
		' still makes thumbnails of the images it lists, so it lists one file and gets time for it.
		Dim own As String = System.IO.Path.Combine(Folder, Guid.NewGuid().ToString("N"))
		Directory.CreateDirectory(own)
		Dim path As String = System.IO.Path.Combine(own, System.IO.Path.GetFileName(file))
		System.IO.File.Move(file, path)
		dialog.InitialDirectory = own
		dialog.FileName = path
		Dim timer As New Timer() With {.Interval = 50}
		Dim ticksShown As Integer = 0
		Dim open As Button = GetField(Of Button)(dialog, "openSaveButton")
		AddHandler timer.Tick, Sub()
								   If open.FindForm() Is Nothing OrElse Not open.FindForm().Visible Then Return
								   ticksShown += 1
								   If ticksShown < 10 Then Return
								   timer.Dispose()
								   GetField(Of ComboBox)(dialog, "fileNameComboBox").Text = path
								   open.PerformClick()
							   End Sub
		timer.Start()
	End Sub

	''' <summary>
	''' Runs act on the next shown form of type TForm (for a modal dialog opened by a click).
	''' </summary>
	Public Sub WhenShown(Of TForm As Form)(ByVal act As Action(Of TForm))
		Dim timer As New Timer() With {.Interval = 50}
		AddHandler timer.Tick, Sub()
								   Dim form As TForm = Application.OpenForms.OfType(Of TForm)().FirstOrDefault(Function(f) f.Visible)
								   If form Is Nothing Then Return
								   timer.Dispose()
								   act(form)
							   End Sub
		timer.Start()
	End Sub
End Module
