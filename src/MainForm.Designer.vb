<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
	Inherits System.Windows.Forms.Form

	Private components As System.ComponentModel.IContainer

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private Sub InitializeComponent()
		Me.btnEnroll = New System.Windows.Forms.Button()
		Me.btnIdentify = New System.Windows.Forms.Button()
		Me.btnVerify = New System.Windows.Forms.Button()
		Me.btnConnection = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'btnEnroll
		'
		Me.btnEnroll.Location = New System.Drawing.Point(12, 12)
		Me.btnEnroll.Name = "btnEnroll"
		Me.btnEnroll.Size = New System.Drawing.Size(200, 30)
		Me.btnEnroll.TabIndex = 0
		Me.btnEnroll.Text = "&Enroll"
		'
		'btnIdentify
		'
		Me.btnIdentify.Location = New System.Drawing.Point(12, 48)
		Me.btnIdentify.Name = "btnIdentify"
		Me.btnIdentify.Size = New System.Drawing.Size(200, 30)
		Me.btnIdentify.TabIndex = 1
		Me.btnIdentify.Text = "&Identify"
		'
		'btnVerify
		'
		Me.btnVerify.Location = New System.Drawing.Point(12, 84)
		Me.btnVerify.Name = "btnVerify"
		Me.btnVerify.Size = New System.Drawing.Size(200, 30)
		Me.btnVerify.TabIndex = 2
		Me.btnVerify.Text = "&Verify"
		'
		'btnConnection
		'
		Me.btnConnection.Location = New System.Drawing.Point(12, 132)
		Me.btnConnection.Name = "btnConnection"
		Me.btnConnection.Size = New System.Drawing.Size(200, 30)
		Me.btnConnection.TabIndex = 3
		Me.btnConnection.Text = "&Connection settings"
		'
		'MainForm
		'
		Me.ClientSize = New System.Drawing.Size(224, 174)
		Me.Controls.Add(Me.btnEnroll)
		Me.Controls.Add(Me.btnIdentify)
		Me.Controls.Add(Me.btnVerify)
		Me.Controls.Add(Me.btnConnection)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.Name = "MainForm"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Biometric enrollment wizard"
		Me.ResumeLayout(False)
	End Sub

	Private WithEvents btnEnroll As System.Windows.Forms.Button
	Private WithEvents btnIdentify As System.Windows.Forms.Button
	Private WithEvents btnVerify As System.Windows.Forms.Button
	Private WithEvents btnConnection As System.Windows.Forms.Button
End Class
