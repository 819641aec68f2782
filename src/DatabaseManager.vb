' Stores biometric templates and extra fields in SQLite, PostgreSQL or ODBC data sources by
' overriding DatabaseConnection, and keeps a separate local template list in an XML file. Each
' database operation opens its own connection, runs one statement and closes it. Enrolling inserts
' the id, the template bytes, a random hash number and any extra columns, then raises
' FireDatabaseChanged. Deleting removes one id per connection and raises the change event once,
' after the last delete. The SQLite class creates its table before every operation, while the
' local Database rewrites its whole XML file on every Add.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Text
Imports System.IO
Imports System.Data
Imports System.Xml.Serialization
Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Client
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports Npgsql
Imports NpgsqlTypes
Imports System.Data.SQLite
Imports System.Windows.Forms
Imports Neurotec.Licensing

''' <summary>
''' Keeps the database in a file whose path depends on the operating system and on the server type
''' given at construction; host, user and password are always empty for it.
''' </summary>
Public Class SQLiteDatabaseConnection
	Inherits DatabaseConnection

	''' <summary>
	''' Names the per-server-type subfolder in the database path and appears in the display name.
	''' </summary>
	Private _type As ServerType

	Public Sub New()
		Me.New(ServerType.NServer)
	End Sub

	Public Sub New(ByVal type As ServerType)
		' With the default type the display name is "SQLite - NServer".
		MyBase.New(String.Format("SQLite - {0}", type))
		_type = type
	End Sub

	''' <summary>
	''' For "Database" on Windows the result is &lt;appLocation&gt;\Server\&lt;type&gt;\database.db,
	''' for example ...\Server\NServer\database.db. On Unix and Mac it starts from the parent of the
	''' application folder's parent and uses Linux_x86 or MacOSX_universal in place of Server.
	''' </summary>
	Public Overrides Function GetConfigValue(ByVal configName As String) As String
		Select Case configName
			Case "Host", "User", "Password" : Return String.Empty
			Case "Database"
				Dim location As String = Utilities.GetCurrentApplicationLocation()
				If Environment.OSVersion.Platform <> PlatformID.MacOSX AndAlso Environment.OSVersion.Platform <> PlatformID.Unix Then Return Path.Combine(location, String.Format("Server{2}{0}{2}{1}", _type, "database.db", Path.DirectorySeparatorChar))
				location = Directory.GetParent(location).Parent.FullName
				If Environment.OSVersion.Platform = PlatformID.Unix Then Return Path.Combine(location, String.Format("Linux_x86{2}{0}{2}{1}", _type, "database.db", Path.DirectorySeparatorChar))
				Return Path.Combine(location, String.Format("MacOSX_universal{2}{0}{2}{1}", _type, "database.db", Path.DirectorySeparatorChar))
			' Any other setting name is answered by the base class.
			Case Else : Return MyBase.GetConfigValue(configName)
		End Select
	End Function

	''' <summary>
	''' Success means the file opened and the table check ran. Because the connection string sets
	''' FailIfMissing, a missing file makes Open throw, and any exception gives False.
	''' </summary>
	Public Overrides Function CheckConnection() As Boolean
		Dim connection As SQLiteConnection = Nothing
		Try
			connection = New SQLiteConnection(GetConnectionString())
			connection.Open()
			CheckCreateDatabase(connection)
			Return True
		Catch
			Return False
		Finally
			If connection IsNot Nothing Then connection.Dispose()
		End Try
	End Function

	''' <summary>
	''' The extra fields become extra columns of the same INSERT, so every key must name a column
	''' that exists in the table.
	''' </summary>
	Public Overrides Sub EnrollTemplate(ByVal templateId As String, ByVal packetTemplate() As Byte, ByVal additionalFields As Dictionary(Of String, String))
		Dim connection As SQLiteConnection = Nothing
		Dim command As SQLiteCommand = Nothing

		Try
			connection = New SQLiteConnection(GetConnectionString())
			connection.Open()
			CheckCreateDatabase(connection)

			command = connection.CreateCommand()
			command.Connection = connection

			Dim columns As New StringBuilder()
			Dim values As New StringBuilder()
			Dim i As Integer = 0
			' Nothing is accepted here; the insert then writes only the id, template and hash
			' columns.
			If additionalFields IsNot Nothing Then
				For Each additionalField As KeyValuePair(Of String, String) In additionalFields
					' Columns are double-quoted and values get numbered placeholders @additional0,
					' @additional1 and so on. The second loop below walks the same dictionary in
					' the same order, so placeholder N receives the value of the Nth key.
					columns.AppendFormat(", {0}", QuoteColumnName(additionalField.Key))
					values.AppendFormat(", @additional{0}", i)
					i += 1
				Next
			End If
			Try
				' With one extra field "Name" the text becomes, for example, INSERT INTO T (Id,
				' Tpl, Hash, "Name") VALUES (@dbid, @template, 4711, @additional0). The hash is a
				' literal from Random.Next(65535), which ranges from 0 to 65534.
				command.CommandText = String.Format("INSERT INTO {0} ({1}, {2}, {3}{4}) VALUES (@dbid, @template, {5}{6})", Table, IdColumnName, TemplateColumnName, HashColumnName, columns, New Random().Next(65535), values)
				command.Parameters.AddWithValue("@dbid", templateId)
				command.Parameters.AddWithValue("@template", packetTemplate)
				i = 0
				If additionalFields IsNot Nothing Then
					For Each additionalField As KeyValuePair(Of String, String) In additionalFields
						command.Parameters.AddWithValue(String.Format("@additional{0}", i), additionalField.Value)
						i += 1
					Next
				End If
				command.ExecuteNonQuery()
				' Raised only after the insert succeeds.
				Me.FireDatabaseChanged(New String() { templateId })
			Catch e As Exception
				Throw New Exception("Person could not be enrolled to database.", e)
			End Try
		Catch e As Exception
			Throw New Exception("Error communicating with database.", e)
		Finally
			If command IsNot Nothing Then command.Dispose()
			If connection IsNot Nothing Then connection.Close()
		End Try
	End Sub

	Public Overrides Sub DeleteTemplate(ByVal templateId As String)
		DeleteTemplateInternal(templateId)
		Me.FireDatabaseChanged(New String() { templateId })
	End Sub

	''' <summary>
	''' Each id is deleted on its own connection. If one delete throws, the earlier ones stay
	''' deleted and no change event is raised; a Nothing array throws at once.
	''' </summary>
	Public Overrides Sub DeleteTemplates(ByVal templateIds() As String)
		For Each templateId As String In templateIds
			DeleteTemplateInternal(templateId)
		Next
		Me.FireDatabaseChanged(templateIds)
	End Sub

	Private Sub DeleteTemplateInternal(ByVal templateId As String)
		Dim connection As SQLiteConnection = Nothing
		Dim command As SQLiteCommand = Nothing

		Try
			connection = New SQLiteConnection(GetConnectionString())
			connection.Open()
			CheckCreateDatabase(connection)

			command = connection.CreateCommand()
			command.Connection = connection

			Try
				' An id with no row deletes nothing and raises no error.
				command.CommandText = String.Format("DELETE FROM {0} WHERE {1} = @dbid", Table, IdColumnName)
				command.Parameters.AddWithValue("dbid", templateId)
				command.ExecuteNonQuery()
			Catch ex As Exception
				Throw New Exception("Error while deleting from database.", ex)
			End Try
		Catch ex As Exception
			Throw New Exception("Error communicating with database.", ex)
		Finally
			If command IsNot Nothing Then command.Dispose()
			If connection IsNot Nothing Then connection.Close()
		End Try
	End Sub

	''' <summary>
	''' Lists names of every entry of type 'table' in sqlite_master. The table check runs first, so
	''' usertbl is always present when the file opens. Only SQLite errors are rewrapped, and only
	''' their message is kept.
	''' </summary>
	Public Overrides Function GetTables() As String()
		Dim connection As SQLiteConnection = Nothing
		Dim command As SQLiteCommand = Nothing
		Dim reader As SQLiteDataReader = Nothing

		Try
			connection = New SQLiteConnection(GetConnectionString())
			connection.Open()
			CheckCreateDatabase(connection)

			command = New SQLiteCommand("SELECT name FROM SQLITE_MASTER where type='table'", connection)
			reader = command.ExecuteReader()
			Dim list As New List(Of String)()
			While reader.Read()
				list.Add(reader.GetString(0))
			End While
			Return list.ToArray()
		Catch ex As SQLiteException
			Throw New Exception(String.Format("Failed to populate table list:" & vbLf & "{0}", ex.Message))
		Finally
			If reader IsNot Nothing Then reader.Dispose()
			If command IsNot Nothing Then command.Dispose()
			If connection IsNot Nothing Then connection.Dispose()
		End Try
	End Function

	Public Overrides Function GetColumns(ByVal table As String) As String()
		Dim connection As SQLiteConnection = Nothing

		Try
			connection = New SQLiteConnection(GetConnectionString())
			connection.Open()
			CheckCreateDatabase(connection)

			Dim columns As New List(Of String)()
			' The third restriction slot is the table name, so only that table's columns come
			' back.
			Dim schema As DataTable = connection.GetSchema("Columns", New String(2) {Nothing, Nothing, table})
			For Each rowData As DataRow In schema.Rows
				columns.Add(CStr(rowData("column_name")))
			Next
			Return columns.ToArray()
		Catch ex As SQLiteException
			Throw New Exception(String.Format("Failed to populate table's column list:" & vbLf & "{0}", ex.Message), ex)
		Finally
			If connection IsNot Nothing Then connection.Dispose()
		End Try
	End Function

	Private Function GetConnectionString() As String
		' FailIfMissing=True and New=False mean a missing file is never created here; the open
		' fails instead.
		Return String.Format("Data Source={0};UseUTF16Encoding=False;Synchronous=Normal;Version=3;New=False;FailIfMissing=True", DatabaseName)
	End Function

	''' <summary>
	''' Doubles embedded quotes, so my"col becomes "my""col".
	''' </summary>
	Private Shared Function QuoteColumnName(ByVal name As String) As String
		Return """" & name.Replace("""", """""") & """"
	End Function

	''' <summary>
	''' Creates usertbl with template, dbid, hash_name and an integer primary key id if it is
	''' absent. Errors are swallowed, so a database where creation fails still lets the caller's own
	''' statement run and report its own error.
	''' </summary>
	Private Shared Sub CheckCreateDatabase(ByVal connection As SQLiteConnection)
		Dim command As SQLiteCommand = Nothing
		Try
			command = New SQLiteCommand("CREATE TABLE IF NOT EXISTS ""usertbl"" (""template"" BLOB NOT NULL,""dbid"" BLOB NOT NULL,""hash_name"" INTEGER NOT NULL,""id"" INTEGER PRIMARY KEY NOT NULL);", connection)
			command.ExecuteNonQuery()
		Catch
		Finally
			If command IsNot Nothing Then command.Dispose()
		End Try
	End Sub

End Class

''' <summary>
''' Connects with the server, user, password and database name from the base settings; pooling is
''' off, so every Open makes a new connection.
''' </summary>
Public Class PostgresDatabaseConnection
	Inherits DatabaseConnection

	Public Sub New()
		MyBase.New("Postgres")
	End Sub

	''' <summary>
	''' Only NpgsqlException yields False; any other exception from construction or Open propagates
	''' to the caller.
	''' </summary>
	Public Overrides Function CheckConnection() As Boolean
		Dim connection As NpgsqlConnection = Nothing
		Try
			connection = New NpgsqlConnection(GetConnectionString())
			connection.Open()
			Return True
		Catch e As NpgsqlException
		Finally
			If connection IsNot Nothing Then connection.Close()
		End Try
		Return False
	End Function

	Private Function GetConnectionString() As String
		Return String.Format("server={0}; user id={1}; password={2}; database={3}; pooling=false", ServerAddress, UserId, Password, DatabaseName)
	End Function

	Private Shared Function QuoteColumnName(ByVal name As String) As String
		Return """" & name.Replace("""", """""") & """"
	End Function

	''' <summary>
	''' Here the dictionary is enumerated without a Nothing check, so Nothing surfaces as the
	''' wrapped "Error communicating with database." exception.
	''' </summary>
	Public Overrides Sub EnrollTemplate(ByVal templateId As String, ByVal packetTemplate() As Byte, ByVal additionalFields As Dictionary(Of String, String))
		Dim connection As NpgsqlConnection = Nothing
		Dim command As NpgsqlCommand = Nothing

		Try
			connection = New NpgsqlConnection(GetConnectionString())
			connection.Open()

			command = connection.CreateCommand()
			command.Connection = connection

			Dim columns As New StringBuilder()
			Dim values As New StringBuilder()
			Dim i As Integer = 0
			For Each additionalField As KeyValuePair(Of String, String) In additionalFields
				columns.AppendFormat(", {0}", QuoteColumnName(additionalField.Key))
				' PostgreSQL placeholders use a colon: :additional0, :additional1 and so on, in
				' the same order as the values loop below.
				values.AppendFormat(", :additional{0}", i)
				i += 1
			Next
			Try
				command.CommandText = String.Format("INSERT INTO {0} ({1}, {2}, {3}{4}) VALUES (:dbid, :template, {5}{6})", Table, IdColumnName, TemplateColumnName, HashColumnName, columns, New Random().Next(65535), values)

				' The id is bound as text and the template as bytea; extra values are added with
				' AddWithValue, so their type follows the string value.
				Dim dbParameter As NpgsqlParameter = command.Parameters.Add(":dbid", NpgsqlDbType.Text)
				dbParameter.Value = (templateId)

				dbParameter = command.Parameters.Add(":template", NpgsqlDbType.Bytea)
				dbParameter.Value = (packetTemplate)

				i = 0
				For Each additionalField As KeyValuePair(Of String, String) In additionalFields
					dbParameter = command.Parameters.AddWithValue(String.Format(":additional{0}", i), _
							additionalField.Value)
					i += 1
				Next
				command.ExecuteNonQuery()
				Me.FireDatabaseChanged(New String() { templateId })
			Catch e As Exception
				Throw New Exception("Person could not be enrolled to database.", e)
			End Try
		Catch e As Exception
			Throw New Exception("Error communicating with database.", e)
		Finally
			If command IsNot Nothing Then command.Dispose()
			If connection IsNot Nothing Then connection.Close()
		End Try
	End Sub

	Public Overrides Sub DeleteTemplate(ByVal templateId As String)
		DeleteTemplateInternal(templateId)
		Me.FireDatabaseChanged(New String() {templateId})
	End Sub

	''' <summary>
	''' Same order rule as the SQLite version: one connection per id, and one change event carrying
	''' the whole array after all deletes succeed.
	''' </summary>
	Public Overrides Sub DeleteTemplates(ByVal templateIds() As String)
		For Each templateId As String In templateIds

			DeleteTemplateInternal(templateId)

		Next
		Me.FireDatabaseChanged(templateIds)
	End Sub

	Private Sub DeleteTemplateInternal(ByVal templateId As String)
		Dim connection As NpgsqlConnection = Nothing
		Dim command As NpgsqlCommand = Nothing

		Try
			connection = New NpgsqlConnection(GetConnectionString())
			connection.Open()

			command = connection.CreateCommand()
			command.Connection = connection

			Try
				command.CommandText = String.Format("DELETE FROM {0} WHERE {1} = :dbid", Table, IdColumnName)

				Dim dbParameter As NpgsqlParameter = command.Parameters.Add("dbid", NpgsqlDbType.Text)
				dbParameter.Value = (templateId)
				command.ExecuteNonQuery()
			Catch ex As Exception
				Throw New Exception("Error while deleting from database.", ex)
			End Try
		Catch ex As Exception
			Throw New Exception("Error communicating with database.", ex)
		Finally
			If command IsNot Nothing Then command.Dispose()
			If connection IsNot Nothing Then connection.Close()
		End Try
	End Sub

	''' <summary>
	''' Lists tables of the public schema, leaving out names that start with pg_. A PostgreSQL error
	''' returns Nothing rather than throwing, so callers must handle Nothing as well as an empty
	''' array.
	''' </summary>
	Public Overrides Function GetTables() As String()
		Dim connection As NpgsqlConnection = Nothing
		Dim command As NpgsqlCommand = Nothing
		Dim reader As NpgsqlDataReader = Nothing
		Dim list As New List(Of String)()

		Try
			connection = New NpgsqlConnection(GetConnectionString())
			connection.Open()

			command = connection.CreateCommand()
			command.CommandText = "SELECT table_name FROM information_schema.tables  WHERE table_schema = 'public' AND table_name NOT LIKE 'pg_%'"
			reader = command.ExecuteReader()

			While reader.Read()
				list.Add(reader.GetString(0))
			End While
		Catch ex As NpgsqlException
			Return Nothing
		Finally
			If reader IsNot Nothing Then reader.Close()
			If command IsNot Nothing Then command.Dispose()
			If connection IsNot Nothing Then connection.Close()
		End Try
		Return list.ToArray()
	End Function

	Public Overrides Function GetColumns(ByVal table As String) As String()
		Dim connection As NpgsqlConnection = Nothing
		Dim command As NpgsqlCommand = Nothing
		Dim reader As NpgsqlDataReader = Nothing
		Dim list As New List(Of String)()

		Try
			connection = New NpgsqlConnection(GetConnectionString())
			connection.Open()

			command = connection.CreateCommand()
			' Filters by table name only, so same-named tables in other schemas add their columns
			' too. A PostgreSQL error returns Nothing.
			command.CommandText = "SELECT column_name FROM information_schema.columns WHERE table_name = :tableName"
			command.Parameters.AddWithValue("tableName", table)
			reader = command.ExecuteReader()

			While reader.Read()
				list.Add(reader.GetString(0))
			End While
		Catch ex As NpgsqlException
			Return Nothing
		Finally
			If reader IsNot Nothing Then reader.Close()
			If command IsNot Nothing Then command.Dispose()
			If connection IsNot Nothing Then connection.Close()
		End Try
		Return list.ToArray()
	End Function

