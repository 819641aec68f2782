Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Neurotec.Biometrics
Imports Neurotec.Cluster
Imports Neurotec.Images
Imports Neurotec.Samples
Imports Neurotec.Samples.Connection

''' <summary>
''' Remote matching through ClusterClient and the connection settings dialog, against the
''' matching server stand-in (started as a child process on free ports) and each database type
''' that can be had here: SQLite files, MariaDB, PostgreSQL, PostgreSQL through ODBC, and the
''' server's own gallery ("Accelerator"). Each test makes its own database, user and table and
''' removes them.
''' </summary>
<Collection("WizardData")>
Public Class RemoteTests
	Implements IDisposable

	''' <summary>
	''' This query is sent with every matching task, and TaskInfo.query echoes it back.
	''' </summary>
	Private Const Query As String = "SELECT node_id, dbid FROM node_tbl"
	''' <summary>
	''' Used as the password of every database user and in every connection string.
	''' </summary>
	Private Const Password As String = "Secret-1"
	''' <summary>
	''' Four levels up from the test output folder. The file is run through mono in StartServer.
	''' </summary>
	Private Shared ReadOnly ServerExe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "ClusterServer", "bin", "Debug", "net48", "ClusterServer.exe"))
	''' <summary>
	''' Shared, so the database services are started at most once per test process.
	''' </summary>
	Private Shared _servicesStarted As Boolean

	''' <summary>
	''' "nt" and ten hex digits: it starts with a letter and holds only lowercase letters and
	''' digits, so it serves unquoted as database, user, table and DSN name in the SQL built by
	''' String.Format.
	''' </summary>
	Private ReadOnly _name As String = "nt" & Guid.NewGuid().ToString("N").Substring(0, 10)
	Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), _name)
	''' <summary>
	''' Undo steps registered while setting up; Dispose runs them in the order they were added.
	''' </summary>
	Private ReadOnly _cleanUp As New List(Of Action)()
	Private _server As Process

	Public Sub New()
		Directory.CreateDirectory(_folder)
	End Sub

	''' <summary>
	''' The server is killed and waited for before the databases are dropped and the folder holding
	''' any SQLite file is deleted.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		Utilities.MessageHandler = Nothing
		If _server IsNot Nothing Then
			_server.Kill()
			_server.WaitForExit()
		End If
		For Each action As Action In _cleanUp
			action()
		Next
		' Reload discards the changes tests made to Settings.Default. The WizardData flags that
		' ApplySettings changed are reset as well.
		Settings.Default.Reload()
		WizardData.UseLocalDb = True
		WizardData.AcceleratorMode = False
		Directory.Delete(_folder, True)
	End Sub

