' Oracle adapter over System.Data.OracleClient that stores and removes templates in the configured
' table and lists the connected user's tables and columns. Like the other adapters, each operation
' opens its own connection from the inherited connection properties, runs one command and closes
' or disposes it in Finally. Column identifiers are wrapped in double quotes in the INSERT and
' DELETE text, while the table name is inserted as given. GetConfigValue supplies fixed defaults
' for four configuration names. Successful enrolls and deletes raise DatabaseChanged with the
' affected IDs.
Imports System
Imports System.Data.OracleClient
Imports System.Collections.Generic
Imports System.Text
Imports System.Data

Public Class OracleDatabaseConnection
	Inherits DatabaseConnection
	''' <summary>
	''' Initializes a new instance of the <see cref="OracleDatabaseConnection"/> class.
	''' </summary>
	Public Sub New()
		MyBase.New("Oracle")
	End Sub

	''' <summary>
	''' "User" and "Password" return the same fixed string, and "Host" and "Database" return fixed
	''' values. Any other name falls through to the base class, which returns Nothing.
	''' </summary>
	Public Overrides Function GetConfigValue(configName As String) As String
		Select Case configName
			Case "User", "Password"
				Return "HR"
			Case "Host"
				Return "127.0.0.1"
			Case "Database"
				Return "XE"
		End Select
		Return MyBase.GetConfigValue(configName)
	End Function

	''' <summary>
	''' Checks that database connection works
	''' </summary>
	''' <returns>flag indicating if conection works</returns>
	Public Overrides Function CheckConnection() As Boolean
		Dim conn As OracleConnection = Nothing
		' Only OracleException yields False; other exceptions escape. Finally closes the
		' connection even after Return True.
		Try
			conn = New OracleConnection(GetConnectionString())
			conn.Open()
			Return True
		Catch oraEx As OracleException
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
		Dim conn As OracleConnection = Nothing
		Dim command As OracleCommand = Nothing
		Try
			conn = New OracleConnection(GetConnectionString())
			conn.Open()
			command = conn.CreateCommand()
			command.Connection = conn
			' Create the command
			Dim additionalColumns As New StringBuilder()
			Dim additionalValues As New StringBuilder()

			Dim i As Integer = 0
			For Each pair As KeyValuePair(Of String, String) In additionalFields
				' Each key is wrapped in double quotes, so Oracle matches it case-sensitively; a
				' key Name targets a column stored as "Name", not an unquoted NAME column.
				additionalColumns.AppendFormat(", ""{0}""", pair.Key)
				additionalValues.AppendFormat(", :additional{0}", i)
				i += 1
			Next pair

			Try
				' In the SQL, placeholders carry a colon prefix, while names in the Parameters
				' collection omit it. For fields A and B the text ends with , "A", "B") VALUES
				' (:dbid, :template, n, :additional0, :additional1), where n is a random integer
				' from 0 to 65534.
				command.CommandText = String.Format("INSERT INTO {0} (""{1}"", ""{2}"", ""{3}""{4}) VALUES (:dbid, :template, {5}{6})", Table, IdColumnName, TemplateColumnName, HashColumnName, additionalColumns, New Random().Next(65535), additionalValues)

				Dim idParam = command.Parameters.Add("dbid", OracleType.VarChar)
				idParam.Value = templateId

				' The template bytes are bound as a Blob parameter rather than embedded in the SQL
				' text.
				Dim templateParam = command.Parameters.Add("template", OracleType.Blob)
				templateParam.Value = packetTemplate

				i = 0
				For Each pair As KeyValuePair(Of String, String) In additionalFields
					' The value is bound without an explicit type, so the provider infers the type
					' from the String value.
					Dim parameter = New OracleParameter(String.Format("additional{0}", i), pair.Value)
					command.Parameters.Add(parameter)
					i += 1
				Next pair

				command.ExecuteNonQuery()

				FireDatabaseChanged(New String() {templateId})
			Catch ex As Exception
				' Inner failures are wrapped twice, and callers see the outer communication
				' message with this exception inside it.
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
		' Each ID opens its own connection. A failure stops the loop without raising the event for
		' IDs already removed, and an empty array still raises the event once.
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
		Dim conn As OracleConnection = Nothing
		Dim command As OracleCommand = Nothing
		Try

			conn = New OracleConnection(GetConnectionString())
			conn.Open()

			command = conn.CreateCommand()
			command.Connection = conn

			' Create the command
			Try
				' The ID column is quoted the same way as in EnrollTemplate, so both statements
				' match the same case-sensitive column.
				command.CommandText = String.Format("DELETE FROM {0} WHERE ""{1}"" = :dbid", Table, IdColumnName)

				Dim idParam = command.Parameters.Add("dbid", OracleType.VarChar)
				idParam.Value = templateId

				command.ExecuteNonQuery()
			Catch ex As Exception
				Throw New Exception("Error while deleting from database.", ex)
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
		Dim conn As OracleConnection = Nothing
		Dim command As OracleCommand = Nothing
		Dim reader As OracleDataReader = Nothing
		Try
			conn = New OracleConnection(GetConnectionString())
			conn.Open()

			' user_tab_columns covers only tables owned by the connected user, and the comparison
			' is exact, so the name must match the case Oracle stored, which is upper case for
			' unquoted names.
			Dim query As String = "SELECT column_name FROM user_tab_columns WHERE table_name=:tableName"
			command = New OracleCommand(query, conn)
			command.Parameters.AddWithValue("tableName", table)
			reader = command.ExecuteReader()
			Dim columns As New List(Of String)()
			While reader.Read()
				columns.Add(reader.GetString(0))
			End While
			Return columns.ToArray()
		Catch ex As Exception
			' Any exception is rewrapped with only its message; the original is not kept as an
			' inner exception.
			Throw New Exception(String.Format("Failed to populate table's column list:" & vbLf & "{0}", ex.Message))
		Finally
			If reader IsNot Nothing Then
				reader.Close()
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
		Dim conn As OracleConnection = Nothing
		Dim command As OracleCommand = Nothing
		Dim reader As OracleDataReader = Nothing
		Try
			conn = New OracleConnection(GetConnectionString())
			conn.Open()
			' tabs is Oracle's synonym for user_tables, so only tables owned by the connecting
			' user are listed.
			command = New OracleCommand("select table_name from tabs", conn)
			reader = command.ExecuteReader()
			Dim tables As New List(Of String)()
			While reader.Read()
				tables.Add(reader.GetString(0))
			End While
			Return tables.ToArray()
		Catch ex As Exception
			Throw New Exception(String.Format("Failed to populate tables list:" & vbLf & "{0}", ex.Message))
		Finally
			If reader IsNot Nothing Then
				reader.Close()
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
		' Builds an easy-connect data source of the form server/database; for example,
		' ServerAddress dbhost and DatabaseName SVC give Data Source=dbhost/SVC. Credentials are
		' always included.
		Return String.Format("Data Source={0}/{1};User Id={2};Password={3};", ServerAddress, DatabaseName, UserId, Password)
	End Function
End Class
