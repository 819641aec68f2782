' Lets the user obtain a left and a right iris, either from an iris scanner or from image files,
' and turns each image into a template record shown in the matching IrisView. The source radio
' buttons switch between the two modes. In scanner mode the capture button fills the unscanned
' queue and starts bwCapture. That worker captures both eyes in one shot when the scanner supports
' it, otherwise one eye after another, and then extracts each image through LongTaskForm. In file
' mode each Open extracts one image directly from the click. Device and wizard handlers are
' attached in PageOpened and detached in PageClosed, and Next copies the enrolled records into
' WizardData.NewIrises.
Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Gui
Imports Neurotec.Devices
Imports Neurotec.Images
Imports System.ComponentModel

Namespace Irises
Partial Public Class AddIrisesPage
    Inherits WizardPage

    ''' <summary>
    ''' Matches the scanner's Preview signature so Scanner_Preview can re-post itself to the UI
    ''' thread through BeginInvoke.
    ''' </summary>
    Private Delegate Sub ScannerPreview(ByVal sender As Object, ByVal e As NIrisScannerPreviewEventArgs)

    ''' <summary>
    ''' Shown in lblNote while the scanner source is chosen; FromFileNote is shown for the file
    ''' source.
    ''' </summary>
    Private ReadOnly FromScannerNote As String = "NOTE: Please select irises you want to capture. In case selected scanner supports simultaneous two iris capture and both irises are selected - they will be scanned at the same time, otherwise they will be scanned in sequence. Context menu is available by clicking right mouse button on iris."
    Private ReadOnly FromFileNote As String = "NOTE: Please select iris and press open to open iris image. Context menu is available by clicking right mouse button on iris."

    ''' <summary>
    ''' Its DeviceAdded and DeviceRemoved events are subscribed only between PageOpened and
    ''' PageClosed.
    ''' </summary>
    Private devMan As NDeviceManager = Nothing
    ''' <summary>
    ''' Nothing when no scanner is listed or the chosen one was unplugged; the worker, preview
    ''' subscription and cancel all act on it.
    ''' </summary>
    Private selected As NIrisScanner = Nothing
    Private extractor As NEExtractor = Nothing

    ''' <summary>
    ''' The highlighted view: the target for the next opened file, or in scanner mode the eye being
    ''' captured, which also receives preview frames.
    ''' </summary>
    Private current As IrisView = Nothing
    ''' <summary>
    ''' Rebuilt on every capture click and consumed from the front by the worker.
    ''' </summary>
    Private unscanned As List(Of IrisView) = Nothing

    ''' <summary>
    ''' True from PrepareForCapturing until FinishCapturing; while set, iris box clicks are ignored
    ''' and the capture button acts as a stop button.
    ''' </summary>
    Private isCapturing As Boolean = False
    Private fromFile As Boolean = False

    Public Sub New()
        Me.devMan = Devices.Instance.IrisScanners

        InitializeComponent()

        ' Both eyes start selected, so a first capture queues both.
        Me.leftIrisBox.Selected = True
        Me.rightIrisBox.Selected = True

        Me.openFileDialog.Filter = NImages.GetOpenFileFilterString(True, False)

        Me.extractor = Tools.Extractor
    End Sub

    ''' <summary>
    ''' Anything other than leftIrisBox, including Nothing, yields leftIrisBox.
    ''' </summary>
    Private Function GetOther(ByVal current As IrisView) As IrisView
        Return CType(IIf(current Is leftIrisBox, rightIrisBox, leftIrisBox), IrisView)
    End Function

    Private Sub SetIrisAsActive(ByVal iris As IrisView)
        ' The capture worker calls this too; the views are changed on the UI thread.
        If InvokeRequired Then
            Invoke(New Action(Of IrisView)(AddressOf SetIrisAsActive), iris)
            Return
        End If
        ' Passing Nothing clears current and both highlights; scanner mode does this between and
        ' after captures.
        If (iris IsNot Nothing) Then
            current = iris
            current.Highlight = True
            Dim other As IrisView = GetOther(current)
            other.Highlight = False
        Else
            current = Nothing
            leftIrisBox.Highlight = False
            rightIrisBox.Highlight = False
        End If
    End Sub

    ''' <summary>
    ''' Going to file mode forces both boxes selected and, if nothing is highlighted, highlights
    ''' left unless left is already enrolled, else right. Going to scanner mode drops the highlight
    ''' and re-lists devices, which also sets whether capture is enabled.
    ''' </summary>
    Private Sub rbScanner_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbScanner.CheckedChanged
        fromFile = Not rbScanner.Checked
        cbScanners.Enabled = Not fromFile
        btnCapture.Text = CStr(IIf(fromFile, "Open", "Capture"))
        If fromFile Then
            lblNote.Text = FromFileNote
            btnCapture.Enabled = True
            rightIrisBox.Selected = True
            leftIrisBox.Selected = rightIrisBox.Selected
            If current Is Nothing Then
                If Not leftIrisBox.IsEnrolled Then
                    SetIrisAsActive(leftIrisBox)
                Else
                    SetIrisAsActive(rightIrisBox)
                End If
            End If
            btnCapture.Image = My.Resources.openfolderHS
        Else
            lblNote.Text = FromScannerNote
            btnCapture.Image = Nothing
            SetIrisAsActive(Nothing)
            ListAllDevices()
        End If
    End Sub

    ''' <summary>
    ''' Capture stays enabled only while a scanner item is chosen.
    ''' </summary>
    Private Sub cbScanners_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbScanners.SelectedIndexChanged
        selected = TryCast(cbScanners.SelectedItem, NIrisScanner)
        btnCapture.Enabled = selected IsNot Nothing
    End Sub

