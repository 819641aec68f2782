Namespace Fingers
Partial Class AddFingerprintsPage
	Inherits WizardPage

	''' <summary> 
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer = Nothing

	''' <summary> 
	''' Clean up any resources being used.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(disposing As Boolean)
		If disposing AndAlso (components IsNot Nothing) Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.gbSource = New System.Windows.Forms.GroupBox()
		Me.rbTenPrint = New System.Windows.Forms.RadioButton()
		Me.cbScanners = New System.Windows.Forms.ComboBox()
		Me.rbFiles = New System.Windows.Forms.RadioButton()
		Me.rbScanner = New System.Windows.Forms.RadioButton()
		Me.btnCapture = New System.Windows.Forms.Button()
		Me.gbOptions = New System.Windows.Forms.GroupBox()
		Me.label2 = New System.Windows.Forms.Label()
		Me.cbImpression = New System.Windows.Forms.ComboBox()
		Me.chbRolled = New System.Windows.Forms.CheckBox()
		Me.cbScenario = New System.Windows.Forms.ComboBox()
		Me.label1 = New System.Windows.Forms.Label()
		Me.openFileDialog = New System.Windows.Forms.OpenFileDialog()
		Me.splitContainer = New System.Windows.Forms.SplitContainer()
		Me.flpMain = New System.Windows.Forms.FlowLayoutPanel()
		Me.fSelector = New Neurotec.Samples.Fingers.FingerSelector()
		Me.skipPanel = New System.Windows.Forms.Panel()
		Me.btnNext = New System.Windows.Forms.Button()
		Me.btnBack = New System.Windows.Forms.Button()
		Me.flpCapture = New System.Windows.Forms.FlowLayoutPanel()
		Me.btnLoadImage = New System.Windows.Forms.Button()
		Me.labelList = New System.Windows.Forms.Label()
		Me.enrolledFingers = New Neurotec.Samples.Fingers.FingerRecordList()
		Me.panelRecordView = New System.Windows.Forms.Panel()
		Me.cbOriginal = New System.Windows.Forms.CheckBox()
		Me.panelRecordViewInner = New System.Windows.Forms.Panel()
		Me.zoomSlider = New Neurotec.Samples.Common.HorizontalZoomSlider()
		Me.panelScanView = New System.Windows.Forms.Panel()
		Me.labelFinger1 = New System.Windows.Forms.Label()
		Me.pbImage = New System.Windows.Forms.PictureBox()
		Me.labelFinger2 = New System.Windows.Forms.Label()
		Me.labelStatus = New System.Windows.Forms.Label()
		Me.labelFinger3 = New System.Windows.Forms.Label()
		Me.labelFinger4 = New System.Windows.Forms.Label()
		Me.bwCapture = New System.ComponentModel.BackgroundWorker()
		Me.toolTipScenario = New System.Windows.Forms.ToolTip(Me.components)
		Me.toolTipScanner = New System.Windows.Forms.ToolTip(Me.components)
		Me.myContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.amputatedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.bwCaptureUnknown = New System.ComponentModel.BackgroundWorker()
		Me.toolTipCapturing = New System.Windows.Forms.ToolTip(Me.components)
		Me.splitContainer1 = New System.Windows.Forms.SplitContainer()
		Me.btnSaveImage = New System.Windows.Forms.Button()
		Me.saveFileDialog = New System.Windows.Forms.SaveFileDialog()
		Me.gbSource.SuspendLayout()
		Me.gbOptions.SuspendLayout()
		Me.splitContainer.Panel1.SuspendLayout()
		Me.splitContainer.Panel2.SuspendLayout()
		Me.splitContainer.SuspendLayout()
		Me.flpMain.SuspendLayout()
		Me.skipPanel.SuspendLayout()
		Me.flpCapture.SuspendLayout()
		Me.panelRecordView.SuspendLayout()
		Me.panelScanView.SuspendLayout()
		CType(Me.pbImage, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.myContextMenuStrip.SuspendLayout()
		Me.splitContainer1.Panel1.SuspendLayout()
		Me.splitContainer1.Panel2.SuspendLayout()
		Me.splitContainer1.SuspendLayout()
		Me.SuspendLayout()
		' 
		' gbSource
		' 
		Me.gbSource.Controls.Add(Me.rbTenPrint)
		Me.gbSource.Controls.Add(Me.cbScanners)
		Me.gbSource.Controls.Add(Me.rbFiles)
		Me.gbSource.Controls.Add(Me.rbScanner)
		Me.gbSource.Location = New System.Drawing.Point(0, 3)
		Me.gbSource.Name = "gbSource"
		Me.gbSource.Size = New System.Drawing.Size(281, 69)
		Me.gbSource.TabIndex = 11
		Me.gbSource.TabStop = False
		Me.gbSource.Text = "Source"
		' 
		' rbTenPrint
		' 
		Me.rbTenPrint.AutoSize = True
		Me.rbTenPrint.Location = New System.Drawing.Point(6, 50)
		Me.rbTenPrint.Name = "rbTenPrint"
		Me.rbTenPrint.Size = New System.Drawing.Size(91, 17)
		Me.rbTenPrint.TabIndex = 3
		Me.rbTenPrint.TabStop = True
		Me.rbTenPrint.Text = "Ten print card"
		Me.rbTenPrint.UseVisualStyleBackColor = True
		' 
		' cbScanners
		' 
		Me.cbScanners.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.cbScanners.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbScanners.FormattingEnabled = True
		Me.cbScanners.Location = New System.Drawing.Point(73, 9)
		Me.cbScanners.Name = "cbScanners"
		Me.cbScanners.Size = New System.Drawing.Size(202, 21)
		Me.cbScanners.TabIndex = 2
		' 
		' rbFiles
		' 
		Me.rbFiles.AutoSize = True
		Me.rbFiles.Location = New System.Drawing.Point(6, 31)
		Me.rbFiles.Name = "rbFiles"
		Me.rbFiles.Size = New System.Drawing.Size(41, 17)
		Me.rbFiles.TabIndex = 1
		Me.rbFiles.Text = "File"
		Me.rbFiles.UseVisualStyleBackColor = True
		' 
		' rbScanner
		' 
		Me.rbScanner.AutoSize = True
		Me.rbScanner.Checked = True
		Me.rbScanner.Location = New System.Drawing.Point(6, 13)
		Me.rbScanner.Name = "rbScanner"
		Me.rbScanner.Size = New System.Drawing.Size(65, 17)
		Me.rbScanner.TabIndex = 0
		Me.rbScanner.TabStop = True
		Me.rbScanner.Text = "Scanner"
		Me.rbScanner.UseVisualStyleBackColor = True
		' 
		' btnCapture
		' 
		Me.btnCapture.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
		Me.btnCapture.Location = New System.Drawing.Point(100, 0)
		Me.btnCapture.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
		Me.btnCapture.Name = "btnCapture"
		Me.btnCapture.Size = New System.Drawing.Size(98, 22)
		Me.btnCapture.TabIndex = 13
		Me.btnCapture.Text = "Start capturing"
		Me.btnCapture.UseVisualStyleBackColor = True
		' 
		' gbOptions
		' 
		Me.gbOptions.Controls.Add(Me.label2)
		Me.gbOptions.Controls.Add(Me.cbImpression)
		Me.gbOptions.Controls.Add(Me.chbRolled)
		Me.gbOptions.Controls.Add(Me.cbScenario)
		Me.gbOptions.Controls.Add(Me.label1)
		Me.gbOptions.Location = New System.Drawing.Point(287, 2)
		Me.gbOptions.Name = "gbOptions"
		Me.gbOptions.Size = New System.Drawing.Size(282, 70)
		Me.gbOptions.TabIndex = 12
		Me.gbOptions.TabStop = False
		Me.gbOptions.Text = "Options"
		' 
		' label2
		' 
		Me.label2.AutoSize = True
		Me.label2.Location = New System.Drawing.Point(6, 49)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(57, 13)
		Me.label2.TabIndex = 4
		Me.label2.Text = "Impression"
		' 
		' cbImpression
		' 
		Me.cbImpression.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.cbImpression.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbImpression.Enabled = False
		Me.cbImpression.FormattingEnabled = True
		Me.cbImpression.Location = New System.Drawing.Point(73, 41)
		Me.cbImpression.MaxDropDownItems = 20
		Me.cbImpression.Name = "cbImpression"
		Me.cbImpression.Size = New System.Drawing.Size(203, 21)
		Me.cbImpression.TabIndex = 3
		' 
		' chbRolled
		' 
		Me.chbRolled.AutoSize = True
		Me.chbRolled.Enabled = False
		Me.chbRolled.Location = New System.Drawing.Point(6, 29)
		Me.chbRolled.Name = "chbRolled"
		Me.chbRolled.Size = New System.Drawing.Size(62, 17)
		Me.chbRolled.TabIndex = 15
		Me.chbRolled.Text = "Is rolled"
		Me.chbRolled.UseVisualStyleBackColor = True
		' 
		' cbScenario
		' 
		Me.cbScenario.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.cbScenario.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbScenario.FormattingEnabled = True
		Me.cbScenario.Location = New System.Drawing.Point(73, 10)
		Me.cbScenario.Name = "cbScenario"
		Me.cbScenario.Size = New System.Drawing.Size(203, 21)
		Me.cbScenario.TabIndex = 2
		' 
		' label1
		' 
		Me.label1.AutoSize = True
		Me.label1.Location = New System.Drawing.Point(6, 13)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(49, 13)
		Me.label1.TabIndex = 0
		Me.label1.Text = "Scenario"
		' 
		' splitContainer
		' 
		Me.splitContainer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.splitContainer.Dock = System.Windows.Forms.DockStyle.Fill
		Me.splitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
		Me.splitContainer.IsSplitterFixed = True
		Me.splitContainer.Location = New System.Drawing.Point(0, 0)
		Me.splitContainer.Name = "splitContainer"
		' 
		' splitContainer.Panel1
		' 
		Me.splitContainer.Panel1.Controls.Add(Me.flpMain)
		' 
		' splitContainer.Panel2
		' 
		Me.splitContainer.Panel2.BackColor = System.Drawing.SystemColors.Control
		Me.splitContainer.Panel2.Controls.Add(Me.panelRecordView)
		Me.splitContainer.Panel2.Controls.Add(Me.panelScanView)
		Me.splitContainer.Size = New System.Drawing.Size(916, 406)
		Me.splitContainer.SplitterDistance = 310
		Me.splitContainer.TabIndex = 15
		' 
		' flpMain
		' 
		Me.flpMain.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles))
		Me.flpMain.AutoScroll = True
		Me.flpMain.BackColor = System.Drawing.SystemColors.Control
		Me.flpMain.Controls.Add(Me.fSelector)
		Me.flpMain.Controls.Add(Me.skipPanel)
		Me.flpMain.Controls.Add(Me.flpCapture)
		Me.flpMain.Controls.Add(Me.labelList)
		Me.flpMain.Controls.Add(Me.enrolledFingers)
		Me.flpMain.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
		Me.flpMain.Location = New System.Drawing.Point(-1, 0)
		Me.flpMain.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
		Me.flpMain.Name = "flpMain"
		Me.flpMain.Size = New System.Drawing.Size(307, 404)
		Me.flpMain.TabIndex = 14
		Me.flpMain.WrapContents = False
		' 
		' fSelector
		' 
		Me.fSelector.AmputatedFingerColor = System.Drawing.Color.DarkRed
		Me.fSelector.AutoValidate = System.Windows.Forms.AutoValidate.Disable
		Me.fSelector.BackColor = System.Drawing.SystemColors.Control
		Me.fSelector.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		Me.fSelector.DefaultMouseClicks = False
		Me.fSelector.DefaultMouseEnterLeave = True
		Me.fSelector.DrawCreases = False
		Me.fSelector.DrawFingernails = True
		Me.fSelector.EnrolledFingerColor = System.Drawing.Color.DarkGreen
		Me.fSelector.HighlightedFingerColor = System.Drawing.Color.LightSkyBlue
		Me.fSelector.Location = New System.Drawing.Point(3, 3)
		Me.fSelector.MinimumSize = New System.Drawing.Size(55, 55)
		Me.fSelector.Mode = Neurotec.Samples.Fingers.SelectorCtrlMode.Fingers
		Me.fSelector.Name = "fSelector"
		Me.fSelector.SelectedFingerColor = System.Drawing.SystemColors.ControlDark
		Me.fSelector.Size = New System.Drawing.Size(300, 150)
		Me.fSelector.TabIndex = 0
		Me.fSelector.Visible = False
		' 
		' skipPanel
		' 
		Me.skipPanel.Controls.Add(Me.btnNext)
		Me.skipPanel.Controls.Add(Me.btnBack)
		Me.skipPanel.Enabled = False
		Me.skipPanel.Location = New System.Drawing.Point(3, 159)
		Me.skipPanel.Name = "skipPanel"
		Me.skipPanel.Size = New System.Drawing.Size(295, 21)
		Me.skipPanel.TabIndex = 1
		' 
		' btnNext
		' 
		Me.btnNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(186))
		Me.btnNext.Location = New System.Drawing.Point(67, 0)
		Me.btnNext.Name = "btnNext"
		Me.btnNext.Size = New System.Drawing.Size(57, 21)
		Me.btnNext.TabIndex = 1
		Me.btnNext.Text = "Next >>"
		Me.btnNext.UseVisualStyleBackColor = True
		' 
		' btnBack
		' 
		Me.btnBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(186))
		Me.btnBack.Location = New System.Drawing.Point(3, 0)
		Me.btnBack.Name = "btnBack"
		Me.btnBack.Size = New System.Drawing.Size(58, 21)
		Me.btnBack.TabIndex = 0
		Me.btnBack.Text = "<< Back"
		Me.btnBack.UseVisualStyleBackColor = True
		' 
		' flpCapture
		' 
		Me.flpCapture.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
		Me.flpCapture.Controls.Add(Me.btnLoadImage)
		Me.flpCapture.Controls.Add(Me.btnCapture)
		Me.flpCapture.Location = New System.Drawing.Point(3, 183)
		Me.flpCapture.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
		Me.flpCapture.Name = "flpCapture"
		Me.flpCapture.Size = New System.Drawing.Size(295, 23)
		Me.flpCapture.TabIndex = 4
		' 
		' btnLoadImage
		' 
		Me.btnLoadImage.Image = My.Resources.openfolderHS
		Me.btnLoadImage.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.btnLoadImage.Location = New System.Drawing.Point(3, 0)
		Me.btnLoadImage.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
		Me.btnLoadImage.Name = "btnLoadImage"
		Me.btnLoadImage.Size = New System.Drawing.Size(91, 22)
		Me.btnLoadImage.TabIndex = 14
		Me.btnLoadImage.Text = "Open image"
		Me.btnLoadImage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.btnLoadImage.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
		Me.btnLoadImage.UseVisualStyleBackColor = True
		Me.btnLoadImage.Visible = False
		' 
		' labelList
		' 
		Me.labelList.AutoSize = True
		Me.labelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(186))
		Me.labelList.Location = New System.Drawing.Point(3, 206)
		Me.labelList.Name = "labelList"
		Me.labelList.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
		Me.labelList.Size = New System.Drawing.Size(121, 19)
		Me.labelList.TabIndex = 3
		Me.labelList.Text = "Enrolled fingers:"
		' 
		' enrolledFingers
		' 
		Me.enrolledFingers.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.enrolledFingers.Location = New System.Drawing.Point(3, 228)
		Me.enrolledFingers.Name = "enrolledFingers"
		Me.enrolledFingers.SelectedIndex = -1
		Me.enrolledFingers.Size = New System.Drawing.Size(300, 161)
		Me.enrolledFingers.TabIndex = 5
		' 
		' panelRecordView
		' 
		Me.panelRecordView.Controls.Add(Me.cbOriginal)
		Me.panelRecordView.Controls.Add(Me.panelRecordViewInner)
		Me.panelRecordView.Controls.Add(Me.zoomSlider)
		Me.panelRecordView.Location = New System.Drawing.Point(280, 3)
		Me.panelRecordView.Name = "panelRecordView"
		Me.panelRecordView.Size = New System.Drawing.Size(317, 386)
		Me.panelRecordView.TabIndex = 8
		' 
		' cbOriginal
		' 
		Me.cbOriginal.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.cbOriginal.AutoSize = True
		Me.cbOriginal.Checked = True
		Me.cbOriginal.CheckState = System.Windows.Forms.CheckState.Checked
		Me.cbOriginal.Location = New System.Drawing.Point(210, 360)
		Me.cbOriginal.Name = "cbOriginal"
		Me.cbOriginal.Size = New System.Drawing.Size(92, 17)
		Me.cbOriginal.TabIndex = 4
		Me.cbOriginal.Text = "Original image"
		Me.cbOriginal.UseVisualStyleBackColor = True
		' 
		' panelRecordViewInner
		' 
		Me.panelRecordViewInner.Anchor = (CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.panelRecordViewInner.Location = New System.Drawing.Point(0, 0)
		Me.panelRecordViewInner.Name = "panelRecordViewInner"
		Me.panelRecordViewInner.Size = New System.Drawing.Size(317, 350)
		Me.panelRecordViewInner.TabIndex = 2
		' 
		' zoomSlider
		' 
		Me.zoomSlider.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
		Me.zoomSlider.Location = New System.Drawing.Point(-3, 356)
		Me.zoomSlider.Name = "zoomSlider"
		Me.zoomSlider.Size = New System.Drawing.Size(207, 30)
		Me.zoomSlider.TabIndex = 0
		Me.zoomSlider.ZoomValue = 1F
		' 
		' panelScanView
		' 
		Me.panelScanView.Controls.Add(Me.labelFinger1)
		Me.panelScanView.Controls.Add(Me.pbImage)
		Me.panelScanView.Controls.Add(Me.labelFinger2)
		Me.panelScanView.Controls.Add(Me.labelStatus)
		Me.panelScanView.Controls.Add(Me.labelFinger3)
		Me.panelScanView.Controls.Add(Me.labelFinger4)
		Me.panelScanView.Location = New System.Drawing.Point(0, 0)
		Me.panelScanView.Name = "panelScanView"
		Me.panelScanView.Size = New System.Drawing.Size(274, 392)
		Me.panelScanView.TabIndex = 7
		' 
		' labelFinger1
		' 
		Me.labelFinger1.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
		Me.labelFinger1.AutoSize = True
		Me.labelFinger1.Location = New System.Drawing.Point(3, 364)
		Me.labelFinger1.Name = "labelFinger1"
		Me.labelFinger1.Size = New System.Drawing.Size(64, 13)
		Me.labelFinger1.TabIndex = 1
		Me.labelFinger1.Text = "labelFinger1"
		' 
		' pbImage
		' 
		Me.pbImage.Anchor = (CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.pbImage.Location = New System.Drawing.Point(3, 3)
		Me.pbImage.Name = "pbImage"
		Me.pbImage.Size = New System.Drawing.Size(268, 345)
		Me.pbImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.pbImage.TabIndex = 6
		Me.pbImage.TabStop = False
		' 
		' labelFinger2
		' 
		Me.labelFinger2.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
		Me.labelFinger2.AutoSize = True
		Me.labelFinger2.Location = New System.Drawing.Point(3, 377)
		Me.labelFinger2.Name = "labelFinger2"
		Me.labelFinger2.Size = New System.Drawing.Size(64, 13)
		Me.labelFinger2.TabIndex = 2
		Me.labelFinger2.Text = "labelFinger2"
		' 
		' labelStatus
		' 
		Me.labelStatus.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
		Me.labelStatus.AutoSize = True
		Me.labelStatus.Location = New System.Drawing.Point(3, 351)
		Me.labelStatus.Name = "labelStatus"
		Me.labelStatus.Size = New System.Drawing.Size(59, 13)
		Me.labelStatus.TabIndex = 5
		Me.labelStatus.Text = "labelStatus"
		' 
		' labelFinger3
		' 
		Me.labelFinger3.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
		Me.labelFinger3.AutoSize = True
		Me.labelFinger3.Location = New System.Drawing.Point(209, 364)
		Me.labelFinger3.Name = "labelFinger3"
		Me.labelFinger3.Size = New System.Drawing.Size(64, 13)
		Me.labelFinger3.TabIndex = 3
		Me.labelFinger3.Text = "labelFinger3"
		' 
		' labelFinger4
		' 
		Me.labelFinger4.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
		Me.labelFinger4.AutoSize = True
		Me.labelFinger4.Location = New System.Drawing.Point(209, 376)
		Me.labelFinger4.Name = "labelFinger4"
		Me.labelFinger4.Size = New System.Drawing.Size(64, 13)
		Me.labelFinger4.TabIndex = 4
		Me.labelFinger4.Text = "labelFinger4"
		' 
		' bwCapture
		' 
		Me.bwCapture.WorkerSupportsCancellation = True
		' 
		' toolTipScenario
		' 
		Me.toolTipScenario.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Warning
		Me.toolTipScenario.ToolTipTitle = "Scenario unavailable"
		' 
		' toolTipScanner
		' 
		Me.toolTipScanner.ToolTipTitle = "Scanner not available"
		' 
		' myContextMenuStrip
		' 
		Me.myContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.amputatedToolStripMenuItem})
		Me.myContextMenuStrip.Name = "contextMenuStrip"
		Me.myContextMenuStrip.Size = New System.Drawing.Size(135, 26)
		' 
		' amputatedToolStripMenuItem
		' 
		Me.amputatedToolStripMenuItem.CheckOnClick = True
		Me.amputatedToolStripMenuItem.Name = "amputatedToolStripMenuItem"
		Me.amputatedToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
		Me.amputatedToolStripMenuItem.Text = "Amputated"
		' 
		' bwCaptureUnknown
		' 
		Me.bwCaptureUnknown.WorkerSupportsCancellation = True
		' 
		' toolTipCapturing
		' 
		Me.toolTipCapturing.ToolTipTitle = "Capturing failed"
		' 
		' splitContainer1
		' 
		Me.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
		Me.splitContainer1.IsSplitterFixed = True
		Me.splitContainer1.Location = New System.Drawing.Point(0, 0)
		Me.splitContainer1.Name = "splitContainer1"
		Me.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
		' 
		' splitContainer1.Panel1
		' 
		Me.splitContainer1.Panel1.Controls.Add(Me.btnSaveImage)
		Me.splitContainer1.Panel1.Controls.Add(Me.gbSource)
		Me.splitContainer1.Panel1.Controls.Add(Me.gbOptions)
		' 
		' splitContainer1.Panel2
		' 
		Me.splitContainer1.Panel2.Controls.Add(Me.splitContainer)
		Me.splitContainer1.Size = New System.Drawing.Size(916, 482)
		Me.splitContainer1.SplitterDistance = 72
		Me.splitContainer1.TabIndex = 16
		' 
		' btnSaveImage
		' 
		Me.btnSaveImage.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
		Me.btnSaveImage.Enabled = False
		Me.btnSaveImage.Image = My.Resources.saveHS
		Me.btnSaveImage.Location = New System.Drawing.Point(820, 46)
		Me.btnSaveImage.Name = "btnSaveImage"
		Me.btnSaveImage.Size = New System.Drawing.Size(93, 23)
		Me.btnSaveImage.TabIndex = 13
		Me.btnSaveImage.Text = "Save Image"
		Me.btnSaveImage.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
		Me.btnSaveImage.UseVisualStyleBackColor = True
		' 
		' AddFingerprintsPage
		' 
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
		Me.Controls.Add(Me.splitContainer1)
		Me.Name = "AddFingerprintsPage"
		Me.PageName = "Add fingerprints"
		Me.Size = New System.Drawing.Size(916, 482)
		Me.Title = "Add fingerprints to template"
		Me.gbSource.ResumeLayout(False)
		Me.gbSource.PerformLayout()
		Me.gbOptions.ResumeLayout(False)
		Me.gbOptions.PerformLayout()
		Me.splitContainer.Panel1.ResumeLayout(False)
		Me.splitContainer.Panel2.ResumeLayout(False)
		Me.splitContainer.ResumeLayout(False)
		Me.flpMain.ResumeLayout(False)
		Me.flpMain.PerformLayout()
		Me.skipPanel.ResumeLayout(False)
		Me.flpCapture.ResumeLayout(False)
		Me.panelRecordView.ResumeLayout(False)
		Me.panelRecordView.PerformLayout()
		Me.panelScanView.ResumeLayout(False)
		Me.panelScanView.PerformLayout()
		CType(Me.pbImage, System.ComponentModel.ISupportInitialize).EndInit()
		Me.myContextMenuStrip.ResumeLayout(False)
		Me.splitContainer1.Panel1.ResumeLayout(False)
		Me.splitContainer1.Panel2.ResumeLayout(False)
		Me.splitContainer1.ResumeLayout(False)
		Me.ResumeLayout(False)
	End Sub
	Private gbSource As System.Windows.Forms.GroupBox
	Private WithEvents rbFiles As System.Windows.Forms.RadioButton
	Private WithEvents rbScanner As System.Windows.Forms.RadioButton
	Private WithEvents cbScanners As System.Windows.Forms.ComboBox
	Private gbOptions As System.Windows.Forms.GroupBox
	Private WithEvents cbScenario As System.Windows.Forms.ComboBox
	Private label1 As System.Windows.Forms.Label
	Private WithEvents btnCapture As System.Windows.Forms.Button
	Private openFileDialog As System.Windows.Forms.OpenFileDialog
	Private WithEvents rbTenPrint As System.Windows.Forms.RadioButton
	Private splitContainer As System.Windows.Forms.SplitContainer
	Private WithEvents flpMain As System.Windows.Forms.FlowLayoutPanel
	Private WithEvents bwCapture As System.ComponentModel.BackgroundWorker
	Private toolTipScenario As System.Windows.Forms.ToolTip
	Private toolTipScanner As System.Windows.Forms.ToolTip
	Private myContextMenuStrip As System.Windows.Forms.ContextMenuStrip
	Private WithEvents amputatedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Private WithEvents btnLoadImage As System.Windows.Forms.Button
	Private cbImpression As System.Windows.Forms.ComboBox
	Private label2 As System.Windows.Forms.Label
	Private WithEvents bwCaptureUnknown As System.ComponentModel.BackgroundWorker
	Private labelFinger1 As System.Windows.Forms.Label
	Private labelFinger2 As System.Windows.Forms.Label
	Private labelFinger4 As System.Windows.Forms.Label
	Private labelFinger3 As System.Windows.Forms.Label
	Private chbRolled As System.Windows.Forms.CheckBox
	Private flpCapture As System.Windows.Forms.FlowLayoutPanel
	Private WithEvents fSelector As FingerSelector
	Private skipPanel As System.Windows.Forms.Panel
	Private WithEvents btnBack As System.Windows.Forms.Button
	Private WithEvents btnNext As System.Windows.Forms.Button
	Private labelStatus As System.Windows.Forms.Label
	Private pbImage As System.Windows.Forms.PictureBox
	Private panelScanView As System.Windows.Forms.Panel
	Private toolTipCapturing As System.Windows.Forms.ToolTip
	Private panelRecordView As System.Windows.Forms.Panel
	Private WithEvents zoomSlider As Neurotec.Samples.Common.HorizontalZoomSlider
	Private splitContainer1 As System.Windows.Forms.SplitContainer
	Private labelList As System.Windows.Forms.Label
	Private WithEvents enrolledFingers As FingerRecordList
	Private panelRecordViewInner As System.Windows.Forms.Panel
	Private WithEvents cbOriginal As System.Windows.Forms.CheckBox
	Private WithEvents btnSaveImage As System.Windows.Forms.Button
	Friend WithEvents saveFileDialog As System.Windows.Forms.SaveFileDialog
End Class
End Namespace
