' Part of the matching server stand-in: its state (nodes, gallery, tasks) and the answer to every request.
Imports System.Threading
Imports Neurotec.Biometrics
Imports Neurotec.Cluster

''' <summary>
''' Holds the nodes, the gallery (ids and saved templates, in the order they came) and the tasks,
''' and answers each request from them under one lock. Matching, insert and delete tasks run on
''' threads of their own; a task is refused when no node runs.
''' </summary>
Public Class Server
	Private Const NodeCount As Integer = 2

	''' <summary>
	''' An insert or delete task: its result and one status and error text per template.
	''' </summary>
	Private Class ChangeTask
		Public Result As ClusterInsertDeleteResult = ClusterInsertDeleteResult.Pending
		Public Statuses As ClusterInsertDeleteStatus()
		Public Errors As String()
	End Class

	Private ReadOnly _lock As New Object()
	Private ReadOnly _table As TemplateTable
	Private ReadOnly _gallery As New List(Of KeyValuePair(Of String, Byte()))()
	Private ReadOnly _nodes As New List(Of NodeInfo)()
	Private ReadOnly _tasks As New SortedDictionary(Of Integer, TaskInfo)()
	Private ReadOnly _results As New Dictionary(Of Integer, ClusterResults())()
	Private ReadOnly _changeTasks As New Dictionary(Of Integer, ChangeTask)()
	Private _lastTaskId As Integer

	''' <summary>
	''' Starts the nodes and reads the whole table, if there is one; a table that cannot be read
	''' yet leaves the gallery empty.
	''' </summary>
	Public Sub New(ByVal table As TemplateTable)
		_table = table
		StartNodes()
		If table Is Nothing Then Return
		Try
			_gallery.AddRange(table.Read(Nothing))
		Catch ex As Exception
			Console.Error.WriteLine("Could not read the database: {0}", ex.Message)
		End Try
	End Sub

	Public ReadOnly Property TemplateCount() As Integer
		Get
			SyncLock _lock
				Return _gallery.Count
			End SyncLock
		End Get
	End Property

	''' <summary>
	''' The answer to request: its type, a status, then the values asked for. Admin requests are
	''' answered on the admin port only, task requests on the client port only; a request that
	''' cannot be read is answered InvalidPacket.
	''' </summary>
	Public Function Handle(ByVal request As Packet, ByVal admin As Boolean) As Packet
		If admin = (request.Type >= ClusterPacketType.Task) Then Return Answer(request, ClusterStatusCode.InvalidPacket)
		Try
			Select Case request.Type
				Case ClusterPacketType.UpdateDatabaseIds, ClusterPacketType.DatabaseUpdate
					If _table Is Nothing Then Return Answer(request, ClusterStatusCode.DatabaseError)
					Dim ids As String() = If(request.Type = ClusterPacketType.DatabaseUpdate, Nothing, request.GetValue(Of String())(0))
					Dim rows As List(Of KeyValuePair(Of String, Byte()))
					Try
						rows = _table.Read(ids)
					Catch ex As Exception
						Console.Error.WriteLine("Could not read the database: {0}", ex.Message)
						Return Answer(request, ClusterStatusCode.DatabaseError)
					End Try
					SyncLock _lock
						_gallery.RemoveAll(Function(entry) ids Is Nothing OrElse ids.Contains(entry.Key))
						_gallery.AddRange(rows)
					End SyncLock
					Return Answer(request, ClusterStatusCode.Success)
			End Select
			SyncLock _lock
				Return HandleLocked(request)
			End SyncLock
		Catch ex As Exception
			Return Answer(request, ClusterStatusCode.InvalidPacket)
		End Try
	End Function

	Private Function HandleLocked(ByVal request As Packet) As Packet
		Select Case request.Type
			Case ClusterPacketType.NodesInfo
				Return Answer(request, ClusterStatusCode.Success, _nodes.Select(Function(n) New NodeInfo With {.id = n.id, .running = n.running, .templateCount = If(n.running, _gallery.Count, 0)}).ToArray())
			Case ClusterPacketType.ServerInfo
				Return Answer(request, ClusterStatusCode.Success, New ClusterServerStatus With {.nodeCount = _nodes.Count, .runningNodeCount = _nodes.Where(Function(n) n.running).Count(), .templateCount = _gallery.Count, .taskCount = _tasks.Count})
			Case ClusterPacketType.ResultsInfo
				Return Answer(request, ClusterStatusCode.Success, _tasks.Values.Where(Function(t) t.progress = 100).Select(Function(t) t.taskId).ToArray())
			Case ClusterPacketType.TasksInfo
				Return Answer(request, ClusterStatusCode.Success, _tasks.Values.Select(Function(t) New TaskInfo With {.taskId = t.taskId, .mode = t.mode, .query = t.query, .progress = t.progress, .resultCount = t.resultCount}).ToArray())
			Case ClusterPacketType.TasksShortInfo
				Return Answer(request, ClusterStatusCode.Success, _tasks.Values.Select(Function(t) New TaskShortInfo With {.taskId = t.taskId, .progress = t.progress}).ToArray())
			Case ClusterPacketType.DatabaseFlush
				_gallery.Clear()
			Case ClusterPacketType.ServerStart
				StartNodes()
			Case ClusterPacketType.ServerKill
				_nodes.Clear()
			Case ClusterPacketType.NodeStop, ClusterPacketType.NodeKill
				' Node 0 stands for every node.
				Dim id As Integer = request.GetValue(Of Integer)(0)
				Dim nodes As NodeInfo() = _nodes.Where(Function(n) id = 0 OrElse n.id = id).ToArray()
				If nodes.Length = 0 Then Return Answer(request, ClusterStatusCode.NodeNotFound)
				For Each node As NodeInfo In nodes
					If request.Type = ClusterPacketType.NodeStop Then node.running = False Else _nodes.Remove(node)
				Next
			Case ClusterPacketType.InsertTemplates, ClusterPacketType.DeleteTemplates
				Dim ids As String() = request.GetValue(Of String())(0)
				Dim templates As Byte()() = If(request.Type = ClusterPacketType.InsertTemplates, request.GetValue(Of Byte()())(1), Nothing)
				Dim task As New ChangeTask()
				_lastTaskId += 1
				_changeTasks(_lastTaskId) = task
				ThreadPool.QueueUserWorkItem(Sub(state) Change(task, ids, templates))
				Return Answer(request, ClusterStatusCode.Success, _lastTaskId)
			Case ClusterPacketType.InsertRequest, ClusterPacketType.DeleteRequest
				Dim id As Integer = request.GetValue(Of Integer)(0)
				Dim task As ChangeTask = Nothing
				If Not _changeTasks.TryGetValue(id, task) Then Return Answer(request, ClusterStatusCode.TaskNotFound)
				If task.Result <> ClusterInsertDeleteResult.Pending Then _changeTasks.Remove(id)
				Return Answer(request, ClusterStatusCode.Success, task.Result, task.Statuses, task.Errors)
			Case ClusterPacketType.Task
				If Not _nodes.Any(Function(n) n.running) Then Return Answer(request, ClusterStatusCode.Success, -1)
				_lastTaskId += 1
				Dim task As New TaskInfo With {.taskId = _lastTaskId, .mode = request.GetValue(Of ClusterTaskMode)(0), .query = request.GetValue(Of String)(2)}
				_tasks(task.taskId) = task
				Dim template As Byte() = request.GetValue(Of Byte())(1)
				Dim parameters As Byte() = request.GetValue(Of Byte())(3)
				Dim limit As Integer = request.GetValue(Of Integer)(4)
				ThreadPool.QueueUserWorkItem(Sub(state) Match(task, template, parameters, limit))
				Return Answer(request, ClusterStatusCode.Success, task.taskId)
			Case ClusterPacketType.ProgressRequest, ClusterPacketType.ResultRequest, ClusterPacketType.ResultDelete
				Dim task As TaskInfo = Nothing
				If Not _tasks.TryGetValue(request.GetValue(Of Integer)(0), task) Then Return Answer(request, ClusterStatusCode.TaskNotFound)
				If request.Type = ClusterPacketType.ProgressRequest Then Return Answer(request, ClusterStatusCode.Success, task.progress, task.resultCount)
				If request.Type = ClusterPacketType.ResultDelete Then
					_tasks.Remove(task.taskId)
					_results.Remove(task.taskId)
				ElseIf task.progress <> 100 Then
					Return Answer(request, ClusterStatusCode.Success, String.Format("Task {0} has no results yet.", task.taskId), New ClusterResults() {})
				Else
					' first is 1-based.
					Return Answer(request, ClusterStatusCode.Success, "", _results(task.taskId).Skip(request.GetValue(Of Integer)(1) - 1).Take(request.GetValue(Of Integer)(2)).ToArray())
				End If
			Case Else
				Return Answer(request, ClusterStatusCode.InvalidPacket)
		End Select
		Return Answer(request, ClusterStatusCode.Success)
	End Function

	''' <summary>
	''' values: the status, then what was asked for.
	''' </summary>
	Private Shared Function Answer(ByVal request As Packet, ByVal ParamArray values() As Object) As Packet
		Return New Packet(request.Type, values)
	End Function

	Private Sub StartNodes()
		_nodes.Clear()
		For id As Integer = 1 To NodeCount
			_nodes.Add(New NodeInfo With {.id = id, .running = True})
		Next
	End Sub

	''' <summary>
	''' Inserts (templates given) or deletes the ids in the gallery. An insert refuses ids already
	''' there and bytes that are no template; a delete refuses ids not there.
	''' </summary>
	Private Sub Change(ByVal task As ChangeTask, ByVal ids As String(), ByVal templates As Byte()())
		Dim statuses(ids.Length - 1) As ClusterInsertDeleteStatus
		Dim errors(ids.Length - 1) As String
		Dim result As ClusterInsertDeleteResult
		SyncLock _lock
			If Not _nodes.Any(Function(n) n.running) Then
				result = ClusterInsertDeleteResult.ServerNotReady
			Else
				For i As Integer = 0 To ids.Length - 1
					Dim id As String = ids(i)
					Dim index As Integer = _gallery.FindIndex(Function(entry) entry.Key = id)
					errors(i) = ""
					If templates Is Nothing Then
						If index < 0 Then
							statuses(i) = ClusterInsertDeleteStatus.NotFound
							errors(i) = String.Format("No template with id {0}.", id)
						Else
							_gallery.RemoveAt(index)
						End If
					ElseIf index >= 0 Then
						statuses(i) = ClusterInsertDeleteStatus.AlreadyExists
						errors(i) = String.Format("A template with id {0} already exists.", id)
					Else
						Try
							Call New NTemplate(templates(i)).Dispose()
							_gallery.Add(New KeyValuePair(Of String, Byte())(id, templates(i)))
						Catch ex As Exception
							statuses(i) = ClusterInsertDeleteStatus.InvalidTemplate
							errors(i) = ex.Message
						End Try
					End If
				Next
				Dim failed As Integer = statuses.Count(Function(s) s <> ClusterInsertDeleteStatus.Success)
				result = If(failed = 0, ClusterInsertDeleteResult.Success, If(failed = ids.Length, ClusterInsertDeleteResult.Error, ClusterInsertDeleteResult.Warning))
			End If
			task.Statuses = statuses
			task.Errors = errors
			task.Result = result
		End SyncLock
	End Sub

	''' <summary>
	''' Verifies the probe against each gallery template with the task's parameters. Hits (score
	''' above 0) are kept best first, at most limit of them (no limit when 0 or less); First stops
	''' at the first hit and only Details keeps the matching details. Progress runs to 100 when the
	''' results are ready, -1 when matching failed.
	''' </summary>
	Private Sub Match(ByVal task As TaskInfo, ByVal template As Byte(), ByVal parameters As Byte(), ByVal limit As Integer)
		Try
			Dim gallery As KeyValuePair(Of String, Byte())()
			SyncLock _lock
				gallery = _gallery.ToArray()
			End SyncLock
			Dim results As New List(Of ClusterResults)()
			Using matcher As New NMatcher()
				If parameters IsNot Nothing Then Call New MatchingParameters(parameters).ApplyTo(matcher)
				For i As Integer = 0 To gallery.Length - 1
					Dim details As NMatchingDetails = Nothing
					Dim score As Integer = matcher.Verify(template, gallery(i).Value, details)
					If score > 0 Then
						results.Add(New ClusterResults With {.id = gallery(i).Key, .similarity = score, .md = If(task.mode = ClusterTaskMode.Details, details.Save().ToByteArray(), Nothing)})
						If task.mode = ClusterTaskMode.First Then Exit For
					End If
					SyncLock _lock
						task.progress = (i + 1) * 99 \ gallery.Length
					End SyncLock
				Next
			End Using
			Dim best As IEnumerable(Of ClusterResults) = results.OrderByDescending(Function(r) r.similarity)
			SyncLock _lock
				_results(task.taskId) = If(limit > 0, best.Take(limit), best).ToArray()
				task.resultCount = _results(task.taskId).Length
				task.progress = 100
			End SyncLock
		Catch ex As Exception
			Console.Error.WriteLine("Task {0} failed: {1}", task.taskId, ex.Message)
			SyncLock _lock
				task.progress = -1
			End SyncLock
		End Try
	End Sub
End Class
