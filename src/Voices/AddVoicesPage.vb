' Lets the user record a voice template for a chosen phrase, either live from a microphone or from
' a sound file, and hands the result to the wizard when Next is pressed. UI events call
' StartCapture, which opens the source and starts a background worker. The worker reads sound
' samples, reports sound level and extraction status back to the UI thread, and feeds the
' extractor once _phraseToCapture is set. When extraction ends with TemplateCreated, the UI side
' stores the result in _newRecord. Every change of source, device, file or page first calls
' CancelCapture, so at most one worker run is active at a time.
Imports System.IO
Imports Neurotec.Biometrics
Imports Neurotec.Collections.ObjectModel
Imports Neurotec.Devices
Imports Neurotec.Media
Imports Neurotec.Sound.Processing
Imports System.ComponentModel

Namespace Voices

	Public Partial Class AddVoicesPage
		Inherits WizardPage

		''' <summary>
		''' Holds a phrase id and its text; ToString returns the text so a combo box lists phrases
		''' by their wording.
		''' </summary>
		Public Class Phrase

			Public ReadOnly Id As Integer
			Public ReadOnly [String] As String

			Public Sub New(ByVal phraseId As Integer, ByVal text As String)
				Me.Id = phraseId
				Me.String = text
			End Sub

			Public Overrides Function ToString() As String
				Return [String]
			End Function
		End Class

		''' <summary>
		''' Carries the chosen source to the worker, so the worker thread never has to read the
		''' radio buttons or other controls.
		''' </summary>
		Private Class BackgroundWorkerArgs

			Public ReadOnly IsFromMicrophone As Boolean
			Public ReadOnly Microphone As NMicrophone
			Public ReadOnly MediaReader As NMediaReader

			Public Sub New(ByVal fromMicrophone As Boolean, ByVal device As NMicrophone, ByVal reader As NMediaReader)
				Me.IsFromMicrophone = fromMicrophone
				Me.Microphone = device
				Me.MediaReader = reader
			End Sub

		End Class

		''' <summary>
		''' Shared, so the last chosen microphone's display name outlives this page instance;
		''' ListAllDevices uses it to reselect that device.
		''' </summary>
		Private Shared _lastSelectedMic As String = String.Empty

		Private Delegate Sub SetSoundSampleToViewDelegate(ByVal phraseText As String, ByVal soundLevel As Double, ByVal extractionStatus As NseExtractionStatus, ByVal record As NSRecord)

		Private ReadOnly _extractor As NSExtractor
		Private ReadOnly _deviceManager As NDeviceManager
		Private ReadOnly _phrases As New List(Of Phrase)

		Private _microphone As NMicrophone
		Private _mediaReader As NMediaReader
		''' <summary>
		''' Format picked in cbFormats but not yet applied; StartCapture applies it to the next
		''' source opened and then clears it.
		''' </summary>
		Private _pendingFormat As NAudioFormat
		''' <summary>
		''' Shared between threads: the UI sets it to begin extraction, and the worker clears it
		''' when extraction ends.
		''' </summary>
		Private _phraseToCapture As Phrase
		''' <summary>
		''' Set by StopCapture on the UI thread; the worker checks it after each ExtractNext call
		''' and ends extraction early when it is set.
		''' </summary>
		Private _finishCapture As Boolean
		Private _newRecord As VoiceRecord
		Private _tickCount As Integer
		Private _maxCaptureInterval As Integer
		Private _isUpdatingFormatList As Boolean

		Public Sub New()
			InitializeComponent()
			_deviceManager = Devices.Instance.Microphones
			_extractor = Tools.Extractor
			If Not String.IsNullOrEmpty(Settings.Default.ExtractorPhrases) Then
				' Settings hold "id=text" pairs separated by semicolons. For example, "1=Hello
				' there;x=Oops;2" yields only (1, "Hello there"): "2" has one part, and the
				' failing Integer.Parse on "x" is swallowed. Text that contains "=" splits into
				' more than two parts and is also skipped.
				Dim phraseArray As String() = Settings.Default.ExtractorPhrases.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
				For Each phraseEntry As String In phraseArray
					Dim ss As String() = phraseEntry.Split(New Char() {"="c}, StringSplitOptions.RemoveEmptyEntries)
					If ss.Length = 2 Then
						Try
							_phrases.Add(New Phrase(Integer.Parse(ss(0)), ss(1)))
						Catch ex As Exception
						End Try
					End If
				Next phraseEntry
			End If
			ListAllPhrases()
			openFileDialog.Filter = "All files (*.*) | *.*"

			backgroundWorker.WorkerSupportsCancellation = True
			AddHandler backgroundWorker.DoWork, AddressOf backgroundWorker_DoWork
			AddHandler backgroundWorker.RunWorkerCompleted, AddressOf backgroundWorker_RunWorkerCompleted
		End Sub

		''' <summary>
		''' Handlers are removed on close because PageOpened adds them again; without this they
		''' would pile up and fire several times per event.
		''' </summary>
		Private Sub AddVoicesPage_PageClosed(ByVal page As WizardPage) Handles MyBase.PageClosed
			Me.CancelCapture()
			RemoveHandler _deviceManager.DeviceAdded, AddressOf devMan_DeviceAdded
			RemoveHandler _deviceManager.DeviceRemoved, AddressOf devMan_DeviceRemoved

			RemoveHandler _wizard.ClickNext, AddressOf wizard_ClickNext
			RemoveHandler _wizard.ClickCancel, AddressOf wizard_ClickCancel
			RemoveHandler _wizard.ClickSettings, AddressOf wizard_ClickSettings
		End Sub

		Private Sub AddVoicesPage_PageOpened(ByVal page As WizardPage, ByVal canceled As Boolean) Handles MyBase.PageOpened
			AddHandler _wizard.ClickNext, AddressOf wizard_ClickNext
			AddHandler _wizard.ClickCancel, AddressOf wizard_ClickCancel
			AddHandler _wizard.ClickSettings, AddressOf wizard_ClickSettings

			AddHandler _deviceManager.DeviceAdded, AddressOf devMan_DeviceAdded
			AddHandler _deviceManager.DeviceRemoved, AddressOf devMan_DeviceRemoved

			_wizard.ButtonCancelEnabled = True
			_wizard.ButtonNextEnabled = True
			_wizard.ButtonPreviousEnabled = True
			_wizard.ButtonSettingsEnabled = True

			' Setting Checked below raises rbMicrophoneOrFile_CheckedChanged, which starts capture
			' for the chosen source.
			Me.CancelCapture()
			Me.btnStop.Enabled = False
			Me.ListAllDevices()
			If Me.cbMicrophones.Items.Count = 0 Then
				Me.rbFromFile.Checked = True
			Else
				Me.rbMicrophone.Checked = True
			End If
		End Sub

		Private Sub wizard_ClickSettings(ByVal sender As Object, ByVal e As EventArgs)
			' Blocks the settings only while a phrase is actually being extracted; level-only
			' microphone monitoring does not count.
			If Me.IsCapturing AndAlso _phraseToCapture IsNot Nothing Then
				Utilities.ShowInformation("Extraction is in progress. Please either stop extraction or wait till the end!")
				Return
			End If
			SettingsForm.ShowSettingsForm(Me, SettingsForm.SettingsGroup.Extraction, "Voices")
		End Sub

		Private Sub wizard_ClickCancel(ByVal sender As Object, ByVal e As EventArgs, ByRef cancel As Boolean)
			cancel = False
			Me.CancelCapture()
		End Sub

		Private Sub wizard_ClickNext(ByVal sender As Object, ByVal e As EventArgs, ByRef cancel As Boolean)
			cancel = False
			Me.CancelCapture()
			' The new record replaces any voices collected earlier; if no template was created,
			' the earlier list stays as it is.
			If _newRecord IsNot Nothing Then
				WizardData.NewVoices.Clear()
				WizardData.NewVoices.Add(_newRecord)
			End If
		End Sub

		Private Sub devMan_DeviceRemoved(ByVal sender As Object, ByVal e As NDeviceManagerDeviceEventArgs)
			' Device events may arrive off the UI thread, so the call is marshalled before the
			' combo box is touched.
			If cbMicrophones.InvokeRequired Then
				cbMicrophones.Invoke(New OnDeviceChange(AddressOf devMan_DeviceRemoved), sender, e)
			Else
				cbMicrophones.Items.Remove(e.Device)
				' Drops the reference to an unplugged microphone so StartCapture reports "no
				' microphone" instead of using it.
				If _microphone Is e.Device Then
					_microphone = Nothing
				End If
			End If
		End Sub

		Private Sub devMan_DeviceAdded(ByVal sender As Object, ByVal e As NDeviceManagerDeviceEventArgs)
			If cbMicrophones.InvokeRequired Then
				cbMicrophones.Invoke(New OnDeviceChange(AddressOf devMan_DeviceAdded), sender, e)
			Else
				cbMicrophones.Items.Add(e.Device)
			End If
		End Sub

