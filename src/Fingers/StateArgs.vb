' Event arguments for Finger.OnChange, with a shared instance for each state so that raisers reuse
' them instead of allocating new ones.
Imports System

Namespace Fingers
	Public Class StateArgs
		Inherits EventArgs

#Region "Private members"

		Private _state As State
		Public Shared Amputated As StateArgs = New StateArgs(State.Amputated)
		Public Shared NotAmputated As StateArgs = New StateArgs(State.NotAmputated)
		''' <summary>
		''' Empty and Unselected both carry State.Unselected, so handlers cannot tell them apart by
		''' state.
		''' </summary>
		Public Shared Empty As StateArgs = New StateArgs(State.Unselected)
		Public Shared Selected As StateArgs = New StateArgs(State.Selected)
		Public Shared Unselected As StateArgs = New StateArgs(State.Unselected)
		Public Shared Enrolled As StateArgs = New StateArgs(State.Enrolled)
		Public Shared Highlight As StateArgs = New StateArgs(State.Higlight)

#End Region

#Region "Public constructors"

		Friend Sub New(stateValue As State)
			Me.State = stateValue
		End Sub

#End Region

#Region "Public properties"

		Friend Property State() As State
			Get
				Return Me._state
			End Get
			Set
				Me._state = Value
			End Set
		End Property

#End Region
	End Class
End Namespace
