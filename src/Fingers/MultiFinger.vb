' Models a slap of several fingers, either four of one hand or both thumbs, as one Finger whose
' amputation follows that of its inner fingers. Each InnerFinger reports its own amputation change
' to the owner through stateChanged. That method switches the container's amputated state when all
' inner fingers become amputated or stop being so, and otherwise raises OnChange for the single
' change. Setting Amputated on the container pushes the value down to every inner finger first.
Imports System
Imports System.Collections.Generic
Imports Neurotec.Biometrics

Namespace Fingers
	Public Class MultiFinger
		Inherits Finger

#Region "Nested types"

		Public Class InnerFinger

#Region "Private members"

			Private _position As NFPosition
			Private _owner As MultiFinger
			Private _amputated As Boolean = False

#End Region

#Region "Public properties"

			Public ReadOnly Property Position() As NFPosition
				Get
					Return Me._position
				End Get
			End Property

			Public Property Amputated() As Boolean
				Get
					Return Me._amputated
				End Get
				Set
					If Value <> Me._amputated Then
						Me._amputated = Value
						' Lets the container recompute its own amputated state after every real
						' change.
						Me._owner.stateChanged(Me)
					End If
				End Set
			End Property

#End Region

#Region "Public constructors"

			Friend Sub New(position As NFPosition, owner As MultiFinger)
				Me._position = position
				Me._owner = owner
			End Sub

#End Region
		End Class

#End Region

#Region "Private members"

		Private _innerFingers As Dictionary(Of NFPosition, InnerFinger)

		''' <summary>
		''' allAmputated stays True only when every inner finger is amputated. The container
		''' becomes amputated when all inner fingers are, and un-amputated when any is not.
		''' Otherwise OnChange reports the changed inner finger's state.
		''' </summary>
		Private Sub stateChanged(finger As InnerFinger)
			Dim isOneAmputated As Boolean = finger.Amputated
			Dim allAmputated As Boolean = True
			For Each inner As InnerFinger In Me._innerFingers.Values
				If Not inner.Amputated Then
					allAmputated = False
					Exit For
				End If
			Next
			' Example: with three of four fingers amputated, amputating the fourth makes
			' allAmputated True while the container is not amputated, so the base setter amputates
			' it and clears its record and selection.
			If (Me.Amputated AndAlso (Not allAmputated)) Then
				MyBase.Amputated = False
			ElseIf (Not Me.Amputated AndAlso allAmputated) Then
				MyBase.Amputated = True
			Else
				CallOnChange(Me, (CType(IIf(isOneAmputated, StateArgs.Amputated, StateArgs.NotAmputated), StateArgs)))
			End If
		End Sub

#End Region

#Region "Public properties"

		Public Overrides ReadOnly Property MissingPositions() As NFPosition()
			Get
				Dim amputatedPositions As List(Of NFPosition) = New List(Of NFPosition)()
				For Each inner As InnerFinger In Me._innerFingers.Values
					If (inner.Amputated) Then
						amputatedPositions.Add(inner.Position)
					End If
				Next
				' Returns Nothing rather than an empty array when no inner finger is amputated,
				' matching the base class.
				Return CType(IIf(amputatedPositions.Count = 0, Nothing, amputatedPositions.ToArray()), NFPosition())
			End Get
		End Property

		Public Overrides Property Amputated() As Boolean
			Get
				Return MyBase.Amputated
			End Get
			Set
				If Amputated <> Value Then
					' Each inner change calls stateChanged, and one of them already switches the
					' base state (the last when amputating, the first when restoring), so the
					' assignment below then returns early.
					For Each inner As InnerFinger In Me._innerFingers.Values
						inner.Amputated = Value
					Next
					MyBase.Amputated = Value
				End If
			End Set
		End Property

		Public ReadOnly Property InnerFingers() As NFPosition()
			Get
				Dim list As List(Of NFPosition) = New List(Of NFPosition)(Me._innerFingers.Keys)
				Return list.ToArray()
			End Get
		End Property

		Default Public ReadOnly Property Item(inner As NFPosition) As InnerFinger
			Get
				' Positions the slap does not contain return Nothing instead of throwing.
				If (Me._innerFingers.ContainsKey(inner)) Then
					Return Me._innerFingers(inner)
				End If
				Return Nothing
			End Get
		End Property

#End Region

#Region "Public constructors"

		Friend Sub New(position As NFPosition)
			MyBase.New(position)
			Dim list As NFPosition() = Nothing
			Select Case (position)
				Case NFPosition.PlainRightFourFingers
					list = New NFPosition(3) {}
					list(0) = NFPosition.RightIndexFinger
					list(1) = NFPosition.RightMiddleFinger
					list(2) = NFPosition.RightRingFinger
					list(3) = NFPosition.RightLittleFinger
				Case NFPosition.PlainLeftFourFingers
					list = New NFPosition(3) {}
					list(0) = NFPosition.LeftLittleFinger
					list(1) = NFPosition.LeftRingFinger
					list(2) = NFPosition.LeftMiddleFinger
					list(3) = NFPosition.LeftIndexFinger
				Case NFPosition.PlainThumbs
					list = New NFPosition(1) {}
					list(0) = NFPosition.LeftThumb
					list(1) = NFPosition.RightThumb
			End Select
			' Only PlainRightFourFingers, PlainLeftFourFingers and PlainThumbs build the inner
			' finger dictionary; for any other position it stays Nothing.
			If list IsNot Nothing Then
				Me._innerFingers = New Dictionary(Of NFPosition, InnerFinger)()
				Dim pos As NFPosition
				For Each pos In list
					Me._innerFingers.Add(pos, New InnerFinger(pos, Me))
				Next
			End If
		End Sub

#End Region
	End Class
End Namespace
