' Part of the matching server stand-in: reads the ids and templates of the database table named on its command line.
Imports System.Data.Common
Imports System.Data.SQLite
Imports System.Text
Imports MySql.Data.MySqlClient
Imports Npgsql

''' <summary>
''' A table of templates in SQLite, MySQL or PostgreSQL. Every read opens its own connection.
''' </summary>
Public Class TemplateTable
	Public Shared ReadOnly Types As String() = {"sqlite", "mysql", "postgres"}

	Private ReadOnly _type As String
	Private ReadOnly _connection As String
	Private ReadOnly _table As String
	Private ReadOnly _idColumn As String
	Private ReadOnly _templateColumn As String

	Public Sub New(ByVal type As String, ByVal connection As String, ByVal table As String, ByVal idColumn As String, ByVal templateColumn As String)
		_type = type
		_connection = connection
		_table = table
		_idColumn = idColumn
		_templateColumn = templateColumn
	End Sub

	''' <summary>
	''' The rows with these ids (every row when ids is Nothing) as (id, template) pairs.
	''' </summary>
	Public Function Read(ByVal ids As String()) As List(Of KeyValuePair(Of String, Byte()))
		Dim rows As New List(Of KeyValuePair(Of String, Byte()))()
		If ids IsNot Nothing AndAlso ids.Length = 0 Then Return rows
		Using connection As DbConnection = Open()
			Using command As DbCommand = connection.CreateCommand()
				command.CommandText = String.Format("SELECT {0}, {1} FROM {2}", _idColumn, _templateColumn, _table)
				If ids IsNot Nothing Then
					command.CommandText &= " WHERE " & String.Join(" OR ", ids.Select(Function(id, i) String.Format("{0} = @p{1}", _idColumn, i)))
					For i As Integer = 0 To ids.Length - 1
						Dim parameter As DbParameter = command.CreateParameter()
						parameter.ParameterName = "@p" & i
						parameter.Value = ids(i)
						command.Parameters.Add(parameter)
					Next
				End If
				Using reader As DbDataReader = command.ExecuteReader()
					While reader.Read()
						Dim id As Object = reader.GetValue(0)
						rows.Add(New KeyValuePair(Of String, Byte())(If(TypeOf id Is Byte(), Encoding.UTF8.GetString(CType(id, Byte())), Convert.ToString(id)), CType(reader.GetValue(1), Byte())))
					End While
				End Using
			End Using
		End Using
		Return rows
	End Function

	Private Function Open() As DbConnection
		Dim connection As DbConnection
		Select Case _type
			Case "sqlite" : connection = New SQLiteConnection(String.Format("Data Source={0};FailIfMissing=True", _connection))
			Case "mysql" : connection = New MySqlConnection(_connection)
			Case Else : connection = New NpgsqlConnection(_connection)
		End Select
		connection.Open()
		Return connection
	End Function
End Class
