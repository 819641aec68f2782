' Stores and removes byte-array templates in a SQL Server table through System.Data.SqlClient, and
' lists the server's tables and columns for configuration. Each public operation builds a
' connection string from the inherited connection properties, opens its own connection, runs one
' command and releases it in Finally. No connection is held between calls. Enrolling and deleting
' use the inherited Table, IdColumnName, TemplateColumnName and HashColumnName, so these must be
' set first. Successful enrolls and deletes raise DatabaseChanged through the base class with the
' affected IDs.
Imports System
Imports System.Collections.Generic
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Text

''' <summary>
''' Class represents Microsoft SQL database connection and allows to enroll and delete templates
''' </summary>
Public Class MsSqlDatabaseConnection
	Inherits DatabaseConnection
	''' <summary>
	''' Initializes a new instance of the <see cref="MsSqlDatabaseConnection"/> class.
	''' </summary>
	Public Sub New()
		MyBase.New("MSSql")
	End Sub

	''' <summary>
	''' Checks that database connection works
	''' </summary>
	''' <returns>flag indicating if conection works</returns>
	Public Overrides Function CheckConnection() As Boolean
		Dim conn As SqlConnection = Nothing
		' Only SqlException becomes a False result; any other exception, such as one from a
		' malformed connection string, reaches the caller. The Finally block still closes the
		' connection after Return True.
		Try
			conn = New SqlConnection(GetConnectionString())
			conn.Open()
			Return True
		Catch sqlEx As SqlException
		Finally
			If conn IsNot Nothing Then
				conn.Close()
			End If
		End Try
		Return False
	End Function

	''' <summary>
	''' Enrolls template
	''' </summary>
	''' <param name="templateId">Template ID.</param>
	''' <param name="packetTemplate">Template stored in DB packet format</param>
	''' <param name="additionalFields">Additional fields to add with template (column name, value)</param>
	Public Overrides Sub EnrollTemplate(templateId As String, packetTemplate As Byte(), additionalFields As Dictionary(Of String, String))
		Dim conn As SqlConnection = Nothing
		Dim command As SqlCommand = Nothing
		Try
			conn = New SqlConnection(GetConnectionString())
			conn.Open()
			command = conn.CreateCommand()
			command.Connection = conn
			' Create the command
			Dim additionalColumns As New StringBuilder()
			Dim additionalValues As New StringBuilder()

			' The counter gives each additional field a matching placeholder; for fields Name and
			' Age this yields column text ", Name, Age" and value text ", @additional0,
			' @additional1".
			Dim i As Integer = 0
			For Each pair As KeyValuePair(Of String, String) In additionalFields
				additionalColumns.AppendFormat(", {0}", pair.Key)
				additionalValues.AppendFormat(", @additional{0}", i)
				i += 1
			Next pair

			Try
				' The hash column receives a random integer from 0 to 65534, written into the SQL
				' text rather than bound as a parameter.
				command.CommandText = String.Format("INSERT INTO {0} ({1}, {2}, {3}{4}) VALUES (@dbid, @template, {5}{6})", Table, IdColumnName, TemplateColumnName, HashColumnName, additionalColumns, New Random().Next(65535), additionalValues)

				Dim idParam = command.Parameters.Add("@dbid", SqlDbType.VarChar)
				idParam.Value = templateId

				Dim templateParam = command.Parameters.Add("@template", SqlDbType.VarBinary)
				templateParam.Value = packetTemplate

				' The second loop walks the same dictionary in the same order as the first, so
				' each @additionalN parameter lines up with the Nth extra column in the INSERT
				' text.
				i = 0
				For Each pair As KeyValuePair(Of String, String) In additionalFields
					command.Parameters.AddWithValue(String.Format("@additional{0}", i), pair.Value)
					i += 1
				Next pair

				command.ExecuteNonQuery()

				FireDatabaseChanged(New String() {templateId})
			Catch ex As Exception
				' A failure here is wrapped twice, once with this message and again by the outer
				' Catch, so callers receive the outer message with this exception as its inner
				' exception.
				Throw New Exception("Person could not be enrolled to database.", ex)
			End Try
		Catch ex As Exception
			Throw New Exception("Error communicating with database.", ex)
		Finally
			If command IsNot Nothing Then
				command.Dispose()
			End If
			If conn IsNot Nothing Then
				conn.Close()
			End If
		End Try
	End Sub

	''' <summary>
	''' Deletes template from database
	''' </summary>
	''' <param name="templateId">ID of template to delete from database.</param>
	Public Overrides Sub DeleteTemplate(templateId As String)
		DeleteTemplateInternal(templateId)
		' The event fires only if the delete finished without throwing.
		FireDatabaseChanged(New String() {templateId})
	End Sub

	''' <summary>
	''' Deletes templates from database
	''' </summary>
	''' <param name="templateIds">IDs of template to delete from database.</param>
	Public Overrides Sub DeleteTemplates(templateIds As String())
		' One connection is opened per ID. If any delete throws, the loop stops, rows already
		' deleted stay deleted, and no event is raised for them. An empty array runs no query but
		' still raises the event once.
		For Each id As String In templateIds
			DeleteTemplateInternal(id)
		Next id
		FireDatabaseChanged(templateIds)
	End Sub

	''' <summary>
	''' Deletes templates from database
	''' </summary>
	''' <param name="templateId">ID of template to delete from database.</param>
	Private Sub DeleteTemplateInternal(templateId As String)
		Dim conn As SqlConnection = Nothing
		Dim command As SqlCommand = Nothing
		Try

			conn = New SqlConnection(GetConnectionString())
			conn.Open()

			command = conn.CreateCommand()
			command.Connection = conn

			' Create the command
			Try
				' Only the ID value is bound; the table and column names are placed into the text
				' directly and must be valid identifiers on this server.
				command.CommandText = String.Format("DELETE FROM {0} WHERE {1} = @dbid", Table, IdColumnName)

				Dim idParam = command.Parameters.Add("dbid", SqlDbType.VarChar)
				idParam.Value = templateId

				command.ExecuteNonQuery()
			Catch ex As Exception
				Throw New Exception("Error while deleting from database", ex)
			End Try
		Catch ex As Exception
			Throw New Exception("Error communicating with database.", ex)
		Finally
			If command IsNot Nothing Then
				command.Dispose()
			End If
			If conn IsNot Nothing Then
				conn.Close()
			End If
		End Try
	End Sub

	''' <summary>
	''' Gets list of columns for specific table
	''' </summary>
	''' <param name="table">Database table name</param>
	''' <returns>List of columns</returns>
	Public Overrides Function GetColumns(table As String) As String()
		Dim conn As SqlConnection = Nothing
		Dim command As SqlCommand = Nothing
		Dim reader As SqlDataReader = Nothing
		Try
			conn = New SqlConnection(GetConnectionString())
			conn.Open()

			' When the server version string begins with "08", the older sysobjects and syscolumns
			' catalogs are queried; otherwise sys.tables and sys.columns are used.
			Dim sql08 = conn.ServerVersion.Substring(0, 2) = "08"
			' IIf evaluates both branches and returns Object, so both commands are constructed and
			' the chosen one is cast back to SqlCommand.
			command = DirectCast(IIf(Not sql08, New SqlCommand("select name from sys.columns where object_id = (SELECT object_id FROM sys.tables where name = @tableName)", conn), New SqlCommand("select name from syscolumns where id = (SELECT id FROM sysobjects WHERE xtype='U' AND type='U' AND name = @tableName)", conn)), SqlCommand)
			command.Parameters.AddWithValue("@tableName", table)
			reader = command.ExecuteReader()
			Dim columns As New List(Of String)()
			' A table name with no match returns no rows and therefore an empty array, not an
			' error.
			If reader IsNot Nothing Then
				While reader.Read()
					columns.Add(reader.GetString(0))
				End While
			End If
			Return columns.ToArray()
		Catch ex As SqlException
			' Only the message text is carried over; the SqlException is not attached as an inner
			' exception, and other exception types pass through unwrapped.
			Throw New Exception(String.Format("Failed to populate table's column list:" & vbLf & "{0}", ex.Message))
		Finally
			If reader IsNot Nothing Then
				reader.Dispose()
			End If
			If command IsNot Nothing Then
				command.Dispose()
			End If
			If conn IsNot Nothing Then
				conn.Dispose()
			End If
		End Try
	End Function

	''' <summary>
	''' Gets list of tables.
	''' </summary>
	''' <returns>List of tables.</returns>
	Public Overrides Function GetTables() As String()
		Dim conn As SqlConnection = Nothing
		Dim command As SqlCommand = Nothing
		Dim reader As SqlDataReader = Nothing
		Try
			conn = New SqlConnection(GetConnectionString())
			conn.Open()

			Dim sql08 = conn.ServerVersion.Substring(0, 2) = "08"
			command = DirectCast(IIf(Not sql08, New SqlCommand("SELECT name FROM sys.tables", conn), New SqlCommand("SELECT name FROM sysobjects WHERE xtype='U' AND type='U'", conn)), SqlCommand)
			reader = command.ExecuteReader()
			Dim tables As New List(Of String)()
			If reader IsNot Nothing Then
				While reader.Read()
					tables.Add(reader.GetString(0))
				End While
			End If
			Return tables.ToArray()
		Catch ex As SqlException
			Throw New Exception(String.Format("Failed to populate tables list:" & vbLf & "{0}", ex.Message))
		Finally
			If reader IsNot Nothing Then
				reader.Dispose()
			End If
			If command IsNot Nothing Then
				command.Dispose()
			End If
			If conn IsNot Nothing Then
				conn.Dispose()
			End If
		End Try
	End Function

	Private Function GetConnectionString() As String
		' In Visual Basic, = treats Nothing as an empty string, so credentials that were never set
		' also select Windows integrated authentication.
		If UserId = String.Empty AndAlso Password = String.Empty Then
			Return String.Format("Server={0};Database={1};Trusted_Connection=True;", ServerAddress, DatabaseName)
		End If
		' A non-empty UserId or Password switches to SQL Server authentication, and both values
		' are sent even if one is empty.
		Return String.Format("Data Source={0};Initial Catalog={1};User Id={2};Password={3};", ServerAddress, DatabaseName, UserId, Password)
	End Function
End Class
