' Shows a voice record's phrase id and phrase text in two labels, refreshed whenever Record is
' assigned.
Imports Neurotec.Biometrics


Namespace Voices
Public Partial Class VoicePanel
	Inherits System.Windows.Forms.UserControl


	Public Sub New()
		InitializeComponent()
	End Sub

	Private _record As VoiceRecord = Nothing
	Public Property Record() As VoiceRecord
		Get
			Return _record
		End Get
		Set(ByVal value As VoiceRecord)
			_record = value

			' A null record sets both labels to N/A, and an empty or missing phrase shows a
			' warning instead of blank text.
			If _record IsNot Nothing Then
				lblPhraseId.Text = _record.Template.PhraseId.ToString()
				If String.IsNullOrEmpty(_record.Phrase) Then
					lblPhrase.Text = "Phrase not set!"
				Else
					lblPhrase.Text = _record.Phrase
				End If
			Else
				lblPhraseId.Text = "N/A"
				lblPhrase.Text = "N/A"
			End If
		End Set
	End Property

End Class
End Namespace
