' Carries the finger that a mouse action or state change applies to, the originating mouse
' arguments if any, and, for multi-finger slaps, the inner finger at a given position.
Imports System
Imports System.Windows.Forms
Imports Neurotec.Biometrics

Namespace Fingers
	Public Class FingerEvent
		Inherits EventArgs

#Region "Private members"

		Private _finger As Finger
		Private _innerFinger As MultiFinger.InnerFinger = Nothing
		Private _mouseEvent As MouseEventArgs

#End Region

#Region "Public constructors"

		Public Sub New(finger As Finger, pos As NFPosition, mouseEvent As MouseEventArgs)
			Me.New(finger, mouseEvent)
			' Requires finger to be a MultiFinger, or the cast throws. A position the slap does
			' not contain leaves InnerFinger as Nothing through the indexer.
			Me._innerFinger = CType(finger, MultiFinger)(pos)
		End Sub

		Public Sub New(finger As Finger, mouseEvent As MouseEventArgs)
			Me._finger = finger
			Me._mouseEvent = mouseEvent
		End Sub

		Public Sub New(finger As Finger)
			Me._finger = finger
			Me._mouseEvent = Nothing
		End Sub

#End Region

#Region "Public properties"

		Public ReadOnly Property Finger() As Finger
			Get
				Return Me._finger
			End Get
		End Property

		Public ReadOnly Property MouseEventArgs() As MouseEventArgs
			Get
				Return Me._mouseEvent
			End Get
		End Property

		Public ReadOnly Property InnerFinger() As MultiFinger.InnerFinger
			Get
				Return Me._innerFinger
			End Get
		End Property

#End Region
	End Class
End Namespace
