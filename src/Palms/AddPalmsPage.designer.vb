Namespace Palms
Partial Class AddPalmsPage
    Inherits WizardPage

    '''<summary> 
    '''Required designer variable.
    '''</summary>
    Private components As System.ComponentModel.IContainer = Nothing

    '''<summary> 
    '''Clean up any resources being used.
    '''</summary>
    '''<param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.splitContainer = New System.Windows.Forms.SplitContainer()
        Me.cbRightHand = New System.Windows.Forms.ComboBox()
        Me.cbLeftHand = New System.Windows.Forms.ComboBox()
        Me.palmSelector = New Neurotec.Samples.Fingers.FingerSelector()
        Me.btnCapture = New System.Windows.Forms.Button()
        Me.gbOptions = New System.Windows.Forms.GroupBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.cbImpression = New System.Windows.Forms.ComboBox()
        Me.palmList = New Neurotec.Samples.Fingers.FingerRecordList()
        Me.gbSource = New System.Windows.Forms.GroupBox()
        Me.cbScanners = New System.Windows.Forms.ComboBox()
        Me.rbFiles = New System.Windows.Forms.RadioButton()
        Me.rbScanner = New System.Windows.Forms.RadioButton()
        Me.panelFView = New System.Windows.Forms.Panel()
        Me.nfView = New Neurotec.Biometrics.Gui.NFView()
        Me.zoomSlider = New Neurotec.Samples.Common.HorizontalZoomSlider()
        Me.panelScanning = New System.Windows.Forms.Panel()
        Me.labelStatus = New System.Windows.Forms.Label()
        Me.pbImage = New System.Windows.Forms.PictureBox()
        Me.bwCapture = New System.ComponentModel.BackgroundWorker()
        Me.openFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.splitContainer.Panel1.SuspendLayout()
        Me.splitContainer.Panel2.SuspendLayout()
        Me.splitContainer.SuspendLayout()
        Me.gbOptions.SuspendLayout()
        Me.gbSource.SuspendLayout()
        Me.panelFView.SuspendLayout()
        Me.panelScanning.SuspendLayout()
        CType(Me.pbImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'splitContainer
        '
        Me.splitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splitContainer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitContainer.IsSplitterFixed = True
        Me.splitContainer.Location = New System.Drawing.Point(0, 3)
        Me.splitContainer.Name = "splitContainer"
        '
        'splitContainer.Panel1
        '
        Me.splitContainer.Panel1.Controls.Add(Me.cbRightHand)
        Me.splitContainer.Panel1.Controls.Add(Me.cbLeftHand)
        Me.splitContainer.Panel1.Controls.Add(Me.palmSelector)
        Me.splitContainer.Panel1.Controls.Add(Me.btnCapture)
        Me.splitContainer.Panel1.Controls.Add(Me.gbOptions)
        Me.splitContainer.Panel1.Controls.Add(Me.palmList)
        Me.splitContainer.Panel1.Controls.Add(Me.gbSource)
        '
        'splitContainer.Panel2
        '
        Me.splitContainer.Panel2.Controls.Add(Me.panelFView)
        Me.splitContainer.Panel2.Controls.Add(Me.panelScanning)
        Me.splitContainer.Size = New System.Drawing.Size(786, 406)
        Me.splitContainer.SplitterDistance = 250
        Me.splitContainer.TabIndex = 10
        '
        'cbRightHand
        '
        Me.cbRightHand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRightHand.FormattingEnabled = True
        Me.cbRightHand.Location = New System.Drawing.Point(133, 237)
        Me.cbRightHand.Name = "cbRightHand"
        Me.cbRightHand.Size = New System.Drawing.Size(115, 21)
        Me.cbRightHand.TabIndex = 17
        '
        'cbLeftHand
        '
        Me.cbLeftHand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLeftHand.FormattingEnabled = True
        Me.cbLeftHand.Location = New System.Drawing.Point(2, 237)
        Me.cbLeftHand.Name = "cbLeftHand"
        Me.cbLeftHand.Size = New System.Drawing.Size(116, 21)
        Me.cbLeftHand.TabIndex = 16
        '
        'palmSelector
        '
        Me.palmSelector.AmputatedFingerColor = System.Drawing.Color.DarkRed
        Me.palmSelector.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.palmSelector.BackColor = System.Drawing.SystemColors.Control
        Me.palmSelector.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.palmSelector.DefaultMouseClicks = True
        Me.palmSelector.DefaultMouseEnterLeave = True
        Me.palmSelector.DrawCreases = True
        Me.palmSelector.DrawFingernails = False
        Me.palmSelector.EnrolledFingerColor = System.Drawing.Color.DarkGreen
        Me.palmSelector.HighlightedFingerColor = System.Drawing.Color.LightBlue
        Me.palmSelector.Location = New System.Drawing.Point(2, 112)
        Me.palmSelector.MinimumSize = New System.Drawing.Size(55, 55)
        Me.palmSelector.Mode = Neurotec.Samples.Fingers.SelectorCtrlMode.Fingers
        Me.palmSelector.Name = "palmSelector"
        Me.palmSelector.SelectedFingerColor = System.Drawing.SystemColors.ControlDarkDark
        Me.palmSelector.Size = New System.Drawing.Size(246, 119)
        Me.palmSelector.TabIndex = 15
        '
        'btnCapture
        '
        Me.btnCapture.Location = New System.Drawing.Point(2, 264)
        Me.btnCapture.Name = "btnCapture"
        Me.btnCapture.Size = New System.Drawing.Size(91, 23)
        Me.btnCapture.TabIndex = 4
        Me.btnCapture.Text = "Start capturing"
        Me.btnCapture.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCapture.UseVisualStyleBackColor = True
        '
        'gbOptions
        '
        Me.gbOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbOptions.Controls.Add(Me.label2)
        Me.gbOptions.Controls.Add(Me.cbImpression)
        Me.gbOptions.Location = New System.Drawing.Point(3, 64)
        Me.gbOptions.Name = "gbOptions"
        Me.gbOptions.Size = New System.Drawing.Size(243, 42)
        Me.gbOptions.TabIndex = 14
        Me.gbOptions.TabStop = False
        Me.gbOptions.Text = "Options"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(6, 16)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(57, 13)
        Me.label2.TabIndex = 4
        Me.label2.Text = "Impression"
        '
        'cbImpression
        '
        Me.cbImpression.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbImpression.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbImpression.Enabled = False
        Me.cbImpression.FormattingEnabled = True
        Me.cbImpression.Location = New System.Drawing.Point(69, 13)
        Me.cbImpression.MaxDropDownItems = 20
        Me.cbImpression.Name = "cbImpression"
        Me.cbImpression.Size = New System.Drawing.Size(168, 21)
        Me.cbImpression.TabIndex = 3
        '
        'palmList
        '
        Me.palmList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.palmList.Location = New System.Drawing.Point(-1, 293)
        Me.palmList.Name = "palmList"
        Me.palmList.SelectedIndex = -1
        Me.palmList.Size = New System.Drawing.Size(249, 113)
        Me.palmList.TabIndex = 13
        '
        'gbSource
        '
        Me.gbSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSource.Controls.Add(Me.cbScanners)
        Me.gbSource.Controls.Add(Me.rbFiles)
        Me.gbSource.Controls.Add(Me.rbScanner)
        Me.gbSource.Location = New System.Drawing.Point(3, 3)
        Me.gbSource.Name = "gbSource"
        Me.gbSource.Size = New System.Drawing.Size(242, 60)
        Me.gbSource.TabIndex = 12
        Me.gbSource.TabStop = False
        Me.gbSource.Text = "Source"
        '
        'cbScanners
        '
        Me.cbScanners.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbScanners.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbScanners.FormattingEnabled = True
        Me.cbScanners.Location = New System.Drawing.Point(73, 17)
        Me.cbScanners.Name = "cbScanners"
        Me.cbScanners.Size = New System.Drawing.Size(163, 21)
        Me.cbScanners.TabIndex = 2
        '
        'rbFiles
        '
        Me.rbFiles.AutoSize = True
        Me.rbFiles.Location = New System.Drawing.Point(6, 38)
        Me.rbFiles.Name = "rbFiles"
        Me.rbFiles.Size = New System.Drawing.Size(41, 17)
        Me.rbFiles.TabIndex = 1
        Me.rbFiles.Text = "File"
        Me.rbFiles.UseVisualStyleBackColor = True
        '
        'rbScanner
        '
        Me.rbScanner.AutoSize = True
        Me.rbScanner.Checked = True
        Me.rbScanner.Location = New System.Drawing.Point(6, 19)
        Me.rbScanner.Name = "rbScanner"
        Me.rbScanner.Size = New System.Drawing.Size(65, 17)
        Me.rbScanner.TabIndex = 0
        Me.rbScanner.TabStop = True
        Me.rbScanner.Text = "Scanner"
        Me.rbScanner.UseVisualStyleBackColor = True
        '
        'panelFView
        '
        Me.panelFView.Controls.Add(Me.nfView)
        Me.panelFView.Controls.Add(Me.zoomSlider)
        Me.panelFView.Location = New System.Drawing.Point(272, 7)
        Me.panelFView.Name = "panelFView"
        Me.panelFView.Size = New System.Drawing.Size(257, 395)
        Me.panelFView.TabIndex = 9
        '
        'nfView
        '
        Me.nfView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nfView.AutoScroll = True
        Me.nfView.BackColor = System.Drawing.SystemColors.Control
        Me.nfView.Location = New System.Drawing.Point(0, 0)
        Me.nfView.MinutiaColor = System.Drawing.Color.Red
        Me.nfView.Name = "nfView"
        Me.nfView.NeighborMinutiaColor = System.Drawing.Color.Orange
        Me.nfView.SelectedMinutiaColor = System.Drawing.Color.Magenta
        Me.nfView.SelectedSingularPointColor = System.Drawing.Color.Magenta
        Me.nfView.SingularPointColor = System.Drawing.Color.Red
        Me.nfView.Size = New System.Drawing.Size(257, 360)
        Me.nfView.TabIndex = 1
        Me.nfView.TreeColor = System.Drawing.Color.Crimson
        Me.nfView.TreeMinutiaNumberDiplayFormat = Neurotec.Biometrics.Gui.MinutiaNumberDiplayFormat.Normal
        Me.nfView.TreeMinutiaNumberFont = New System.Drawing.Font("Arial", 10.0!)
        Me.nfView.TreeWidth = 2
        '
        'zoomSlider
        '
        Me.zoomSlider.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.zoomSlider.Location = New System.Drawing.Point(1, 366)
        Me.zoomSlider.Name = "zoomSlider"
        Me.zoomSlider.Size = New System.Drawing.Size(182, 30)
        Me.zoomSlider.TabIndex = 0
        Me.zoomSlider.ZoomValue = 1.0!
        '
        'panelScanning
        '
        Me.panelScanning.Controls.Add(Me.labelStatus)
        Me.panelScanning.Controls.Add(Me.pbImage)
        Me.panelScanning.Location = New System.Drawing.Point(0, 0)
        Me.panelScanning.Name = "panelScanning"
        Me.panelScanning.Size = New System.Drawing.Size(266, 406)
        Me.panelScanning.TabIndex = 3
        '
        'labelStatus
        '
        Me.labelStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labelStatus.AutoSize = True
        Me.labelStatus.Location = New System.Drawing.Point(3, 390)
        Me.labelStatus.Name = "labelStatus"
        Me.labelStatus.Size = New System.Drawing.Size(59, 13)
        Me.labelStatus.TabIndex = 1
        Me.labelStatus.Text = "labelStatus"
        '
        'pbImage
        '
        Me.pbImage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbImage.Location = New System.Drawing.Point(0, 0)
        Me.pbImage.Name = "pbImage"
        Me.pbImage.Size = New System.Drawing.Size(266, 387)
        Me.pbImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbImage.TabIndex = 0
        Me.pbImage.TabStop = False
        '
        'bwCapture
        '
        Me.bwCapture.WorkerSupportsCancellation = True
        '
        'toolTip
        '
        Me.toolTip.ToolTipTitle = "Palm not selected"
        '
        'AddPalmsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.splitContainer)
        Me.Name = "AddPalmsPage"
        Me.PageName = "Add palms"
        Me.Size = New System.Drawing.Size(786, 409)
        Me.Title = "Add palms to template"
        Me.splitContainer.Panel1.ResumeLayout(False)
        Me.splitContainer.Panel2.ResumeLayout(False)
        Me.splitContainer.ResumeLayout(False)
        Me.gbOptions.ResumeLayout(False)
        Me.gbOptions.PerformLayout()
        Me.gbSource.ResumeLayout(False)
        Me.gbSource.PerformLayout()
        Me.panelFView.ResumeLayout(False)
        Me.panelScanning.ResumeLayout(False)
        Me.panelScanning.PerformLayout()
        CType(Me.pbImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents cbScanners As ComboBox
    Private WithEvents rbFiles As RadioButton
    Private rbScanner As RadioButton
    Private WithEvents palmList As Fingers.FingerRecordList
    Private WithEvents btnCapture As Button
    Private gbOptions As GroupBox
    Private label2 As Label
    Private WithEvents cbImpression As ComboBox
    Private WithEvents bwCapture As System.ComponentModel.BackgroundWorker
    Private openFileDialog As System.Windows.Forms.OpenFileDialog
    Private pbImage As PictureBox
    Private labelStatus As Label
    Private panelScanning As Panel
    Private panelFView As Panel
    Private nfView As Biometrics.Gui.NFView
    Private WithEvents zoomSlider As Common.HorizontalZoomSlider
    Private WithEvents palmSelector As Fingers.FingerSelector
    Private toolTip As System.Windows.Forms.ToolTip
    Private WithEvents cbRightHand As ComboBox
    Private WithEvents cbLeftHand As ComboBox
    Private splitContainer As System.Windows.Forms.SplitContainer
    Private gbSource As System.Windows.Forms.GroupBox

End Class
End Namespace
