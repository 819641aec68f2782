Imports System.IO
Imports Neurotec.Devices
Imports Neurotec.Samples
Imports Neurotec.Samples.Voices

''' <summary>
''' The voice capture page from a WAV file and from the microphone stand-in, and the phrase list
''' editor, opened inside a wizard (the page's licence is refused, so it is built directly).
''' </summary>
<Collection("WizardData")>
Public Class VoicesTests
	Implements IDisposable

	''' <summary>
	''' CaptureMessages answers every message box with Yes and records its text, so a test can
	''' require _messages to be empty or to hold exactly the expected texts.
	''' </summary>
	Private ReadOnly _messages As List(Of String) = CaptureMessages(DialogResult.Yes)
	''' <summary>
	''' The phrase list is read once, before any test changes it, so Dispose can compare against it
	''' and put it back.
	''' </summary>
	Private ReadOnly _storedPhrases As String = Settings.Default.ExtractorPhrases
	Private _wizard As WizardForm
	Private _page As AddVoicesPage

	Public Sub Dispose() Implements IDisposable.Dispose
		' The condition given to CloseWizard is true only once the page's background worker has
		' stopped; afterwards the microphone name is plugged again with Nothing.
		CloseWizard(_wizard, Function() Not GetField(Of ComponentModel.BackgroundWorker)(_page, "backgroundWorker").IsBusy)
		PlugDevice("NEUROTEC_STUB_MICROPHONE", Nothing, "_microphones", NDeviceType.Microphone)
		' The settings are written back and saved only when a test changed the phrases, so tests
		' that leave them alone never save.
		If Settings.Default.ExtractorPhrases <> _storedPhrases Then
			Settings.Default.ExtractorPhrases = _storedPhrases
			Settings.Default.Save()
		End If
	End Sub

	Private Sub Open(ByVal microphone As String)
		' The device is plugged before New AddVoicesPage runs. The file tests pass Nothing; the
		' microphone test passes a WAV path.
		PlugDevice("NEUROTEC_STUB_MICROPHONE", microphone, "_microphones", NDeviceType.Microphone)
		_page = New AddVoicesPage()
		_wizard = OpenPage(WizardScenario.Enroll, _page)
	End Sub

	''' <summary>
	''' Ctl only looks on _page, so it can be used only after Open has run.
	''' </summary>
	Private Function Ctl(Of T)(ByVal name As String) As T
		Return Control(Of T)(_page, name)
	End Function

	''' <summary>
	''' Tests read the phrase before capturing, so the voice on the Summary page can be checked
	''' against it.
	''' </summary>
	Private Function SelectedPhrase() As AddVoicesPage.Phrase
		Return CType(Ctl(Of ComboBox)("cmbPhrase").SelectedItem, AddVoicesPage.Phrase)
	End Function

	''' <summary>
	''' The voice handed to the Summary page by Next, which must be of phrase.
	''' </summary>
	Private Sub AssertVoiceOnSummary(ByVal phrase As AddVoicesPage.Phrase)
		' Next must hand on exactly one voice. Its phrase text and its template's PhraseId must
		' both match the phrase chosen on the page.
		ClickNext(_wizard)
		Dim voice As VoiceRecord = Assert.Single(WizardData.Voices)
		Assert.Equal(phrase.String, voice.Phrase)
		Assert.Equal(phrase.Id, voice.Template.PhraseId)
	End Sub

	<Fact()> _
	Public Sub WavFileGivesTheVoiceOfTheChosenPhrase()
		Open(Nothing)
		Assert.True(Ctl(Of RadioButton)("rbFromFile").Checked)
		' Index 1 is chosen rather than whatever was selected at open, so a page that ignored the
		' choice would fail the PhraseId check.
		Ctl(Of ComboBox)("cmbPhrase").SelectedIndex = 1
		Dim phrase As AddVoicesPage.Phrase = SelectedPhrase()
		AnswerFileDialog(Ctl(Of OpenFileDialog)("openFileDialog"), WriteWav(2, 1))
		Click(Ctl(Of Button)("btnOpenFile"))
		' Extraction runs on the background worker, so WaitFor keeps pumping window messages until
		' the status label changes or the default 10 seconds pass.
		Assert.True(WaitFor(Function() Ctl(Of Label)("lblStatus").Text = "Template created!"))
		Assert.Empty(_messages)
		AssertVoiceOnSummary(phrase)
	End Sub

	''' <summary>
	''' A file longer than the longest phrase gives the phrase, and reading stops at its end.
	''' </summary>
	<Fact()> _
	Public Sub WavFileLongerThanAPhraseEndsTheCapture()
		Open(Nothing)
		Dim phrase As AddVoicesPage.Phrase = SelectedPhrase()
		' The length is MaxPhraseDurationRaw divided by 1000, rounded by CInt, plus 3 seconds. For
		' example, a value of 10000 gives a 13-second file.
		AnswerFileDialog(Ctl(Of OpenFileDialog)("openFileDialog"), WriteWav(CInt(Voices.Tools.Extractor.MaxPhraseDurationRaw / 1000) + 3, 1))
		Click(Ctl(Of Button)("btnOpenFile"))
		Assert.True(WaitFor(Function() Ctl(Of Label)("lblStatus").Text = "Template created!"))
		' Stop is never clicked here. The worker still has to finish, which shows that reading
		' ended at the phrase's end.
		Assert.True(WaitFor(Function() Not GetField(Of ComponentModel.BackgroundWorker)(_page, "backgroundWorker").IsBusy))
		Assert.Empty(_messages)
		AssertVoiceOnSummary(phrase)
	End Sub

	<Fact()> _
	Public Sub MicrophoneShowsTheLevelAndRecordsAPhrase()
		Open(WriteWav(3, 2))
		Assert.True(Ctl(Of RadioButton)("rbMicrophone").Checked)
		' The level must rise above 0 before Start is clicked, so the meter reads the device while
		' idle.
		Assert.True(WaitFor(Function() Ctl(Of ProgressBar)("soundLevelProgressBar").Value > 0))
		Dim phrase As AddVoicesPage.Phrase = SelectedPhrase()
		Click(Ctl(Of Button)("btnStart"))
		' The phrase group stays disabled while recording, and must be enabled again once the
		' template exists.
		Assert.False(Ctl(Of GroupBox)("gbPhrase").Enabled)
		Assert.True(WaitFor(Function() Ctl(Of ProgressBar)("pbStatus").Value > 0))
		Assert.NotEqual("0 seconds", Ctl(Of Label)("lblTimeLeft").Text)
		Click(Ctl(Of Button)("btnStop"))
		Assert.True(WaitFor(Function() Ctl(Of Label)("lblStatus").Text = "Template created!"))
		Assert.True(Ctl(Of GroupBox)("gbPhrase").Enabled)
		Assert.Empty(_messages)
		AssertVoiceOnSummary(phrase)
	End Sub

	<Fact()> _
	Public Sub MissingMicrophoneOrPhraseIsReported()
		Open(Nothing)
		' No microphone is plugged, so choosing the microphone source must show exactly this one
		' message.
		Click(Ctl(Of RadioButton)("rbMicrophone"))
		Assert.Equal(New String() {"No microphone selected. Please select microphone from the list and retry."}, _messages)

		_messages.Clear()
		Click(Ctl(Of RadioButton)("rbFromFile"))
		' Setting the index to -1 clears the selection. The file is still answered, so the missing
		' phrase is the only thing that can stop capture, and the worker must never start.
		Ctl(Of ComboBox)("cmbPhrase").SelectedIndex = -1
		AnswerFileDialog(Ctl(Of OpenFileDialog)("openFileDialog"), WriteWav(1, 1))
		Click(Ctl(Of Button)("btnOpenFile"))
		Assert.Equal(New String() {"No phrase selected. Please select phrase and retry!"}, _messages)
		Assert.False(GetField(Of ComponentModel.BackgroundWorker)(_page, "backgroundWorker").IsBusy)
	End Sub

	''' <summary>
	''' A phrase is added, one changed and one removed in the editor; the page lists the result, and
	''' so does a new page after the settings are read again from their file.
	''' </summary>
	<Fact()> _
	Public Sub EditedPhraseListIsKeptAfterARestart()
		' The phrases are Id=text pairs separated by semicolons. They are set before Open, so the
		' page starts with these three.
		Settings.Default.ExtractorPhrases = "1=First;2=Second;3=Third"
		Open(Nothing)
		' The editor steps are registered before btnEdit is clicked, and run on the
		' EditPhrasesForm when it is shown.
		WhenShown(Of EditPhrasesForm)(Sub(form)
										  Dim list As ListBox = Control(Of ListBox)(form, "lbPhrases")
										  Dim text As TextBox = Control(Of TextBox)(form, "tbPhrase")
										  text.Text = "Fourth"
										  Click(Control(Of Button)(form, "btnAdd"))
										  ' After Fourth is added, index 0 is First, which is
										  ' changed in place. Index 1 is then Second, which is
										  ' removed.
										  list.SelectedIndex = 0
										  text.Text = "First, changed"
										  Click(Control(Of Button)(form, "btnChange"))
										  list.SelectedIndex = 1
										  Click(Control(Of Button)(form, "btnRemove"))
										  Click(Control(Of Button)(form, "btnOk"))
									  End Sub)
		Click(Ctl(Of Button)("btnEdit"))
		' Traced: First keeps Id 1 with its new text, Second is gone, Third stays 3, and Fourth
		' gets Id 4.
		Dim expected As String() = {"1=First, changed", "3=Third", "4=Fourth"}
		Assert.Equal(expected, Listed(_page))

		' Reload drops the in-memory values and reads the stored ones again, so the new page lists
		' the edits only if they were saved.
		Settings.Default.Reload()
		Using restarted As New AddVoicesPage()
			Assert.Equal(expected, Listed(restarted))
		End Using
	End Sub

	Private Shared Function Listed(ByVal page As AddVoicesPage) As String()
		Return Control(Of ComboBox)(page, "cmbPhrase").Items.Cast(Of AddVoicesPage.Phrase)().Select(Function(p) p.Id & "=" & p.String).ToArray()
	End Function

	''' <summary>
	''' A 16-bit PCM mono WAV file at 8 kHz: a 200 Hz tone with noise on it, loudness 1 to 3.
	''' </summary>
	Private Shared Function WriteWav(ByVal seconds As Integer, ByVal loudness As Integer) As String
		Dim name As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".wav")
		Dim rate As Integer = 8000, count As Integer = seconds * rate
		' Seeding with loudness makes the noise the same each time for a given loudness.
		Dim random As New Random(loudness)
		Using out As New BinaryWriter(File.Create(name))
			' The RIFF size is 36 plus the data bytes. At 2 bytes per sample, 2 seconds is 16000
			' samples, 32000 bytes and a size of 32036.
			out.Write(Text.Encoding.ASCII.GetBytes("RIFF")) : out.Write(36 + count * 2) : out.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt "))
			' The fmt chunk is 16 bytes long: PCM format 1, one channel, the sample rate, 16000
			' bytes per second, block align 2 and 16 bits.
			out.Write(16) : out.Write(1S) : out.Write(1S) : out.Write(rate) : out.Write(rate * 2) : out.Write(2S) : out.Write(16S)
			out.Write(Text.Encoding.ASCII.GetBytes("data")) : out.Write(count * 2)
			For i As Integer = 0 To count - 1
				' Next(-3000, 3000) excludes its upper bound. The peak at loudness 3 is 3 * 7999 =
				' 23997, within Short. At loudness 5 it would be 39995, outside Short.
				out.Write(CShort(loudness * (5000 * Math.Sin(2 * Math.PI * 200 * i / rate) + random.Next(-3000, 3000))))
			Next
		End Using
		Return name
	End Function
End Class
