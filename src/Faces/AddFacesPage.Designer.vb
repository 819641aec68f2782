Namespace Faces
Partial Class AddFacesPage
    Inherits Neurotec.Samples.WizardPage

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnCapture = New System.Windows.Forms.Button
        Me.cbCameras = New System.Windows.Forms.ComboBox
        Me.gbSource = New System.Windows.Forms.GroupBox
        Me.rbVideo = New System.Windows.Forms.RadioButton
        Me.cbFormats = New System.Windows.Forms.ComboBox
        Me.btnOpenFile = New System.Windows.Forms.Button
        Me.chbLiveView = New System.Windows.Forms.CheckBox
        Me.rbFromFile = New System.Windows.Forms.RadioButton
        Me.rbCamera = New System.Windows.Forms.RadioButton
        Me.backgroundWorker = New System.ComponentModel.BackgroundWorker
        Me.openFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.lblStatus = New System.Windows.Forms.Label
        Me.pbExtractionProgress = New System.Windows.Forms.ProgressBar
        Me.lblExtractionResult = New System.Windows.Forms.Label
        Me.tmrShowMessage = New System.Windows.Forms.Timer(Me.components)
        Me.zoomSlider = New Neurotec.Samples.Common.VerticalZoomSlider
        Me.nlView = New Neurotec.Biometrics.Gui.NLView
        Me.pnlVideoControls = New System.Windows.Forms.Panel
        Me.btnPause = New System.Windows.Forms.Button
        Me.btnPlay = New System.Windows.Forms.Button
        Me.btnStop = New System.Windows.Forms.Button
        Me.trbPosition = New System.Windows.Forms.TrackBar
        Me.gbSource.SuspendLayout()
        Me.pnlVideoControls.SuspendLayout()
        CType(Me.trbPosition, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCapture
        '
        Me.btnCapture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCapture.Location = New System.Drawing.Point(654, 17)
        Me.btnCapture.Name = "btnCapture"
        Me.btnCapture.Size = New System.Drawing.Size(75, 23)
        Me.btnCapture.TabIndex = 10
        Me.btnCapture.Text = "Capture"
        Me.btnCapture.UseVisualStyleBackColor = True
        '
        'cbCameras
        '
        Me.cbCameras.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbCameras.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCameras.FormattingEnabled = True
        Me.cbCameras.Location = New System.Drawing.Point(83, 19)
        Me.cbCameras.Name = "cbCameras"
        Me.cbCameras.Size = New System.Drawing.Size(307, 21)
        Me.cbCameras.TabIndex = 11
        '
        'gbSource
        '
        Me.gbSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSource.Controls.Add(Me.rbVideo)
        Me.gbSource.Controls.Add(Me.cbFormats)
        Me.gbSource.Controls.Add(Me.btnOpenFile)
        Me.gbSource.Controls.Add(Me.chbLiveView)
        Me.gbSource.Controls.Add(Me.rbFromFile)
        Me.gbSource.Controls.Add(Me.rbCamera)
        Me.gbSource.Controls.Add(Me.cbCameras)
        Me.gbSource.Controls.Add(Me.btnCapture)
        Me.gbSource.Location = New System.Drawing.Point(4, 3)
        Me.gbSource.Name = "gbSource"
        Me.gbSource.Size = New System.Drawing.Size(735, 91)
        Me.gbSource.TabIndex = 12
        Me.gbSource.TabStop = False
        Me.gbSource.Text = "Source"
        '
        'rbVideo
        '
        Me.rbVideo.AutoSize = True
        Me.rbVideo.Location = New System.Drawing.Point(6, 66)
        Me.rbVideo.Name = "rbVideo"
        Me.rbVideo.Size = New System.Drawing.Size(68, 17)
        Me.rbVideo.TabIndex = 17
        Me.rbVideo.TabStop = True
        Me.rbVideo.Text = "Video file"
        Me.rbVideo.UseVisualStyleBackColor = True
        '
        'cbFormats
        '
        Me.cbFormats.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbFormats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFormats.Enabled = False
        Me.cbFormats.FormattingEnabled = True
        Me.cbFormats.Location = New System.Drawing.Point(396, 19)
        Me.cbFormats.Name = "cbFormats"
        Me.cbFormats.Size = New System.Drawing.Size(175, 21)
        Me.cbFormats.TabIndex = 16
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenFile.Enabled = False
        Me.btnOpenFile.Image = My.Resources.Resources.openfolderHS
        Me.btnOpenFile.Location = New System.Drawing.Point(654, 46)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(75, 23)
        Me.btnOpenFile.TabIndex = 15
        Me.btnOpenFile.Text = "Open file"
        Me.btnOpenFile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnOpenFile.UseVisualStyleBackColor = True
        '
        'chbLiveView
        '
        Me.chbLiveView.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbLiveView.AutoSize = True
        Me.chbLiveView.Location = New System.Drawing.Point(577, 19)
        Me.chbLiveView.Name = "chbLiveView"
        Me.chbLiveView.Size = New System.Drawing.Size(71, 17)
        Me.chbLiveView.TabIndex = 14
        Me.chbLiveView.Text = "Live view"
        Me.chbLiveView.UseVisualStyleBackColor = True
        '
        'rbFromFile
        '
        Me.rbFromFile.AutoSize = True
        Me.rbFromFile.Location = New System.Drawing.Point(6, 43)
        Me.rbFromFile.Name = "rbFromFile"
        Me.rbFromFile.Size = New System.Drawing.Size(41, 17)
        Me.rbFromFile.TabIndex = 13
        Me.rbFromFile.TabStop = True
        Me.rbFromFile.Text = "File"
        Me.rbFromFile.UseVisualStyleBackColor = True
        '
        'rbCamera
        '
        Me.rbCamera.AutoSize = True
        Me.rbCamera.Checked = True
        Me.rbCamera.Location = New System.Drawing.Point(6, 20)
        Me.rbCamera.Name = "rbCamera"
        Me.rbCamera.Size = New System.Drawing.Size(61, 17)
        Me.rbCamera.TabIndex = 12
        Me.rbCamera.TabStop = True
        Me.rbCamera.Text = "Camera"
        Me.rbCamera.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(3, 400)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(93, 13)
        Me.lblStatus.TabIndex = 16
        Me.lblStatus.Text = "0 face(s) detected"
        '
        'pbExtractionProgress
        '
        Me.pbExtractionProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbExtractionProgress.Location = New System.Drawing.Point(536, 397)
        Me.pbExtractionProgress.Name = "pbExtractionProgress"
        Me.pbExtractionProgress.Size = New System.Drawing.Size(206, 13)
        Me.pbExtractionProgress.TabIndex = 17
        Me.pbExtractionProgress.Visible = False
        '
        'lblExtractionResult
        '
        Me.lblExtractionResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExtractionResult.ForeColor = System.Drawing.Color.Red
        Me.lblExtractionResult.Location = New System.Drawing.Point(362, 394)
        Me.lblExtractionResult.Name = "lblExtractionResult"
        Me.lblExtractionResult.Size = New System.Drawing.Size(168, 16)
        Me.lblExtractionResult.TabIndex = 18
        Me.lblExtractionResult.Text = "label2"
        Me.lblExtractionResult.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblExtractionResult.Visible = False
        '
        'tmrShowMessage
        '
        Me.tmrShowMessage.Interval = 2000
        '
        'zoomSlider
        '
        Me.zoomSlider.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.zoomSlider.Location = New System.Drawing.Point(693, 100)
        Me.zoomSlider.Name = "zoomSlider"
        Me.zoomSlider.Size = New System.Drawing.Size(46, 240)
        Me.zoomSlider.TabIndex = 19
        Me.zoomSlider.ZoomValue = 1.0!
        '
        'nlView
        '
        Me.nlView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlView.AutoScroll = True
        Me.nlView.AutoScrollMinSize = New System.Drawing.Size(1, 1)
        Me.nlView.DetectionDetails = Nothing
        Me.nlView.FaceIds = Nothing
        Me.nlView.Image = Nothing
        Me.nlView.Location = New System.Drawing.Point(4, 100)
        Me.nlView.Name = "nlView"
        Me.nlView.Size = New System.Drawing.Size(683, 240)
        Me.nlView.TabIndex = 20
        '
        'pnlVideoControls
        '
        Me.pnlVideoControls.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlVideoControls.BackColor = System.Drawing.SystemColors.Control
        Me.pnlVideoControls.Controls.Add(Me.btnPause)
        Me.pnlVideoControls.Controls.Add(Me.btnPlay)
        Me.pnlVideoControls.Controls.Add(Me.btnStop)
        Me.pnlVideoControls.Controls.Add(Me.trbPosition)
        Me.pnlVideoControls.Location = New System.Drawing.Point(4, 343)
        Me.pnlVideoControls.Name = "pnlVideoControls"
        Me.pnlVideoControls.Size = New System.Drawing.Size(735, 48)
        Me.pnlVideoControls.TabIndex = 21
        '
        'btnPause
        '
        Me.btnPause.Location = New System.Drawing.Point(80, 25)
        Me.btnPause.Name = "btnPause"
        Me.btnPause.Size = New System.Drawing.Size(75, 23)
        Me.btnPause.TabIndex = 25
        Me.btnPause.Text = "Pause"
        Me.btnPause.UseVisualStyleBackColor = True
        '
        'btnPlay
        '
        Me.btnPlay.Location = New System.Drawing.Point(-1, 25)
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.Size = New System.Drawing.Size(75, 23)
        Me.btnPlay.TabIndex = 21
        Me.btnPlay.Text = "Play"
        Me.btnPlay.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(161, 25)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(75, 23)
        Me.btnStop.TabIndex = 23
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'trbPosition
        '
        Me.trbPosition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trbPosition.BackColor = System.Drawing.SystemColors.Control
        Me.trbPosition.Location = New System.Drawing.Point(0, 3)
        Me.trbPosition.Name = "trbPosition"
        Me.trbPosition.Size = New System.Drawing.Size(735, 45)
        Me.trbPosition.SmallChange = 500
        Me.trbPosition.TabIndex = 24
        Me.trbPosition.TickFrequency = 0
        Me.trbPosition.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'AddFacesPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.pnlVideoControls)
        Me.Controls.Add(Me.zoomSlider)
        Me.Controls.Add(Me.nlView)
        Me.Controls.Add(Me.gbSource)
        Me.Controls.Add(Me.pbExtractionProgress)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblExtractionResult)
        Me.Name = "AddFacesPage"
        Me.PageName = "Add face"
        Me.Size = New System.Drawing.Size(742, 413)
        Me.Title = "Add face to template"
        Me.gbSource.ResumeLayout(False)
        Me.gbSource.PerformLayout()
        Me.pnlVideoControls.ResumeLayout(False)
        Me.pnlVideoControls.PerformLayout()
        CType(Me.trbPosition, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents btnCapture As System.Windows.Forms.Button
    Private WithEvents cbCameras As System.Windows.Forms.ComboBox
    Private gbSource As System.Windows.Forms.GroupBox
    Private WithEvents rbFromFile As System.Windows.Forms.RadioButton
    Private WithEvents rbCamera As System.Windows.Forms.RadioButton
    Private backgroundWorker As System.ComponentModel.BackgroundWorker
    Private openFileDialog As System.Windows.Forms.OpenFileDialog
    Private WithEvents chbLiveView As System.Windows.Forms.CheckBox
    Private lblStatus As System.Windows.Forms.Label
    Private pbExtractionProgress As System.Windows.Forms.ProgressBar
    Private lblExtractionResult As System.Windows.Forms.Label
    Private WithEvents btnOpenFile As System.Windows.Forms.Button
    Private WithEvents tmrShowMessage As System.Windows.Forms.Timer
    Private WithEvents zoomSlider As Neurotec.Samples.Common.VerticalZoomSlider
    Private nlView As Neurotec.Biometrics.Gui.NLView
    Private WithEvents cbFormats As System.Windows.Forms.ComboBox
    Private WithEvents rbVideo As System.Windows.Forms.RadioButton
    Private pnlVideoControls As System.Windows.Forms.Panel
    Private WithEvents btnPlay As System.Windows.Forms.Button
    Private WithEvents btnStop As System.Windows.Forms.Button
    Private WithEvents trbPosition As System.Windows.Forms.TrackBar
    Private WithEvents btnPause As System.Windows.Forms.Button
End Class
End Namespace
