' Represents a palm as a Finger: the position is forced to a palm position, amputation is not
' supported, and the record is exposed typed as PalmRecord.
Imports System
Imports System.ComponentModel
Imports Neurotec.Biometrics
Imports Neurotec.Samples.Palms
Imports Neurotec.Samples.Fingers

Namespace Fingers
	Public Class Palm
		Inherits Finger

#Region "Public constructors"

		Friend Sub New(position As NFPosition)
			' Non-palm positions are replaced with NFPosition.UnknownPalm.
			MyBase.New(CType(IIf(NBiometricTypes.IsPositionPalm(position), position, NFPosition.UnknownPalm), NFPosition))
		End Sub

#End Region

#Region "Public properties"

		Public Overloads Property Record() As PalmRecord
			Get
				' Overloads shadows the base property rather than overriding it, so a non-palm
				' record set through a Finger reference reads back here as Nothing.
				Return TryCast(MyBase.Record, PalmRecord)
			End Get
			Set
				MyBase.Record = Value
			End Set
		End Property

		Public Overrides ReadOnly Property IsPalm() As Boolean
			Get
				Return True
			End Get
		End Property

		Public Overrides Property Amputated() As Boolean
			Get
				Return False
			End Get
			Set
				' Palms cannot be amputated, so any assignment throws, even False.
				Throw New InvalidOperationException()
			End Set
		End Property

		Public Overrides ReadOnly Property IsSingleFinger() As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overrides ReadOnly Property MissingPositions() As NFPosition()
			Get
				Return Nothing
			End Get
		End Property

#End Region
	End Class
End Namespace