#Region "Iris box mouse handling"


    ''' <summary>
    ''' Left click in file mode picks the target eye; in scanner mode it toggles selection, but only
    ''' for eyes not yet enrolled. Right click opens the context menu in either mode.
    ''' </summary>
    Private Sub IrisBox_MouseClickIris(ByVal sender As Object, ByVal e As MouseEventArgs) Handles leftIrisBox.MouseClickIris, rightIrisBox.MouseClickIris
        If Not isCapturing Then
            Dim irisBox As IrisView = TryCast(sender, IrisView)
            If e.Button = MouseButtons.Left Then
                If fromFile Then
                    SetIrisAsActive(irisBox)
                Else
                    If Not irisBox.IsEnrolled Then
                        irisBox.Selected = Not irisBox.Selected
                    End If
                End If
            ElseIf e.Button = MouseButtons.Right Then
                ShowContextMenu(irisBox, e.Location)
            End If
        End If
    End Sub

#End Region

#Region "PageClosed event handling"

    ''' <summary>
    ''' Undoes every AddHandler from PageOpened, so reopening the page does not attach each handler
    ''' a second time and run it twice.
    ''' </summary>
    Private Sub AddIrisesPage_PageClosed(ByVal page As WizardPage) Handles Me.PageClosed
        RemoveHandler devMan.DeviceAdded, AddressOf devMan_DeviceAdded
        RemoveHandler devMan.DeviceRemoved, AddressOf devMan_DeviceRemoved

        RemoveHandler _wizard.ClickNext, AddressOf wizard_ClickNext
        RemoveHandler _wizard.ClickPrev, AddressOf wizard_ClickPrev
        RemoveHandler _wizard.ClickCancel, AddressOf wizard_ClickCancel
        RemoveHandler _wizard.ClickSettings, AddressOf wizard_ClickSettings
    End Sub

#End Region

