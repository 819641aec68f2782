' Per-user application settings for the matching sample, kept through ApplicationSettingsBase and
' reached through the single Default instance. Each typed property reads and writes the base
' indexer under its own name. Where a DefaultSettingValue attribute is present, its text supplies
' the value when nothing is stored; MatchingThreshold has none. On the Mono runtime, the Item and
' Properties overrides route every property through SampleSettingsProvider and turn a missing
' stored value into an exception, which callers catch to apply their own fallbacks.
Imports System.Configuration
Imports Neurotec.Cluster
Imports Neurotec.Biometrics
Imports Neurotec.Gui

Namespace Matching
<System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")> _
Friend NotInheritable Class Settings
    Inherits ApplicationSettingsBase

    ''' <summary>
    ''' SettingsBase.Synchronized wraps the instance, so the UI thread and the identification worker
    ''' thread share one synchronized object.
    ''' </summary>
    Private Shared defaultInstance As Settings = DirectCast(SettingsBase.Synchronized(New Settings()), Settings)

    Public Shared ReadOnly Property [Default]() As Settings
        Get
            Return defaultInstance
        End Get
    End Property

    <UserScopedSettingAttribute(), DebuggerNonUserCodeAttribute(), DefaultSettingValueAttribute("SELECT node_id, dbid FROM node_tbl")> _
    Public Property Query() As String
        Get
            Return DirectCast(Me("Query"), String)
        End Get
        Set(value As String)
            Me("Query") = value
        End Set
    End Property

    <UserScopedSettingAttribute(), DebuggerNonUserCodeAttribute(), DefaultSettingValueAttribute("Normal")> _
    Public Property TaskMode() As ClusterTaskMode
        Get
            ' DirectCast needs the stored object to already be a ClusterTaskMode. The default text
            ' "Normal" is converted to the enum by the settings infrastructure when it loads.
            Return DirectCast(Me("TaskMode"), ClusterTaskMode)
        End Get
        Set(value As ClusterTaskMode)
            Me("TaskMode") = value
        End Set
    End Property

    <UserScopedSettingAttribute(), DebuggerNonUserCodeAttribute(), DefaultSettingValueAttribute("100")> _
    Public Property ResultsLimit() As Int32
        Get
            Return DirectCast(Me("ResultsLimit"), Int32)
        End Get
        Set(value As Int32)
            Me("ResultsLimit") = value
        End Set
    End Property

    <UserScopedSettingAttribute(), DebuggerNonUserCodeAttribute()> _
    Public Property MatchingThreshold() As Int32
        Get
            ' Has no default attribute. Callers such as Tools.LoadMatcherSettings wrap this read
            ' in Try and keep the matcher's own threshold if it fails.
            Return DirectCast(Me("MatchingThreshold"), Int32)
        End Get
        Set(value As Int32)
            Me("MatchingThreshold") = value
        End Set
    End Property

    <UserScopedSettingAttribute(), DebuggerNonUserCodeAttribute(), DefaultSettingValueAttribute("FuseAlways")> _
    Public Property FusionType() As NMFusionType
        Get
            Return DirectCast(Me("FusionType"), NMFusionType)
        End Get
        Set(value As NMFusionType)
            Me("FusionType") = value
        End Set
    End Property

    <UserScopedSettingAttribute(), DebuggerNonUserCodeAttribute(), DefaultSettingValueAttribute("False")> _
    Public Property UseResultsLimit() As Boolean
        Get
            Return DirectCast(Me("UseResultsLimit"), Boolean)
        End Get
        Set(value As Boolean)
            Me("UseResultsLimit") = value
        End Set
    End Property

    <UserScopedSettingAttribute(), DebuggerNonUserCodeAttribute(), DefaultSettingValueAttribute("False")> _
    Public Property UsePreV4Parameters() As Boolean
        Get
            Return DirectCast(Me("UsePreV4Parameters"), Boolean)
        End Get
        Set(value As Boolean)
            Me("UsePreV4Parameters") = value
        End Set
    End Property

    Private Sub SettingChangingEventHandler(ByVal sender As Object, ByVal e As SettingChangingEventArgs)

    End Sub

    Private Sub SettingsSavingEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    End Sub


    ''' <summary>
    ''' On Mono, the first base read makes the stored values load, and then the raw PropertyValue is
    ''' checked. If it is Nothing, a NullReferenceException is thrown instead of returning Nothing.
    ''' This keeps a typed getter's DirectCast from turning a missing value into 0 or False, and
    ''' lets callers' Catch blocks pick the fallback. On other runtimes the base indexer is used as
    ''' it is.
    ''' </summary>
    Default Public Overrides Property Item(propertyName As String) As Object
        Get
            If SampleSettingsProvider.IsMonoRuntime Then
                Dim loaded As Object = MyBase.Item(propertyName) ' Mono loads the stored values only in the base getter.
                Dim value As SettingsPropertyValue = Me.PropertyValues(propertyName)
                If value.PropertyValue Is Nothing Then
                    Throw New NullReferenceException()
                End If
            End If
            Return MyBase.Item(propertyName)
        End Get
        Set(value As Object)
            MyBase.Item(propertyName) = value
        End Set
    End Property

    ''' <summary>
    ''' Outside Mono the base collection is returned unchanged. On Mono, the first call registers a
    ''' SampleSettingsProvider and points every property at it. Later calls find that provider
    ''' already registered, leave provider as Nothing and return the collection without reassigning.
    ''' </summary>
    Public Overrides ReadOnly Property Properties() As SettingsPropertyCollection
        Get
            If Not SampleSettingsProvider.IsMonoRuntime Then
                Return MyBase.Properties
            End If
            Dim props As SettingsPropertyCollection = MyBase.Properties
            Dim provider As SampleSettingsProvider = Nothing
            If Providers(SampleSettingsProvider.ProviderName) Is Nothing Then
                provider = New SampleSettingsProvider()
                provider.Initialize(Nothing, Nothing)
                Providers.Add(provider)
            End If
            If provider IsNot Nothing Then
                For Each prop As SettingsProperty In props
                    prop.Provider = provider
                Next
            End If
            Return props
        End Get
    End Property
End Class
End Namespace
