' Settings panel for remote cluster matching: the task mode, an optional results limit and the
' query string. The constructor fills the task-mode combo box from a fixed list and then loads the
' stored values. SaveSettings writes the controls to Settings.Default and persists them.
' LoadSettings and LoadDefaultSettings fill the controls from stored values or from built-in
' defaults. The limit field is enabled only while its check box is ticked.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Neurotec.Cluster
Imports System.Linq
Imports Neurotec.Biometrics


Namespace Matching
Partial Public Class RemoteMatcherParametersPanel
    Inherits UserControl
    Implements SettingsPanelInterface

#Region "Constants"
    ''' <summary>
    ''' Pairs each ClusterTaskMode with the text shown in the combo box. The TaskMode getter casts
    ''' the selected item back to this wrapper type.
    ''' </summary>
    Private Shared ReadOnly taskModes() As Wrapper(Of ClusterTaskMode) = New Wrapper(Of ClusterTaskMode)() { _
      New Wrapper(Of ClusterTaskMode)(ClusterTaskMode.Normal, "Normal"), _
      New Wrapper(Of ClusterTaskMode)(ClusterTaskMode.Details, "Details"), _
      New Wrapper(Of ClusterTaskMode)(ClusterTaskMode.First, "First")}

#End Region

    Public Sub New()
        InitializeComponent()

        cbTaskMode.Items.AddRange(taskModes)
        LoadSettings()
    End Sub

    Public ReadOnly Property DisplayName() As String Implements SettingsPanelInterface.DisplayName
        Get
            Return "Remote"
        End Get
    End Property


    Private Property TaskMode() As ClusterTaskMode
        Get
            ' Needs a selected item. With none, item is Nothing and reading Value throws.
            Dim item As Wrapper(Of ClusterTaskMode) = CType(cbTaskMode.SelectedItem, Wrapper(Of ClusterTaskMode))
            Return item.Value
        End Get
        Set(value As ClusterTaskMode)
            cbTaskMode.SelectedItem = value
        End Set
    End Property

    Public Sub SaveSettings() Implements SettingsPanelInterface.SaveSettings
        Dim appSettings As Settings = Settings.Default
        appSettings.UseResultsLimit = chbResultsLimit.Checked
        appSettings.ResultsLimit = CInt(nudResultsLimit.Value)
        appSettings.TaskMode = TaskMode
        appSettings.Query = tbQueryString.Text

        appSettings.Save()
    End Sub

    Public Sub LoadSettings() Implements SettingsPanelInterface.LoadSettings
        Dim appSettings As Settings = Settings.Default

        ' Each setting is read in its own Try, so one value that cannot be read falls back to the
        ' same default LoadDefaultSettings uses and does not affect the others. On Mono,
        ' Settings.Item throws for a missing stored value, and that exception lands in these Catch
        ' blocks.
        Try
            chbResultsLimit.Checked = appSettings.UseResultsLimit
        Catch
            chbResultsLimit.Checked = False
        End Try

        Try
            ' A stored limit outside the NumericUpDown's Minimum..Maximum range throws and is
            ' replaced by 100.
            nudResultsLimit.Value = appSettings.ResultsLimit
        Catch
            nudResultsLimit.Value = 100
        End Try

        Try
            TaskMode = appSettings.TaskMode
        Catch
            TaskMode = ClusterTaskMode.Normal
        End Try

        Try
            tbQueryString.Text = appSettings.Query
        Catch
            tbQueryString.Text = "SELECT node_id, dbid FROM node_tbl"
        End Try

        ' Needed because setting Checked to the value it already has raises no CheckedChanged, so
        ' the handler alone would not sync the limit field.
        ValidateCheckBoxes()
    End Sub

    Public Sub LoadDefaultSettings() Implements SettingsPanelInterface.LoadDefaultSettings
        chbResultsLimit.Checked = False
        nudResultsLimit.Value = 100
        TaskMode = ClusterTaskMode.Normal
        tbQueryString.Text = "SELECT node_id, dbid FROM node_tbl"

        ValidateCheckBoxes()
    End Sub

    Private Sub ValidateCheckBoxes()
        nudResultsLimit.Enabled = chbResultsLimit.Checked
    End Sub

    Private Sub chbResultsLimit_CheckedChanged(sender As Object, e As EventArgs) Handles chbResultsLimit.CheckedChanged
        nudResultsLimit.Enabled = chbResultsLimit.Checked
    End Sub

End Class
End Namespace