End Class

''' <summary>
''' ServerAddress is used as the ODBC data source name rather than a host.
''' </summary>
Public Class OdbcDatabaseConnection
	Inherits DatabaseConnection

	Public Sub New()
		MyBase.New("Odbc")
	End Sub

	''' <summary>
	''' UID and PWD are added only when non-empty; otherwise the string holds just the DSN.
	''' </summary>
	Private Function GetConnectionString() As String
		Dim builder As New OdbcConnectionStringBuilder()
		builder.Dsn = ServerAddress
		If Not String.IsNullOrEmpty(UserId) Then builder.Add("UID", UserId)
		If Not String.IsNullOrEmpty(Password) Then builder.Add("PWD", Password)
		Return builder.ConnectionString
	End Function

	''' <summary>
	''' The command builder asks the open connection for the driver's quote characters, so quoting
	''' follows the data source in use.
	''' </summary>
	Private Shared Function QuoteColumnName(ByVal name As String, ByVal connection As OdbcConnection) As String
		Using builder As New OdbcCommandBuilder()
			Return builder.QuoteIdentifier(name, connection)
		End Using
	End Function

	''' <summary>
	''' Any exception, not only ODBC errors, gives False.
	''' </summary>
	Public Overrides Function CheckConnection() As Boolean
		Dim connection As OdbcConnection = Nothing
		Try
			connection = New OdbcConnection(GetConnectionString())
			connection.Open()
			Return True
		Catch
		Finally
			If connection IsNot Nothing Then connection.Close()
		End Try
		Return False
	End Function

	''' <summary>
	''' Returns empty for every setting name, so this connection supplies no defaults at all.
	''' </summary>
	Public Overrides Function GetConfigValue(ByVal configName As String) As String
		Return String.Empty
	End Function

	Public Overrides Sub EnrollTemplate(ByVal templateId As String, ByVal packetTemplate() As Byte, ByVal additionalFields As Dictionary(Of String, String))
		Dim connection As OdbcConnection = Nothing
		Dim command As OdbcCommand = Nothing

		Try
			connection = New OdbcConnection(GetConnectionString())
			connection.Open()

			command = connection.CreateCommand()
			command.Connection = connection

			Dim columns As New StringBuilder()
			Dim values As New StringBuilder()
			Dim i As Integer = 0
			For Each additionalField As KeyValuePair(Of String, String) In additionalFields
				columns.AppendFormat(", {0}", _
									QuoteColumnName(additionalField.Key, connection))
				values.Append(", ?")
				i += 1
			Next
			Try
				' ODBC binds by position, so parameters are added with empty names in placeholder
				' order: id, template, then extras in the order the columns were appended.
				command.CommandText = String.Format("INSERT INTO {0} ({1}, {2}, {3}{4}) VALUES (?, ?, {5}{6})", Table, IdColumnName, TemplateColumnName, HashColumnName, columns, New Random().Next(65535), values)

				' insert using parameters
				Dim dbParameter As OdbcParameter = command.Parameters.Add("", OdbcType.Text)
				dbParameter.Value = templateId

				dbParameter = command.Parameters.Add("", OdbcType.VarBinary)
				dbParameter.Value = packetTemplate

				i = 0
				For Each additionalField As KeyValuePair(Of String, String) In additionalFields
					command.Parameters.AddWithValue("", additionalField.Value)
					i += 1
				Next
				command.ExecuteNonQuery()
				Me.FireDatabaseChanged(New String() { templateId })
			Catch e As Exception
				Throw New Exception("Person could not be enrolled to database.", e)
			End Try
		Catch e As Exception
			Throw New Exception("Error communicating with database.", e)
		Finally
			If command IsNot Nothing Then command.Dispose()
			If connection IsNot Nothing Then connection.Close()
		End Try
	End Sub

	Public Overrides Sub DeleteTemplate(ByVal templateId As String)
		' Goes through DeleteTemplates, so the change event is raised once with a one-element
		' array.
		DeleteTemplates(New String() {templateId})
	End Sub

	Public Overrides Sub DeleteTemplates(ByVal templateIds() As String)
		For Each templateId As String In templateIds

			DeleteTemplateInternal(templateId)

		Next
		Me.FireDatabaseChanged(templateIds)
	End Sub

	Private Sub DeleteTemplateInternal(ByVal templateId As String)
		Dim connection As OdbcConnection = Nothing
		Dim command As OdbcCommand = Nothing

		Try
			connection = New OdbcConnection(GetConnectionString())
			connection.Open()

			command = connection.CreateCommand()
			command.Connection = connection

			Try
				command.CommandText = String.Format("DELETE FROM {0} WHERE {1} = ?", Table, IdColumnName)

				Dim dbParameter As OdbcParameter = command.Parameters.Add(String.Empty, OdbcType.Text)
				dbParameter.Value = templateId
				command.ExecuteNonQuery()
			Catch ex As Exception
				Throw New Exception("Error while deleting from database.", ex)
			End Try
		Catch ex As Exception
			Throw New Exception("Error communicating with database.", ex)
		Finally
			If command IsNot Nothing Then command.Dispose()
			If connection IsNot Nothing Then connection.Close()
		End Try
	End Sub

	Public Overrides Function GetTables() As String()
		Dim connection As OdbcConnection = Nothing
		Try
			connection = New OdbcConnection(GetConnectionString())
			connection.Open()

			Using schema As DataTable = connection.GetSchema(OdbcMetaDataCollectionNames.Tables)
				' The array is sized from the row count; zero rows gives New String(-1) {}, an
				' empty array.
				Dim tables As String() = New String(schema.Rows.Count - 1) {}
				For i As Integer = 0 To tables.Length - 1
					Dim rowData As DataRow = schema.Rows(i)
					tables(i) = rowData("TABLE_NAME").ToString()
				Next
				Return tables
			End Using
		Catch
			' Any failure, including a failed Open, returns Nothing.
			Return Nothing
		Finally
			If connection IsNot Nothing Then connection.Close()
		End Try
	End Function

	Public Overrides Function GetColumns(ByVal table As String) As String()
		Dim connection As OdbcConnection = Nothing
		Try
			connection = New OdbcConnection(GetConnectionString())
			connection.Open()

			Using schema As DataTable = connection.GetSchema(OdbcMetaDataCollectionNames.Columns, New String(2) {Nothing, Nothing, table})
				Dim columns As New List(Of String)()
				For Each rowData As DataRow In schema.Rows
					' Rows whose TABLE_NAME is not exactly the requested name, compared
					' case-sensitively, are dropped, so only that table's columns are returned
					' even if the restriction lets others through.
					If rowData("TABLE_NAME").ToString() = table Then
						columns.Add(rowData("COLUMN_NAME").ToString())
					End If
				Next
				Return columns.ToArray()
			End Using
		Catch
			Return Nothing
		Finally
			If connection IsNot Nothing Then connection.Close()
		End Try
	End Function
