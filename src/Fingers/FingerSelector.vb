' Shows a left and a right hand drawn from an XML vector resource and lets the user pick
' fingerprint, slap and palm positions on them. The nested HandComponent parses the XML into
' groups and paths keyed by PositionEx, scales and optionally mirrors them into its client area,
' and answers hit tests. The outer control maps those PositionEx values to NFPosition, keeps
' Finger, MultiFinger and Palm items in three FingerCollections, and recolours shapes from each
' item's state. Mouse input flows from a hand panel through HitTest, filtering against the allowed
' positions and a best-fit choice into highlight or selection changes, whose OnChange events
' return through finger_OnChange and end in a repaint. Bulk changes are wrapped in
' BeginHandsUpdate/EndHandsUpdate and FireFingersEvents(False/True), so each hand refreshes once
' and item events do not re-enter while a batch runs.
Imports System.ComponentModel
Imports Neurotec.Biometrics


Namespace Fingers
Partial Public Class FingerSelector
	Inherits System.Windows.Forms.UserControl

	#Region "Fields"

	''' <summary>
	''' Colours chosen by GetFillColor, which tests amputated, then highlighted, then enrolled, then
	''' selected, so an amputated finger keeps its colour even while highlighted.
	''' </summary>
	Private _selectedFingerColor As Color = SystemColors.ControlDarkDark
	Private _amputatedFingerColor As Color = Color.DarkRed
	Private _enrolledFingerColor As Color = Color.DarkGreen
	Private _highlightFingerColor As Color = Color.LightBlue
	''' <summary>
	''' Starts as Fingers, and the constructor builds the items for this mode directly because the
	''' Mode setter only reacts to a change.
	''' </summary>
	Private _mode As SelectorCtrlMode = SelectorCtrlMode.Fingers
	Private _autoClicks As Boolean = True
	Private _mouseHighlight As Boolean = True
	''' <summary>
	''' Palm area that SortPalmPositions rotates to the front of the hit list. A right click in palm
	''' mode sets it, so the user can cycle through overlapping palm areas.
	''' </summary>
	Private _favoredPosition As PositionEx = PositionEx.Unknown
	''' <summary>
	''' Pointer location at which the palm tooltip was last shown, so a MouseMove without real
	''' movement does not show the tooltip again.
	''' </summary>
	Private _mouseLocation As Point = New Point()
	Private _drawCreases As Boolean = False
	Private _drawFingernails As Boolean = True
	''' <summary>
	''' PositionEx view of the allowed positions, derived from _allowedNFPositions by
	''' UpdatePositionList and used by FilterPositions to drop hits that the current mode does not
	''' allow.
	''' </summary>
	Private _allowedPositions As List(Of PositionEx) = Nothing
	''' <summary>
	''' Source list of allowed NFPositions, rebuilt by SetAllowedPositions or
	''' SetAllowedPalmPositions. In palm mode, SetSelectorItems creates a Palm only for the entries
	''' in this list.
	''' </summary>
	Private _allowedNFPositions As List(Of NFPosition) = Nothing
	''' <summary>
	''' Position currently under the mouse on each hand. MouseMove clears the list and adds only its
	''' best fit, so it holds at most one entry.
	''' </summary>
	Private _mouseOnLeft As New List(Of PositionEx)()
	Private _mouseOnRight As New List(Of PositionEx)()
	Private _fingers As New FingerCollection()
	Private _slaps As New FingerCollection()
	Private _palms As New FingerCollection()

	''' <summary>
	''' Ordered from left little finger to right little finger. SetSelectorItems adds fingers in
	''' this order, so Finger.Index follows it (0 for LeftLittleFinger, 9 for RightLittleFinger).
	''' </summary>
	Public Shared ReadOnly FingerPositions() As NFPosition = {NFPosition.LeftLittleFinger, NFPosition.LeftRingFinger, NFPosition.LeftMiddleFinger, NFPosition.LeftIndexFinger, NFPosition.LeftThumb, NFPosition.RightThumb, NFPosition.RightIndexFinger, NFPosition.RightMiddleFinger, NFPosition.RightRingFinger, NFPosition.RightLittleFinger}
	''' <summary>
	''' Slap layout in which the two thumbs are captured as separate items.
	''' </summary>
	Public Shared ReadOnly Slaps2ThumbsPositions() As NFPosition = {NFPosition.PlainLeftFourFingers, NFPosition.PlainRightFourFingers, NFPosition.LeftThumb, NFPosition.RightThumb}
	''' <summary>
	''' Slap layout in which both thumbs are captured together as PlainThumbs.
	''' </summary>
	Public Shared ReadOnly SlapsPositions() As NFPosition = {NFPosition.PlainLeftFourFingers, NFPosition.PlainRightFourFingers, NFPosition.PlainThumbs}
	Public Shared ReadOnly PalmPositions() As NFPosition = {NFPosition.RightUpperPalm, NFPosition.RightLowerPalm, NFPosition.RightInterdigital, NFPosition.RightHypothenar, NFPosition.RightThenar, NFPosition.RightFullPalm, NFPosition.LeftUpperPalm, NFPosition.LeftLowerPalm, NFPosition.LeftInterdigital, NFPosition.LeftHypothenar, NFPosition.LeftThenar, NFPosition.LeftFullPalm}

	#End Region

	#Region "Constructor"

	Public Sub New()
		InitializeComponent()
		' Matches what UpdatePositionList would derive from FingerPositions, because stripping
		' Left and Right from the ten finger positions leaves exactly the five fingerprint shapes.
		_allowedPositions = New List(Of PositionEx)(HandComponent.Fingerprints)
		' Must be filled before SetSelectorItems, because that method reads this list when
		' building palm items.
		_allowedNFPositions = New List(Of NFPosition)(FingerPositions)
		SetSelectorItems(_mode)
		' The same drawing is parsed for both hands. The right hand is mirrored horizontally, and
		' HandComponent.ParsePosition(PositionEx) treats the unmirrored hand as the left one.
		Dim xmlString As String = System.Text.Encoding.UTF8.GetString(My.Resources.hand)
		leftHand.SetXml(xmlString, False)
		rightHand.SetXml(xmlString, True)
		' MouseDown is wired here by hand, while MouseMove and MouseLeave use Handles clauses
		' further down.
		AddHandler leftHand.MouseDown, AddressOf HandComponent_MouseDown
		AddHandler rightHand.MouseDown, AddressOf HandComponent_MouseDown
	End Sub

	#End Region

	#Region "Properties"

	''' <summary>
	''' Colour setters here do not repaint. A new colour shows up on the next RepaintFingers, for
	''' example after a selection or highlight change.
	''' </summary>
	<Category("Appearance")> _
	Public Property HighlightedFingerColor() As Color
		Get
			Return _highlightFingerColor
		End Get
		Set(ByVal value As Color)
			_highlightFingerColor = value
		End Set
	End Property

	<Category("Appearance")> _
	Public Property SelectedFingerColor() As Color
		Get
			Return _selectedFingerColor
		End Get
		Set(ByVal value As Color)
			_selectedFingerColor = value
		End Set
	End Property

	<Category("Appearance")> _
	Public Property AmputatedFingerColor() As Color
		Get
			Return _amputatedFingerColor
		End Get
		Set(ByVal value As Color)
			_amputatedFingerColor = value
		End Set
	End Property

	<Category("Appearance")> _
	Public Property EnrolledFingerColor() As Color
		Get
			Return _enrolledFingerColor
		End Get
		Set(ByVal value As Color)
			_enrolledFingerColor = value
		End Set
	End Property

	<Category("Appearance")> _
	Public Property DrawCreases() As Boolean
		Get
			Return _drawCreases
		End Get
		Set(ByVal value As Boolean)
			' Each hand stores the flag and refreshes itself, because the crease group is only
			' skipped or drawn inside HandComponent.Draw.
			If _drawCreases <> value Then
				_drawCreases = value
				leftHand.DrawCreases = value
				rightHand.DrawCreases = value
				Me.Invalidate()
			End If
		End Set
	End Property

	<Category("Appearance")> _
	Public Property DrawFingernails() As Boolean
		Get
			Return _drawFingernails
		End Get
		Set(ByVal value As Boolean)
			' No Invalidate is needed here, because each hand's DrawFingerNails setter calls
			' RefreshThis itself.
			If value <> _drawFingernails Then
				_drawFingernails = value
				leftHand.DrawFingerNails = value
				rightHand.DrawFingerNails = value
			End If
		End Set
	End Property

	<Browsable(False)> _
	Public Property Mode() As SelectorCtrlMode
		Get
			Return _mode
		End Get
		Set(ByVal value As SelectorCtrlMode)
			' Invalid or unchanged modes are ignored silently. The order matters: allowed
			' NFPositions first, then the PositionEx list derived from them, then new items (palm
			' items depend on the allowed list), then cleared shapes and a repaint. Items obtained
			' earlier from Fingers, Slaps or Palms are replaced and no longer belong to the
			' collections.
			If ModeIsValid(value) AndAlso value <> _mode Then
				_mode = value
				SetAllowedPositions(_mode)
				UpdatePositionList()
				SetSelectorItems(_mode)
				leftHand.ClearPositions()
				rightHand.ClearPositions()
				RepaintFingers()
			End If
		End Set
	End Property

	<Category("Behavior")> _
	Public Property DefaultMouseClicks() As Boolean
		Get
			Return _autoClicks
		End Get
		Set(ByVal value As Boolean)
			' When false, a left click still raises PositionMouseClick but no longer toggles the
			' item's Selected flag.
			If _autoClicks <> value Then
				_autoClicks = value
			End If
		End Set
	End Property

	<Category("Behavior")> _
	Public Property DefaultMouseEnterLeave() As Boolean
		Get
			Return _mouseHighlight
		End Get
		Set(ByVal value As Boolean)
			' When false, hovering no longer changes Highlight, but PositionMouseEnter and
			' PositionMouseExit are still raised.
			_mouseHighlight = value
		End Set
	End Property

	<Browsable(False)> _
	Public ReadOnly Property Fingers() As FingerCollection
		Get
			Return _fingers
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property Slaps() As FingerCollection
		Get
			Return _slaps
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property Palms() As FingerCollection
		Get
			Return _palms
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property SelectedPositions() As NFPosition()
		Get
			' Lists fingers, then slaps, then palms. With separate thumbs, LeftThumb and
			' RightThumb exist both as fingers and as slap items, so a thumb selected in both
			' places appears twice.
			Dim list As New List(Of NFPosition)()
			For Each finger As Finger In _fingers
				If finger.Selected Then
					list.Add(finger.Position)
				End If
			Next finger
			For Each finger As Finger In _slaps
				If finger.Selected Then
					list.Add(finger.Position)
				End If
			Next finger
			For Each palm As Palm In _palms
				If palm.Selected Then
					list.Add(palm.Position)
				End If
			Next palm
			Return list.ToArray()
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property SelectedNotEnrolled() As NFPosition()
		Get
			Dim list As New List(Of NFPosition)()
			For Each finger As Finger In _fingers
				' Same walk as SelectedPositions, but skips items that already have an enrolled
				' state.
				If finger.Selected AndAlso Not finger.IsEnrolled Then
					list.Add(finger.Position)
				End If
			Next finger
			For Each finger As Finger In _slaps
				If finger.Selected AndAlso Not finger.IsEnrolled Then
					list.Add(finger.Position)
				End If
			Next finger
			For Each palm As Palm In _palms
				If palm.Selected AndAlso Not palm.IsEnrolled Then
					list.Add(palm.Position)
				End If
			Next palm
			Return list.ToArray()
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property SelectedFingers() As Finger()
		Get
			Dim list As New List(Of Finger)()
			For Each finger As Finger In _fingers
				If finger.Selected Then
					list.Add(finger)
				End If
			Next finger
			For Each finger As Finger In _slaps
				If finger.Selected Then
					list.Add(finger)
				End If
			Next finger
			For Each palm As Palm In _palms
				If palm.Selected Then
					' Palms go into the Finger list, so callers receive palms here as Finger
					' references.
					list.Add(palm)
				End If
			Next palm
			Return list.ToArray()
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property EnrolledFingerRecords() As FingerRecord()
		Get
			Dim list As New List(Of FingerRecord)()
			For Each finger As Finger In _fingers
				' Collects every item with a record, whether it is selected or not.
				If finger.Record IsNot Nothing Then
					list.Add(finger.Record)
				End If
			Next finger
			For Each finger As Finger In _slaps
				If finger.Record IsNot Nothing Then
					list.Add(finger.Record)
				End If
			Next finger
			For Each palm As Palm In _palms
				If palm.Record IsNot Nothing Then
					list.Add(palm.Record)
				End If
			Next palm
			Return list.ToArray()
		End Get
	End Property

	#End Region

	#Region "Events"

	''' <summary>
	''' Raised from HandComponent_MouseDown for any mouse button, after the optional selection
	''' toggle.
	''' </summary>
	<Category("FingerSelector")> _
	Public Event PositionMouseClick As EventHandler(Of FingerEvent)

	''' <summary>
	''' Raised from FingerMouseEnter and FingerMouseExit while hovering, independently of
	''' DefaultMouseEnterLeave.
	''' </summary>
	<Category("FingerSelector")> _
	Public Event PositionMouseEnter As EventHandler(Of FingerEvent)

	<Category("FingerSelector")> _
	Public Event PositionMouseExit As EventHandler(Of FingerEvent)

	#End Region

	#Region "HandComponent"

	''' <summary>
	''' Draws one hand from the XML and maps pointer coordinates back into drawing coordinates.
	''' groups holds the top-level groups painted in document order. items maps each PositionEx to
	''' the group or path that carries it, and is used for filling and hit testing.
	''' </summary>
	Private Class HandComponent
		Inherits UserControl

		''' <summary>
		''' Stays False until SetXml finishes. Until then, Paint shows placeholder text and both
		''' HitTest overloads report nothing.
		''' </summary>
		Private xmlDraw As Boolean

		Private groups As New List(Of SvgGroup)()
		''' <summary>
		''' Group that receives newly parsed paths and child groups while the XML is read.
		''' </summary>
		Private current As SvgGroup
		Private items As New Dictionary(Of PositionEx, SvgElement)()
		Private fliped As Boolean
		Private originalSize As SizeF
		''' <summary>
		''' Nesting depth of BeginUpdate calls. FillPosition skips its refresh while this is above
		''' zero, so a batch repaints once in EndUpdate.
		''' </summary>
		Private beginUpdateCnt As Integer

		Private Sub RefreshThis()
			' Refresh must run on the UI thread. From another thread it is queued with BeginInvoke
			' and runs later.
			If Me.InvokeRequired Then
				Dim d As MethodInvoker = New MethodInvoker(AddressOf Me.Refresh)
				Me.BeginInvoke(d)
			Else
				Me.Refresh()
			End If
		End Sub

		''' <summary>
		''' Inverts the Paint transform. Example: drawing 100x200 in a 300x300 client gives scale
		''' 1.5 and offset (50,0). Pointer (75,150) maps to (0,100) unmirrored, and to 100-50+50 =
		''' 100, that is (100,100), when mirrored. Fix truncates toward zero.
		''' </summary>
		Private Function TransformPoint(ByVal pnt As Point) As Point
			Dim scale As Single = CalculateScale()
			Dim offset As PointF = CalculateOffset(scale)
			If fliped Then
				Return New Point(CInt(Fix(originalSize.Width - pnt.X / scale + offset.X)), CInt(Fix(pnt.Y / scale - offset.Y)))
			Else
				Return New Point(CInt(Fix(pnt.X / scale - offset.X)), CInt(Fix(pnt.Y / scale - offset.Y)))
			End If
		End Function

		''' <summary>
		''' Fits the drawing while keeping its aspect ratio. It shrinks when either side is too big
		''' and enlarges only when both sides are smaller. Example: drawing 100x200, client 50x300
		''' gives min(0.5,1.5) = 0.5. If one side matches exactly and the other is smaller, the
		''' scale stays 1.
		''' </summary>
		Private Function CalculateScale() As Single
			Dim scale As Single = 1.0F
			Dim cWidth As Integer = ClientSize.Width
			Dim cHeight As Integer = ClientSize.Height
			If originalSize.Width > cWidth OrElse originalSize.Height > cHeight Then
				Dim scaleW As Single = cWidth / originalSize.Width
				Dim scaleH As Single = (cHeight / originalSize.Height)
				scale = Math.Min(scaleW, scaleH)
			Else
				If originalSize.Width < cWidth AndAlso originalSize.Height < cHeight Then
					Dim scaleW As Single = cWidth / originalSize.Width
					Dim scaleH As Single = cHeight / originalSize.Height
					scale = Math.Min(scaleW, scaleH)
				Else
					scale = 1.0F
				End If
			End If
			Return scale
		End Function

		Private Function CalculateOffset(ByVal scale As Single) As PointF
			' Centring offset in drawing units. Client 300x300 at scale 1.5 spans 200x200 units,
			' so a 100x200 drawing gets ((200-100)/2, 0) = (50,0).
			Return New PointF((ClientSize.Width / scale - originalSize.Width) / 2, (ClientSize.Height / scale - originalSize.Height) / 2)
		End Function

		''' <summary>
		''' The saved transform is restored after drawing, so anything painted afterwards is not
		''' scaled or mirrored. Mirroring uses a negative X scale and shifts by -width-offset, so
		''' drawing x lands at scale*(width+offset-x), which TransformPoint inverts.
		''' </summary>
		Private Sub HandComponent_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
			If xmlDraw Then
				Dim g As Graphics = e.Graphics
				g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
				Dim oldTransform As Drawing2D.Matrix
				oldTransform = g.Transform
				Dim scale As Single = CalculateScale()
				Dim offset As PointF = CalculateOffset(scale)
				g.ScaleTransform(CSng(IIf(fliped, -scale, scale)), scale)
				g.TranslateTransform(CSng(IIf(fliped, -originalSize.Width - offset.X, offset.X)), offset.Y)
				Draw(g)
				g.Transform = oldTransform
			Else
				Dim g As Graphics = e.Graphics
				Dim strForm As New StringFormat()
				strForm.Alignment = StringAlignment.Center
				g.DrawString("Hand component", Font, Brushes.Black, ClientRectangle, strForm)
			End If
		End Sub


		''' <summary>
		''' Turns a relative path operand into an absolute point by adding it to the last point.
		''' </summary>
		Private Function ToAbsolute(ByVal absolute As PointF, ByVal reliative As PointF) As PointF
			Return PointF.Add(absolute, New SizeF(reliative.X, reliative.Y))
		End Function

		''' <summary>
		''' Reads a small subset of path data, with tokens split on commas and spaces. M or m sets
		''' the start point as given. L or l adds one line. Z closes the figure. C or c sets
		''' relative mode, and the bare coordinate pairs that follow fill cubic Bezier points.
		''' Relative mode persists until the next L or C command. Only paths with a title inside a
		''' titled group get a position.
		''' </summary>
		Private Sub ProcessPath(ByVal xml As System.Xml.XmlReader)
			Dim attributeCount As Integer = xml.AttributeCount
			Dim path As New SvgPath(current)
			current.Elements.Add(path)
			For i As Integer = 0 To attributeCount - 1
				xml.MoveToAttribute(i)
				Select Case xml.Name
					Case "d"
						Dim gp As New System.Drawing.Drawing2D.GraphicsPath()
						Dim values As String() = xml.Value.Split(New Char() {","c, " "c})
						Dim points(3) As PointF
						Dim lastPoint As PointF = New PointF()
						Dim index As Integer = 0
						Dim cnt As Integer = 0
						Dim isRelative As Boolean = False
						While index < values.Length
							If values(index) = "m" OrElse values(index) = "M" Then
								lastPoint = New PointF(Single.Parse(values(index + 1), System.Globalization.CultureInfo.InvariantCulture), Single.Parse(values(index + 2), System.Globalization.CultureInfo.InvariantCulture))
								index += 3
							ElseIf values(index) = "l" OrElse values(index) = "L" Then
								isRelative = Char.IsLower(values(index)(0))
								Dim pnt As New PointF(Single.Parse(values(index + 1), System.Globalization.CultureInfo.InvariantCulture), Single.Parse(values(index + 2), System.Globalization.CultureInfo.InvariantCulture))
								index += 3
								If isRelative Then
									pnt = ToAbsolute(lastPoint, pnt)
								End If
								gp.AddLine(lastPoint, pnt)
								lastPoint = pnt
							ElseIf values(index) = "z" OrElse values(index) = "Z" Then
								gp.CloseFigure()
								index += 1
							ElseIf values(index) = "c" OrElse values(index) = "C" Then
								isRelative = Char.IsLower(values(index)(0))
								index += 1
							Else
								Dim curPnt As PointF = New PointF(Single.Parse(values(index), System.Globalization.CultureInfo.InvariantCulture), Single.Parse(values(index + 1), System.Globalization.CultureInfo.InvariantCulture))
								If isRelative Then
									curPnt = ToAbsolute(lastPoint, curPnt)
								End If
								' Example: "M 10,20 c 1,2 3,4 5,6" gives points (10,20), (11,22),
								' (13,24), (15,26) and one Bezier, then lastPoint becomes (15,26).
								' All three pairs are relative to the start point, and cnt cycles
								' 0 → 2 → 3 → 0.
								Select Case cnt
									Case 0
										points(0) = lastPoint
										points(1) = curPnt
										cnt = 2
									Case 2
										points(cnt) = curPnt
										cnt += 1
									Case 3
										points(3) = curPnt
										lastPoint = curPnt
										cnt = 0
										gp.AddBezier(points(0), points(1), points(2), points(3))
								End Select
								index += 2

							End If
						End While
						' Setting Path also builds the Region that SvgPath.HitTest uses.
						path.Path = gp
					Case "style"
						' Only fill and stroke-opacity are read. fill:none becomes transparent.
						' Without stroke-opacity the alpha stays 0, so DrawElement draws an
						' invisible outline.
						Dim styles As String() = xml.Value.Split(New Char() {";"c})
						For j As Integer = 0 To styles.Length - 1
							Dim str As String = styles(j)
							If str.StartsWith("fill:") Then
								str = str.Replace("fill:", "")
								path.FillColor = Color.Transparent
								If str <> "none" Then
									path.FillColor = ColorTranslator.FromHtml(str)
								End If
							ElseIf str.StartsWith("stroke-opacity:") Then
								str = str.Replace("stroke-opacity:", "")
								path.StrokeAlpha = Single.Parse(str, System.Globalization.CultureInfo.InvariantCulture)
							End If
						Next
					Case "Position"
						path.Title = xml.Value
				End Select
			Next i
			path.Position = PositionEx.Unknown
			If path.Title IsNot Nothing Then
				' Finger shapes inside the group titled "Fingers" are the per-finger parts of a
				' slap and get Ex positions. For example, title "Index" becomes IndexFingerEx
				' there and IndexFinger elsewhere, and "Thumb" becomes ThumbEx or Thumb.
				Dim isSlapFinger As Boolean = path.Owner.Title = "Fingers"
				If path.Owner.Title IsNot Nothing Then
					Dim pos As PositionEx = PositionEx.Unknown
					If path.Title = "Thumb" Then
						pos = CType(IIf(isSlapFinger, PositionEx.ThumbEx, PositionEx.Thumb), PositionEx)
					Else
						'add finger ex position only if finger is from slap
						pos = ParsePosition(path.Title & CStr(IIf(isSlapFinger, "FingerEx", "Finger")))
					End If
					path.Position = pos
					' The first element found for a position is kept for filling and hit testing.
					' Later paths with the same position are still drawn but never addressed.
					If pos <> PositionEx.Unknown AndAlso Not items.ContainsKey(pos) Then
						items.Add(pos, path)
					End If
				End If
			End If
		End Sub

		''' <summary>
		''' Reads the group label as its title and a translate(x,y) offset. Example:
		''' "translate(12.5,-3)" loses the word, splits on brackets and commas, and yields
		''' (12.5,-3). Other transforms throw NotImplementedException, so the resource must use only
		''' translations.
		''' </summary>
		Private Sub ProcessGroup(ByVal xml As System.Xml.XmlReader)
			Dim attributeCount As Integer = xml.AttributeCount
			For i As Integer = 0 To attributeCount - 1
				xml.MoveToAttribute(i)
				Select Case xml.Name
					Case "inkscape:label"
						current.Title = xml.Value
					Case "transform"
						If Not xml.Value.StartsWith("translate") Then
							Throw New NotImplementedException("only translate transformation is implemented")
						End If
						Dim str As String = xml.Value
						str = str.Replace("translate", "")
						Dim values As String() = str.Split(New Char() {"("c, ","c, ")"c}, System.StringSplitOptions.RemoveEmptyEntries)
						current.Translate = New PointF(Single.Parse(values(0), System.Globalization.CultureInfo.InvariantCulture), Single.Parse(values(1), System.Globalization.CultureInfo.InvariantCulture))
				End Select
			Next i
			' Structural layer names resolve to Unknown and are only drawn. A label that names a
			' PositionEx member, or "Slap", makes the whole group fillable and hit-testable.
			current.Position = ParsePosition(current.Title)
			If current.Position <> PositionEx.Unknown Then
				items.Add(current.Position, current)
			End If
		End Sub

		''' <summary>
		''' Walks the XML once. A g element deeper than the current group becomes its child. A g at
		''' the same or shallower depth starts a new top-level group in groups. Paths attach to the
		''' current group, and the svg element supplies width and height for scaling.
		''' </summary>
		Private Sub ParseXml(ByVal xml As System.Xml.XmlReader)
			Do While xml.Read()
				If xml.NodeType = System.Xml.XmlNodeType.Element Then
					If xml.Name = "g" Then
						If current IsNot Nothing Then
							If current.Depth < xml.Depth Then
								Dim group As New SvgGroup(current, xml.Depth)
								current.Elements.Add(group)
								current = group
							Else
								If current.Depth > xml.Depth Then
									current = current.Owner
									current = New SvgGroup(Nothing, xml.Depth)
									groups.Add(current)
								Else
									current = New SvgGroup(Nothing, xml.Depth)
									groups.Add(current)
								End If
							End If
						Else
							current = New SvgGroup(Nothing, xml.Depth)
							groups.Add(current)
						End If
						current.Position = PositionEx.Unknown
						ProcessGroup(xml)
					ElseIf xml.Name = "path" Then
						ProcessPath(xml)
					ElseIf xml.Name = "svg" Then
						originalSize = New SizeF(Single.Parse(xml.GetAttribute("width"), System.Globalization.CultureInfo.InvariantCulture), Single.Parse(xml.GetAttribute("height"), System.Globalization.CultureInfo.InvariantCulture))
					End If
				End If
			Loop
		End Sub

		Private Function ParsePosition(ByVal position As String) As PositionEx
			' Layer names that are not positions map to Unknown before Enum.Parse is tried. A
			' missing or unmatched title makes Enum.Parse throw, which is caught and also gives
			' Unknown.
			If position = "Fingers" OrElse position = "Fingerprints" OrElse position = "Palm Creases" OrElse position = "Outline" OrElse position = "FingerprintMarkers" OrElse position = "Fingernails" Then Return PositionEx.Unknown
			If position = "Slap" Then Return PositionEx.FourFingers
			Dim pos As PositionEx
			Try
				pos = CType([Enum].Parse(GetType(PositionEx), position), PositionEx)
			Catch
				pos = PositionEx.Unknown
			End Try
			Return pos
		End Function


		''' <summary>
		''' Only top-level groups are drawn here, and nested ones follow through
		''' SvgGroup.DrawElement. The marker layer is never drawn, yet its positioned shapes still
		''' take part in hit testing through items.
		''' </summary>
		Private Sub Draw(ByVal g As Graphics)
			For Each item As SvgGroup In groups
				If item.Title = "Palm Creases" AndAlso Not _drawCreases Then Continue For
				If item.Title = "FingerprintMarkers" Then Continue For
				If item.Title = "Fingernails" AndAlso Not _drawFingernails Then Continue For
				item.DrawElement(g)
			Next item
		End Sub

		Public Sub SetXml(ByVal xmlString As String, ByVal fliped As Boolean)
			groups.Clear()
			current = Nothing
			' Must be set before parsing, because ParsePosition(PositionEx) and both transforms
			' read it to know which side this hand is.
			Me.fliped = fliped
			Dim reader As New System.Xml.XmlTextReader(New System.IO.StringReader(xmlString))
			' With no resolver, the reader fetches no external entities or DTDs while parsing the
			' embedded drawing.
			reader.XmlResolver = Nothing
			ParseXml(reader)
			reader.Close()

			' Shapes start unfilled, so the hand shows only outlines until RepaintFingers fills
			' the items.
			For Each ell As SvgElement In items.Values
				ell.Fill = False
			Next ell
			xmlDraw = True

		End Sub

		''' <summary>
		''' Reports every mapped position under the point, in dictionary order. Overlapping shapes
		''' are all returned, for example a single finger and the slap that contains it. A group
		''' counts as hit when any of its child paths is.
		''' </summary>
		Public Function HitTest(ByVal point As Point) As List(Of PositionEx)
			If xmlDraw Then
				Dim correctedPoint As Point = TransformPoint(point)
				Dim res As List(Of PositionEx) = New List(Of PositionEx)()
				For Each item As SvgElement In items.Values
					If item.HitTest(correctedPoint) AndAlso item.Position <> PositionEx.Unknown Then
						res.Add(item.Position)
					End If
				Next item
				Return res
			Else
				Return New List(Of PositionEx)()
			End If
		End Function

		Public Function HitTest(ByVal point As Point, ByVal position As PositionEx) As Boolean
			If xmlDraw Then
				Dim correctedPoint As Point = TransformPoint(point)
				' The key check keeps an unmapped position from throwing and makes it return
				' False.
				Return items.ContainsKey(position) AndAlso items(position).HitTest(correctedPoint)
			Else
				Return False
			End If
		End Function


		Public Sub SetFillColor(ByVal position As PositionEx, ByVal color As Color)
			' The dictionary indexer throws KeyNotFoundException for a position with no shape, so
			' callers must pass positions the drawing defines.
			items(position).FillColor = color
		End Sub

		Public Sub FillPosition(ByVal position As PositionEx, ByVal fill As Boolean)
			Dim ell As SvgElement = items(position)
			ell.Fill = fill
			' Refreshes right away only outside a BeginUpdate/EndUpdate batch.
			If beginUpdateCnt = 0 Then
				RefreshThis()
			End If
		End Sub

		Public Sub FillPosition(ByVal position As PositionEx, ByVal fill As Boolean, ByVal fillColor As Color)
			SetFillColor(position, fillColor)
			FillPosition(position, fill)
		End Sub

		Public Sub FillAllPositions(ByVal fill As Boolean, ByVal fillColor As Color)
			For Each ell As SvgElement In items.Values
				ell.FillColor = fillColor
				ell.Fill = fill
			Next ell
			' Unlike FillPosition, this always refreshes, even inside a batch.
			RefreshThis()
		End Sub


		''' <summary>
		''' Does not refresh. Callers such as the Mode setter repaint afterwards.
		''' </summary>
		Public Sub ClearPositions()
			For Each ell As SvgElement In items.Values
				ell.Fill = False
			Next ell
		End Sub

		Public Sub BeginUpdate()
			Me.beginUpdateCnt += 1
		End Sub

		''' <summary>
		''' Calls must pair with BeginUpdate. The refresh happens only when the outermost batch
		''' ends.
		''' </summary>
		Public Sub EndUpdate()
			Me.beginUpdateCnt -= 1
			If beginUpdateCnt = 0 Then
				RefreshThis()
			End If
		End Sub

		#Region "[SVG Data]"

		''' <summary>
		''' Shape positions used for single fingerprints, slap parts and palm areas. PositionIsPalm
		''' searches Palms.
		''' </summary>
		Public Shared ReadOnly Fingerprints() As PositionEx = { PositionEx.IndexFinger, PositionEx.MiddleFinger, PositionEx.RingFinger, PositionEx.LittleFinger, PositionEx.Thumb}
		Public Shared ReadOnly Slaps() As PositionEx = {PositionEx.FourFingers, PositionEx.ThumbEx, PositionEx.IndexFingerEx, PositionEx.MiddleFingerEx, PositionEx.RingFingerEx, PositionEx.LittleFingerEx}
		Public Shared ReadOnly Palms() As PositionEx = { PositionEx.FullPalm, PositionEx.Interdigital, PositionEx.Hypothenar, PositionEx.LowerPalm, PositionEx.Thenar, PositionEx.UpperPalm}

		#End Region

		#Region "PositionTest"

		Public Shared Function PositionIsPalm(ByVal position As PositionEx) As Boolean
			For Each pos As PositionEx In Palms
				If pos = position Then Return True
			Next pos
			Return False
		End Function

		Public Shared Function PositionIsSlap(ByVal position As PositionEx) As Boolean
			' Unlike the outer IsPositionEx, this also counts FourFingers, so GetFinger looks slap
			' groups up in the slap collection.
			Return position = PositionEx.ThumbEx OrElse position = PositionEx.RingFingerEx OrElse position = PositionEx.LittleFingerEx OrElse position = PositionEx.MiddleFingerEx OrElse position = PositionEx.IndexFingerEx OrElse position = PositionEx.FourFingers
		End Function


		Public Shared Function PositionIsFingerprint(ByVal position As PositionEx) As Boolean
			Return position = PositionEx.IndexFinger OrElse position = PositionEx.MiddleFinger OrElse position = PositionEx.RingFinger OrElse position = PositionEx.LittleFinger OrElse position = PositionEx.Thumb
		End Function

		#End Region


		''' <summary>
		''' Read by Draw to decide whether the crease layer is painted.
		''' </summary>
		Private _drawCreases As Boolean

		Public Property DrawCreases() As Boolean
			Get
				Return _drawCreases
			End Get
			Set(ByVal value As Boolean)
					If _drawCreases <> value Then
						_drawCreases = value
						RefreshThis()
					End If
			End Set
		End Property

		Private _drawFingernails As Boolean

		Public Property DrawFingerNails() As Boolean
			Get
				Return _drawFingernails
			End Get
			Set(ByVal value As Boolean)
					If value <> _drawFingernails Then
						_drawFingernails = value
						RefreshThis()
					End If
			End Set
		End Property

		''' <summary>
		''' Strips side and Plain from the NFPosition name. Examples: RightUpperPalm becomes
		''' UpperPalm, PlainLeftFourFingers becomes FourFingers, and LeftThumb becomes Thumb.
		''' PlainThumbs is mapped to Thumb explicitly, writer's palms have no shape, and any name
		''' that is not a PositionEx member gives Unknown.
		''' </summary>
		Public Shared Function ParsePosition(ByVal position As NFPosition) As PositionEx
			If position = NFPosition.PlainThumbs Then
				Return PositionEx.Thumb
			End If
			If position = NFPosition.RightWritersPalm OrElse position = NFPosition.LeftWritersPalm Then
				Return PositionEx.Unknown
			End If
			Dim posStr As String = position.ToString()
			posStr = posStr.Replace("NFPosition.", "")
			posStr = posStr.Replace("Right", "")
			posStr = posStr.Replace("Left", "")
			posStr = posStr.Replace("Plain", "")
			Dim pos As PositionEx
			Try
				pos = CType([Enum].Parse(GetType(PositionEx), posStr), PositionEx)
			Catch
				pos = PositionEx.Unknown
			End Try
			Return pos
		End Function

		''' <summary>
		''' Same stripping plus "Ex". LeftIndexFinger becomes IndexFingerEx, LeftThumb becomes
		''' ThumbEx, and PlainRightFourFingers becomes FourFingersEx, which shares its value with
		''' FourFingers. PlainThumbs becomes "ThumbsEx", which is not a member and gives Unknown, so
		''' FillFingerEx treats it separately.
		''' </summary>
		Public Shared Function ParsePositionEx(ByVal position As NFPosition) As PositionEx
			Dim posStr As String = position.ToString()
			posStr = posStr.Replace("Plain", "")
			posStr = posStr.Replace("Right", "")
			posStr = posStr.Replace("Left", "")
			posStr = posStr & "Ex"
			Dim pos As PositionEx
			Try
				pos = CType([Enum].Parse(GetType(PositionEx), posStr), PositionEx)
			Catch
				pos = PositionEx.Unknown
			End Try
			Return pos
		End Function

		''' <summary>
		''' Reverse mapping for one hand. IndexFingerEx on the left becomes LeftIndexFinger, ThumbEx
		''' becomes LeftThumb or RightThumb, UpperPalm on the right becomes RightUpperPalm, and
		''' FourFingers picks the side's plain four-finger slap. Enum.Parse throws if the built name
		''' is not an NFPosition member.
		''' </summary>
		Public Shared Function ParsePosition(ByVal position As PositionEx, ByVal isLeft As Boolean) As NFPosition
			If position = PositionEx.Unknown Then
				Return NFPosition.Unknown
			End If
			If position = PositionEx.FourFingers Then
				Return CType(IIf(isLeft, NFPosition.PlainLeftFourFingers, NFPosition.PlainRightFourFingers), NFPosition)
			End If
			Dim strPos As String = position.ToString()
			strPos = strPos.Replace("Ex", "")
			' Enum.ToString may give the short alias of a finger (Mono gives "Index" for IndexFinger).
			If Array.IndexOf({"Index", "Middle", "Ring", "Little"}, strPos) >= 0 Then strPos &= "Finger"
			strPos = CType(IIf(isLeft, "Left", "Right"), String) + strPos
			Return CType([Enum].Parse(GetType(NFPosition), strPos), NFPosition)
		End Function

		Public Function ParsePosition(ByVal position As PositionEx) As NFPosition
			' The unmirrored hand is the left one, so isLeft is the inverse of fliped.
			Return ParsePosition(position, Not fliped)
		End Function

		''' <summary>
		''' Common base for drawn shapes. Fill, FillColor and Position are what the outer control
		''' changes and tests through the items map.
		''' </summary>
		Private MustInherit Class SvgElement

			Public MustOverride Sub DrawElement(ByVal g As Graphics)
			Public MustOverride Function HitTest(ByVal point As Point) As Boolean


			Private _title As String
			Public Overridable Property Title() As String
				Get
					Return Me._title
				End Get
				Set(ByVal value As String)
						Me._title = value
				End Set
			End Property

			Private _fill As Boolean
			Public Overridable Property Fill() As Boolean
				Get
					Return Me._fill
				End Get
				Set(ByVal value As Boolean)
						Me._fill = value
				End Set
			End Property

			Private _fillColor As Color
			Public Overridable Property FillColor() As Color
				Get
					Return Me._fillColor
				End Get
				Set(ByVal value As Color)
						Me._fillColor = value
				End Set
			End Property

			Private _position As PositionEx
			Public Overridable Property Position() As PositionEx
				Get
					Return Me._position
				End Get
				Set(ByVal value As PositionEx)
						Me._position = value
				End Set
			End Property

		End Class

		''' <summary>
		''' A single outline built from path data. Hit testing uses a Region created whenever Path
		''' is set, not the pen outline.
		''' </summary>
		Private Class SvgPath
			Inherits SvgElement

			Private _gp As System.Drawing.Drawing2D.GraphicsPath
			Private _strokeAlpha As Single
			Private _region As System.Drawing.Region = Nothing
			Private _owner As SvgGroup = Nothing

			Public Property Path() As System.Drawing.Drawing2D.GraphicsPath
				Get
					Return Me._gp
				End Get
				Set(ByVal value As System.Drawing.Drawing2D.GraphicsPath)
						Me._gp = value
						Me._region = New System.Drawing.Region(Me._gp)
				End Set
			End Property

			Public Property StrokeAlpha() As Single
				Get
					Return Me._strokeAlpha
				End Get
				Set(ByVal value As Single)
						Me._strokeAlpha = value
				End Set
			End Property

			Public Property Owner() As SvgGroup
				Get
					Return Me._owner
				End Get
				Set(ByVal value As SvgGroup)
						Me._owner = value
				End Set
			End Property

			Public Overrides Sub DrawElement(ByVal g As System.Drawing.Graphics)
				' Stroke alpha is a 0..1 fraction scaled to 0..255, so 0.5 gives 127. The outline
				' is drawn first and the fill is painted over it when Fill is set.
				Using pen As New Pen(Color.FromArgb(CInt(Fix(_strokeAlpha * 255)), Color.Black))
					g.DrawPath(pen, Me._gp)
					If Fill Then
						Using brush As New SolidBrush(Me.FillColor)
							g.FillPath(brush, Me._gp)
						End Using
					End If
				End Using
			End Sub

			Public Overrides Function HitTest(ByVal point As System.Drawing.Point) As Boolean
				If Me._region Is Nothing Then
					Return False
				End If
				Return Me._region.IsVisible(point)
			End Function

			Public Sub New(ByVal owner As SvgGroup)
				Me._owner = owner
			End Sub
		End Class

		''' <summary>
		''' Container for child shapes. Fill and FillColor cascade to every child, so filling a
		''' positioned group colours all of its paths.
		''' </summary>
		Private Class SvgGroup
			Inherits SvgElement

			Private _translate As PointF
			Private _elements As List(Of SvgElement)
			Private _owner As SvgGroup = Nothing
			Private _fill As Boolean = False

			Public Overrides Property Fill() As Boolean
				Get
					Return Me._fill
				End Get
				Set(ByVal value As Boolean)
						' Propagates only on a real change, so setting the same value again does
						' not walk the children.
						If value <> Me._fill Then
							Me._fill = value
							For Each item As SvgElement In _elements
								item.Fill = value
							Next item
						End If
				End Set
			End Property

			Public Property Elements() As List(Of SvgElement)
				Get
					Return Me._elements
				End Get
				Set(ByVal value As List(Of SvgElement))
						Me._elements = value
				End Set
			End Property

			Public Property Translate() As PointF
				Get
					Return Me._translate
				End Get
				Set(ByVal value As PointF)
						Me._translate = value
				End Set
			End Property

			Public ReadOnly Property Owner() As SvgGroup
				Get
					Return Me._owner
				End Get
			End Property

			Private _depth As Integer = 0

			Public ReadOnly Property Depth() As Integer
				Get
					Return Me._depth
				End Get
			End Property

			Public Sub New(ByVal owner As SvgGroup, ByVal depth As Integer)
				Me._depth = depth
				Me._owner = owner
				Me._elements = New List(Of SvgElement)()
			End Sub

			Public Overrides Sub DrawElement(ByVal g As System.Drawing.Graphics)
				Dim old As Drawing2D.Matrix = g.Transform
				' Comparing with Nothing compares against (0,0), so a group with no translation
				' skips the extra transform. The previous transform is restored, so siblings are
				' not shifted.
				If Me._translate <> Nothing Then
					g.TranslateTransform(Me._translate.X, Me._translate.Y)
				End If
				For Each path As SvgElement In _elements
					path.DrawElement(g)
				Next path
				g.Transform = old
			End Sub

			Public Overrides Function HitTest(ByVal point As System.Drawing.Point) As Boolean
				For Each path As SvgElement In _elements
					If path.HitTest(point) Then
						Return True
					End If
				Next path
				Return False
			End Function
			Private _fillColor As Color = Color.Transparent
			Public Overrides Property FillColor() As Color
				Get
					Return Me._fillColor
				End Get
				Set(ByVal value As Color)
						' The colour is pushed to the children, which is where painting reads it.
						For Each path As SvgElement In _elements
							path.FillColor = value
						Next path
				End Set
			End Property


		End Class

	End Class

	#End Region

	#Region "[Etc]"

	''' <summary>
	''' Single fingerprints use bits 1 to 16, and slap parts use bits 32 to 256. FourFingers is 480
	''' = 32+64+128+256, the sum of the four slap finger bits. The short aliases share values with
	''' the full names, so Enum.Parse accepts names such as "Index". Unknown is 0, which is also
	''' what Find returns when nothing matches.
	''' </summary>
	Private Enum PositionEx
		Thumb = 1
		IndexFinger = 2
		Index = 2
		MiddleFinger = 4
		Middle = 4
		RingFinger = 8
		Ring = 8
		LittleFinger = 16
		Little = 16
		FourFingers = 480
		FourFingersEx = 480
		IndexFingerEx = 32
		IndexEx = 32
		MiddleFingerEx = 64
		MiddleEx = 64
		RingFingerEx = 128
		RingEx = 128
		LittleFingerEx = 256
		LittleEx = 256
		ThumbEx = 512
		FullPalm = 1024
		UpperPalm = 2048
		LowerPalm = 4096
		Thenar = 8192
		Hypothenar = 16384
		Interdigital = 32768
		Unknown = 0
	End Enum

	#End Region

	#Region "FingerCollection"

	''' <summary>
	''' Keyed by NFPosition, so at most one item per position. A duplicate makes Dictionary.Add
	''' throw inside AddInternal.
	''' </summary>
	Public Class FingerCollection
		Implements ICollection

		Protected items As New System.Collections.Generic.Dictionary(Of NFPosition, Finger)()

		Friend Sub AddInternal(ByVal ParamArray fingers As Finger())
			For Each finger As Finger In fingers
				' Index is the count before insertion, so items added in order get 0, 1, 2 and so
				' on.
				finger.Index = items.Count
				finger.Owner = Me
				items.Add(finger.Position, finger)
			Next finger
		End Sub


		Friend Sub Clear()
			items.Clear()
		End Sub

		''' <summary>
		''' Returns Nothing for a position not in the collection, and callers such as
		''' finger_OnChange and GetFinger check for that.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal position As NFPosition) As Finger
			Get
				If items.ContainsKey(position) Then
					Return items(position)
				End If
				Return Nothing
			End Get
		End Property

		''' <summary>
		''' Walks the values one by one, so the lookup is linear. An index past the end throws
		''' ArgumentOutOfRangeException, and a negative index returns the first item.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal index As Integer) As Finger
			Get
				Dim enumerator As System.Collections.Generic.IEnumerator(Of Finger) = items.Values.GetEnumerator()
				enumerator.MoveNext()
				While index > 0
					index -= 1
					If Not enumerator.MoveNext() Then
						Throw New ArgumentOutOfRangeException("index")
					End If
				End While
				Return enumerator.Current
			End Get
		End Property

		Public ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
			Get
				Return False
			End Get
		End Property


		Public ReadOnly Property Count() As Integer Implements ICollection.Count
			Get
				Return items.Count
			End Get
		End Property


		Public ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
			Get
				Return False
			End Get
		End Property


		Public Sub CopyTo(ByVal array As System.Array, ByVal arrayIndex As Integer) Implements ICollection.CopyTo
			' Requires room for every item from arrayIndex onward, and the target must be a Finger
			' array or DirectCast throws. An arrayIndex equal to the array length is rejected even
			' when the collection is empty.
			If arrayIndex < 0 OrElse arrayIndex >= array.Length OrElse arrayIndex + items.Values.Count > array.Length Then
				Throw New ArgumentOutOfRangeException("arrayIndex")
			End If
			Dim ar As Finger() = DirectCast(array, Finger())
			For Each rec As Finger In items.Values
				ar(arrayIndex) = rec
				arrayIndex += 1
			Next rec
		End Sub


		Private Function System_Collections_IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
			Return items.Values.GetEnumerator()
		End Function

	End Class

	#End Region

	#Region "Methods"

	''' <summary>
	''' Only acts in palm mode and keeps only palm positions. Nothing clears the list. Palm items
	''' are rebuilt before the PositionEx list is refreshed, so selections and records on earlier
	''' palm items are dropped.
	''' </summary>
	Public Sub SetAllowedPalmPositions(ByVal positions As IEnumerable(Of NFPosition))
		If _mode <> SelectorCtrlMode.Palms Then
			Return
		End If

		_allowedNFPositions.Clear()
		If positions IsNot Nothing Then
			For Each position As NFPosition In positions
				If NBiometricTypes.IsPositionPalm(position) Then
					_allowedNFPositions.Add(position)
				End If
			Next position
		End If

		SetSelectorItems(_mode)
		UpdatePositionList()
	End Sub

	''' <summary>
	''' Returns Nothing outside palm mode. Otherwise it returns a copy, so changing the result does
	''' not change the allowed list.
	''' </summary>
	Public Function GetAllowedPalmPositions() As IEnumerable(Of NFPosition)
		If _mode <> SelectorCtrlMode.Palms Then
			Return Nothing
		End If
		Return _allowedNFPositions.ToArray()
	End Function


	''' <summary>
	''' Only these exact flag combinations are accepted. Any other combination is rejected by the
	''' Mode setter.
	''' </summary>
	Public Shared Function ModeIsValid(ByVal mode As SelectorCtrlMode) As Boolean
		Select Case mode
			Case SelectorCtrlMode.Fingers, SelectorCtrlMode.Slaps, SelectorCtrlMode.All, SelectorCtrlMode.AllSeparateThumbs, SelectorCtrlMode.SlapsSeparateThumbs, SelectorCtrlMode.Palms
				Return True
			Case Else
				Return False
		End Select
	End Function

	Public Sub SelectAllFingers(ByVal [select] As Boolean)
		' Item events are muted while the flags change, so finger_OnChange does not run per
		' finger. One repaint at the end applies the new colours.
		BeginHandsUpdate()
		FireFingersEvents(False)
		For Each finger As Finger In _fingers
			finger.Selected = [select]
		Next finger
		FireFingersEvents(True)
		EndHandsUpdate()
		RepaintFingers()
	End Sub

	Public Sub SelectAllSlaps(ByVal [select] As Boolean)
		BeginHandsUpdate()
		FireFingersEvents(False)
		For Each finger As Finger In _slaps
			finger.Selected = [select]
		Next finger
		FireFingersEvents(True)
		EndHandsUpdate()
		RepaintFingers()
	End Sub

	Public Sub ClearHighlights()
		BeginHandsUpdate()
		FireFingersEvents(False)
		For Each finger As Finger In _fingers
			' Amputated fingers keep their highlight flag. Their amputated colour wins in
			' GetFillColor anyway.
			If Not finger.Amputated Then
				finger.Highlight = False
			End If
		Next finger
		For Each finger As Finger In _slaps
			finger.Highlight = False
		Next finger
		For Each palm As Palm In _palms
			palm.Highlight = False
		Next palm
		FireFingersEvents(True)
		EndHandsUpdate()
		RepaintFingers()
	End Sub

	Public Sub ClearFingers()
		BeginHandsUpdate()
		FireFingersEvents(False)
		For Each finger As Finger In _fingers
			finger.Record = Nothing
			finger.Selected = False
		Next finger
		' ClearHighlights runs its own nested batch and switches events back on before this method
		' does. Begin/End nesting still defers the refresh to the outermost EndHandsUpdate.
		ClearHighlights()
		FireFingersEvents(True)
		EndHandsUpdate()
		RepaintFingers()
	End Sub

	Public Sub ClearSlaps()
		BeginHandsUpdate()
		FireFingersEvents(False)
		For Each finger As Finger In _slaps
			finger.Record = Nothing
			finger.Selected = False
		Next finger
		ClearHighlights()
		FireFingersEvents(True)
		EndHandsUpdate()
		RepaintFingers()
	End Sub

	Public Sub ClearPalms()
		BeginHandsUpdate()
		FireFingersEvents(False)
		For Each palm As Palm In _palms
			palm.Record = Nothing
			palm.Selected = False
		Next palm
		ClearHighlights()
		FireFingersEvents(True)
		EndHandsUpdate()
	End Sub

	Public Sub Clear()
		' The outer batch makes the three clears end in a single refresh per hand.
		BeginHandsUpdate()
		ClearFingers()
		ClearSlaps()
		ClearPalms()
		EndHandsUpdate()
	End Sub

	''' <summary>
	''' Drops enrolment data but keeps selection and highlight.
	''' </summary>
	Public Sub ClearRecords()
		BeginHandsUpdate()
		FireFingersEvents(False)
		For Each finger As Finger In _fingers
			finger.Record = Nothing
		Next finger
		For Each finger As Finger In _slaps
			finger.Record = Nothing
		Next finger
		For Each palm As Palm In _palms
			palm.Record = Nothing
		Next palm
		FireFingersEvents(True)
		EndHandsUpdate()
		RepaintFingers()
	End Sub

	#End Region

	#Region "Implementation"

	Private Sub FingerSelector_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
		Dim labelWidth As Integer
		' Splits the control in half, minus a 2-pixel gap. Width 400 gives labelWidth 198. A
		' 60-pixel label is then centred at 69 on the left and at 69+200 = 269 on the right.
		labelWidth = Me.Width \ 2 - 2
		splitContainer.SplitterDistance = labelWidth
		labelLeftHand.Left = CInt((labelWidth - labelLeftHand.Width) / 2)
		labelRightHand.Left = CInt((labelWidth - labelRightHand.Width) / 2 + labelWidth + 2)
	End Sub

	Private Sub BeginHandsUpdate()
		leftHand.BeginUpdate()
		rightHand.BeginUpdate()
	End Sub

	Private Sub EndHandsUpdate()
		leftHand.EndUpdate()
		rightHand.EndUpdate()
	End Sub

	Private Sub UpdatePositionList()
		_allowedPositions.Clear()
		' Maps each allowed NFPosition to its shape and removes duplicates. In Slaps mode,
		' PlainLeftFourFingers, PlainRightFourFingers and PlainThumbs give FourFingers once plus
		' Thumb.
		For Each nfpos As NFPosition In _allowedNFPositions
			Dim pos As PositionEx = HandComponent.ParsePosition(nfpos)
			If pos <> PositionEx.Unknown AndAlso Not _allowedPositions.Contains(pos) Then
				_allowedPositions.Add(pos)
			End If
		Next nfpos
		' Slap thumbs are drawn as ThumbEx shapes, which ParsePosition never produces, so ThumbEx
		' is added whenever the mode includes slaps and any thumb position is allowed.
		If (_mode And SelectorCtrlMode.Slaps) = SelectorCtrlMode.Slaps AndAlso (_allowedNFPositions.Contains(NFPosition.LeftThumb) OrElse _allowedNFPositions.Contains(NFPosition.RightThumb) OrElse _allowedNFPositions.Contains(NFPosition.PlainThumbs)) Then
			_allowedPositions.Add(PositionEx.ThumbEx)
		End If
	End Sub


	Private Sub SetAllowedPositions(ByVal mode As SelectorCtrlMode)
		_allowedNFPositions.Clear()
		If (mode And SelectorCtrlMode.Fingers) = SelectorCtrlMode.Fingers Then
			_allowedNFPositions.AddRange(FingerPositions)
		End If
		If (mode And SelectorCtrlMode.Palms) = SelectorCtrlMode.Palms Then
			_allowedNFPositions.AddRange(PalmPositions)
		End If
		' The separate-thumbs layout is tested first, so it replaces the plain slap layout when
		' its flags are present.
		If (mode And SelectorCtrlMode.SlapsSeparateThumbs) = SelectorCtrlMode.SlapsSeparateThumbs Then
			_allowedNFPositions.AddRange(Slaps2ThumbsPositions)
		ElseIf (mode And SelectorCtrlMode.Slaps) = SelectorCtrlMode.Slaps Then
			_allowedNFPositions.AddRange(SlapsPositions)
		End If
	End Sub

	''' <summary>
	''' Palm modes build only the allowed palm items. Every other mode builds all ten fingers plus
	''' the slap items. In those, single thumbs are plain Finger items, while four-finger slaps and
	''' PlainThumbs are MultiFinger items. Every item's OnChange goes to finger_OnChange.
	''' </summary>
	Private Sub SetSelectorItems(ByVal mode As SelectorCtrlMode)
		_fingers.Clear()
		_palms.Clear()
		_slaps.Clear()
		If (mode And SelectorCtrlMode.Palms) = SelectorCtrlMode.Palms Then
			For Each pos As NFPosition In PalmPositions
				If _allowedNFPositions.Contains(pos) Then
					Dim p As New Palm(pos)
					AddHandler p.OnChange, AddressOf finger_OnChange
					_palms.AddInternal(p)
				End If
			Next pos
		Else
			For Each pos As NFPosition In FingerPositions
				Dim f As New Finger(pos)
				AddHandler f.OnChange, AddressOf finger_OnChange
				_fingers.AddInternal(f)
			Next pos
			Dim posses() As NFPosition = CType(IIf((mode And SelectorCtrlMode.SeparateThumbs) = SelectorCtrlMode.SeparateThumbs, Slaps2ThumbsPositions, SlapsPositions), NFPosition())
			For Each pos As NFPosition In posses
				Dim f As Finger = Nothing
				If pos = NFPosition.LeftThumb OrElse pos = NFPosition.RightThumb Then
					f = New Finger(pos)
				Else
					f = New MultiFinger(pos)
				End If
				AddHandler f.OnChange, AddressOf finger_OnChange
				_slaps.AddInternal(f)
			Next pos
		End If
	End Sub

	Private Sub RepaintFingers()
		BeginHandsUpdate()
		' The finally block keeps the update counters balanced, so the hands keep refreshing even
		' if a fill throws.
		Try
			For Each finger As Finger In _fingers
				FillFinger(finger)
			Next finger
			For Each finger As Finger In _slaps
				FillFinger(finger)
			Next finger
			For Each pFinger As Finger In _palms
				FillFinger(pFinger)
			Next pFinger
		Finally
			EndHandsUpdate()
		End Try
	End Sub

	''' <summary>
	''' Keeps individual fingers and slap items in step. A slap highlight spreads to its inner
	''' fingers, and amputation spreads both ways. Example: amputating LeftIndexFinger on the
	''' fingers side marks the index entry of the PlainLeftFourFingers item. Events are muted during
	''' the sync so the mirrored changes do not call back here.
	''' </summary>
	Private Sub finger_OnChange(ByVal sender As Object, ByVal e As StateArgs)
		BeginHandsUpdate()
		Try
			Dim finger As Finger = TryCast(sender, Finger)
			Dim sender_is_slap As Boolean = finger.Owner Is _slaps
			FireFingersEvents(False)
			If e.State = State.Higlight Then
				If sender_is_slap Then
					If TypeOf finger Is MultiFinger Then
						Dim mFinger As MultiFinger = TryCast(finger, MultiFinger)
						For Each pos As NFPosition In mFinger.InnerFingers
							' The indexer returns Nothing for a position that has no finger item,
							' so such inner positions are skipped.
							Dim singleFinger As Finger = _fingers(pos)
							If singleFinger IsNot Nothing Then
								singleFinger.Highlight = finger.Highlight
							End If
						Next pos
					Else
						_fingers(finger.Position).Highlight = finger.Highlight
					End If
				End If
			End If
			If e.State = State.Amputated OrElse e.State = State.NotAmputated Then
				Dim amp As Boolean = e.State = State.Amputated
				Dim pos As NFPosition = finger.Position
				If Not sender_is_slap Then
					Dim slap_item As Finger = GetSlapItem(finger.Position)
					If slap_item.IsSingleFinger Then
						slap_item.Amputated = amp
					Else
						CType(slap_item, MultiFinger)(pos).Amputated = amp
					End If
				Else
					If finger.IsSingleFinger Then
						_fingers(pos).Amputated = amp
					Else
						Dim mf As MultiFinger = TryCast(finger, MultiFinger)
						For Each p As NFPosition In mf.InnerFingers
							_fingers(p).Amputated = mf(p).Amputated
						Next p
					End If
				End If
			End If
			FireFingersEvents(True)
			RepaintFingers()
		Finally
			EndHandsUpdate()
		End Try
	End Sub


	''' <summary>
	''' Returns the colour for the highest-priority state and sets fill to True. With no state set,
	''' fill is False and the returned colour is not used for painting.
	''' </summary>
	Private Function GetFillColor(ByVal finger As Finger, <System.Runtime.InteropServices.Out()> ByRef fill As Boolean) As Color
		fill = True
		If finger.Amputated Then
			Return _amputatedFingerColor
		End If
		If finger.Highlight Then
			Return _highlightFingerColor
		End If
		If finger.IsEnrolled Then
			Return _enrolledFingerColor
		End If
		If finger.Selected Then
			Return _selectedFingerColor
		End If
		fill = False
		Return Color.AliceBlue
	End Function

	Private Function GetHand(ByVal position As NFPosition) As HandComponent
		Return CType(IIf(NBiometricTypes.IsPositionLeft(position), leftHand, rightHand), HandComponent)
	End Function

	Private Function GetFinger(ByVal hand As HandComponent, ByVal position As PositionEx) As Finger
		' Converts the shape into this hand's NFPosition before choosing the collection. Each
		' collection lookup returns Nothing when the item is missing.
		Dim fposition As NFPosition = hand.ParsePosition(position)
		If HandComponent.PositionIsPalm(position) Then
			Return _palms(fposition)
		Else
			If HandComponent.PositionIsSlap(position) Then
				' Without separate thumbs, both hands' slap thumb shapes belong to the single
				' PlainThumbs item.
				If position = PositionEx.ThumbEx AndAlso Not (_mode And SelectorCtrlMode.SeparateThumbs) = SelectorCtrlMode.SeparateThumbs Then
					Return _slaps(NFPosition.PlainThumbs)
				End If
				Return _slaps(fposition)
			Else
				Return _fingers(fposition)
			End If
		End If
	End Function

	''' <summary>
	''' In modes with the Fingers flag, a single fingerprint beats the slap shapes that overlap it.
	''' Otherwise the first hit wins, which in palm mode is the order set by SortPalmPositions.
	''' </summary>
	Private Function ChooseBestFit(ByVal positions As List(Of PositionEx)) As PositionEx
		If positions.Count = 0 Then
			Return PositionEx.Unknown
		End If
		If (_mode And SelectorCtrlMode.Fingers) = SelectorCtrlMode.Fingers Then
			For Each pos As PositionEx In positions
				If HandComponent.PositionIsFingerprint(pos) Then
					Return pos
				End If
			Next pos
		End If
		Return positions(0)
	End Function

	''' <summary>
	''' Per-finger parts of a slap only. Unlike PositionIsSlap, FourFingers is excluded.
	''' </summary>
	Private Function IsPositionEx(ByVal pos As PositionEx) As Boolean
		Return pos = PositionEx.ThumbEx OrElse pos = PositionEx.RingFingerEx OrElse pos = PositionEx.MiddleFingerEx OrElse pos = PositionEx.LittleFingerEx OrElse pos = PositionEx.IndexFingerEx
	End Function


	''' <summary>
	''' Orders palm hits from small areas to FullPalm and drops non-palm positions. Example: hits
	''' FullPalm, Thenar and LowerPalm give Thenar, LowerPalm, FullPalm. A favoured LowerPalm
	''' rotates this to LowerPalm, FullPalm, Thenar, keeping the cyclic order.
	''' </summary>
	Private Sub SortPalmPositions(ByRef hit As List(Of PositionEx))
		Dim newHit As New List(Of PositionEx)()
		If hit.Contains(PositionEx.Interdigital) Then
			newHit.Add(PositionEx.Interdigital)
		End If
		If hit.Contains(PositionEx.Thenar) Then
			newHit.Add(PositionEx.Thenar)
		End If
		If hit.Contains(PositionEx.Hypothenar) Then
			newHit.Add(PositionEx.Hypothenar)
		End If
		If hit.Contains(PositionEx.LowerPalm) Then
			newHit.Add(PositionEx.LowerPalm)
		End If
		If hit.Contains(PositionEx.UpperPalm) Then
			newHit.Add(PositionEx.UpperPalm)
		End If
		If hit.Contains(PositionEx.FullPalm) Then
			newHit.Add(PositionEx.FullPalm)
		End If
		If _favoredPosition <> PositionEx.Unknown AndAlso newHit.Contains(_favoredPosition) Then
			Do While _favoredPosition <> newHit(0)
				newHit.Add(newHit(0))
				newHit.RemoveAt(0)
			Loop
		End If
		hit = newHit
	End Sub

	''' <summary>
	''' Set differences between this move and the last one. Example: previous Thumb and hit Thumb
	''' plus FourFingers give entered FourFingers, exited none, and other Thumb.
	''' </summary>
	Private Sub SortPositions(ByVal hit As List(Of PositionEx), ByVal previous As List(Of PositionEx), <System.Runtime.InteropServices.Out()> ByRef entered As List(Of PositionEx), <System.Runtime.InteropServices.Out()> ByRef exited As List(Of PositionEx), <System.Runtime.InteropServices.Out()> ByRef other As List(Of PositionEx))
		exited = New List(Of PositionEx)()
		For Each pos As PositionEx In previous
			If Not hit.Contains(pos) Then
				exited.Add(pos)
			End If
		Next pos
		entered = New List(Of PositionEx)()
		For Each pos As PositionEx In hit
			If Not previous.Contains(pos) Then
				entered.Add(pos)
			End If
		Next pos
		other = New List(Of PositionEx)()
		For Each pos As PositionEx In hit
			If Not entered.Contains(pos) AndAlso Not exited.Contains(pos) Then
				other.Add(pos)
			End If
		Next pos
	End Sub

	Private Function FilterPositions(ByVal hit As List(Of PositionEx), ByVal filterEx As Boolean) As List(Of PositionEx)
		Dim result As New List(Of PositionEx)()
		For Each hitPos As PositionEx In hit
			If _allowedPositions.Contains(hitPos) Then
				' With filterEx, slap finger parts are dropped, so a click lands on the slap
				' itself rather than on one finger of it.
				If Not filterEx OrElse Not IsPositionEx(hitPos) Then
					result.Add(hitPos)
				End If
			End If
		Next hitPos
		Return result
	End Function

	Private Sub FireFingersEvents(ByVal fire As Boolean)
		For Each finger As Finger In _fingers
			finger.FireEvents = fire
		Next finger
		For Each finger As Finger In _slaps
			finger.FireEvents = fire
		Next finger
		For Each palm As Palm In _palms
			palm.FireEvents = fire
		Next palm

	End Sub

	Private Sub FingerMouseEnter(ByVal position As PositionEx, ByVal hand As HandComponent)
		If DefaultMouseEnterLeave Then
			Dim finger As Finger = GetFinger(hand, position)
			' Amputated and enrolled items are not highlighted, so their own colours stay visible
			' under the pointer.
			If finger IsNot Nothing AndAlso Not finger.Amputated AndAlso Not finger.IsEnrolled Then
				finger.Highlight = True
			End If
		End If

		' PositionMouseEnterEvent is the compiler's backing field for the event. It is non-Nothing
		' only when at least one handler is attached.
		If PositionMouseEnterEvent IsNot Nothing Then
			Dim f As Finger = GetFinger(hand, position)
			If f IsNot Nothing Then
				RaiseEvent PositionMouseEnter(Me, New FingerEvent(f, Nothing))
			End If
		End If
	End Sub

	Private Sub FingerMouseExit(ByVal position As PositionEx, ByVal hand As HandComponent)
		If Me.DefaultMouseEnterLeave Then
			Dim finger As Finger = GetFinger(hand, position)
			If finger IsNot Nothing Then
				finger.Highlight = False
			End If
			' Leaving a single finger inside a slap that is still highlighted puts the finger's
			' highlight back, so the whole slap stays lit.
			If finger IsNot Nothing AndAlso finger.Owner Is Me._fingers Then
				Dim slap_item As Finger = GetSlapItem(finger.Position)
				If slap_item.Highlight Then
					finger.Highlight = True
				End If
			End If
		End If

		If PositionMouseExitEvent IsNot Nothing Then
			Dim f As Finger = GetFinger(hand, position)
			If f IsNot Nothing Then
				RaiseEvent PositionMouseExit(Me, New FingerEvent(f, Nothing))
			End If
		End If
	End Sub

	Private Function GenerateTooltipMessage(ByVal hit As List(Of PositionEx), ByVal bestFit As PositionEx) As String
		' With one hit or none there are no alternatives to list, and a single space is returned.
		If hit.Count <= 1 Then
			Return " "
		End If
		Dim info As String = "This is also: "
		For Each pos As PositionEx In hit
			If pos <> bestFit Then
				' Example: hits Thenar and FullPalm with best fit Thenar give "This is also:
				' FullPalm, " followed by a newline and the hint.
				info &= pos.ToString() & ", "
			End If
		Next pos
		info = info & vbLf & "Click right mouse button to show other position"
		Return info
	End Function


	Private Function CalculateTooltipLocation(ByVal hc As HandComponent, ByVal pnt As Point) As Point
		' Places the tip 20 pixels right of and below the pointer. For the right hand, the panel's
		' location is used instead of the hand's own.
		If hc Is leftHand Then
			Return New Point(pnt.X + hc.Left + 20, pnt.Y + hc.Top + 20)
		End If
		Return New Point(pnt.X + splitContainer.Panel2.Left + 20, pnt.Y + splitContainer.Panel2.Top + 20)
	End Function

	Private Sub HandComponent_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles leftHand.MouseMove, rightHand.MouseMove
		Dim hand As HandComponent = TryCast(sender, HandComponent)
		Dim prev As List(Of PositionEx) = CType(IIf(hand Is leftHand, _mouseOnLeft, _mouseOnRight), List(Of PositionEx))
		Dim hit As List(Of PositionEx) = hand.HitTest(e.Location)
		' Slap finger parts are kept here, unlike the first attempt in MouseDown.
		hit = FilterPositions(hit, False)
		Dim exited As List(Of PositionEx) = Nothing
		Dim entered As List(Of PositionEx) = Nothing
		Dim other As List(Of PositionEx) = Nothing
		If Me._mode = SelectorCtrlMode.Palms Then
			SortPalmPositions(hit)
		End If
		SortPositions(hit, prev, entered, exited, other)
		Dim bestFit As PositionEx = ChooseBestFit(hit)
		If bestFit <> PositionEx.Unknown Then
			' Palm mode only, and only after real movement, so the tooltip does not flicker on
			' repeated events at one point.
			If Me._mode = SelectorCtrlMode.Palms AndAlso Me._mouseLocation <> e.Location Then
				Dim message As String = GenerateTooltipMessage(hit, bestFit)
				' The title shows the numeric PositionEx value, for example Thenar as 8192.
				Me.toolTip.ToolTipTitle = "Position: " & CType(bestFit, Integer)
				Me.toolTip.Show(message, Me, CalculateTooltipLocation(hand, e.Location))
				Me._mouseLocation = e.Location
			End If
			' Positions still under the pointer that are not the best fit are exited, so only one
			' position per hand stays highlighted.
			For Each pos As PositionEx In other
				If bestFit <> pos Then
					Me.FingerMouseExit(pos, hand)
				End If
			Next pos
		Else

			Me.toolTip.Hide(Me)

		End If
		For Each pos As PositionEx In exited
			FingerMouseExit(pos, hand)
		Next pos
		' prev is the per-hand field itself, so clearing and refilling it records the new hover
		' state for the next move.
		prev.Clear()
		If bestFit <> PositionEx.Unknown Then
			FingerMouseEnter(bestFit, hand)
			prev.Add(bestFit)
		End If
	End Sub

	''' <summary>
	''' Picks the shape under the click as MouseMove does, but a slap wins over its per-finger
	''' shapes, which only name the inner finger. The thumb of a slap has no slap shape of its own,
	''' so ThumbEx counts when nothing else is hit. In palm mode a right click brings the next
	''' overlapping palm area forward.
	''' </summary>
	Private Sub HandComponent_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
		Dim hand As HandComponent = TryCast(sender, HandComponent)
		Dim all As List(Of PositionEx) = hand.HitTest(e.Location)
		' Slap finger parts are left out first, so the slap or single finger wins. If that leaves
		' nothing, as with a slap thumb that has only its ThumbEx shape, all allowed hits are
		' used.
		Dim hit As List(Of PositionEx) = FilterPositions(all, True)
		If hit.Count = 0 Then hit = FilterPositions(all, False)
		If _mode = SelectorCtrlMode.Palms Then
			SortPalmPositions(hit)
			If e.Button = MouseButtons.Right AndAlso hit.Count > 1 Then
				' Moves the second palm area to the front, sorts again and replays a move so
				' highlight and tooltip follow the new choice.
				_favoredPosition = hit(1)
				SortPalmPositions(hit)
				HandComponent_MouseMove(sender, e)
			End If
		End If
		Dim bestFit As PositionEx = ChooseBestFit(hit)
		If bestFit = PositionEx.Unknown Then Return
		Dim f As Finger = GetFinger(hand, bestFit)
		If f Is Nothing Then Return
		' Toggling Selected raises OnChange, which ends in finger_OnChange and a repaint.
		If _autoClicks AndAlso e.Button = MouseButtons.Left Then f.Selected = Not f.Selected
		' Find returns Unknown when no slap finger part was hit. Otherwise the click event also
		' carries which finger inside the slap was clicked.
		Dim inner As PositionEx = all.Find(AddressOf IsPositionEx)
		If TypeOf f Is MultiFinger AndAlso inner <> PositionEx.Unknown Then
			RaiseEvent PositionMouseClick(Me, New FingerEvent(f, hand.ParsePosition(inner), e))
		Else
			RaiseEvent PositionMouseClick(Me, New FingerEvent(f, e))
		End If
	End Sub

	Private Sub HandComponent_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles leftHand.MouseLeave, rightHand.MouseLeave
		' Replays a move at the control origin with no button, so the normal exit logic runs and
		' clears the hover state.
		HandComponent_MouseMove(sender, New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0))
	End Sub


	Private Sub FillFingerEx(ByVal finger As Finger)
		Dim fill As Boolean
		Dim fillColorEx As Color = GetFillColor(finger, fill)
		' PlainThumbs spans both hands, so its ThumbEx shape is filled on each. Other slap items
		' use their Ex shape, and four-finger slaps resolve to the FourFingers group.
		If NBiometricTypes.IsPositionLeftAndRight(finger.Position) Then
			leftHand.FillPosition(PositionEx.ThumbEx, fill, fillColorEx)
			rightHand.FillPosition(PositionEx.ThumbEx, fill, fillColorEx)
		Else
			Dim hand As HandComponent = GetHand(finger.Position)
			Dim position As PositionEx = HandComponent.ParsePositionEx(finger.Position)
			hand.FillPosition(position, fill, fillColorEx)
		End If
		Dim multiFinger As MultiFinger = TryCast(finger, MultiFinger)
		If multiFinger IsNot Nothing Then
			For Each pos As NFPosition In multiFinger.InnerFingers
				Dim isLeft As Boolean = NBiometricTypes.IsPositionLeft(pos)
				Dim fingerEx As PositionEx = HandComponent.ParsePositionEx(pos)
				' Inner finger parts are unfilled so the slap colour shows through. ThumbEx is
				' skipped because for PlainThumbs that shape was just filled above.
				If fingerEx <> PositionEx.ThumbEx Then
					If isLeft Then
						leftHand.FillPosition(fingerEx, False)
					Else
						rightHand.FillPosition(fingerEx, False)
					End If
				End If
			Next pos
			' Missing inner fingers are filled with the amputated colour on their own hand.
			If finger.MissingPositions IsNot Nothing Then
				For Each pos As NFPosition In finger.MissingPositions
					Dim isLeft As Boolean = NBiometricTypes.IsPositionLeft(pos)
					Dim fingerEx As PositionEx = HandComponent.ParsePositionEx(pos)
					If isLeft Then
						leftHand.FillPosition(fingerEx, True, _amputatedFingerColor)
					Else
						rightHand.FillPosition(fingerEx, True, _amputatedFingerColor)
					End If
				Next pos
			End If
		End If
	End Sub


	Private Sub FillFinger(ByVal finger As Finger)
		' Slap items are painted only when the mode includes slaps, and fingers and palms only
		' when their own flag is set. Items of other kinds keep whatever the hands last showed.
		If finger.Owner Is _slaps AndAlso (_mode And SelectorCtrlMode.Slaps) = SelectorCtrlMode.Slaps Then
			FillFingerEx(finger)
			Return
		End If

		If (finger.Owner Is _fingers AndAlso (_mode And SelectorCtrlMode.Fingers) = SelectorCtrlMode.Fingers) OrElse (finger.Owner Is _palms AndAlso (_mode And SelectorCtrlMode.Palms) = SelectorCtrlMode.Palms) Then
			Dim fill As Boolean
			Dim fillColor As Color = GetFillColor(finger, fill)
			Dim position As PositionEx = HandComponent.ParsePosition(finger.Position)
			Dim targetHand As HandComponent = GetHand(finger.Position)
			targetHand.FillPosition(position, fill, fillColor)
		End If
	End Sub


	Private Function GetSlapItem(ByVal position As NFPosition) As Finger
		' Thumbs resolve to their own slap item only with separate thumbs, and otherwise to
		' PlainThumbs. Other fingers go to their side's four-finger slap. The collection returns
		' Nothing when no slap items exist, as in palm mode.
		If position = NFPosition.LeftThumb OrElse position = NFPosition.RightThumb Then
			If (_mode And SelectorCtrlMode.SeparateThumbs) = SelectorCtrlMode.SeparateThumbs Then
				Return _slaps(position)
			Else
				Return _slaps(NFPosition.PlainThumbs)
			End If
		Else
			Return CType(IIf(NBiometricTypes.IsPositionLeft(position), _slaps(NFPosition.PlainLeftFourFingers), _slaps(NFPosition.PlainRightFourFingers)), Finger)
		End If
	End Function

#End Region

End Class
End Namespace
