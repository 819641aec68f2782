Namespace Connection
	''' <summary>
	''' Edits Connection.Settings: local or remote matching, the matching server and the database
	''' the remote enrollment writes to. The dialog works on a copy of the settings: OK saves and
	''' applies it, Cancel drops it.
	''' </summary>
	Partial Public Class ConnectionSettingsForm
		Private Const DefaultServerAddress As String = "127.0.0.1"
		Private Const DefaultClientPort As Integer = 25000
		Private Const DefaultAdminPort As Integer = 25001

		Private ReadOnly _settings As New Settings()

		Public Sub New()
			InitializeComponent()
			cbDatabaseType.Items.AddRange(ClusterClient.Instance.GetAvailableDatabaseTypes())
			rbRemote.Checked = _settings.UseRemoteMatcher
			rbLocal.Checked = Not rbRemote.Checked
			tbServerAddress.Text = If(String.IsNullOrEmpty(_settings.MatcherServerAddress), DefaultServerAddress, _settings.MatcherServerAddress)
			nudClientPort.Value = ReadPort(Function() _settings.MatcherClientPort, DefaultClientPort)
			nudAdminPort.Value = ReadPort(Function() _settings.MatcherAdminPort, DefaultAdminPort)
			cbDatabaseType.SelectedItem = _settings.DBConnectionType
			If cbDatabaseType.SelectedIndex < 0 Then cbDatabaseType.SelectedIndex = 0
			' Stored values replace the type's defaults unless they are empty.
			For Each field As KeyValuePair(Of TextBox, String) In New Dictionary(Of TextBox, String) From {{tbDBServer, _settings.DBServer}, {tbDBName, _settings.DBName}, {tbDBUserId, _settings.DBUserId}, {tbDBPassword, _settings.DBPassword}}
				If Not String.IsNullOrEmpty(field.Value) Then field.Key.Text = field.Value
			Next
			cbTable.Text = _settings.DBTable
			cbIdColumn.Text = _settings.DBIDField
			cbTemplateColumn.Text = _settings.DBTemplateField
			cbHashColumn.Text = _settings.DBHashField
			EnableControls()
		End Sub

		''' <summary>
		''' Applies the stored settings: local or remote matching, and for remote matching the
		''' server and the database connection ClusterClient uses.
		''' </summary>
		Public Shared Sub ApplySettings()
			Dim settings As Settings = Settings.Default
			WizardData.UseLocalDb = Not settings.UseRemoteMatcher
			WizardData.AcceleratorMode = False
			If WizardData.UseLocalDb Then Return
			Dim server As New MatchingServerConnection(settings.MatcherServerAddress, settings.MatcherClientPort, settings.MatcherAdminPort)
			ClusterClient.Instance.SetServerConnection(server)
			Dim db As DatabaseConnection = CreateDatabaseConnection(settings, server)
			WizardData.AcceleratorMode = TypeOf db Is AcceleratorDatabaseConnection
			ClusterClient.Instance.SetDatabaseConnection(db)
		End Sub

		''' <summary>
		''' A new connection of the settings' database type, set up from the settings; Nothing for
		''' an unknown type.
		''' </summary>
		Private Shared Function CreateDatabaseConnection(ByVal settings As Settings, ByVal server As MatchingServerConnection) As DatabaseConnection
			Dim db As DatabaseConnection = ClusterClient.Instance.StartDatabaseConnection(settings.DBConnectionType)
			If db Is Nothing Then Return Nothing
			db.ServerAddress = settings.DBServer
			db.DatabaseName = settings.DBName
			db.UserId = settings.DBUserId
			db.Password = settings.DBPassword
			db.Table = settings.DBTable
			db.IdColumnName = settings.DBIDField
			db.TemplateColumnName = settings.DBTemplateField
			db.HashColumnName = settings.DBHashField
			If TypeOf db Is AcceleratorDatabaseConnection Then CType(db, AcceleratorDatabaseConnection).ServerConnection = server
			Return db
		End Function

		''' <summary>
		''' A port that was never stored reads as fallback.
		''' </summary>
		Private Shared Function ReadPort(ByVal read As Func(Of Integer), ByVal fallback As Integer) As Integer
			Try
				If read() > 0 Then Return read()
			Catch
			End Try
			Return fallback
		End Function

		''' <summary>
		''' Copies the controls into the dialog's settings.
		''' </summary>
		Private Sub StoreControls()
			_settings.UseRemoteMatcher = rbRemote.Checked
			_settings.MatcherServerAddress = tbServerAddress.Text
			_settings.MatcherClientPort = CInt(nudClientPort.Value)
			_settings.MatcherAdminPort = CInt(nudAdminPort.Value)
			_settings.DBConnectionType = CStr(cbDatabaseType.SelectedItem)
			_settings.DBServer = tbDBServer.Text
			_settings.DBName = tbDBName.Text
			_settings.DBUserId = tbDBUserId.Text
			_settings.DBPassword = tbDBPassword.Text
			_settings.DBTable = cbTable.Text
			_settings.DBIDField = cbIdColumn.Text
			_settings.DBTemplateField = cbTemplateColumn.Text
			_settings.DBHashField = cbHashColumn.Text
		End Sub

		Private Function CreateServerConnection() As MatchingServerConnection
			Return New MatchingServerConnection(tbServerAddress.Text, CInt(nudClientPort.Value), CInt(nudAdminPort.Value))
		End Function

		''' <summary>
		''' A connection to the database as the controls describe it.
		''' </summary>
		Private Function CreateDatabaseConnection() As DatabaseConnection
			StoreControls()
			Return CreateDatabaseConnection(_settings, CreateServerConnection())
		End Function

		Private Sub EnableControls()
			gbServer.Enabled = rbRemote.Checked
			gbDatabase.Enabled = rbRemote.Checked
		End Sub

		''' <summary>
		''' Replaces the items of combo, keeping its text; Nothing lists nothing.
		''' </summary>
		Private Shared Sub ListItems(ByVal combo As ComboBox, ByVal items As String())
			Dim text As String = combo.Text
			combo.Items.Clear()
			If items IsNot Nothing Then combo.Items.AddRange(items)
			combo.Text = text
		End Sub

		Private Sub rbRemote_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbRemote.CheckedChanged
			EnableControls()
		End Sub

		''' <summary>
		''' Fills in the defaults the chosen database type gives for its server, database, user and
		''' password.
		''' </summary>
		Private Sub cbDatabaseType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbDatabaseType.SelectedIndexChanged
			Dim db As DatabaseConnection = ClusterClient.Instance.GetDefaultDatabaseConnection(CStr(cbDatabaseType.SelectedItem))
			Dim fields As New Dictionary(Of String, TextBox) From {{"Host", tbDBServer}, {"Database", tbDBName}, {"User", tbDBUserId}, {"Password", tbDBPassword}}
			For Each field As KeyValuePair(Of String, TextBox) In fields
				Dim value As String = db.GetConfigValue(field.Key)
				If value IsNot Nothing Then field.Value.Text = value
			Next
		End Sub

		''' <summary>
		''' Lists the database's tables whenever the field is entered, so the list is filled before
		''' it opens; the columns below likewise list the columns of the table named.
		''' </summary>
		Private Sub cbTable_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cbTable.Enter
			Try
				ListItems(cbTable, CreateDatabaseConnection().GetTables())
			Catch ex As Exception
				Utilities.ShowError(ex)
			End Try
		End Sub

		Private Sub cbColumn_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cbIdColumn.Enter, cbTemplateColumn.Enter, cbHashColumn.Enter
			Try
				ListItems(CType(sender, ComboBox), CreateDatabaseConnection().GetColumns(cbTable.Text))
			Catch ex As Exception
				Utilities.ShowError(ex)
			End Try
		End Sub

		Private Sub btnCheckServer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCheckServer.Click
			Dim server As MatchingServerConnection = CreateServerConnection()
			If ClusterClient.Instance.CheckServerConnection(server) Then
				Utilities.ShowInformation("Connection to the matching server succeeded.")
			Else
				Utilities.ShowError("Could not connect to the matching server at {0} (client port {1}, admin port {2}).", server.Address, server.ClientPort, server.AdminPort)
			End If
		End Sub

		Private Sub btnCheckDatabase_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCheckDatabase.Click
			Dim succeeded As Boolean
			Try
				succeeded = CreateDatabaseConnection().CheckConnection()
			Catch ex As Exception
				Utilities.ShowError(ex)
				Return
			End Try
			If succeeded Then
				Utilities.ShowInformation("Connection to the database succeeded.")
			Else
				Utilities.ShowError("Could not connect to the database.")
			End If
		End Sub

		''' <summary>
		''' Saves the settings and applies them the way the program's start does.
		''' </summary>
		Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
			StoreControls()
			_settings.Save()
			Settings.Default.Reload()
			ApplySettings()
			Program.LoadSettings()
		End Sub
	End Class
End Namespace
