' Lets the user choose the face matching speed and threshold from two combo boxes. The chosen
' values are stored either on the local matcher through Tools or in application Settings,
' depending on WizardData.UseLocalDb. The private properties convert between combo selections and
' the plain values. LoadSettings fills the combos from the active store, and SaveSettings writes
' them back and then reloads.
Imports Neurotec.Biometrics.Gui
Imports Neurotec.Biometrics
Namespace Faces
Partial Public Class MatcherParametersPanel
	Inherits UserControl
	Implements SettingsPanelInterface
	Private Shared ReadOnly matchingSpeeds As Wrapper(Of NMatchingSpeed)() = New Wrapper(Of NMatchingSpeed)() {New Wrapper(Of NMatchingSpeed)(NMatchingSpeed.Low, "Low"), New Wrapper(Of NMatchingSpeed)(NMatchingSpeed.Medium, "Medium"), New Wrapper(Of NMatchingSpeed)(NMatchingSpeed.High, "High")}
	''' <summary>
	''' Thresholds rise in steps of 12 while each label is ten times smaller than the one before, so
	''' 12 shows as 10% and 72 as 0.0001%.
	''' </summary>
	Private Shared ReadOnly matchingThresholds As Wrapper(Of Integer)() = New Wrapper(Of Integer)() {New Wrapper(Of Integer)(12, "10%"), New Wrapper(Of Integer)(24, "1%"), New Wrapper(Of Integer)(36, "0.1%"), New Wrapper(Of Integer)(48, "0.01%"), New Wrapper(Of Integer)(60, "0.001%"), New Wrapper(Of Integer)(72, "0.0001%")}

	Public Sub New()
		InitializeComponent()
		cbSpeed.Items.AddRange(matchingSpeeds)
		cbThreshold.Items.AddRange(matchingThresholds)
		' Runs after both item lists are added, so the setters have entries to select.
		LoadSettings()
	End Sub

	Private Property MatcherSpeed() As NMatchingSpeed
		Get
			Dim selected = DirectCast(cbSpeed.SelectedItem, Wrapper(Of NMatchingSpeed))
			' Assumes an item is selected; with none, selected is Nothing and reading Value fails.
			Return selected.Value
		End Get
		Set
			cbSpeed.SelectedItem = value
		End Set
	End Property

	Private Property MatcherThreshold() As Integer
		Get
			Dim selected = DirectCast(cbThreshold.SelectedItem, Wrapper(Of Integer))
			Return selected.Value
		End Get
		Set
			cbThreshold.SelectedItem = value
		End Set
	End Property

	#Region "Implementation of SettingsPanelInterface"

	Public ReadOnly Property DisplayName() As String Implements SettingsPanelInterface.DisplayName
		Get
			Return "Faces"
		End Get
	End Property

	Public Sub SaveSettings() Implements SettingsPanelInterface.SaveSettings
		If WizardData.UseLocalDb Then
			Dim matcher = LocalMatcher.Instance.Matcher
			Try
				' Each setting has its own Try, so a rejected speed still lets the threshold be
				' applied and the matcher settings be saved.
				matcher.FacesMatchingSpeed = MatcherSpeed
			Catch ex As Exception
				Utilities.ShowError(ex)
			End Try
			Try
				matcher.FacesMatchingThresholdNew = MatcherThreshold
			Catch ex As Exception
				Utilities.ShowError(ex)
			End Try
			Tools.SaveMatcherSettings(matcher)
		Else
			Dim currentSettings = Settings.Default
			currentSettings.MatcherSpeed = MatcherSpeed
			currentSettings.MatcherThreshold = MatcherThreshold
			currentSettings.Save()
		End If
		' Reloading shows the values as they were actually stored.
		LoadSettings()
	End Sub

	Public Sub LoadSettings() Implements SettingsPanelInterface.LoadSettings
		If WizardData.UseLocalDb Then
			Dim matcher = LocalMatcher.Instance.Matcher
			Tools.LoadMatcherSettings(matcher)
			MatcherSpeed = matcher.FacesMatchingSpeed
			MatcherThreshold = matcher.FacesMatchingThresholdNew
		Else
			' Defaults are applied first, so a stored value that fails below silently leaves the
			' default selected.
			LoadDefaultSettings()
			Dim currentSettings = Settings.Default
			Try
				MatcherSpeed = currentSettings.MatcherSpeed
			Catch ex As Exception
			End Try
			Try
				MatcherThreshold = currentSettings.MatcherThreshold
			Catch ex As Exception
			End Try
		End If
	End Sub

	Public Sub LoadDefaultSettings() Implements SettingsPanelInterface.LoadDefaultSettings
		' A new matcher supplies the default values and is disposed at End Using.
		Using matcher = New NMatcher()
			MatcherSpeed = matcher.FacesMatchingSpeed
			MatcherThreshold = matcher.FacesMatchingThresholdNew
		End Using
	End Sub

	#End Region
End Class
End Namespace
