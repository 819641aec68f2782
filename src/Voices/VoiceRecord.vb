' Wraps a voice template record and its phrase text for the generic biometric record list, so it
' can be copied into a composite template, shown in a VoicePanel and released on dispose.
Imports Neurotec.Gui
Imports Neurotec.Biometrics
Imports System.Windows.Forms


Namespace Voices
Public Class VoiceRecord
	Inherits AbstractBiometricRecord

	Private ReadOnly _voiceRecord As NSRecord

	Private _phrase As String

	Public ReadOnly Property Phrase() As String
		Get
			Return _phrase
		End Get
	End Property

	Public ReadOnly Property Template() As NSRecord
		Get
			Return _voiceRecord
		End Get
	End Property

	Public Sub New(ByVal phrase As String, ByVal voiceRecord As NSRecord)
		_phrase = phrase
		_voiceRecord = voiceRecord

		' A voice has no picture, so the inherited Image is set to Nothing.
		Image = Nothing
	End Sub

	Public Overrides Sub AddToTemplate(ByVal tmpl As NTemplate)
		If tmpl.Voices Is Nothing Then
			tmpl.AddVoices()
		End If

		If _voiceRecord IsNot Nothing Then
			' A copy is added, so the template does not share this record, which Dispose releases
			' on its own.
			tmpl.Voices.Records.AddCopy(_voiceRecord)
		End If
	End Sub


    Public Overrides Function CreateView(ByVal hostPanel As Panel) As Object
        Dim vp As New VoicePanel
        vp.Record = Me
        hostPanel.Controls.Add(vp)
        hostPanel.PerformLayout()

        Return vp
    End Function

	Public Overrides Function ToString() As String
		Return "Voice"
	End Function

	Public Overrides Sub Dispose()
		If _voiceRecord IsNot Nothing Then
			_voiceRecord.Dispose()
		End If
	End Sub

End Class
End Namespace
