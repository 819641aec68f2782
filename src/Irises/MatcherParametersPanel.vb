' Gives a settings page for iris matching, with three combo boxes, a rotation field in degrees and
' a minimum-count field. The page reads from and writes to one of two places, chosen by
' WizardData.UseLocalDb. When that flag is set, values go to the shared LocalMatcher instance and
' are saved through Tools. Otherwise they go straight to Settings.Default. LoadDefaultSettings
' seeds the controls from a new NMatcher, so every load starts from the matcher's own defaults.
Imports Neurotec.Biometrics
Imports Neurotec.Licensing

Namespace Irises
Partial Public Class MatcherParametersPanel
    Implements SettingsPanelInterface

    ''' <summary>
    ''' Each Wrapper pairs a value with the text the combo box shows, and the getters below read
    ''' that value back from SelectedItem.
    ''' </summary>
    Private Shared ReadOnly matchingSpeeds As Wrapper(Of NMatchingSpeed)() = _
        New Wrapper(Of NMatchingSpeed)() _
        { _
            New Wrapper(Of NMatchingSpeed)(NMatchingSpeed.Low, "Low"), _
            New Wrapper(Of NMatchingSpeed)(NMatchingSpeed.Medium, "Medium"), _
            New Wrapper(Of NMatchingSpeed)(NMatchingSpeed.High, "High") _
        }

    ''' <summary>
    ''' Each step of 12 in the stored threshold matches a label one tenth of the one before, so 12
    ''' shows as 10% and 36 as 0.1%. The same array fills both threshold combo boxes.
    ''' </summary>
    Private Shared ReadOnly matchingThresholds As Wrapper(Of Integer)() = _
        New Wrapper(Of Integer)() _
        { _
            New Wrapper(Of Integer)(12, "10%"), _
            New Wrapper(Of Integer)(24, "1%"), _
            New Wrapper(Of Integer)(36, "0.1%"), _
            New Wrapper(Of Integer)(48, "0.01%"), _
            New Wrapper(Of Integer)(60, "0.001%"), _
            New Wrapper(Of Integer)(72, "0.0001%") _
        }

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        cbSpeed.Items.AddRange(matchingSpeeds)
        ' Both threshold lists share the same Wrapper instances, so the two boxes offer the same
        ' six choices.
        cbThreshold.Items.AddRange(matchingThresholds)
        cbMinMatchedIrisCountThreshold.Items.AddRange(matchingThresholds)
        ' The lists must be filled before LoadSettings runs, or the property setters it calls
        ' would have no items to select from.
        LoadSettings()
    End Sub

    Private Property MatcherSpeed() As NMatchingSpeed
        Get
            ' The getter casts the selected item back to its Wrapper and returns the wrapped enum
            ' value.
            Return CType(cbSpeed.SelectedItem, Wrapper(Of NMatchingSpeed)).Value
        End Get
        Set(ByVal value As NMatchingSpeed)
            cbSpeed.SelectedItem = value
        End Set
    End Property

    Private Property MatcherThreshold() As Int32
        Get
            Return CType(cbThreshold.SelectedItem, Wrapper(Of Int32)).Value
        End Get
        Set(ByVal value As Int32)
            cbThreshold.SelectedItem = value
        End Set
    End Property

    Private Property MatcherMinMatchedIrisCountThreshold() As Int32
        Get
            Return CType(cbMinMatchedIrisCountThreshold.SelectedItem, Wrapper(Of Int32)).Value
        End Get
        Set(ByVal value As Int32)
            cbMinMatchedIrisCountThreshold.SelectedItem = value
        End Set
    End Property

    ''' <summary>
    ''' The up-down control holds degrees, while the matcher uses a Byte. Utilities converts in each
    ''' direction, and Convert.ToInt32 rounds the Decimal control value first.
    ''' </summary>
    Private Property MatcherMaxRotation() As Byte
        Get
            Return Utilities.MaximalRotationFromDegrees(Convert.ToInt32(nudMaxRotation.Value))
        End Get
        Set(ByVal value As Byte)
            nudMaxRotation.Value = Utilities.MaximalRotationToDegrees(value)
        End Set
    End Property

    Public ReadOnly Property DisplayName() As String Implements SettingsPanelInterface.DisplayName
        Get
            Return "Irises"
        End Get
    End Property

    Public Sub SaveSettings() Implements SettingsPanelInterface.SaveSettings
        ' In local mode the shared matcher is changed directly and its values are then saved,
        ' rather than the panel values being written to the file.
        If WizardData.UseLocalDb Then
            Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
            ' Each assignment has its own Try, so a value the matcher rejects is reported and the
            ' remaining values are still applied.
            Try
                matcher.IrisesMatchingSpeed = MatcherSpeed
            Catch ex As Exception
                Utilities.ShowError(ex)
            End Try
            Try
                matcher.IrisesMatchingThreshold = MatcherThreshold
            Catch ex As Exception
                Utilities.ShowError(ex)
            End Try
            Try
                matcher.IrisesMaximalRotation = MatcherMaxRotation
            Catch ex As Exception
                Utilities.ShowError(ex)
            End Try
            Try
                matcher.IrisesMinMatchedCount = Convert.ToInt32(nudMinMatchedIrisCount.Value)
            Catch ex As Exception
                Utilities.ShowError(ex)
            End Try
            Try
                matcher.IrisesMinMatchedCountThreshold = MatcherMinMatchedIrisCountThreshold
            Catch ex As Exception
                Utilities.ShowError(ex)
            End Try
            ' The file receives what the matcher holds after the assignments, so a rejected value
            ' keeps its previous setting.
            Tools.SaveMatcherSettings(matcher)
            ' Reloading refreshes the controls so they show what the matcher accepted, not what
            ' was typed.
            LoadSettings()
        Else
            ' Outside local mode the control values are written to the settings file as-is, with
            ' no matcher to check them.
            Dim appSettings As Settings = Settings.Default
            appSettings.MatcherSpeed = MatcherSpeed
            appSettings.MatcherThreshold = MatcherThreshold
            appSettings.MatcherMaxRotation = MatcherMaxRotation
            appSettings.MatcherMinMatchedIrisCount = Convert.ToInt32(nudMinMatchedIrisCount.Value)
            appSettings.MatcherMinMatchedIrisCountThreshold = MatcherMinMatchedIrisCountThreshold
            appSettings.Save()
        End If
    End Sub

    Public Sub LoadSettings() Implements SettingsPanelInterface.LoadSettings
        If WizardData.UseLocalDb Then
            Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
            ' The saved settings are pushed into the shared matcher first, and the controls then
            ' read the matcher's resulting values.
            Tools.LoadMatcherSettings(matcher)
            MatcherSpeed = matcher.IrisesMatchingSpeed
            MatcherThreshold = matcher.IrisesMatchingThreshold
            MatcherMaxRotation = matcher.IrisesMaximalRotation
            nudMinMatchedIrisCount.Value = matcher.IrisesMinMatchedCount
            MatcherMinMatchedIrisCountThreshold = matcher.IrisesMinMatchedCountThreshold
        Else
            Dim appSettings As Settings = Settings.Default
            ' Defaults are applied first, so any stored value that fails in the Try blocks below
            ' leaves the default showing in its control.
            LoadDefaultSettings()
            Try
                MatcherSpeed = appSettings.MatcherSpeed
            Catch
            End Try
            Try
                MatcherThreshold = appSettings.MatcherThreshold
            Catch
            End Try
            Try
                MatcherMaxRotation = appSettings.MatcherMaxRotation
            Catch
            End Try
            Try
                MatcherMinMatchedIrisCountThreshold = appSettings.MatcherMinMatchedIrisCountThreshold
            Catch
            End Try
            Try
                nudMinMatchedIrisCount.Value = appSettings.MatcherMinMatchedIrisCount
            Catch
            End Try
        End If
    End Sub

    Public Sub LoadDefaultSettings() Implements SettingsPanelInterface.LoadDefaultSettings
        ' A fresh matcher exists only to supply its initial values, and Using disposes it once
        ' they are read.
        Using matcher As NMatcher = New NMatcher()
            MatcherSpeed = matcher.IrisesMatchingSpeed
            MatcherThreshold = matcher.IrisesMatchingThreshold
            MatcherMaxRotation = matcher.IrisesMaximalRotation
            MatcherMinMatchedIrisCountThreshold = matcher.IrisesMinMatchedCountThreshold
            nudMinMatchedIrisCount.Value = matcher.IrisesMinMatchedCount
        End Using
    End Sub

End Class
End Namespace
