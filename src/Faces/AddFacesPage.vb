' Builds a face record for the wizard from one of three sources: a live camera, a still image file
' or a video file. For the camera and for video, a BackgroundWorker loop pulls frames and, for
' each frame, either previews the detected faces or feeds the frame into a multi-frame extraction
' session. That session starts when Capture sets createFaceRecord. Every result reaches the UI
' thread through SetImageToView. The UI handlers steer the running loop only through shared fields
' (_pendingFormat, _pause, createFaceRecord, _fromCamera), and _readerLock keeps seeks and reader
' replacement from overlapping a frame read. PageOpened and PageClosed add and remove matching
' handler pairs, and Next copies the record into WizardData.
Imports Neurotec.Devices
Imports Neurotec.Images
Imports System.ComponentModel
Imports System.Threading
Imports Neurotec.Biometrics
Imports Neurotec.Media

Namespace Faces
Public Partial Class AddFacesPage
    Inherits WizardPage

#Region "Private fields"

    ''' <summary>
    ''' Shared, so the display name of the last chosen camera outlives this page instance;
    ''' ListAllDevices selects the device whose name matches it again.
    ''' </summary>
    Private Shared _lastSelectedCamera As String = String.Empty
    Private ReadOnly _extractor As NLExtractor = Nothing
    Private ReadOnly _deviceManager As NDeviceManager = Nothing
    Private _camera As NCamera = Nothing
    Private _videoReader As NMediaReader = Nothing
    ''' <summary>
    ''' Serializes ReadVideoSample on the worker with seeking in trbPosition_Scroll and with
    ''' replacing the reader in OpenVideoFile.
    ''' </summary>
    Private _readerLock As New Object()
    ''' <summary>
    ''' Holds the result of the last extraction, from live capture or from a file. It is Nothing
    ''' after a failure, it decides the status text, and wizard_ClickNext hands it to WizardData.
    ''' </summary>
    Private _newRecord As FaceRecord = Nothing
    ''' <summary>
    ''' A format picked in the UI waits here until the worker applies it between camera frames and
    ''' clears it.
    ''' </summary>
    Private _pendingFormat As NVideoFormat = Nothing
    Private _fromCamera As Boolean = True
    ''' <summary>
    ''' Only video honours this; while it is set the worker polls every 500 ms and still notices
    ''' cancellation.
    ''' </summary>
    Private _pause As Boolean = False
    ''' <summary>
    ''' Clones of the frames fed to the current extraction session, so the best-frame index returned
    ''' by ExtractEnd can choose the image for the record.
    ''' </summary>
    Private capturedImages As New List(Of NImage)
    ''' <summary>
    ''' Set while UpdateFormatList rebuilds the combo, so that programmatic selection does not queue
    ''' a format change.
    ''' </summary>
    Private isUpdatingFormatList As Boolean = False
    ''' <summary>
    ''' Set by Capture and cleared by the worker when a session ends or the stream yields no frame.
    ''' </summary>
    Private createFaceRecord As Boolean = False


#End Region

#Region "Private delegates"

    ''' <summary>
    ''' Same signature as SetImageToView, so that method can post itself to the UI thread.
    ''' </summary>
    Private Delegate Sub SetImageToViewDelegate(ByVal image As Bitmap, ByVal details() As NleDetectionDetails, ByVal status As NleExtractionStatus, ByVal extractionPercentDone As Integer, ByVal timeStamp As TimeSpan)

#End Region

