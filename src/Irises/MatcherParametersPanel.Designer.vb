Namespace Irises
Partial Class MatcherParametersPanel

#Region " Component Designer generated code "

    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    Private cbThreshold As System.Windows.Forms.ComboBox
    Private cbSpeed As System.Windows.Forms.ComboBox
    Private nudMaxRotation As System.Windows.Forms.NumericUpDown
    Private label1 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private label3 As System.Windows.Forms.Label
    Private label4 As System.Windows.Forms.Label
    Private label5 As System.Windows.Forms.Label
    Private nudMinMatchedIrisCount As System.Windows.Forms.NumericUpDown
    Private cbMinMatchedIrisCountThreshold As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.cbThreshold = New System.Windows.Forms.ComboBox
        Me.cbSpeed = New System.Windows.Forms.ComboBox
        Me.nudMaxRotation = New System.Windows.Forms.NumericUpDown
        Me.label1 = New System.Windows.Forms.Label
        Me.label2 = New System.Windows.Forms.Label
        Me.label3 = New System.Windows.Forms.Label
        Me.label4 = New System.Windows.Forms.Label
        Me.label5 = New System.Windows.Forms.Label
        Me.nudMinMatchedIrisCount = New System.Windows.Forms.NumericUpDown
        Me.cbMinMatchedIrisCountThreshold = New System.Windows.Forms.ComboBox
        CType(Me.nudMaxRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMinMatchedIrisCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbThreshold
        '
        Me.cbThreshold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbThreshold.FormattingEnabled = True
        Me.cbThreshold.Location = New System.Drawing.Point(182, 30)
        Me.cbThreshold.Name = "cbThreshold"
        Me.cbThreshold.Size = New System.Drawing.Size(100, 21)
        Me.cbThreshold.TabIndex = 7
        '
        'cbSpeed
        '
        Me.cbSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSpeed.FormattingEnabled = True
        Me.cbSpeed.Location = New System.Drawing.Point(182, 3)
        Me.cbSpeed.Name = "cbSpeed"
        Me.cbSpeed.Size = New System.Drawing.Size(100, 21)
        Me.cbSpeed.TabIndex = 5
        '
        'nudMaxRotation
        '
        Me.nudMaxRotation.Location = New System.Drawing.Point(182, 57)
        Me.nudMaxRotation.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nudMaxRotation.Name = "nudMaxRotation"
        Me.nudMaxRotation.Size = New System.Drawing.Size(100, 20)
        Me.nudMaxRotation.TabIndex = 9
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(3, 6)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(38, 13)
        Me.label1.TabIndex = 10
        Me.label1.Text = "Speed"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(3, 33)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(54, 13)
        Me.label2.TabIndex = 11
        Me.label2.Text = "Threshold"
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(3, 59)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(83, 13)
        Me.label3.TabIndex = 12
        Me.label3.Text = "Maximal rotation"
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(3, 85)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(142, 13)
        Me.label4.TabIndex = 13
        Me.label4.Text = "Minimal matched irises count"
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(3, 112)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(173, 13)
        Me.label5.TabIndex = 14
        Me.label5.Text = "Min. matched irises count threshold"
        '
        'nudMinMatchedIrisCount
        '
        Me.nudMinMatchedIrisCount.Location = New System.Drawing.Point(182, 83)
        Me.nudMinMatchedIrisCount.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudMinMatchedIrisCount.Name = "nudMinMatchedIrisCount"
        Me.nudMinMatchedIrisCount.Size = New System.Drawing.Size(100, 20)
        Me.nudMinMatchedIrisCount.TabIndex = 15
        '
        'cbMinMatchedIrisCountThreshold
        '
        Me.cbMinMatchedIrisCountThreshold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMinMatchedIrisCountThreshold.FormattingEnabled = True
        Me.cbMinMatchedIrisCountThreshold.Location = New System.Drawing.Point(182, 109)
        Me.cbMinMatchedIrisCountThreshold.Name = "cbMinMatchedIrisCountThreshold"
        Me.cbMinMatchedIrisCountThreshold.Size = New System.Drawing.Size(100, 21)
        Me.cbMinMatchedIrisCountThreshold.TabIndex = 16
        '
        'MatcherParametersPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cbMinMatchedIrisCountThreshold)
        Me.Controls.Add(Me.nudMinMatchedIrisCount)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.nudMaxRotation)
        Me.Controls.Add(Me.cbThreshold)
        Me.Controls.Add(Me.cbSpeed)
        Me.Name = "MatcherParametersPanel"
        Me.Size = New System.Drawing.Size(293, 148)
        CType(Me.nudMaxRotation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMinMatchedIrisCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
End Namespace
