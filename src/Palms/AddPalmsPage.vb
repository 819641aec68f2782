' Builds a list of palm records, either from image files or from a palm scanner, by extracting a
' template from each image and adding a PalmRecord to palmList; when Next is clicked the list is
' copied into WizardData.NewPalms. The source radio button and the scanner combo decide which palm
' positions and impression types can be chosen. The two hand combos and palmSelector are kept in
' step so that one position is selected at a time. btnCapture either extracts from a chosen file
' through LongTaskForm, or starts bwCapture, which captures from the scanner, extracts and adds
' one record. Opening the page subscribes to device-manager and wizard events, and closing it
' unsubscribes them.
Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Gui
Imports Neurotec.Devices
Imports Neurotec.Images
Imports Neurotec.Collections.ObjectModel
Imports Neurotec.Samples.Common
Imports Neurotec.Samples.Fingers

Namespace Palms
Partial Public Class AddPalmsPage
    Inherits WizardPage

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The fingerprint view stays hidden until a record is selected in palmList or a file is
        ' opened.
        Me.panelFView.Visible = False
        Me.panelFView.Dock = DockStyle.Fill
        Me.panelScanning.Dock = DockStyle.Fill
        labelStatus.Text = String.Empty

        ' The extractor is shared through Tools, so extraction settings changed in SettingsForm
        ' apply here as well.
        Me._extractor = Tools.Extractor

        _devMan = Devices.Instance.PalmScanners

        openFileDialog.Filter = NImages.GetOpenFileFilterString(True, False)
        palmSelector.Mode = SelectorCtrlMode.Palms
    End Sub

#Region "Private fields"

    ''' <summary>
    ''' _impression is read only on the file path; _isCapturing is set by PrepareCapturing and
    ''' cleared by FinishCapturing, and gates CancelCapturing and btnCapture.
    ''' </summary>
    Private _extractor As NFExtractor = Nothing
    Private _devMan As NDeviceManager = Nothing
    Private _selectedScanner As NFScanner = Nothing
    Private _impression As NFImpressionType = NFImpressionType.Unknown
    Private _isCapturing As Boolean = False
    Private _fromFile As Boolean = False

