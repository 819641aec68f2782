' Declares bit flags that choose which finger selector groups to show, plus a separate list of
' finger states.
Imports Neurotec.Biometrics

Namespace Fingers
    <Flags()> _
    Public Enum SelectorCtrlMode
        SeparateThumbs = &H1
        Fingers = &H2
        Slaps = &H4
        ''' <summary>
        ''' Combined values: 5 is Slaps plus SeparateThumbs, 6 is Fingers plus Slaps, and 7 sets all
        ''' three low bits.
        ''' </summary>
        SlapsSeparateThumbs = &H5
        All = &H6
        AllSeparateThumbs = &H7
        Palms = &H8
    End Enum

    Friend Enum State
        Selected
        Unselected
        Amputated
        NotAmputated
        Enrolled
        Higlight
    End Enum
End Namespace