End Class

''' <summary>
''' Plain holder for a matching server's address and its client and administration ports; nothing
''' here checks the values.
''' </summary>
Public Class MatchingServerConnection
	Private _address As String

	Public Property Address() As String
		Get
			Return _address
		End Get
		Set(ByVal value As String)
			_address = value
		End Set
	End Property
	Private _clientPort As Integer

	Public Property ClientPort() As Integer
		Get
			Return _clientPort
		End Get
		Set(ByVal value As Integer)
			_clientPort = value
		End Set
	End Property
	Private _adminPort As Integer

	Public Property AdminPort() As Integer
		Get
			Return _adminPort
		End Get
		Set(ByVal value As Integer)
			_adminPort = value
		End Set
	End Property

	Public Sub New(ByVal address As String, ByVal clientPort As Integer, ByVal adminPort As Integer)
		_address = address
		_clientPort = clientPort
		_adminPort = adminPort
	End Sub
End Class

''' <summary>
''' One template of the local database: its id and the bytes of the saved NTemplate.
''' </summary>
Public Class Record
	''' <summary>
	''' Serves as the lookup key in Database; Add refuses a second record with the same id.
	''' </summary>
	Public Property Id() As String
	Public Property Template() As Byte()

	''' <summary>
	''' For XmlSerializer only.
	''' </summary>
	Public Sub New()
	End Sub

	Public Sub New(ByVal id As String, ByVal template() As Byte)
		Me.Id = id
		Me.Template = template
	End Sub
End Class

''' <summary>
''' The local template database: a list of records kept in an XML file. Every change is saved at
''' once to the file it was loaded from.
''' </summary>
Public Class Database
	''' <summary>
	''' The list that Records, Ids and Add all read and change; it is written back to _path as a
	''' whole.
	''' </summary>
	Private ReadOnly _records As List(Of Record)
	Private ReadOnly _path As String

	''' <summary>
	''' Private, so instances come only from Load.
	''' </summary>
	Private Sub New(ByVal path As String, ByVal records As List(Of Record))
		_path = path
		_records = records
	End Sub

	''' <summary>
	''' The file beside the program's user settings (the folder SampleSettingsProvider uses).
	''' </summary>
	Public Shared ReadOnly Property DefaultPath() As String
		Get
			' The folder comes from SampleSettingsProvider.GetUserFolder with this assembly's
			' name, and the file is always LocalDatabase.xml.
			Return Path.Combine(SampleSettingsProvider.GetUserFolder(GetType(Database).Assembly.GetName().Name), "LocalDatabase.xml")
		End Get
	End Property

	''' <summary>
	''' A missing file gives an empty database that will be saved to that path.
	''' </summary>
	Public Shared Function Load(ByVal path As String) As Database
		If Not File.Exists(path) Then Return New Database(path, New List(Of Record)())
		' An existing file is deserialized as a whole list; an empty or malformed file makes the
		' XmlSerializer throw, and no database is returned.
		Using stream As FileStream = File.OpenRead(path)
			Return New Database(path, DirectCast(New XmlSerializer(GetType(List(Of Record))).Deserialize(stream), List(Of Record)))
		End Using
	End Function

	Public Sub Save(ByVal path As String)
		' Creates the target folder first, because File.Create fails when the folder does not
		' exist. File.Create then truncates any old file, so the full list is rewritten. Saving to
		' another path does not change _path.
		Directory.CreateDirectory(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(path)))
		Using stream As FileStream = File.Create(path)
			Dim serializer As New XmlSerializer(GetType(List(Of Record)))
			serializer.Serialize(stream, _records)
		End Using
	End Sub

	''' <summary>
	''' The record with this id, or Nothing when there is none.
	''' </summary>
	Public Function Records(ByVal id As String) As Record
		' Returns the first record whose id is equal, or Nothing; Add relies on this to detect
		' duplicates.
		Return _records.Find(Function(r) r.Id = id)
	End Function

	Public ReadOnly Property Ids() As IEnumerable(Of String)
		Get
			' Deferred query over the live list, so an enumeration taken later also shows records
			' added since.
			Return _records.Select(Function(r) r.Id)
		End Get
	End Property

	''' <summary>
	''' Adds the record and saves the database; an id already present is an error.
	''' </summary>
	Public Sub Add(ByVal record As Record)
		' The duplicate check comes before the add. If Save then throws, the record stays in
		' memory but is not in the file.
		If Records(record.Id) IsNot Nothing Then
			Throw New Exception(String.Format("Record with specified id ({0}) already exists in the local database.", record.Id))
		End If
		_records.Add(record)
		Save(_path)
	End Sub
End Class

''' <summary>
''' One hit of a local identification. Details may be Nothing.
''' </summary>
Public Class MatchingResult
	Public ReadOnly Property RecordId() As String
	Public ReadOnly Property Score() As Integer
	Public ReadOnly Property Details() As NMatchingDetails

	''' <summary>
	''' Details may be Nothing, as the class comment says; the score is stored as given.
	''' </summary>
	Public Sub New(ByVal recordId As String, ByVal score As Integer, ByVal details As NMatchingDetails)
		Me.RecordId = recordId
		Me.Score = score
		Me.Details = details
	End Sub
End Class
