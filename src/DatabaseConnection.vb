Imports System

''' <summary>
''' Base class for database connection. Extend this class to add additional database adapters and override the desired methods to support enrolling templates etc.
''' </summary>
Public MustInherit Class DatabaseConnection
	Implements ICloneable
	''' <summary>
	''' Event data for DatabaseChanged. Ids holds the array given to the constructor itself, not
	''' a copy, so handlers see the caller's array.
	''' </summary>
	Public Class DatabaseChangedArgs
		Inherits EventArgs
		Private _ids() As String
		Public Property Ids() As String()
			Get
				Return _ids
			End Get
			Set(value As String())
				_ids = value
			End Set
		End Property
		Public Sub New(ids As String())
			_ids = ids
		End Sub
	End Class

	Private ReadOnly _name As String

	''' <summary>
	''' Gets name of database connection
	''' </summary>
	Public ReadOnly Property Name() As String
		Get
			Return _name
		End Get
	End Property

	''' <summary>
	''' Gets or sets server address
	''' </summary>
	Public Property ServerAddress() As String

	''' <summary>
	''' Gets or sets database name
	''' </summary>
	Public Property DatabaseName() As String

	''' <summary>
	''' Gets or sets database username
	''' </summary>
	Public Property UserId() As String

	''' <summary>
	''' Gets or sets database password
	''' </summary>
	Public Property Password() As String

	''' <summary>
	''' Gets or sets used database table
	''' </summary>
	Public Property Table() As String

	''' <summary>
	''' Gets or sets unique ID column name
	''' </summary>
	Public Property IdColumnName() As String

	''' <summary>
	''' Gets or sets template column name
	''' </summary>
	Public Property TemplateColumnName() As String

	''' <summary>
	''' Gets or sets hash column name
	''' </summary>
	Public Property HashColumnName() As String

	Public Event DatabaseChanged As EventHandler(Of DatabaseChangedArgs)

	''' <summary>
	''' Initializes a new instance of the <see cref="DatabaseConnection"/> class.
	''' </summary>
	''' <param name="name">Connection name.</param>
	Protected Sub New(name As String)
		Me._name = name
	End Sub

	''' <summary>
	''' Checks that database connection works.
	''' </summary>
	''' <returns>Flag indicating if database connection works.</returns>
	Public MustOverride Function CheckConnection() As Boolean

	''' <summary>
	''' Enrolls template.
	''' </summary>
	''' <param name="templateId">Template ID.</param>
	''' <param name="packetTemplate">Template.</param>
	''' <param name="additionalFields">Additional fields to add with template (column name, value)</param>
	Public MustOverride Sub EnrollTemplate(templateId As String, packetTemplate As Byte(), additionalFields As Dictionary(Of String, String))

	''' <summary>
	''' Delete template
	''' </summary>
	''' <param name="templateId">ID of template to delete from database</param>
	Public MustOverride Sub DeleteTemplate(templateId As String)

	''' <summary>
	''' Delete template
	''' </summary>
	''' <param name="templateIds">ID of template to delete from database</param>
	Public Overridable Sub DeleteTemplates(templateIds As String())
		' Calls the overridable single delete for each ID in order. A null array throws, and
		' an exception stops the loop after earlier IDs are already deleted.
		For Each id As String In templateIds
			DeleteTemplate(id)
		Next id
	End Sub

	''' <summary>
	''' Returns a default for a named connection setting. The base class has no defaults and
	''' returns Nothing for every name, and subclasses fall back to it for names they don't
	''' handle.
	''' </summary>
	Public Overridable Function GetConfigValue(configName As String) As String
		Return Nothing
	End Function

	''' <summary>
	''' Gets list of tables.
	''' </summary>
	''' <returns>List of tables.</returns>
	Public MustOverride Function GetTables() As String()

	''' <summary>
	''' Gets list of columns for specific table
	''' </summary>
	''' <param name="table">Database table name</param>
	''' <returns>List of columns</returns>
	Public MustOverride Function GetColumns(table As String) As String()

	''' <summary>
	''' The subclasses call this only after the database change has succeeded, passing the IDs
	''' it affected.
	''' </summary>
	Protected Sub FireDatabaseChanged(ids As String())
		RaiseEvent DatabaseChanged(Me, New DatabaseChangedArgs(ids))
	End Sub

	''' <summary>
	''' This is a shallow copy, so the settings and the current DatabaseChanged handlers are
	''' shared with the original. A handler added later to either object does not reach the
	''' other.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Return Me.MemberwiseClone()
	End Function
End Class
