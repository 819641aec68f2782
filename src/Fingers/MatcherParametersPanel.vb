' A settings page that edits the fingerprint matcher's speed, mode, maximal rotation, minimum
' matched finger count and its threshold. Combo boxes hold Wrapper items that pair a value with
' its display text, and private properties translate between the controls and matcher values. When
' WizardData.UseLocalDb is set, values are read from and written to the shared local NMatcher and
' persisted with Tools; otherwise they go to Settings.Default. The constructor fills the combo
' boxes before calling LoadSettings, because the property setters select items that must already
' be in the lists.
Imports System
Imports System.Windows.Forms
Imports Neurotec.Biometrics
Imports Neurotec.Licensing

Namespace Fingers
	Partial Public Class MatcherParametersPanel
		Inherits UserControl
		Implements SettingsPanelInterface

#Region "Private members"

		''' <summary>
		''' Mode codes paired with scanner names for the mode combo box. The array order is the
		''' display order, not sorted by code.
		''' </summary>
		Private Shared ReadOnly matcherModes As Wrapper(Of UInt32)() = {
			New Wrapper(Of UInt32)(0, "General"),
			New Wrapper(Of UInt32)(900, "Atmel Finger Chip"),
			New Wrapper(Of UInt32)(811, "Authentec Aes2501B"),
			New Wrapper(Of UInt32)(810, "Authentec Aes4000"),
			New Wrapper(Of UInt32)(800, "Authentec AFS2"),
			New Wrapper(Of UInt32)(200, "BiometriKa FX2000"),
			New Wrapper(Of UInt32)(201, "BiometriKa FX3000"),
			New Wrapper(Of UInt32)(1000, "BMF BLP100"),
			New Wrapper(Of UInt32)(1300, "CrossMatch Verifier 300"),
			New Wrapper(Of UInt32)(1600, "Digent Izzix"),
			New Wrapper(Of UInt32)(100, "DigitalPersona U.are.U"),
			New Wrapper(Of UInt32)(1200, "Ethentica"),
			New Wrapper(Of UInt32)(1800, "Fujitsu MBF200"),
			New Wrapper(Of UInt32)(1900, "Futronic FS80"),
			New Wrapper(Of UInt32)(700, "IdenticatorTechnology DF90"),
			New Wrapper(Of UInt32)(401, "Identix DFR2090"),
			New Wrapper(Of UInt32)(400, "Identix TouchView"),
			New Wrapper(Of UInt32)(300, "Keytronic SecureDesktop"),
			New Wrapper(Of UInt32)(2000, "LighTuning LTT-C500"),
			New Wrapper(Of UInt32)(1400, "Nitgen Fingkey Hamster"),
			New Wrapper(Of UInt32)(500, "PreciseBiometrics 100CS"),
			New Wrapper(Of UInt32)(1100, "Secugen Hamster"),
			New Wrapper(Of UInt32)(1700, "Startek FM200"),
			New Wrapper(Of UInt32)(2100, "Tacoma CMOS"),
			New Wrapper(Of UInt32)(1500, "Testech Bio-i"),
			New Wrapper(Of UInt32)(600, "Upek TouchChip")}

		Private Shared ReadOnly matchingSpeeds As Wrapper(Of NMatchingSpeed)() = {
			New Wrapper(Of NMatchingSpeed)(NMatchingSpeed.Low, "Low"),
			New Wrapper(Of NMatchingSpeed)(NMatchingSpeed.Medium, "Medium"),
			New Wrapper(Of NMatchingSpeed)(NMatchingSpeed.High, "High")}

		''' <summary>
		''' Each step of 12 in the value pairs with a tenfold smaller percentage in the label; for
		''' example, 24 shows as 1% and 36 as 0.1%.
		''' </summary>
		Private Shared ReadOnly matchingThresholds As Wrapper(Of Int32)() = {
			New Wrapper(Of Int32)(12, "10%"),
			New Wrapper(Of Int32)(24, "1%"),
			New Wrapper(Of Int32)(36, "0.1%"),
			New Wrapper(Of Int32)(48, "0.01%"),
			New Wrapper(Of Int32)(60, "0.001%"),
			New Wrapper(Of Int32)(72, "0.0001%")}
		Private Property MaximalRotation() As Byte
			Get
				' The numeric box holds degrees, and Utilities converts them to and from the Byte
				' form that the matcher and settings store.
				Dim rotation As Int32 = Convert.ToInt32(nudMaxRotation.Value)
				Return Utilities.MaximalRotationFromDegrees(rotation)
			End Get
			Set
				nudMaxRotation.Value = Utilities.MaximalRotationToDegrees(Value)
			End Set
		End Property

		Private Property MatcherMode() As UInt32
			Get
				' Requires a selected item; with none, the cast yields Nothing and reading .Value
				' from it throws.
				Dim modeWrapper As Wrapper(Of UInt32) = CType(cbMode.SelectedItem, Wrapper(Of UInt32))
				Return modeWrapper.Value
			End Get
			Set
				' Assigns the raw code, not a Wrapper, so the selection changes only if the combo
				' box finds an item equal to it.
				cbMode.SelectedItem = Value
			End Set
		End Property

		Private Property MatcherSpeed() As NMatchingSpeed
			Get
				Return CType(cbSpeed.SelectedItem, Wrapper(Of NMatchingSpeed)).Value
			End Get
			Set
				cbSpeed.SelectedItem = Value
			End Set
		End Property

		Private Property MatchedFingerCountThreshold() As Int32
			Get
				Return CType(cbMinMatchedFingerCountThreshold.SelectedItem, Wrapper(Of Int32)).Value
			End Get
			Set
				cbMinMatchedFingerCountThreshold.SelectedItem = Value
			End Set
		End Property

