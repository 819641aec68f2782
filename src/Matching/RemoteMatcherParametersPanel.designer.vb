Namespace Matching
Partial Class RemoteMatcherParametersPanel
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
        Me.label5 = New System.Windows.Forms.Label()
        Me.tbQueryString = New System.Windows.Forms.TextBox()
        Me.nudResultsLimit = New System.Windows.Forms.NumericUpDown()
        Me.label4 = New System.Windows.Forms.Label()
        Me.chbResultsLimit = New System.Windows.Forms.CheckBox()
        Me.cbTaskMode = New System.Windows.Forms.ComboBox()
        CType(Me.nudResultsLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(4, 6)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(35, 13)
        Me.label5.TabIndex = 12
        Me.label5.Text = "Query"
        '
        'tbQueryString
        '
        Me.tbQueryString.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.tbQueryString.Location = New System.Drawing.Point(45, 3)
        Me.tbQueryString.Name = "tbQueryString"
        Me.tbQueryString.Size = New System.Drawing.Size(207, 20)
        Me.tbQueryString.TabIndex = 13
        Me.tbQueryString.Text = "SELECT node_id, dbid FROM node_tbl"
        '
        'nudResultsLimit
        '
        Me.nudResultsLimit.Location = New System.Drawing.Point(132, 56)
        Me.nudResultsLimit.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudResultsLimit.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudResultsLimit.Name = "nudResultsLimit"
        Me.nudResultsLimit.Size = New System.Drawing.Size(60, 20)
        Me.nudResultsLimit.TabIndex = 17
        Me.nudResultsLimit.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(4, 32)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(63, 13)
        Me.label4.TabIndex = 14
        Me.label4.Text = "Task mode:"
        '
        'chbResultsLimit
        '
        Me.chbResultsLimit.AutoSize = True
        Me.chbResultsLimit.Checked = True
        Me.chbResultsLimit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbResultsLimit.Location = New System.Drawing.Point(7, 57)
        Me.chbResultsLimit.Name = "chbResultsLimit"
        Me.chbResultsLimit.Size = New System.Drawing.Size(84, 17)
        Me.chbResultsLimit.TabIndex = 16
        Me.chbResultsLimit.Text = "Results limit:"
        Me.chbResultsLimit.UseVisualStyleBackColor = True
        '
        'cbTaskMode
        '
        Me.cbTaskMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTaskMode.FormattingEnabled = True
        Me.cbTaskMode.Location = New System.Drawing.Point(132, 29)
        Me.cbTaskMode.Name = "cbTaskMode"
        Me.cbTaskMode.Size = New System.Drawing.Size(80, 21)
        Me.cbTaskMode.TabIndex = 15
        '
        'RemoteIdentificationParametersPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.tbQueryString)
        Me.Controls.Add(Me.nudResultsLimit)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.chbResultsLimit)
        Me.Controls.Add(Me.cbTaskMode)
        Me.Name = "RemoteIdentificationParametersPanel"
        Me.Size = New System.Drawing.Size(255, 92)
        CType(Me.nudResultsLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

    Private label5 As System.Windows.Forms.Label
    Private tbQueryString As System.Windows.Forms.TextBox
    Private nudResultsLimit As System.Windows.Forms.NumericUpDown
    Private label4 As System.Windows.Forms.Label
    Private WithEvents chbResultsLimit As System.Windows.Forms.CheckBox
    Private cbTaskMode As System.Windows.Forms.ComboBox
End Class
End Namespace
