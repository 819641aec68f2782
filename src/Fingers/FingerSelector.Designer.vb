Namespace Fingers
Partial Class FingerSelector
	Inherits System.Windows.Forms.UserControl

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer = Nothing

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.splitContainer = New System.Windows.Forms.SplitContainer()
		Me.leftHand = New Neurotec.Samples.Fingers.FingerSelector.HandComponent()
		Me.rightHand = New Neurotec.Samples.Fingers.FingerSelector.HandComponent()
		Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
		Me.labelLeftHand = New System.Windows.Forms.Label()
		Me.labelRightHand = New System.Windows.Forms.Label()
		Me.splitContainer.Panel1.SuspendLayout()
		Me.splitContainer.Panel2.SuspendLayout()
		Me.splitContainer.SuspendLayout()
		Me.SuspendLayout()
		' 
		' splitContainer
		' 
		Me.splitContainer.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.splitContainer.IsSplitterFixed = True
		Me.splitContainer.Location = New System.Drawing.Point(0, 0)
		Me.splitContainer.Name = "splitContainer"
		' 
		' splitContainer.Panel1
		' 
		Me.splitContainer.Panel1.Controls.Add(Me.leftHand)
		' 
		' splitContainer.Panel2
		' 
		Me.splitContainer.Panel2.Controls.Add(Me.rightHand)
		Me.splitContainer.Size = New System.Drawing.Size(300, 174)
		Me.splitContainer.SplitterDistance = 148
		Me.splitContainer.TabIndex = 0
		' 
		' leftHand
		' 
		Me.leftHand.Dock = System.Windows.Forms.DockStyle.Fill
		Me.leftHand.DrawCreases = False
		Me.leftHand.Location = New System.Drawing.Point(0, 0)
		Me.leftHand.Name = "leftHand"
		Me.leftHand.Size = New System.Drawing.Size(148, 174)
		Me.leftHand.TabIndex = 0
		' 
		' rightHand
		' 
		Me.rightHand.Dock = System.Windows.Forms.DockStyle.Fill
		Me.rightHand.DrawCreases = False
		Me.rightHand.Location = New System.Drawing.Point(0, 0)
		Me.rightHand.Name = "rightHand"
		Me.rightHand.Size = New System.Drawing.Size(148, 174)
		Me.rightHand.TabIndex = 1
		' 
		' toolTip
		' 
		Me.toolTip.AutomaticDelay = 0
		Me.toolTip.ToolTipTitle = "Position:"
		' 
		' labelLeftHand
		' 
		Me.labelLeftHand.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Me.labelLeftHand.AutoSize = True
		Me.labelLeftHand.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(186))
		Me.labelLeftHand.Location = New System.Drawing.Point(38, 184)
		Me.labelLeftHand.Name = "labelLeftHand"
		Me.labelLeftHand.Size = New System.Drawing.Size(71, 16)
		Me.labelLeftHand.TabIndex = 1
		Me.labelLeftHand.Text = "Left hand"
		' 
		' labelRightHand
		' 
		Me.labelRightHand.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Me.labelRightHand.AutoSize = True
		Me.labelRightHand.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(186))
		Me.labelRightHand.Location = New System.Drawing.Point(191, 184)
		Me.labelRightHand.Name = "labelRightHand"
		Me.labelRightHand.Size = New System.Drawing.Size(82, 16)
		Me.labelRightHand.TabIndex = 2
		Me.labelRightHand.Text = "Right hand"
		' 
		' FingerSelector
		' 
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		Me.Controls.Add(Me.labelRightHand)
		Me.Controls.Add(Me.labelLeftHand)
		Me.Controls.Add(Me.splitContainer)
		Me.DoubleBuffered = True
		Me.MinimumSize = New System.Drawing.Size(55, 55)
		Me.Name = "FingerSelector"
		Me.Size = New System.Drawing.Size(300, 200)
		Me.splitContainer.Panel1.ResumeLayout(False)
		Me.splitContainer.Panel2.ResumeLayout(False)
		Me.splitContainer.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Private splitContainer As System.Windows.Forms.SplitContainer
	Private WithEvents leftHand As HandComponent
	Private WithEvents rightHand As HandComponent
	Private toolTip As ToolTip
	Private labelLeftHand As Label
	Private labelRightHand As Label
End Class
End Namespace