#End Region

    Private Sub zoomSlider_ZoomValueChanged(ByVal sender As Object, ByVal e As ZoomEventArgs) Handles zoomSlider.ZoomValueChanged
        nfView.Zoom = e.ZoomValue
    End Sub

    Private Sub palmList_SelectedRecordChanged(ByVal sender As Object, ByVal e As EventArgs) Handles palmList.SelectedRecordChanged
        ' A selected record that is not a PalmRecord is treated as no selection, which hides and
        ' clears the view.
        Dim record As PalmRecord = TryCast(palmList.Selected, PalmRecord)
        panelFView.Visible = record IsNot Nothing
        If record IsNot Nothing Then
            nfView.Image = record.Image.ToBitmap
            nfView.Template = record.Template
        Else
            nfView.Image = Nothing
            nfView.Template = Nothing
        End If
    End Sub

    Private Sub btnSettings_Click(ByVal sender As Object, ByVal e As EventArgs)
        SettingsForm.ShowSettingsForm(Me, SettingsForm.SettingsGroup.Extraction, "Palms")
    End Sub

    Private Sub cbImpression_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbImpression.SelectedIndexChanged
        ' With no selection, or an item that is not a wrapped impression, the impression falls
        ' back to Unknown.
        Dim impressionWrapper As Wrapper(Of NFImpressionType) = TryCast(cbImpression.SelectedItem, Wrapper(Of NFImpressionType))
        If impressionWrapper Is Nothing Then
            _impression = NFImpressionType.Unknown
        Else
            _impression = impressionWrapper.Value
        End If
    End Sub

    ''' <summary>
    ''' Positions are split by hand: anything NBiometricTypes does not report as left goes to the
    ''' right-hand combo. Passing Nothing just empties both combos.
    ''' </summary>
    Private Sub SetPositionList(ByVal positions As IEnumerable(Of NFPosition))
        cbLeftHand.Items.Clear()
        cbRightHand.Items.Clear()
        If positions IsNot Nothing Then
            For Each position As NFPosition In positions
                If NBiometricTypes.IsPositionLeft(position) Then
                    cbLeftHand.Items.Add(Fingers.Tools.WrapNFPosition(position))
                Else
                    cbRightHand.Items.Add(Fingers.Tools.WrapNFPosition(position))
                End If

            Next position
        End If
    End Sub

    ''' <summary>
    ''' Keeps only palm positions, in the scanner's order; the result is an empty list when the
    ''' scanner reports none.
    ''' </summary>
    Private Function GetPalmPositions(ByVal positions() As NFPosition) As List(Of NFPosition)
        Dim result As New List(Of NFPosition)

        For Each position As NFPosition In positions
            If NBiometricTypes.IsPositionPalm(position) Then
                result.Add(position)
            End If
        Next position

        Return result
    End Function

    ''' <summary>
    ''' Returns the first palm impression in the scanner's supported list, or Unknown when it has
    ''' none. The capture worker uses this value, not cbImpression.
    ''' </summary>
    Private Function GetPalmImpression(ByRef scanner As NFScanner) As NFImpressionType
        For Each impression As NFImpressionType In scanner.GetSupportedImpressionTypes
            If NBiometricTypes.IsImpressionTypePalm(impression) Then
                Return impression
            End If
        Next impression

        Return NFImpressionType.Unknown
    End Function

    Private Sub cbScanners_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbScanners.SelectedIndexChanged
        Me._selectedScanner = TryCast(cbScanners.SelectedItem, NFScanner)
        ' Palms are cleared before the new allowed positions are set, so no selection from the
        ' previous scanner survives.
        palmSelector.ClearPalms()
        If Me._selectedScanner IsNot Nothing Then
            ' In scanner mode the impression combo holds only this scanner's palm impression.
            UpdateImpressionList(False)
            btnCapture.Enabled = True

            Dim palmPositions As List(Of NFPosition) = GetPalmPositions(_selectedScanner.GetSupportedPositions)
            palmSelector.SetAllowedPalmPositions(palmPositions)

            ' Set position list for left and right hand
            SetPositionList(palmPositions)
            ' The first left-hand position is preselected, which through
            ' ComboBoxHand_SelectedIndexChanged also selects it in palmSelector.
            If cbLeftHand.Items.Count > 0 Then
                cbLeftHand.SelectedItem = cbLeftHand.Items(0)
            End If
        Else
            SetPositionList(Nothing)
            palmSelector.SetAllowedPalmPositions(Nothing)
            btnCapture.Enabled = False
        End If
    End Sub

    Private Sub rbFiles_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbFiles.CheckedChanged
        Me._fromFile = rbFiles.Checked
        UpdateImpressionList(Me._fromFile)
        palmSelector.ClearPalms()
        If Me._fromFile Then
            cbScanners.Enabled = False
            cbImpression.Enabled = True

            btnCapture.Enabled = True
            btnCapture.Text = "Open"
            btnCapture.Image = My.Resources.openfolderHS

            ' File mode allows every palm position, whatever the scanner supports.
            palmSelector.SetAllowedPalmPositions(FingerSelector.PalmPositions)
            SetPositionList(FingerSelector.PalmPositions)
            cbLeftHand.SelectedItem = cbLeftHand.Items.Item(0)
        Else
            btnCapture.Image = Nothing
            cbScanners.Enabled = True

            btnCapture.Enabled = _selectedScanner IsNot Nothing
            btnCapture.Text = "Start capturing"
            cbImpression.Enabled = False

            Dim palmPositions As List(Of NFPosition) = Nothing
            If Me._selectedScanner IsNot Nothing Then
                palmPositions = GetPalmPositions(_selectedScanner.GetSupportedPositions)
            End If
            palmSelector.SetAllowedPalmPositions(palmPositions)

            ' Set position list for left and right hand
            SetPositionList(palmPositions)

            If cbLeftHand.Items.Count > 0 Then
                cbLeftHand.SelectedItem = cbLeftHand.Items(0)
            End If
        End If
    End Sub

    Private Sub UpdateImpressionList(ByVal fromFile As Boolean)
        cbImpression.BeginUpdate()
        Try
            cbImpression.Items.Clear()

            If fromFile Then
                ' Every palm impression type in the enum is offered for files, with
                ' NonLiveScanPalm preselected.
                For Each impressionType As NFImpressionType In [Enum].GetValues(GetType(NFImpressionType))
                    If NBiometricTypes.IsImpressionTypePalm(impressionType) Then
                        cbImpression.Items.Add(Fingers.Tools.WrapNFImpressionType(impressionType))
                    End If
                Next

                cbImpression.SelectedItem = Fingers.Tools.WrapNFImpressionType(NFImpressionType.NonLiveScanPalm)
            Else
                If Me._selectedScanner IsNot Nothing Then
                    cbImpression.Items.Add(Fingers.Tools.WrapNFImpressionType(GetPalmImpression(Me._selectedScanner)))
                    cbImpression.SelectedItem = Fingers.Tools.WrapNFImpressionType(GetPalmImpression(Me._selectedScanner))
                End If
            End If
        Finally
            cbImpression.EndUpdate()
        End Try
    End Sub

    Private Sub ComboBoxHand_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbRightHand.SelectedIndexChanged, cbLeftHand.SelectedIndexChanged
        Dim cbHand As ComboBox = TryCast(sender, ComboBox)
        ' Clearing the opposite combo at the end of this handler fires it again with no selection,
        ' and this check makes that second call do nothing.
        If cbHand.SelectedItem IsNot Nothing Then
            Dim position As Wrapper(Of NFPosition) = CType(cbHand.SelectedItem, Wrapper(Of NFPosition))
            ' Returns when the combo already matches the selected palm; for example, a click in
            ' palmSelector sets the combo, and the resulting event must not clear and reselect the
            ' same palm.
            If palmSelector.SelectedPositions.Length > 0 AndAlso (position.Value = palmSelector.SelectedPositions(0)) Then
                Return
            End If

            ' Clearing first keeps a single palm selected, because capture and extraction read
            ' only SelectedPositions(0).
            palmSelector.ClearPalms()

            Dim palm As Finger = palmSelector.Palms.Item(position.Value)

            If palm IsNot Nothing Then
                palm.Selected = True
            End If

            ' Only one hand combo shows a selection at a time.
            Dim oppositeCB As ComboBox = CType(IIf(cbHand IsNot cbLeftHand, cbLeftHand, cbRightHand), ComboBox)
            oppositeCB.SelectedItem = Nothing
        End If
    End Sub

    Private Sub palmSelector_PositionMouseClick(ByVal sender As Object, ByVal e As FingerEvent) Handles palmSelector.PositionMouseClick
        Dim position As NFPosition = e.Finger.Position

        ' A right click clears both combos: the left one is set to Nothing first, and the right
        ' one is then given that empty selection.
        If e.MouseEventArgs.Button = MouseButtons.Right Then
            cbLeftHand.SelectedItem = Nothing
            cbRightHand.SelectedItem = cbLeftHand.SelectedItem

        ElseIf NBiometricTypes.IsPositionLeft(position) Then
            ' Selecting through the combo routes the click into ComboBoxHand_SelectedIndexChanged,
            ' which does the actual palm selection.
            cbLeftHand.SelectedItem = Fingers.Tools.WrapNFPosition(position)

        Else
            cbRightHand.SelectedItem = Fingers.Tools.WrapNFPosition(position)

        End If
    End Sub

    Private Sub ListAllDevices()
        ' Add all devices
        cbScanners.Items.Clear()
        For Each device As NDevice In _devMan.Devices
            cbScanners.Items.Add(device)
        Next

        ' Select first device by default
        If cbScanners.Items.Count > 0 Then
            ' Setting the index raises cbScanners_SelectedIndexChanged, which fills positions and
            ' impressions for the first device.
            cbScanners.SelectedIndex = 0
        End If

        btnCapture.Enabled = cbScanners.Items.Count > 0
    End Sub

    Private Sub devMan_DeviceAdded(ByVal sender As Object, ByVal e As NDeviceManagerDeviceEventArgs)
        If (cbScanners.InvokeRequired) Then
            ' Device events can arrive off the UI thread, so they are posted to the UI thread
            ' without waiting and handled there.
            cbScanners.BeginInvoke(New OnDeviceChange(AddressOf devMan_DeviceAdded), sender, e)
            Return
        End If

        cbScanners.Items.Add(e.Device)
    End Sub

    Private Sub devMan_DeviceRemoved(ByVal sender As Object, ByVal e As NDeviceManagerDeviceEventArgs)
        If (cbScanners.InvokeRequired) Then
            cbScanners.BeginInvoke(New OnDeviceChange(AddressOf devMan_DeviceRemoved), sender, e)
            Return
        End If

        cbScanners.Items.Remove(e.Device)

        ' If the selected scanner is unplugged, the field is cleared as well as the combo item.
        If Me._selectedScanner Is e.Device Then
            Me._selectedScanner = Nothing
        End If
    End Sub

