Namespace Common
	Partial Public Class HorizontalZoomSlider
		Inherits System.Windows.Forms.UserControl

		Private components As System.ComponentModel.IContainer = Nothing

		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		Private Sub InitializeComponent()
			Me.trackZoom = New System.Windows.Forms.TrackBar()
			Me.numUpDown = New System.Windows.Forms.NumericUpDown()
			Me.label1 = New System.Windows.Forms.Label()
			CType(Me.trackZoom, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.numUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
			Me.SuspendLayout()
			'
			'trackZoom
			'
			Me.trackZoom.AutoSize = False
			Me.trackZoom.Location = New System.Drawing.Point(0, 0)
			Me.trackZoom.Maximum = 400
			Me.trackZoom.Minimum = 10
			Me.trackZoom.Name = "trackZoom"
			Me.trackZoom.Size = New System.Drawing.Size(150, 25)
			Me.trackZoom.TickStyle = System.Windows.Forms.TickStyle.None
			Me.trackZoom.Value = 100
			'
			'numUpDown
			'
			Me.numUpDown.Location = New System.Drawing.Point(155, 2)
			Me.numUpDown.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
			Me.numUpDown.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
			Me.numUpDown.Name = "numUpDown"
			Me.numUpDown.Size = New System.Drawing.Size(50, 20)
			Me.numUpDown.Value = New Decimal(New Integer() {100, 0, 0, 0})
			'
			'label1
			'
			Me.label1.AutoSize = True
			Me.label1.Location = New System.Drawing.Point(208, 4)
			Me.label1.Name = "label1"
			Me.label1.Text = "%"
			'
			'HorizontalZoomSlider
			'
			Me.Controls.Add(Me.trackZoom)
			Me.Controls.Add(Me.numUpDown)
			Me.Controls.Add(Me.label1)
			Me.Name = "HorizontalZoomSlider"
			Me.Size = New System.Drawing.Size(236, 27)
			CType(Me.trackZoom, System.ComponentModel.ISupportInitialize).EndInit()
			CType(Me.numUpDown, System.ComponentModel.ISupportInitialize).EndInit()
			Me.ResumeLayout(False)
			Me.PerformLayout()
		End Sub

		Protected WithEvents trackZoom As System.Windows.Forms.TrackBar
		Protected WithEvents numUpDown As System.Windows.Forms.NumericUpDown
		Protected label1 As System.Windows.Forms.Label
	End Class
End Namespace
