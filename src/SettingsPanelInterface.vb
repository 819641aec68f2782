''' <summary>
''' A settings panel supplies a display name and can save, load or reset settings.
''' </summary>
Public Interface SettingsPanelInterface

	ReadOnly Property DisplayName() As String
	Sub SaveSettings()
	Sub LoadSettings()
	Sub LoadDefaultSettings()

End Interface
