Namespace Palms
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")>  _
Friend NotInheritable Class Settings
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings), Settings)
    
    Public Shared ReadOnly Property [Default]() As Settings
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("Binarized")> _
    Public Property ExtractorReturnedImage() As Global.Neurotec.Biometrics.NfeReturnedImage
        Get
            Return CType(Me("ExtractorReturnedImage"),Global.Neurotec.Biometrics.NfeReturnedImage)
        End Get
        Set(ByVal value As Global.Neurotec.Biometrics.NfeReturnedImage)
            Me("ExtractorReturnedImage") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Property ExtractorUseQuality() As Boolean
        Get
            Return CType(Me("ExtractorUseQuality"),Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("ExtractorUseQuality") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Property ExtractorQualityThreshold() As Byte
        Get
            Return CType(Me("ExtractorQualityThreshold"),Byte)
        End Get
        Set(ByVal value As Byte)
            Me("ExtractorQualityThreshold") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Property ExtractorMinimalMinutiaeCount() As Integer
        Get
            Return CType(Fix(Me("ExtractorMinimalMinutiaeCount")),Integer)
        End Get
        Set(ByVal value As Integer)
            Me("ExtractorMinimalMinutiaeCount") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Property ExtractorRidgeCounts() As Global.Neurotec.Biometrics.NFRidgeCountsType
        Get
            Return CType(Me("ExtractorRidgeCounts"),Global.Neurotec.Biometrics.NFRidgeCountsType)
        End Get
        Set(ByVal value As Global.Neurotec.Biometrics.NFRidgeCountsType)
            Me("ExtractorRidgeCounts") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Property MatcherMaximalRotation() As Byte
        Get
            Return CType(Me("MatcherMaximalRotation"),Byte)
        End Get
        Set(ByVal value As Byte)
            Me("MatcherMaximalRotation") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Property MatcherMinimalMatchedPalmsCount() As Integer
        Get
            Return CType(Fix(Me("MatcherMinimalMatchedPalmsCount")),Integer)
        End Get
        Set(ByVal value As Integer)
            Me("MatcherMinimalMatchedPalmsCount") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Property MatcherMinimalMatchedPalmsThreshold() As Integer
        Get
            Return CType(Fix(Me("MatcherMinimalMatchedPalmsThreshold")),Integer)
        End Get
        Set(ByVal value As Integer)
            Me("MatcherMinimalMatchedPalmsThreshold") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Property MatcherSpeed() As Global.Neurotec.Biometrics.NMatchingSpeed
        Get
            Return CType(Me("MatcherSpeed"),Global.Neurotec.Biometrics.NMatchingSpeed)
        End Get
        Set(ByVal value As Global.Neurotec.Biometrics.NMatchingSpeed)
            Me("MatcherSpeed") = value
        End Set
    End Property
    
    Public Sub New()

    End Sub

    Private Sub SettingChangingEventHandler(ByVal sender As Object, ByVal e As System.Configuration.SettingChangingEventArgs)

    End Sub

    Private Sub SettingsSavingEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub

    Public Overrides Property Item(ByVal propertyName As String) As Object
        Get
            If SampleSettingsProvider.IsMonoRuntime = True Then
                Dim loaded As Object = MyBase.Item(propertyName) ' Mono loads the stored values only in the base getter.
                Dim prop As System.Configuration.SettingsPropertyValue = Me.PropertyValues(propertyName)
                If prop.PropertyValue Is Nothing Then
                    Throw New NullReferenceException()
                End If
            End If

            Return MyBase.Item(propertyName)
        End Get
        Set(ByVal value As Object)
            MyBase.Item(propertyName) = value
        End Set
    End Property

    Public Overrides ReadOnly Property Properties() As System.Configuration.SettingsPropertyCollection
        Get
            If SampleSettingsProvider.IsMonoRuntime = False Then Return MyBase.Properties

            Dim supercollection As System.Configuration.SettingsPropertyCollection = MyBase.Properties
            Dim sp As SampleSettingsProvider = Nothing

            If Me.Providers(SampleSettingsProvider.ProviderName) Is Nothing Then
                sp = New SampleSettingsProvider()
                sp.Initialize(Nothing, Nothing)
                Me.Providers.Add(sp)
            End If

            If sp IsNot Nothing Then
                For Each prop As System.Configuration.SettingsProperty In supercollection
                    prop.Provider = sp
                Next
            End If

            Return supercollection

        End Get
    End Property

End Class
End Namespace
