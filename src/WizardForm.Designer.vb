Public Partial Class WizardForm
    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer = Nothing

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (Not components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WizardForm))
		Me.pagePanel = New System.Windows.Forms.Panel
		Me.tvPages = New System.Windows.Forms.TreeView
		Me.panel1 = New System.Windows.Forms.Panel
		Me.btnSettings = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.btnNext = New System.Windows.Forms.Button
		Me.btnPrev = New System.Windows.Forms.Button
		Me.groupBox1 = New System.Windows.Forms.GroupBox
		Me.pbLogo = New System.Windows.Forms.PictureBox
		Me.labelTitle = New System.Windows.Forms.Label
		Me.panel1.SuspendLayout()
		Me.groupBox1.SuspendLayout()
		CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'pagePanel
		'
		Me.pagePanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pagePanel.Location = New System.Drawing.Point(150, 59)
		Me.pagePanel.Name = "pagePanel"
		Me.pagePanel.Size = New System.Drawing.Size(711, 484)
		Me.pagePanel.TabIndex = 2
		'
		'tvPages
		'
		Me.tvPages.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.tvPages.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
		Me.tvPages.HideSelection = False
		Me.tvPages.Location = New System.Drawing.Point(0, 0)
		Me.tvPages.Name = "tvPages"
		Me.tvPages.Size = New System.Drawing.Size(150, 573)
		Me.tvPages.TabIndex = 3
		'
		'panel1
		'
		Me.panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.panel1.BackColor = System.Drawing.SystemColors.Control
		Me.panel1.Controls.Add(Me.btnSettings)
		Me.panel1.Controls.Add(Me.btnCancel)
		Me.panel1.Controls.Add(Me.btnNext)
		Me.panel1.Controls.Add(Me.btnPrev)
		Me.panel1.Location = New System.Drawing.Point(150, 545)
		Me.panel1.Name = "panel1"
		Me.panel1.Size = New System.Drawing.Size(710, 28)
		Me.panel1.TabIndex = 10
		'
		'btnSettings
		'
		Me.btnSettings.Location = New System.Drawing.Point(3, 2)
		Me.btnSettings.Name = "btnSettings"
		Me.btnSettings.Size = New System.Drawing.Size(75, 23)
		Me.btnSettings.TabIndex = 4
		Me.btnSettings.Text = "Settings"
		Me.btnSettings.UseVisualStyleBackColor = True
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(625, 2)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 23)
		Me.btnCancel.TabIndex = 3
		Me.btnCancel.Text = "Cancel"
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'btnNext
		'
		Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnNext.Location = New System.Drawing.Point(465, 2)
		Me.btnNext.Name = "btnNext"
		Me.btnNext.Size = New System.Drawing.Size(75, 23)
		Me.btnNext.TabIndex = 1
		Me.btnNext.Text = "&Next >"
		Me.btnNext.UseVisualStyleBackColor = True
		'
		'btnPrev
		'
		Me.btnPrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnPrev.Location = New System.Drawing.Point(384, 2)
		Me.btnPrev.Name = "btnPrev"
		Me.btnPrev.Size = New System.Drawing.Size(75, 23)
		Me.btnPrev.TabIndex = 0
		Me.btnPrev.Text = "< Pre&v"
		Me.btnPrev.UseVisualStyleBackColor = True
		'
		'groupBox1
		'
		Me.groupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.groupBox1.Controls.Add(Me.pbLogo)
		Me.groupBox1.Controls.Add(Me.labelTitle)
		Me.groupBox1.Location = New System.Drawing.Point(153, -3)
		Me.groupBox1.Name = "groupBox1"
		Me.groupBox1.Size = New System.Drawing.Size(705, 61)
		Me.groupBox1.TabIndex = 9
		Me.groupBox1.TabStop = False
		'
		'pbLogo
		'
		Me.pbLogo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pbLogo.Image = CType(resources.GetObject("pbLogo.Image"), System.Drawing.Image)
		Me.pbLogo.Location = New System.Drawing.Point(573, 10)
		Me.pbLogo.Margin = New System.Windows.Forms.Padding(1)
		Me.pbLogo.Name = "pbLogo"
		Me.pbLogo.Size = New System.Drawing.Size(128, 48)
		Me.pbLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.pbLogo.TabIndex = 8
		Me.pbLogo.TabStop = False
		'
		'labelTitle
		'
		Me.labelTitle.AutoSize = True
		Me.labelTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(186, Byte))
		Me.labelTitle.Location = New System.Drawing.Point(6, 25)
		Me.labelTitle.Name = "labelTitle"
		Me.labelTitle.Size = New System.Drawing.Size(38, 20)
		Me.labelTitle.TabIndex = 6
		Me.labelTitle.Text = "Title"
		'
		'WizardForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(861, 572)
		Me.Controls.Add(Me.groupBox1)
		Me.Controls.Add(Me.panel1)
		Me.Controls.Add(Me.tvPages)
		Me.Controls.Add(Me.pagePanel)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Name = "WizardForm"
		Me.Text = "WizardPage"
		Me.panel1.ResumeLayout(False)
		Me.groupBox1.ResumeLayout(False)
		Me.groupBox1.PerformLayout()
		CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

    End Sub
    Private WithEvents tvPages As System.Windows.Forms.TreeView
    Protected panel1 As System.Windows.Forms.Panel
	Protected WithEvents btnSettings As System.Windows.Forms.Button
	Protected btnCancel As System.Windows.Forms.Button
	Protected WithEvents btnNext As System.Windows.Forms.Button
	Protected WithEvents btnPrev As System.Windows.Forms.Button
	Protected groupBox1 As System.Windows.Forms.GroupBox
	Protected WithEvents pbLogo As System.Windows.Forms.PictureBox
	Protected labelTitle As System.Windows.Forms.Label
	Private pagePanel As System.Windows.Forms.Panel

End Class