#Region "PageOpened event handling"

    ''' <summary>
    ''' With no scanner found, the page falls back to the file source.
    ''' </summary>
    Private Sub AddIrisesPage_PageOpened(ByVal page As WizardPage, ByVal prevPageCanceled As Boolean) Handles Me.PageOpened
        ListAllDevices()
        If cbScanners.Items.Count = 0 Then
            rbFile.Checked = True
            btnCapture.Enabled = True
        End If

        AddHandler devMan.DeviceAdded, AddressOf devMan_DeviceAdded
        AddHandler devMan.DeviceRemoved, AddressOf devMan_DeviceRemoved

        AddHandler _wizard.ClickNext, AddressOf wizard_ClickNext
        AddHandler _wizard.ClickPrev, AddressOf wizard_ClickPrev
        AddHandler _wizard.ClickCancel, AddressOf wizard_ClickCancel
        AddHandler _wizard.ClickSettings, AddressOf wizard_ClickSettings

        _wizard.ButtonCancelEnabled = True
        _wizard.ButtonNextEnabled = True
        _wizard.ButtonPreviousEnabled = True
        _wizard.ButtonSettingsEnabled = True
    End Sub

#End Region

#Region "Wizard button handling"

    ''' <summary>
    ''' Setting cancel to False lets the wizard leave the page; any running capture is stopped
    ''' first.
    ''' </summary>
    Private Sub wizard_ClickCancel(ByVal sender As Object, ByVal e As EventArgs, ByRef cancel As Boolean)
        cancel = False
        If isCapturing Then
            CancelCapturing()
        End If
    End Sub

    ''' <summary>
    ''' NewIrises is rebuilt on every Next, so it holds only the eyes enrolled at that moment, left
    ''' before right.
    ''' </summary>
    Private Sub wizard_ClickNext(ByVal sender As Object, ByVal e As EventArgs, ByRef cancel As Boolean)
        cancel = False
        If isCapturing Then
            CancelCapturing()
        End If
        WizardData.NewIrises.Clear()
        If leftIrisBox.IsEnrolled Then
            WizardData.NewIrises.Add(leftIrisBox.Record)
        End If
        If rightIrisBox.IsEnrolled Then
            WizardData.NewIrises.Add(rightIrisBox.Record)
        End If
    End Sub

    Private Sub wizard_ClickPrev(ByVal sender As Object, ByVal e As EventArgs, ByRef cancel As Boolean)
        cancel = False
        If isCapturing Then
            CancelCapturing()
        End If
    End Sub

    Private Sub wizard_ClickSettings(ByVal sender As Object, ByVal e As EventArgs)
        SettingsForm.ShowSettingsForm(Me, SettingsForm.SettingsGroup.Extraction, "Irises")
    End Sub

#End Region

#Region "Add scanners to combobox"

    ''' <summary>
    ''' Rebuilds the list from scratch, keeping only devices whose DeviceType value has the 32 bit
    ''' set. Selecting the first item raises SelectedIndexChanged, which sets selected.
    ''' </summary>
    Private Sub ListAllDevices()
        cbScanners.Items.Clear()
        For Each dev As NDevice In devMan.Devices
            If (CInt(dev.DeviceType) And 32) = 32 Then
                cbScanners.Items.Add(dev)
            End If
        Next
        If cbScanners.Items.Count > 0 Then
            cbScanners.SelectedIndex = 0
        End If
        btnCapture.Enabled = cbScanners.Items.Count > 0
    End Sub

    ''' <summary>
    ''' Ignored in file mode. When raised off the UI thread, it re-enters itself on cbScanners'
    ''' thread with the same arguments. A removed scanner that was chosen also clears selected.
    ''' </summary>
    Private Sub devMan_DeviceRemoved(ByVal sender As Object, ByVal e As NDeviceManagerDeviceEventArgs)
        If rbFile.Checked Then
            Return
        End If
        If cbScanners.InvokeRequired Then
            cbScanners.Invoke(New OnDeviceChange(AddressOf devMan_DeviceRemoved), New Object() {sender, e})
        Else
            cbScanners.Items.Remove(e.Device)
            If selected Is e.Device Then
                selected = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same thread handling as removal; the new device is appended without changing the current
    ''' choice.
    ''' </summary>
    Private Sub devMan_DeviceAdded(ByVal sender As Object, ByVal e As NDeviceManagerDeviceEventArgs)
        If rbFile.Checked Then
            Return
        End If
        If cbScanners.InvokeRequired Then
            cbScanners.Invoke(New OnDeviceChange(AddressOf devMan_DeviceAdded), New Object() {sender, e})
        Else
            cbScanners.Items.Add(e.Device)
        End If
    End Sub

#End Region

#Region "Context menu handling"

    ''' <summary>
    ''' Tag carries the box to the menu item handlers. The first item is always enabled in file mode
    ''' and, in scanner mode, only for unenrolled eyes; remove is enabled only for enrolled eyes.
    ''' </summary>
    Private Sub ShowContextMenu(ByVal iris As IrisView, ByVal point As Point)
        myContextMenuStrip.Tag = iris
        myContextMenuStrip.Items(0).Text = CStr(IIf(Not fromFile, "Check/Uncheck", "Select iris"))
        myContextMenuStrip.Items(0).Enabled = CBool(IIf(fromFile, True, Not iris.IsEnrolled))
        myContextMenuStrip.Items(1).Enabled = iris.IsEnrolled
        myContextMenuStrip.Show(iris, point)
    End Sub

    Private Sub checkUncheckToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles checkUncheckToolStripMenuItem.Click
        Dim iris As IrisView = TryCast(myContextMenuStrip.Tag, IrisView)
        If fromFile Then
            SetIrisAsActive(iris)
        Else
            iris.Selected = Not iris.Selected
        End If
    End Sub

    ''' <summary>
    ''' Drops the box's record by setting Record to Nothing.
    ''' </summary>
    Private Sub removeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles removeToolStripMenuItem.Click
        Dim iris As IrisView = TryCast(myContextMenuStrip.Tag, IrisView)
        iris.Record = Nothing
    End Sub

