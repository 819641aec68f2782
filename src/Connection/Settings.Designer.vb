Option Strict On
Option Explicit On


Namespace Connection
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")>  _
    Partial Friend NotInheritable Class Settings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings), Settings)
        
        Public Shared ReadOnly Property [Default]() As Settings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property UseRemoteMatcher() As Boolean
            Get
                Return CType(Me("UseRemoteMatcher"),Boolean)
            End Get
            Set
                Me("UseRemoteMatcher") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property MatcherServerAddress() As String
            Get
                Return CType(Me("MatcherServerAddress"),String)
            End Get
            Set
                Me("MatcherServerAddress") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MatcherClientPort() As Integer
            Get
                Return CInt(Fix(Me("MatcherClientPort")))
            End Get
            Set
                Me("MatcherClientPort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MatcherAdminPort() As Integer
            Get
                Return CInt(Fix(Me("MatcherAdminPort")))
            End Get
            Set
                Me("MatcherAdminPort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DBConnectionType() As String
            Get
                Return CType(Me("DBConnectionType"),String)
            End Get
            Set
                Me("DBConnectionType") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DBServer() As String
            Get
                Return CType(Me("DBServer"),String)
            End Get
            Set
                Me("DBServer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DBName() As String
            Get
                Return CType(Me("DBName"),String)
            End Get
            Set
                Me("DBName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DBUserId() As String
            Get
                Return CType(Me("DBUserId"),String)
            End Get
            Set
                Me("DBUserId") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DBPassword() As String
            Get
                Return CType(Me("DBPassword"),String)
            End Get
            Set
                Me("DBPassword") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DBTable() As String
            Get
                Return CType(Me("DBTable"),String)
            End Get
            Set
                Me("DBTable") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DBTemplateField() As String
            Get
                Return CType(Me("DBTemplateField"),String)
            End Get
            Set
                Me("DBTemplateField") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DBIDField() As String
            Get
                Return CType(Me("DBIDField"),String)
            End Get
            Set
                Me("DBIDField") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DBHashField() As String
            Get
                Return CType(Me("DBHashField"),String)
            End Get
            Set
                Me("DBHashField") = value
            End Set
        End Property
        
        Private Sub SettingChangingEventHandler(ByVal sender As Object, ByVal e As Global.System.Configuration.SettingChangingEventArgs)

        
        End Sub
        
        Private Sub SettingsSavingEventHandler(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CancelEventArgs)

        
        End Sub


        Public Overrides Property Item(ByVal propertyName As String) As Object
            Get
                If SampleSettingsProvider.IsMonoRuntime Then
                    Dim loaded As Object = MyBase.Item(propertyName) ' Mono loads the stored values only in the base getter.
                    Dim prop As System.Configuration.SettingsPropertyValue = PropertyValues(propertyName)
                    If prop.PropertyValue Is Nothing Then Throw New NullReferenceException
                End If
                Return MyBase.Item(propertyName)
            End Get
            Set(ByVal value As Object)
                MyBase.Item(propertyName) = value
            End Set
        End Property

        Public Overrides ReadOnly Property Properties() As System.Configuration.SettingsPropertyCollection
            Get
                If Not SampleSettingsProvider.IsMonoRuntime Then Return MyBase.Properties
                Dim props As System.Configuration.SettingsPropertyCollection = MyBase.Properties
                Dim newProvider As SampleSettingsProvider = Nothing
                If Me.Providers(SampleSettingsProvider.ProviderName) Is Nothing Then
                    newProvider = New SampleSettingsProvider()
                    newProvider.Initialize(Nothing, Nothing)
                    Me.Providers.Add(newProvider)
                End If
                If Not newProvider Is Nothing Then
                    Dim prop As System.Configuration.SettingsProperty
                    For Each prop In props
                        prop.Provider = newProvider
                    Next
                End If
                Return props
            End Get
        End Property

    End Class
End Namespace