#Region "Public constructor"

    Public Sub New()
        _deviceManager = Devices.Instance.Cameras

        InitializeComponent()

        ' Starts with the image filter; OpenVideoFile clears the filter and OpenImage sets it
        ' again.
        openFileDialog.Filter = NImages.GetOpenFileFilterString(True, False)

        ' Required so CancelAsync in CancelCapture is allowed.
        backgroundWorker.WorkerSupportsCancellation = True
        AddHandler backgroundWorker.DoWork, AddressOf backgroundWorker_DoWork
        AddHandler backgroundWorker.RunWorkerCompleted, AddressOf backgroundWorker_RunWorkerCompleted

        ' The shared extractor; this page resets DetectAllFeaturePoints and TemplateSize before
        ' each use.
        _extractor = Tools.Extractor

        ' The video controls start hidden, so the view and the slider take their space;
        ' radioButton_CheckedChanged shrinks them again when video mode shows the panel.
        nlView.Height += pnlVideoControls.Height
        zoomSlider.Height += pnlVideoControls.Height
        pnlVideoControls.Visible = False

        AddHandler cbCameras.SelectedIndexChanged, AddressOf cbCameras_SelectedIndexChanged

        AddHandler rbCamera.CheckedChanged, AddressOf radioButton_CheckedChanged
        AddHandler rbFromFile.CheckedChanged, AddressOf radioButton_CheckedChanged
        AddHandler rbVideo.CheckedChanged, AddressOf radioButton_CheckedChanged

    End Sub

#End Region