#End Region

#Region "Image capturing"

    ''' <summary>
    ''' Linear search over the queued views; it throws when the scanner reports a position that none
    ''' of them has.
    ''' </summary>
    Private Function GetViewByPosition(ByVal irisViews As List(Of IrisView), ByVal position As NEPosition) As IrisView
        For Each irisView As IrisView In irisViews
            If irisView.Position = position Then
                Return irisView
            End If
        Next
        Throw New System.Exception("Specified position not found in available list!")
    End Function

    ''' <summary>
    ''' Carries one eye from capture to extraction: the image and position go in, and ExtractDoWork
    ''' fills in Record and SegmentationDetails.
    ''' </summary>
    Private Class ExtractTaskContext
        Public Property IrisView As IrisView
        Public Property Record As NERecord
        Public Property Position As NEPosition
        Public Property Image As NGrayscaleImage
        Public Property SegmentationDetails As NeeSegmentationDetails
    End Class
    Private Sub bwCapture_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles bwCapture.DoWork
        ' doubleIris becomes true only when the scanner lists position value 3 among its supported
        ' positions.
        Dim scannerPositions As NEPosition() = selected.GetSupportedPositions()
        Dim doubleIris As Boolean = False
        For Each pos As NEPosition In scannerPositions
            If pos = CType(3, NEPosition) Then
                doubleIris = True
                Exit For
            End If
        Next
        Dim irisTasks As New List(Of ExtractTaskContext)
        ' A joint capture needs at least two queued eyes plus that support; any other case takes
        ' the sequential loop.
        If unscanned.Count > 1 AndAlso doubleIris Then
            Dim image As NImage
            Dim status As NBiometricStatus
            Dim grayImage As NGrayscaleImage = Nothing
            Dim currentIris As IrisView = unscanned(0)
            SetIrisAsActive(currentIris)
            Try
                Dim attributes As NEAttributes() = Nothing
                ' One capture at position 3 returns a single image and one attribute set per
                ' detected iris. Each set's bounding box is cropped out and matched to its view by
                ' position.
                image = selected.Capture(CType(3, NEPosition), Nothing, True, -1, status, attributes)
                If status = NBiometricStatus.Ok AndAlso image IsNot Nothing Then
                    grayImage = image.ToGrayscale()
                    image.Dispose()
                    For Each attribute As NEAttributes In attributes
                        ' An empty box ends the worker before any extraction runs.
                        If attribute.BoundingRect.IsEmpty Then
                            Utilities.ShowError("Bounding rectange is empty!")
                            Return
                        End If
                        Dim task As New ExtractTaskContext
                        task.IrisView = GetViewByPosition(unscanned, attribute.Position)
                        ' Crop takes unsigned coordinates; the cropped image is copied to
                        ' grayscale and the temporary crop is disposed at End Using.
                        Using cropped As NImage = grayImage.Crop(CUInt(attribute.BoundingRect.Left), CUInt(attribute.BoundingRect.Top), CUInt(attribute.BoundingRect.Width), CUInt(attribute.BoundingRect.Height))
                            task.Image = cropped.ToGrayscale()
                        End Using
                        task.Position = attribute.Position
                        irisTasks.Add(task)
                    Next
                    grayImage.Dispose()
                End If
            Catch ex As System.Exception
                ' View properties are changed on the UI thread; the failed eye's image and record
                ' are cleared.
                Invoke(New MethodInvoker(Sub()
                                             current.Image = Nothing
                                             current.Record = Nothing
                                         End Sub))
                SetIrisAsActive(Nothing)
                Utilities.ShowError(ex)
                Return
            End Try
        Else
            Try
                ' StartSequence is called only for two or more eyes, while the Finally calls
                ' EndSequence in every case, including a single eye.
                If unscanned.Count > 1 Then
                    selected.StartSequence()
                End If

                ' Runs until the queue is empty or cancellation is requested. A capture whose
                ' status is not Ok leaves the eye at the front, so it is tried again.
                While unscanned.Count > 0 AndAlso (Not bwCapture.CancellationPending)
                    Dim image As NImage
                    Dim status As NBiometricStatus
                    Dim grayImage As NGrayscaleImage = Nothing
                    Dim currentIris As IrisView = unscanned(0)
                    SetIrisAsActive(currentIris)
                    Try
                        ' A scanner listing no positions is asked for Unknown instead of the eye's
                        ' position.
                        Dim posToUse As NEPosition = CType(
                            IIf(scannerPositions.Length > 0, currentIris.Position, NEPosition.Unknown),
                            NEPosition)
                        image = selected.Capture(posToUse, Nothing, True, -1, status)
                        If status = NBiometricStatus.Ok AndAlso image IsNot Nothing Then
                            grayImage = image.ToGrayscale()
                            Dim task As New ExtractTaskContext
                            task.IrisView = currentIris
                            task.Image = grayImage
                            task.Position = currentIris.Position
                            irisTasks.Add(task)

                            ' current was set to currentIris just above, so this removes the
                            ' captured eye from the queue.
                            unscanned.Remove(current)
                            image.Dispose()
                        ElseIf image IsNot Nothing Then
                            image.Dispose()
                        End If
                    Catch ex As System.Exception
                        Invoke(New MethodInvoker(Sub()
                                                     current.Image = Nothing
                                                     current.Record = Nothing
                                                 End Sub))
                        SetIrisAsActive(Nothing)
                        Utilities.ShowError(ex)
                        Return
                    End Try
                End While
            Finally
                selected.EndSequence()
            End Try
        End If

        ' Extraction runs after all captures, one LongTaskForm per eye with this page as owner. A
        ' failure is shown and the loop moves to the next eye. The record is assigned on the UI
        ' thread.
        For Each irisTask As ExtractTaskContext In irisTasks
            Try
                Dim res As RunWorkerCompletedEventArgs = LongTaskForm.RunLongTask("Extracting", AddressOf ExtractDoWork, irisTask, Me)
                If res.Error IsNot Nothing Then
                    Throw res.Error
                End If
                Invoke(New MethodInvoker(Sub() irisTask.IrisView.Record = New IrisRecord(irisTask.Record, irisTask.SegmentationDetails, irisTask.Image)))
                SetIrisAsActive(Nothing)
            Catch ex As System.Exception
                Utilities.ShowError(ex)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Restores the UI whether the worker finished, failed or was cancelled.
    ''' </summary>
    Private Sub bwCapture_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles bwCapture.RunWorkerCompleted
        FinishCapturing()
    End Sub

    ''' <summary>
    ''' File mode loads the image, extracts it at the highlighted eye's position, stores the record
    ''' and moves the highlight to the other eye. For example, after opening a file with left
    ''' highlighted, right becomes the target of the next Open.
    ''' </summary>
    Private Sub btnCapture_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCapture.Click
        If fromFile Then
            If openFileDialog.ShowDialog() = DialogResult.OK Then
                Dim context As New ExtractTaskContext
                Try
                    Dim iris As NImage = NImage.FromFile(openFileDialog.FileName)

                    context.Image = Utilities.ConvertImage(iris)
                    context.Position = current.Position
                    Dim res As RunWorkerCompletedEventArgs = Extract(context)
                    If res.Error IsNot Nothing Then Throw res.Error
                    current.Record = New IrisRecord(context.Record, context.SegmentationDetails, context.Image)

                    Dim other As IrisView = GetOther(current)
                    SetIrisAsActive(other)
                Catch ex As System.Exception
                    Utilities.ShowError(ex)
                End Try
            End If
        Else
            ' Queues selected, unenrolled eyes, right before left, clearing their old records. If
            ' nothing qualifies, both boxes are cleared and queued, so capturing with both
            ' enrolled rescans both. A click during capture cancels instead.
            If Not isCapturing Then
                unscanned = New List(Of IrisView)()
                If rightIrisBox.Selected AndAlso Not rightIrisBox.IsEnrolled Then
                    rightIrisBox.Record = Nothing
                    unscanned.Add(rightIrisBox)
                End If
                If leftIrisBox.Selected AndAlso Not leftIrisBox.IsEnrolled Then
                    leftIrisBox.Record = Nothing
                    unscanned.Add(leftIrisBox)
                End If

                If unscanned.Count = 0 Then
                    rightIrisBox.Record = Nothing
                    unscanned.Add(rightIrisBox)
                    leftIrisBox.Record = Nothing
                    unscanned.Add(leftIrisBox)
                End If

                PrepareForCapturing()
                bwCapture.RunWorkerAsync()
            Else
                CancelCapturing()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Frames arrive off the UI thread. BeginInvoke posts each frame without waiting for the UI,
    ''' and each previous bitmap is disposed before it is replaced.
    ''' </summary>
    Private Sub Scanner_Preview(ByVal sender As Object, ByVal e As NIrisScannerPreviewEventArgs)
        If current.InvokeRequired Then
            current.BeginInvoke(New ScannerPreview(AddressOf Scanner_Preview), New Object() {sender, e})
        Else
            If current.Image IsNot Nothing Then
                current.Image.Dispose()
            End If
            current.Image = e.Image.ToBitmap()
        End If
    End Sub

