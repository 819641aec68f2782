Imports System
Imports System.Collections.Generic
Imports System.Text
Imports MySql.Data.MySqlClient

''' <summary>
''' Class represents mySQL database connection and allows to enroll and delete templates
''' </summary>
Public Class MySqlDatabaseConnection
	Inherits DatabaseConnection
	''' <summary>
	''' Initializes a new instance of the <see cref="MySqlDatabaseConnection"/> class.
	''' </summary>
	Public Sub New()
		MyBase.New("MySql")
	End Sub

	''' <summary>
	''' Checks that database connection works
	''' </summary>
	''' <returns>flag indicating if conection works</returns>
	Public Overrides Function CheckConnection() As Boolean
		' Only a MySqlException counts as "not working", and other exception types propagate.
		' Finally closes the connection before either result is returned.
		Dim conn As MySqlConnection = Nothing
		Try
			conn = New MySqlConnection(GetConnectionString())
			conn.Open()
			Return True
		Catch myEx As MySqlException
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
		Dim conn As MySqlConnection = Nothing
		Dim command As MySqlCommand = Nothing
		Try
			conn = New MySqlConnection(GetConnectionString())
			conn.Open()
			command = conn.CreateCommand()
			command.Connection = conn

			' Create the command
			Dim additionalColumns As New StringBuilder()
			Dim additionalValues As New StringBuilder()

			' Columns and placeholders are built with the same counter, so the Nth key maps to
			' ?additionalN. For example, keys Name and Age give ", Name, Age" and ",
			' ?additional0, ?additional1". An empty dictionary adds nothing, and Nothing
			' throws and is wrapped as a communication error.
			Dim i As Integer = 0
			For Each pair As KeyValuePair(Of String, String) In additionalFields
				additionalColumns.AppendFormat(", {0}", pair.Key)
				additionalValues.AppendFormat(", ?additional{0}", i)
				i += 1
			Next pair

			Try
				' The hash column gets a literal random number from 0 to 65534, not a
				' parameter. Example: "INSERT INTO T (Id, Tpl, Hash, Name) VALUES (?dbid,
				' ?template, 4711, ?additional0)".
				command.CommandText = String.Format("INSERT INTO {0} ({1}, {2}, {3}{4}) VALUES (?dbid, ?template, {5}{6})", Table, IdColumnName, TemplateColumnName, HashColumnName, additionalColumns, New Random().Next(65535), additionalValues)

				Dim idParam = command.Parameters.Add("?dbid", MySqlDbType.String)
				idParam.Value = templateId

				Dim templateParam = command.Parameters.Add("?template", MySqlDbType.LongBlob)
				templateParam.Value = packetTemplate

				' The same dictionary is enumerated again without changes, so the order and
				' the numbering match the first loop.
				i = 0
				For Each pair As KeyValuePair(Of String, String) In additionalFields
					command.Parameters.AddWithValue(String.Format("?additional{0}", i), pair.Value)
					i += 1
				Next pair

				command.ExecuteNonQuery()

				' This is raised only after the insert succeeds. An exception from a handler
				' is reported as an enrollment failure.
				FireDatabaseChanged(New String() {templateId})
			Catch ex As Exception
				' An insert error is wrapped twice, inside the outer "Error communicating"
				' exception, while a failure to open is wrapped once.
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
		FireDatabaseChanged(New String() {templateId})
	End Sub

	''' <summary>
	''' Deletes templates from database
	''' </summary>
	''' <param name="templateIds">IDs of template to delete from database.</param>
	Public Overrides Sub DeleteTemplates(templateIds As String())
		' Each ID opens its own connection. The event fires once with the whole array, and not
		' at all if any delete throws, even for IDs already removed.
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
		Dim conn As MySqlConnection = Nothing
		Dim command As MySqlCommand = Nothing
		Try

			conn = New MySqlConnection(GetConnectionString())
			conn.Open()

			command = conn.CreateCommand()
			command.Connection = conn

			' Create the command
			Try
				command.CommandText = String.Format("DELETE FROM {0} WHERE {1} = ?dbid", Table, IdColumnName)

				Dim idParam As MySqlParameter = command.Parameters.Add("?dbid", MySqlDbType.String)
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
	''' Gets list of tables.
	''' </summary>
	''' <returns>List of tables.</returns>
	Public Overrides Function GetTables() As String()
		Dim conn As MySqlConnection = Nothing
		Dim command As MySqlCommand = Nothing
		Dim reader As MySqlDataReader = Nothing
		Dim tables As New List(Of String)()

		Try
			conn = New MySqlConnection(GetConnectionString())
			conn.Open()
			command = conn.CreateCommand()

			' Create the command
			command.CommandText = "SHOW TABLES"
			reader = command.ExecuteReader()

			While reader.Read()
				tables.Add(reader.GetString(0))
			End While
		Catch myEx As MySqlException
			' Returns Nothing rather than an empty array when the server reports an error.
			' Finally still closes everything first.
			Return Nothing
		Finally
			If reader IsNot Nothing Then
				reader.Close()
			End If
			If command IsNot Nothing Then
				command.Dispose()
			End If
			If conn IsNot Nothing Then
				conn.Close()
			End If
		End Try
		Return tables.ToArray()
	End Function

	''' <summary>
	''' Gets list of columns for specific table
	''' </summary>
	''' <param name="table">Database table name</param>
	''' <returns>List of columns</returns>
	Public Overrides Function GetColumns(table As String) As String()
		Dim conn As MySqlConnection = Nothing
		Dim command As MySqlCommand = Nothing
		Dim reader As MySqlDataReader = Nothing
		Dim columns As New List(Of String)()

		Try
			conn = New MySqlConnection(GetConnectionString())
			conn.Open()
			command = conn.CreateCommand()

			' Create the command
			command.CommandText = String.Format("SHOW COLUMNS FROM {0}", table)
			reader = command.ExecuteReader()

			While reader.Read()
				columns.Add(reader.GetString(0))
			End While
		Catch myEx As MySqlException
			Return Nothing
		Finally
			If reader IsNot Nothing Then
				reader.Close()
			End If
			If command IsNot Nothing Then
				command.Dispose()
			End If
			If conn IsNot Nothing Then
				conn.Close()
			End If
		End Try
		Return columns.ToArray()
	End Function

	Private Function GetConnectionString() As String
		' pooling=false makes every Close end the physical connection, so each method call
		' opens a new one.
		Return String.Format("server={0}; user id={1}; password={2}; database={3}; pooling=false", ServerAddress, UserId, Password, DatabaseName)
	End Function
End Class
