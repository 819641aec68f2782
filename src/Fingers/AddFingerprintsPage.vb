' Collects fingerprint records for a wizard step from a finger scanner, from image files, or from
' ten-print cards, and gathers them in the enrolledFingers list. wizard_ClickNext copies that list
' into WizardData.NewFingers, with segmented slaps split into their single fingers. The Scenario
' chosen in cbScenario decides which positions fSelector offers, whether each finger is plain or
' rolled, and which background worker does the capturing. Each captured or loaded image goes
' through ExtractDoWork, which segments multi-finger slaps and extracts one template per finger,
' and then through duplicate and rolled-versus-plain checks before it is kept. Scanner work runs
' on BackgroundWorker threads, so UI-touching methods re-post themselves with BeginInvoke, and a
' ScanList cursor tracks the next finger.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Gui
Imports Neurotec.Biometrics.Tools
Imports Neurotec.Devices
Imports Neurotec.Images
Imports Neurotec.Licensing
Imports Neurotec.Samples.Common
Imports Neurotec.Samples.TenPrintCards

Namespace Fingers
Partial Public Class AddFingerprintsPage
	Inherits WizardPage

	#Region "Private types and constants"

	''' <summary>
	''' Scenario values are bit flags tested by IsFlagsSet and IsOneOfFlagsSet. PlainFinger
	''' (&amp;H03) and RolledFinger (&amp;H05) both contain UnknownFingers (&amp;H01).
	''' RolledPlusSlaps (&amp;H30) is AllRolledFingers (&amp;H10) plus Slaps (&amp;H20), and
	''' RolledPlusSlaps2Thumbs (&amp;H50) is AllRolledFingers plus Slaps2Thumbs (&amp;H40). The
	''' Description texts are what ScenarioConverter returns for display.
	''' </summary>
	<TypeConverter(GetType(ScenarioConverter))>
	Private Enum Scenario
		<Description("None")>
		None = &H0
		<Description("Unknown finger")>
		UnknownFingers = &H1
		<Description("Unknown plain finger")>
		PlainFinger = &H03
		<Description("Unknown rolled finger")>
		RolledFinger = &H5
		<Description("All plain fingers")>
		AllPlainFingers = &H08
		<Description("All Rolled fingers")>
		AllRolledFingers = &H10
		<Description("4-4-2")>
		Slaps = &H20
		<Description("4-4-1-1")>
		Slaps2Thumbs = &H40
		<Description("Rolled fingers + 4-4-2")>
		RolledPlusSlaps = &H30
		<Description("Rolled fingers + 4-4-1-1")>
		RolledPlusSlaps2Thumbs = &H50
	End Enum

	''' <summary>
	''' These delegate types let worker-thread calls re-post the same method onto the UI thread
	''' through Control.BeginInvoke or Control.EndInvoke.
	''' </summary>
	Private Delegate Function GetSelectedImpressionDel() As NFImpressionType

	Private Delegate Sub SetImpressionsListDel(roll As Boolean)
	Private Delegate Sub ShowStatusToolTipDel(status As NBiometricStatus)

	Private Delegate Sub SetRecordViewModeDel(rec As FingerRecord)
	Private Delegate Sub ScannerPreview(sender As Object, e As NFScannerPreviewEventArgs)

	''' <summary>
	''' Converts Scenario values to their Description text, so that anything consulting the enum's
	''' TypeConverter shows "4-4-2" rather than "Slaps".
	''' </summary>
	Private Class ScenarioConverter
		Inherits TypeConverter

		Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
			Return sourceType.Equals(GetType(Scenario))
		End Function

		Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
			Return destinationType.Equals(GetType(String))
		End Function

		''' <summary>
		''' Looks up the enum field whose name is value.ToString() and returns its Description. For
		''' Scenario.RolledPlusSlaps this gives "Rolled fingers + 4-4-2". When the field has no
		''' DescriptionAttribute, the bare name is returned.
		''' </summary>
		Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object
			Dim description As String = value.ToString()
			Dim customAttributes = value.GetType().GetField(description).GetCustomAttributes(GetType(DescriptionAttribute), False)
			If customAttributes.Length > 0 Then
				Return CType(customAttributes(0), DescriptionAttribute).Description
			End If
			Return description
		End Function
	End Class

	#End Region

	#Region "Private fields"

	''' <summary>
	''' Holds whichever of bwCapture or bwCaptureUnknown btnCapture_Click last started.
	''' CancelCapture polls it until the work ends.
	''' </summary>
	Private _activeWorker As BackgroundWorker = Nothing
	Private _localMatcher As LocalMatcher
	Private _extractor As NFExtractor
	Private _selectedDevice As NFScanner = Nothing
	''' <summary>
	''' The shared finger-scanner manager. Its DeviceAdded and DeviceRemoved events are attached
	''' only while the page is open.
	''' </summary>
	Private _devMan As NDeviceManager = Devices.Instance.FingerScanners
	Private _currentScenario As Scenario = Scenario.None
	''' <summary>
	''' Set when the selected scanner is removed or no scanner is selected. The next non-empty
	''' scanner selection uses it to re-enable the options, the capture button and flpMain, and to
	''' hide the scanner tooltip.
	''' </summary>
	Private _unpluged As Boolean = False
	''' <summary>
	''' True while cbScenario shows _currentScenario, added back by hand, even though the selected
	''' scanner does not support it. Capture stays disabled until another scenario or scanner is
	''' picked, and the extra item is then removed.
	''' </summary>
	Private _modeUnavailable As Boolean = False
	''' <summary>
	''' True from PrepareForCapturing until FinishCapturing. While it is set, mouse highlighting,
	''' list selection and finger clicks behave differently.
	''' </summary>
	Private _isCapturing As Boolean = False
	Private _fromFile As Boolean = False
	Private _mouseHighlight As Boolean = False
	''' <summary>
	''' Shared, so every instance reads the license result last written by any constructor. It gates
	''' the slap scenarios and the ten-print source.
	''' </summary>
	Private Shared _isFingerSegmentationActivated As Boolean
	Private _nfView As NFView = Nothing
	''' <summary>
	''' A cursor over fSelector's fingers. It is rebuilt when a capture starts or when file mode
	''' highlights its first finger, and it must exist before btnNext, btnBack or finger clicks use
	''' it.
	''' </summary>
	Private _unscanned As ScanList

	#End Region

	#Region "Initialization and disposing"

	Public Sub New()
		InitializeComponent()
		panelRecordView.Dock = DockStyle.Fill
		panelScanView.Dock = DockStyle.Fill
		openFileDialog.Filter = NImages.GetOpenFileFilterString(True, False)
		_extractor = Tools.Extractor
		_localMatcher = LocalMatcher.Instance
		' The segmentation license decides whether 4-4-2, 4-4-1-1 and the combined rolled
		' scenarios are offered, since those need slaps cut into single fingers.
		_isFingerSegmentationActivated = NLicense.IsComponentActivated("Biometrics.FingerSegmentation")
		rbTenPrint.Enabled = (Environment.OSVersion.Platform <> PlatformID.Unix)
		saveFileDialog.Filter = NImages.GetSaveFileFilterString()
	End Sub

	#End Region

	#Region "UI modes handling"

	''' <summary>
	''' Carries the inputs of one extraction (Image, Position, MissingPositions, Impression) into
	''' ExtractDoWork and brings back its outputs. The outputs are the cloned original, the
	''' templates and, for slaps, the segments and cut images. SetRecordFromContext then turns them
	''' into a record.
	''' </summary>
	Private Class ExtractTaskContext
		Public Property Impression() As NFImpressionType
		Public Property Records() As NFRecord()
		Public Property Position() As NFPosition
		Public Property MissingPositions() As NFPosition()
		Public Property Image() As NGrayscaleImage
		Public Property OriginalImage() As NImage
		Public Property SegmentedImages() As NGrayscaleImage()
		Public Property SegmentedOriginalImages() As NImage()
		Public Property Segments() As NFSegment()
	End Class

	Private Sub ViewRecord(rec As FingerRecord)
		SetRecordViewMode(rec)
	End Sub

	''' <summary>
	''' Shows a record in the record panel. When called off the UI thread, it re-posts itself with
	''' BeginInvoke and returns at once. A Nothing record leaves the panel empty, with zoom, the
	''' original toggle and saving disabled.
	''' </summary>
	Private Sub SetRecordViewMode(rec As FingerRecord)
		If splitContainer.InvokeRequired Then
			Dim setRecordViewMode_ As SetRecordViewModeDel = AddressOf SetRecordViewMode
			splitContainer.BeginInvoke(setRecordViewMode_, New Object() {rec})
			Return
		End If
		ClearViews()
		If rec IsNot Nothing Then
			_nfView = TryCast(rec.CreateView(panelRecordViewInner), NFView)
			If _nfView IsNot Nothing Then
				' Keeps the new view consistent with the cbOriginal checkbox: checked shows the
				' original image, unchecked shows the processed result.
				CType(_nfView, NFingerView).ShownImage = CType(IIf(cbOriginal.Checked, ShownImage.Original, ShownImage.Result), ShownImage)
			End If
		End If
		' Zoom and the original toggle depend on whether a finger view was created, but saving
		' only needs a record, because btnSaveImage falls back to the record's original image.
		zoomSlider.Enabled = (_nfView IsNot Nothing)
		cbOriginal.Enabled = (_nfView IsNot Nothing)
		btnSaveImage.Enabled = (rec IsNot Nothing)
		panelRecordView.Visible = True
	End Sub

	''' <summary>
	''' Switches to the live preview picture box, re-posting to the UI thread when needed. Saving
	''' stays enabled so the current preview frame can be written to a file.
	''' </summary>
	Private Sub SetPreviewMode()
		If pbImage.InvokeRequired Then
			Dim setPreviewMode_ As MethodInvoker = AddressOf SetPreviewMode
			pbImage.BeginInvoke(setPreviewMode_)
			Return
		End If
		ClearViews()
		panelScanView.Visible = True
		btnSaveImage.Enabled = True
	End Sub

	''' <summary>
	''' Hides both panels and drops the current view. The template and image are detached from the
	''' old NFView before the reference is cleared, so the discarded view no longer holds them.
	''' </summary>
	Private Sub ClearViews()
		panelScanView.Visible = False
		panelRecordView.Visible = False
		panelRecordViewInner.Controls.Clear()
		pbImage.Image = Nothing
		If _nfView IsNot Nothing Then
			_nfView.Template = Nothing
			CType(_nfView, NFingerView).Image = Nothing
			_nfView = Nothing
			zoomSlider.Enabled = False
		End If
	End Sub

	#End Region

	#Region "Devices handling"

	''' <summary>
	''' Refills cbScanners from the device manager. It keeps the previously selected scanner if it
	''' is still listed, or otherwise selects the first one. With no devices nothing is selected,
	''' and PageOpened then falls back to file mode.
	''' </summary>
	Private Sub ListAllDevices()
		cbScanners.Items.Clear()
		For Each dev As NDevice In _devMan.Devices
			cbScanners.Items.Add(dev)
		Next dev
		If _selectedDevice IsNot Nothing AndAlso cbScanners.Items.Contains(_selectedDevice) Then
			cbScanners.SelectedItem = _selectedDevice
		ElseIf cbScanners.Items.Count > 0 Then
			cbScanners.SelectedIndex = 0
		End If
	End Sub

	''' <summary>
	''' The device manager can raise this off the UI thread, so the call is re-posted to cbScanners'
	''' thread before the combo box is changed.
	''' </summary>
	Private Sub devMan_DeviceAdded(sender As Object, e As NDeviceManagerDeviceEventArgs)
		If cbScanners.InvokeRequired Then
			cbScanners.BeginInvoke(New OnDeviceChange(AddressOf devMan_DeviceAdded), New Object() {sender, e})
		Else
			cbScanners.Items.Add(e.Device)
		End If
	End Sub

	Private Sub devMan_DeviceRemoved(sender As Object, e As NDeviceManagerDeviceEventArgs)
		If cbScanners.InvokeRequired Then
			cbScanners.BeginInvoke(New OnDeviceChange(AddressOf devMan_DeviceRemoved), New Object() {sender, e})
		Else
			' Only removing the selected scanner disables capturing. Setting SelectedIndex to -1
			' raises cbScanners_SelectedIndexChanged with no item, which leaves _selectedDevice
			' empty.
			If _selectedDevice Is e.Device Then
				_unpluged = True
				toolTipScanner.Show("Selected scanner unpluged. Please select other device", cbScanners, 0, (-cbScanners.Height) * 2)
				gbOptions.Enabled = False
				btnCapture.Enabled = False
				cbScanners.SelectedIndex = -1
				_selectedDevice = Nothing
			End If
			cbScanners.Items.Remove(e.Device)
		End If
	End Sub

	''' <summary>
	''' Reacts only in scanner mode. It rebuilds the scenario list for the new scanner, then tries
	''' to keep the current scenario, picks AllPlainFingers when there is none, or keeps an
	''' unsupported one visible but blocks capturing.
	''' </summary>
	Private Sub cbScanners_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbScanners.SelectedIndexChanged
		If rbScanner.Checked Then
			_selectedDevice = CType(cbScanners.SelectedItem, NFScanner)
			If _selectedDevice IsNot Nothing Then
				If _unpluged Then
					_unpluged = False
					toolTipScanner.Hide(Me)
					gbOptions.Enabled = True
					btnCapture.Enabled = True
					flpMain.Enabled = True
				End If
				' The scenario handler is detached while the list is refilled. Otherwise clearing
				' the items would run scenario switching, which clears fSelector, on a transient
				' empty selection.
				RemoveHandler cbScenario.SelectedIndexChanged, AddressOf cbScenario_SelectedIndexChanged
				SetSupportedScannerScenarios()
				Dim index As Integer = cbScenario.Items.IndexOf(_currentScenario)
				AddHandler cbScenario.SelectedIndexChanged, AddressOf cbScenario_SelectedIndexChanged
				' With no scenario yet, AllPlainFingers is chosen. This assignment runs with the
				' handler attached, so cbScenario_SelectedIndexChanged configures fSelector.
				If _currentScenario = Scenario.None Then
					cbScenario.SelectedItem = Scenario.AllPlainFingers
				ElseIf index <> -1 Then
					If _modeUnavailable Then
						toolTipScenario.Hide(cbScenario)
						_modeUnavailable = False
						btnCapture.Enabled = True
					End If
					cbScenario.SelectedIndex = index
				Else
					' Adding the unsupported scenario back keeps the user's choice visible.
					' _modeUnavailable makes cbScenario_SelectedIndexChanged remove it again once
					' another scenario is picked.
					index = cbScenario.Items.Add(_currentScenario)
					cbScenario.SelectedIndex = index
					toolTipScenario.Show("Selected scanner doesn't support this scenario. Please select other source or scenario", cbScenario, 0, cbScenario.Height)
					_modeUnavailable = True
					If rbScanner.Checked Then
						btnCapture.Enabled = False
					End If
				End If
			End If
		End If
	End Sub

	#End Region

	#Region "PageOpened event handler"

	''' <summary>
	''' Attaches device and wizard-button handlers for the life of the open page and enables all
	''' wizard buttons. AddFingerprintsPage_PageClosed detaches exactly the same set, so reopening
	''' the page does not stack handlers.
	''' </summary>
	Private Sub AddFingerprintsPage_PageOpened(page As WizardPage, prevPageCanceled As Boolean) Handles Me.PageOpened
		AddHandler _devMan.DeviceAdded, AddressOf devMan_DeviceAdded
		AddHandler _devMan.DeviceRemoved, AddressOf devMan_DeviceRemoved

		AddHandler _wizard.ClickNext, AddressOf wizard_ClickNext
		AddHandler _wizard.ClickCancel, AddressOf wizard_ClickCancel
		AddHandler _wizard.ClickPrev, AddressOf wizard_ClickPrev
		AddHandler _wizard.ClickSettings, AddressOf wizard_ClickSettings

		_wizard.ButtonCancelEnabled = True
		_wizard.ButtonNextEnabled = True
		_wizard.ButtonPreviousEnabled = True
		_wizard.ButtonSettingsEnabled = True

		ListAllDevices()
		' With no scanner to select, the page starts in file mode.
		If cbScanners.SelectedIndex = -1 Then
			rbFiles.Checked = True
		End If
		' Chained assignment that blanks the status label and all four per-finger preview labels.
		labelStatus.Text = String.Empty
		labelFinger4.Text = labelStatus.Text
		labelFinger3.Text = labelFinger4.Text
		labelFinger2.Text = labelFinger3.Text
		labelFinger1.Text = labelFinger2.Text
		' Ten-print cards need finger segmentation, so that source is enabled only when the
		' license component is active.
		rbTenPrint.Enabled = _isFingerSegmentationActivated
	End Sub

	#End Region

	#Region "PageClosed event handler"

	''' <summary>
	''' Mirrors the handler attachment in PageOpened, so that a closed page no longer reacts to
	''' scanner changes or wizard buttons.
	''' </summary>
	Private Sub AddFingerprintsPage_PageClosed(page As WizardPage) Handles Me.PageClosed
		RemoveHandler _devMan.DeviceAdded, AddressOf devMan_DeviceAdded
		RemoveHandler _devMan.DeviceRemoved, AddressOf devMan_DeviceRemoved

		RemoveHandler _wizard.ClickNext, AddressOf wizard_ClickNext
		RemoveHandler _wizard.ClickCancel, AddressOf wizard_ClickCancel
		RemoveHandler _wizard.ClickPrev, AddressOf wizard_ClickPrev
		RemoveHandler _wizard.ClickSettings, AddressOf wizard_ClickSettings
	End Sub

	#End Region

	#Region "Stepping in Wizard"

	''' <summary>
	''' Stops any running capture, then rebuilds WizardData.NewFingers from the enrolled list. A
	''' SegmentedFingerRecord is replaced by its single-finger children, so a 4-finger slap
	''' contributes four records.
	''' </summary>
	Private Sub wizard_ClickNext(sender As Object, e As EventArgs, ByRef cancel As Boolean)
		cancel = False
		toolTipScenario.Hide(cbScenario)
		toolTipScanner.Hide(cbScanners)
		If _isCapturing Then
			CancelCapture()
		End If
		' Cleared first so that going Next, Back and Next again does not add the same fingers
		' twice.
		WizardData.NewFingers.Clear()
		For Each f In enrolledFingers.Records
			If TypeOf f Is SegmentedFingerRecord Then
				WizardData.NewFingers.AddRange(CType(f, SegmentedFingerRecord).SegmentedFingers)
			Else
				WizardData.NewFingers.Add(f)
			End If
		Next f
	End Sub

	Private Sub wizard_ClickCancel(sender As Object, e As EventArgs, ByRef cancel As Boolean)
		cancel = False
		toolTipScenario.Hide(cbScenario)
		toolTipScanner.Hide(cbScanners)
		If _isCapturing Then
			CancelCapture()
		End If
	End Sub

	Private Sub wizard_ClickPrev(sender As Object, e As EventArgs, ByRef cancel As Boolean)
		cancel = False
		toolTipScenario.Hide(cbScenario)
		toolTipScanner.Hide(cbScanners)
		If _isCapturing Then
			CancelCapture()
		End If
	End Sub

	Private Sub wizard_ClickSettings(sender As Object, e As EventArgs)
		SettingsForm.ShowSettingsForm(Me, SettingsForm.SettingsGroup.Extraction, "Fingerprints")
	End Sub

	#End Region

	#Region "Setting appropriate Finger Scanners for each scan scenario"

	''' <summary>
	''' Returns the first impression type the scanner reports that is not a palm type and whose
	''' rolled flag equals rolled, in the scanner's own order. If none matches, it returns Unknown,
	''' for example when rolled is True on a scanner without rolled support.
	''' </summary>
	Private Function GetImpressionType(ByRef scanner As NFScanner, rolled As Boolean) As NFImpressionType
		Dim impressionTypes = scanner.GetSupportedImpressionTypes()
		For i As Integer = 0 To impressionTypes.Length - 1
			If NBiometricTypes.IsImpressionTypeRolled(impressionTypes(i)) = rolled AndAlso (Not NBiometricTypes.IsImpressionTypePalm(impressionTypes(i))) Then
				Return impressionTypes(i)
			End If
		Next i
		Return NFImpressionType.Unknown
	End Function

	''' <summary>
	''' Builds the scenario list from two scanner facts: whether it supports any four-finger
	''' position, and whether it supports any rolled impression. For example, a slap scanner without
	''' rolled impressions and with segmentation licensed yields PlainFinger, AllPlainFingers, Slaps
	''' and Slaps2Thumbs, in that order.
	''' </summary>
	Private Function GetSupportedScenarios(ByRef scanner As NFScanner) As IEnumerable(Of AddFingerprintsPage.Scenario)
		Dim rolled As Boolean = False
		Dim slaps As Boolean = False
		For Each p In scanner.GetSupportedPositions()
			If NBiometricTypes.IsPositionFourFingers(p) Then
				slaps = True
				Exit For
			End If
		Next p
		For Each i In scanner.GetSupportedImpressionTypes()
			If NBiometricTypes.IsImpressionTypeRolled(i) Then
				rolled = True
				Exit For
			End If
		Next i
		Dim res As New List(Of Scenario)()
		res.Add(Scenario.PlainFinger)
		If rolled Then
			res.Add(Scenario.RolledFinger)
		End If
		res.Add(Scenario.AllPlainFingers)
		If rolled Then
			res.Add(Scenario.AllRolledFingers)
		End If
		If slaps AndAlso _isFingerSegmentationActivated Then
			res.Add(Scenario.Slaps)
			res.Add(Scenario.Slaps2Thumbs)
			If rolled Then
				res.Add(Scenario.RolledPlusSlaps)
				res.Add(Scenario.RolledPlusSlaps2Thumbs)
			End If
		End If
		Return res
	End Function

	''' <summary>
	''' Replaces cbScenario's items with what the selected scanner supports, and leaves the list
	''' empty when no scanner is selected.
	''' </summary>
	Private Sub SetSupportedScannerScenarios()
		cbScenario.Items.Clear()
		If _selectedDevice IsNot Nothing Then
			For Each supported In GetSupportedScenarios(_selectedDevice)
				cbScenario.Items.Add(supported)
			Next supported
		End If
	End Sub

	''' <summary>
	''' Decides whether a finger is captured rolled. In the combined rolled-plus-slaps scenarios,
	''' fingers of the Fingers group are rolled and slap entries are plain. In AllRolledFingers and
	''' RolledFinger every finger is rolled. In all other cases, and for Nothing, the answer is
	''' plain.
	''' </summary>
	Private Function IsFingerRolled(currentFinger As Finger) As Boolean
		If currentFinger Is Nothing Then
			Return False
		End If
		If _currentScenario = Scenario.RolledPlusSlaps OrElse _currentScenario = Scenario.RolledPlusSlaps2Thumbs Then
			Return currentFinger.Owner IsNot fSelector.Slaps
		ElseIf _currentScenario = Scenario.AllRolledFingers OrElse _currentScenario = Scenario.RolledFinger Then
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' True for the four scenarios that capture at least one rolled impression. It drives the
	''' chbRolled checkbox.
	''' </summary>
	Private Function HasRolled(selectedScenario As Scenario) As Boolean
		Select Case selectedScenario
			Case Scenario.RolledFinger, Scenario.RolledPlusSlaps, Scenario.RolledPlusSlaps2Thumbs, Scenario.AllRolledFingers
				Return True
		End Select
		Return False
	End Function

	''' <summary>
	''' Applies a newly chosen scenario. It clears fSelector and the views only when the scenario
	''' really changes, sets the selector mode and preselects positions for multi-finger scenarios,
	''' and for single unknown-finger scenarios hides the selector.
	''' </summary>
	Private Sub cbScenario_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbScenario.SelectedIndexChanged
		Dim selected As Object = cbScenario.SelectedItem
		Dim newScenario As Scenario = Scenario.None
		If selected IsNot Nothing Then
			newScenario = CType(selected, Scenario)
		End If
		' Leaving an unsupported scenario removes the item that was added back for it and
		' re-enables capturing.
		If _modeUnavailable AndAlso newScenario <> _currentScenario Then
			cbScenario.Items.Remove(_currentScenario)
			toolTipScenario.Hide(cbScenario)
			btnCapture.Enabled = True
			_modeUnavailable = False
		End If
		If _currentScenario <> newScenario Then
			fSelector.Clear()
			ClearViews()
		End If
		_currentScenario = newScenario
		chbRolled.Checked = HasRolled(newScenario)
		' PlainFinger and RolledFinger contain the UnknownFingers bit and take the Else branch.
		' None (0) fails the test, because 0 And 1 is 0, so it takes this branch without changing
		' fSelector.Mode.
		If Not IsFlagsSet(newScenario, Scenario.UnknownFingers) Then
			fSelector.Visible = True
			Select Case newScenario
				Case Scenario.AllPlainFingers, Scenario.AllRolledFingers
					fSelector.Mode = SelectorCtrlMode.Fingers
				Case Scenario.Slaps
					fSelector.Mode = SelectorCtrlMode.Slaps
				Case Scenario.Slaps2Thumbs
					fSelector.Mode = SelectorCtrlMode.SlapsSeparateThumbs
				Case Scenario.RolledPlusSlaps
					fSelector.Mode = SelectorCtrlMode.All
				Case Scenario.RolledPlusSlaps2Thumbs
					fSelector.Mode = SelectorCtrlMode.AllSeparateThumbs
			End Select
			SelectAllFingers(_currentScenario)
			skipPanel.Visible = True
			' In file mode the first finger is highlighted and shown at once. In scanner mode only
			' the impression list is prepared, because capturing chooses fingers itself.
			If _fromFile Then
				HighlightFirstFinger()
			Else
				SetImpressionsList(chbRolled.Checked)
			End If
		Else
			skipPanel.Visible = False
			fSelector.Visible = False
			SetImpressionsList(chbRolled.Checked)
			' Loading from files lets the user pick any impression. A scanner supplies its own
			' impression, so the combo box is locked there and only the capture button is shown.
			If _fromFile Then
				cbImpression.Enabled = True
				btnCapture.Visible = False
			Else
				btnCapture.Visible = True
				cbImpression.Enabled = False
			End If
		End If
		enrolledFingers.SelectedIndex = -1
		AdjustListSize()
	End Sub

	#End Region

	#Region "Setting UI mods"

	''' <summary>
	''' File mode only. It starts a new ScanList at the first non-amputated finger, sets the
	''' impression list to that finger's plain or rolled kind, and shows its record, or an empty
	''' view if it has none yet. Single unknown-finger scenarios are skipped because they have no
	''' positions.
	''' </summary>
	Private Sub HighlightFirstFinger()
		fSelector.ClearHighlights()
		If _currentScenario <> Scenario.PlainFinger AndAlso _currentScenario <> Scenario.RolledFinger Then
			_unscanned = New ScanList(fSelector)
			_unscanned.MoveToNextFinger()
			SetImpressionsList(IsFingerRolled(_unscanned.Current))
			Dim record As FingerRecord = Nothing
			If _unscanned.Current IsNot Nothing Then
				record = _unscanned.Current.Record
			End If
			ViewRecord(record)
		End If
	End Sub

	''' <summary>
	''' Preselects positions from the scenario bits. RolledPlusSlaps (&amp;H30) contains &amp;H10
	''' and &amp;H20, so it selects all fingers and all slaps. RolledPlusSlaps2Thumbs (&amp;H50)
	''' contains &amp;H10 and &amp;H40, so it also selects both. PlainFinger (&amp;H03) matches
	''' neither.
	''' </summary>
	Private Sub SelectAllFingers(targetScenario As Scenario)
		If IsOneOfFlagsSet(targetScenario, Scenario.AllPlainFingers, Scenario.AllRolledFingers) Then
			fSelector.SelectAllFingers(True)
		End If
		If IsOneOfFlagsSet(targetScenario, Scenario.Slaps, Scenario.Slaps2Thumbs) Then
			fSelector.SelectAllSlaps(True)
		End If
	End Sub

	''' <summary>
	''' True only when every given flag is fully present in value, so a call with no flags returns
	''' True.
	''' </summary>
	Private Function IsFlagsSet(value As Scenario, ParamArray flags As Scenario()) As Boolean
		For Each flag In flags
			If (value And flag) <> flag Then
				Return False
			End If
		Next flag
		Return True
	End Function

	''' <summary>
	''' True when at least one given flag is fully present in value, so a call with no flags returns
	''' False.
	''' </summary>
	Private Function IsOneOfFlagsSet(value As Scenario, ParamArray flags As Scenario()) As Boolean
		For Each flag In flags
			If (value And flag) = flag Then
				Return True
			End If
		Next flag
		Return False
	End Function

	#End Region

	#Region "Zoom and stepping through fingers"

	Private Sub zoomSlider_ZoomValueChanged(sender As Object, e As ZoomEventArgs) Handles zoomSlider.ZoomValueChanged
		If _nfView IsNot Nothing Then
			_nfView.Zoom = e.ZoomValue
		End If
	End Sub

	''' <summary>
	''' In file mode it steps to the next non-amputated finger, and past the end it stays on the
	''' last finger. In scanner mode it only moves the cursor and cancels the running capture, so
	''' the worker restarts on the new finger.
	''' </summary>
	Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
		If _fromFile Then
			If Not _unscanned.MoveToNextFinger() Then
				_unscanned.MoveToLastFinger()
			End If
			SetImpressionsList(IsFingerRolled(_unscanned.Current))
			ViewRecord(_unscanned.Current.Record)
		Else
			_unscanned.MoveToNextFinger()
			CancelImageCapture()
		End If
	End Sub

	''' <summary>
	''' Steps back to the previous non-amputated finger. At the first finger nothing changes. In
	''' scanner mode the running capture is cancelled so the worker picks up the new current finger.
	''' </summary>
	Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
		If _unscanned.MoveToPrevFinger() Then
			If _fromFile Then
				ViewRecord(_unscanned.Current.Record)
				SetImpressionsList(IsFingerRolled(_unscanned.Current))
			Else
				CancelImageCapture()
			End If
		End If
	End Sub

	#End Region

	#Region "Context menu handling"

	''' <summary>
	''' Toggles the amputated state of the clicked finger, or of the inner finger when the click hit
	''' one inside a slap. Un-amputating re-applies the scenario's preselection. In file mode the
	''' first finger is highlighted again, because ScanList skips amputated fingers.
	''' </summary>
	Private Sub amputatedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles amputatedToolStripMenuItem.Click
		Dim menuEvent As FingerEvent = TryCast(myContextMenuStrip.Tag, FingerEvent)
		If menuEvent.InnerFinger Is Nothing Then
			Dim f As Finger = menuEvent.Finger
			f.Amputated = Not f.Amputated
			If Not f.Amputated Then
				SelectAllFingers(_currentScenario)
			End If
			If _fromFile Then
				HighlightFirstFinger()
			End If
		Else
			menuEvent.InnerFinger.Amputated = Not menuEvent.InnerFinger.Amputated
			SelectAllFingers(_currentScenario)
		End If
	End Sub

	''' <summary>
	''' Sets the menu's first item to reflect the amputated state of the finger or inner finger
	''' under the mouse, then shows the menu at the click point.
	''' </summary>
	Private Sub ShowContextMenu(currentFinger As Finger, e As FingerEvent)
		Dim amputated As ToolStripMenuItem = TryCast(myContextMenuStrip.Items(0), ToolStripMenuItem)
		If e.InnerFinger Is Nothing Then
			amputated.Checked = currentFinger.Amputated
			myContextMenuStrip.Show(fSelector, e.MouseEventArgs.Location)
		Else
			amputated.Checked = e.InnerFinger.Amputated
			myContextMenuStrip.Show(fSelector, e.MouseEventArgs.Location)
		End If
		' The event is kept in the menu's Tag so that amputatedToolStripMenuItem_Click knows which
		' finger the menu was opened for.
		myContextMenuStrip.Tag = e
	End Sub

	#End Region

	#Region "Mouse events handling"

	''' <summary>
	''' In the Slaps and Slaps2Thumbs scenarios only slap entries can be picked, and in the combined
	''' scenarios both slaps and Fingers entries can be. Otherwise only entries of the Fingers group
	''' can be picked. In every case, amputated fingers are refused.
	''' </summary>
	Private Function FingerCanBeSelected(currentFinger As Finger) As Boolean
		If IsOneOfFlagsSet(_currentScenario, Scenario.Slaps, Scenario.Slaps2Thumbs) AndAlso currentFinger.Owner Is fSelector.Slaps Then
		ElseIf _currentScenario = Scenario.Slaps OrElse _currentScenario = Scenario.Slaps2Thumbs OrElse currentFinger.Owner IsNot fSelector.Fingers Then
			Return False
		End If
		If Not currentFinger.Amputated Then
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' A left click while capturing redirects the capture to that finger. In file mode a left click
	''' makes it the current finger and shows its record. Right clicks, and all clicks when neither
	''' capturing nor loading from files, open the amputated menu.
	''' </summary>
	Private Sub fSelector_FingerClick(sender As Object, e As FingerEvent) Handles fSelector.PositionMouseClick
		Dim currentFinger = e.Finger
		Dim mouseEvent = e.MouseEventArgs
		If _isCapturing Then
			If mouseEvent.Button = MouseButtons.Left Then
				If Not FingerCanBeSelected(currentFinger) Then
					Return
				End If

				' Clicking the finger already being captured does nothing. Another finger moves
				' the cursor and cancels the device capture, which makes bwCapture_DoWork restart
				' on it.
				If currentFinger IsNot _unscanned.Current Then
					_unscanned.MoveToFinger(currentFinger)
					CancelImageCapture()
				End If
			End If
		ElseIf _fromFile Then
			If e.MouseEventArgs.Button = MouseButtons.Left Then
				If Not FingerCanBeSelected(currentFinger) Then
					Return
				End If
				' The enrolled-list selection is cleared so the selector's record view is not
				' replaced. _mouseHighlight is reset so the coming mouse-leave keeps the highlight
				' of the newly current finger.
				enrolledFingers.SelectedIndex = -1
				_mouseHighlight = False
				_unscanned.MoveToFinger(currentFinger)
				ViewRecord(currentFinger.Record)
				SetImpressionsList(IsFingerRolled(currentFinger))
			Else
				ShowContextMenu(currentFinger, e)
			End If
		Else
			ShowContextMenu(currentFinger, e)
		End If
	End Sub

	''' <summary>
	''' Removes a highlight only when FingerMouseEnter added it. In file mode the current finger's
	''' highlight is restored afterwards, since leaving it may have cleared it.
	''' </summary>
	Private Sub fSelector_FingerMouseLeave(sender As Object, e As FingerEvent) Handles fSelector.PositionMouseExit
		If Not _isCapturing Then
			Dim currentFinger = e.Finger
			If _mouseHighlight Then
				currentFinger.Highlight = False
				_mouseHighlight = False
			End If
		End If
		If _fromFile AndAlso _unscanned.Current IsNot Nothing Then
			_unscanned.Current.Highlight = True
		End If
	End Sub

	''' <summary>
	''' Outside capturing, highlights a finger under the mouse and records in _mouseHighlight that
	''' the highlight came from hovering. An already highlighted finger keeps _mouseHighlight
	''' unchanged.
	''' </summary>
	Private Sub fSelector_FingerMouseEnter(sender As Object, e As FingerEvent) Handles fSelector.PositionMouseEnter
		If Not _isCapturing Then
			Dim currentFinger = e.Finger
			If Not currentFinger.Highlight Then
				_mouseHighlight = Not currentFinger.Highlight
				currentFinger.Highlight = True
			End If
		End If
	End Sub

	#End Region

	#Region "Wrap/Unwrap functions for using Enums in ComboBoxes. Selected item handling"

	''' <summary>
	''' From a worker thread it posts itself to the UI thread and blocks on EndInvoke until the UI
	''' thread returns the selection. With no selection it returns Unknown.
	''' </summary>
	Private Function GetSelectedImpression() As NFImpressionType
		If cbImpression.InvokeRequired Then
			Dim getImpression As GetSelectedImpressionDel = AddressOf GetSelectedImpression
			Dim res = cbImpression.BeginInvoke(getImpression)
			Return CType(cbImpression.EndInvoke(res), NFImpressionType)
		Else
			Dim impression As NFImpressionType = NFImpressionType.Unknown
			If cbImpression.SelectedItem IsNot Nothing Then
				impression = CType(cbImpression.SelectedItem, Wrapper(Of NFImpressionType)).Value
			End If
			Return impression
		End If
	End Function

	''' <summary>
	''' Refills cbImpression for a plain or rolled finger. From files, it lists every non-palm
	''' impression of that kind, and keeps the current choice if it is the same kind or otherwise
	''' defaults to NonliveScanPlain or NonliveScanRolled. With a scanner, it offers the single type
	''' GetImpressionType finds.
	''' </summary>
	Private Sub SetImpressionsList(roll As Boolean)
		If cbImpression.InvokeRequired Then
			Dim setImpressions As SetImpressionsListDel = AddressOf SetImpressionsList
			cbImpression.BeginInvoke(setImpressions, New Object() {roll})
		Else
			If _fromFile Then
				Dim currentImpression = TryCast(cbImpression.SelectedItem, Wrapper(Of NFImpressionType))
				Dim selectedImpression As Wrapper(Of NFImpressionType)
				If currentImpression Is Nothing OrElse NBiometricTypes.IsImpressionTypeRolled(currentImpression.Value) <> roll Then
					selectedImpression = CType(IIf(roll, Tools.WrapNFImpressionType(NFImpressionType.NonliveScanRolled), Tools.WrapNFImpressionType(NFImpressionType.NonliveScanPlain)), Wrapper(Of NFImpressionType))
				Else
					selectedImpression = currentImpression
				End If
				cbImpression.Items.Clear()
				For Each impression As NFImpressionType In [Enum].GetValues(GetType(NFImpressionType))
					If (Not NBiometricTypes.IsImpressionTypePalm(impression) AndAlso NBiometricTypes.IsImpressionTypeRolled(impression) = roll) Then
						cbImpression.Items.Add(Tools.WrapNFImpressionType(impression))
					End If
				Next impression
				' If the chosen wrapper is not among the rebuilt items, NonliveScanRolled is
				' selected as the fallback.
				If cbImpression.Items.Contains(selectedImpression) Then
					cbImpression.SelectedItem = selectedImpression
				Else
					cbImpression.SelectedItem = Tools.WrapNFImpressionType(NFImpressionType.NonliveScanRolled)
				End If
			Else
				cbImpression.Items.Clear()
				Dim type As Wrapper(Of NFImpressionType) = Tools.WrapNFImpressionType(GetImpressionType(_selectedDevice, roll))
				cbImpression.Items.Add(type)
				cbImpression.SelectedItem = type
			End If
			' The checkbox follows the list kind, so that it always shows whether the current
			' finger is treated as rolled.
			chbRolled.Checked = roll
		End If
	End Sub

	#End Region

	#Region "Capture mode handlers"

	''' <summary>
	''' Entering scanner mode rebuilds the scenario list for the selected scanner. It keeps a
	''' supported scenario, defaults None to AllPlainFingers, or keeps an unsupported one visible
	''' with capturing blocked. With no scanner selected it shows a tooltip and disables options.
	''' Leaving scanner mode deactivates the scanner tooltips.
	''' </summary>
	Private Sub rbScanner_CheckedChanged(sender As Object, e As EventArgs) Handles rbScanner.CheckedChanged
		If rbScanner.Checked Then
			Dim hasScanner = _selectedDevice IsNot Nothing
			toolTipScanner.Active = True
			toolTipScenario.Active = True
			flpMain.Enabled = hasScanner

			cbScanners.Enabled = True
			If Not hasScanner Then
				_unpluged = True
				' The tooltip is shown only once the page has a window handle, because this can
				' run before the page is displayed.
				If IsHandleCreated Then toolTipScanner.Show("No scanner was selected. Please select scanner or other source type", Me, cbScanners.Left, cbScanners.Top - 35)
				gbOptions.Enabled = False
				btnCapture.Enabled = False
			Else
				gbOptions.Enabled = True
				RemoveHandler cbScenario.SelectedIndexChanged, AddressOf cbScenario_SelectedIndexChanged
				cbScenario.Items.Clear()
				SetSupportedScannerScenarios()
				AddHandler cbScenario.SelectedIndexChanged, AddressOf cbScenario_SelectedIndexChanged
				Dim selectedIndex = cbScenario.Items.IndexOf(_currentScenario)
				If selectedIndex <> -1 Then
					cbScenario.SelectedItem = _currentScenario
					_modeUnavailable = False
					_unpluged = False
				ElseIf _currentScenario = Scenario.None Then
					cbScenario.SelectedItem = Scenario.AllPlainFingers
				Else
					cbScenario.Items.Add(_currentScenario)
					cbScenario.SelectedItem = _currentScenario
					toolTipScenario.Show("Selected scanner doesn't support this scenario. Please select other source or scenario", cbScenario, 0, cbScenario.Height)
					btnCapture.Enabled = False
					_modeUnavailable = True
				End If
			End If
		Else
			cbScanners.Enabled = False
			toolTipScanner.Active = False
			toolTipScenario.Active = False
		End If
	End Sub

	''' <summary>
	''' File mode offers every scenario regardless of scanner ability, and the slap-based ones only
	''' with the segmentation license. It swaps the capture button for the load button. Leaving file
	''' mode restores the capture controls and drops the highlights.
	''' </summary>
	Private Sub rbFiles_CheckedChanged(sender As Object, e As EventArgs) Handles rbFiles.CheckedChanged
		_fromFile = rbFiles.Checked
		If _fromFile Then
			btnCapture.Visible = False
			btnLoadImage.Visible = True
			flpMain.Enabled = True
			gbOptions.Enabled = True
			cbImpression.Enabled = True
			skipPanel.Enabled = True
			RemoveHandler cbScenario.SelectedIndexChanged, AddressOf cbScenario_SelectedIndexChanged
			cbScenario.Items.Clear()

			cbScenario.Items.Add(Scenario.PlainFinger)
			cbScenario.Items.Add(Scenario.RolledFinger)
			cbScenario.Items.Add(Scenario.AllPlainFingers)
			cbScenario.Items.Add(Scenario.AllRolledFingers)
			If _isFingerSegmentationActivated Then
				cbScenario.Items.Add(Scenario.Slaps)
				cbScenario.Items.Add(Scenario.Slaps2Thumbs)
				cbScenario.Items.Add(Scenario.RolledPlusSlaps)
				cbScenario.Items.Add(Scenario.RolledPlusSlaps2Thumbs)
			End If
			AddHandler cbScenario.SelectedIndexChanged, AddressOf cbScenario_SelectedIndexChanged
			' Assigned with the handler attached, so cbScenario_SelectedIndexChanged runs and sets
			' up fSelector before the first finger is highlighted.
			cbScenario.SelectedItem = IIf(_currentScenario = Scenario.None, Scenario.AllPlainFingers, _currentScenario)
			HighlightFirstFinger()
		Else
			skipPanel.Enabled = False
			cbImpression.Enabled = True
			btnCapture.Visible = True
			cbImpression.Enabled = False
			btnLoadImage.Visible = False
			fSelector.ClearHighlights()
		End If
	End Sub

	''' <summary>
	''' The ten-print source always uses RolledPlusSlaps, set directly with the handler detached so
	''' that fSelector is left alone. It hides the selector and skip panel because TenPrintCardForm
	''' collects the fingers itself.
	''' </summary>
	Private Sub rbTenPrint_CheckedChanged(sender As Object, e As EventArgs) Handles rbTenPrint.CheckedChanged
		If rbTenPrint.Checked Then
			gbOptions.Enabled = False
			btnCapture.Enabled = True
			RemoveHandler cbScenario.SelectedIndexChanged, AddressOf cbScenario_SelectedIndexChanged
			cbScenario.Items.Clear()
			cbScenario.Items.Add(Scenario.RolledPlusSlaps)
			cbScenario.SelectedItem = Scenario.RolledPlusSlaps
			skipPanel.Visible = False
			fSelector.Visible = False
			_currentScenario = Scenario.RolledPlusSlaps
			flpMain.Enabled = True
			AddHandler cbScenario.SelectedIndexChanged, AddressOf cbScenario_SelectedIndexChanged
		Else
			gbOptions.Enabled = True
			fSelector.Visible = True
		End If
		AdjustListSize()
	End Sub

	#End Region

	#Region "Fingers and Enrolled fingers list handling"

	''' <summary>
	''' Shows the enrolled record that was picked and applies the current zoom to the new view. This
	''' is ignored while capturing, when the panel shows the live preview.
	''' </summary>
	Private Sub fingerList_SelectedRecordChanged(sender As Object, e As EventArgs) Handles enrolledFingers.SelectedRecordChanged
		If Not _isCapturing Then
			ViewRecord(enrolledFingers.Selected)
			zoomSlider.Enabled = (_nfView IsNot Nothing)
			If _nfView IsNot Nothing Then
				_nfView.Zoom = zoomSlider.ZoomValue
			End If
		End If
	End Sub

	#End Region

	#Region "Form resizing controls"

	Private Sub flpMain_SizeChanged(sender As Object, e As EventArgs) Handles flpMain.SizeChanged
		AdjustListSize()
	End Sub

	''' <summary>
	''' Stretches the enrolled list down to flpMain's bottom edge, 4 pixels short. A 500-pixel panel
	''' with the list at Y=120 gives a height of 376. AutoScroll is off during the resize so the
	''' scroll position cannot shift the list's location.
	''' </summary>
	Private Sub AdjustListSize()
		flpMain.AutoScroll = False
		Dim height = flpMain.Size.Height - enrolledFingers.Location.Y - 4
		enrolledFingers.Size = New System.Drawing.Size(enrolledFingers.Size.Width, height)
		flpMain.AutoScroll = True
	End Sub

	#End Region

	#Region "View original image"

	Private Sub cbOriginal_CheckedChanged(sender As Object, e As EventArgs) Handles cbOriginal.CheckedChanged
		If _nfView IsNot Nothing Then
			CType(_nfView, NFingerView).ShownImage = CType(IIf(cbOriginal.Checked, ShownImage.Original, ShownImage.Result), ShownImage)
		End If
	End Sub

	#End Region

	#Region "Save Image"

	''' <summary>
	''' Saves the selected enrolled record's image, either the original or the processed one to
	''' match the view. With no selection it saves the current preview frame. The record's ToString
	''' becomes the suggested file name, and save errors are shown rather than thrown.
	''' </summary>
	Private Sub btnSaveImage_Click(sender As Object, e As EventArgs) Handles btnSaveImage.Click
		Dim image As NImage = Nothing
		Dim record = enrolledFingers.Selected
		Dim fileName As String = String.Empty
		If record IsNot Nothing Then
			fileName = record.ToString()
			If _nfView Is Nothing OrElse CType(_nfView, NFingerView).ShownImage = ShownImage.Original Then
				image = record.OriginalImage
			Else
				image = record.Image
			End If
		Else
			' Locked on pbImage because scanner_Preview disposes and replaces this bitmap under
			' the same lock.
			SyncLock pbImage
				If pbImage.Image IsNot Nothing Then
					image = NImage.FromBitmap(CType(pbImage.Image, Bitmap))
				End If
			End SyncLock
		End If
		If image Is Nothing Then
			Return
		End If
		If fileName <> String.Empty Then
			saveFileDialog.FileName = fileName
		End If
		If saveFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			Try
				image.Save(saveFileDialog.FileName)
			Catch ex As Exception
				Utilities.ShowError(ex)
			End Try
		End If
	End Sub

	#End Region

	#Region "Extraction functions"

	''' <summary>
	''' Finds the finger segments in a multi-finger image, telling the segmenter which positions are
	''' missing. It fails as soon as any segment does not have status Ok, then cuts one image per
	''' segment. Clones of the cut images become the per-finger "original" images.
	''' </summary>
	Private Sub SegmentateImage(context As ExtractTaskContext)
		Dim segments As NFSegment() = Nothing
		Dim images As NGrayscaleImage() = Nothing
		Try
			segments = NFSegmenter.Locate(context.Image, context.Position, context.MissingPositions)
		Catch ex As Exception
			Throw New SampleException(String.Format("Failed to locate segments.", ex))
		End Try
		' One badly located finger rejects the whole slap, and the message names its position as a
		' number.
		For Each segment In segments
			If segment.Status <> NBiometricStatus.Ok Then
				Throw New SampleException("Failed to locate finger: " & (CInt(segment.Position)))
			End If
		Next segment
		Try
			images = NFSegmenter.CutMultiple(context.Image, segments)
		Catch ex As Exception
			Throw New SampleException("Failed to cut images from segmentated image!", ex)
		End Try
		context.Segments = segments
		context.SegmentedImages = images
		Dim origImages As List(Of NImage) = New List(Of NImage)()
		For i As Integer = 0 To segments.Length - 1
			origImages.Add(CType(images(i).Clone(), NImage))
		Next i
		context.SegmentedOriginalImages = origImages.ToArray()
	End Sub

	''' <summary>
	''' Extracts a template and turns every status except TemplateCreated into a SampleException.
	''' The two most common failures, too few minutiae and a failed quality check, name the Settings
	''' entry to adjust.
	''' </summary>
	Private Function Extract(position As NFPosition, impression As NFImpressionType, image As NGrayscaleImage) As NFRecord
		Dim status As NfeExtractionStatus
		Dim res As NFRecord = _extractor.Extract(image, position, impression, status)
		If status <> NfeExtractionStatus.TemplateCreated Then
			If status = NfeExtractionStatus.TooFewMinutiae Then
				Throw New SampleException("Template extraction failed. Reason - too few minutiae." & vbLf & "Please use fingerprint image with better quality or change minimal minutia count in Settings->Extraction->Fingerprints->Minimal minutia count")
			ElseIf status = NfeExtractionStatus.QualityCheckFailed Then
				Throw New SampleException("Template extraction failed. Reason - quality check failed." & vbLf & "Please use fingerprint image with better quality or adjust quality threshold in Settings->Extraction->Fingerprints->Quality threshold")
			Else
				Throw New SampleException(String.Format("Template extraction failed: {0}", status))
			End If
		End If
		Return res
	End Function

	''' <summary>
	''' Runs on a LongTaskForm worker. A single-finger position gives one template from the whole
	''' image. Any other position is segmented first, and each segment is extracted at its own
	''' position, so a right four-finger slap yields four records. A failure inside the loop is
	''' rethrown, naming the segment position.
	''' </summary>
	Private Sub ExtractDoWork(sender As Object, e As DoWorkEventArgs)
		Dim context = CType(e.Argument, ExtractTaskContext)
		Dim position As NFPosition = context.Position
		Dim image As NGrayscaleImage = context.Image
		Dim impression As NFImpressionType = context.Impression
		' A clone of the unsegmented input is kept as the record's original image.
		context.OriginalImage = TryCast(image.Clone(), NImage)
		If NBiometricTypes.IsPositionSingleFinger(position) Then
			Dim res As NFRecord = Extract(position, impression, image)
			context.Records = New NFRecord() {res}
			e.Result = context
		Else
			SegmentateImage(context)
			Dim recs(context.Segments.Length - 1) As NFRecord
			' Declared outside the Try so that the Catch can report which segment failed.
			Dim i As Integer = 0
			Try
				For i = 0 To context.Segments.Length - 1
					recs(i) = Extract(context.Segments(i).Position, impression, context.SegmentedImages(i))
				Next i
				context.Records = recs
			Catch ex As Exception
				Throw New SampleException(String.Format("Finger[{0}]: {1}", context.Segments(i).Position, ex.Message))
			End Try
		End If
	End Sub

	#End Region

	#Region "Capturing"

	''' <summary>
	''' Locks the source and options groups, switches to the preview panel, and attaches the preview
	''' handler. It also turns off the selector's default hover behaviour and disables the enrolled
	''' list, so that clicks steer capturing instead of changing views.
	''' </summary>
	Private Sub PrepareForCapturing()
		btnCapture.Text = "Stop capturing"
		gbSource.Enabled = False
		gbOptions.Enabled = False
		skipPanel.Enabled = True
		_isCapturing = True
		fSelector.ClearHighlights()
		fSelector.DefaultMouseEnterLeave = False
		ClearViews()
		SetPreviewMode()
		AddHandler _selectedDevice.Preview, AddressOf scanner_Preview
		enrolledFingers.SelectedIndex = -1
		enrolledFingers.Enabled = False
	End Sub

	''' <summary>
	''' Runs when either worker ends, on the UI thread. It undoes PrepareForCapturing, moves the
	''' selector's enrolled records into enrolledFingers, empties the selector, re-applies the
	''' scenario preselection, and selects the last enrolled record.
	''' </summary>
	Private Sub FinishCapturing()
		If btnCapture.InvokeRequired Then
			Dim finishCapturing_ As MethodInvoker = AddressOf FinishCapturing
			btnCapture.BeginInvoke(finishCapturing_)
		Else
			skipPanel.Enabled = False
			btnCapture.Text = "Start capturing"
			gbSource.Enabled = True
			gbOptions.Enabled = True
			_isCapturing = False
			fSelector.ClearHighlights()
			If _selectedDevice IsNot Nothing Then
				RemoveHandler _selectedDevice.Preview, AddressOf scanner_Preview
			End If
			ClearViews()
			labelFinger4.Text = String.Empty
			labelFinger3.Text = labelFinger4.Text
			labelFinger2.Text = labelFinger3.Text
			labelFinger1.Text = labelFinger2.Text
			labelStatus.Text = labelFinger1.Text
			btnSaveImage.Enabled = False
			enrolledFingers.AddFingerRecordRange(fSelector.EnrolledFingerRecords)
			fSelector.ClearRecords()
			fSelector.DefaultMouseEnterLeave = True
			SelectAllFingers(_currentScenario)
			enrolledFingers.Enabled = True
			enrolledFingers.SelectedIndex = enrolledFingers.RecordCount - 1
		End If
	End Sub

	''' <summary>
	''' Requests cancellation, then aborts the device capture the worker is blocked in, so it can
	''' notice the request. DoEvents keeps UI messages flowing while waiting, so calls the worker
	''' posts to the UI thread, and its completion handler, can still run.
	''' </summary>
	Private Sub CancelCapture()
		If _activeWorker.IsBusy Then
			_activeWorker.CancelAsync()
			CancelImageCapture()
			While _activeWorker.IsBusy
				Application.DoEvents()
			End While
		End If
	End Sub

	''' <summary>
	''' Ends the scanner's capture in progress. The worker gets a Canceled status and goes on with
	''' the finger that is now current, or stops when cancellation is pending.
	''' </summary>
	Private Sub CancelImageCapture()
		_selectedDevice.Cancel()
	End Sub

	''' <summary>
	''' With ten-print cards it adds a FingerRecord for each result of the modal form. Otherwise,
	''' the first click starts a capture and the second cancels it. Single unknown-finger scenarios
	''' use bwCaptureUnknown. The other scenarios use bwCapture, starting from a fresh ScanList
	''' placed on the first non-amputated finger.
	''' </summary>
	Private Sub btnCapture_Click(sender As Object, e As EventArgs) Handles btnCapture.Click
		If rbTenPrint.Checked Then
			Dim capTenPrintCards = New TenPrintCardForm()
			If capTenPrintCards.ShowDialog(Me) = DialogResult.OK Then
				For Each capTenPrintCard In capTenPrintCards.Results
					enrolledFingers.AddFingerRecord(New FingerRecord(capTenPrintCard.rec, capTenPrintCard.originalImg, capTenPrintCard.img))
				Next capTenPrintCard
			End If
		Else
			If Not _isCapturing Then
				If _currentScenario = Scenario.PlainFinger OrElse _currentScenario = Scenario.RolledFinger Then
					_activeWorker = bwCaptureUnknown
				Else
					_activeWorker = bwCapture
					_unscanned = New ScanList(fSelector)
					_unscanned.MoveToNextFinger()
				End If
				PrepareForCapturing()
				_activeWorker.RunWorkerAsync()
			Else
				CancelCapture()
			End If
		End If
	End Sub

	''' <summary>
	''' Loads one image file for the current finger, or for an unknown finger in PlainFinger and
	''' RolledFinger scenarios. The image is extracted through LongTaskForm and checked for
	''' duplicates, then added to the enrolled list and selected. All errors are shown as a message,
	''' and nothing is added.
	''' </summary>
	Private Sub btnLoadImage_Click(sender As Object, e As EventArgs) Handles btnLoadImage.Click
		Dim currentFinger As Finger = Nothing
		If _unscanned IsNot Nothing Then
			currentFinger = _unscanned.Current
		End If
		' Positional scenarios need a current finger to know the position, so without one nothing
		' is loaded.
		If currentFinger Is Nothing AndAlso (Not IsFlagsSet(_currentScenario, Scenario.UnknownFingers)) Then
			Return
		End If
		If openFileDialog.ShowDialog() = DialogResult.OK Then
			Try
				enrolledFingers.SelectedIndex = -1
				Dim img = NImage.FromFile(openFileDialog.FileName)
				Dim grayscale = Utilities.ConvertImage(img)
				SetPreviewMode()
				pbImage.Image = img.ToBitmap()

				Dim context = New ExtractTaskContext With {
					.Image = grayscale,
					.Impression = GetSelectedImpression()
				}
				If Not IsFlagsSet(_currentScenario, Scenario.UnknownFingers) Then
					context.Position = currentFinger.Position
					context.MissingPositions = currentFinger.MissingPositions
					' RunLongTask returns the worker's completion arguments. A stored error is
					' rethrown so that the Catch below reports it.
					Dim extraction As RunWorkerCompletedEventArgs = LongTaskForm.RunLongTask("Extracting", AddressOf ExtractDoWork, context)
					If extraction.Error IsNot Nothing Then Throw extraction.Error
					Dim rec As FingerRecord = SetRecordFromContext(context)
					' Declining the duplicate prompt leaves the enrolled list unchanged.
					If IsDuplicate(rec, enrolledFingers) AndAlso Not Utilities.ShowQuestion("Template already contains this finger, use it anyway?") Then
						Return
					End If
					enrolledFingers.AddFingerRecord(rec)
				Else
					context.Position = NFPosition.Unknown
					Dim extraction As RunWorkerCompletedEventArgs = LongTaskForm.RunLongTask("Extracting", AddressOf ExtractDoWork, context)
					If extraction.Error IsNot Nothing Then Throw extraction.Error
					' Built directly from the first record, so the whole loaded file becomes the
					' original image.
					Dim rec As FingerRecord = New FingerRecord(context.Records(0), img, context.Image)

					If IsDuplicate(rec, enrolledFingers) AndAlso Not Utilities.ShowQuestion("Template already contains this finger, use it anyway?") Then
						Return
					End If
					enrolledFingers.AddFingerRecord(rec)
				End If
				enrolledFingers.SelectedIndex = enrolledFingers.RecordCount - 1
			Catch ex As Exception
				Utilities.ShowError(ex.Message)
			End Try
		End If
	End Sub

	''' <summary>
	''' Shows a non-Ok capture status for 2.5 seconds near the bottom of the preview. Canceled is
	''' ignored because cancelling is how the page switches fingers or stops.
	''' </summary>
	Private Sub ShowStatusTooltip(status As NBiometricStatus)
		If status = NBiometricStatus.Canceled Then
			Return
		End If
		If pbImage.InvokeRequired Then
			Dim showStatusToolTip_ As ShowStatusToolTipDel = AddressOf ShowStatusTooltip
			pbImage.BeginInvoke(showStatusToolTip_, New Object() {status})
			Return
		End If
		toolTipCapturing.Show(status.ToString(), pbImage, 0, pbImage.Size.Height - 70, 2500)
	End Sub

	''' <summary>
	''' Repeats capturing at an unknown position until one fingerprint is enrolled or cancellation
	''' is requested. Non-Ok statuses, extraction errors and a declined duplicate all retry. A
	''' device exception ends the loop.
	''' </summary>
	Private Sub bwCaptureUnknown_DoWork(sender As Object, e As DoWorkEventArgs) Handles bwCaptureUnknown.DoWork
		Dim unknownPosition As NFPosition = NFPosition.Unknown
		Dim impression = GetImpressionType(_selectedDevice, chbRolled.Checked)
		Dim image As NGrayscaleImage = Nothing
		Dim scannedImage As NImage = Nothing
		Do While Not bwCaptureUnknown.CancellationPending
			image = Nothing
			Dim status As NBiometricStatus
			Try
				scannedImage = _selectedDevice.Capture(impression, unknownPosition, Nothing, True, -1, status)
				If status = NBiometricStatus.Ok Then
					image = Utilities.ConvertImage(scannedImage)
					scannedImage.Dispose()
				Else
					Me.ShowStatusTooltip(status)
					Continue Do
				End If
			Catch ex As Exception
				Utilities.ShowError(ex.Message)
				Exit Do
			End Try
			If image Is Nothing Then
				Exit Do
			End If

			' A clone goes to extraction, so the unconverted image can still serve as the record's
			' original.
			Dim context = New ExtractTaskContext With {
				.Image = CType(image.Clone(), NGrayscaleImage),
				.Position = NFPosition.Unknown,
				.Impression = impression
			}
			Try
				Dim extraction As RunWorkerCompletedEventArgs = LongTaskForm.RunLongTask("Extracting", AddressOf ExtractDoWork, context, Me)
				If extraction.Error IsNot Nothing Then Throw extraction.Error
				Dim rec = New FingerRecord(context.Records(0), image, context.Image)
				If IsDuplicate(rec, enrolledFingers) AndAlso Not Utilities.ShowQuestion("Template already contains this finger, use it anyway?") Then
					Continue Do
				End If
				enrolledFingers.AddFingerRecord(rec)
			Catch ex As Exception
				Utilities.ShowError(ex.Message)
				Continue Do
			End Try
			' Reached only after a record was added, so one capture run enrolls at most one
			' unknown finger.
			Exit Do
		Loop
	End Sub

	''' <summary>
	''' Walks the ScanList, capturing each current finger with its rolled or plain impression and
	''' its missing positions. After a kept record the cursor moves to the next selected, not yet
	''' enrolled finger. The loop ends when the cursor runs past the last finger or cancellation is
	''' requested, and the device sequence is always closed.
	''' </summary>
	Private Sub bwCapture_DoWork(sender As Object, e As DoWorkEventArgs) Handles bwCapture.DoWork
		Dim image As NGrayscaleImage = Nothing
		Dim scannedImage As NImage = Nothing
		Dim currentFinger As Finger
		Dim impression As NFImpressionType
		Try
			_selectedDevice.StartSequence()
			While _unscanned.Current IsNot Nothing AndAlso Not bwCapture.CancellationPending
				image = Nothing

				currentFinger = _unscanned.Current
				Dim rolled As Boolean = IsFingerRolled(currentFinger)
				' Posted to the UI thread without waiting, so the impression list may update
				' slightly after capturing begins.
				SetImpressionsList(rolled)
				impression = GetImpressionType(_selectedDevice, rolled)
				Dim status As NBiometricStatus
				Try
					currentFinger.Highlight = True
					scannedImage = _selectedDevice.Capture(impression, currentFinger.Position, currentFinger.MissingPositions, True, -1, status)
					If status = NBiometricStatus.Ok Then
						image = Utilities.ConvertImage(scannedImage)
						scannedImage.Dispose()
					End If
					' A failed or cancelled capture keeps the cursor in place. If
					' CancelImageCapture moved it to another finger, the next pass captures that
					' finger.
					If image Is Nothing Then
						ShowStatusTooltip(status)
						fSelector.ClearHighlights()
						Continue While
					End If
				Catch ex As Exception
					Utilities.ShowError("Image capturing failed: {0}", ex.Message)
					e.Cancel = True
					Exit While
				End Try


				Dim context = New ExtractTaskContext With {
					.Image = image,
					.Position = currentFinger.Position,
					.MissingPositions = currentFinger.MissingPositions,
					.Impression = impression
				}
				Try
					Dim extraction As RunWorkerCompletedEventArgs = LongTaskForm.RunLongTask("Extracting", AddressOf ExtractDoWork, context, Me)
					If extraction.Error IsNot Nothing Then Throw extraction.Error
					' The record is set on the finger first so that the duplicate check can
					' compare it with the enrolled list. It is cleared again if the user rejects
					' it, and the same finger is then captured again.
					currentFinger.Record = SetRecordFromContext(context)
					If Not ShowDuplicateWarnings(currentFinger, context) Then
						currentFinger.Record = Nothing
						Continue While
					End If
					fSelector.ClearHighlights()
					_unscanned.MoveToNextSelectedNotEnrolled()
				Catch ex As Exception
					Utilities.ShowError(ex.Message)
				End Try

			End While
		Finally
			If _selectedDevice IsNot Nothing Then
				_selectedDevice.EndSequence()
			End If
		End Try
	End Sub

	Private Sub bwCapture_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bwCaptureUnknown.RunWorkerCompleted, bwCapture.RunWorkerCompleted
		FinishCapturing()
	End Sub

	''' <summary>
	''' Builds one FingerRecord from the first template when no segmentation happened. Otherwise it
	''' builds a SegmentedFingerRecord holding the whole slap plus one child per extracted finger,
	''' each child using the matching cut image.
	''' </summary>
	Private Function SetRecordFromContext(context As ExtractTaskContext) As FingerRecord
		If context.Segments Is Nothing Then
			Return New FingerRecord(context.Records(0), context.OriginalImage, context.Image)
		Else
			Dim children = New FingerRecord(context.Records.Length - 1) {}
			For i As Integer = 0 To context.Records.Length - 1
				children(i) = New FingerRecord(context.Records(i), context.SegmentedOriginalImages(i), context.SegmentedImages(i))
			Next i
			Return New SegmentedFingerRecord(context.Position, _
			context.OriginalImage, context.Image, children, context.Segments)
		End If
	End Function

	''' <summary>
	''' Shows each preview frame and the per-object statuses. The previous bitmap is disposed under
	''' the lock shared with btnSaveImage. Labels 2 to 4 are blanked first, label 2 is filled for
	''' two or more objects, and labels 3 and 4 only when exactly four objects are reported.
	''' </summary>
	Private Sub scanner_Preview(sender As Object, e As NFScannerPreviewEventArgs)
		If pbImage.InvokeRequired Then
			Dim preview_ As New ScannerPreview(AddressOf scanner_Preview)
			pbImage.BeginInvoke(preview_, New Object() {sender, e})
		Else
			If e.Image IsNot Nothing Then
				SyncLock pbImage
					If pbImage.Image IsNot Nothing Then
						pbImage.Image.Dispose()
					End If
					pbImage.Image = e.Image.ToBitmap()
				End SyncLock
			End If
			labelStatus.Text = String.Format("Status: {0}", e.Status)
			labelFinger4.Text = String.Empty
			labelFinger3.Text = labelFinger4.Text
			labelFinger2.Text = labelFinger3.Text
			Dim objects = e.Objects
			labelFinger1.Text = String.Format("{0}: {1}", objects(0).Position, CType(objects(0), NBiometricAttributes).Status)
			If objects.Count >= 2 Then
				labelFinger2.Text = String.Format("{0}: {1}", objects(1).Position, CType(objects(1), NBiometricAttributes).Status)
			End If
			If objects.Count = 4 Then
				labelFinger3.Text = String.Format("{0}: {1}", objects(2).Position, CType(objects(2), NBiometricAttributes).Status)
				labelFinger4.Text = String.Format("{0}: {1}", objects(3).Position, CType(objects(3), NBiometricAttributes).Status)
			End If
		End If
	End Sub

	#End Region

	#Region "Duplication Check"

	''' <summary>
	''' Returns False when the user declines either prompt. The first prompt asks about a duplicate,
	''' among the selector's fingers or in the enrolled list. The second asks about a rolled finger
	''' that does not match its plain slap counterpart.
	''' </summary>
	Private Function ShowDuplicateWarnings(currentFinger As Finger, context As ExtractTaskContext) As Boolean
		If IsDuplicate(currentFinger, context) OrElse (currentFinger.Record IsNot Nothing AndAlso IsDuplicate(currentFinger.Record, enrolledFingers)) Then
			If Not Utilities.ShowQuestion("Template already contains this finger, use it anyway?") Then
				Return False
			End If
		End If
		Dim msg As String = ""
		If IsWrongPositions(currentFinger, context, msg) Then
			If Not Utilities.ShowQuestion("{0}. Use it anyway?", msg) Then
				Return False
			End If
		End If
		Return True
	End Function

	Private Sub ShowDuplicateException(ex As Exception)
		Utilities.ShowError("Finger print duplicate search failed. Duplicate search can be turned off through settings. Fail reason: " & ex.Message)
	End Sub

	''' <summary>
	''' With duplicate checking on, it matches the record's template against every enrolled record,
	''' with segmented slaps expanded into their finger records. A record without a template is
	''' checked through its segments instead. Matcher errors are reported and treated as no
	''' duplicate.
	''' </summary>
	Private Function IsDuplicate(rec As FingerRecord, list As FingerRecordList) As Boolean
		If Not Tools.CheckForDuplicatedFingerprintsDuringEnrollment Then
			Return False
		End If
		Try
			If rec.Template IsNot Nothing Then
				Dim records = New List(Of FingerRecord)(list.Records)
				Dim i As Integer = 0
				' Each segmented entry is removed and its children are inserted at the front, so
				' that only single-finger records reach the matcher.
				While i < records.Count
					If TypeOf records(i) Is SegmentedFingerRecord Then
						Dim segmentedRecord = TryCast(records(i), SegmentedFingerRecord)
						records.RemoveAt(i)
						records.InsertRange(0, segmentedRecord.SegmentedFingers)
					End If
					i += 1
				End While
				Return _localMatcher.RecordsContainsFingerprint(records.ToArray(), rec.Template)
			ElseIf TypeOf rec Is SegmentedFingerRecord Then
				For Each segment In CType(rec, SegmentedFingerRecord).SegmentedFingers
					If IsDuplicate(segment, list) Then
						Return True
					End If
				Next segment
			End If
		Catch ex As Exception
			ShowDuplicateException(ex)
		End Try
		Return False
	End Function

	''' <summary>
	''' Compares a newly extracted finger against the records already held by other fingers in
	''' fSelector. A Fingers-group entry compares its single template with the other selected
	''' fingers. A slap compares each of its templates with the other slaps' single records or their
	''' segment records. Errors count as no duplicate.
	''' </summary>
	Private Function IsDuplicate(currentFinger As Finger, context As ExtractTaskContext) As Boolean
		If Not Tools.CheckForDuplicatedFingerprintsDuringEnrollment Then
			Return False
		End If
		Try
			If currentFinger.Owner Is fSelector.Fingers Then
				Dim records = New List(Of FingerRecord)()
				For Each fing In fSelector.SelectedFingers
					If fing.Record IsNot Nothing AndAlso currentFinger IsNot fing Then
						records.Add(fing.Record)
					End If
				Next fing
				Return _localMatcher.RecordsContainsFingerprint(records.ToArray(), context.Records(0))
			Else
				Dim recs = New List(Of NFRecord)()
				recs.AddRange(context.Records)
				Dim fingers = New List(Of Finger)()
				For Each fing As Finger In fSelector.Slaps
					If fing IsNot currentFinger AndAlso fing.Record IsNot Nothing Then
						fingers.Add(fing)
					End If
				Next fing

				Dim templRecords = New List(Of FingerRecord)()
				For Each fing In fingers
					If fing.IsSingleFinger Then
						templRecords.Add(fing.Record)
					Else
						Dim segmentedRecord = TryCast(fing.Record, SegmentedFingerRecord)
						For Each rec In segmentedRecord.SegmentedFingers
							If rec.Template IsNot Nothing Then
								templRecords.Add(rec)
							End If
						Next rec
					End If
				Next fing
				Dim templ As FingerRecord() = templRecords.ToArray()
				For Each rec In recs
					If _localMatcher.RecordsContainsFingerprint(templ, rec) Then
						Return True
					End If
				Next rec
			End If
		Catch ex As Exception
			ShowDuplicateException(ex)
		End Try
		Return False
	End Function

	''' <summary>
	''' Only in the combined rolled-plus-slaps scenarios, it matches rolled against plain prints of
	''' the same position and reports the first pair whose verification score is 0 in msg. For
	''' example, a rolled RightIndex is checked against the RightIndex segment of the
	''' PlainRightFourFingers slap.
	''' </summary>
	Private Function IsWrongPositions(currentFinger As Finger, context As ExtractTaskContext, <System.Runtime.InteropServices.Out()> ByRef msg As String) As Boolean
		msg = String.Empty
		If Not Tools.CheckForDuplicatedFingerprintsDuringEnrollment Then
			Return False
		End If
		Try
			If _currentScenario <> Scenario.RolledPlusSlaps AndAlso _currentScenario <> Scenario.RolledPlusSlaps2Thumbs Then
				Return False
			End If

			Dim pos = currentFinger.Position
			If currentFinger.Owner Is fSelector.Fingers Then
				Dim slapsPosition As NFPosition = NFPosition.Unknown
				' A rolled thumb is compared against the PlainThumbs slap in RolledPlusSlaps. In
				' RolledPlusSlaps2Thumbs each thumb is its own slap entry, at its own position.
				If pos = NFPosition.LeftThumb OrElse pos = NFPosition.RightThumb Then
					slapsPosition = CType(IIf(_currentScenario = Scenario.RolledPlusSlaps, NFPosition.PlainThumbs, pos), NFPosition)
				Else
					slapsPosition = CType(IIf(NBiometricTypes.IsPositionLeft(pos), NFPosition.PlainLeftFourFingers, NFPosition.PlainRightFourFingers), NFPosition)
				End If

				Dim slapSegments = TryCast(fSelector.Slaps(slapsPosition).Record, SegmentedFingerRecord)
				If slapSegments Is Nothing Then
					Return False
				End If
				' Only the segment at the rolled finger's position is verified, so a missing
				' segment means nothing is compared.
				For Each slapSegment In slapSegments.SegmentedFingers
					If slapSegment.Template.Position <> pos Then
						Continue For
					End If
					Dim rolledFinger As NFRecord = context.Records(0)
					Dim plainFinger As NFRecord = slapSegment.Template
					Dim details As NMatchingDetails = Nothing
					If _localMatcher.Verify(rolledFinger.Save(), plainFinger.Save(), details) = 0 Then
						msg = String.Format("Rolled finger[{0}] are not the same as plain finger[{0}] from finger[{1}]", pos, slapsPosition)
						Return True
					End If
				Next slapSegment
			Else
				' For a newly captured slap, each extracted plain finger is verified against the
				' rolled record already held for the same position in the Fingers group.
				If currentFinger.IsSingleFinger Then
					Dim plainFinger = context.Records(0)
					Dim rolledFinger = fSelector.Fingers(currentFinger.Position).Record.Template
					Dim details As NMatchingDetails = Nothing
					If _localMatcher.Verify(plainFinger.Save(), rolledFinger.Save(), details) = 0 Then
						msg = String.Format("Rolled finger[{0}] are not the same as plain finger[{0}]", pos)
						Return True
					End If
				Else
					For Each extractedFinger In context.Records
						Dim plainFinger = extractedFinger
						Dim rolledFinger = fSelector.Fingers(extractedFinger.Position).Record.Template
						Dim details As NMatchingDetails = Nothing
						If _localMatcher.Verify(plainFinger.Save(), rolledFinger.Save(), details) = 0 Then
							msg = String.Format("Rolled finger[{0}] are not the same as plain finger[{0}] from Finger[{1}]", extractedFinger.Position, pos)
							Return True
						End If
					Next extractedFinger
				End If
			End If

		Catch ex As Exception
			ShowDuplicateException(ex)
		End Try
		Return False
	End Function

	#End Region

	#Region "Scan list class"

	''' <summary>
	''' An ordered cursor over the selector's fingers: the Fingers group first, then Slaps, each
	''' included only when fs.Mode has that bit. Every move highlights just the new current finger.
	''' </summary>
	Private Class ScanList
		Private _current As Finger = Nothing
		Private fs As FingerSelector = Nothing
		Private allFingers As List(Of Finger)

		Public Sub New(selector As FingerSelector)
			fs = selector
			allFingers = GetFingerList()
		End Sub

		Private Function GetFingerList() As List(Of Finger)
			Dim result = New List(Of Finger)()
			If (fs.Mode And SelectorCtrlMode.Fingers) = SelectorCtrlMode.Fingers Then
				For Each f As Finger In fs.Fingers
					result.Add(f)
				Next f
			End If
			If (fs.Mode And SelectorCtrlMode.Slaps) = SelectorCtrlMode.Slaps Then
				For Each f As Finger In fs.Slaps
					result.Add(f)
				Next f
			End If
			Return result
		End Function

		''' <summary>
		''' Clears all highlights in the selector, then highlights the current finger.
		''' </summary>
		Private Sub HighlightCurrentOnly()
			fs.ClearHighlights()
			_current.Highlight = True
		End Sub

		Public Sub MoveToFinger(f As Finger)
			_current = f
			HighlightCurrentOnly()
		End Sub

		''' <summary>
		''' Advances until it reaches a finger that is selected and not enrolled. Running past the
		''' end returns False and leaves Current as Nothing, which ends the bwCapture loop.
		''' </summary>
		Public Function MoveToNextSelectedNotEnrolled() As Boolean
			While MoveToNextFinger()
				If _current Is Nothing Then
					Return False
				End If
				If (Not _current.IsEnrolled) AndAlso _current.Selected Then
					Return True
				End If
			End While
			Return False
		End Function

		''' <summary>
		''' Searches forward from the current finger, or from the start when there is none, skipping
		''' amputated fingers. Past the end, Current becomes Nothing and the result is False, so a
		''' following call starts again from the first finger.
		''' </summary>
		Public Function MoveToNextFinger() As Boolean
			Dim index = -1
			If _current IsNot Nothing Then
				index = allFingers.IndexOf(_current)
			End If
			For i As Integer = index + 1 To allFingers.Count - 1
				Dim f As Finger = allFingers(i)
				If f.Amputated Then
					Continue For
				End If
				_current = f
				HighlightCurrentOnly()
				Return True
			Next i
			_current = Nothing
			Return False
		End Function

		''' <summary>
		''' Jumps to the last finger in the list and highlights it, without the amputated check that
		''' the other moves apply.
		''' </summary>
		Public Sub MoveToLastFinger()
			MoveToFinger(allFingers(allFingers.Count - 1))
		End Sub

		''' <summary>
		''' Searches backward from the current finger, skipping amputated ones. At the first finger,
		''' or when Current is Nothing, it returns False and Current is unchanged.
		''' </summary>
		Public Function MoveToPrevFinger() As Boolean
			Dim index = -1
			If _current IsNot Nothing Then
				index = allFingers.IndexOf(_current)
			End If
			For i As Integer = index - 1 To 0 Step -1
				Dim f As Finger = allFingers(i)
				If f.Amputated Then
					Continue For
				End If
				_current = f
				HighlightCurrentOnly()
				Return True
			Next i
			Return False
		End Function

		Public ReadOnly Property Current() As Finger
			Get
				Return _current
			End Get
		End Property
	End Class

	#End Region
End Class
End Namespace