#End Region

#Region "Public constructors"

		Public Sub New()
			InitializeComponent()
			Me.cbSpeed.Items.AddRange(matchingSpeeds)
			Me.cbMode.Items.AddRange(matcherModes)
			Me.cbMinMatchedFingerCountThreshold.Items.AddRange(matchingThresholds)
			Me.LoadSettings()
		End Sub

#End Region

#Region "Public properties"

		Public ReadOnly Property DisplayName() As String Implements SettingsPanelInterface.DisplayName
			Get
				Return "Fingers"
			End Get
		End Property

#End Region

		Public Sub SaveSettings() Implements SettingsPanelInterface.SaveSettings
			If WizardData.UseLocalDb Then
				Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
				' Each property is set in its own Try, so one rejected value shows an error
				' without stopping the rest, and the matcher is still saved afterwards.
				Try
					matcher.FingersMatchingSpeed = MatcherSpeed
				Catch ex As Exception
					Utilities.ShowError(ex)
				End Try
				Try
					matcher.FingersMode = MatcherMode
				Catch ex As Exception
					Utilities.ShowError(ex)
				End Try
				Try
					matcher.FingersMaximalRotation = MaximalRotation
				Catch ex As Exception
					Utilities.ShowError(ex)
				End Try
				Try
					matcher.FingersMinMatchedCount = Convert.ToInt32(Me.nudMinMatchedFingerCount.Value)
				Catch ex As Exception
					Utilities.ShowError(ex)
				End Try
				Try
					matcher.FingersMinMatchedCountThreshold = MatchedFingerCountThreshold
				Catch ex As Exception
					Utilities.ShowError(ex)
				End Try
				Tools.SaveMatcherSettings(matcher)
			Else
				' Without a local database the values go only to application settings; no matcher
				' is touched here.
				With Settings.Default
					.MatcherSpeed = MatcherSpeed
					.MatcherMode = MatcherMode
					.MatcherMaximalRotation = MaximalRotation
					.MatcherMinimalMatchedFingerCount = Convert.ToInt32(nudMinMatchedFingerCount.Value)
					.MatcherMinimalMatchedFingerThreshold = MatchedFingerCountThreshold
					.Save()
				End With
			End If
		End Sub

		Public Sub LoadSettings() Implements SettingsPanelInterface.LoadSettings
			If (WizardData.UseLocalDb) Then
				Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
				' Stored settings are applied to the matcher first, so the controls show the
				' persisted values.
				Tools.LoadMatcherSettings(matcher)

				MatcherSpeed = matcher.FingersMatchingSpeed
				MatcherMode = matcher.FingersMode
				MaximalRotation = matcher.FingersMaximalRotation
				nudMinMatchedFingerCount.Value = matcher.FingersMinMatchedCount
				MatchedFingerCountThreshold = matcher.FingersMinMatchedCountThreshold
			Else
				' Defaults are loaded first, and any stored value that fails to apply is skipped
				' silently, leaving that control at its default.
				LoadDefaultSettings()
				With Settings.Default
					Try
						MatcherSpeed = .MatcherSpeed
					Catch
					End Try
					Try
						MatcherMode = .MatcherMode
					Catch
					End Try
					Try
						MaximalRotation = .MatcherMaximalRotation
					Catch
					End Try
					Try
						nudMinMatchedFingerCount.Value = .MatcherMinimalMatchedFingerCount
					Catch
					End Try
					Try
						MatchedFingerCountThreshold = .MatcherMinimalMatchedFingerThreshold
					Catch
					End Try
				End With
			End If
		End Sub

		Public Sub LoadDefaultSettings() Implements SettingsPanelInterface.LoadDefaultSettings
			' A fresh NMatcher supplies the default values, and the Using block disposes it once
			' they are copied.
			Using matcher As New NMatcher()
				MatcherSpeed = matcher.FingersMatchingSpeed
				MatcherMode = matcher.FingersMode
				nudMinMatchedFingerCount.Value = matcher.FingersMinMatchedCount
				MatchedFingerCountThreshold = matcher.FingersMinMatchedCountThreshold
				MaximalRotation = matcher.FingersMaximalRotation
			End Using
		End Sub
	End Class
End Namespace
