' Holds the user-scoped fingerprint extractor and matcher settings as typed properties over
' ApplicationSettingsBase, shared through one synchronized instance reached via Default. Each
' typed getter and setter goes through the Item indexer by the setting's own name. On the Mono
' runtime, the overridden Properties attaches SampleSettingsProvider to every setting the first
' time it is read. On Mono, the overridden Item also forces the stored values to load and refuses
' to return a setting whose value is still null.
Imports System.ComponentModel
Imports System.Configuration
Imports Neurotec.Biometrics

Namespace Fingers

	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")> _
	Friend NotInheritable Class Settings
		Inherits Global.System.Configuration.ApplicationSettingsBase

		''' <summary>
		''' Synchronized wraps the new instance so that callers on several threads can share it. It
		''' is created once, when the type is first used, and every caller of Default receives this
		''' same wrapper.
		''' </summary>
		Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings), Settings)

		Public Shared ReadOnly Property [Default]() As Settings
			Get
				Return defaultInstance
			End Get
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorMode() As UInteger
			Get
				' The indexer returns Object, so each getter unboxes with CType after passing the
				' value through Utilities.NotNull. The key string must equal the property name,
				' because ApplicationSettingsBase looks up the setting by that name; the same
				' pattern repeats in every property below.
				Return CType(Utilities.NotNull(Me("ExtractorMode")), UInteger)
			End Get
			Set(ByVal value As UInteger)
				Me("ExtractorMode") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorTemplateSize() As NfeTemplateSize
			Get
				Return CType(Utilities.NotNull(Me("ExtractorTemplateSize")), NfeTemplateSize)
			End Get
			Set(ByVal value As NfeTemplateSize)
				Me("ExtractorTemplateSize") = value
			End Set
		End Property

		''' <summary>
		''' When no stored value exists, the default string is converted to the NfeReturnedImage
		''' member named Binarized. This and duplicate checking are the only settings here that
		''' declare a default.
		''' </summary>
		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Binarized")> _
		Public Property ExtractorReturnedImage() As NfeReturnedImage
			Get
				Return CType(Utilities.NotNull(Me("ExtractorReturnedImage")), NfeReturnedImage)
			End Get
			Set(ByVal value As NfeReturnedImage)
				Me("ExtractorReturnedImage") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property MatcherMaximalRotation() As Byte
			Get
				Return CType(Utilities.NotNull(Me("MatcherMaximalRotation")), Byte)
			End Get
			Set(ByVal value As Byte)
				Me("MatcherMaximalRotation") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorUseQuality() As Boolean
			Get
				Return CType(Utilities.NotNull(Me("ExtractorUseQuality")), Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me("ExtractorUseQuality") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorQualityThreshold() As Byte
			Get
				Return CType(Utilities.NotNull(Me("ExtractorQualityThreshold")), Byte)
			End Get
			Set(ByVal value As Byte)
				Me("ExtractorQualityThreshold") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorMinimalMinutiaeCount() As Integer
			Get
				Return CType(Utilities.NotNull(Me("ExtractorMinimalMinutiaeCount")), Integer)
			End Get
			Set(ByVal value As Integer)
				Me("ExtractorMinimalMinutiaeCount") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property MatcherMode() As UInteger
			Get
				Return CType(Utilities.NotNull(Me("MatcherMode")), UInteger)
			End Get
			Set(ByVal value As UInteger)
				Me("MatcherMode") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property MatcherMinimalMatchedFingerCount() As Integer
			Get
				Return CType(Utilities.NotNull(Me("MatcherMinimalMatchedFingerCount")), Integer)
			End Get
			Set(ByVal value As Integer)
				Me("MatcherMinimalMatchedFingerCount") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property MatcherMinimalMatchedFingerThreshold() As Integer
			Get
				Return CType(Utilities.NotNull(Me("MatcherMinimalMatchedFingerThreshold")), Integer)
			End Get
			Set(ByVal value As Integer)
				Me("MatcherMinimalMatchedFingerThreshold") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property MatcherSpeed() As NMatchingSpeed
			Get
				Return CType(Utilities.NotNull(Me("MatcherSpeed")), NMatchingSpeed)
			End Get
			Set(ByVal value As NMatchingSpeed)
				Me("MatcherSpeed") = value
			End Set
		End Property

		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
		Public Property ExtractorRidgeCounts() As NFRidgeCountsType
			Get
				Return CType(Utilities.NotNull(Me("ExtractorRidgeCounts")), NFRidgeCountsType)
			End Get
			Set(ByVal value As NFRidgeCountsType)
				Me("ExtractorRidgeCounts") = value
			End Set
		End Property

		''' <summary>
		''' The default string "True" is converted to Boolean, so duplicate checking is on until the
		''' user turns it off.
		''' </summary>
		<Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
		Public Property CheckForDuplicatedFingerprintsDuringEnrollment() As Boolean
			Get
				Return CType(Utilities.NotNull(Me("CheckForDuplicatedFingerprintsDuringEnrollment")), Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me("CheckForDuplicatedFingerprintsDuringEnrollment") = value
			End Set
		End Property

		Public Sub New()
		End Sub
		Private Sub SettingChangingEventHandler(ByVal sender As Object, ByVal e As SettingChangingEventArgs)
		End Sub
		Private Sub SettingsSavingEventHandler(ByVal sender As Object, ByVal e As CancelEventArgs)
		End Sub

		''' <summary>
		''' On runtimes other than Mono this simply forwards to the base indexer in both directions.
		''' </summary>
		Public Overrides Property Item(ByVal propertyName As String) As Object
			Get
				If SampleSettingsProvider.IsMonoRuntime Then
					Dim loaded As Object = MyBase.Item(propertyName) ' Mono loads the stored values only in the base getter.
					' This runs after the base getter above has loaded the values, so
					' PropertyValues now holds the entry for this name.
					Dim value As SettingsPropertyValue = Me.PropertyValues(propertyName)
					' A setting that is still null on Mono raises NullReferenceException here,
					' instead of handing Nothing on to the typed getter's CType.
					If value.PropertyValue Is Nothing Then
						Throw New NullReferenceException()
					End If
				End If
				' The base getter is called again to produce the returned value, on Mono as well
				' as on other runtimes.
				Return MyBase.Item(propertyName)
			End Get
			Set(ByVal value As Object)
				MyBase.Item(propertyName) = value
			End Set
		End Property

		''' <summary>
		''' Each setting's storage is redirected to SampleSettingsProvider, but only on Mono.
		''' </summary>
		Public Overrides ReadOnly Property Properties() As SettingsPropertyCollection
			Get
				' On other runtimes the collection is returned unchanged, so settings keep the
				' provider the base class assigns.
				If Not SampleSettingsProvider.IsMonoRuntime Then
					Return MyBase.Properties
				End If
				Dim settingProperties As SettingsPropertyCollection = MyBase.Properties

				Dim provider As SampleSettingsProvider = Nothing
				' A provider is created and registered only when none is found under
				' SampleSettingsProvider.ProviderName. Once registered, later calls leave provider
				' as Nothing and skip the reassignment loop.
				If Me.Providers(SampleSettingsProvider.ProviderName) Is Nothing Then
					provider = New SampleSettingsProvider()
					provider.Initialize(Nothing, Nothing)
					Me.Providers.Add(provider)
				End If

				' Every setting in the collection gets the newly registered provider, so loads and
				' saves for all of them go through it.
				If provider IsNot Nothing Then
					For Each settingProperty As SettingsProperty In settingProperties
						settingProperty.Provider = provider
					Next
				End If
				Return settingProperties
			End Get
		End Property
	End Class
End Namespace