#Region "Helpers"
	''' <summary>
	''' A template holding one finger extracted by the stand-in extractor from a noise image.
	''' </summary>
	Private Shared Function NewTemplate(ByVal seed As Integer) As Byte()
		' Returns serialized bytes, as ClusterClient takes templates, with one right-index finger
		' record.
		Using bmp As Bitmap = NoiseImage(seed, 64, 64)
			Dim status As NfeExtractionStatus
			Dim record As NFRecord = New NFExtractor().Extract(NImage.FromBitmap(bmp).ToGrayscale(), NFPosition.RightIndexFinger, NFImpressionType.LiveScanPlain, status)
			Dim template As New NTemplate()
			template.AddFingers()
			template.Fingers.Records.Add(record)
			Return template.Save().ToByteArray()
		End Using
	End Function

	''' <summary>
	''' Port 0 lets the system pick an unused port. The listener is stopped so the server can bind
	''' it.
	''' </summary>
	Private Shared Function FreePort() As Integer
		Dim listener As New TcpListener(IPAddress.Loopback, 0)
		listener.Start()
		Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
		listener.Stop()
		Return port
	End Function

	''' <summary>
	''' Runs a program, feeding it input, and returns what it printed; it must succeed.
	''' </summary>
	Private Shared Function Run(ByVal file As String, ByVal arguments As String, Optional ByVal input As String = "") As String
		' All three streams are redirected. The input is written and then closed, so programs
		' reading SQL from standard input see its end.
		Dim info As New ProcessStartInfo(file, arguments) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True}
		Using p As Process = Process.Start(info)
			p.StandardInput.Write(input)
			p.StandardInput.Close()
			' Both outputs are read to the end before the exit code is checked.
			Dim output As String = p.StandardOutput.ReadToEnd()
			Dim errors As String = p.StandardError.ReadToEnd()
			p.WaitForExit()
			' A non-zero exit throws with the program's error text, so a failing SQL statement
			' fails the test.
			If p.ExitCode <> 0 Then Throw New Exception(file & " " & arguments & ": " & errors)
			Return output
		End Using
	End Function

	Private Shared Sub RunMySql(ByVal sql As String)
		Run("mysql", "", sql)
	End Sub

	Private Shared Sub RunPsql(ByVal sql As String, Optional ByVal database As String = "postgres")
		' psql runs as the postgres system user through su. ON_ERROR_STOP=1 makes it exit non-zero
		' at the first failing statement. The database defaults to postgres for creating and
		' dropping.
		Run("su", "postgres -c ""psql -q -v ON_ERROR_STOP=1 -d " & database & """", sql)
	End Sub

	Private Shared Sub StartServices()
		If _servicesStarted Then Return
		' Both services are started through the service command; _servicesStarted is set only once
		' both commands succeed.
		Run("service", "mariadb start")
		Run("service", "postgresql start")
		_servicesStarted = True
	End Sub

	''' <summary>
	''' Makes a database, a user with Password and a table (dbid, template, hash_name) for the
	''' type, points Settings.Default at it and returns the server's database arguments.
	''' </summary>
	Private Function SetUpDatabase(ByVal type As String) As String()
		' Fills every database setting the connection settings use. Type-specific values are then
		' set by the Select Case below.
		Dim s As Settings = Settings.Default
		s.UseRemoteMatcher = True
		s.DBConnectionType = type
		s.DBServer = "127.0.0.1"
		s.DBName = _name
		s.DBUserId = _name
		s.DBPassword = Password
		' SQLite tables live in the test's own file under a fixed name. Shared servers get a table
		' named after the test.
		s.DBTable = If(type.StartsWith("SQLite"), "usertbl", _name & "_templates")
		s.DBIDField = "dbid"
		s.DBTemplateField = "template"
		s.DBHashField = "hash_name"
		Dim postgres As String = String.Format("Host=127.0.0.1;Username={0};Password={1};Database={0}", _name, Password)
		Select Case type
			Case "Accelerator"
				' The server keeps templates in its own gallery and needs no database arguments.
				Return New String() {}
			Case "SQLite - NServer", "SQLite - NClusterServer"
				s.DBName = Path.Combine(_folder, "database.db")
				' An empty file is created so the database path exists.
				File.WriteAllBytes(s.DBName, New Byte() {})
				' The server's database arguments are, in order: kind, file or connection string,
				' table, id column and template column.
				Return New String() {"sqlite", s.DBName, s.DBTable, "dbid", "template"}
			Case "MySql"
				StartServices()
				RunMySql(String.Format("CREATE DATABASE {0}; CREATE USER '{0}'@'%' IDENTIFIED BY '{1}'; GRANT ALL ON {0}.* TO '{0}'@'%';" & _
					"CREATE TABLE {0}.{2} (dbid VARCHAR(64) NOT NULL, template LONGBLOB NOT NULL, hash_name INT NOT NULL);", _name, Password, s.DBTable))
				' Cleanup is registered right after creation, so it runs even if a later step
				' throws.
				_cleanUp.Add(Sub() RunMySql(String.Format("DROP DATABASE {0}; DROP USER '{0}'@'%';", _name)))
				Return New String() {"mysql", String.Format("Server=127.0.0.1;User Id={0};Password={1};Database={0}", _name, Password), s.DBTable, "dbid", "template"}
			Case Else
				StartServices()
				' The user must exist before it can own the new database.
				RunPsql(String.Format("CREATE USER {0} PASSWORD '{1}'; CREATE DATABASE {0} OWNER {0};", _name, Password))
				_cleanUp.Add(Sub() RunPsql(String.Format("DROP DATABASE {0} WITH (FORCE); DROP USER {0};", _name)))
				' The table is created while connected to the new database and handed to the user,
				' so the user can read and write it.
				RunPsql(String.Format("CREATE TABLE {1} (dbid text NOT NULL, template bytea NOT NULL, hash_name integer NOT NULL); ALTER TABLE {1} OWNER TO {0};", _name, s.DBTable), _name)
				If type = "Odbc" Then
					' The DSN lives in a file of the test's own, named by ODBCINI.
					Dim ini As String = Path.Combine(_folder, "odbc.ini")
					' A DSN named after the test, pointing at the local PostgreSQL database.
					File.WriteAllText(ini, String.Format("[{0}]" & vbLf & "Driver = PostgreSQL Unicode" & vbLf & "Servername = 127.0.0.1" & vbLf & "Port = 5432" & vbLf & "Database = {0}" & vbLf, _name))
					Environment.SetEnvironmentVariable("ODBCINI", ini)
					' For ODBC the server setting holds the DSN name, not a host.
					s.DBServer = _name
				End If
				' PostgreSQL and ODBC both give the server the same direct connection string; only
				' the client's settings differ.
				Return New String() {"postgres", postgres, s.DBTable, "dbid", "template"}
		End Select
	End Function

	''' <summary>
	''' Starts the server stand-in on free ports and points Settings.Default at it.
	''' </summary>
	Private Sub StartServer(ByVal ParamArray databaseArguments() As String)
		Dim s As Settings = Settings.Default
		s.MatcherServerAddress = "127.0.0.1"
		' The client port is fixed first; the admin port is then drawn until it differs from it.
		s.MatcherClientPort = FreePort()
		' Two free ports asked for in a row are now and then the same one.
		Do
			s.MatcherAdminPort = FreePort()
		Loop While s.MatcherAdminPort = s.MatcherClientPort
		' The server arguments are, in order: the executable, the client port, the admin port,
		' then the database arguments.
		Dim arguments As IEnumerable(Of String) = New String() {ServerExe, s.MatcherClientPort.ToString(), s.MatcherAdminPort.ToString()}.Concat(databaseArguments)
		' Each argument is quoted so paths and connection strings with spaces stay whole.
		_server = Process.Start(New ProcessStartInfo("mono", String.Join(" ", arguments.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False, .RedirectStandardOutput = True})
		' Reading the first line blocks until the server prints it, so it is listening before any
		' test connects.
		Assert.StartsWith("Listening", _server.StandardOutput.ReadLine())
	End Sub

	''' <summary>
	''' Starts the server with a database of the type and applies the settings the way the
	''' program's start does.
	''' </summary>
	Private Sub Connect(ByVal type As String)
		StartServer(SetUpDatabase(type))
		' Applies Settings.Default to WizardData and ClusterClient, as the checks of UseLocalDb
		' and AcceleratorMode show.
		ConnectionSettingsForm.ApplySettings()
	End Sub

	Private Shared Function Identify(ByVal template As Byte(), Optional ByVal mode As ClusterTaskMode = ClusterTaskMode.Normal) As ClusterClient.MatchingTask
		' A limit of 0 returns every match; TaskModeAndParametersShapeTheResults gets two results
		' this way and one with a limit of 1.
		Dim task As ClusterClient.MatchingTask = ClusterClient.Instance.StartMatchingTask(template, Query, mode, New MatchingParameters(New NMatcher()), 0)
		ClusterClient.Instance.WaitMatchingTaskResult(task)
		' Waiting is not enough on its own; the task must also have ended in Finished.
		Assert.Equal(ClusterClient.MatchingTask.TaskState.Finished, task.state)
		Return task
	End Function
#End Region

	<Theory>
	<InlineData("SQLite - NServer")>
	<InlineData("SQLite - NClusterServer")>
	<InlineData("MySql")>
	<InlineData("Postgres")>
	<InlineData("Odbc")>
	<InlineData("Accelerator")>
	Public Sub EnrolledTemplateIsIdentifiedUntilDeleted(ByVal type As String)
		' The same enrol, identify and delete sequence runs against each database type.
		Connect(type)
		Assert.False(WizardData.UseLocalDb)
		' Only the gallery type turns accelerator mode on.
		Assert.Equal(type = "Accelerator", WizardData.AcceleratorMode)
		Dim template As Byte() = NewTemplate(1)

		' The server starts with an empty table, so it finds the template only when told its id.
		ClusterClient.Instance.EnrollTemplate("person-1", template, Nothing)
		ClusterClient.Instance.EnrollTemplate("person-2", NewTemplate(2), Nothing)
		Dim task As ClusterClient.MatchingTask = Identify(template)
		Assert.Equal("person-1", Assert.Single(task.results).id)
		Assert.True(task.results(0).similarity > 72)

		ClusterClient.Instance.DeleteTemplate(New String() {"person-1"})
		' Once deleted, the template matches nothing.
		Assert.Empty(Identify(template).results)
	End Sub

	<Fact>
	Public Sub TaskModeAndParametersShapeTheResults()
		Connect("Accelerator")
		Dim template As Byte() = NewTemplate(1)
		' The same template is enrolled under two ids, so both should match.
		ClusterClient.Instance.EnrollTemplate("a", template, Nothing)
		ClusterClient.Instance.EnrollTemplate("b", template, Nothing)

		Assert.Equal(2, Identify(template).results.Length)
		' Normal mode returns no matching details. First stops at one result. Details returns
		' details whose score equals the similarity.
		Assert.True(Identify(template).results.All(Function(r) r.md Is Nothing))
		Assert.Single(Identify(template, ClusterTaskMode.First).results)
		Dim details As ClusterResults = Identify(template, ClusterTaskMode.Details).results(0)
		Assert.Equal(details.similarity, New NMatchingDetails(New Neurotec.IO.NBuffer(details.md)).Score)

		' The results limit and the matcher's threshold travel with the task.
		Dim task As ClusterClient.MatchingTask = ClusterClient.Instance.StartMatchingTask(template, Query, ClusterTaskMode.Normal, Nothing, 1)
		ClusterClient.Instance.WaitMatchingTaskResult(task)
		Assert.Single(task.results)
		' A threshold this high leaves no match standing.
		Dim strict As New NMatcher() With {.MatchingThreshold = 100000}
		task = ClusterClient.Instance.StartMatchingTask(template, Query, ClusterTaskMode.Normal, New MatchingParameters(strict), 0)
		ClusterClient.Instance.WaitMatchingTaskResult(task)
		Assert.Empty(task.results)
	End Sub

	<Fact>
	Public Sub AcceleratorRefusesKnownIdsOnInsertAndUnknownIdsOnDelete()
		Connect("Accelerator")
		ClusterClient.Instance.EnrollTemplate("a", NewTemplate(1), Nothing)
		' Enrolling an id that is already stored must throw.
		Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() ClusterClient.Instance.EnrollTemplate("a", NewTemplate(2), Nothing))
		Assert.Contains("Failed to complete insert task. Reason: A template with id a already exists.", ex.Message)
		' Deleting an id that was never stored must throw as well.
		ex = Assert.ThrowsAny(Of Exception)(Sub() ClusterClient.Instance.DeleteTemplate(New String() {"x"}))
		Assert.Contains("Failed to complete delete task.", ex.Message)
	End Sub

	<Fact>
	Public Sub UnreachableServerIsReported()
		' Nothing listens on these two ports.
		ClusterClient.Instance.SetServerConnection(New MatchingServerConnection("127.0.0.1", FreePort(), FreePort()))
		Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() ClusterClient.Instance.StartMatchingTask(NewTemplate(1), Query, ClusterTaskMode.Normal, Nothing, 0))
		Assert.Contains("Could not connect to server. Please check if server is running and is configured properly.", ex.Message)
	End Sub

	<Fact>
	Public Sub AdminCallsAnswerFromTheServersState()
		Connect("SQLite - NServer")
		Dim cc As ClusterClient = ClusterClient.Instance
		cc.EnrollTemplate("a", NewTemplate(1), Nothing)
		' The server reports two nodes, and each holds the one enrolled template.
		Assert.Equal(New Integer() {1, 2}, cc.GetRunningNodeList())
		Assert.All(cc.GetNodesInfo(), Sub(n) Assert.Equal(1, n.templateCount))

		' A task's results wait on the server until fetched.
		Dim task As ClusterClient.MatchingTask = cc.StartMatchingTask(NewTemplate(1), Query, ClusterTaskMode.Details, Nothing, 0)
		' Polled, because the task runs on the server while the client goes on.
		Assert.True(WaitFor(Function() cc.GetShortTasksInfo().Single().progress = 100))
		' The unfetched task's id is listed among the stored results.
		Assert.Equal(New Integer() {task.taskId}, cc.GetResultsInfo())
		Dim info As TaskInfo = cc.GetTasksInfo().Single()
		Assert.Equal(Query, info.query)
		Assert.Equal(ClusterTaskMode.Details, info.mode)
		Assert.Equal(1, info.resultCount)
		Assert.Equal(1, cc.GetServerInfo().taskCount)

		' The gallery is emptied and read back from the database.
		cc.FlushDatabase()
		Assert.Equal(0, cc.GetServerInfo().templateCount)
		' UpdateSelectedIds reloads only the given ids; UpdateDatabase reloads everything.
		cc.UpdateSelectedIds(New String() {"a"})
		Assert.Equal(1, cc.GetServerInfo().templateCount)
		cc.FlushDatabase()
		cc.UpdateDatabase()
		Assert.Equal(1, cc.GetServerInfo().templateCount)

		' Stopped or killed nodes take no tasks until the server is started again.
		cc.StopNode(1)
		Assert.Equal(New Integer() {1, 2}, cc.GetNodesInfo().Select(Function(n) n.id).ToArray())
		Assert.Equal(1, cc.GetServerInfo().runningNodeCount)
		cc.StopServer()
		Assert.Equal(0, cc.GetServerInfo().runningNodeCount)
		' With every node stopped, new tasks are refused.
		Assert.Contains("Cluster refused task.", Assert.ThrowsAny(Of Exception)(Sub() cc.StartMatchingTask(NewTemplate(1), Query, ClusterTaskMode.Normal, Nothing, 0)).Message)
		cc.StartServer()
		Assert.Equal(2, cc.GetServerInfo().runningNodeCount)
		cc.KillNode(2)
		Assert.Equal(New Integer() {1}, cc.GetRunningNodeList())
		' After the kill, node 2 is unknown to the server.
		Assert.Equal("Cluster error: NodeNotFound", Assert.ThrowsAny(Of Exception)(Sub() cc.StopNode(2)).Message)
		cc.KillServer()
		Assert.Empty(cc.GetRunningNodeList())
	End Sub

	<Fact>
	Public Sub SettingsDialogListsTablesAndColumnsAndChecksConnections()
		' Messages are collected in order; the four checks below give messages 0 to 3.
		Dim messages As List(Of String) = CaptureMessages()
		' The server runs, but ApplySettings is not called; the form's own fields carry the
		' connection.
		StartServer(SetUpDatabase("MySql"))
		Dim s As Settings = Settings.Default
		Using form As New ConnectionSettingsForm()
			GetField(Of RadioButton)(form, "rbRemote").Checked = True
			GetField(Of ComboBox)(form, "cbDatabaseType").SelectedItem = "MySql"
			GetField(Of TextBox)(form, "tbDBServer").Text = s.DBServer
			GetField(Of TextBox)(form, "tbDBName").Text = s.DBName
			GetField(Of TextBox)(form, "tbDBUserId").Text = s.DBUserId
			GetField(Of TextBox)(form, "tbDBPassword").Text = Password
			GetField(Of NumericUpDown)(form, "nudClientPort").Value = s.MatcherClientPort
			GetField(Of NumericUpDown)(form, "nudAdminPort").Value = s.MatcherAdminPort

			Dim table As ComboBox = GetField(Of ComboBox)(form, "cbTable")
			' Entering the combo makes it list what the database holds: the test's one table, then
			' that table's columns in order.
			CallMethod(table, "OnEnter", EventArgs.Empty)
			Assert.Equal(New Object() {s.DBTable}, table.Items.Cast(Of Object)().ToArray())
			table.Text = s.DBTable
			Dim idColumn As ComboBox = GetField(Of ComboBox)(form, "cbIdColumn")
			CallMethod(idColumn, "OnEnter", EventArgs.Empty)
			Assert.Equal(New Object() {"dbid", "template", "hash_name"}, idColumn.Items.Cast(Of Object)().ToArray())

			Click(GetField(Of Button)(form, "btnCheckDatabase"))
			' A wrong password makes the second database check fail.
			GetField(Of TextBox)(form, "tbDBPassword").Text = "wrong"
			Click(GetField(Of Button)(form, "btnCheckDatabase"))
			Click(GetField(Of Button)(form, "btnCheckServer"))
			' The admin port is switched to a port where nothing listens, so the second server
			' check fails.
			GetField(Of NumericUpDown)(form, "nudAdminPort").Value = FreePort()
			Click(GetField(Of Button)(form, "btnCheckServer"))
		End Using
		Assert.Equal("Connection to the database succeeded.", messages(0))
		Assert.Equal("Could not connect to the database.", messages(1))
		Assert.Equal("Connection to the matching server succeeded.", messages(2))
		Assert.StartsWith("Could not connect to the matching server at 127.0.0.1", messages(3))
	End Sub

	<Fact>
	Public Sub SettingsDialogOkSavesAndApplies()
		' The variable is pointed at the test folder so that the settings OK saves stay inside it.
		' The old value is restored in Dispose.
		Dim dataHome As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
		Environment.SetEnvironmentVariable("XDG_DATA_HOME", _folder)
		_cleanUp.Add(Sub() Environment.SetEnvironmentVariable("XDG_DATA_HOME", dataHome))
		' No database arguments, matching the gallery type chosen in the form.
		StartServer()
		Using form As New ConnectionSettingsForm()
			GetField(Of RadioButton)(form, "rbRemote").Checked = True
			GetField(Of ComboBox)(form, "cbDatabaseType").SelectedItem = "Accelerator"
			GetField(Of NumericUpDown)(form, "nudClientPort").Value = Settings.Default.MatcherClientPort
			GetField(Of NumericUpDown)(form, "nudAdminPort").Value = Settings.Default.MatcherAdminPort
			Click(GetField(Of Button)(form, "btnOK"))
		End Using
		' A new Settings instance reads the saved values, which proves OK saved them.
		Assert.Equal("Accelerator", New Settings().DBConnectionType)
		Assert.False(WizardData.UseLocalDb)
		Assert.True(WizardData.AcceleratorMode)
		' A match found through the server proves the settings were applied as well as saved.
		ClusterClient.Instance.EnrollTemplate("a", NewTemplate(1), Nothing)
		Assert.Equal("a", Identify(NewTemplate(1)).results.Single().id)
	End Sub

	''' <summary>
	''' Runs the pages as the wizard would, from the first, and returns the results page's text.
	''' </summary>
	Private Shared Function RunPages(ByVal scenario As WizardScenario, ByVal ParamArray pages() As WizardPage) As String
		' ErrorMessage is reset, so text from an earlier run does not carry over.
		WizardData.Scenario = scenario
		WizardData.ErrorMessage = ""
		Using wizard As New WizardForm(pages)
			wizard.Show()
			wizard.ShowPage(0, False)
			' Pages advance on their own until the last one, which holds the results.
			Assert.True(WaitFor(Function() wizard.CurrentPageNumber = pages.Length - 1))
			Dim text As String = GetField(Of RichTextBox)(wizard.GetCurrentPage(), "rtbResults").Text
			' Set just before Close, so any question raised while closing is answered Yes.
			Utilities.MessageHandler = Function(t, c, b) DialogResult.Yes
			wizard.Close()
			Return text
		End Using
	End Function

	<Fact>
	Public Sub WizardEnrollsIdentifiesAndRefusesADuplicateThroughTheServer()
		Connect("Accelerator")
		' The wizard takes an NTemplate, built here from the serialized bytes.
		WizardData.Template = New NTemplate(NewTemplate(1))
		WizardData.TemplateId = "a"
		WizardData.CheckForDuplicatesBeforeEnrollment = False
		Assert.Equal("Person enrolled successfully with id=a", RunPages(WizardScenario.Enroll, New EnrollmentResultsPage()))

		WizardData.TemplateId = "b"
		' With the duplicate check on, the same template under a new id must be refused.
		WizardData.CheckForDuplicatesBeforeEnrollment = True
		Dim refused As String = RunPages(WizardScenario.Enroll, New Matching.MatchingProgressPage(), New EnrollmentResultsPage())
		Assert.StartsWith("Person enrollment was not completed.", refused)
		Assert.Contains("Matched with id=a", refused)

		Assert.Contains("Matched with id=a", RunPages(WizardScenario.Identify, New Matching.MatchingProgressPage(), New ResultsPage()))
		' Verification through the server is not supported, and the results page says so.
		Assert.Equal("Remote matcher doesn't support verification (1:1).", RunPages(WizardScenario.Verify, New ResultsPage()).Trim())
	End Sub
End Class
