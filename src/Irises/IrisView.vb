' Displays one iris slot: an NEView that shows either a placeholder background or an enrolled
' record's image with its segmentation overlay, inside a colored border and zoomed through a
' slider. Assigning Record switches the view between those two modes, and _background keeps the
' placeholder so that clearing the record restores it. The border color reflects the highlighted,
' enrolled, selected and unselected states, in that order of priority. Clicks on the inner view
' are raised again as MouseClickIris in this control's coordinates.
Imports Neurotec.Gui
Imports Neurotec.Licensing
Imports Neurotec.Samples.Common

Namespace Irises
Public Partial Class IrisView
    Inherits UserControl

    ''' <summary>
    ''' Only stored; nothing in this control reads it.
    ''' </summary>
    Private _position As Biometrics.NEPosition = Nothing
    Public Property Position As Biometrics.NEPosition
        Get
            Return _position
        End Get
        Set(value As Biometrics.NEPosition)
            _position = value
        End Set
    End Property

    Private _isSelected As Boolean = False
    Private _highlight As Boolean = False
    Private _background As Drawing.Image = Nothing
    Private _record As IrisRecord = Nothing
    Private _borderThickness As Integer = 1
    Private _colorSelected As Drawing.Color = Drawing.SystemColors.ControlDarkDark
    Private _colorUnselected As Drawing.Color = Drawing.Color.Black
    Private _colorEnrolled As Drawing.Color = Drawing.Color.DarkGreen
    Private _colorHighlighted As Drawing.Color = Drawing.Color.LightBlue
    Public Event MouseClickIris As EventHandler(Of MouseEventArgs)

    Public Sub New()
        InitializeComponent()
        ' Captures the placeholder image set in the designer so it can be put back when Record is
        ' cleared.
        _background = neView.BackgroundImage
    End Sub

#Region " Public "

    <System.ComponentModel.Category("Appearance")>
    Public Property Title() As String
        Get
            Return label1.Text
        End Get
        Set(ByVal value As String)
            label1.Text = value
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")>
    Public Property SelectedColor As Drawing.Color
        Get
            Return _colorSelected
        End Get
        Set(ByVal value As Drawing.Color)
            _colorSelected = value
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")>
    Public Property UnselectedColor As Drawing.Color
        Get
            Return _colorUnselected
        End Get
        Set(ByVal value As Drawing.Color)
            _colorUnselected = value
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")>
    Public Property EnrolledColor As Drawing.Color
        Get
            Return _colorEnrolled
        End Get
        Set(ByVal value As Drawing.Color)
            _colorEnrolled = value
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")>
    Public Property HiglightedColor As Drawing.Color
        Get
            Return _colorHighlighted
        End Get
        Set(ByVal value As Drawing.Color)
            _colorHighlighted = value
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.Browsable(True)>
    Public Property IrisImage() As Drawing.Image
        Get
            Return _background
        End Get
        Set(ByVal value As Drawing.Image)
            _background = value
            ' While a record is shown, the new placeholder is only remembered, and it appears once
            ' Record is set to Nothing.
            If _record Is Nothing Then
                neView.BackgroundImage = value
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.Browsable(True)>
    Public Property BorderThickness() As Integer
        Get
            Return _borderThickness
        End Get
        Set(ByVal value As Integer)
            _borderThickness = value
        End Set
    End Property

    Public ReadOnly Property IsEnrolled() As Boolean
        Get
            ' Any assigned record counts as enrolled, which also gives the view the enrolled
            ' border color.
            Return Not _record Is Nothing
        End Get
    End Property

    Public Property Selected() As Boolean
        Get
            Return _isSelected
        End Get
        Set(ByVal value As Boolean)
            ' Repaints only when the state actually changes.
            If (_isSelected <> value) Then
                _isSelected = value
                Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property Record() As IrisRecord
        Get
            Return _record
        End Get
        Set(value As IrisRecord)
            _record = value
            If value IsNot Nothing Then
                neView.BackgroundImage = Nothing
                ' The record must carry an image, since its SegmentaitionDetails getter throws for
                ' records without one.
                neView.Image = value.Image.ToBitmap()
                neView.SegmentationDetails = value.SegmentaitionDetails
                ' Autoscroll is turned on only for a real image; the placeholder does not scroll.
                SetAutoscroll(True)
            Else
                neView.BackgroundImage = _background
                neView.Image = Nothing
                neView.SegmentationDetails = Nothing
                SetAutoscroll(False)

            End If
            Invalidate()
        End Set
    End Property

    Private Delegate Sub SetAutoscrollDel(value As Boolean)
    Private Sub SetAutoscroll(value As Boolean)
        ' When called from a non-UI thread, AutoScroll is set through BeginInvoke, so the change
        ' takes effect only after this call returns.
        If neView.InvokeRequired Then
            Dim del As SetAutoscrollDel = New SetAutoscrollDel(AddressOf SetAutoscroll)
            neView.BeginInvoke(del, New Object() {value})
            Return
        End If
        neView.AutoScroll = value
    End Sub

    Public Property Highlight() As Boolean
        Get
            Return _highlight
        End Get
        Set(ByVal value As Boolean)
            If value <> _highlight Then
                _highlight = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property Image() As Drawing.Bitmap
        Get
            Return neView.Image
        End Get
        Set(ByVal value As Drawing.Bitmap)
            neView.Image = value
        End Set
    End Property

    Public Property SegmentationDetails() As Biometrics.NeeSegmentationDetails
        Get
            Return neView.SegmentationDetails
        End Get
        Set(ByVal value As Biometrics.NeeSegmentationDetails)
            neView.SegmentationDetails = value
        End Set
    End Property

#End Region

#Region " Private "

    Private Sub IrisView_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim g As Drawing.Graphics = e.Graphics
        Dim borderColor As Drawing.Color = Drawing.Color.Transparent
        ' Highlight takes precedence over every other state, then enrolled, then selected, so an
        ' enrolled view never shows the selected color.
        If _highlight Then
            borderColor = _colorHighlighted
        Else
            If IsEnrolled Then
                borderColor = _colorEnrolled
            Else
                If _isSelected Then
                    borderColor = _colorSelected
                Else
                    borderColor = _colorUnselected
                End If
            End If
        End If
        Using pen As New Drawing.Pen(borderColor, _borderThickness)
            Dim rec = Me.ClientRectangle
            ' Shrinks the rectangle by 2 pixels on each side so the frame is drawn inside the
            ' client area; a 100x80 client gives a frame of 96x76 starting at (2,2).
            rec.Inflate(-2, -2)
            g.DrawRectangle(pen, rec)
        End Using
    End Sub

    Private Sub neView_MouseClick(sender As Object, e As MouseEventArgs) Handles neView.MouseClick
        ' MouseClickIrisEvent is the event's backing delegate; checking it skips building the
        ' arguments when no handler is attached.
        If MouseClickIrisEvent IsNot Nothing Then
            ' Offsets by the inner view's location to give coordinates relative to this control: a
            ' click at (10,5) in a view placed at (4,20) becomes (14,25).
            Dim args As MouseEventArgs = New MouseEventArgs(e.Button, e.Clicks, e.X + neView.Location.X, e.Y + neView.Location.Y, e.Delta)
            RaiseEvent MouseClickIris(Me, args)
        End If
    End Sub

    Private Sub horizontalZoomSlider_ZoomValueChanged(sender As Object, e As ZoomEventArgs) Handles horizontalZoomSlider.ZoomValueChanged
        ' Applies the slider's zoom value directly to the view.
        neView.Zoom = e.ZoomValue
    End Sub

#End Region

End Class
End Namespace
