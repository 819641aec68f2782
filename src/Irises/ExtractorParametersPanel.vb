' Edits the iris extractor settings through a checkbox and four numeric boxes tied to
' Tools.Extractor. LoadSettings pulls the current settings into the controls. SaveSettings pushes
' the control values back, persists them through Tools and reloads. LoadDefaultSettings fills the
' controls from a newly built extractor without applying anything.
Namespace Irises
Public Partial Class ExtractorParametersPanel
    Inherits UserControl
    Implements SettingsPanelInterface
    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent because it writes into the controls the designer creates.
        LoadSettings()
    End Sub

    'Default setting loading
    Public Sub LoadDefaultSettings() Implements SettingsPanelInterface.LoadDefaultSettings
        ' A temporary extractor supplies the library's default values and is disposed at once, so
        ' Tools.Extractor stays untouched until SaveSettings runs.
        Using extractor As New Neurotec.Biometrics.NEExtractor()
            chbDeinterlance.Checked = extractor.Deinterlace
            nudInnerFrom.Value = extractor.InnerBoundaryFrom
            nudInnerTo.Value = extractor.InnerBoundaryTo
            nudOuterFrom.Value = extractor.OuterBoundaryFrom
            nudOuterTo.Value = extractor.OuterBoundaryTo
        End Using
    End Sub

    'Setting loading
    Public Sub LoadSettings() Implements SettingsPanelInterface.LoadSettings
        Tools.LoadExtractorSettings()
        Dim extractor As Biometrics.NEExtractor = Tools.Extractor

        chbDeinterlance.Checked = extractor.Deinterlace
        nudInnerFrom.Value = extractor.InnerBoundaryFrom
        nudInnerTo.Value = extractor.InnerBoundaryTo
        nudOuterFrom.Value = extractor.OuterBoundaryFrom
        nudOuterTo.Value = extractor.OuterBoundaryTo
    End Sub

    'Setting saving
    Public Sub SaveSettings() Implements SettingsPanelInterface.SaveSettings
        Dim extractor = Tools.Extractor
        ' Each property is set in its own Try, so a rejected value is reported and the remaining
        ' ones are still applied.
        Try
            extractor.Deinterlace = chbDeinterlance.Checked
        Catch ex As Exception
            Utilities.ShowError(ex)
        End Try
        Try
            ' Convert.ToInt32 on the Decimal Value rounds to nearest with ties to even, so 2.5
            ' becomes 2 and 3.5 becomes 4.
            extractor.InnerBoundaryFrom = Convert.ToInt32(nudInnerFrom.Value)
        Catch ex As Exception
            Utilities.ShowError(ex)
        End Try
        Try
            extractor.InnerBoundaryTo = Convert.ToInt32(nudInnerTo.Value)
        Catch ex As Exception
            Utilities.ShowError(ex)
        End Try
        Try
            extractor.OuterBoundaryFrom = Convert.ToInt32(nudOuterFrom.Value)
        Catch ex As Exception
            Utilities.ShowError(ex)
        End Try
        Try
            extractor.OuterBoundaryTo = Convert.ToInt32(nudOuterTo.Value)
        Catch ex As Exception
            Utilities.ShowError(ex)
        End Try

        Tools.SaveExtractorSettings()

        ' Refreshes the controls from the extractor instead of leaving them showing what was
        ' typed.
        LoadSettings()
    End Sub

    'Control panel name
    Public ReadOnly Property DisplayName() As String Implements SettingsPanelInterface.DisplayName
        Get
            Return "Irises"
        End Get
    End Property
End Class
End Namespace
