Namespace Fingers
	Partial Class FingerRecordList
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
			Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(FingerRecordList))
			Me.imageList = New System.Windows.Forms.ImageList(Me.components)
			Me.btnRemove = New System.Windows.Forms.Button()
			Me.treeView = New System.Windows.Forms.TreeView()
			Me.SuspendLayout()
			' 
			' imageList
			' 
			Me.imageList.ImageStream = DirectCast(resources.GetObject("imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
			Me.imageList.TransparentColor = System.Drawing.Color.Transparent
			Me.imageList.Images.SetKeyName(0, "fingerprint.png")
			' 
			' btnRemove
			' 
			Me.btnRemove.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
			Me.btnRemove.Enabled = False
			Me.btnRemove.FlatAppearance.BorderSize = 0
			Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.btnRemove.Image = My.Resources.Delete
			Me.btnRemove.Location = New System.Drawing.Point(0, 0)
			Me.btnRemove.Name = "btnRemove"
			Me.btnRemove.Size = New System.Drawing.Size(22, 22)
			Me.btnRemove.TabIndex = 1
			Me.btnRemove.UseVisualStyleBackColor = True
			' 
			' treeView
			' 
			Me.treeView.Anchor = DirectCast(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
			Me.treeView.HideSelection = False
			Me.treeView.ImageIndex = 0
			Me.treeView.ImageList = Me.imageList
			Me.treeView.Location = New System.Drawing.Point(0, 25)
			Me.treeView.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
			Me.treeView.Name = "treeView"
			Me.treeView.SelectedImageIndex = 0
			Me.treeView.ShowLines = False
			Me.treeView.Size = New System.Drawing.Size(201, 205)
			Me.treeView.TabIndex = 2
			' 
			' FingerRecordList
			' 
			Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
			Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
			Me.Controls.Add(Me.treeView)
			Me.Controls.Add(Me.btnRemove)
			Me.Name = "FingerRecordList"
			Me.Size = New System.Drawing.Size(201, 233)
			Me.ResumeLayout(False)

		End Sub

		#End Region

		Private WithEvents btnRemove As System.Windows.Forms.Button
		Private WithEvents treeView As System.Windows.Forms.TreeView
		Private imageList As System.Windows.Forms.ImageList

	End Class

End Namespace
