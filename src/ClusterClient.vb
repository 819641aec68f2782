' Acts as a single shared client for a matching cluster server and its template database. It holds
' one chosen server connection and one chosen database connection. Each server call opens its own
' Communication on the admin or client port and closes it afterwards. Admin commands build an
' AdminPacket, send it through SendPacket or SendReceivePacket, and turn any non-success
' ClusterStatusCode into an exception via CheckClusterStatusCode. Matching takes two calls:
' StartMatchingTask submits a task and returns a MatchingTask holding its id, then
' WaitMatchingTaskResult polls progress, collects the results and releases them on the server.
' SetServerConnection must come before any server call, and SetDatabaseConnection before enrolling
' or deleting templates.
Imports System.Threading
Imports System.Text
Imports Neurotec.Cluster
Imports Neurotec.Biometrics

Public Class ClusterClient

#Region "'ClusterClient' singleton class"
    ''' <summary>
    ''' The constructor is private, so the shared _instance initializer is the only way an object is
    ''' created. It registers one prototype connection per database type, and the order of
    ''' registration sets the order GetAvailableDatabaseTypes reports. Subscribing here forwards
    ''' DatabaseChanged from these prototypes to OnDatabaseChanged, which in turn needs
    ''' _serverConnection to be set already.
    ''' </summary>
    Private Sub New()
        _availableDbConnections.Add(New SQLiteDatabaseConnection(ServerType.NServer))
        _availableDbConnections.Add(New SQLiteDatabaseConnection(ServerType.NClusterServer))
        _availableDbConnections.Add(New MySqlDatabaseConnection())
        _availableDbConnections.Add(New MsSqlDatabaseConnection())
        _availableDbConnections.Add(New OracleDatabaseConnection())
        _availableDbConnections.Add(New PostgresDatabaseConnection())
        _availableDbConnections.Add(New OdbcDatabaseConnection())
        _availableDbConnections.Add(New AcceleratorDatabaseConnection())

        For Each dbConnection As DatabaseConnection In _availableDbConnections
            AddHandler dbConnection.DatabaseChanged, AddressOf OnDatabaseChanged
        Next
    End Sub

    ''' <summary>
    ''' Always returns the one object built when the class is first used; there is no way to replace
    ''' it.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As ClusterClient
        Get
            Return _instance
        End Get
    End Property
#End Region

