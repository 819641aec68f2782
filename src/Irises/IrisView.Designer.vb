Namespace Irises
Partial Class IrisView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IrisView))
        Me.label1 = New System.Windows.Forms.Label()
        Me.neView = New Neurotec.Biometrics.Gui.NEView()
        Me.horizontalZoomSlider = New Neurotec.Samples.Common.HorizontalZoomSlider()
        Me.SuspendLayout()
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(186, Byte))
        Me.label1.Location = New System.Drawing.Point(12, 7)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(30, 20)
        Me.label1.TabIndex = 13
        Me.label1.Text = "Iris"
        '
        'neView
        '
        Me.neView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.neView.BackgroundImage = CType(resources.GetObject("neView.BackgroundImage"), System.Drawing.Image)
        Me.neView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.neView.Image = Nothing
        Me.neView.Location = New System.Drawing.Point(4, 33)
        Me.neView.Name = "neView"
        Me.neView.OuterBoundaryColor = System.Drawing.Color.Yellow
        Me.neView.OuterBoundaryWidth = 2
        Me.neView.SegmentationDetails = Nothing
        Me.neView.Size = New System.Drawing.Size(331, 330)
        Me.neView.TabIndex = 17
        '
        'horizontalZoomSlider
        '
        Me.horizontalZoomSlider.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.horizontalZoomSlider.Location = New System.Drawing.Point(151, 7)
        Me.horizontalZoomSlider.Name = "horizontalZoomSlider"
        Me.horizontalZoomSlider.Size = New System.Drawing.Size(184, 24)
        Me.horizontalZoomSlider.TabIndex = 19
        Me.horizontalZoomSlider.ZoomValue = 1.0!
        '
        'IrisView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.neView)
        Me.Controls.Add(Me.horizontalZoomSlider)
        Me.Controls.Add(Me.label1)
        Me.Name = "IrisView"
        Me.Size = New System.Drawing.Size(338, 366)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents horizontalZoomSlider As Neurotec.Samples.Common.HorizontalZoomSlider
    Private WithEvents neView As Biometrics.Gui.NEView
    Private label1 As System.Windows.Forms.Label

End Class
End Namespace
