' Holds the selection, highlight, amputation and enrolled-record state of one finger or hand
' position, and reports changes through OnChange. Setters compare against the current value and
' raise the event only on a real change, and only while FireEvents is True. Amputation overrides
' the other flags: it clears the record and selection, and while it is set the Selected and
' Highlight setters do nothing. Setting a record selects the finger and marks it enrolled, so
' Record, Selected and IsEnrolled change together through the Record setter.
Imports System
Imports Neurotec.Biometrics

Namespace Fingers
    Public Class Finger

#Region "Private members"

        Private _isSelected As Boolean = False
        Private _isEnrolled As Boolean = False
        Private _isHighlighted As Boolean = False
        Private _isAmputated As Boolean = False
        Private _position As NFPosition
        Protected _owner As FingerSelector.FingerCollection = Nothing
        ''' <summary>
        ''' Stays -1 until friend code assigns a value through the Friend setter.
        ''' </summary>
        Private _index As Int32 = -1
        Private _record As FingerRecord

        ''' <summary>
        ''' Friend code clears this to change state silently; every setter here checks it before
        ''' raising OnChange.
        ''' </summary>
        Private _fireEvents As Boolean = True

#End Region

#Region "Public events"

        Friend Event OnChange As EventHandler(Of StateArgs)
        Protected Sub CallOnChange(ByVal sender As Object, ByVal args As StateArgs)
            RaiseEvent OnChange(sender, args)
        End Sub

#End Region

#Region "Public properties"

        Public Property Index() As Int32
            Get
                Return Me._index
            End Get
            Friend Set
                Me._index = Value
            End Set
        End Property

        Public Overridable Property Amputated() As Boolean
            Get
                Return Me._isAmputated
            End Get
            Set
                If (Value = Me._isAmputated) Then
                    Return
                End If
                ' Order matters: the record and selection are cleared before _isAmputated is set,
                ' because the Selected setter returns early once the flag is True and would leave
                ' the finger selected.
                If (Value) Then
                    Me.Record = Nothing
                    Me.Selected = False
                    Me._isAmputated = True
                    If Me.OnChangeEvent IsNot Nothing Then
                        If (Me._fireEvents) Then
                            RaiseEvent OnChange(Me, StateArgs.Amputated)
                        End If
                    End If
                Else
                    ' Un-amputating restores neither the earlier record nor the selection.
                    Me._isAmputated = Value
                    If Me.OnChangeEvent IsNot Nothing Then
                        If (Me._fireEvents) Then
                            RaiseEvent OnChange(Me, StateArgs.NotAmputated)
                        End If
                    End If
                End If
            End Set
        End Property

        Public Property Selected() As Boolean
            Get
                Return Me._isSelected
            End Get
            Set
                If (Me._isAmputated) Then
                    Return
                End If
                If Me._isSelected <> Value Then
                    Me._isSelected = Value
                    If Me.OnChangeEvent IsNot Nothing Then
                        If (Me._fireEvents) Then
                            ' The same StateArgs.Empty instance, which carries State.Unselected,
                            ' is raised whether the finger becomes selected or unselected, so
                            ' handlers must read Selected to know which.
                            RaiseEvent OnChange(Me, StateArgs.Empty)
                        End If
                    End If
                End If
            End Set
        End Property

        Public Overridable Property IsEnrolled() As Boolean
            Get
                ' Enrollment is derived from the record; _isEnrolled only lets the setter decide
                ' whether to raise OnChange.
                Return Me._record IsNot Nothing
            End Get
            Protected Set
                If Me._isEnrolled <> Value Then
                    If Me.OnChangeEvent IsNot Nothing Then
                        If (Me._fireEvents) Then
                            RaiseEvent OnChange(Me, StateArgs.Empty)
                        End If
                    End If
                    Me._isEnrolled = Value
                End If
            End Set
        End Property

        Public Overridable Property Highlight() As Boolean
            Get
                Return Me._isHighlighted
            End Get
            Set
                If (Me._isAmputated) Then
                    Return
                End If
                If Me._isHighlighted <> Value Then
                    Me._isHighlighted = Value
                    If Me.OnChangeEvent IsNot Nothing Then
                        If (Me._fireEvents) Then
                            RaiseEvent OnChange(Me, StateArgs.Highlight)
                        End If
                    End If
                End If
            End Set
        End Property

        Public Overridable Property Record() As FingerRecord
            Get
                Return Me._record
            End Get
            Set
                ' The record is stored even on an amputated finger; there the Selected call below
                ' is ignored, but IsEnrolled still becomes True.
                Me._record = Value
                If Value IsNot Nothing Then
                    Me.Selected = True
                    Me.IsEnrolled = True
                Else
                    Me.IsEnrolled = False
                End If
            End Set
        End Property

        Public ReadOnly Property Position() As NFPosition
            Get
                Return Me._position
            End Get
        End Property

        Public Overridable Property Owner() As FingerSelector.FingerCollection
            Get
                Return Me._owner
            End Get
            Friend Set
                Me._owner = Value
            End Set
        End Property

        Public Overridable ReadOnly Property MissingPositions() As NFPosition()
            Get
                If (Me._isAmputated) Then
                    ' Example: an amputated finger at RightIndexFinger yields a one-element array
                    ' holding RightIndexFinger. Otherwise the result is Nothing, not an empty
                    ' array.
                    Dim pos As NFPosition() = New NFPosition(0) {}
                    pos(0) = Me._position
                    Return pos
                End If
                Return Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property IsSingleFinger() As Boolean
            Get
                Return NBiometricTypes.IsPositionSingleFinger(Me._position)
            End Get
        End Property

        Public Overridable ReadOnly Property IsPalm() As Boolean
            Get
                Return False
            End Get
        End Property
    
        Friend Property FireEvents() As Boolean
            Get
                Return Me._fireEvents
            End Get
            Set
                Me._fireEvents = Value
            End Set
        End Property

#End Region

#Region "Public constructors"

        Friend Sub New(position As NFPosition)
            Me._position = position
        End Sub

#End Region
    End Class
End Namespace
