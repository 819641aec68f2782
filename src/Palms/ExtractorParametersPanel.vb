' Lets the user edit the palm extractor's returned image, ridge count type and minimum minutia
' count, moving values between the form's controls and the shared extractor from Tools. The
' constructor fills both combo boxes from the shared option arrays before calling LoadSettings.
' SaveSettings writes each control value into the extractor, persists it through Tools, then
' reloads so the controls show what the extractor actually kept. LoadDefaultSettings reads from a
' freshly created extractor instead and leaves the shared one unchanged.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Neurotec.Biometrics
Namespace Palms
Public Partial Class ExtractorParametersPanel
	Inherits UserControl
	Implements SettingsPanelInterface

    ''' <summary>
    ''' Option lists shared by every panel instance; each entry pairs an enum value with the text
    ''' shown for it in the combo box.
    ''' </summary>
    Private Shared ReadOnly extractorReturnedImages() As Wrapper(Of NfeReturnedImage) = New Wrapper(Of NfeReturnedImage)() {New Wrapper(Of NfeReturnedImage)(NfeReturnedImage.None, "None"), New Wrapper(Of NfeReturnedImage)(NfeReturnedImage.Binarized, "Binarized"), New Wrapper(Of NfeReturnedImage)(NfeReturnedImage.Skeletonized, "Skeletonized")}
    Private Shared ReadOnly extractorRidgeCounts() As Wrapper(Of NFRidgeCountsType) = New Wrapper(Of NFRidgeCountsType)() {New Wrapper(Of NFRidgeCountsType)(NFRidgeCountsType.None, "None"), New Wrapper(Of NFRidgeCountsType)(NFRidgeCountsType.FourNeighbors, "Four neighbors"), New Wrapper(Of NFRidgeCountsType)(NFRidgeCountsType.FourNeighborsWithIndexes, "Four neighbors with indexes"), New Wrapper(Of NFRidgeCountsType)(NFRidgeCountsType.EightNeighbors, "Eight neighbors"), New Wrapper(Of NFRidgeCountsType)(NFRidgeCountsType.EightNeighborsWithIndexes, "Eight neighbors with indexes")}

	Public Sub New()
		InitializeComponent()

        cbReturnedImage.Items.AddRange(extractorReturnedImages)
        cbRidgeCounts.Items.AddRange(extractorRidgeCounts)

        ' Runs only after the item lists are filled, because loading sets the combo box
        ' selections.
        LoadSettings()
    End Sub

    Private Property ReturnedImage() As NfeReturnedImage
        Get
            ' With nothing selected, SelectedItem is Nothing, so this getter needs a selection to
            ' exist before SaveSettings reads it.
            Dim wrapper = CType(cbReturnedImage.SelectedItem, Wrapper(Of NfeReturnedImage))
            Return wrapper.Value
        End Get
        Set(value As NfeReturnedImage)
            cbReturnedImage.SelectedItem = value
        End Set
    End Property

    Private Property UseMinimalMinutiaeCount() As Boolean
        Get
            Return chbMinimalMinutiaCount.Checked
        End Get
        Set(value As Boolean)
            chbMinimalMinutiaCount.Checked = value
        End Set
    End Property

    Private Property MinimalMinutiaeCount() As Integer
        Get
            Return Convert.ToInt32(nudMinimalMinutiaCount.Value)
        End Get
        Set(value As Integer)
            nudMinimalMinutiaCount.Value = value
        End Set
    End Property

    Private Property RidgeCounts() As NFRidgeCountsType
        Get
            Dim wrapper = CType(cbRidgeCounts.SelectedItem, Wrapper(Of NFRidgeCountsType))
            Return wrapper.Value
        End Get
        Set(value As NFRidgeCountsType)
            cbRidgeCounts.SelectedItem = value
        End Set
    End Property

    ''' <summary>
    ''' The count box is editable only while the check box is ticked; when it is unticked,
    ''' SaveSettings stores zero whatever the box shows.
    ''' </summary>
    Private Sub chbMinimalMinutiaCount_CheckedChanged(sender As Object, e As EventArgs) Handles chbMinimalMinutiaCount.CheckedChanged
        nudMinimalMinutiaCount.Enabled = chbMinimalMinutiaCount.Checked
    End Sub

#Region "SettingsPanelInterface"

    Public ReadOnly Property DisplayName() As String Implements SettingsPanelInterface.DisplayName
        Get
            Return "Palms"
        End Get
    End Property

    Public Sub SaveSettings() Implements SettingsPanelInterface.SaveSettings
        Dim extractor As NFExtractor = Tools.Extractor
        ' Each setting is written in its own Try, so a rejected value shows an error but does not
        ' stop the remaining settings from being applied or saved.
        Try
            extractor.ExtractedRidgeCounts = RidgeCounts
        Catch ex As Exception
            Utilities.ShowError(ex)
        End Try
        Try
            extractor.ReturnedImage = ReturnedImage
        Catch ex As Exception
            Utilities.ShowError(ex)
        End Try
        Try
            ' Zero stands for no minimum. For example, unticked with 10 in the box saves 0, and on
            ' the next load the check box comes back cleared.
            If chbMinimalMinutiaCount.Checked Then
                extractor.MinMinutiaCount = MinimalMinutiaeCount
            Else
                extractor.MinMinutiaCount = 0
            End If
        Catch ex As Exception
            Utilities.ShowError(ex)
        End Try
        Tools.SaveExtractorSettings()
        ' Reloading after the save refreshes the controls from the stored settings, so a value the
        ' extractor rejected reverts to what it actually holds.
        LoadSettings()
    End Sub

    Private Sub UpdateSettingsUsingExtractor(extractor As NFExtractor)
        ReturnedImage = extractor.ReturnedImage
        MinimalMinutiaeCount = extractor.MinMinutiaCount
        ' The check box is derived from the stored count: 0 gives unchecked, while a positive
        ' count such as 5 gives checked with 5 in the box.
        UseMinimalMinutiaeCount = extractor.MinMinutiaCount > 0
        RidgeCounts = extractor.ExtractedRidgeCounts
    End Sub

    Public Sub LoadSettings() Implements SettingsPanelInterface.LoadSettings
        Tools.LoadExtractorSettings()
        Dim extractor As NFExtractor = Tools.Extractor
        UpdateSettingsUsingExtractor(extractor)
    End Sub

    Public Sub LoadDefaultSettings() Implements SettingsPanelInterface.LoadDefaultSettings
        ' A new extractor is used only as a source of default values and is disposed afterwards;
        ' nothing reaches the shared extractor until SaveSettings.
        Using extractor = New NFExtractor(True)
            UpdateSettingsUsingExtractor(extractor)
        End Using
    End Sub

#End Region
End Class
End Namespace