#Region "Capturing audio"

		Private ReadOnly Property IsCapturing() As Boolean
			Get
				Return backgroundWorker.IsBusy
			End Get
		End Property

		Private Sub btnStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStop.Click

			Me.StopCapture()

		End Sub

		Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
			' Example: with a 5000 ms maximum and a 100 ms interval, the tenth tick sets the bar
			' to 10 and shows 5000 - 10*100 = 4000 ms as "4.00 seconds". The bound check stops the
			' bar from exceeding its Maximum.
			_tickCount += 1
			If _tickCount <= pbStatus.Maximum Then
				pbStatus.Value = _tickCount
				Dim time As Integer = _maxCaptureInterval - _tickCount * timer.Interval
				Dim span As New TimeSpan(0, 0, 0, 0, time)
				lblTimeLeft.Text = String.Format("{0:0.00} seconds", span.TotalSeconds)
			End If
		End Sub

		Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEdit.Click

			Dim form As New EditPhrasesForm()
			form.Phrases = _phrases
			form.ShowDialog()
			' Refreshes the combo box from _phrases after the dialog closes, which also selects
			' the first phrase again.
			ListAllPhrases()

		End Sub

		Private Sub cmbPhrase_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbPhrase.SelectedIndexChanged

			lblPhrase.Text = String.Empty
			lblPhraseId.Text = String.Empty
			If cmbPhrase.SelectedIndex <> -1 Then
				lblPhrase.Text = (CType(cmbPhrase.SelectedItem, Phrase)).String
				lblPhraseId.Text = (CType(cmbPhrase.SelectedItem, Phrase)).Id.ToString()
			End If

		End Sub

		Private Sub backgroundWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
			Dim worker As BackgroundWorker = TryCast(sender, BackgroundWorker)
			If worker Is Nothing Then
				Throw New ArgumentNullException("sender")
			End If

			Dim args As BackgroundWorkerArgs = TryCast(e.Argument, BackgroundWorkerArgs)
			If args Is Nothing Then
				Throw New ArgumentNullException("e")
			End If
			' Tracks whether ExtractStart was called and not yet matched by ExtractEnd. The outer
			' Finally uses it so the extractor is never left mid-extraction.
			Dim isExtractionStarted As Boolean = False
			Try
				' A null sample from the microphone before extraction has begun does not end the
				' loop; it simply reads again.
				While Not worker.CancellationPending
					Dim soundSample As Sound.NSoundBuffer = Nothing
					Try
						If args.IsFromMicrophone Then
							soundSample = args.Microphone.GetSoundSample()
						Else
							soundSample = args.MediaReader.ReadAudioSample()
						End If
						Dim status As NseExtractionStatus = Nothing
						If soundSample IsNot Nothing Then

							Dim soundLevel As Double = NSoundProc.GetSoundLevel(soundSample)

							' Until the UI sets a phrase, samples only drive the sound-level bar.
							If _phraseToCapture IsNot Nothing Then
								If Not isExtractionStarted Then
									_extractor.ExtractStart(_phraseToCapture.Id)
									' Clears the previous template on this thread. The UI keeps
									' showing "Template created!" until a new extraction starts.
									_newRecord = Nothing
									isExtractionStarted = True
									_finishCapture = False
								End If

								status = _extractor.ExtractNext(soundSample)

								Dim record As NSRecord = Nothing
								Dim phraseText As String = _phraseToCapture.String

								' Any status other than None means the extractor finished on its
								' own. _finishCapture forces an end when the user pressed Stop. In
								' both cases ExtractEnd yields the record, or Nothing.
								If status <> NseExtractionStatus.None OrElse _finishCapture Then
									record = _extractor.ExtractEnd(status)
									_phraseToCapture = Nothing
									isExtractionStarted = False
								End If

								Me.SetSoundSampleToView(phraseText, soundLevel, status, record)
								Continue While
							End If

							Me.SetSoundSampleToView(Nothing, soundLevel, status, Nothing)
							Continue While
						End If

						' A null sample during extraction (end of file or no more microphone data)
						' ends extraction with whatever was collected, and also ends the worker.
						If isExtractionStarted Then
							Dim endStatus As NseExtractionStatus = Nothing
							Dim newRecord As NSRecord = _extractor.ExtractEnd(endStatus)
							isExtractionStarted = False
							If _phraseToCapture IsNot Nothing Then
								SetSoundSampleToView(_phraseToCapture.String, 0, endStatus, newRecord)
							Else
								SetSoundSampleToView(Nothing, 0, endStatus, newRecord)
							End If
							_phraseToCapture = Nothing
							Return
						End If
						' The end of a sound file ends the worker too, also when the extraction
						' ended before it.
						If Not args.IsFromMicrophone Then Return

					Finally
						' Each sample is disposed here on every path, including the Continue While
						' branches above.
						If soundSample IsNot Nothing Then
							soundSample.Dispose()
						End If
					End Try
				End While
			Finally
				' Reached on cancellation or an exception while extracting; ExtractEnd is called
				' with its result ignored so a later ExtractStart begins fresh.
				If isExtractionStarted Then
					Dim status As NseExtractionStatus = Nothing
					_extractor.ExtractEnd(status)
				End If
			End Try
		End Sub

		Private Sub btnStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStart.Click

			' Start only acts while the worker is already running, that is, in microphone mode;
			' the worker notices _phraseToCapture on its next sample.
			If Not IsCapturing Then
				Return
			End If

			_phraseToCapture = GetSelectedPhrase()
			If _phraseToCapture Is Nothing Then
				Return
			End If

			_maxCaptureInterval = _extractor.MaxPhraseDurationRaw
			_tickCount = 0
			' The progress maximum is the number of timer ticks, rounded up. Example: 5050 ms at
			' 100 ms gives 50 plus 1 for the remainder, so 51.
			pbStatus.Maximum = CInt((_maxCaptureInterval \ timer.Interval) + IIf(_maxCaptureInterval Mod timer.Interval <> 0, 1, 0))
			pbStatus.Value = 0
			gbSource.Enabled = False
			gbPhrase.Enabled = gbSource.Enabled
			timer.Enabled = True

		End Sub

		''' <summary>
		''' Runs on the UI thread after the worker ends, whether normally, by cancellation or by
		''' error. It releases the source and restores the controls.
		''' </summary>
		Private Sub backgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
			timer.Enabled = False
			If e.Error IsNot Nothing Then
				Utilities.ShowError("Error during voice extraction: {0}", e.Error)
				Me.lblStatus.Text = "Failed!"
			End If

			Try
				If _microphone IsNot Nothing Then
					_microphone.StopCapturing()
				End If
				If _mediaReader IsNot Nothing Then
					_mediaReader.[Stop]()
					_mediaReader.Dispose()
				End If
			Catch
			End Try

			_phraseToCapture = Nothing

			Me.cbMicrophones.Enabled = True
			Me.cbFormats.Enabled = cbFormats.Items.Count > 0
			Me.soundLevelProgressBar.Value = 0
			Me.pbStatus.Value = 0
			Me.gbSource.Enabled = True
			Me.gbPhrase.Enabled = gbSource.Enabled
			Me.btnStop.Enabled = False
			Me.btnStart.Enabled = Me.btnStop.Enabled
			Me.lblTimeLeft.Text = "0 seconds"
		End Sub

		Private Sub rbMicrophoneOrFile_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbFromFile.CheckedChanged, rbMicrophone.CheckedChanged

			' Both radio buttons raise this event on a switch; the one being unchecked returns
			' here so capture restarts only once.
			If Not CType(sender, RadioButton).Checked Then
				Return
			End If
			Try
				Me.CancelCapture()
				cbMicrophones.Enabled = Me.rbMicrophone.Checked
				Me.cbFormats.Enabled = cbMicrophones.Enabled AndAlso cbFormats.Items.Count > 0
				btnOpenFile.Enabled = Me.rbFromFile.Checked

				If Me.cbMicrophones.Enabled Then
					ListAllDevices()
				End If
				Me.StartCapture()
			Catch ex As Exception
				Utilities.ShowError(ex)

			End Try

		End Sub

