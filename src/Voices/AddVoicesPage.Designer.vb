Namespace Voices
	Partial Class AddVoicesPage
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

		#Region "Component Designer generated code"

		''' <summary> 
		''' Required method for Designer support - do not modify 
		''' the contents of this method with the code editor.
		''' </summary>
		Private Sub InitializeComponent()
			Me.components = New System.ComponentModel.Container()
			Me.cbMicrophones = New System.Windows.Forms.ComboBox()
			Me.gbSource = New System.Windows.Forms.GroupBox()
			Me.cbFormats = New System.Windows.Forms.ComboBox()
			Me.lblFilename = New System.Windows.Forms.Label()
			Me.btnOpenFile = New System.Windows.Forms.Button()
			Me.rbFromFile = New System.Windows.Forms.RadioButton()
			Me.rbMicrophone = New System.Windows.Forms.RadioButton()
			Me.backgroundWorker = New System.ComponentModel.BackgroundWorker()
			Me.openFileDialog = New System.Windows.Forms.OpenFileDialog()
			Me.lblPleaseSelect = New System.Windows.Forms.Label()
			Me.label2 = New System.Windows.Forms.Label()
			Me.lblPhrase = New System.Windows.Forms.Label()
			Me.label3 = New System.Windows.Forms.Label()
			Me.gbCapture = New System.Windows.Forms.GroupBox()
			Me.soundLevelProgressBar = New System.Windows.Forms.ProgressBar()
			Me.label7 = New System.Windows.Forms.Label()
			Me.label6 = New System.Windows.Forms.Label()
			Me.lblTimeLeft = New System.Windows.Forms.Label()
			Me.lblTime = New System.Windows.Forms.Label()
			Me.pbStatus = New System.Windows.Forms.ProgressBar()
			Me.lblStatus = New System.Windows.Forms.Label()
			Me.label1 = New System.Windows.Forms.Label()
			Me.btnStop = New System.Windows.Forms.Button()
			Me.btnStart = New System.Windows.Forms.Button()
			Me.gbPhrase = New System.Windows.Forms.GroupBox()
			Me.label8 = New System.Windows.Forms.Label()
			Me.btnEdit = New System.Windows.Forms.Button()
			Me.lblPhraseId = New System.Windows.Forms.Label()
			Me.label5 = New System.Windows.Forms.Label()
			Me.cmbPhrase = New System.Windows.Forms.ComboBox()
			Me.label4 = New System.Windows.Forms.Label()
			Me.timer = New System.Windows.Forms.Timer(Me.components)
			Me.gbSource.SuspendLayout()
			Me.gbCapture.SuspendLayout()
			Me.gbPhrase.SuspendLayout()
			Me.SuspendLayout()
			' 
			' cbMicrophones
			' 
			Me.cbMicrophones.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cbMicrophones.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
			Me.cbMicrophones.FormattingEnabled = True
			Me.cbMicrophones.Location = New System.Drawing.Point(93, 19)
			Me.cbMicrophones.Name = "cbMicrophones"
			Me.cbMicrophones.Size = New System.Drawing.Size(228, 21)
			Me.cbMicrophones.TabIndex = 1
			' 
			' gbSource
			' 
			Me.gbSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.gbSource.Controls.Add(Me.cbFormats)
			Me.gbSource.Controls.Add(Me.lblFilename)
			Me.gbSource.Controls.Add(Me.btnOpenFile)
			Me.gbSource.Controls.Add(Me.rbFromFile)
			Me.gbSource.Controls.Add(Me.rbMicrophone)
			Me.gbSource.Controls.Add(Me.cbMicrophones)
			Me.gbSource.Location = New System.Drawing.Point(6, 148)
			Me.gbSource.Name = "gbSource"
			Me.gbSource.Size = New System.Drawing.Size(528, 76)
			Me.gbSource.TabIndex = 3
			Me.gbSource.TabStop = False
			Me.gbSource.Text = "Source"
			' 
			' cbFormats
			' 
			Me.cbFormats.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cbFormats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
			Me.cbFormats.FormattingEnabled = True
			Me.cbFormats.Location = New System.Drawing.Point(327, 19)
			Me.cbFormats.Name = "cbFormats"
			Me.cbFormats.Size = New System.Drawing.Size(192, 21)
			Me.cbFormats.TabIndex = 5
			' 
			' lblFilename
			' 
			Me.lblFilename.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.lblFilename.Location = New System.Drawing.Point(90, 47)
			Me.lblFilename.Name = "lblFilename"
			Me.lblFilename.Size = New System.Drawing.Size(348, 23)
			Me.lblFilename.TabIndex = 3
			Me.lblFilename.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			' 
			' btnOpenFile
			' 
			Me.btnOpenFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.btnOpenFile.Enabled = False
			Me.btnOpenFile.Image = My.Resources.Resources.openfolderHS
			Me.btnOpenFile.Location = New System.Drawing.Point(444, 47)
			Me.btnOpenFile.Name = "btnOpenFile"
			Me.btnOpenFile.Size = New System.Drawing.Size(75, 23)
			Me.btnOpenFile.TabIndex = 4
			Me.btnOpenFile.Text = "Open file"
			Me.btnOpenFile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
			Me.btnOpenFile.UseVisualStyleBackColor = True
			' 
			' rbFromFile
			' 
			Me.rbFromFile.AutoSize = True
			Me.rbFromFile.Location = New System.Drawing.Point(6, 50)
			Me.rbFromFile.Name = "rbFromFile"
			Me.rbFromFile.Size = New System.Drawing.Size(72, 17)
			Me.rbFromFile.TabIndex = 2
			Me.rbFromFile.Text = "Sound file"
			Me.rbFromFile.UseVisualStyleBackColor = True
			' 
			' rbMicrophone
			' 
			Me.rbMicrophone.AutoSize = True
			Me.rbMicrophone.Location = New System.Drawing.Point(6, 20)
			Me.rbMicrophone.Name = "rbMicrophone"
			Me.rbMicrophone.Size = New System.Drawing.Size(81, 17)
			Me.rbMicrophone.TabIndex = 0
			Me.rbMicrophone.Text = "Microphone"
			Me.rbMicrophone.UseVisualStyleBackColor = True
			' 
			' lblPleaseSelect
			' 
			Me.lblPleaseSelect.AutoSize = True
			Me.lblPleaseSelect.Location = New System.Drawing.Point(3, 3)
			Me.lblPleaseSelect.Name = "lblPleaseSelect"
			Me.lblPleaseSelect.Size = New System.Drawing.Size(222, 13)
			Me.lblPleaseSelect.TabIndex = 0
			Me.lblPleaseSelect.Text = "1. Please select secret phrase ID from the list:"
			' 
			' label2
			' 
			Me.label2.AutoSize = True
			Me.label2.Location = New System.Drawing.Point(3, 132)
			Me.label2.Name = "label2"
			Me.label2.Size = New System.Drawing.Size(152, 13)
			Me.label2.TabIndex = 2
			Me.label2.Text = "2. Please select sound source:"
			' 
			' lblPhrase
			' 
			Me.lblPhrase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.lblPhrase.Location = New System.Drawing.Point(90, 201)
			Me.lblPhrase.Name = "lblPhrase"
			Me.lblPhrase.Size = New System.Drawing.Size(354, 20)
			Me.lblPhrase.TabIndex = 5
			' 
			' label3
			' 
			Me.label3.AutoSize = True
			Me.label3.Location = New System.Drawing.Point(3, 228)
			Me.label3.Name = "label3"
			Me.label3.Size = New System.Drawing.Size(158, 13)
			Me.label3.TabIndex = 4
			Me.label3.Text = "3. Press ""Start"" and say phrase:"
			' 
			' gbCapture
			' 
			Me.gbCapture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.gbCapture.Controls.Add(Me.soundLevelProgressBar)
			Me.gbCapture.Controls.Add(Me.label7)
			Me.gbCapture.Controls.Add(Me.label6)
			Me.gbCapture.Controls.Add(Me.lblTimeLeft)
			Me.gbCapture.Controls.Add(Me.lblTime)
			Me.gbCapture.Controls.Add(Me.pbStatus)
			Me.gbCapture.Controls.Add(Me.lblStatus)
			Me.gbCapture.Controls.Add(Me.label1)
			Me.gbCapture.Controls.Add(Me.btnStop)
			Me.gbCapture.Controls.Add(Me.btnStart)
			Me.gbCapture.Location = New System.Drawing.Point(6, 244)
			Me.gbCapture.Name = "gbCapture"
			Me.gbCapture.Size = New System.Drawing.Size(525, 125)
			Me.gbCapture.TabIndex = 6
			Me.gbCapture.TabStop = False
			Me.gbCapture.Text = "Capture"
			' 
			' soundLevelProgressBar
			' 
			Me.soundLevelProgressBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.soundLevelProgressBar.Location = New System.Drawing.Point(294, 16)
			Me.soundLevelProgressBar.Name = "soundLevelProgressBar"
			Me.soundLevelProgressBar.Size = New System.Drawing.Size(225, 16)
			Me.soundLevelProgressBar.TabIndex = 9
			' 
			' label7
			' 
			Me.label7.AutoSize = True
			Me.label7.Location = New System.Drawing.Point(214, 19)
			Me.label7.Name = "label7"
			Me.label7.Size = New System.Drawing.Size(66, 13)
			Me.label7.TabIndex = 8
			Me.label7.Text = "Sound level:"
			' 
			' label6
			' 
			Me.label6.Location = New System.Drawing.Point(6, 65)
			Me.label6.Name = "label6"
			Me.label6.Size = New System.Drawing.Size(100, 27)
			Me.label6.TabIndex = 4
			Me.label6.Text = "Capture progress:"
			Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			' 
			' lblTimeLeft
			' 
			Me.lblTimeLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.lblTimeLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.lblTimeLeft.Location = New System.Drawing.Point(419, 95)
			Me.lblTimeLeft.Name = "lblTimeLeft"
			Me.lblTimeLeft.Size = New System.Drawing.Size(100, 23)
			Me.lblTimeLeft.TabIndex = 7
			Me.lblTimeLeft.Text = "0 seconds"
			Me.lblTimeLeft.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			' 
			' lblTime
			' 
			Me.lblTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.lblTime.AutoSize = True
			Me.lblTime.BackColor = System.Drawing.Color.Transparent
			Me.lblTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.lblTime.Location = New System.Drawing.Point(353, 100)
			Me.lblTime.Name = "lblTime"
			Me.lblTime.Size = New System.Drawing.Size(60, 13)
			Me.lblTime.TabIndex = 6
			Me.lblTime.Text = "Time left:"
			' 
			' pbStatus
			' 
			Me.pbStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.pbStatus.BackColor = System.Drawing.SystemColors.ControlLightLight
			Me.pbStatus.Location = New System.Drawing.Point(109, 65)
			Me.pbStatus.Name = "pbStatus"
			Me.pbStatus.Size = New System.Drawing.Size(410, 27)
			Me.pbStatus.TabIndex = 5
			' 
			' lblStatus
			' 
			Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.lblStatus.Location = New System.Drawing.Point(291, 42)
			Me.lblStatus.Name = "lblStatus"
			Me.lblStatus.Size = New System.Drawing.Size(228, 17)
			Me.lblStatus.TabIndex = 3
			Me.lblStatus.Text = "None"
			Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			' 
			' label1
			' 
			Me.label1.AutoSize = True
			Me.label1.Location = New System.Drawing.Point(214, 44)
			Me.label1.Name = "label1"
			Me.label1.Size = New System.Drawing.Size(40, 13)
			Me.label1.TabIndex = 2
			Me.label1.Text = "Status:"
			' 
			' btnStop
			' 
			Me.btnStop.Image = My.Resources.Resources._stop
			Me.btnStop.Location = New System.Drawing.Point(109, 19)
			Me.btnStop.Name = "btnStop"
			Me.btnStop.Size = New System.Drawing.Size(83, 40)
			Me.btnStop.TabIndex = 1
			Me.btnStop.UseVisualStyleBackColor = True
			' 
			' btnStart
			' 
			Me.btnStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.btnStart.Image = My.Resources.Resources.play
			Me.btnStart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
			Me.btnStart.Location = New System.Drawing.Point(12, 19)
			Me.btnStart.Name = "btnStart"
			Me.btnStart.Size = New System.Drawing.Size(91, 40)
			Me.btnStart.TabIndex = 0
			Me.btnStart.Text = "Start"
			Me.btnStart.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
			Me.btnStart.UseVisualStyleBackColor = True
			' 
			' gbPhrase
			' 
			Me.gbPhrase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.gbPhrase.Controls.Add(Me.label8)
			Me.gbPhrase.Controls.Add(Me.btnEdit)
			Me.gbPhrase.Controls.Add(Me.lblPhraseId)
			Me.gbPhrase.Controls.Add(Me.label5)
			Me.gbPhrase.Controls.Add(Me.cmbPhrase)
			Me.gbPhrase.Controls.Add(Me.label4)
			Me.gbPhrase.Location = New System.Drawing.Point(6, 19)
			Me.gbPhrase.Name = "gbPhrase"
			Me.gbPhrase.Size = New System.Drawing.Size(525, 110)
			Me.gbPhrase.TabIndex = 1
			Me.gbPhrase.TabStop = False
			Me.gbPhrase.Text = "Secret phrase (Please answer the question)"
			' 
			' label8
			' 
			Me.label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.label8.Location = New System.Drawing.Point(6, 70)
			Me.label8.Name = "label8"
			Me.label8.Size = New System.Drawing.Size(513, 29)
			Me.label8.TabIndex = 5
			Me.label8.Text = "Phrase should be secret answer to the selected question. Phrase duration should " & "be at least about 6 seconds or 4 words."
			' 
			' btnEdit
			' 
			Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.btnEdit.Location = New System.Drawing.Point(444, 16)
			Me.btnEdit.Name = "btnEdit"
			Me.btnEdit.Size = New System.Drawing.Size(75, 23)
			Me.btnEdit.TabIndex = 2
			Me.btnEdit.Text = "&Edit"
			Me.btnEdit.UseVisualStyleBackColor = True
			' 
			' lblPhraseId
			' 
			Me.lblPhraseId.Location = New System.Drawing.Point(96, 47)
			Me.lblPhraseId.Name = "lblPhraseId"
			Me.lblPhraseId.Size = New System.Drawing.Size(270, 23)
			Me.lblPhraseId.TabIndex = 4
			' 
			' label5
			' 
			Me.label5.AutoSize = True
			Me.label5.Location = New System.Drawing.Point(6, 47)
			Me.label5.Name = "label5"
			Me.label5.Size = New System.Drawing.Size(55, 13)
			Me.label5.TabIndex = 3
			Me.label5.Text = "Phrase Id:"
			' 
			' cmbPhrase
			' 
			Me.cmbPhrase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cmbPhrase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
			Me.cmbPhrase.FormattingEnabled = True
			Me.cmbPhrase.Location = New System.Drawing.Point(113, 18)
			Me.cmbPhrase.Name = "cmbPhrase"
			Me.cmbPhrase.Size = New System.Drawing.Size(325, 21)
			Me.cmbPhrase.TabIndex = 1
			' 
			' label4
			' 
			Me.label4.AutoSize = True
			Me.label4.Location = New System.Drawing.Point(6, 21)
			Me.label4.Name = "label4"
			Me.label4.Size = New System.Drawing.Size(101, 13)
			Me.label4.TabIndex = 0
			Me.label4.Text = "Selected phrase ID:"
			' 
			' timer
			' 
			Me.timer.Interval = 1000
			' 
			' AddVoicesPage
			' 
			Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
			Me.Controls.Add(Me.gbPhrase)
			Me.Controls.Add(Me.gbCapture)
			Me.Controls.Add(Me.lblPhrase)
			Me.Controls.Add(Me.label3)
			Me.Controls.Add(Me.label2)
			Me.Controls.Add(Me.lblPleaseSelect)
			Me.Controls.Add(Me.gbSource)
			Me.Name = "AddVoicesPage"
			Me.PageName = "Add voice"
			Me.Size = New System.Drawing.Size(539, 372)
			Me.Title = "Add voice to template (please follow the steps)"
			Me.gbSource.ResumeLayout(False)
			Me.gbSource.PerformLayout()
			Me.gbCapture.ResumeLayout(False)
			Me.gbCapture.PerformLayout()
			Me.gbPhrase.ResumeLayout(False)
			Me.gbPhrase.PerformLayout()
			Me.ResumeLayout(False)
			Me.PerformLayout()

		End Sub

		#End Region

		Private WithEvents cbMicrophones As System.Windows.Forms.ComboBox
		Private gbSource As System.Windows.Forms.GroupBox
		Private WithEvents rbFromFile As System.Windows.Forms.RadioButton
		Private WithEvents rbMicrophone As System.Windows.Forms.RadioButton
		Private backgroundWorker As System.ComponentModel.BackgroundWorker
		Private openFileDialog As System.Windows.Forms.OpenFileDialog
		Private WithEvents btnOpenFile As System.Windows.Forms.Button
		Private lblPleaseSelect As System.Windows.Forms.Label
		Private lblFilename As System.Windows.Forms.Label
		Private label2 As System.Windows.Forms.Label
		Private lblPhrase As System.Windows.Forms.Label
		Private label3 As System.Windows.Forms.Label
		Private gbCapture As System.Windows.Forms.GroupBox
		Private WithEvents btnStart As System.Windows.Forms.Button
		Private WithEvents btnStop As System.Windows.Forms.Button
		Private lblStatus As System.Windows.Forms.Label
		Private label1 As System.Windows.Forms.Label
		Private lblTime As System.Windows.Forms.Label
		Private pbStatus As System.Windows.Forms.ProgressBar
		Private gbPhrase As System.Windows.Forms.GroupBox
		Private WithEvents cmbPhrase As System.Windows.Forms.ComboBox
		Private label4 As System.Windows.Forms.Label
		Private WithEvents btnEdit As System.Windows.Forms.Button
		Private lblPhraseId As System.Windows.Forms.Label
		Private label5 As System.Windows.Forms.Label
		Private label6 As System.Windows.Forms.Label
		Private lblTimeLeft As System.Windows.Forms.Label
		Private WithEvents timer As System.Windows.Forms.Timer
		Private WithEvents cbFormats As System.Windows.Forms.ComboBox
		Private label7 As System.Windows.Forms.Label
		Private soundLevelProgressBar As System.Windows.Forms.ProgressBar
		Private label8 As System.Windows.Forms.Label
	End Class
End Namespace
