Imports System.Windows.Forms
Imports Neurotec.Images
Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Gui
Imports Neurotec.IO
Imports Neurotec.Devices
Imports Neurotec.Gui
Imports Neurotec.Licensing
Imports Neurotec.Media
Imports System.Drawing

#Region "WizardEnums"
Friend Enum WizardAction
	[Next] = 0
	Previous
	Cancel
End Enum

Public Enum WizardScenario
	Enroll
	Identify
	Verify
End Enum
#End Region

''' <summary>
''' Hosts an ordered list of pages and shows one at a time in pagePanel. No page is current
''' until Start is called.
''' </summary>
Public Class WizardForm
	Inherits Form

#Region "Delegates"

	''' <summary>
	''' A handler sets cancel to True to keep the wizard on the current page.
	''' </summary>
	Public Delegate Sub WizardButtonClickEvent(ByVal sender As Object, ByVal e As EventArgs, <Runtime.InteropServices.Out()> ByRef cancel As Boolean)
#End Region

#Region "Private fields"
	Private ReadOnly _pages As New List(Of WizardPage)
	''' <summary>
	''' The value -1 means no page is shown. Start requires it to still be -1, and CancelPage
	''' resets it to -1 after closing.
	''' </summary>
	Dim _currentPage As Integer = -1
	Private _btnCancelClick As Boolean
	''' <summary>
	''' One-shot target for the next ShowPrev. The value -1 means go to the page before the
	''' current one.
	''' </summary>
	Private _previousButtonPage As Integer = -1
#End Region

#Region "Constructor / Destructor"

	Public Sub New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' Fills pages to the wizard form
	''' </summary>
	''' <param name="pages">List of pages</param>
	Public Sub New(ByVal ParamArray pages() As WizardPage)
		InitializeComponent()

		Dim pg As WizardPage

		' btnCancel is not declared WithEvents. Elsewhere its DialogResult of Cancel closes
		' the form and Wizard_FormClosing does the work. Under Mono that DialogResult would
		' close the form before the click handler runs, so there the button has none and the
		' click is handled here.
		If SampleSettingsProvider.IsMonoRuntime Then
			btnCancel.DialogResult = DialogResult.None
			AddHandler btnCancel.Click, AddressOf btnCancel_Click
		End If

		For Each pg In pages
			' Pages start hidden. ShowPage makes one visible at a time, which raises its
			' PageOpened event.
			pg._wizard = Me
			pg.Visible = False

			_pages.Add(pg)
		Next
	End Sub
#End Region

#Region "Public properties"
	<System.ComponentModel.Category("Wizard")> _
	Public ReadOnly Property PageCount() As Integer
		Get
			Return _pages.Count
		End Get
	End Property

	<System.ComponentModel.Category("Wizard")> _
	Public ReadOnly Property CurrentPageNumber() As Integer
		Get
			Return _currentPage
		End Get
	End Property

	<System.ComponentModel.Category("Wizard buttons")> _
	Public Property ButtonNextEnabled() As Boolean
		Get
			Return btnNext.Enabled
		End Get
		Set(ByVal value As Boolean)
			btnNext.Enabled = value
		End Set
	End Property

	<System.ComponentModel.Category("Wizard buttons")> _
	Public Property ButtonPreviousEnabled() As Boolean
		Get
			Return btnPrev.Enabled
		End Get
		Set(ByVal value As Boolean)
			btnPrev.Enabled = value
		End Set
	End Property

	<System.ComponentModel.Category("Wizard buttons")> _
	Public Property ButtonCancelEnabled() As Boolean
		Get
			Return btnCancel.Enabled
		End Get
		Set(ByVal value As Boolean)
			btnCancel.Enabled = value
		End Set
	End Property

	<System.ComponentModel.Category("Wizard buttons")> _
	Public Property ButtonSettingsEnabled() As Boolean
		Get
			Return btnSettings.Enabled
		End Get
		Set(ByVal value As Boolean)
			btnSettings.Enabled = value
		End Set
	End Property
#End Region

#Region "Public methods"
	''' <summary>
	''' Sets previous button target page
	''' </summary>
	''' <param name="index"></param>
	Public Sub SetPreviousButtonPage(ByVal index As Integer)
		_previousButtonPage = index
	End Sub

	''' <summary>
	''' Inserts page to pages list
	''' </summary>
	''' <param name="index">Index of page</param>
	''' <param name="page">Instance of wizard page</param>
	Public Sub InsertPage(ByVal index As Integer, ByVal page As WizardPage)
		page._wizard = Me
		page.Visible = False
		_pages.Insert(index, page)

		' Keeps _currentPage on the same page when a page is inserted before or at it. For
		' example, with current 2 and an insert at 1 or 2, current becomes 3.
		If index <= _currentPage Then _currentPage = _currentPage + 1
		' Does nothing before Start, because there is no current node to select yet.
		UpdatePageList()
	End Sub

	''' <summary>
	''' Adds page to pages list
	''' </summary>
	''' <param name="page">Instance of wizard page</param>
	Public Function AddPage(ByVal page As WizardPage) As Integer
		InsertPage(_pages.Count, page)
		' The page is appended last, so this is its index.
		Return _pages.Count - 1
	End Function

	Public Sub Start()
		' A wizard may start only when no page is current, and it needs at least one page.
		If _currentPage <> -1 OrElse _pages.Count = 0 Then Throw New InvalidOperationException()
		_btnCancelClick = False
		' Page 0 is shown before ShowDialog, which blocks until the form closes.
		ShowPage(0, False)

		ShowDialog()
	End Sub

	Public Sub ShowNext()
		' Throws InvalidOperationException past the last page, through ShowPage.
		ShowPage(_currentPage + 1, False)
	End Sub

	Public Sub ShowPrev()
		If _currentPage = 0 Then Throw New InvalidOperationException()
		' A target set by SetPreviousButtonPage is used once and then cleared.
		If _previousButtonPage >= 0 Then
			ShowPage(_previousButtonPage, False)
			_previousButtonPage = -1
		Else
			ShowPage(_currentPage - 1, False)
		End If
	End Sub

	Public Function CancelPage() As Boolean
		' When a cancel page is named, cancel moves to it with canceled True instead of
		' closing. Returns True only when the form closes.
		If WizardData.CancelButtonWizardPage <> "" Then
			ShowPage(WizardData.CancelButtonWizardPage, True)
			Return False
		Else
			' Set before Close so Wizard_FormClosing returns at once instead of asking again
			' and re-entering CancelPage.
			_btnCancelClick = True
			Me.Close()
			_currentPage = -1
			Return True
		End If
	End Function

	''' <summary>
	''' Gets current page
	''' </summary>
	''' <returns>Instance of wizard page or null if no page at such index</returns>
	Public Function GetCurrentPage() As WizardPage
		If _currentPage >= 0 AndAlso _currentPage < _pages.Count Then
			Return _pages(_currentPage)
		Else
			Return Nothing
		End If
	End Function

	Public Function GetPage(ByVal index As Integer) As WizardPage
		Return _pages(index)
	End Function

	''' <summary>
	''' Removes page from pages list
	''' </summary>
	''' <param name="index">Index of page</param>
	Public Sub RemovePage(ByVal index As Integer)
		' The displayed page cannot be removed.
		If index = _currentPage Then
			Throw New InvalidOperationException("Cannot remove current step")
		End If

		_pages.RemoveAt(index)

		' For example, with current 3 and removing index 1, current becomes 2, so the same
		' page stays current.
		If index < _currentPage Then _currentPage = _currentPage - 1
		UpdatePageList()
	End Sub

	''' <summary>
	''' Removes page from pages list
	''' </summary>
	''' <param name="name">Name of page</param>
	Public Sub RemovePage(ByVal name As String)
		Dim index As Integer

		' Removes every page with this control Name, one at a time. Does nothing if none
		' match.
		Do
			index = IndexOfPage(name)
			If index <> -1 Then RemovePage(index)
		Loop While index <> -1
	End Sub

	''' <summary>
	''' Finds index of page
	''' </summary>
	''' <param name="name">Name of page</param>
	''' <returns>Index of page. -1 if not found.</returns>
	Public Function IndexOfPage(ByVal name As String) As Integer
		Dim i As Integer

		For i = 0 To _pages.Count - 1
			' Matches the control Name, not PageName.
			If _pages(i).Name = name Then Return i
		Next

		Return -1
	End Function

	''' <summary>
	''' Inserts page after page identified by name
	''' </summary>
	''' <param name="name"></param>
	''' <param name="page"></param>
	''' <returns></returns>
	Public Function InsertAfterPage(ByVal name As String, ByVal page As WizardPage) As Boolean
		Dim index As Integer

		index = IndexOfPage(name)
		If index = -1 Then Return False

		InsertPage(index + 1, page)
		Return True
	End Function

	Public Function ContainsPage(ByVal name As String) As Boolean
		Return IndexOfPage(name) <> -1
	End Function
#End Region

#Region "Public events"
	<System.ComponentModel.Category("Wizard events")> _
	Public Event ClickNext As WizardButtonClickEvent
	<System.ComponentModel.Category("Wizard events")> _
	Public Event ClickPrev As WizardButtonClickEvent
	<System.ComponentModel.Category("Wizard events")> _
	Public Event ClickCancel As WizardButtonClickEvent
	<System.ComponentModel.Category("Wizard events")> _
	Public Event ClickSettings As EventHandler
#End Region

#Region "Private events"
	Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim args As New FormClosingEventArgs(CloseReason.UserClosing, False)
		' Keeps the dialog open while the closing checks run. Cancel is set only once they
		' pass and the wizard has closed.
		DialogResult = DialogResult.None ' to prevent form closure
		' Runs the same confirmation, ClickCancel handlers and cancel action as a normal close.
		Wizard_FormClosing(Me, args)
		If args.Cancel Then Return
		DialogResult = DialogResult.Cancel
	End Sub

	Private Sub btnPrev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrev.Click
		Dim cancel As Boolean

		If Not ClickPrevEvent Is Nothing Then
			RaiseEvent ClickPrev(sender, e, cancel)
			If cancel Then Return
		End If
		OnWizardAction(WizardAction.Previous)
	End Sub

	Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
		Dim cancel As Boolean

		If Not ClickNextEvent Is Nothing Then
			RaiseEvent ClickNext(sender, e, cancel)
			If cancel Then Return
		End If
		OnWizardAction(WizardAction.Next)
	End Sub

	Private Sub btnSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSettings.Click
		RaiseEvent ClickSettings(sender, e)
	End Sub

	Private Sub UpdatePageList()
		' Before Start _currentPage is -1, and Nodes(-1) would throw.
		If _currentPage = -1 Then Return
		Dim pg As WizardPage
		Dim node As TreeNode

		tvPages.BeginUpdate()
		Try
			tvPages.Nodes.Clear()
			For Each pg In _pages
				node = New TreeNode(pg.PageName)
				tvPages.Nodes.Add(node)
			Next
			' BeforeSelect allows this one selection because the node index equals
			' CurrentPageNumber.
			tvPages.SelectedNode = tvPages.Nodes(Me.CurrentPageNumber)
		Finally
			tvPages.EndUpdate()
		End Try
	End Sub

	Private Sub tvPages_DrawNode(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles tvPages.DrawNode

		Dim gfx As Graphics = e.Graphics
		Dim node As TreeNode = e.Node
		' The tree is owner-drawn, and the selected node swaps the background and text
		' colours.
		Dim selected As Boolean = (e.State And TreeNodeStates.Selected) = TreeNodeStates.Selected
		Dim backColor As Color = CType(IIf(selected, SystemColors.MenuHighlight, SystemColors.MenuBar), Color)

		Using backBrush As System.Drawing.Brush = New SolidBrush(backColor)
			gfx.FillRectangle(backBrush, e.Bounds)
		End Using

		Using foreBrush As System.Drawing.Brush = New SolidBrush(CType(IIf(selected, SystemColors.MenuBar, SystemColors.MenuText), Color))
			Using sf As StringFormat = New StringFormat
				sf.Alignment = StringAlignment.Center
				gfx.DrawString(node.Text, tvPages.Font, foreBrush, e.Bounds, sf)
			End Using
		End Using
	End Sub

	Private Sub tvPages_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvPages.BeforeSelect
		' Only the current page's node can be selected, so clicking the list never navigates.
		If Not e.Node Is Nothing AndAlso e.Node.Index = Me.CurrentPageNumber Then Return
		e.Cancel = True
	End Sub

	Private Sub Wizard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		' A close started by CancelPage skips the prompt and the ClickCancel event.
		If _btnCancelClick Then Return

		' The user is asked only while a navigation button is enabled. With both disabled, the
		' wizard closes without asking.
		If btnPrev.Enabled OrElse btnNext.Enabled Then
			If Not Utilities.ShowQuestion("Exit wizard?") Then
				e.Cancel = True
				Return
			End If
		End If
		Dim cancel As Boolean

		If Not ClickCancelEvent Is Nothing Then
			RaiseEvent ClickCancel(sender, e, cancel)
			If cancel Then
				e.Cancel = True
				Return
			End If
		End If
		' Moving to the cancel page keeps the wizard open.
		e.Cancel = Not CancelPage()
	End Sub

	Private Sub pbLogo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbLogo.DoubleClick
		AboutBox.Show(Me)
	End Sub
#End Region

#Region "Private methods"
	''' <summary>
	''' Cancel maps to CancelPage, Next to ShowNext and Previous to ShowPrev.
	''' </summary>
	Private Sub OnWizardAction(ByVal action As WizardAction)
		If action = WizardAction.Cancel Then Me.CancelPage()
		If action = WizardAction.Next Then Me.ShowNext()
		If action = WizardAction.Previous Then Me.ShowPrev()
	End Sub

	Friend Sub ShowPage(ByVal index As Integer, ByVal canceled As Boolean)
		' The valid range is 0 to PageCount - 1. An unknown name in the name overload arrives
		' here as -1 and throws.
		If index < 0 OrElse index >= _pages.Count Then Throw New InvalidOperationException()
		Dim page As WizardPage
		page = Me.GetCurrentPage()
		' Hiding the old page raises its PageClosed before the new page opens.
		If Not page Is Nothing Then page.Visible = False

		' Updated before UpdatePageList so the selected node matches the new page.
		_currentPage = index
		UpdatePageList()

		pagePanel.Controls.Clear()
		page = Me.GetCurrentPage()
		' Must be set before Visible becomes True, because VisibleChanged passes it to
		' PageOpened.
		page.PrevPageCancelClicked = canceled

		pagePanel.Controls.Add(page)
		page.Dock = DockStyle.Fill


		Dim sPrefix As String = ""
		' For example, Enroll with title "Capture" gives "Enrollment: Capture". Any other
		' scenario gives no prefix.
		Select Case WizardData.Scenario
			Case WizardScenario.Enroll
				sPrefix = "Enrollment: "
			Case WizardScenario.Identify
				sPrefix = "Matching: "
			Case WizardScenario.Verify
				sPrefix = "Verification: "
		End Select

		Me.Text = sPrefix & _pages(index).Title
		labelTitle.Text = _pages(index).Title

		' On the last page the button reads "Close". For example, with 5 pages, index 4 shows
		' "Close".
		btnCancel.Text = CType(IIf(index + 1 = _pages.Count, "Close", "Cancel"), String)

		' Done last so PageOpened handlers see the page docked and the titles set.
		page.Visible = True
	End Sub

	Friend Sub ShowPage(ByVal name As String, ByVal canceled As Boolean)
		ShowPage(IndexOfPage(name), canceled)
	End Sub

#End Region
End Class
