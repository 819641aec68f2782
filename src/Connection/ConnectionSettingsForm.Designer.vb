Namespace Connection
	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class ConnectionSettingsForm
		Inherits System.Windows.Forms.Form

		Private components As System.ComponentModel.IContainer

		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		Private Sub InitializeComponent()
			Me.gbMatcher = New System.Windows.Forms.GroupBox()
			Me.rbLocal = New System.Windows.Forms.RadioButton()
			Me.rbRemote = New System.Windows.Forms.RadioButton()
			Me.gbServer = New System.Windows.Forms.GroupBox()
			Me.lblServerAddress = New System.Windows.Forms.Label()
			Me.tbServerAddress = New System.Windows.Forms.TextBox()
			Me.lblClientPort = New System.Windows.Forms.Label()
			Me.nudClientPort = New System.Windows.Forms.NumericUpDown()
			Me.lblAdminPort = New System.Windows.Forms.Label()
			Me.nudAdminPort = New System.Windows.Forms.NumericUpDown()
			Me.btnCheckServer = New System.Windows.Forms.Button()
			Me.gbDatabase = New System.Windows.Forms.GroupBox()
			Me.lblDatabaseType = New System.Windows.Forms.Label()
			Me.cbDatabaseType = New System.Windows.Forms.ComboBox()
			Me.lblDBServer = New System.Windows.Forms.Label()
			Me.tbDBServer = New System.Windows.Forms.TextBox()
			Me.lblDBName = New System.Windows.Forms.Label()
			Me.tbDBName = New System.Windows.Forms.TextBox()
			Me.lblDBUserId = New System.Windows.Forms.Label()
			Me.tbDBUserId = New System.Windows.Forms.TextBox()
			Me.lblDBPassword = New System.Windows.Forms.Label()
			Me.tbDBPassword = New System.Windows.Forms.TextBox()
			Me.lblTable = New System.Windows.Forms.Label()
			Me.cbTable = New System.Windows.Forms.ComboBox()
			Me.lblIdColumn = New System.Windows.Forms.Label()
			Me.cbIdColumn = New System.Windows.Forms.ComboBox()
			Me.lblTemplateColumn = New System.Windows.Forms.Label()
			Me.cbTemplateColumn = New System.Windows.Forms.ComboBox()
			Me.lblHashColumn = New System.Windows.Forms.Label()
			Me.cbHashColumn = New System.Windows.Forms.ComboBox()
			Me.btnCheckDatabase = New System.Windows.Forms.Button()
			Me.btnOK = New System.Windows.Forms.Button()
			Me.btnCancel = New System.Windows.Forms.Button()
			Me.gbMatcher.SuspendLayout()
			Me.gbServer.SuspendLayout()
			Me.gbDatabase.SuspendLayout()
			CType(Me.nudClientPort, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.nudAdminPort, System.ComponentModel.ISupportInitialize).BeginInit()
			Me.SuspendLayout()
			'
			'gbMatcher
			'
			Me.gbMatcher.Controls.Add(Me.rbLocal)
			Me.gbMatcher.Controls.Add(Me.rbRemote)
			Me.gbMatcher.Location = New System.Drawing.Point(12, 12)
			Me.gbMatcher.Size = New System.Drawing.Size(400, 72)
			Me.gbMatcher.Text = "Matcher"
			Me.gbMatcher.Name = "gbMatcher"
			Me.gbMatcher.TabIndex = 0
			'
			'rbLocal
			'
			Me.rbLocal.AutoSize = True
			Me.rbLocal.Location = New System.Drawing.Point(12, 20)
			Me.rbLocal.Text = "Local matcher and database"
			Me.rbLocal.Name = "rbLocal"
			Me.rbLocal.TabIndex = 1
			'
			'rbRemote
			'
			Me.rbRemote.AutoSize = True
			Me.rbRemote.Location = New System.Drawing.Point(12, 44)
			Me.rbRemote.Text = "Remote matching server"
			Me.rbRemote.Name = "rbRemote"
			Me.rbRemote.TabIndex = 2
			'
			'gbServer
			'
			Me.gbServer.Controls.Add(Me.lblServerAddress)
			Me.gbServer.Controls.Add(Me.tbServerAddress)
			Me.gbServer.Controls.Add(Me.lblClientPort)
			Me.gbServer.Controls.Add(Me.nudClientPort)
			Me.gbServer.Controls.Add(Me.lblAdminPort)
			Me.gbServer.Controls.Add(Me.nudAdminPort)
			Me.gbServer.Controls.Add(Me.btnCheckServer)
			Me.gbServer.Location = New System.Drawing.Point(12, 90)
			Me.gbServer.Size = New System.Drawing.Size(400, 112)
			Me.gbServer.Text = "Matching server"
			Me.gbServer.Name = "gbServer"
			Me.gbServer.TabIndex = 3
			'
			'lblServerAddress
			'
			Me.lblServerAddress.AutoSize = True
			Me.lblServerAddress.Location = New System.Drawing.Point(12, 25)
			Me.lblServerAddress.Text = "Server address:"
			Me.lblServerAddress.Name = "lblServerAddress"
			Me.lblServerAddress.TabIndex = 4
			'
			'tbServerAddress
			'
			Me.tbServerAddress.Location = New System.Drawing.Point(130, 22)
			Me.tbServerAddress.Size = New System.Drawing.Size(258, 20)
			Me.tbServerAddress.Name = "tbServerAddress"
			Me.tbServerAddress.TabIndex = 5
			'
			'lblClientPort
			'
			Me.lblClientPort.AutoSize = True
			Me.lblClientPort.Location = New System.Drawing.Point(12, 52)
			Me.lblClientPort.Text = "Client port:"
			Me.lblClientPort.Name = "lblClientPort"
			Me.lblClientPort.TabIndex = 6
			'
			'nudClientPort
			'
			Me.nudClientPort.Location = New System.Drawing.Point(130, 49)
			Me.nudClientPort.Size = New System.Drawing.Size(80, 20)
			Me.nudClientPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
			Me.nudClientPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
			Me.nudClientPort.Name = "nudClientPort"
			Me.nudClientPort.TabIndex = 7
			'
			'lblAdminPort
			'
			Me.lblAdminPort.AutoSize = True
			Me.lblAdminPort.Location = New System.Drawing.Point(12, 79)
			Me.lblAdminPort.Text = "Admin port:"
			Me.lblAdminPort.Name = "lblAdminPort"
			Me.lblAdminPort.TabIndex = 8
			'
			'nudAdminPort
			'
			Me.nudAdminPort.Location = New System.Drawing.Point(130, 76)
			Me.nudAdminPort.Size = New System.Drawing.Size(80, 20)
			Me.nudAdminPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
			Me.nudAdminPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
			Me.nudAdminPort.Name = "nudAdminPort"
			Me.nudAdminPort.TabIndex = 9
			'
			'btnCheckServer
			'
			Me.btnCheckServer.Location = New System.Drawing.Point(268, 74)
			Me.btnCheckServer.Size = New System.Drawing.Size(120, 24)
			Me.btnCheckServer.Text = "Check server"
			Me.btnCheckServer.Name = "btnCheckServer"
			Me.btnCheckServer.TabIndex = 10
			'
			'gbDatabase
			'
			Me.gbDatabase.Controls.Add(Me.lblDatabaseType)
			Me.gbDatabase.Controls.Add(Me.cbDatabaseType)
			Me.gbDatabase.Controls.Add(Me.lblDBServer)
			Me.gbDatabase.Controls.Add(Me.tbDBServer)
			Me.gbDatabase.Controls.Add(Me.lblDBName)
			Me.gbDatabase.Controls.Add(Me.tbDBName)
			Me.gbDatabase.Controls.Add(Me.lblDBUserId)
			Me.gbDatabase.Controls.Add(Me.tbDBUserId)
			Me.gbDatabase.Controls.Add(Me.lblDBPassword)
			Me.gbDatabase.Controls.Add(Me.tbDBPassword)
			Me.gbDatabase.Controls.Add(Me.lblTable)
			Me.gbDatabase.Controls.Add(Me.cbTable)
			Me.gbDatabase.Controls.Add(Me.lblIdColumn)
			Me.gbDatabase.Controls.Add(Me.cbIdColumn)
			Me.gbDatabase.Controls.Add(Me.lblTemplateColumn)
			Me.gbDatabase.Controls.Add(Me.cbTemplateColumn)
			Me.gbDatabase.Controls.Add(Me.lblHashColumn)
			Me.gbDatabase.Controls.Add(Me.cbHashColumn)
			Me.gbDatabase.Controls.Add(Me.btnCheckDatabase)
			Me.gbDatabase.Location = New System.Drawing.Point(12, 208)
			Me.gbDatabase.Size = New System.Drawing.Size(400, 300)
			Me.gbDatabase.Text = "Database"
			Me.gbDatabase.Name = "gbDatabase"
			Me.gbDatabase.TabIndex = 11
			'
			'lblDatabaseType
			'
			Me.lblDatabaseType.AutoSize = True
			Me.lblDatabaseType.Location = New System.Drawing.Point(12, 25)
			Me.lblDatabaseType.Text = "Database type:"
			Me.lblDatabaseType.Name = "lblDatabaseType"
			Me.lblDatabaseType.TabIndex = 12
			'
			'cbDatabaseType
			'
			Me.cbDatabaseType.Location = New System.Drawing.Point(150, 22)
			Me.cbDatabaseType.Size = New System.Drawing.Size(238, 21)
			Me.cbDatabaseType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
			Me.cbDatabaseType.Name = "cbDatabaseType"
			Me.cbDatabaseType.TabIndex = 13
			'
			'lblDBServer
			'
			Me.lblDBServer.AutoSize = True
			Me.lblDBServer.Location = New System.Drawing.Point(12, 52)
			Me.lblDBServer.Text = "Server (DSN for Odbc):"
			Me.lblDBServer.Name = "lblDBServer"
			Me.lblDBServer.TabIndex = 14
			'
			'tbDBServer
			'
			Me.tbDBServer.Location = New System.Drawing.Point(150, 49)
			Me.tbDBServer.Size = New System.Drawing.Size(238, 21)
			Me.tbDBServer.Name = "tbDBServer"
			Me.tbDBServer.TabIndex = 15
			'
			'lblDBName
			'
			Me.lblDBName.AutoSize = True
			Me.lblDBName.Location = New System.Drawing.Point(12, 79)
			Me.lblDBName.Text = "Database:"
			Me.lblDBName.Name = "lblDBName"
			Me.lblDBName.TabIndex = 16
			'
			'tbDBName
			'
			Me.tbDBName.Location = New System.Drawing.Point(150, 76)
			Me.tbDBName.Size = New System.Drawing.Size(238, 21)
			Me.tbDBName.Name = "tbDBName"
			Me.tbDBName.TabIndex = 17
			'
			'lblDBUserId
			'
			Me.lblDBUserId.AutoSize = True
			Me.lblDBUserId.Location = New System.Drawing.Point(12, 106)
			Me.lblDBUserId.Text = "User:"
			Me.lblDBUserId.Name = "lblDBUserId"
			Me.lblDBUserId.TabIndex = 18
			'
			'tbDBUserId
			'
			Me.tbDBUserId.Location = New System.Drawing.Point(150, 103)
			Me.tbDBUserId.Size = New System.Drawing.Size(238, 21)
			Me.tbDBUserId.Name = "tbDBUserId"
			Me.tbDBUserId.TabIndex = 19
			'
			'lblDBPassword
			'
			Me.lblDBPassword.AutoSize = True
			Me.lblDBPassword.Location = New System.Drawing.Point(12, 133)
			Me.lblDBPassword.Text = "Password:"
			Me.lblDBPassword.Name = "lblDBPassword"
			Me.lblDBPassword.TabIndex = 20
			'
			'tbDBPassword
			'
			Me.tbDBPassword.Location = New System.Drawing.Point(150, 130)
			Me.tbDBPassword.Size = New System.Drawing.Size(238, 21)
			Me.tbDBPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
			Me.tbDBPassword.Name = "tbDBPassword"
			Me.tbDBPassword.TabIndex = 21
			'
			'lblTable
			'
			Me.lblTable.AutoSize = True
			Me.lblTable.Location = New System.Drawing.Point(12, 160)
			Me.lblTable.Text = "Table:"
			Me.lblTable.Name = "lblTable"
			Me.lblTable.TabIndex = 22
			'
			'cbTable
			'
			Me.cbTable.Location = New System.Drawing.Point(150, 157)
			Me.cbTable.Size = New System.Drawing.Size(238, 21)
			Me.cbTable.Name = "cbTable"
			Me.cbTable.TabIndex = 23
			'
			'lblIdColumn
			'
			Me.lblIdColumn.AutoSize = True
			Me.lblIdColumn.Location = New System.Drawing.Point(12, 187)
			Me.lblIdColumn.Text = "ID column:"
			Me.lblIdColumn.Name = "lblIdColumn"
			Me.lblIdColumn.TabIndex = 24
			'
			'cbIdColumn
			'
			Me.cbIdColumn.Location = New System.Drawing.Point(150, 184)
			Me.cbIdColumn.Size = New System.Drawing.Size(238, 21)
			Me.cbIdColumn.Name = "cbIdColumn"
			Me.cbIdColumn.TabIndex = 25
			'
			'lblTemplateColumn
			'
			Me.lblTemplateColumn.AutoSize = True
			Me.lblTemplateColumn.Location = New System.Drawing.Point(12, 214)
			Me.lblTemplateColumn.Text = "Template column:"
			Me.lblTemplateColumn.Name = "lblTemplateColumn"
			Me.lblTemplateColumn.TabIndex = 26
			'
			'cbTemplateColumn
			'
			Me.cbTemplateColumn.Location = New System.Drawing.Point(150, 211)
			Me.cbTemplateColumn.Size = New System.Drawing.Size(238, 21)
			Me.cbTemplateColumn.Name = "cbTemplateColumn"
			Me.cbTemplateColumn.TabIndex = 27
			'
			'lblHashColumn
			'
			Me.lblHashColumn.AutoSize = True
			Me.lblHashColumn.Location = New System.Drawing.Point(12, 241)
			Me.lblHashColumn.Text = "Hash column:"
			Me.lblHashColumn.Name = "lblHashColumn"
			Me.lblHashColumn.TabIndex = 28
			'
			'cbHashColumn
			'
			Me.cbHashColumn.Location = New System.Drawing.Point(150, 238)
			Me.cbHashColumn.Size = New System.Drawing.Size(238, 21)
			Me.cbHashColumn.Name = "cbHashColumn"
			Me.cbHashColumn.TabIndex = 29
			'
			'btnCheckDatabase
			'
			Me.btnCheckDatabase.Location = New System.Drawing.Point(268, 265)
			Me.btnCheckDatabase.Size = New System.Drawing.Size(120, 24)
			Me.btnCheckDatabase.Text = "Check database"
			Me.btnCheckDatabase.Name = "btnCheckDatabase"
			Me.btnCheckDatabase.TabIndex = 30
			'
			'btnOK
			'
			Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
			Me.btnOK.Location = New System.Drawing.Point(256, 518)
			Me.btnOK.Size = New System.Drawing.Size(75, 24)
			Me.btnOK.Text = "OK"
			Me.btnOK.Name = "btnOK"
			Me.btnOK.TabIndex = 31
			'
			'btnCancel
			'
			Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
			Me.btnCancel.Location = New System.Drawing.Point(337, 518)
			Me.btnCancel.Size = New System.Drawing.Size(75, 24)
			Me.btnCancel.Text = "Cancel"
			Me.btnCancel.Name = "btnCancel"
			Me.btnCancel.TabIndex = 32
			'
			'ConnectionSettingsForm
			'
			Me.AcceptButton = Me.btnOK
			Me.CancelButton = Me.btnCancel
			Me.ClientSize = New System.Drawing.Size(424, 554)
			Me.Controls.Add(Me.gbMatcher)
			Me.Controls.Add(Me.gbServer)
			Me.Controls.Add(Me.gbDatabase)
			Me.Controls.Add(Me.btnOK)
			Me.Controls.Add(Me.btnCancel)
			Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
			Me.MaximizeBox = False
			Me.MinimizeBox = False
			Me.Name = "ConnectionSettingsForm"
			Me.ShowInTaskbar = False
			Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
			Me.Text = "Connection settings"
			CType(Me.nudClientPort, System.ComponentModel.ISupportInitialize).EndInit()
			CType(Me.nudAdminPort, System.ComponentModel.ISupportInitialize).EndInit()
			Me.gbMatcher.ResumeLayout(False)
			Me.gbMatcher.PerformLayout()
			Me.gbServer.ResumeLayout(False)
			Me.gbServer.PerformLayout()
			Me.gbDatabase.ResumeLayout(False)
			Me.gbDatabase.PerformLayout()
			Me.ResumeLayout(False)
		End Sub

		Private gbMatcher As System.Windows.Forms.GroupBox
		Private rbLocal As System.Windows.Forms.RadioButton
		Private WithEvents rbRemote As System.Windows.Forms.RadioButton
		Private gbServer As System.Windows.Forms.GroupBox
		Private lblServerAddress As System.Windows.Forms.Label
		Private tbServerAddress As System.Windows.Forms.TextBox
		Private lblClientPort As System.Windows.Forms.Label
		Private nudClientPort As System.Windows.Forms.NumericUpDown
		Private lblAdminPort As System.Windows.Forms.Label
		Private nudAdminPort As System.Windows.Forms.NumericUpDown
		Private WithEvents btnCheckServer As System.Windows.Forms.Button
		Private gbDatabase As System.Windows.Forms.GroupBox
		Private lblDatabaseType As System.Windows.Forms.Label
		Private WithEvents cbDatabaseType As System.Windows.Forms.ComboBox
		Private lblDBServer As System.Windows.Forms.Label
		Private tbDBServer As System.Windows.Forms.TextBox
		Private lblDBName As System.Windows.Forms.Label
		Private tbDBName As System.Windows.Forms.TextBox
		Private lblDBUserId As System.Windows.Forms.Label
		Private tbDBUserId As System.Windows.Forms.TextBox
		Private lblDBPassword As System.Windows.Forms.Label
		Private tbDBPassword As System.Windows.Forms.TextBox
		Private lblTable As System.Windows.Forms.Label
		Private WithEvents cbTable As System.Windows.Forms.ComboBox
		Private lblIdColumn As System.Windows.Forms.Label
		Private WithEvents cbIdColumn As System.Windows.Forms.ComboBox
		Private lblTemplateColumn As System.Windows.Forms.Label
		Private WithEvents cbTemplateColumn As System.Windows.Forms.ComboBox
		Private lblHashColumn As System.Windows.Forms.Label
		Private WithEvents cbHashColumn As System.Windows.Forms.ComboBox
		Private WithEvents btnCheckDatabase As System.Windows.Forms.Button
		Private WithEvents btnOK As System.Windows.Forms.Button
		Private btnCancel As System.Windows.Forms.Button
	End Class
End Namespace
