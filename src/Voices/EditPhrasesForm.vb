Namespace Voices
	''' <summary>
	''' Edits the phrase list of AddVoicesPage. OK writes the list back into Phrases and stores it in
	''' Settings.ExtractorPhrases as "id=text;id=text"; Cancel leaves both unchanged.
	''' </summary>
	Partial Public Class EditPhrasesForm
		Private _phrases As List(Of AddVoicesPage.Phrase)

		Public Sub New()
			InitializeComponent()
		End Sub

		''' <summary>
		''' The list is edited in place when OK is pressed.
		''' </summary>
		Public Property Phrases() As List(Of AddVoicesPage.Phrase)
			Get
				Return _phrases
			End Get
			Set(ByVal value As List(Of AddVoicesPage.Phrase))
				_phrases = value
				lbPhrases.Items.Clear()
				For Each item As AddVoicesPage.Phrase In value
					lbPhrases.Items.Add(item)
				Next
			End Set
		End Property

		Private Sub lbPhrases_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbPhrases.SelectedIndexChanged
			btnChange.Enabled = lbPhrases.SelectedIndex <> -1
			btnRemove.Enabled = btnChange.Enabled
			If btnChange.Enabled Then tbPhrase.Text = lbPhrases.SelectedItem.ToString()
		End Sub

		''' <summary>
		''' Returns the trimmed text, or Nothing when it is empty or holds a separator of the stored
		''' form.
		''' </summary>
		Private Function GetPhraseText() As String
			Dim text As String = tbPhrase.Text.Trim()
			If text.Length = 0 OrElse text.IndexOfAny(New Char() {";"c, "="c}) <> -1 Then
				Utilities.ShowError("Please enter a phrase without ';' and '='.")
				Return Nothing
			End If
			Return text
		End Function

		''' <summary>
		''' A new phrase gets the next id after the largest one listed.
		''' </summary>
		Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
			Dim text As String = GetPhraseText()
			If text Is Nothing Then Return
			Dim id As Integer = 0
			For Each item As AddVoicesPage.Phrase In lbPhrases.Items
				id = Math.Max(id, item.Id)
			Next
			lbPhrases.SelectedIndex = lbPhrases.Items.Add(New AddVoicesPage.Phrase(id + 1, text))
		End Sub

		''' <summary>
		''' The changed phrase keeps its id.
		''' </summary>
		Private Sub btnChange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnChange.Click
			Dim text As String = GetPhraseText()
			If text Is Nothing Then Return
			Dim index As Integer = lbPhrases.SelectedIndex
			lbPhrases.Items(index) = New AddVoicesPage.Phrase(CType(lbPhrases.Items(index), AddVoicesPage.Phrase).Id, text)
		End Sub

		Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
			lbPhrases.Items.RemoveAt(lbPhrases.SelectedIndex)
			tbPhrase.Text = String.Empty
		End Sub

		Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
			Dim entries As New List(Of String)
			_phrases.Clear()
			For Each item As AddVoicesPage.Phrase In lbPhrases.Items
				_phrases.Add(item)
				entries.Add(String.Format("{0}={1}", item.Id, item.String))
			Next
			Settings.Default.ExtractorPhrases = String.Join(";", entries.ToArray())
			Settings.Default.Save()
		End Sub
	End Class
End Namespace