#Region "Capturing - using scanner"

    Private Sub PrepareCapturing()
        toolTip.Active = False
        btnCapture.Text = "Stop capturing"
        _isCapturing = True
        gbSource.Enabled = False
        gbOptions.Enabled = False
        palmSelector.Enabled = False
        cbRightHand.Enabled = False
        cbLeftHand.Enabled = False

        ' Selecting the last record keeps the list focused on the newest entry while the scanning
        ' panel covers the view.
        palmList.SelectedIndex = palmList.RecordCount - 1
        panelFView.Visible = False
        panelScanning.Visible = True
        ' The preview handler is attached just before the worker starts and detached in
        ' bwCapture_RunWorkerCompleted.
        AddHandler Me._selectedScanner.Preview, AddressOf scanner_Preview
    End Sub

    Private Sub scanner_Preview(ByVal sender As Object, ByVal e As NFScannerPreviewEventArgs)
        ' Frames are raised on the capturing worker's thread and are drawn on the UI thread.
        If pbImage.InvokeRequired Then
            pbImage.Invoke(New EventHandler(Of NFScannerPreviewEventArgs)(AddressOf scanner_Preview), sender, e)
            Return
        End If
        ' The previous frame is disposed before being replaced, because a new bitmap is created
        ' for each preview event.
        If pbImage.Image IsNot Nothing Then
            pbImage.Image.Dispose()
        End If

        pbImage.Image = e.Image.ToBitmap
        labelStatus.Text = "Status: " & e.Status.ToString()
    End Sub

    Private Sub FinishCapturing()
        btnCapture.Text = "Start capturing"
        _isCapturing = False
        gbSource.Enabled = True
        gbOptions.Enabled = True
        pbImage.Image = Nothing
        panelScanning.Visible = False
        palmSelector.Enabled = True
        cbRightHand.Enabled = True
        cbLeftHand.Enabled = True

        palmList.SelectedIndex = palmList.RecordCount - 1
    End Sub

    ''' <summary>
    ''' Does nothing unless a scanner capture runs. Messages are pumped while waiting so that
    ''' the worker's calls to the UI thread can finish.
    ''' </summary>
    Private Sub CancelCapturing()
        If Not _isCapturing Then Return
        ' CancelAsync only raises CancellationPending; the scanner Cancel call is what interrupts
        ' a Capture that is already running.
        bwCapture.CancelAsync()
        _selectedScanner.Cancel()
        While bwCapture.IsBusy
            Application.DoEvents()
        End While
        FinishCapturing()
    End Sub

    Private Sub btnCapture_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCapture.Click
        If Me._isCapturing Then
            CancelCapturing()
            Return
        End If

        ' Both sources need a chosen palm position, because the extraction context takes
        ' SelectedPositions(0).
        If palmSelector.SelectedPositions.Length = 0 Then
            toolTip.Active = True
            toolTip.Show("Please select whitch palm part to capture", palmSelector, 0, 0, 3000)

            Return
        End If

        If Me._fromFile Then
            If openFileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Try
                    Dim image As NImage = NImage.FromFile(openFileDialog.FileName)
                    ' The original image is shown and stored in the record, while extraction works
                    ' on the grayscale conversion.
                    Dim grayscaleImage As NGrayscaleImage = Utilities.ConvertImage(image)
                    Dim ctx As ExtractTaskContext = New ExtractTaskContext()
                    Me.panelFView.Visible = True
                    Me.nfView.Template = Nothing
                    Me.nfView.Image = image.ToBitmap
                    ctx.OriginalImage = image
                    ctx.Image = grayscaleImage
                    ctx.Position = palmSelector.SelectedPositions(0)
                    ctx.Impression = _impression
                    ' RunLongTask runs extractDoWork with ctx and returns its completion args. An
                    ' extraction error is rethrown here so the Catch below reports it and no
                    ' record is added.
                    Dim e2 As ComponentModel.RunWorkerCompletedEventArgs = LongTaskForm.RunLongTask("Extracting", AddressOf extractDoWork, ctx)
                    If e2.Error IsNot Nothing Then Throw e2.Error

                    palmList.AddFingerRecord(New PalmRecord(ctx.Record, ctx.OriginalImage, ctx.Image))
                    palmList.SelectedIndex = palmList.RecordCount - 1
                Catch ex As Exception
                    Utilities.ShowError(ex)
                End Try
            End If
        Else
            ' PrepareCapturing must run before the worker starts, so that the preview handler and
            ' the disabled controls are in place.
            PrepareCapturing()
            bwCapture.RunWorkerAsync()
        End If
    End Sub

    Private Sub bwCapture_RunWorkerCompleted(ByVal sender As Object, ByVal e As ComponentModel.RunWorkerCompletedEventArgs) Handles bwCapture.RunWorkerCompleted
        ' The handler is detached only if a scanner is still selected; a device removed during
        ' capture leaves the field Nothing.
        If _selectedScanner IsNot Nothing Then RemoveHandler _selectedScanner.Preview, AddressOf scanner_Preview
        FinishCapturing()
    End Sub

    Private Sub bwCapture_DoWork(ByVal sender As Object, ByVal e As ComponentModel.DoWorkEventArgs) Handles bwCapture.DoWork
        ' The impression is fixed once per run, from the scanner's first palm impression.
        Dim impression As NFImpressionType = GetPalmImpression(Me._selectedScanner)

        ' The loop repeats only after a failed extraction (Continue While). A successful
        ' extraction exits at the end of the body. A Nothing image from Capture, which can follow
        ' a cancel, also exits, and a capture exception shows an error and cancels.
        While Not bwCapture.CancellationPending
            ' The position is read again on each pass; the selector is disabled while capturing,
            ' so it stays the same.
            Dim position As NFPosition = palmSelector.SelectedPositions(0)
            Dim image As NImage = Nothing
            Try
                image = _selectedScanner.Capture(impression, position)
                If image Is Nothing Then
                    Exit While
                End If
            Catch ex As Exception
                Utilities.ShowError(ex)
                e.Cancel = True
                Exit While
            End Try

            Try

                Dim grayscaleImage As NGrayscaleImage = Utilities.ConvertImage(image)
                Dim ctx As New ExtractTaskContext
                ctx.Image = grayscaleImage
                ' Unlike the file path, the stored original here is a clone of the grayscale
                ' image, not the raw captured image.
                ctx.OriginalImage = TryCast(grayscaleImage.Clone(), NGrayscaleImage)
                ctx.Impression = impression
                ctx.Position = position

                ' Passing Me as the owner parents the progress form to this page while the worker
                ' thread waits for the result.
                Dim e2 As ComponentModel.RunWorkerCompletedEventArgs = LongTaskForm.RunLongTask("Extracting", AddressOf extractDoWork, ctx, Me)
                If e2.Error IsNot Nothing Then Throw e2.Error
                palmList.AddFingerRecord(New PalmRecord(ctx.Record, ctx.OriginalImage, ctx.Image))

            Catch ex As Exception
                Utilities.ShowError(ex)
                Continue While
            End Try

            Exit While
        End While
    End Sub

    ''' <summary>
    ''' Runs under LongTaskForm on both paths. It reads its inputs from the ExtractTaskContext and
    ''' writes the template back into ctx.Record.
    ''' </summary>
    Private Sub extractDoWork(ByVal sender As Object, ByVal e As ComponentModel.DoWorkEventArgs)
        Dim ctx As ExtractTaskContext = TryCast(e.Argument, ExtractTaskContext)
        Dim status As NfeExtractionStatus
        Dim record As NFRecord = _extractor.Extract(ctx.Image, ctx.Position, ctx.Impression, status)
        ' Any status other than TemplateCreated becomes an exception, so the callers see it
        ' through e2.Error and never add a record without a template.
        If status <> NfeExtractionStatus.TemplateCreated Then
            Throw New SampleException(String.Format("Template extraction failed: {0}", status))
        End If
        ctx.Record = record
    End Sub
