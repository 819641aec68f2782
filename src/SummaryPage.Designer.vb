Imports Neurotec.Samples.Common

Partial Class SummaryPage
    Inherits WizardPage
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
        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(SummaryPage))
        Me.imageList = New System.Windows.Forms.ImageList(Me.components)
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.saveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnFingerEditor = New System.Windows.Forms.Button()
        Me.listView = New System.Windows.Forms.ListView()
        Me.tbTemplateId = New System.Windows.Forms.TextBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.chbCheckForDuplicates = New System.Windows.Forms.CheckBox()
        Me.btnShowDatabase = New System.Windows.Forms.Button()
        Me.zoomSlider = New HorizontalZoomSlider()
        Me.panelNView = New System.Windows.Forms.Panel()
        Me.btnSaveImage = New System.Windows.Forms.Button()
        Me.saveImageDialog = New System.Windows.Forms.SaveFileDialog()
        Me.SuspendLayout()
        '
        'imageList
        '
        Me.imageList.ImageStream = DirectCast(resources.GetObject("imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList.Images.SetKeyName(0, "fingerprint.png")
        Me.imageList.Images.SetKeyName(1, "face.png")
        Me.imageList.Images.SetKeyName(2, "iris.png")
        Me.imageList.Images.SetKeyName(3, "icon_voice_rec_pro.gif")
        '
        'btnSave
        '
        Me.btnSave.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btnSave.Image = My.Resources.saveHS
        Me.btnSave.Location = New System.Drawing.Point(655, 149)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 35)
        Me.btnSave.TabIndex = 11
        Me.btnSave.Text = "Save Template"
        Me.btnSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btnRemove.Enabled = False
        Me.btnRemove.Location = New System.Drawing.Point(655, 58)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnRemove.TabIndex = 12
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'saveFileDialog
        '
        Me.saveFileDialog.FileName = "template"
        Me.saveFileDialog.Filter = "Template files (*.dat)|*.dat|All files (*.*)|*.*"
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btnAdd.Location = New System.Drawing.Point(655, 29)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 13
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnFingerEditor
        '
        Me.btnFingerEditor.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btnFingerEditor.Enabled = False
        Me.btnFingerEditor.Location = New System.Drawing.Point(655, 87)
        Me.btnFingerEditor.Name = "btnFingerEditor"
        Me.btnFingerEditor.Size = New System.Drawing.Size(75, 56)
        Me.btnFingerEditor.TabIndex = 14
        Me.btnFingerEditor.Text = "Latent fingerprint editor"
        Me.btnFingerEditor.UseVisualStyleBackColor = True
        '
        'listView
        '
        Me.listView.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
        Me.listView.FullRowSelect = True
        Me.listView.HideSelection = False
        Me.listView.Location = New System.Drawing.Point(2, 29)
        Me.listView.MultiSelect = False
        Me.listView.Name = "listView"
        Me.listView.Size = New System.Drawing.Size(187, 385)
        Me.listView.SmallImageList = Me.imageList
        Me.listView.TabIndex = 15
        Me.listView.UseCompatibleStateImageBehavior = False
        Me.listView.View = System.Windows.Forms.View.SmallIcon
        '
        'tbTemplateId
        '
        Me.tbTemplateId.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.tbTemplateId.Location = New System.Drawing.Point(74, 3)
        Me.tbTemplateId.Name = "tbTemplateId"
        Me.tbTemplateId.Size = New System.Drawing.Size(575, 20)
        Me.tbTemplateId.TabIndex = 17
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(3, 4)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(65, 13)
        Me.label1.TabIndex = 18
        Me.label1.Text = "Template ID"
        '
        'chbCheckForDuplicates
        '
        Me.chbCheckForDuplicates.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
        Me.chbCheckForDuplicates.AutoSize = True
        Me.chbCheckForDuplicates.Location = New System.Drawing.Point(3, 420)
        Me.chbCheckForDuplicates.Name = "chbCheckForDuplicates"
        Me.chbCheckForDuplicates.Size = New System.Drawing.Size(265, 17)
        Me.chbCheckForDuplicates.TabIndex = 19
        Me.chbCheckForDuplicates.Text = "Check for duplicates in database before enrollment"
        Me.chbCheckForDuplicates.UseVisualStyleBackColor = True
        '
        'btnShowDatabase
        '
        Me.btnShowDatabase.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btnShowDatabase.Location = New System.Drawing.Point(655, 1)
        Me.btnShowDatabase.Name = "btnShowDatabase"
        Me.btnShowDatabase.Size = New System.Drawing.Size(75, 23)
        Me.btnShowDatabase.TabIndex = 20
        Me.btnShowDatabase.Text = "..."
        Me.btnShowDatabase.UseVisualStyleBackColor = True
        '
        'zoomSlider
        '
        Me.zoomSlider.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.zoomSlider.Location = New System.Drawing.Point(195, 387)
        Me.zoomSlider.Name = "zoomSlider"
        Me.zoomSlider.Size = New System.Drawing.Size(236, 27)
        Me.zoomSlider.TabIndex = 21
        Me.zoomSlider.ZoomValue = 1!
        '
        'panelNView
        '
        Me.panelNView.Anchor = (CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.panelNView.Location = New System.Drawing.Point(192, 29)
        Me.panelNView.Name = "panelNView"
        Me.panelNView.Size = New System.Drawing.Size(457, 352)
        Me.panelNView.TabIndex = 22
        '
        'btnSaveImage
        '
        Me.btnSaveImage.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btnSaveImage.Enabled = False
        Me.btnSaveImage.Image = My.Resources.saveHS
        Me.btnSaveImage.Location = New System.Drawing.Point(655, 190)
        Me.btnSaveImage.Name = "btnSaveImage"
        Me.btnSaveImage.Size = New System.Drawing.Size(75, 35)
        Me.btnSaveImage.TabIndex = 23
        Me.btnSaveImage.Text = "Save Image"
        Me.btnSaveImage.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSaveImage.UseVisualStyleBackColor = True
        '
        'SummaryPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.btnSaveImage)
        Me.Controls.Add(Me.panelNView)
        Me.Controls.Add(Me.zoomSlider)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.listView)
        Me.Controls.Add(Me.tbTemplateId)
        Me.Controls.Add(Me.btnShowDatabase)
        Me.Controls.Add(Me.chbCheckForDuplicates)
        Me.Controls.Add(Me.btnFingerEditor)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnSave)
        Me.Name = "SummaryPage"
        Me.PageName = "Summary"
        Me.Size = New System.Drawing.Size(734, 440)
        Me.Title = "Summary"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region
    Private components As System.ComponentModel.IContainer = Nothing
    Private WithEvents btnSave As System.Windows.Forms.Button
    Private imageList As System.Windows.Forms.ImageList
    Private WithEvents btnRemove As System.Windows.Forms.Button
    Private saveFileDialog As System.Windows.Forms.SaveFileDialog
    Private WithEvents btnAdd As System.Windows.Forms.Button
    Private WithEvents btnFingerEditor As System.Windows.Forms.Button
    Private WithEvents listView As System.Windows.Forms.ListView
    Private WithEvents tbTemplateId As System.Windows.Forms.TextBox
    Private label1 As System.Windows.Forms.Label
    Private WithEvents chbCheckForDuplicates As System.Windows.Forms.CheckBox
    Private WithEvents btnShowDatabase As System.Windows.Forms.Button
    Private WithEvents zoomSlider As HorizontalZoomSlider
    Private panelNView As System.Windows.Forms.Panel
    Private WithEvents btnSaveImage As System.Windows.Forms.Button
    Friend WithEvents saveImageDialog As System.Windows.Forms.SaveFileDialog

End Class
