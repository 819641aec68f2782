Imports System.Windows.Forms


Namespace Common
Partial Public Class VerticalZoomSlider
	Inherits HorizontalZoomSlider

	#Region "Component Designer generated code"
	''' <summary> 
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer = Nothing

	''' <summary> 
	''' Clean up any resources being used.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso (Not components Is Nothing) Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	''' <summary> 
	''' Required method for Designer support - do not modify 
	''' the contents of this method with the code editor.
	''' </summary>
	Private Sub InitializeComponent()
		CType(Me.trackZoom, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.numUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		' 
		' trackZoom
		' 
		Me.trackZoom.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
		Me.trackZoom.Location = New System.Drawing.Point(0, 21)
		Me.trackZoom.Orientation = System.Windows.Forms.Orientation.Vertical
		Me.trackZoom.Size = New System.Drawing.Size(45, 109)
		' 
		' numUpDown
		' 
		Me.numUpDown.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles))
		Me.numUpDown.Location = New System.Drawing.Point(2, 136)
		Me.numUpDown.Size = New System.Drawing.Size(43, 20)
		' 
		' label1
		' 
		Me.label1.Location = New System.Drawing.Point(182, 4)
		' 
		' VerticalZoomSlider
		' 
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
		Me.Name = "VerticalZoomSlider"
		Me.Size = New System.Drawing.Size(47, 159)
		CType(Me.trackZoom, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.numUpDown, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
	#End Region
End Class
End Namespace
