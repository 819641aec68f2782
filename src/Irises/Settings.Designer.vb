Namespace Irises

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")>  _
    Friend NotInheritable Class Settings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings()),Settings)
        
        Public Shared ReadOnly Property [Default]() As Settings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MatcherSpeed() As Global.Neurotec.Biometrics.NMatchingSpeed
            Get
                Return CType(Utilities.NotNull(Me("MatcherSpeed")),Global.Neurotec.Biometrics.NMatchingSpeed)
            End Get
            Set
                Me("MatcherSpeed") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MatcherThreshold() As Integer
            Get
                Return CType(Utilities.NotNull(Me("MatcherThreshold")),Integer)
            End Get
            Set
                Me("MatcherThreshold") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MatcherMaxRotation() As Byte
            Get
                Return CType(Utilities.NotNull(Me("MatcherMaxRotation")),Byte)
            End Get
            Set
                Me("MatcherMaxRotation") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MatcherMinMatchedIrisCount() As Integer
            Get
                Return CType(Utilities.NotNull(Me("MatcherMinMatchedIrisCount")),Integer)
            End Get
            Set
                Me("MatcherMinMatchedIrisCount") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MatcherMinMatchedIrisCountThreshold() As Integer
            Get
                Return CType(Utilities.NotNull(Me("MatcherMinMatchedIrisCountThreshold")),Integer)
            End Get
            Set
                Me("MatcherMinMatchedIrisCountThreshold") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ExtractorDeinterlace() As Boolean
            Get
                Return CType(Utilities.NotNull(Me("ExtractorDeinterlace")),Boolean)
            End Get
            Set
                Me("ExtractorDeinterlace") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ExtractorInnerBoundaryFrom() As Integer
            Get
                Return CType(Utilities.NotNull(Me("ExtractorInnerBoundaryFrom")),Integer)
            End Get
            Set
                Me("ExtractorInnerBoundaryFrom") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ExtractorInnerBoundaryTo() As Integer
            Get
                Return CType(Utilities.NotNull(Me("ExtractorInnerBoundaryTo")),Integer)
            End Get
            Set
                Me("ExtractorInnerBoundaryTo") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ExtractorOuterBoundaryFrom() As Integer
            Get
                Return CType(Utilities.NotNull(Me("ExtractorOuterBoundaryFrom")),Integer)
            End Get
            Set
                Me("ExtractorOuterBoundaryFrom") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ExtractorOuterBoundaryTo() As Integer
            Get
                Return CType(Utilities.NotNull(Me("ExtractorOuterBoundaryTo")),Integer)
            End Get
            Set
                Me("ExtractorOuterBoundaryTo") = value
            End Set
        End Property
        
        Private Sub SettingChangingEventHandler(ByVal sender As Object, ByVal e As Global.System.Configuration.SettingChangingEventArgs)

        End Sub
        
        Private Sub SettingsSavingEventHandler(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CancelEventArgs)

        End Sub
        
        Public Overrides Default Property Item(ByVal propertyName As String) As Object
            Get
                If SampleSettingsProvider.IsMonoRuntime Then
                    Dim loaded As Object = MyBase.Item(propertyName) ' Mono loads the stored values only in the base getter.
                    Dim val As Global.System.Configuration.SettingsPropertyValue = Me.PropertyValues(propertyName)
                    If val.PropertyValue Is Nothing Then
                        Throw New Global.System.NullReferenceException
                    End If
                End If
                Return MyBase.Item(propertyName)
            End Get
            Set
                MyBase.Item(propertyName) = value
            End Set
        End Property
        
        Public Overrides ReadOnly Property Properties() As Global.System.Configuration.SettingsPropertyCollection
            Get
                If Not SampleSettingsProvider.IsMonoRuntime Then
                    Return MyBase.Properties
                Else
                    Dim propertyCollection As Global.System.Configuration.SettingsPropertyCollection = MyBase.Properties
                    Dim provider As SampleSettingsProvider = Nothing
                    If Me.Providers(SampleSettingsProvider.ProviderName) Is Nothing Then
                        provider = New SampleSettingsProvider()
                        provider.Initialize(Nothing, Nothing)
                        Me.Providers.Add(provider)
                    End If
                    If Not provider Is Nothing Then
                        Dim prop As Global.System.Configuration.SettingsProperty
                        For Each prop In propertyCollection
                            prop.Provider = provider
                        Next
                    End If
                    Return propertyCollection
                End If
            End Get
        End Property
    End Class
End Namespace
