''' <summary>
''' Shows the settings panels of one group with a list to switch between them. OK saves every
''' panel, Default resets the shown panel's controls, and Cancel leaves everything as stored.
''' </summary>
Partial Public Class SettingsForm
	Inherits Form

	Public Enum SettingsGroup
		Extraction
		Matching
	End Enum

	Private ReadOnly _panels As New List(Of SettingsPanelInterface)()

	''' <summary>
	''' Selects the panel whose DisplayName is panelName, or the first one when none is.
	''' </summary>
	Public Sub New(ByVal group As SettingsGroup, ByVal panelName As String)
		InitializeComponent()
		If group = SettingsGroup.Extraction Then
			Text = "Extraction settings"
			AddPanels(New Fingers.ExtractorParametersPanel(), New Faces.ExtractorParametersPanel(), New Irises.ExtractorParametersPanel(), New Palms.ExtractorParametersPanel(), New Voices.ExtractorParametersPanel())
		Else
			Text = "Matching settings"
			AddPanels(New Matching.GeneralParametersPanel(), New Fingers.MatcherParametersPanel(), New Faces.MatcherParametersPanel(), New Irises.MatcherParametersPanel(), New Palms.MatcherParametersPanel(), New Voices.MatcherParametersPanel())
			If Not WizardData.UseLocalDb Then
				AddPanels(New Matching.RemoteMatcherParametersPanel())
			End If
		End If
		lbPanels.SelectedIndex = Math.Max(0, _panels.FindIndex(Function(panel) panel.DisplayName = panelName))
	End Sub

	Public Shared Sub ShowSettingsForm(ByVal owner As Control, ByVal group As SettingsGroup, ByVal panelName As String)
		Using form As New SettingsForm(group, panelName)
			form.ShowDialog(owner)
		End Using
	End Sub

	Private Sub AddPanels(ByVal ParamArray panels() As UserControl)
		For Each panel As UserControl In panels
			panel.Visible = False
			pnlContainer.Controls.Add(panel)
			_panels.Add(CType(panel, SettingsPanelInterface))
			lbPanels.Items.Add(CType(panel, SettingsPanelInterface).DisplayName)
		Next
	End Sub

	Private Sub lbPanels_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbPanels.SelectedIndexChanged
		For i As Integer = 0 To _panels.Count - 1
			CType(_panels(i), Control).Visible = i = lbPanels.SelectedIndex
		Next
	End Sub

	Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
		For Each panel As SettingsPanelInterface In _panels
			panel.SaveSettings()
		Next
	End Sub

	Private Sub btnDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDefault.Click
		_panels(lbPanels.SelectedIndex).LoadDefaultSettings()
	End Sub
End Class
