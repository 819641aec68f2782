Namespace Matching
Partial Class MatchingProgressPage
    Inherits WizardPage

    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer = Nothing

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

    Private Sub InitializeComponent()
        Me.pbIdentificationProgress = New System.Windows.Forms.ProgressBar()
        Me.label1 = New System.Windows.Forms.Label()
        Me.btnCancelIdentification = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'pbIdentificationProgress
        '
        Me.pbIdentificationProgress.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.pbIdentificationProgress.Location = New System.Drawing.Point(135, 110)
        Me.pbIdentificationProgress.Name = "pbIdentificationProgress"
        Me.pbIdentificationProgress.Size = New System.Drawing.Size(477, 23)
        Me.pbIdentificationProgress.Step = 1
        Me.pbIdentificationProgress.TabIndex = 11
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(19, 115)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(110, 13)
        Me.label1.TabIndex = 12
        Me.label1.Text = "Identification progress"
        '
        'btnCancelIdentification
        '
        Me.btnCancelIdentification.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btnCancelIdentification.Location = New System.Drawing.Point(618, 110)
        Me.btnCancelIdentification.Name = "btnCancelIdentification"
        Me.btnCancelIdentification.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelIdentification.TabIndex = 13
        Me.btnCancelIdentification.Text = "Cancel"
        Me.btnCancelIdentification.UseVisualStyleBackColor = True
        '
        'MatchingProgressPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.pbIdentificationProgress)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.btnCancelIdentification)
        Me.Name = "MatchingProgressPage"
        Me.PageName = "Matching progress"
        Me.Size = New System.Drawing.Size(710, 318)
        Me.Title = "Identification using local data"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private pbIdentificationProgress As System.Windows.Forms.ProgressBar
    Private label1 As System.Windows.Forms.Label
    Private WithEvents btnCancelIdentification As System.Windows.Forms.Button
End Class
End Namespace