#Region "Data members"
    ''' <summary>
    ''' Stays Nothing until SetServerConnection is called. Every server method and ServerAddress
    ''' dereference it without a check, so calling them first throws a NullReferenceException.
    ''' </summary>
    Private _serverConnection As MatchingServerConnection
    ''' <summary>
    ''' The database that EnrollTemplate and DeleteTemplate write to. It is replaced or cleared only
    ''' through SetDatabaseConnection.
    ''' </summary>
    Private _dbConnection As DatabaseConnection
    ''' <summary>
    ''' Prototype connections, one per supported type, looked up by Name. They are cloned or handed
    ''' out, but never removed.
    ''' </summary>
    Private ReadOnly _availableDbConnections As New List(Of DatabaseConnection)()
    ''' <summary>
    ''' Filled by SetDatabaseConnection with the table columns that are not the id, template or hash
    ''' column.
    ''' </summary>
    Private ReadOnly _customDataFields As New List(Of String)()
    ''' <summary>
    ''' Caps the progress polls in WaitMatchingTaskResult. With a 100 ms sleep between polls, 10000
    ''' polls is about 10000 × 0.1 s = 1000 s, roughly 16.7 minutes, plus the time each round trip
    ''' takes.
    ''' </summary>
    Private Const WaitTaskMaxRetries As Integer = 10000
    Public Event IdentificationProgressChanged As IdentificationProgressDelegate
    ''' <summary>
    ''' Starts at -1 so that the first report, even 0 percent, is raised. It is never reset, so its
    ''' value carries over from one matching task to the next.
    ''' </summary>
    Private _lastPercent As Integer = -1
    Private Shared ReadOnly _instance As New ClusterClient()
#End Region

#Region "Class properties"

    ''' <summary>
    ''' Returns a read-only view over the live list rather than a copy, so it reflects the next
    ''' SetDatabaseConnection call.
    ''' </summary>
    Public ReadOnly Property CustomDataFields() As ICollection(Of String)
        Get
            Return _customDataFields.AsReadOnly()
        End Get
    End Property
#End Region

#Region "Class methods"

    ''' <summary>
    ''' Probes the connection passed in, not the stored one, with a nodes-info request. It returns
    ''' True only when a reply arrives and it decodes with Success. Any exception, including a
    ''' failed connect, gives False. The Finally block destroys both packets on every return path.
    ''' </summary>
    Public Function CheckServerConnection(ByVal conn As MatchingServerConnection) As Boolean
        Dim packet As AdminPacket = Nothing
        Dim packetReceived As AdminPacketReceived = Nothing
        Try
            packet = AdminPacket.CreatePacket_NodesInfoRequest()

            packetReceived = SendReceivePacket(conn, packet)
            If packetReceived IsNot Nothing Then
                Dim nodesInfoList As NodeInfo() = Nothing
                Dim statusCode = packetReceived.GetNodesInfo(nodesInfoList)
                If statusCode = ClusterStatusCode.Success Then
                    Return True
                End If
            End If
        Catch
            Return False
        Finally
            If packetReceived IsNot Nothing Then
                packetReceived.DestroyPacket()
                packetReceived = Nothing
            End If
            If packet IsNot Nothing Then
                packet.DestroyPacket()
                packet = Nothing
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Only stores the reference; nothing is checked or contacted until a later call uses it.
    ''' </summary>
    Public Sub SetServerConnection(ByVal conn As MatchingServerConnection)
        _serverConnection = conn
    End Sub

    Public ReadOnly Property ServerAddress() As String
        Get
            Return _serverConnection.Address
        End Get
    End Property

    ''' <summary>
    ''' Copies the prototype names in registration order. An empty list sizes the array with upper
    ''' bound -1, which gives a zero-length array. With the eight prototypes above, the upper bound
    ''' is 7.
    ''' </summary>
    Public Function GetAvailableDatabaseTypes() As String()
        Dim types As String() = New String(_availableDbConnections.Count - 1) {}
        For i As Integer = 0 To types.Length - 1
            types(i) = _availableDbConnections.Item(i).Name
        Next
        Return types
    End Function

    ''' <summary>
    ''' Returns a clone, so the caller can change its settings without touching the prototype. If no
    ''' name matches, it returns Nothing. If two names were equal, the first registered would win.
    ''' </summary>
    Public Function StartDatabaseConnection(ByVal connectionType As String) As DatabaseConnection
        For Each connection As DatabaseConnection In _availableDbConnections
            If connection.Name = connectionType Then
                Return DirectCast(connection.Clone(), DatabaseConnection)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike StartDatabaseConnection, this returns the shared prototype itself. Any change the
    ''' caller makes to it shows up in every later clone made by StartDatabaseConnection.
    ''' </summary>
    Public Function GetDefaultDatabaseConnection(ByVal connectionType As String) As DatabaseConnection
        For Each connection As DatabaseConnection In _availableDbConnections
            If connection.Name = connectionType Then
                Return connection
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Clears the custom fields first, so passing Nothing leaves an empty list. The connection is
    ''' stored even if reading its columns fails. That failure is swallowed, which can leave the
    ''' list empty or partly filled.
    ''' </summary>
    Public Sub SetDatabaseConnection(ByVal dbConnection As DatabaseConnection)
        _customDataFields.Clear()
        _dbConnection = dbConnection
        If _dbConnection IsNot Nothing Then
            Try
                Dim columns As String() = _dbConnection.GetColumns(_dbConnection.Table)
                For Each column As String In columns
                    ' For example, a table with the id column, the template column, the hash
                    ' column and one extra column yields a list holding only that extra column.
                    If column <> _dbConnection.IdColumnName AndAlso column <> _dbConnection.TemplateColumnName AndAlso column <> _dbConnection.HashColumnName Then
                        _customDataFields.Add(column)
                    End If
                Next
            Catch
            End Try
        End If
    End Sub

    Public Sub EnrollTemplate(ByVal templateId As String, ByVal packetTemplate As Byte(), ByVal customFields As Dictionary(Of String, String))
        Try
            ' Replaces Nothing with an empty dictionary, so the database connection always
            ' receives a dictionary.
            If customFields Is Nothing Then
                customFields = New Dictionary(Of String, String)()
            End If
            _dbConnection.EnrollTemplate(templateId, packetTemplate, customFields)
        Catch ex As Exception
            ' Includes ex.ToString(), so the message carries the inner exception type and stack
            ' trace. DeleteTemplate includes only ex.Message.
            Throw New Exception("Person enrollment was not completed." & vbCrLf & "Reason: " & ex.ToString())
        End Try
    End Sub


    Public Sub DeleteTemplate(ByVal ids As String())
        Try
            _dbConnection.DeleteTemplates(ids)
        Catch ex As Exception
            Throw New Exception("There was an error deleting templates." & vbCrLf & "Reason: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the ids from the change event to the server as an UpdateDatabaseIDs admin packet on
    ''' the admin port. It does not wait for a reply. A failed connect or a non-success send status
    ''' is wrapped and rethrown to whichever code raised DatabaseChanged. The Finally block always
    ''' destroys the packet and closes the communication.
    ''' </summary>
    Private Sub OnDatabaseChanged(ByVal sender As Object, ByVal args As DatabaseConnection.DatabaseChangedArgs)
        Dim communication As Communication = Nothing
        Dim packet As AdminPacket = Nothing
        Try
            packet = AdminPacket.CreatePacket_UpdateDatabaseIDs(args.Ids)

            Dim result As ClusterStatusCode = ClusterStatusCode.Success
            communication = New Communication(_serverConnection.Address, _serverConnection.AdminPort)

            result = communication.SendPacket(packet)
            If result <> ClusterStatusCode.Success Then
                Throw New Exception(String.Format("Error occured while sending update to server." & vbLf & "Error: {0}", result))
            End If
        Catch ex As Exception
            Throw New Exception("Person enrollment was not completed.", ex)
        Finally
            If packet IsNot Nothing Then
                packet.DestroyPacket()
                packet = Nothing
            End If
            If communication IsNot Nothing Then
                communication.Close()
                communication = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The task packet is created before the Try, so if creation fails that exception escapes
    ''' unwrapped. Any failure inside the Try, including the refusal and task-id errors thrown
    ''' there, is rewrapped with the "Error while sending matching task." prefix. The Finally block
    ''' destroys the task packet and closes the client-port connection on every path.
    ''' </summary>
    Public Function StartMatchingTask(ByVal template() As Byte, ByVal query As String, ByVal taskMode As ClusterTaskMode, ByVal matchingParams As MatchingParameters, ByVal resultsLimit As Integer) As ClusterClient.MatchingTask
        Dim newTask As ClientPacket = ClientPacket.CreateTask(taskMode, template, query, matchingParams, resultsLimit)
        Dim comm As Communication = Nothing
        Dim taskId As Integer

        Try
            Try
                comm = New Communication(_serverConnection.Address, _serverConnection.ClientPort)
            Catch
                Throw New Exception("Could not connect to server. Please check if server is running and is configured properly.")
            End Try

            Dim received As ClientPacketReceived = Nothing
            Dim result As ClusterStatusCode = comm.SendReceivePacket(newTask, received)

            If result <> ClusterStatusCode.Success Then
                Throw New Exception(String.Format("Error while communicating with server." & Environment.NewLine & "Result: {0}", result))
            End If

            ' The reply is destroyed right after the id is read, before the id is checked.
            Dim resultTaskId As ClusterStatusCode = received.GetTaskID(taskId)
            received.DestroyPacket()

            If resultTaskId = ClusterStatusCode.Success Then
                ' A task id of -1 in an otherwise successful reply means the cluster did not
                ' accept the task.
                If taskId <> -1 Then
                    ' The returned task starts as Running with no results. WaitMatchingTaskResult
                    ' fills it in later.
                    Dim matchTask As New MatchingTask()
                    matchTask.taskId = taskId
                    matchTask.state = MatchingTask.TaskState.Running
                    matchTask.results = Nothing
                    Return matchTask
                Else
                    Throw New Exception("Cluster refused task.")
                End If

            Else
                Throw New Exception(String.Format("Unable to get task ID. Result: {0}.", resultTaskId))
            End If
        Catch e As Exception
            Throw New Exception("Error while sending matching task." & vbLf & e.Message)
        Finally
            newTask.DestroyPacket()
            If comm IsNot Nothing Then
                comm.Close()
                comm = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns early when no handler is attached, checked through the event's hidden backing field.
    ''' It also returns when the percentage equals the last one raised, so repeated polls at the
    ''' same progress raise one event only.
    ''' </summary>
    Protected Sub OnIdentificationProgressChanged(ByVal percents As Integer, ByVal templatesFound As Integer)
        If IdentificationProgressChangedEvent Is Nothing OrElse _lastPercent = percents Then
            Return
        End If
        RaiseEvent IdentificationProgressChanged(percents, templatesFound)
        _lastPercent = percents
    End Sub

    ''' <summary>
    ''' Keeps one client-port connection open for the whole wait. It polls until the progress
    ''' reaches 100, fetches the results into matchingTask.results, and then asks the server to
    ''' delete them. On success it returns the result count and marks the task Finished. Every
    ''' failure, including a timeout, is caught; the state becomes Error, msg gets the exception
    ''' message, and the function returns -1 instead of throwing.
    ''' </summary>
    Public Function WaitMatchingTaskResult(ByVal matchingTask As MatchingTask) As Integer
        Dim progress As Integer = 0
        Dim resultCount As Integer = 0
        Dim comm As Communication = Nothing
        Try
            Try
                comm = New Communication(_serverConnection.Address, _serverConnection.ClientPort)
            Catch
                Throw New Exception("Could not connect to server. Please check if server is running and is configured properly.")
            End Try
            Dim result As ClusterStatusCode
            Dim progressRequest As ClientPacket
            Dim resultDelete As ClientPacket
            Dim resultRequest As ClientPacket
            Dim received As ClientPacketReceived
            Dim errMsg As String
            Dim retryCounter As Integer = 0

            Do
                ' A fresh progress packet is built on each pass and destroyed before its status is
                ' checked, so a failed send does not leave it alive.
                progressRequest = ClientPacket.CreateProgressRequest(matchingTask.taskId)
                Dim progressResponse As ClientPacketReceived = Nothing
                result = comm.SendReceivePacket(progressRequest, progressResponse)

                progressRequest.DestroyPacket()
                CheckClusterStatusCode(result)

                result = progressResponse.GetTaskProgress(progress, resultCount)

                progressResponse.DestroyPacket()
                CheckClusterStatusCode(result)

                ' A negative progress means the server gave up on the task. For example, the polls
                ' 20, 60, 100 raise events for 20 and 60 only, sleep twice, and leave the loop on
                ' the third pass with resultCount taken from that last reply.
                If progress < 0 Then
                    matchingTask.state = ClusterClient.MatchingTask.TaskState.[Error]
                    matchingTask.msg = "Server failed to process task."
                    Return -1
                ElseIf progress <> 100 Then
                    OnIdentificationProgressChanged(progress, 0)
                    Thread.Sleep(100)
                End If
                retryCounter += 1
            Loop While progress <> 100 AndAlso retryCounter < WaitTaskMaxRetries

            ' Reaching the retry cap without 100 percent ends up in the Catch below, so the caller
            ' sees -1 and the message "Failed to get task results: Timeout".
            If progress <> 100 Then
                Throw New Exception("Failed to get task results: Timeout")
            End If
            ' The count comes from the final progress reply, so the request asks for the number of
            ' results the server reported when it finished.
            resultRequest = ClientPacket.CreateResultRequest(matchingTask.taskId, 1, resultCount)
            received = Nothing
            result = comm.SendReceivePacket(resultRequest, received)

            resultRequest.DestroyPacket()
            CheckClusterStatusCode(result)

            errMsg = ""
            ' A non-empty error string is treated as failure only when it was read successfully.
            ' If reading it fails, the code moves on and still tries to read the results.
            result = received.GetResultsErrorString(errMsg)
            If result = ClusterStatusCode.Success Then
                If errMsg <> "" Then
                    received.DestroyPacket()
                    Throw New Exception(errMsg)
                End If
            End If
            result = received.GetResults(matchingTask.results)
            received.DestroyPacket()
            CheckClusterStatusCode(result)

            ' The delete request is sent only after the results have been copied into
            ' matchingTask. Its send status is not inspected, so the task is marked Finished
            ' either way.
            resultDelete = ClientPacket.CreateResultDelete(matchingTask.taskId)

            comm.SendPacket(resultDelete)
            resultDelete.DestroyPacket()
            matchingTask.state = ClusterClient.MatchingTask.TaskState.Finished

            Return resultCount
        Catch ex As Exception
            matchingTask.state = ClusterClient.MatchingTask.TaskState.[Error]
            matchingTask.msg = ex.Message
            Return -1
        Finally
            If comm IsNot Nothing Then
                comm.Close()
                comm = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' This command and the stop, kill, flush and update commands below send one admin packet and
    ''' read no reply. Only the send status is checked, and a non-success status throws from
    ''' CheckClusterStatusCode.
    ''' </summary>
    Public Sub StartServer()
        Dim packet As AdminPacket = AdminPacket.CreatePacket_ServerStart()
        SendPacket(_serverConnection, packet)
    End Sub

    ''' <summary>
    ''' Stops all nodes on server. 
    ''' </summary>
    Public Sub StopServer()
        Dim packet As AdminPacket = AdminPacket.CreatePacket_NodeStop(0)
        SendPacket(_serverConnection, packet)
    End Sub

    ''' <summary>
    ''' Uses the same NodeStop builder as StopServer, but with the given node id instead of 0.
    ''' </summary>
    Public Sub StopNode(ByVal nodeId As Integer)
        Dim packet As AdminPacket = AdminPacket.CreatePacket_NodeStop(nodeId)
        SendPacket(_serverConnection, packet)
    End Sub

    Public Sub KillServer()
        Dim packet As AdminPacket = AdminPacket.CreatePacket_ServerKill()
        SendPacket(_serverConnection, packet)
    End Sub

    Public Sub KillNode(ByVal nodeId As Integer)
        Dim packet As AdminPacket = AdminPacket.CreatePacket_NodeKill(nodeId)
        SendPacket(_serverConnection, packet)
    End Sub

    ''' <summary>
    ''' Returns the id of every node listed in the nodes-info reply, with no filtering on node
    ''' state. A non-success decode throws. The Finally block destroys both packets whether the call
    ''' returns or throws.
    ''' </summary>
    Public Function GetRunningNodeList() As Integer()
        Dim packet As AdminPacket = Nothing
        Dim packetReceived As AdminPacketReceived = Nothing

        Try
            packet = AdminPacket.CreatePacket_NodesInfoRequest()

            packetReceived = SendReceivePacket(_serverConnection, packet)

            Dim nodeIDList As New List(Of Integer)

            If packetReceived IsNot Nothing Then
                Dim nodesInfoList As NodeInfo() = Nothing

                Dim statusCode = packetReceived.GetNodesInfo(nodesInfoList)

                CheckClusterStatusCode(statusCode)


                For Each node In nodesInfoList
                    nodeIDList.Add(node.id)
                Next
            End If

            Return nodeIDList.ToArray()
        Finally
            If packetReceived IsNot Nothing Then
                packetReceived.DestroyPacket()
                packetReceived = Nothing
            End If
            If packet IsNot Nothing Then
                packet.DestroyPacket()
                packet = Nothing
            End If
        End Try
    End Function


    Public Sub FlushDatabase()
        Dim packet As AdminPacket = AdminPacket.CreatePacket_DatabaseFlush()
        SendPacket(_serverConnection, packet)
    End Sub

    Public Sub UpdateDatabase()
        Dim packet As AdminPacket = AdminPacket.CreatePacket_DatabaseUpdate()
        SendPacket(_serverConnection, packet)
    End Sub

    ''' <summary>
    ''' Sends the same packet OnDatabaseChanged builds, but through SendPacket, so errors surface as
    ''' plain "Cluster error" exceptions without the wrapping.
    ''' </summary>
    Public Sub UpdateSelectedIds(ByVal ids As String())
        Dim packet As AdminPacket = AdminPacket.CreatePacket_UpdateDatabaseIDs(ids)
        SendPacket(_serverConnection, packet)
    End Sub

    ''' <summary>
    ''' Does one admin request and reply and decodes the server status from it. A non-success send
    ''' or decode status throws.
    ''' </summary>
    Public Function GetServerInfo() As ClusterServerStatus
        Dim serverInfoRequest As AdminPacket = AdminPacket.CreatePacket_ServerInfoRequest()
        Dim serverInfoResponse As AdminPacketReceived = SendReceivePacket(_serverConnection, serverInfoRequest)
        Dim csc As ClusterStatusCode
        Dim serverStatus As ClusterServerStatus

        csc = serverInfoResponse.GetServerInfo(serverStatus)

        CheckClusterStatusCode(csc)

        Return serverStatus
    End Function

    ''' <summary>
    ''' Follows the same request, reply, decode and check pattern as GetServerInfo, here for the
    ''' node list.
    ''' </summary>
    Public Function GetNodesInfo() As NodeInfo()
        Dim nodeInfoRequest As AdminPacket = AdminPacket.CreatePacket_NodesInfoRequest()
        Dim nodeInfoResponse As AdminPacketReceived = SendReceivePacket(_serverConnection, nodeInfoRequest)
        Dim nodesInfo As NodeInfo() = Nothing
        Dim result As ClusterStatusCode = nodeInfoResponse.GetNodesInfo(nodesInfo)

        CheckClusterStatusCode(result)
        Return nodesInfo
    End Function

    ''' <summary>
    ''' Decodes the results-info reply as an integer array.
    ''' </summary>
    Public Function GetResultsInfo() As Integer()
        Dim resultInfoRequest As AdminPacket = AdminPacket.CreatePacket_ResultsInfoRequest()
        Dim resultInfoResponse As AdminPacketReceived = SendReceivePacket(_serverConnection, resultInfoRequest)
        Dim results As Integer() = Nothing
        Dim result As ClusterStatusCode = resultInfoResponse.GetResults(results)

        CheckClusterStatusCode(result)
        Return results
    End Function

    ''' <summary>
    ''' Returns full task records. GetShortTasksInfo below uses a separate request type that yields
    ''' short records.
    ''' </summary>
    Public Function GetTasksInfo() As TaskInfo()
        Dim taskInfoRequest As AdminPacket = AdminPacket.CreatePacket_TasksInfoRequest()
        Dim taskInfoResponse As AdminPacketReceived = SendReceivePacket(_serverConnection, taskInfoRequest)
        Dim tasksInfo As TaskInfo() = Nothing
        Dim result As ClusterStatusCode = taskInfoResponse.GetTasksInfo(tasksInfo)

        CheckClusterStatusCode(result)
        Return tasksInfo
    End Function

    Public Function GetShortTasksInfo() As TaskShortInfo()
        Dim taskInfoRequest As AdminPacket = AdminPacket.CreatePacket_TasksShortInfoRequest()
        Dim taskInfoResponse As AdminPacketReceived = SendReceivePacket(_serverConnection, taskInfoRequest)
        Dim taskInfo As TaskShortInfo() = Nothing
        Dim result As ClusterStatusCode = taskInfoResponse.GetTasksShortInfo(taskInfo)

        CheckClusterStatusCode(result)
        Return taskInfo
    End Function

    ''' <summary>
    ''' Inserting is two-phase: the first reply carries an insert task id, then the method polls
    ''' that task every 100 ms until its result is no longer Pending. Unlike WaitMatchingTaskResult,
    ''' there is no retry cap. Any result other than Success or Pending throws a SampleException.
    ''' The outer Finally destroys the first request and its reply.
    ''' </summary>
    Public Sub DatabaseInsert(ByVal ids As String(), ByVal templates As Byte()())
        Dim insertRequest As AdminPacket = Nothing
        Dim insertResult As AdminPacketReceived = Nothing
        Dim result As ClusterStatusCode

        Try
            insertRequest = AdminPacket.CreatePacket_InsertTemplates(ids, templates)
            insertResult = SendReceivePacket(_serverConnection, insertRequest)

            Dim taskId As Integer
            result = insertResult.GetInsertTaskId(taskId)

            CheckClusterStatusCode(result)
            Dim res As ClusterInsertDeleteResult
            Do
                Dim insertTaskRequest As AdminPacket = Nothing
                Dim insertTaskResponse As AdminPacketReceived = Nothing

                ' Each poll creates and destroys its own packets in this inner Finally, so only
                ' one pair is alive per pass.
                Try
                    insertTaskRequest = AdminPacket.CreatePacket_InsertRequest(taskId)
                    insertTaskResponse = SendReceivePacket(_serverConnection, insertTaskRequest)
                    result = insertTaskResponse.GetInsertTaskResult(res)
                    CheckClusterStatusCode(result)

                    Select Case res
                        Case ClusterInsertDeleteResult.ServerNotReady
                            Throw New SampleException("Failed to complete insert task as server is not yet ready")
                        Case ClusterInsertDeleteResult.Pending
                            Thread.Sleep(100)
                        Case ClusterInsertDeleteResult.Error
                            Dim err As String = ""
                            ' For a whole-task error, the message is read at index 0. Its status
                            ' code is not checked, and an empty message becomes "N / A".
                            insertTaskResponse.GetInsertTaskError(0, err)
                            If err = String.Empty Then
                                err = "N / A"
                            End If
                            Throw New SampleException(String.Format("Failed to complete insert task. Reason: {0}", err))
                        Case ClusterInsertDeleteResult.Warning
                            Dim sb As New StringBuilder()
                            sb.AppendLine("Failed to insert some of the templates:")
                            Dim status As ClusterInsertDeleteStatus
                            ' Index i of the per-template status is paired with ids(i), so the
                            ' server's status order is assumed to follow the ids array. For
                            ' example, with ids "a", "b", "c" where only "b" failed without a
                            ' message, this appends "b: " and the status name. AppendFormat adds
                            ' no line break, so several failures run together on the line after
                            ' the heading.
                            For i As Integer = 0 To ids.Length - 1
                                result = insertTaskResponse.GetInsertTaskStatus(i, status)
                                CheckClusterStatusCode(result)
                                If status <> ClusterInsertDeleteStatus.Success Then
                                    Dim errorMessage As String = ""
                                    result = insertTaskResponse.GetInsertTaskError(i, errorMessage)
                                    CheckClusterStatusCode(result)
                                    If String.IsNullOrEmpty(errorMessage) Then
                                        errorMessage = status.ToString()
                                    End If
                                    sb.AppendFormat("{0}: {1}", ids(i), errorMessage)
                                End If
                            Next
                            Throw New SampleException(sb.ToString())
                        ' Success has no body. res is then not Pending, so the loop ends and the
                        ' method returns normally.
                        Case ClusterInsertDeleteResult.Success
                        Case Else
                            Throw New SampleException(String.Format("Error! Unknow status: {0}", res))
                    End Select
                Finally
                    If insertTaskResponse IsNot Nothing Then
                        insertTaskResponse.DestroyPacket()
                        insertTaskResponse = Nothing
                    End If
                    If insertTaskRequest IsNot Nothing Then
                        insertTaskRequest.DestroyPacket()
                        insertTaskRequest = Nothing
                    End If
                End Try
            Loop While res = ClusterInsertDeleteResult.Pending

        Finally
            If insertResult IsNot Nothing Then
                insertResult.DestroyPacket()
                insertResult = Nothing
            End If
            If insertRequest IsNot Nothing Then
                insertRequest.DestroyPacket()
                insertRequest = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same two-phase task and poll scheme as DatabaseInsert, on the delete packets, also
    ''' with no retry cap.
    ''' </summary>
    Public Sub DatabaseDelete(ByVal ids As String())
        Dim deleteRequest As AdminPacket = Nothing
        Dim deleteResult As AdminPacketReceived = Nothing
        Try
            deleteRequest = AdminPacket.CreatePacket_DeleteTemplates(ids)

            deleteResult = SendReceivePacket(_serverConnection, deleteRequest)
            Dim taskId As Integer
            Dim result As ClusterStatusCode = deleteResult.GetDeleteTaskId(taskId)

            CheckClusterStatusCode(result)

            Dim res As ClusterInsertDeleteResult = CType(-1, ClusterInsertDeleteResult)

            Do
                Dim deleteTaskRequest As AdminPacket = Nothing
                Dim deleteTaskResponse As AdminPacketReceived = Nothing
                Try
                    deleteTaskRequest = AdminPacket.CreatePacket_DeleteRequest(taskId)
                    deleteTaskResponse = SendReceivePacket(_serverConnection, deleteTaskRequest)

                    result = deleteTaskResponse.GetDeleteTaskResult(res)

                    CheckClusterStatusCode(result)

                    Select Case res
                        Case ClusterInsertDeleteResult.Pending
                            Thread.Sleep(100)
                            ' Continue Do jumps to the Loop While test. The inner Finally still
                            ' runs first to destroy this pass's packets, and because res is
                            ' Pending the loop goes round again.
                            Continue Do
                        Case ClusterInsertDeleteResult.Error
                            ' Unlike DatabaseInsert, no error text is read from the server here.
                            Throw New SampleException("Failed to complete delete task.")
                        Case ClusterInsertDeleteResult.Warning
                            Dim sb As New StringBuilder()
                            sb.AppendLine("Failed to delete some of the templates:")
                            Dim status As ClusterInsertDeleteStatus

                            For i As Integer = 0 To ids.Length - 1
                                result = deleteTaskResponse.GetDeleteTaskStatus(i, status)
                                CheckClusterStatusCode(result)

                                If status <> ClusterInsertDeleteStatus.Success Then
                                    Dim errorMessage As String = ""
                                    result = deleteTaskResponse.GetDeleteTaskError(i, errorMessage)
                                    CheckClusterStatusCode(result)

                                    If errorMessage Is Nothing OrElse errorMessage.Length = 0 Then
                                        errorMessage = status.ToString()
                                    End If

                                    sb.AppendFormat("{0}: {1}", ids(i), errorMessage)
                                End If
                            Next
                            Throw New SampleException(sb.ToString())
                        ' No Case Else exists here, so any result other than the four listed ends
                        ' the loop without an exception, whereas DatabaseInsert throws for unknown
                        ' values.
                        Case ClusterInsertDeleteResult.Success
                    End Select
                Finally
                    If deleteTaskResponse IsNot Nothing Then
                        deleteTaskResponse.DestroyPacket()
                        deleteTaskResponse = Nothing
                    End If
                    If deleteTaskRequest IsNot Nothing Then
                        deleteTaskRequest.DestroyPacket()
                        deleteTaskRequest = Nothing
                    End If
                End Try
            Loop While res = ClusterInsertDeleteResult.Pending
        Finally
            If deleteResult IsNot Nothing Then
                deleteResult.DestroyPacket()
                deleteResult = Nothing
            End If
            If deleteRequest IsNot Nothing Then
                deleteRequest.DestroyPacket()
                deleteRequest = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens a new admin-port connection for each call and closes it in Finally. It throws on a
    ''' non-success status or a missing reply. The caller owns the returned packet and is
    ''' responsible for destroying it.
    ''' </summary>
    Private Function SendReceivePacket(ByVal conn As MatchingServerConnection, ByVal packet As AdminPacket) As AdminPacketReceived
        Dim comm As Communication = Nothing
        Dim received As AdminPacketReceived = Nothing

        Try
            comm = New Communication(conn.Address, conn.AdminPort)
            ' Receive results
            Dim result = comm.SendReceivePacket(packet, received)
            CheckClusterStatusCode(result)
            If received Is Nothing Then
                Throw New Exception("Failed to receive result from server.")
            End If
            Return received
        Finally
            If comm IsNot Nothing Then
                comm.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Opens a new admin-port connection, sends the packet without reading a reply, and always
    ''' closes the connection. The caller keeps ownership of the packet.
    ''' </summary>
    Private Sub SendPacket(ByVal conn As MatchingServerConnection, ByVal packet As AdminPacket)
        Dim comm As Communication = Nothing
        Dim result As ClusterStatusCode = ClusterStatusCode.Success

        Try
            comm = New Communication(conn.Address, conn.AdminPort)
            result = comm.SendPacket(packet)
            CheckClusterStatusCode(result)
        Finally
            If comm IsNot Nothing Then
                comm.Close()
                comm = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Raises a plain Exception whose message is "Cluster error: " followed by the enum name.
    ''' Callers that catch it see only that text.
    ''' </summary>
    Private Sub CheckClusterStatusCode(ByVal statusCode As ClusterStatusCode)
        If statusCode <> ClusterStatusCode.Success Then
            Throw New Exception("Cluster error: " & statusCode.ToString())
        End If
    End Sub
#End Region

#Region "MatchingTask class"
    ''' <summary>
    ''' A mutable record shared between StartMatchingTask and WaitMatchingTaskResult. results is
    ''' filled only on the Finished path, and msg is set only when state becomes Error.
    ''' </summary>
    Public Class MatchingTask
        Public taskId As Integer
        Public state As TaskState
        Public results As ClusterResults()
        Public msg As String

        Public Enum TaskState
            Running
            Finished
            [Error]
        End Enum
    End Class
#End Region
End Class
