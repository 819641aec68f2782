' Lets the user edit palm matching options: speed, maximal rotation, minimal matched palm count
' and its threshold. WizardData.UseLocalDb picks where they live. When it is set, values go to and
' come from the matcher held by LocalMatcher.Instance and are persisted through Tools. Otherwise
' they are kept in the application's Settings. In both cases LoadDefaultSettings reads its values
' from a newly created matcher. The constructor fills the combo boxes before LoadSettings so that
' selections can be applied.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Neurotec.Biometrics
Namespace Palms
Partial Public Class MatcherParametersPanel
    Inherits System.Windows.Forms.UserControl
    Implements SettingsPanelInterface
    ''' <summary>
    ''' Each threshold integer is paired with a percentage label. The integer rises by 12 for each
    ''' tenfold drop in the percentage, from 12 for 10% up to 72 for 0.0001%.
    ''' </summary>
    Private Shared ReadOnly matchingThresholds() As Wrapper(Of Integer) = New Wrapper(Of Integer)() {New Wrapper(Of Integer)(12, "10%"), New Wrapper(Of Integer)(24, "1%"), New Wrapper(Of Integer)(36, "0.1%"), New Wrapper(Of Integer)(48, "0.01%"), New Wrapper(Of Integer)(60, "0.001%"), New Wrapper(Of Integer)(72, "0.0001%")}
    Private Shared ReadOnly matchingSpeeds() As Wrapper(Of NMatchingSpeed) = New Wrapper(Of NMatchingSpeed)() {New Wrapper(Of NMatchingSpeed)(NMatchingSpeed.Low, "Low"), New Wrapper(Of NMatchingSpeed)(NMatchingSpeed.Medium, "Medium"), New Wrapper(Of NMatchingSpeed)(NMatchingSpeed.High, "High")}
#Region "Constructor"

    Public Sub New()
        InitializeComponent()

        cbSpeed.Items.AddRange(matchingSpeeds)
        cbMinMatchedPalmsCountThreshold.Items.AddRange(matchingThresholds)

        LoadSettings()
    End Sub

#End Region

#Region "Private Properties"
    ''' <summary>
    ''' The numeric box works in degrees while the matcher stores a Byte; Utilities converts between
    ''' the two on every get and set.
    ''' </summary>
    Private Property MaximalRotation() As Byte
        Get
            Return Utilities.MaximalRotationFromDegrees(Convert.ToInt32(nudMaxRotation.Value))
        End Get
        Set(value As Byte)
            nudMaxRotation.Value = Utilities.MaximalRotationToDegrees(value)
        End Set
    End Property

    Private Property MatcherSpeed() As NMatchingSpeed
        Get
            Dim wrapper = CType(cbSpeed.SelectedItem, Wrapper(Of NMatchingSpeed))
            Return wrapper.Value
        End Get
        Set(value As NMatchingSpeed)
            cbSpeed.SelectedItem = value
        End Set
    End Property

    Private Property MatchedPalmsCountThreshold() As Integer
        Get
            Dim wrapper = CType(cbMinMatchedPalmsCountThreshold.SelectedItem, Wrapper(Of Integer))
            Return wrapper.Value
        End Get
        Set(value As Integer)
            cbMinMatchedPalmsCountThreshold.SelectedItem = value
        End Set
    End Property
#End Region

#Region "SettingsPanelInterface"

    Public ReadOnly Property DisplayName() As String Implements SettingsPanelInterface.DisplayName
        Get
            Return "Palms"
        End Get
    End Property

    Public Sub SaveSettings() Implements SettingsPanelInterface.SaveSettings
        ' In local database mode values go straight into the in-process matcher. Each one is
        ' written in its own Try so a rejected value does not block the rest.
        If WizardData.UseLocalDb Then
            Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
            Try
                matcher.PalmsMatchingSpeed = MatcherSpeed
            Catch ex As Exception
                Utilities.ShowError(ex)
            End Try
            Try
                matcher.PalmsMaximalRotation = MaximalRotation
            Catch ex As Exception
                Utilities.ShowError(ex)
            End Try
            Try
                matcher.PalmsMinMatchedCount = Convert.ToInt32(nudMinMatchedPalmsCount.Value)
            Catch ex As Exception
                Utilities.ShowError(ex)
            End Try
            Try
                matcher.PalmsMinMatchedCountThreshold = MatchedPalmsCountThreshold
            Catch ex As Exception
                Utilities.ShowError(ex)
            End Try
            ' Persists the matcher's current values after all four writes have been tried,
            ' including any left unchanged by a failure.
            Tools.SaveMatcherSettings(matcher)
        Else
            ' Otherwise the values go to the application settings and are saved at once. There is
            ' no Try here, so an assignment that throws stops the ones after it and skips Save.
            Dim appSettings As Settings = Settings.Default
            appSettings.MatcherSpeed = MatcherSpeed
            appSettings.MatcherMaximalRotation = MaximalRotation
            appSettings.MatcherMinimalMatchedPalmsCount = Convert.ToInt32(nudMinMatchedPalmsCount.Value)
            appSettings.MatcherMinimalMatchedPalmsThreshold = MatchedPalmsCountThreshold
            appSettings.Save()
        End If
    End Sub

    Public Sub LoadSettings() Implements SettingsPanelInterface.LoadSettings
        If WizardData.UseLocalDb Then
            Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
            ' Stored values are loaded into the matcher first, then copied from it into the
            ' controls.
            Tools.LoadMatcherSettings(matcher)
            Me.MatcherSpeed = matcher.PalmsMatchingSpeed
            MaximalRotation = matcher.PalmsMaximalRotation
            nudMinMatchedPalmsCount.Value = matcher.PalmsMinMatchedCount
            MatchedPalmsCountThreshold = matcher.PalmsMinMatchedCountThreshold
        Else
            ' Defaults are applied first, so a stored value that fails to apply below leaves that
            ' control at its default. Each empty Catch swallows that failure.
            LoadDefaultSettings()
            Dim appSettings As Settings = Settings.Default
            Try
                MatcherSpeed = appSettings.MatcherSpeed
            Catch
            End Try
            Try
                MaximalRotation = appSettings.MatcherMaximalRotation
            Catch
            End Try
            Try
                ' For example, a stored count outside the numeric box's Minimum to Maximum range
                ' throws, and the default value stays in the box.
                nudMinMatchedPalmsCount.Value = appSettings.MatcherMinimalMatchedPalmsCount
            Catch
            End Try
            Try
                MatchedPalmsCountThreshold = appSettings.MatcherMinimalMatchedPalmsThreshold
            Catch
            End Try
        End If
    End Sub

    Public Sub LoadDefaultSettings() Implements SettingsPanelInterface.LoadDefaultSettings
        ' A temporary matcher only supplies the default values and is disposed right afterwards.
        Using matcher = New NMatcher()
            MatcherSpeed = matcher.PalmsMatchingSpeed
            nudMinMatchedPalmsCount.Value = matcher.PalmsMinMatchedCount
            MatchedPalmsCountThreshold = matcher.PalmsMinMatchedCountThreshold
            MaximalRotation = matcher.PalmsMaximalRotation
        End Using
    End Sub

#End Region
End Class
End Namespace
