Imports Neurotec.Biometrics
Imports System.ComponentModel
Imports System.Configuration
Namespace Faces

	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")> _
	Friend NotInheritable Class Settings
		Inherits Global.System.Configuration.ApplicationSettingsBase

		Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings()), Settings)

		Public Shared ReadOnly Property [Default]() As Settings
			Get
				Return defaultInstance
			End Get
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorMinIod() As Integer
			Get
				Return CInt(Utilities.NotNull(Me("ExtractorMinIod")))
			End Get
			Set(value As Integer)
				Me("ExtractorMinIod") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorMaxIod() As Integer
			Get
				Return CInt(Utilities.NotNull(Me("ExtractorMaxIod")))
			End Get
			Set(value As Integer)
				Me("ExtractorMaxIod") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorFaceQuality() As Byte
			Get
				Return CByte(Utilities.NotNull(Me("ExtractorFaceQuality")))
			End Get
			Set(value As Byte)
				Me("ExtractorFaceQuality") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorFaceConfidence() As Double
			Get
				Return CDbl(Utilities.NotNull(Me("ExtractorFaceConfidence")))
			End Get
			Set(value As Double)
				Me("ExtractorFaceConfidence") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorMaxRollAngleDeviation() As Short
			Get
				Return CShort(Utilities.NotNull(Me("ExtractorMaxRollAngleDeviation")))
			End Get
			Set(value As Short)
				Me("ExtractorMaxRollAngleDeviation") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Large")> _
		Public Property EnrollTemplateSize() As NleTemplateSize
			Get
				Return CType(Utilities.NotNull(Me("EnrollTemplateSize")), NleTemplateSize)
			End Get
			Set(value As NleTemplateSize)
				Me("EnrollTemplateSize") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Large")> _
		Public Property IdentificationTemplateSize() As NleTemplateSize
			Get
				Return CType(Utilities.NotNull(Me("IdentificationTemplateSize")), NleTemplateSize)
			End Get
			Set(value As NleTemplateSize)
				Me("IdentificationTemplateSize") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property MatcherSpeed() As NMatchingSpeed
			Get
				Return CType(Utilities.NotNull(Me("MatcherSpeed")), NMatchingSpeed)
			End Get
			Set(value As NMatchingSpeed)
				Me("MatcherSpeed") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property MatcherThreshold() As Integer
			Get
				Return CInt(Utilities.NotNull(Me("MatcherThreshold")))
			End Get
			Set(value As Integer)
				Me("MatcherThreshold") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorFavorLargestFace() As Boolean
			Get
				Return CBool(Utilities.NotNull(Me("ExtractorFavorLargestFace")))
			End Get
			Set(value As Boolean)
				Me("ExtractorFavorLargestFace") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorUseLivenessCheck() As Boolean
			Get
				Return CBool(Utilities.NotNull(Me("ExtractorUseLivenessCheck")))
			End Get
			Set(value As Boolean)
				Me("ExtractorUseLivenessCheck") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorLivenessCheckThreshold() As Double
			Get
				Return CDbl(Utilities.NotNull(Me("ExtractorLivenessCheckThreshold")))
			End Get
			Set(value As Double)
				Me("ExtractorLivenessCheckThreshold") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("10")> _
		Public Property ExtractorLiveEnrollFrameCount() As Integer
			Get
				Return CInt(Utilities.NotNull(Me("ExtractorLiveEnrollFrameCount")))
			End Get
			Set(value As Integer)
				Me("ExtractorLiveEnrollFrameCount") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("15")> _
		Public Property ExtractorMaxYawAngle() As Short
			Get
				Return CShort(Utilities.NotNull(Me("ExtractorMaxYawAngle")))
			End Get
			Set(value As Short)
				Me("ExtractorMaxYawAngle") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
		Public Property ExtractorDetectAllFeaturesNonLive() As Boolean
			Get
				Return CBool(Utilities.NotNull(Me("ExtractorDetectAllFeaturesNonLive")))
			End Get
			Set(value As Boolean)
				Me("ExtractorDetectAllFeaturesNonLive") = value
			End Set
		End Property

		Private Sub SettingChangingEventHandler(sender As Object, e As SettingChangingEventArgs)
			' Add code to handle the SettingChangingEvent event here.
		End Sub

		Private Sub SettingsSavingEventHandler(sender As Object, e As CancelEventArgs)
			' Add code to handle the SettingsSaving event here.
		End Sub

		Default Public Overrides Property Item(propertyName As String) As Object
			Get
				If SampleSettingsProvider.IsMonoRuntime Then
					Dim loaded As Object = MyBase.Item(propertyName) ' Mono loads the stored values only in the base getter.
					Dim propertyValue As SettingsPropertyValue = PropertyValues(propertyName)
					If propertyValue.PropertyValue Is Nothing Then
						Throw New NullReferenceException()
					End If
				End If
				Return MyBase.Item(propertyName)
			End Get
			Set(value As Object)
				MyBase.Item(propertyName) = value
			End Set
		End Property

		Public Overrides ReadOnly Property Properties() As SettingsPropertyCollection
			Get
				If Not SampleSettingsProvider.IsMonoRuntime Then
					Return MyBase.Properties
				End If
				Dim provider As SampleSettingsProvider
				Dim propertyCollection As SettingsPropertyCollection = MyBase.Properties
				provider = Nothing
				If Providers(SampleSettingsProvider.ProviderName) Is Nothing Then
					provider = New SampleSettingsProvider()
					provider.Initialize(Nothing, Nothing)
					Providers.Add(provider)
				End If
				If provider IsNot Nothing Then
					For Each settingsProperty As SettingsProperty In propertyCollection
						settingsProperty.Provider = provider
					Next
				End If
				Return propertyCollection
			End Get
		End Property
	End Class
End Namespace
