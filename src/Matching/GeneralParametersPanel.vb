' Shows the matcher's threshold and fusion type in two combo boxes and moves them between those
' controls and storage. When WizardData.UseLocalDb is set, values are read from and written to the
' shared LocalMatcher instance through the Tools load and save calls. Otherwise they start from a
' new NMatcher's defaults, are overlaid by Settings.Default, and are saved back there. The
' constructor fills both lists before loading, so the selections can find their items.
Imports Neurotec.Biometrics

Namespace Matching
Partial Public Class GeneralParametersPanel
	Inherits UserControl
	Implements SettingsPanelInterface

	''' <summary>
	''' Each value is paired with a label, and the values rise by 12 as the labels fall tenfold, so
	''' 12 shows as 10% and 24 as 1%.
	''' </summary>
	Private Shared ReadOnly matchingThresholds() As Wrapper(Of Integer) = {New Wrapper(Of Integer)(12, "10%"), New Wrapper(Of Integer)(24, "1%"), New Wrapper(Of Integer)(36, "0.1%"), New Wrapper(Of Integer)(48, "0.01%"), New Wrapper(Of Integer)(60, "0.001%"), New Wrapper(Of Integer)(72, "0.0001%")}
	Private Shared ReadOnly fusionTypes() As Wrapper(Of NMFusionType) = {New Wrapper(Of NMFusionType)(NMFusionType.FuseAlways, "Fuse always"), New Wrapper(Of NMFusionType)(NMFusionType.SelectByFaceThenFuse, "Select by face then fuse"), New Wrapper(Of NMFusionType)(NMFusionType.SelectByIrisThenFuse, "Select by iris then fuse")}

	Public Sub New()
		InitializeComponent()

		cbMatchingThreshold.Items.AddRange(matchingThresholds)
		cbFusionType.Items.AddRange(fusionTypes)

		LoadSettings()
	End Sub

	Private Property MatchingThreshold() As Integer
		Get
			Dim item = DirectCast(cbMatchingThreshold.SelectedItem, Wrapper(Of Int32))
			Return If(item Is Nothing, 0, item.Value)
		End Get
		Set
			' Zero is what the getter returns when nothing is selected, and it falls back to index
			' 3, the 48 entry labelled 0.01%.
			If Value <> 0 Then
				cbMatchingThreshold.SelectedItem = Value
			Else
				cbMatchingThreshold.SelectedIndex = 3
			End If
		End Set
	End Property

	Private Property FusionType() As NMFusionType
		Get
			Dim item = DirectCast(cbFusionType.SelectedItem, Wrapper(Of NMFusionType))
			Return item.Value
		End Get
		Set
			cbFusionType.SelectedItem = Value
		End Set
	End Property

	Public Sub LoadSettings() Implements SettingsPanelInterface.LoadSettings
		If WizardData.UseLocalDb Then
			Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
			Tools.LoadMatcherSettings(matcher)
			MatchingThreshold = matcher.MatchingThreshold
			FusionType = matcher.FusionType
		Else
			' Defaults go in first, and each stored value is set in its own Try, so one that fails
			' keeps its default while the other still loads.
			LoadDefaultSettings()
			Dim appSettings As Settings = Settings.Default
			Try
				FusionType = appSettings.FusionType
			Catch
			End Try
			Try
				MatchingThreshold = appSettings.MatchingThreshold
			Catch
			End Try
		End If
	End Sub

	Public Sub LoadDefaultSettings() Implements SettingsPanelInterface.LoadDefaultSettings
		Using matcher As New NMatcher()
			FusionType = matcher.FusionType
			cbMatchingThreshold.SelectedItem = matcher.MatchingThreshold
		End Using
	End Sub

	Public Sub SaveSettings() Implements SettingsPanelInterface.SaveSettings
		If WizardData.UseLocalDb Then
			Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
			' Each property is written separately and errors are only shown, so one rejected value
			' doesn't stop the other or the final save.
			Try
				matcher.MatchingThreshold = MatchingThreshold
			Catch ex As Exception
				Utilities.ShowError(ex)
			End Try
			Try
				matcher.FusionType = FusionType
			Catch ex As Exception
				Utilities.ShowError(ex)
			End Try
			Tools.SaveMatcherSettings(matcher)
		Else
			Dim appSettings As Settings = Settings.Default
			appSettings.FusionType = FusionType
			appSettings.MatchingThreshold = MatchingThreshold
			appSettings.Save()
		End If
	End Sub

	Public ReadOnly Property DisplayName() As String Implements SettingsPanelInterface.DisplayName
		Get
			Return "General"
		End Get
	End Property
End Class
End Namespace
