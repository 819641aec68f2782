''' <summary>
''' Base clase for Wizard pages
''' </summary>
Partial Public Class WizardPage
	Inherits UserControl

#Region "public delegates for notifications"

	''' <summary>
	''' prevPageCanceled receives PrevPageCancelClicked as it stood when the page became visible.
	''' </summary>
	Public Delegate Sub WizardPageOpenEvent(ByVal page As WizardPage, ByVal prevPageCanceled As Boolean)
	Public Delegate Sub WizardPageCloseEvent(ByVal page As WizardPage)

#End Region

#Region "Private fields"
	Private _title As String = ""
	''' <summary>
	''' WizardForm sets this when it adds or inserts the page, and PageNumber returns -1 while it is
	''' Nothing.
	''' </summary>
	Friend _wizard As WizardForm = Nothing
	''' <summary>
	''' While this is Nothing, PageName falls back to the control's Name.
	''' </summary>
	Friend _pageName As String = Nothing
	''' <summary>
	''' WizardForm.ShowPage sets this just before showing the page, and it is True when the cancel
	''' path led here.
	''' </summary>
	Friend PrevPageCancelClicked As Boolean = False
#End Region

#Region "Constructor"

	Public Sub New()
		InitializeComponent()
	End Sub
#End Region

#Region "Public properties"

	<System.ComponentModel.Category("Wizard")> _
	Public Property Title() As String
		Get
			Return _title
		End Get
		Set(ByVal value As String)
			_title = value
		End Set
	End Property

	<System.ComponentModel.Category("Wizard")> _
	Public ReadOnly Property PageNumber() As Integer
		Get
			If Not _wizard Is Nothing Then
				' The lookup uses Name, not PageName, and returns the first match if names repeat.
				Return _wizard.IndexOfPage(Me.Name)
			End If
			Return -1
		End Get
	End Property

	<System.ComponentModel.Category("Wizard")> _
	Public Property PageName() As String
		Get
			If Not _pageName Is Nothing Then Return _pageName
			Return Me.Name
		End Get
		Set(ByVal value As String)
			If value <> _pageName Then
				_pageName = value
			End If
		End Set
	End Property
#End Region

#Region "Wizard page notifications"

	<System.ComponentModel.Category("Wizard events")> _
	Public Event PageOpened As WizardPageOpenEvent
	<System.ComponentModel.Category("Wizard events")> _
	Public Event PageClosed As WizardPageCloseEvent
#End Region

#Region "Private methods"

	''' <summary>
	''' ShowPage hides the old page and shows the new one, so each page switch raises PageClosed and
	''' then PageOpened.
	''' </summary>
	Private Sub WizardPage_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
		If Me.Visible Then
			RaiseEvent PageOpened(Me, PrevPageCancelClicked)
		Else
			RaiseEvent PageClosed(Me)
		End If
	End Sub
#End Region

End Class
