Option Strict On
Option Explicit On

Imports System.Configuration

Namespace Voices
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")> _
    Friend NotInheritable Class Settings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings), Settings)

        Public Shared ReadOnly Property [Default]() As Settings
            Get
                Return defaultInstance
            End Get
        End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorMaxPhraseDurationRaw() As Integer
			Get
				Return CType(Me("ExtractorMaxPhraseDurationRaw"), Integer)
			End Get
			Set(ByVal value As Integer)
				Me("ExtractorMaxPhraseDurationRaw") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
		 Global.System.Configuration.DefaultSettingValueAttribute("1=What is your grandmother's name?;2=Where and when you have born?;3=What is your favorit meal and drink?")> _
		Public Property ExtractorPhrases() As String
			Get
				Return CType(Me("ExtractorPhrases"), String)
			End Get
			Set(ByVal value As String)
				Me("ExtractorPhrases") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
		 Global.System.Configuration.DefaultSettingValueAttribute("True")> _
		Public Property MatcherUniquePhrasesOnly() As Boolean
			Get
				Return CType(Me("MatcherUniquePhrasesOnly"), Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me("MatcherUniquePhrasesOnly") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorPauseDurationRaw() As Integer
			Get
				Return CType(Me("ExtractorPauseDurationRaw"), Integer)
			End Get
			Set(ByVal value As Integer)
				Me("ExtractorPauseDurationRaw") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
		 Global.System.Configuration.DefaultSettingValueAttribute("True")> _
		Public Property ExtractorUseSpeakerDetection() As Boolean
			Get
				Return CType(Me("ExtractorUseSpeakerDetection"), Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me("ExtractorUseSpeakerDetection") = value
			End Set
		End Property

		Private Sub SettingChangingEventHandler(ByVal sender As Object, ByVal e As Global.System.Configuration.SettingChangingEventArgs)
		End Sub

		Private Sub SettingsSavingEventHandler(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CancelEventArgs)
		End Sub

		Default Public Overrides Property Item(ByVal propertyName As String) As Object
			Get
				If SampleSettingsProvider.IsMonoRuntime Then
					Dim loaded As Object = MyBase.Item(propertyName) ' Mono loads the stored values only in the base getter.
					Dim value As SettingsPropertyValue = PropertyValues(propertyName)
					If value.PropertyValue Is Nothing Then
						Throw New NullReferenceException()
					End If
				End If
				Return MyBase.Item(propertyName)
			End Get
			Set(ByVal value As Object)
				MyBase.Item(propertyName) = value
			End Set
		End Property

		Public Overrides ReadOnly Property Properties() As Global.System.Configuration.SettingsPropertyCollection
			Get
				If Not SampleSettingsProvider.IsMonoRuntime Then
					Return MyBase.Properties
				Else
					Dim propertyCollection As SettingsPropertyCollection = MyBase.Properties
					Dim provider As SampleSettingsProvider = Nothing
					If Providers(SampleSettingsProvider.ProviderName) Is Nothing Then
						provider = New SampleSettingsProvider()
						provider.Initialize(Nothing, Nothing)
						Providers.Add(provider)
					End If
					If provider IsNot Nothing Then
						For Each sp As SettingsProperty In propertyCollection
							sp.Provider = provider
						Next
					End If
					Return propertyCollection
				End If
			End Get
		End Property
	End Class
End Namespace