#End Region

    ''' <summary>
    ''' Carries the position, impression and images into extractDoWork and brings the extracted
    ''' record back to the caller, which builds the PalmRecord from all three.
    ''' </summary>
    Private Class ExtractTaskContext

        Public Property Position As NFPosition
        Public Property Impression As NFImpressionType

        Public Property Image As NGrayscaleImage
        Public Property OriginalImage As NImage
        Public Property Record As NFRecord

    End Class

#Region "Page's specific events"

    Private Sub AddPalmsPage_PageClosed(ByVal page As WizardPage) Handles Me.PageClosed
        ' Every handler added in PageOpened is removed here, so reopening the page does not
        ' subscribe twice.
        RemoveHandler _devMan.DeviceAdded, AddressOf devMan_DeviceAdded
        RemoveHandler _devMan.DeviceRemoved, AddressOf devMan_DeviceRemoved
        RemoveHandler _wizard.ClickNext, AddressOf wizard_ClickNext
        RemoveHandler _wizard.ClickCancel, AddressOf wizard_ClickCancel
        RemoveHandler _wizard.ClickPrev, AddressOf wizard_ClickPrev
        RemoveHandler _wizard.ClickSettings, AddressOf wizard_ClickSettings

        toolTip.Active = False
    End Sub

    Private Sub AddPalmsPage_PageOpened(ByVal page As WizardPage, ByVal prevPageCanceled As Boolean) Handles Me.PageOpened

        AddHandler _devMan.DeviceAdded, AddressOf devMan_DeviceAdded
        AddHandler _devMan.DeviceRemoved, AddressOf devMan_DeviceRemoved

        ' Listing devices selects the first scanner if there is one, which sets _selectedScanner
        ' through the combo event.
        ListAllDevices()
        If _selectedScanner Is Nothing Then
            ' With no scanner available, the page switches to file mode; checking the button runs
            ' rbFiles_CheckedChanged, which sets up file positions and impressions.
            rbFiles.Checked = True
            btnCapture.Enabled = True
        End If

        AddHandler _wizard.ClickNext, AddressOf wizard_ClickNext
        AddHandler _wizard.ClickCancel, AddressOf wizard_ClickCancel
        AddHandler _wizard.ClickPrev, AddressOf wizard_ClickPrev
        AddHandler _wizard.ClickSettings, AddressOf wizard_ClickSettings

        _wizard.ButtonCancelEnabled = True
        _wizard.ButtonNextEnabled = True
        _wizard.ButtonPreviousEnabled = True

    End Sub

    Private Sub wizard_ClickSettings(ByVal sender As Object, ByVal e As EventArgs)
        SettingsForm.ShowSettingsForm(Me, SettingsForm.SettingsGroup.Extraction, "Palms")
    End Sub

    Private Sub wizard_ClickPrev(ByVal sender As Object, ByVal e As EventArgs, ByRef cancel As Boolean)
        ' Leaving the page is never blocked; a running capture is stopped first.
        cancel = False
        If _isCapturing Then
            CancelCapturing()
        End If
    End Sub

    Private Sub wizard_ClickCancel(ByVal sender As Object, ByVal e As EventArgs, ByRef cancel As Boolean)
        cancel = False
        If _isCapturing Then
            CancelCapturing()
        End If
    End Sub

    Private Sub wizard_ClickNext(ByVal sender As Object, ByVal e As EventArgs, ByRef cancel As Boolean)
        cancel = False
        ' CancelCapturing returns at once when no capture is running, so it is called here without
        ' a check.
        CancelCapturing()

        ' The shared list is cleared and then refilled, so it mirrors palmList exactly, including
        ' when palmList is empty.
        WizardData.NewPalms.Clear()

        For Each record As PalmRecord In palmList.Records
            WizardData.NewPalms.Add(record)
        Next
    End Sub

#End Region

End Class
End Namespace
