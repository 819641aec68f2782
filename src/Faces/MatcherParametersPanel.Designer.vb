Namespace Faces
Partial Class MatcherParametersPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Private cbThreshold As System.Windows.Forms.ComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cbThreshold = New System.Windows.Forms.ComboBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.cbSpeed = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        ' 
        ' cbThreshold
        ' 
        Me.cbThreshold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbThreshold.FormattingEnabled = True
        Me.cbThreshold.Location = New System.Drawing.Point(64, 37)
        Me.cbThreshold.Name = "cbThreshold"
        Me.cbThreshold.Size = New System.Drawing.Size(121, 21)
        Me.cbThreshold.TabIndex = 3
        ' 
        ' label2
        ' 
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(3, 40)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(54, 13)
        Me.label2.TabIndex = 5
        Me.label2.Text = "Threshold"
        ' 
        ' cbSpeed
        ' 
        Me.cbSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSpeed.FormattingEnabled = True
        Me.cbSpeed.Location = New System.Drawing.Point(64, 3)
        Me.cbSpeed.Name = "cbSpeed"
        Me.cbSpeed.Size = New System.Drawing.Size(121, 21)
        Me.cbSpeed.TabIndex = 1
        ' 
        ' label1
        ' 
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(3, 6)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(38, 13)
        Me.label1.TabIndex = 4
        Me.label1.Text = "Speed"
        ' 
        ' MatcherParametersPanel
        ' 
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.cbThreshold)
        Me.Controls.Add(Me.cbSpeed)
        Me.Name = "MatcherParametersPanel"
        Me.Size = New System.Drawing.Size(201, 78)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private label2 As System.Windows.Forms.Label
    Private cbSpeed As System.Windows.Forms.ComboBox
    Private label1 As System.Windows.Forms.Label

End Class
End Namespace
