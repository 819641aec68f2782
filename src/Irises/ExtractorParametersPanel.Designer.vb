Namespace Irises
Partial Class ExtractorParametersPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl lze uvolnit jako procedura pro vyi¨äÿ¡ni nÿäÿ dy.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Potÿäÿbn˜ pro Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    'Pozn.:  Tato procedura je vyÿäÿadovÿAna dernPtnick˜m Windows Form Designerem
    'M¨≥eÿAte ji upravit pomoNU Windows Form Designeru.  
    'Neupravujte ji pomoNU editoru zdroj˜ho kËdu.
    Private Sub InitializeComponent()
        Me.chbDeinterlance = New System.Windows.Forms.CheckBox()
        Me.nudInnerFrom = New System.Windows.Forms.NumericUpDown()
        Me.nudInnerTo = New System.Windows.Forms.NumericUpDown()
        Me.nudOuterFrom = New System.Windows.Forms.NumericUpDown()
        Me.nudOuterTo = New System.Windows.Forms.NumericUpDown()
        Me.label1 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        CType(Me.nudInnerFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudInnerTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudOuterFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudOuterTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chbDeinterlance
        '
        Me.chbDeinterlance.AutoSize = True
        Me.chbDeinterlance.Checked = True
        Me.chbDeinterlance.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbDeinterlance.Location = New System.Drawing.Point(6, 3)
        Me.chbDeinterlance.Name = "chbDeinterlance"
        Me.chbDeinterlance.Size = New System.Drawing.Size(86, 17)
        Me.chbDeinterlance.TabIndex = 1
        Me.chbDeinterlance.Text = "Deinterlance"
        Me.chbDeinterlance.UseVisualStyleBackColor = True
        '
        'nudInnerFrom
        '
        Me.nudInnerFrom.Location = New System.Drawing.Point(114, 21)
        Me.nudInnerFrom.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudInnerFrom.Name = "nudInnerFrom"
        Me.nudInnerFrom.Size = New System.Drawing.Size(60, 20)
        Me.nudInnerFrom.TabIndex = 2
        Me.nudInnerFrom.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'nudInnerTo
        '
        Me.nudInnerTo.Location = New System.Drawing.Point(114, 47)
        Me.nudInnerTo.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudInnerTo.Name = "nudInnerTo"
        Me.nudInnerTo.Size = New System.Drawing.Size(60, 20)
        Me.nudInnerTo.TabIndex = 3
        Me.nudInnerTo.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'nudOuterFrom
        '
        Me.nudOuterFrom.Location = New System.Drawing.Point(114, 73)
        Me.nudOuterFrom.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudOuterFrom.Name = "nudOuterFrom"
        Me.nudOuterFrom.Size = New System.Drawing.Size(60, 20)
        Me.nudOuterFrom.TabIndex = 4
        Me.nudOuterFrom.Value = New Decimal(New Integer() {70, 0, 0, 0})
        '
        'nudOuterTo
        '
        Me.nudOuterTo.Location = New System.Drawing.Point(114, 99)
        Me.nudOuterTo.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.nudOuterTo.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudOuterTo.Name = "nudOuterTo"
        Me.nudOuterTo.Size = New System.Drawing.Size(60, 20)
        Me.nudOuterTo.TabIndex = 5
        Me.nudOuterTo.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(3, 23)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(95, 13)
        Me.label1.TabIndex = 6
        Me.label1.Text = "Inner boundry from"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(3, 49)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(84, 13)
        Me.label2.TabIndex = 7
        Me.label2.Text = "Inner boundry to"
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(3, 101)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(86, 13)
        Me.label3.TabIndex = 8
        Me.label3.Text = "Outer boundry to"
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(3, 75)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(97, 13)
        Me.label4.TabIndex = 9
        Me.label4.Text = "Outer boundry from"
        '
        'ExtractorParametersPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.nudOuterTo)
        Me.Controls.Add(Me.nudOuterFrom)
        Me.Controls.Add(Me.nudInnerTo)
        Me.Controls.Add(Me.nudInnerFrom)
        Me.Controls.Add(Me.chbDeinterlance)
        Me.Name = "ExtractorParametersPanel"
        Me.Size = New System.Drawing.Size(190, 133)
        CType(Me.nudInnerFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudInnerTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudOuterFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudOuterTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private chbDeinterlance As System.Windows.Forms.CheckBox
    Private nudInnerFrom As System.Windows.Forms.NumericUpDown
    Private nudInnerTo As System.Windows.Forms.NumericUpDown
    Private nudOuterFrom As System.Windows.Forms.NumericUpDown
    Private nudOuterTo As System.Windows.Forms.NumericUpDown
    Private label1 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private label3 As System.Windows.Forms.Label
    Private label4 As System.Windows.Forms.Label
End Class
End Namespace