#End Region

#Region "Capture status management"

    ''' <summary>
    ''' Preview is subscribed only for this capture. The source group is disabled so the mode and
    ''' scanner cannot change mid-capture.
    ''' </summary>
    Private Sub PrepareForCapturing()
        isCapturing = True
        btnCapture.Text = "Stop capturing"
        gbSource.Enabled = False

        AddHandler selected.Preview, AddressOf Scanner_Preview
    End Sub

    ''' <summary>
    ''' The handler is removed only when a scanner is still chosen, because selected becomes Nothing
    ''' once its device is removed.
    ''' </summary>
    Private Sub FinishCapturing()
        isCapturing = False
        btnCapture.Text = CStr(IIf(fromFile, "Open", "Capture"))
        gbSource.Enabled = True
        If Not fromFile AndAlso selected IsNot Nothing Then
            RemoveHandler selected.Preview, AddressOf Scanner_Preview
        End If
    End Sub

    ''' <summary>
    ''' Scanner mode only. The method requests worker cancellation and aborts the blocking capture,
    ''' then pumps messages until the worker exits; this lets the worker's Invoke calls complete. It
    ''' then clears the partly filled view and restores the UI.
    ''' </summary>
    Private Sub CancelCapturing()
        If (Not fromFile) Then
            bwCapture.CancelAsync()
            CancelImageCapturing()

            While bwCapture.IsBusy
                Application.DoEvents()
            End While
            If current IsNot Nothing Then
                current.Record = Nothing
                current.Image = Nothing
                SetIrisAsActive(Nothing)
            End If
            FinishCapturing()
        End If
    End Sub

    ''' <summary>
    ''' Aborts the scanner capture the worker is waiting on.
    ''' </summary>
    Private Sub CancelImageCapturing()
        If selected IsNot Nothing Then selected.Cancel()
    End Sub
#End Region

    ''' <summary>
    ''' Same long task as the capture worker uses, started without an owner argument.
    ''' </summary>
    Private Function Extract(context As ExtractTaskContext) As RunWorkerCompletedEventArgs
        Return LongTaskForm.RunLongTask("Extracting", AddressOf ExtractDoWork, context)
    End Function

    ''' <summary>
    ''' Runs as LongTaskForm's work and writes its results into the shared context. Any status other
    ''' than TemplateCreated throws SampleException, which callers receive as res.Error and rethrow.
    ''' </summary>
    Private Sub ExtractDoWork(sender As Object, args As DoWorkEventArgs)
        Dim context As ExtractTaskContext = DirectCast(args.Argument, ExtractTaskContext)
        Dim segmentationDetails As NeeSegmentationDetails = Nothing

        Dim status As NeeExtractionStatus
        context.Record = Me.extractor.Extract(context.Image, context.Position, segmentationDetails, status)
        context.SegmentationDetails = segmentationDetails
        If status <> NeeExtractionStatus.TemplateCreated Then
            Throw New SampleException(String.Format("Template extraction failed: {0}", status))
        End If
    End Sub
End Class
End Namespace
