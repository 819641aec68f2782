Imports System.Collections.Specialized
Imports System.Configuration
Imports System.IO

''' <summary>
''' Keeps the user-scoped settings in one XML file per user. The Settings classes register it
''' on Mono only. Each Settings class is a group of the file, named after the class. The folder
''' lies below LocalApplicationData (on Mono $XDG_DATA_HOME, else ~/.local/share), laid out by
''' Location, and is looked up on every load and save.
''' </summary>
Public Class SampleSettingsProvider
	Inherits SettingsProvider

	Public Shared ReadOnly IsMonoRuntime As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
	Public Shared ReadOnly ProviderName As String = GetType(SampleSettingsProvider).Name

	Private Const Location As UserConfigLocationOption = UserConfigLocationOption.Company_Product
	Private Const FileName As String = "user.config"

	Private _applicationName As String = GetType(SampleSettingsProvider).Assembly.GetName().Name

	Public Sub New()
	End Sub

	Public Overrides Sub Initialize(ByVal name As String, ByVal config As NameValueCollection)
		MyBase.Initialize(If(name, ProviderName), config)
	End Sub

	''' <summary>
	''' The product folder name.
	''' </summary>
	Public Overrides Property ApplicationName() As String
		Get
			Return _applicationName
		End Get
		Set(ByVal value As String)
			_applicationName = value
		End Set
	End Property

	''' <summary>
	''' The program's folder for user data: the company folder (the first part of the namespace)
	''' when Location asks for it, then the product folder. The local database lies there too.
	''' </summary>
	Friend Shared Function GetUserFolder(ByVal applicationName As String) As String
		Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
		If (Location And UserConfigLocationOption.Company_Product) = UserConfigLocationOption.Company_Product Then
			folder = Path.Combine(folder, GetType(SampleSettingsProvider).Namespace.Split("."c)(0))
		End If
		Return Path.Combine(folder, applicationName)
	End Function

	Private ReadOnly Property SettingsFile() As String
		Get
			Return Path.Combine(GetUserFolder(ApplicationName), FileName)
		End Get
	End Property

	Private Function LoadDocument() As XDocument
		If File.Exists(SettingsFile) Then Return XDocument.Load(SettingsFile)
		Return New XDocument(New XElement("settings"))
	End Function

	Private Shared Function GetGroup(ByVal document As XDocument, ByVal context As SettingsContext) As XElement
		Dim name As String = CStr(context("GroupName"))
		Dim group As XElement = document.Root.Elements("group").FirstOrDefault(Function(g) g.@name = name)
		If group Is Nothing Then
			group = New XElement("group", New XAttribute("name", name))
			document.Root.Add(group)
		End If
		Return group
	End Function

	''' <summary>
	''' A stored value is handed over serialized, so it is read back through the property's
	''' SerializeAs and type. A value type without a stored value or a default gets Nothing, which
	''' the Settings classes turn into an exception, so that loaders keep their own value.
	''' </summary>
	Public Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyCollection) As SettingsPropertyValueCollection
		Dim group As XElement = GetGroup(LoadDocument(), context)
		Dim values As New SettingsPropertyValueCollection()
		For Each prop As SettingsProperty In collection
			Dim value As New SettingsPropertyValue(prop)
			Dim stored As XElement = group.Elements("setting").FirstOrDefault(Function(s) s.@name = prop.Name)
			If stored IsNot Nothing Then
				value.SerializedValue = If(prop.SerializeAs = SettingsSerializeAs.Binary, CObj(Convert.FromBase64String(stored.Value)), stored.Value)
			ElseIf prop.PropertyType.IsValueType AndAlso String.IsNullOrEmpty(TryCast(prop.DefaultValue, String)) Then
				value.PropertyValue = Nothing
			End If
			value.IsDirty = False
			values.Add(value)
		Next
		Return values
	End Function

	Public Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyValueCollection)
		Dim document As XDocument = LoadDocument()
		Dim group As XElement = GetGroup(document, context)
		For Each value As SettingsPropertyValue In collection
			' Values left at their default and values without one are not written.
			Dim serialized As Object = If(value.PropertyValue Is Nothing, Nothing, value.SerializedValue)
			If serialized Is Nothing Then Continue For
			Dim text As String = If(TypeOf serialized Is Byte(), Convert.ToBase64String(CType(serialized, Byte())), CStr(serialized))
			Dim name As String = value.Name
			group.Elements("setting").Where(Function(s) s.@name = name).Remove()
			group.Add(New XElement("setting", New XAttribute("name", name), text))
			value.IsDirty = False
		Next
		Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile))
		document.Save(SettingsFile)
	End Sub
End Class
