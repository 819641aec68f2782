Namespace Irises
Partial Class AddIrisesPage
    ''' <summary> 
    ''' Required designer variable. 
    ''' </summary> 
    Private components As System.ComponentModel.IContainer = Nothing

    ''' <summary> 
    ''' Clean up any resources being used. 
    ''' </summary> 
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param> 
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Component Designer generated code"

    ''' <summary> 
    ''' Required method for Designer support - do not modify 
    ''' the contents of this method with the code editor. 
    ''' </summary> 
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddIrisesPage))
        Me.btnCapture = New System.Windows.Forms.Button()
        Me.cbScanners = New System.Windows.Forms.ComboBox()
        Me.gbSource = New System.Windows.Forms.GroupBox()
        Me.rbFile = New System.Windows.Forms.RadioButton()
        Me.rbScanner = New System.Windows.Forms.RadioButton()
        Me.myContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.checkUncheckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.removeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.rightIrisBox = New IrisView()
        Me.leftIrisBox = New IrisView()
        Me.bwCapture = New System.ComponentModel.BackgroundWorker()
        Me.openFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.gbSource.SuspendLayout()
        Me.myContextMenuStrip.SuspendLayout()
        Me.tableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCapture
        '
        Me.btnCapture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCapture.Location = New System.Drawing.Point(644, 19)
        Me.btnCapture.Name = "btnCapture"
        Me.btnCapture.Size = New System.Drawing.Size(93, 23)
        Me.btnCapture.TabIndex = 1
        Me.btnCapture.Text = "Capture"
        Me.btnCapture.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCapture.UseVisualStyleBackColor = True
        '
        'cbScanners
        '
        Me.cbScanners.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbScanners.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbScanners.FormattingEnabled = True
        Me.cbScanners.Location = New System.Drawing.Point(79, 18)
        Me.cbScanners.Name = "cbScanners"
        Me.cbScanners.Size = New System.Drawing.Size(547, 21)
        Me.cbScanners.TabIndex = 1
        '
        'gbSource
        '
        Me.gbSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSource.Controls.Add(Me.rbFile)
        Me.gbSource.Controls.Add(Me.rbScanner)
        Me.gbSource.Controls.Add(Me.cbScanners)
        Me.gbSource.Location = New System.Drawing.Point(6, 3)
        Me.gbSource.Name = "gbSource"
        Me.gbSource.Size = New System.Drawing.Size(632, 64)
        Me.gbSource.TabIndex = 0
        Me.gbSource.TabStop = False
        Me.gbSource.Text = "Source"
        '
        'rbFile
        '
        Me.rbFile.AutoSize = True
        Me.rbFile.Location = New System.Drawing.Point(9, 42)
        Me.rbFile.Name = "rbFile"
        Me.rbFile.Size = New System.Drawing.Size(41, 17)
        Me.rbFile.TabIndex = 2
        Me.rbFile.Text = "File"
        Me.rbFile.UseVisualStyleBackColor = True
        '
        'rbScanner
        '
        Me.rbScanner.AutoSize = True
        Me.rbScanner.Checked = True
        Me.rbScanner.Location = New System.Drawing.Point(9, 19)
        Me.rbScanner.Name = "rbScanner"
        Me.rbScanner.Size = New System.Drawing.Size(65, 17)
        Me.rbScanner.TabIndex = 0
        Me.rbScanner.TabStop = True
        Me.rbScanner.Text = "Scanner"
        Me.rbScanner.UseVisualStyleBackColor = True
        '
        'myContextMenuStrip
        '
        Me.myContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.checkUncheckToolStripMenuItem, Me.removeToolStripMenuItem})
        Me.myContextMenuStrip.Name = "contextMenuStrip"
        Me.myContextMenuStrip.Size = New System.Drawing.Size(159, 48)
        '
        'checkUncheckToolStripMenuItem
        '
        Me.checkUncheckToolStripMenuItem.Name = "checkUncheckToolStripMenuItem"
        Me.checkUncheckToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.checkUncheckToolStripMenuItem.Text = "Check/Uncheck"
        '
        'removeToolStripMenuItem
        '
        Me.removeToolStripMenuItem.Name = "removeToolStripMenuItem"
        Me.removeToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.removeToolStripMenuItem.Text = "Remove"
        '
        'tableLayoutPanel1
        '
        Me.tableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tableLayoutPanel1.ColumnCount = 2
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanel1.Controls.Add(Me.rightIrisBox, 0, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.leftIrisBox, 1, 0)
        Me.tableLayoutPanel1.Location = New System.Drawing.Point(3, 106)
        Me.tableLayoutPanel1.Name = "tableLayoutPanel1"
        Me.tableLayoutPanel1.RowCount = 1
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanel1.Size = New System.Drawing.Size(737, 342)
        Me.tableLayoutPanel1.TabIndex = 3
        '
        'rightIrisBox
        '
        Me.rightIrisBox.BorderThickness = 3
        Me.rightIrisBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rightIrisBox.EnrolledColor = System.Drawing.Color.GreenYellow
        Me.rightIrisBox.Highlight = False
        Me.rightIrisBox.HiglightedColor = System.Drawing.Color.LightBlue
        Me.rightIrisBox.Image = Nothing
        Me.rightIrisBox.IrisImage = CType(resources.GetObject("rightIrisBox.IrisImage"), System.Drawing.Image)
        Me.rightIrisBox.Location = New System.Drawing.Point(3, 3)
        Me.rightIrisBox.Name = "rightIrisBox"
        Me.rightIrisBox.Position = Neurotec.Biometrics.NEPosition.Right
        Me.rightIrisBox.Record = Nothing
        Me.rightIrisBox.SegmentationDetails = Nothing
        Me.rightIrisBox.Selected = True
        Me.rightIrisBox.SelectedColor = System.Drawing.SystemColors.ActiveBorder
        Me.rightIrisBox.Size = New System.Drawing.Size(362, 336)
        Me.rightIrisBox.TabIndex = 23
        Me.rightIrisBox.Title = "Right Iris"
        Me.rightIrisBox.UnselectedColor = System.Drawing.Color.Transparent
        '
        'leftIrisBox
        '
        Me.leftIrisBox.BorderThickness = 3
        Me.leftIrisBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.leftIrisBox.EnrolledColor = System.Drawing.Color.GreenYellow
        Me.leftIrisBox.Highlight = False
        Me.leftIrisBox.HiglightedColor = System.Drawing.Color.LightBlue
        Me.leftIrisBox.Image = Nothing
        Me.leftIrisBox.IrisImage = CType(resources.GetObject("leftIrisBox.IrisImage"), System.Drawing.Image)
        Me.leftIrisBox.Location = New System.Drawing.Point(371, 3)
        Me.leftIrisBox.Name = "leftIrisBox"
        Me.leftIrisBox.Position = Neurotec.Biometrics.NEPosition.Left
        Me.leftIrisBox.Record = Nothing
        Me.leftIrisBox.SegmentationDetails = Nothing
        Me.leftIrisBox.Selected = True
        Me.leftIrisBox.SelectedColor = System.Drawing.SystemColors.ActiveBorder
        Me.leftIrisBox.Size = New System.Drawing.Size(363, 336)
        Me.leftIrisBox.TabIndex = 0
        Me.leftIrisBox.Title = "Left Iris"
        Me.leftIrisBox.UnselectedColor = System.Drawing.Color.Transparent
        '
        'bwCapture
        '
        Me.bwCapture.WorkerSupportsCancellation = True
        '
        'lblNote
        '
        Me.lblNote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNote.Location = New System.Drawing.Point(3, 70)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(734, 33)
        Me.lblNote.TabIndex = 4
        Me.lblNote.Text = resources.GetString("lblNote.Text")
        '
        'AddIrisesPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.gbSource)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.tableLayoutPanel1)
        Me.Controls.Add(Me.btnCapture)
        Me.Name = "AddIrisesPage"
        Me.PageName = "Add iris"
        Me.Size = New System.Drawing.Size(743, 451)
        Me.Title = "Add irises to template"
        Me.gbSource.ResumeLayout(False)
        Me.gbSource.PerformLayout()
        Me.myContextMenuStrip.ResumeLayout(False)
        Me.tableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Private WithEvents btnCapture As System.Windows.Forms.Button
    Private WithEvents cbScanners As System.Windows.Forms.ComboBox
    Private gbSource As System.Windows.Forms.GroupBox
    Private rbFile As System.Windows.Forms.RadioButton
    Private WithEvents rbScanner As System.Windows.Forms.RadioButton
    Private myContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Private WithEvents checkUncheckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents removeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private tableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents bwCapture As System.ComponentModel.BackgroundWorker
    Private openFileDialog As System.Windows.Forms.OpenFileDialog
    Private WithEvents leftIrisBox As IrisView
    Private lblNote As System.Windows.Forms.Label
    Private WithEvents rightIrisBox As IrisView
End Class
End Namespace
