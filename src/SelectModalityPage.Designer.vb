Partial Class SelectModalityPage
    Inherits WizardPage

    'Overrides dispose to clean up the component list.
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
        Me.gbBiometrics = New System.Windows.Forms.GroupBox()
        Me.rbStandards = New System.Windows.Forms.RadioButton()
        Me.chbVoice = New System.Windows.Forms.CheckBox()
        Me.chbPalms = New System.Windows.Forms.CheckBox()
        Me.chbIrises = New System.Windows.Forms.CheckBox()
        Me.chbFaces = New System.Windows.Forms.CheckBox()
        Me.chbFingerprints = New System.Windows.Forms.CheckBox()
        Me.rBtnLoad = New System.Windows.Forms.RadioButton()
        Me.rBtnEnrollNew = New System.Windows.Forms.RadioButton()
        Me.openTemplateDialog = New System.Windows.Forms.OpenFileDialog()
        Me.gbTemplateType = New System.Windows.Forms.GroupBox()
        Me.rbFCRecordIso = New System.Windows.Forms.RadioButton()
        Me.rbIIRecordIso = New System.Windows.Forms.RadioButton()
        Me.rbFIRecordIso = New System.Windows.Forms.RadioButton()
        Me.rbFMRecordIso = New System.Windows.Forms.RadioButton()
        Me.rbANTemplate = New System.Windows.Forms.RadioButton()
        Me.rbIIRecordAnsi = New System.Windows.Forms.RadioButton()
        Me.rbFMRecordAnsi = New System.Windows.Forms.RadioButton()
        Me.rbFCRecordAnsi = New System.Windows.Forms.RadioButton()
        Me.rbFIRecordAnsi = New System.Windows.Forms.RadioButton()
        Me.gbBiometrics.SuspendLayout()
        Me.gbTemplateType.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbBiometrics
        '
        Me.gbBiometrics.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbBiometrics.Controls.Add(Me.gbTemplateType)
        Me.gbBiometrics.Controls.Add(Me.rbStandards)
        Me.gbBiometrics.Controls.Add(Me.chbVoice)
        Me.gbBiometrics.Controls.Add(Me.chbPalms)
        Me.gbBiometrics.Controls.Add(Me.chbIrises)
        Me.gbBiometrics.Controls.Add(Me.chbFaces)
        Me.gbBiometrics.Controls.Add(Me.chbFingerprints)
        Me.gbBiometrics.Controls.Add(Me.rBtnLoad)
        Me.gbBiometrics.Controls.Add(Me.rBtnEnrollNew)
        Me.gbBiometrics.Location = New System.Drawing.Point(3, 3)
        Me.gbBiometrics.Name = "gbBiometrics"
        Me.gbBiometrics.Size = New System.Drawing.Size(372, 419)
        Me.gbBiometrics.TabIndex = 11
        Me.gbBiometrics.TabStop = False
        Me.gbBiometrics.Text = "Biometrics types"
        '
        'rbStandards
        '
        Me.rbStandards.AutoSize = True
        Me.rbStandards.Location = New System.Drawing.Point(6, 180)
        Me.rbStandards.Name = "rbStandards"
        Me.rbStandards.Size = New System.Drawing.Size(225, 17)
        Me.rbStandards.TabIndex = 15
        Me.rbStandards.TabStop = True
        Me.rbStandards.Text = "Load biometric standards template from file"
        Me.rbStandards.UseVisualStyleBackColor = True
        '
        'chbVoice
        '
        Me.chbVoice.AutoSize = True
        Me.chbVoice.Location = New System.Drawing.Point(39, 134)
        Me.chbVoice.Name = "chbVoice"
        Me.chbVoice.Size = New System.Drawing.Size(53, 17)
        Me.chbVoice.TabIndex = 7
        Me.chbVoice.Text = "Voice"
        Me.chbVoice.UseVisualStyleBackColor = True
        '
        'chbPalms
        '
        Me.chbPalms.AutoSize = True
        Me.chbPalms.Location = New System.Drawing.Point(39, 111)
        Me.chbPalms.Name = "chbPalms"
        Me.chbPalms.Size = New System.Drawing.Size(54, 17)
        Me.chbPalms.TabIndex = 6
        Me.chbPalms.Text = "Palms"
        Me.chbPalms.UseVisualStyleBackColor = True
        '
        'chbIrises
        '
        Me.chbIrises.AutoSize = True
        Me.chbIrises.Location = New System.Drawing.Point(39, 88)
        Me.chbIrises.Name = "chbIrises"
        Me.chbIrises.Size = New System.Drawing.Size(50, 17)
        Me.chbIrises.TabIndex = 5
        Me.chbIrises.Text = "Irises"
        Me.chbIrises.UseVisualStyleBackColor = True
        '
        'chbFaces
        '
        Me.chbFaces.AutoSize = True
        Me.chbFaces.Location = New System.Drawing.Point(39, 65)
        Me.chbFaces.Name = "chbFaces"
        Me.chbFaces.Size = New System.Drawing.Size(55, 17)
        Me.chbFaces.TabIndex = 4
        Me.chbFaces.Text = "Faces"
        Me.chbFaces.UseVisualStyleBackColor = True
        '
        'chbFingerprints
        '
        Me.chbFingerprints.AutoSize = True
        Me.chbFingerprints.Location = New System.Drawing.Point(39, 42)
        Me.chbFingerprints.Name = "chbFingerprints"
        Me.chbFingerprints.Size = New System.Drawing.Size(80, 17)
        Me.chbFingerprints.TabIndex = 3
        Me.chbFingerprints.Text = "Fingerprints"
        Me.chbFingerprints.UseVisualStyleBackColor = True
        '
        'rBtnLoad
        '
        Me.rBtnLoad.AutoSize = True
        Me.rBtnLoad.Location = New System.Drawing.Point(6, 157)
        Me.rBtnLoad.Name = "rBtnLoad"
        Me.rBtnLoad.Size = New System.Drawing.Size(131, 17)
        Me.rBtnLoad.TabIndex = 1
        Me.rBtnLoad.Text = "Load template from file"
        Me.rBtnLoad.UseVisualStyleBackColor = True
        '
        'rBtnEnrollNew
        '
        Me.rBtnEnrollNew.AutoSize = True
        Me.rBtnEnrollNew.Checked = True
        Me.rBtnEnrollNew.Location = New System.Drawing.Point(6, 19)
        Me.rBtnEnrollNew.Name = "rBtnEnrollNew"
        Me.rBtnEnrollNew.Size = New System.Drawing.Size(128, 17)
        Me.rBtnEnrollNew.TabIndex = 0
        Me.rBtnEnrollNew.TabStop = True
        Me.rBtnEnrollNew.Text = "Prepare new template"
        Me.rBtnEnrollNew.UseVisualStyleBackColor = True
        '
        'gbTemplateType
        '
        Me.gbTemplateType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbTemplateType.Controls.Add(Me.rbFCRecordIso)
        Me.gbTemplateType.Controls.Add(Me.rbIIRecordIso)
        Me.gbTemplateType.Controls.Add(Me.rbFIRecordIso)
        Me.gbTemplateType.Controls.Add(Me.rbFMRecordIso)
        Me.gbTemplateType.Controls.Add(Me.rbANTemplate)
        Me.gbTemplateType.Controls.Add(Me.rbIIRecordAnsi)
        Me.gbTemplateType.Controls.Add(Me.rbFMRecordAnsi)
        Me.gbTemplateType.Controls.Add(Me.rbFCRecordAnsi)
        Me.gbTemplateType.Controls.Add(Me.rbFIRecordAnsi)
        Me.gbTemplateType.Enabled = False
        Me.gbTemplateType.Location = New System.Drawing.Point(16, 200)
        Me.gbTemplateType.Name = "gbTemplateType"
        Me.gbTemplateType.Size = New System.Drawing.Size(350, 219)
        Me.gbTemplateType.TabIndex = 16
        Me.gbTemplateType.TabStop = False
        '
        'rbFCRecordIso
        '
        Me.rbFCRecordIso.AutoSize = True
        Me.rbFCRecordIso.Location = New System.Drawing.Point(5, 147)
        Me.rbFCRecordIso.Name = "rbFCRecordIso"
        Me.rbFCRecordIso.Size = New System.Drawing.Size(191, 17)
        Me.rbFCRecordIso.TabIndex = 16
        Me.rbFCRecordIso.Text = "ISO/IEC 19794-5:2005 (FCRecord)"
        Me.rbFCRecordIso.UseVisualStyleBackColor = True
        '
        'rbIIRecordIso
        '
        Me.rbIIRecordIso.AutoSize = True
        Me.rbIIRecordIso.Location = New System.Drawing.Point(5, 193)
        Me.rbIIRecordIso.Name = "rbIIRecordIso"
        Me.rbIIRecordIso.Size = New System.Drawing.Size(184, 17)
        Me.rbIIRecordIso.TabIndex = 15
        Me.rbIIRecordIso.Text = "ISO/IEC 19794-6:2005 (IIRecord)"
        Me.rbIIRecordIso.UseVisualStyleBackColor = True
        '
        'rbFIRecordIso
        '
        Me.rbFIRecordIso.AutoSize = True
        Me.rbFIRecordIso.Location = New System.Drawing.Point(5, 101)
        Me.rbFIRecordIso.Name = "rbFIRecordIso"
        Me.rbFIRecordIso.Size = New System.Drawing.Size(187, 17)
        Me.rbFIRecordIso.TabIndex = 14
        Me.rbFIRecordIso.Text = "ISO/IEC 19794-4:2005 (FIRecord)"
        Me.rbFIRecordIso.UseVisualStyleBackColor = True
        '
        'rbFMRecordIso
        '
        Me.rbFMRecordIso.AutoSize = True
        Me.rbFMRecordIso.Location = New System.Drawing.Point(5, 55)
        Me.rbFMRecordIso.Name = "rbFMRecordIso"
        Me.rbFMRecordIso.Size = New System.Drawing.Size(193, 17)
        Me.rbFMRecordIso.TabIndex = 13
        Me.rbFMRecordIso.Text = "ISO/IEC 19794-2:2005 (FMRecord)"
        Me.rbFMRecordIso.UseVisualStyleBackColor = True
        '
        'rbANTemplate
        '
        Me.rbANTemplate.AutoSize = True
        Me.rbANTemplate.Checked = True
        Me.rbANTemplate.Location = New System.Drawing.Point(5, 9)
        Me.rbANTemplate.Name = "rbANTemplate"
        Me.rbANTemplate.Size = New System.Drawing.Size(203, 17)
        Me.rbANTemplate.TabIndex = 8
        Me.rbANTemplate.TabStop = True
        Me.rbANTemplate.Text = "ANSI/NIST-ITL 1-2000 (ANTemplate)"
        Me.rbANTemplate.UseVisualStyleBackColor = True
        '
        'rbIIRecordAnsi
        '
        Me.rbIIRecordAnsi.AutoSize = True
        Me.rbIIRecordAnsi.Location = New System.Drawing.Point(5, 170)
        Me.rbIIRecordAnsi.Name = "rbIIRecordAnsi"
        Me.rbIIRecordAnsi.Size = New System.Drawing.Size(188, 17)
        Me.rbIIRecordAnsi.TabIndex = 12
        Me.rbIIRecordAnsi.Text = "ANSI/INCITS 379-2004 (IIRecord)"
        Me.rbIIRecordAnsi.UseVisualStyleBackColor = True
        '
        'rbFMRecordAnsi
        '
        Me.rbFMRecordAnsi.AutoSize = True
        Me.rbFMRecordAnsi.Location = New System.Drawing.Point(5, 32)
        Me.rbFMRecordAnsi.Name = "rbFMRecordAnsi"
        Me.rbFMRecordAnsi.Size = New System.Drawing.Size(195, 17)
        Me.rbFMRecordAnsi.TabIndex = 9
        Me.rbFMRecordAnsi.Text = "ANSI INCITS 378-2004 (FMRecord)"
        Me.rbFMRecordAnsi.UseVisualStyleBackColor = True
        '
        'rbFCRecordAnsi
        '
        Me.rbFCRecordAnsi.AutoSize = True
        Me.rbFCRecordAnsi.Location = New System.Drawing.Point(5, 124)
        Me.rbFCRecordAnsi.Name = "rbFCRecordAnsi"
        Me.rbFCRecordAnsi.Size = New System.Drawing.Size(193, 17)
        Me.rbFCRecordAnsi.TabIndex = 11
        Me.rbFCRecordAnsi.Text = "ANSI INCITS 385-2004 (FCRecord)"
        Me.rbFCRecordAnsi.UseVisualStyleBackColor = True
        '
        'rbFIRecordAnsi
        '
        Me.rbFIRecordAnsi.AutoSize = True
        Me.rbFIRecordAnsi.Location = New System.Drawing.Point(5, 78)
        Me.rbFIRecordAnsi.Name = "rbFIRecordAnsi"
        Me.rbFIRecordAnsi.Size = New System.Drawing.Size(191, 17)
        Me.rbFIRecordAnsi.TabIndex = 10
        Me.rbFIRecordAnsi.Text = "ANSI/INCITS 381-2004 (FIRecord)"
        Me.rbFIRecordAnsi.UseVisualStyleBackColor = True
        '
        'SelectModalityPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.gbBiometrics)
        Me.Name = "SelectModalityPage"
        Me.PageName = "Select modality"
        Me.Size = New System.Drawing.Size(378, 425)
        Me.Title = "Enrollment type selection"
        Me.gbBiometrics.ResumeLayout(False)
        Me.gbBiometrics.PerformLayout()
        Me.gbTemplateType.ResumeLayout(False)
        Me.gbTemplateType.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private gbBiometrics As System.Windows.Forms.GroupBox
    Private WithEvents rBtnLoad As System.Windows.Forms.RadioButton
    Private WithEvents rBtnEnrollNew As System.Windows.Forms.RadioButton
    Private openTemplateDialog As System.Windows.Forms.OpenFileDialog
    Private chbPalms As System.Windows.Forms.CheckBox
    Private chbIrises As System.Windows.Forms.CheckBox
    Private chbFaces As System.Windows.Forms.CheckBox
    Private chbFingerprints As System.Windows.Forms.CheckBox
    Private chbVoice As System.Windows.Forms.CheckBox
    Private WithEvents rbStandards As System.Windows.Forms.RadioButton
    Private WithEvents gbTemplateType As System.Windows.Forms.GroupBox
    Private WithEvents rbFCRecordIso As System.Windows.Forms.RadioButton
    Private WithEvents rbIIRecordIso As System.Windows.Forms.RadioButton
    Private WithEvents rbFIRecordIso As System.Windows.Forms.RadioButton
    Private WithEvents rbFMRecordIso As System.Windows.Forms.RadioButton
    Private WithEvents rbANTemplate As System.Windows.Forms.RadioButton
    Private WithEvents rbIIRecordAnsi As System.Windows.Forms.RadioButton
    Private WithEvents rbFMRecordAnsi As System.Windows.Forms.RadioButton
    Private WithEvents rbFCRecordAnsi As System.Windows.Forms.RadioButton
    Private WithEvents rbFIRecordAnsi As System.Windows.Forms.RadioButton

End Class