#Region "UI event handlers"

    ''' <summary>
    ''' Any failure unticks the box, which re-enters this handler through the Else branch to cancel
    ''' capture and re-enable Settings. The early return at the camera check reaches the same
    ''' branch.
    ''' </summary>
    Private Sub chbLiveView_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chbLiveView.CheckedChanged
        If chbLiveView.Checked Then
            _wizard.ButtonSettingsEnabled = False
            If rbCamera.Checked AndAlso _camera Is Nothing Then
                Utilities.ShowError("Camera not selected")
                chbLiveView.Checked = False
                Return
            End If
            Try
                _camera.StartCapturing()
                UpdateFormatList()
                backgroundWorker.RunWorkerAsync()
                ' The formats combo is enabled only when the camera reported formats.
                cbFormats.Enabled = cbFormats.Items.Count > 0
            Catch ex As Exception
                chbLiveView.Checked = False
                Utilities.ShowError(ex)
            End Try
        Else
            CancelCapture()
            _wizard.ButtonSettingsEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' The button is enabled only outside camera mode, so the Else branch means video.
    ''' </summary>
    Private Sub btnOpenFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpenFile.Click
        If rbFromFile.Checked Then
            OpenImage()
        Else
            OpenVideoFile()
        End If
    End Sub

    ''' <summary>
    ''' One-shot hide of the extraction message that SetImageToView shows and times.
    ''' </summary>
    Private Sub tmrShowMessage_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrShowMessage.Tick
        lblExtractionResult.Visible = False
        tmrShowMessage.Enabled = False
    End Sub

    Private Sub zoomSlider_ZoomValueChanged(ByVal sender As Object, ByVal e As Common.ZoomEventArgs) Handles zoomSlider.ZoomValueChanged
        nlView.Zoom = e.ZoomValue
    End Sub

#End Region

#Region "Private methods"

#Region "Event handlers"

    ''' <summary>
    ''' Runs on the UI thread once the loop has exited. For video, Capture stays disabled until
    ''' StartReader enables it again. Unticking live view re-enters chbLiveView_CheckedChanged,
    ''' which re-enables Settings.
    ''' </summary>
    Private Sub backgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        If Not _fromCamera Then btnCapture.Enabled = False
        cbCameras.Enabled = rbCamera.Checked
        chbLiveView.Checked = False
        cbFormats.Enabled = False
    End Sub

    Private Sub backgroundWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Dim enrolling As Boolean = False
        Dim image As NImage = Nothing
        Dim grayImage As NGrayscaleImage = Nothing

        Dim extractedFrames As Integer = 0
        ' The frame limit of a session and the denominator of the progress percentage; it is read
        ' again when each session starts.
        Dim extractionFrameCount As Integer = Tools.LiveEnrolFrameCount

        Try
            ' Live capture skips full feature-point detection, while OpenImage takes this setting
            ' from the settings.
            _extractor.DetectAllFeaturePoints = False
            While Not backgroundWorker.CancellationPending
                ' A format change is applied here on the worker, between frames, so it never races
                ' GetFrame; it applies only to the camera.
                If _pendingFormat IsNot Nothing AndAlso _fromCamera Then
                    _camera.SetCurrentFormat(_pendingFormat)
                    _pendingFormat = Nothing
                End If

                ' Only video pauses; the frame is skipped without reading, so the position holds.
                If Not _fromCamera AndAlso _pause Then
                    Thread.Sleep(500)
                    Continue While
                End If

                Try
                    Dim position As TimeSpan = TimeSpan.Zero
                    Dim duration As TimeSpan = TimeSpan.Zero
                    If _fromCamera Then
                        image = _camera.GetFrame
                    Else
                        ' Locked so that a seek or a reader swap from the UI cannot interleave
                        ' with a sample read.
                        SyncLock _readerLock
                            image = _videoReader.ReadVideoSample(position, duration)
                        End SyncLock
                    End If

                    ' A missing frame ends the loop. Any pending capture request is dropped, and
                    ' the view is cleared with the current position.
                    If image Is Nothing Then
                        createFaceRecord = False
                        SetImageToView(Nothing, Nothing, 0, -1, position)
                        Exit While
                    End If
                    ' The extractor works on the grayscale copy, which Using disposes after each
                    ' frame.
                    grayImage = image.ToGrayscale()
                    Using grayImage
                        If createFaceRecord Then
                            Dim detectionDetails As NleDetectionDetails = Nothing
                            Dim template As NLTemplate = Nothing
                            ' The first frame after Capture opens a session: template size and
                            ' frame limit are read fresh, and counters and older clones are reset.
                            If Not enrolling Then
                                UpdateExtractorTemplateSize()
                                extractionFrameCount = Tools.LiveEnrolFrameCount

                                _extractor.ExtractStart()
                                enrolling = True
                                extractedFrames = 0
                                ClearCapturedImages()
                            End If
                            extractedFrames += 1
                            Dim extractionStatus As NleExtractionStatus = _extractor.ExtractNext(grayImage, detectionDetails)
                            ' Cloned because the original frame is disposed in the Finally at the
                            ' end of this iteration.
                            capturedImages.Add(image.Clone())
                            ' The session ends early on any nonzero status, or after the limit.
                            ' For example, with a limit of 10 and the status staying zero, the
                            ' tenth frame ends it.
                            If extractionStatus <> 0 OrElse extractedFrames >= extractionFrameCount Then
                                Dim bestFrame As Integer
                                ' ExtractEnd replaces extractionStatus with the final outcome and
                                ' reports which captured frame was best.
                                template = _extractor.ExtractEnd(bestFrame, extractionStatus)
                                If extractionStatus = NleExtractionStatus.Ok Then
                                    Dim imageToSend As NImage = capturedImages(capturedImages.Count - 1)
                                    ' If bestFrame falls outside the captured list, the clone of
                                    ' the current frame is used instead.
                                    If bestFrame < capturedImages.Count AndAlso bestFrame >= 0 Then
                                        imageToSend = capturedImages(bestFrame)
                                    End If

                                    ' The record keeps the chosen clone together with the
                                    ' detection details of the current frame. Removing the clone
                                    ' from the list keeps ClearCapturedImages from disposing it.
                                    _newRecord = New FaceRecord(template, imageToSend, New NleDetectionDetails() {detectionDetails})
                                    capturedImages.Remove(imageToSend)
                                Else
                                    _newRecord = Nothing
                                End If
                                enrolling = False
                                createFaceRecord = False
                            End If
                            ' Leftover clones are freed once the session has ended; while it
                            ' continues they are kept for ExtractEnd.
                            If Not createFaceRecord Then
                                ClearCapturedImages()
                            End If
                            ' The percentage is truncated; 5 of 10 frames gives 50. At 10 of 10 it
                            ' gives 100, which hides the progress bar.
                            SetImageToView(image.ToBitmap(), New NleDetectionDetails() {detectionDetails}, extractionStatus, CInt(Fix(extractedFrames * 100 / extractionFrameCount)), position)

                        Else
                            ' Preview path: faces are found first, then the features of each face.
                            ' The Finally shows the frame even if detection throws, and the
                            ' exception then ends the loop through the outer Catch. A percentage
                            ' of -1 keeps the progress bar hidden.
                            Dim details As NleDetectionDetails() = Nothing
                            Try
                                Dim faces As NleFace() = _extractor.DetectFaces(grayImage)
                                If faces IsNot Nothing Then
                                    details = New NleDetectionDetails(faces.Length - 1) {}
                                    For i As Integer = 0 To faces.Length - 1
                                        details(i) = _extractor.DetectFacialFeatures(grayImage, faces(i))
                                    Next
                                End If
                            Finally
                                SetImageToView(image.ToBitmap(), details, 0, -1, position)
                            End Try
                        End If
                    End Using
                Finally
                    ' Each frame is disposed here; only the clones in capturedImages outlive the
                    ' iteration.
                    If image IsNot Nothing Then image.Dispose()
                End Try
            End While
        Catch ex As Exception
            ' An error frees every held clone, reports the error and ends the loop.
            For Each img As NImage In capturedImages
                img.Dispose()
            Next
            capturedImages.Clear()

            Utilities.ShowError(ex)
        Finally
            ' An unfinished session is closed and its result discarded, then the camera or reader
            ' is stopped. Errors are swallowed here so the worker still completes normally.
            Try
                If enrolling Then
                    Dim bestFrame As Integer
                    Dim status As NleExtractionStatus
                    _extractor.ExtractEnd(bestFrame, status)
                End If
                If _camera IsNot Nothing AndAlso _camera.IsCapturing Then _camera.StopCapturing()
                If Not _fromCamera AndAlso _videoReader IsNot Nothing Then
                    _videoReader.Stop()
                End If
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Device events can arrive off the UI thread, so the handler re-invokes itself on the combo's
    ''' thread. Losing the active camera drops it and its formats.
    ''' </summary>
    Private Sub devMan_DeviceRemoved(ByVal sender As Object, ByVal e As NDeviceManagerDeviceEventArgs)
        If cbCameras.InvokeRequired Then
            cbCameras.Invoke(New OnDeviceChange(AddressOf devMan_DeviceRemoved), New Object() {sender, e})
        Else
            cbCameras.Items.Remove(e.Device)
            If _camera Is e.Device Then
                _camera = Nothing
                cbFormats.Items.Clear()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-invoked on the UI thread like removal. Selecting the first entry when none is selected
    ''' raises cbCameras_SelectedIndexChanged.
    ''' </summary>
    Private Sub devMan_DeviceAdded(ByVal sender As Object, ByVal e As NDeviceManagerDeviceEventArgs)
        If cbCameras.InvokeRequired Then
            cbCameras.Invoke(New OnDeviceChange(AddressOf devMan_DeviceAdded), New Object() {sender, e})
        Else
            cbCameras.Items.Add(e.Device)
            If cbCameras.SelectedIndex = -1 Then
                cbCameras.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub radioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Both the old and the new radio button raise this event; only the newly checked one acts.
        If TryCast(sender, RadioButton).Checked Then
            _fromCamera = rbCamera.Checked
            cbFormats.Enabled = False
            cbCameras.Enabled = _fromCamera
            chbLiveView.Enabled = _fromCamera
            btnOpenFile.Enabled = Not _fromCamera
            ' For video, StartReader enables Capture later, once a reader is running.
            btnCapture.Enabled = _fromCamera

            If _fromCamera Then
                ListAllDevices()
                ' Entering camera mode starts live view whenever a camera ends up selected.
                If _camera IsNot Nothing Then chbLiveView.Checked = True
            Else
                chbLiveView.Checked = False
            End If

            ' A panel that was visible means the mode was video: the view and slider regain its
            ' height and playback stops. Otherwise, entering video shrinks them. Switching from
            ' file to camera changes nothing.
            Dim pnlVisible As Boolean = pnlVideoControls.Visible
            pnlVideoControls.Visible = rbVideo.Checked
            If pnlVisible Then
                nlView.Height += pnlVideoControls.Height
                zoomSlider.Height += pnlVideoControls.Height
                If _videoReader IsNot Nothing Then
                    _videoReader.Stop()
                End If
            ElseIf rbVideo.Checked Then
                nlView.Height -= pnlVideoControls.Height
                zoomSlider.Height -= pnlVideoControls.Height
            End If
        End If
    End Sub

    ''' <summary>
    ''' In camera mode, ticking live view starts the worker if it is idle. The flag is then taken up
    ''' on the worker's next frame.
    ''' </summary>
    Private Sub btnCapture_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCapture.Click
        If rbCamera.Checked Then
            chbLiveView.Checked = True
        End If
        createFaceRecord = True
    End Sub

    ''' <summary>
    ''' Play resumes a paused video, otherwise restarts it from the start; with no reader it opens a
    ''' file first.
    ''' </summary>
    Private Sub btnPlay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPlay.Click
        If _videoReader IsNot Nothing Then
            If _pause Then
                _pause = False
            Else
                Try
                    _videoReader.Stop()
                    StartReader()
                Catch ex As Exception
                    Utilities.ShowError(ex)
                End Try
            End If
        Else
            OpenVideoFile()
        End If
    End Sub

    ''' <summary>
    ''' The capture loop is cancelled and waited out. DoEvents lets RunWorkerCompleted run on this
    ''' thread, and IsBusy is then polled until it clears. After that the new camera is taken, its
    ''' name remembered, its formats listed and live view restarted.
    ''' </summary>
    Private Sub cbCameras_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        If cbCameras.Items.Count = 0 Then
            _camera = Nothing
            _lastSelectedCamera = String.Empty
            Return
        End If
        CancelCapture()
        While IsCapturing
            Thread.Sleep(50)
            Application.DoEvents()
        End While

        _camera = TryCast(cbCameras.SelectedItem, NCamera)
        _lastSelectedCamera = String.Empty
        If _camera IsNot Nothing Then
            _lastSelectedCamera = _camera.DisplayName
        End If

        UpdateFormatList()
        If _fromCamera AndAlso _camera IsNot Nothing Then
            chbLiveView.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' User choices are left for the worker to apply; rebuilds of the list are ignored.
    ''' </summary>
    Private Sub cbFormats_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbFormats.SelectedIndexChanged
        If isUpdatingFormatList Then Return
        _pendingFormat = TryCast(cbFormats.SelectedItem, NVideoFormat)
    End Sub

    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStop.Click
        If _videoReader IsNot Nothing Then
            _videoReader.Stop()
        End If
        ' Clearing the pause lets a paused worker go back to reading.
        _pause = False
    End Sub

    Private Sub btnPause_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPause.Click
        _pause = Not _pause
    End Sub

    ''' <summary>
    ''' The trackbar counts milliseconds. Zero seeks to the start, and any other value v seeks to v
    ''' - 1 ms; for example, 1500 seeks to 1499 ms. The seek runs under the reader lock.
    ''' </summary>
    Private Sub trbPosition_Scroll(ByVal sender As Object, ByVal e As EventArgs) Handles trbPosition.Scroll
        SyncLock _readerLock
            If _videoReader IsNot Nothing Then
                If trbPosition.Value = 0 Then
                    _videoReader.Position = TimeSpan.Zero
                Else
                    _videoReader.Position = TimeSpan.FromMilliseconds(trbPosition.Value - 1)
                End If
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Removes the handlers added in PageOpened; the pairs must stay matched or a reopened page
    ''' receives events twice. CancelCapture only requests the stop, so the worker, which reads
    ''' the video reader, is waited for before the reader is disposed.
    ''' </summary>
    Private Sub AddFacesPage_PageClosed(ByVal page As WizardPage) Handles Me.PageClosed
        CancelCapture()
        While IsCapturing
            Thread.Sleep(50)
            Application.DoEvents()
        End While
        RemoveHandler _deviceManager.DeviceAdded, AddressOf devMan_DeviceAdded
        RemoveHandler _deviceManager.DeviceRemoved, AddressOf devMan_DeviceRemoved

        RemoveHandler _wizard.ClickNext, AddressOf wizard_ClickNext
        RemoveHandler _wizard.ClickCancel, AddressOf wizard_ClickCancel
        RemoveHandler _wizard.ClickSettings, AddressOf wizard_ClickSettings

        ' Freed only after the worker has exited, since the loop above waited for it.
        If _videoReader IsNot Nothing Then
            _videoReader.Dispose()
        End If
        _videoReader = Nothing
    End Sub

    ''' <summary>
    ''' Adds the handler pairs that PageClosed removes. With no cameras the page falls back to file
    ''' mode; otherwise it starts live view.
    ''' </summary>
    Private Sub AddFacesPage_PageOpened(ByVal page As WizardPage, ByVal canceled As Boolean) Handles Me.PageOpened
        AddHandler _deviceManager.DeviceAdded, AddressOf devMan_DeviceAdded
        AddHandler _deviceManager.DeviceRemoved, AddressOf devMan_DeviceRemoved

        ListAllDevices()
        If cbCameras.Items.Count = 0 Then
            rbFromFile.Checked = True
        Else
            chbLiveView.Checked = True
        End If

        AddHandler _wizard.ClickNext, AddressOf wizard_ClickNext
        AddHandler _wizard.ClickCancel, AddressOf wizard_ClickCancel
        AddHandler _wizard.ClickSettings, AddressOf wizard_ClickSettings

        _wizard.ButtonCancelEnabled = True
        _wizard.ButtonNextEnabled = True
        _wizard.ButtonPreviousEnabled = True
        _wizard.ButtonSettingsEnabled = True
    End Sub

    ''' <summary>
    ''' A template size changed here takes effect when the next extraction session starts.
    ''' </summary>
    Private Sub wizard_ClickSettings(ByVal sender As Object, ByVal e As EventArgs)
        SettingsForm.ShowSettingsForm(Me, SettingsForm.SettingsGroup.Extraction, "Faces")
    End Sub

    ''' <summary>
    ''' Cancel is always allowed; it only requests the capture loop to stop.
    ''' </summary>
    Private Sub wizard_ClickCancel(ByVal sender As Object, ByVal e As EventArgs, ByRef cancel As Boolean)
        cancel = False
        CancelCapture()
    End Sub

    ''' <summary>
    ''' Next is always allowed. A new record replaces any faces gathered earlier; without one,
    ''' WizardData is left as it was.
    ''' </summary>
    Private Sub wizard_ClickNext(ByVal sender As Object, ByVal e As EventArgs, ByRef cancel As Boolean)
        cancel = False
        CancelCapture()
        If _newRecord IsNot Nothing Then
            WizardData.NewFaces.Clear()
            WizardData.NewFaces.Add(_newRecord)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Only requests the stop; the worker notices at the top of its next iteration. Callers that
    ''' need it stopped must wait on IsCapturing.
    ''' </summary>
    Private Sub CancelCapture()
        If IsCapturing Then
            backgroundWorker.CancelAsync()
        End If
    End Sub

    ''' <summary>
    ''' With no filter, any file can be chosen. The old reader is disposed under the lock so that no
    ''' sample read overlaps it. Returns True once playback starts, and False on cancel or error.
    ''' </summary>
    Private Function OpenVideoFile() As Boolean
        openFileDialog.Filter = String.Empty
        If openFileDialog.ShowDialog = DialogResult.OK Then
            Try
                SyncLock _readerLock
                    If _videoReader IsNot Nothing Then
                        _videoReader.Dispose()
                    End If
                    _videoReader = New NMediaReader(openFileDialog.FileName, NMediaType.Video, False)
                End SyncLock
                StartReader()
                Return True
            Catch ex As Exception
                Utilities.ShowError(ex)
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' A one-shot extraction on the UI thread. On success the record owns the loaded image; on
    ''' failure the image is disposed after display.
    ''' </summary>
    Private Sub OpenImage()
        openFileDialog.Filter = NImages.GetOpenFileFilterString(True, False)

        If openFileDialog.ShowDialog = DialogResult.OK Then
            Try
                Dim image As NImage = NImage.FromFile(openFileDialog.FileName)
                nlView.Image = image.ToBitmap()
                Using grayImage As NGrayscaleImage = image.ToGrayscale()

                    Dim details As NleDetectionDetails = Nothing
                    Dim status As NleExtractionStatus

                    Try
                        ' If the setting cannot be read, the extractor keeps its current value.
                        _extractor.DetectAllFeaturePoints = Settings.Default.ExtractorDetectAllFeaturesNonLive
                    Catch
                    End Try
                    Dim template As NLTemplate = _extractor.Extract(grayImage, details, status)

                    If status <> NleExtractionStatus.Ok Then
                        _newRecord = Nothing
                        Utilities.ShowError("Template extraction failed: {0}", status)
                    Else
                        _newRecord = New FaceRecord(template, image, New NleDetectionDetails() {details})
                    End If
                    ' A percentage of 100 keeps the progress bar hidden, and a zero timestamp
                    ' resets the trackbar.
                    SetImageToView(image.ToBitmap(), New NleDetectionDetails() {details}, status, 100, TimeSpan.Zero)
                    If _newRecord Is Nothing Then image.Dispose()
                End Using
            Catch ex As Exception
                Utilities.ShowError(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Worker calls are posted with BeginInvoke, so the loop never waits for the UI. On the UI
    ''' thread the handler swaps and frees the previous bitmap, shows progress only strictly between
    ''' 0 and 100, and words the status text by whether a record exists.
    ''' </summary>
    Private Sub SetImageToView(ByVal image As Bitmap, ByVal details As NleDetectionDetails(), ByVal status As NleExtractionStatus, ByVal extractionPercentDone As Integer, ByVal timeStamp As TimeSpan)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New SetImageToViewDelegate(AddressOf SetImageToView), New Object() {image, details, status, extractionPercentDone, timeStamp})
        Else
            Dim prevImage As Bitmap = nlView.Image
            nlView.Image = image
            ' The old bitmap is freed only once it has been replaced, and never when the same
            ' bitmap is passed in again.
            If prevImage IsNot Nothing AndAlso prevImage IsNot image Then
                prevImage.Dispose()
            End If
            nlView.DetectionDetails = details

            If extractionPercentDone > 0 AndAlso extractionPercentDone < 100 Then
                pbExtractionProgress.Value = extractionPercentDone
                pbExtractionProgress.Visible = True
            Else
                pbExtractionProgress.Visible = False
            End If

            If _newRecord Is Nothing Then
                Dim detectionDetailsLen As Integer = 0
                If details IsNot Nothing Then detectionDetailsLen = details.Length
                lblStatus.Text = String.Format("Live view: {0} face(s) detected.", detectionDetailsLen)
            ElseIf details IsNot Nothing Then
                lblStatus.Text = String.Format("Template created. Live view: {0} face(s) detected.", details.Length)
            Else
                lblStatus.Text = "Template created."
            End If

            Select Case status
                Case NleExtractionStatus.EyesNotDetected
                    lblExtractionResult.Text = "Eyes not detected"
                Case NleExtractionStatus.FaceNotDetected
                    lblExtractionResult.Text = "Face not detected"
                Case NleExtractionStatus.FaceTooCloseToImageBorder
                    lblExtractionResult.Text = "Face too close to image border"
                Case NleExtractionStatus.GeneralizationFailed
                    lblExtractionResult.Text = "Generalization failed"
                Case NleExtractionStatus.LivenessCheckFailed
                    lblExtractionResult.Text = "Liveness check failed"
                Case NleExtractionStatus.QualityCheckFailed
                    lblExtractionResult.Text = "Quality check failed"
                Case NleExtractionStatus.QualityCheckGrayscaleDensityFailed
                    lblExtractionResult.Text = "Quality check: grayscale density failed"
                Case NleExtractionStatus.QualityCheckSharpnessFailed
                    lblExtractionResult.Text = "Quality check: sharpness failed"
                Case NleExtractionStatus.Ok
                    lblExtractionResult.Text = "Template created"
                Case NleExtractionStatus.TemplateCreationFailed
                ' TemplateCreationFailed leaves the label text unchanged, and the check below
                ' keeps that message hidden.
                Case Else
                    lblExtractionResult.Text = status.ToString()
            End Select
            ' Any other status except None shows the message and starts the timer that hides it.
            If status <> NleExtractionStatus.None AndAlso status <> NleExtractionStatus.TemplateCreationFailed Then
                lblExtractionResult.Visible = True
                tmrShowMessage.Enabled = True
            End If

            ' Camera frames carry TimeSpan.Zero, so the trackbar stays at 0. Video positions
            ' beyond the Maximum are clamped to it.
            If timeStamp = TimeSpan.Zero Then
                trbPosition.Value = 0
            Else
                If CInt(Fix(timeStamp.TotalMilliseconds)) > trbPosition.Maximum Then
                    trbPosition.Value = trbPosition.Maximum
                Else
                    trbPosition.Value = CInt(Fix(timeStamp.TotalMilliseconds))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disposes every held clone and empties the list.
    ''' </summary>
    Private Sub ClearCapturedImages()
        For Each img As NImage In capturedImages
            img.Dispose()
        Next
        capturedImages.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds the camera list. It reselects the remembered camera by display name or falls back
    ''' to the first entry, and either selection raises cbCameras_SelectedIndexChanged.
    ''' </summary>
    Private Sub ListAllDevices()
        cbCameras.Items.Clear()
        Dim selected As NDevice = Nothing

        For Each device As NDevice In _deviceManager.Devices
            cbCameras.Items.Add(device)
            If device.DisplayName = _lastSelectedCamera Then
                selected = device
            End If
        Next
        If selected IsNot Nothing Then
            cbCameras.SelectedItem = selected
        ElseIf cbCameras.Items.Count > 0 Then
            cbCameras.SelectedIndex = 0
        End If
    End Sub

    Private Sub UpdateFormatList()
        ' Drops a choice made for an earlier camera, so the worker cannot apply it to this one.
        _pendingFormat = Nothing
        isUpdatingFormatList = True
        cbFormats.BeginUpdate()
        cbFormats.Items.Clear()
        Try
            If _camera IsNot Nothing Then
                Dim format As NMediaFormat
                Dim formats As NMediaFormat() = _camera.GetFormats()

                For Each format In formats
                    cbFormats.Items.Add(format)
                Next
                ' The current format is added if the camera did not list it, then selected so the
                ' combo shows what is active.
                format = _camera.GetCurrentFormat()
                If format IsNot Nothing Then
                    Dim idx As Integer = cbFormats.Items.IndexOf(format)
                    If idx = -1 Then
                        cbFormats.Items.Add(format)
                    End If
                    cbFormats.SelectedItem = format
                End If
            End If
        Finally
            cbFormats.EndUpdate()
            isUpdatingFormatList = False
        End Try
    End Sub

    ''' <summary>
    ''' True from RunWorkerAsync until the worker has finished.
    ''' </summary>
    Private ReadOnly Property IsCapturing() As Boolean
        Get
            Return backgroundWorker.IsBusy
        End Get
    End Property


    ' Reset template size of extractor (must be done on every extraction, due to chenging template size
    ' in settings form of Identification module
    Private Sub UpdateExtractorTemplateSize()
        ' Enroll uses the enrollment size and every other scenario the identification size; an
        ' unreadable setting falls back to Medium.
        If WizardData.Scenario = WizardScenario.Enroll Then
            Try
                _extractor.TemplateSize = Settings.Default.EnrollTemplateSize

            Catch
                _extractor.TemplateSize = NleTemplateSize.Medium
            End Try
        Else
            Try
                _extractor.TemplateSize = Settings.Default.IdentificationTemplateSize
            Catch
                _extractor.TemplateSize = NleTemplateSize.Medium
            End Try
        End If

    End Sub

    Private Sub StartReader()
        ' The trackbar spans the video length in milliseconds; a 90-second video gives a Maximum
        ' of 90000.
        trbPosition.Maximum = CInt(Fix(_videoReader.Length.TotalMilliseconds))
        trbPosition.Value = 0
        ' RunWorkerAsync throws while the worker is busy, so the previous run must finish first.
        ' Its RunWorkerCompleted disables Capture for video, which is why Capture is enabled only
        ' after this wait. A paused worker only exits once the pause is lifted.
        _pause = False
        While backgroundWorker.IsBusy
            Application.DoEvents()
        End While
        ' The reader is started before the worker begins pulling samples from it.
        _videoReader.Start()
        btnCapture.Enabled = True
        backgroundWorker.RunWorkerAsync()
    End Sub

#End Region

End Class
End Namespace
