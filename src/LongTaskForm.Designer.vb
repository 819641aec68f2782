<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LongTaskForm
	Inherits System.Windows.Forms.Form

	Private components As System.ComponentModel.IContainer

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private Sub InitializeComponent()
		Me.lblTitle = New System.Windows.Forms.Label()
		Me.progressBar = New System.Windows.Forms.ProgressBar()
		Me.backgroundWorker = New System.ComponentModel.BackgroundWorker()
		Me.SuspendLayout()
		'
		'lblTitle
		'
		Me.lblTitle.AutoSize = True
		Me.lblTitle.Location = New System.Drawing.Point(12, 12)
		Me.lblTitle.Name = "lblTitle"
		'
		'progressBar
		'
		Me.progressBar.Location = New System.Drawing.Point(12, 36)
		Me.progressBar.Name = "progressBar"
		Me.progressBar.Size = New System.Drawing.Size(268, 20)
		Me.progressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
		'
		'LongTaskForm
		'
		Me.ClientSize = New System.Drawing.Size(292, 70)
		Me.ControlBox = False
		Me.Controls.Add(Me.lblTitle)
		Me.Controls.Add(Me.progressBar)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "LongTaskForm"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub

	Private lblTitle As System.Windows.Forms.Label
	Private progressBar As System.Windows.Forms.ProgressBar
	Private WithEvents backgroundWorker As System.ComponentModel.BackgroundWorker
End Class