#End Region

		Private Sub cbMicrophones_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbMicrophones.SelectedIndexChanged
			Try
				Me.CancelCapture()
				' Clearing the list in ListAllDevices can land here with no items; then only the
				' format list is emptied and no capture starts.
				If cbMicrophones.Items.Count = 0 Then
					_microphone = Nothing
					_lastSelectedMic = String.Empty
					Me.UpdateFormatList()
				Else
					Me._microphone = TryCast(Me.cbMicrophones.SelectedItem, NMicrophone)
					_lastSelectedMic = String.Empty
					If Me._microphone IsNot Nothing Then
						_lastSelectedMic = Me._microphone.DisplayName
					End If
					Me.UpdateFormatList()
					Me.StartCapture()
				End If
			Catch ex As Exception
				Utilities.ShowError(ex)

			End Try
		End Sub

		Private Sub cbFormats_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbFormats.SelectedIndexChanged

			' Ignores selections made by UpdateFormatList itself, so only a user's choice becomes
			' a pending format.
			If _isUpdatingFormatList Then
				Return
			End If
			_pendingFormat = TryCast(cbFormats.SelectedItem, NAudioFormat)

		End Sub

		Private Sub btnOpenFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpenFile.Click
			Me.CancelCapture()
			' A cancelled dialog clears the file name, so StartCapture returns without starting
			' the worker.
			If openFileDialog.ShowDialog() = DialogResult.OK Then
				Me.lblFilename.Text = openFileDialog.FileName
			Else
				Me.lblFilename.Text = String.Empty
			End If
			Me.StartCapture()
		End Sub

		Private Function GetSelectedPhrase() As Phrase
			If cmbPhrase.SelectedIndex = -1 Then
				Utilities.ShowError("No phrase selected. Please select phrase and retry!")
				Return Nothing
			End If

			Dim selectedPhrase As Phrase = TryCast(cmbPhrase.SelectedItem, Phrase)
			If selectedPhrase Is Nothing Then
				Utilities.ShowError("Selected phrase is not Phrase object!")
				Return Nothing
			End If

			Return selectedPhrase
		End Function

		''' <summary>
		''' For a microphone, capture starts with no phrase, so the worker only shows levels until
		''' Start is pressed. For a file, the phrase is set at once, so extraction begins with the
		''' first sample. In both cases the worker gets a snapshot of the source.
		''' </summary>
		Private Sub StartCapture()
			Me.CancelCapture()
			_finishCapture = False
			_tickCount = 0
			pbStatus.Value = 0

			If Me.rbMicrophone.Checked Then
				If Me._microphone Is Nothing Then
					Utilities.ShowInformation("No microphone selected. Please select microphone from the list and retry.")
					Return
				End If
				' The pending format must be set before StartCapturing so the device captures in
				' the chosen format.
				If Me._pendingFormat IsNot Nothing Then
					Me._microphone.SetCurrentFormat(Me._pendingFormat)
					Me._pendingFormat = Nothing
				End If

				_phraseToCapture = Nothing

				Me._microphone.StartCapturing()
				Me.btnStop.Enabled = True
				Me.btnStart.Enabled = Me.btnStop.Enabled
			Else
				Dim selectedPhrase As Phrase = Me.GetSelectedPhrase()
				If selectedPhrase Is Nothing Then
					Return
				End If
				Dim filename As String = Me.lblFilename.Text
				If String.IsNullOrEmpty(filename) Then
					Return
				End If
				If Not File.Exists(filename) Then
					Utilities.ShowInformation("Specified file does not exist. Please select another file and retry.")
					Return
				End If

				Me._mediaReader = New NMediaReader(filename, NMediaType.Audio, False)
				If Me._pendingFormat IsNot Nothing Then
					Me._mediaReader.Source.SetCurrentFormat(NMediaType.Audio, Me._pendingFormat)
					Me._pendingFormat = Nothing
				End If

				_phraseToCapture = selectedPhrase

				Me._mediaReader.Start()
				' File extraction runs to the end of the file or until the extractor finishes, so
				' Start and Stop stay disabled.
				Me.btnStop.Enabled = False
				Me.btnStart.Enabled = Me.btnStop.Enabled
			End If
			backgroundWorker.RunWorkerAsync(New BackgroundWorkerArgs(Me.rbMicrophone.Checked, Me._microphone, Me._mediaReader))
		End Sub

		''' <summary>
		''' Only raises the flag; the worker ends extraction on its next sample and keeps running in
		''' microphone mode.
		''' </summary>
		Private Sub StopCapture()
			_finishCapture = True
		End Sub

		''' <summary>
		''' Blocks until the worker has fully stopped. DoEvents keeps the message loop running, so
		''' the worker's posted updates and completion can be processed on this thread while it
		''' waits.
		''' </summary>
		Private Sub CancelCapture()
			If Me.IsCapturing Then
				backgroundWorker.CancelAsync()

				While Me.IsCapturing
					Application.DoEvents()
					Threading.Thread.Sleep(500)
				End While
			End If
		End Sub

		Private Sub ListAllPhrases()
			Me.cmbPhrase.Items.Clear()
			For Each item As Phrase In _phrases
				Me.cmbPhrase.Items.Add(item)
			Next item
			If Me.cmbPhrase.Items.Count > 0 Then
				Me.cmbPhrase.SelectedIndex = 0
			End If
		End Sub

		Private Sub ListAllDevices()
			Me.cbMicrophones.Items.Clear()

			Dim toSelect As NDevice = Nothing
			For Each dev As NDevice In _deviceManager.Devices
				Me.cbMicrophones.Items.Add(dev)
				' Matching is by display name, because the device objects are enumerated again on
				' each call.
				If dev.DisplayName = _lastSelectedMic Then
					toSelect = dev
				End If
			Next dev
			If toSelect IsNot Nothing Then
				Me.cbMicrophones.SelectedItem = toSelect
			ElseIf Me.cbMicrophones.Items.Count > 0 Then
				Me.cbMicrophones.SelectedIndex = 0
			End If
		End Sub

		Private Sub SetSoundSampleToView(ByVal phraseText As String, ByVal soundLevel As Double, ByVal extractionStatus As NseExtractionStatus, ByVal record As NSRecord)
			' Uses BeginInvoke, so the worker posts the update and goes on reading samples without
			' waiting for the UI thread.
			If Me.InvokeRequired Then
				BeginInvoke(New SetSoundSampleToViewDelegate(AddressOf SetSoundSampleToView), phraseText, soundLevel, extractionStatus, record)
				Return
			End If

			' Level is taken as a fraction and scaled to a percentage, then capped. For example,
			' 0.734 becomes 73, and 1.2 becomes 120 and is capped at 100.
			Dim sl As Integer = CInt(Fix(soundLevel * 100))
			If sl > 100 Then
				sl = 100
			End If
			soundLevelProgressBar.Value = sl
			lblStatus.Text = extractionStatus.ToString()
			' A final status ends this extraction. Start and Stop come back only for a microphone,
			' which keeps capturing for another phrase, while a file's worker stops.
			If extractionStatus <> NseExtractionStatus.None Then
				cbMicrophones.Enabled = True
				cbFormats.Enabled = cbFormats.Items.Count > 0
				soundLevelProgressBar.Value = 0
				pbStatus.Value = 0
				gbSource.Enabled = True
				gbPhrase.Enabled = gbSource.Enabled
				btnStop.Enabled = Me.rbMicrophone.Checked
				btnStart.Enabled = btnStop.Enabled
				lblTimeLeft.Text = "0 seconds"
				timer.Enabled = False
				If extractionStatus = NseExtractionStatus.TemplateCreated Then
					_newRecord = New VoiceRecord(phraseText, record)
				End If
			End If
			' Overrides the status text on every update while a template is held, including
			' level-only updates after it was created.
			If _newRecord IsNot Nothing Then
				lblStatus.Text = "Template created!"
			End If
		End Sub

		Private Sub UpdateFormatList()
			_pendingFormat = Nothing
			_isUpdatingFormatList = True
			cbFormats.BeginUpdate()
			cbFormats.Items.Clear()
			Try
				If Me._microphone IsNot Nothing Then
					' The device's current format is added if it is not among the listed ones, so
					' it can always be shown as selected.
					For Each format As NMediaFormat In Me._microphone.GetFormats()
						cbFormats.Items.Add(format)
					Next format
					Dim currentFormat As NMediaFormat = Me._microphone.GetCurrentFormat()
					If currentFormat IsNot Nothing Then
						If cbFormats.Items.IndexOf(currentFormat) = -1 Then
							cbFormats.Items.Add(currentFormat)
						End If
						cbFormats.SelectedItem = currentFormat
					End If
				End If
			Finally
				cbFormats.EndUpdate()
				cbFormats.Enabled = cbFormats.Items.Count > 0
				' Cleared in Finally so a failure in GetFormats cannot leave format selection
				' changes ignored for good.
				_isUpdatingFormatList = False
			End Try
		End Sub

	End Class

End Namespace
