' Stands in for the SDK's cluster enums (Neurotec.Cluster); the values are the stand-in's own.
Namespace Neurotec.Cluster
	''' <summary>
	''' The outcome of a request: Success, or why the server (or the link to it) failed it.
	''' </summary>
	Public Enum ClusterStatusCode
		Success = 0
		''' <summary>An unknown or malformed request, or one sent to the wrong port.</summary>
		InvalidPacket = 1
		''' <summary>The connection broke or the server sent no answer.</summary>
		CommunicationError = 2
		TaskNotFound = 3
		NodeNotFound = 4
		''' <summary>The server has no database, or reading it failed.</summary>
		DatabaseError = 5
	End Enum

	''' <summary>
	''' Normal: every match, best first. Details: the same with matching details. First: stops at the first match.
	''' </summary>
	Public Enum ClusterTaskMode
		Normal = 0
		Details = 1
		First = 2
	End Enum

	''' <summary>
	''' The state of an insert or delete task as a whole.
	''' </summary>
	Public Enum ClusterInsertDeleteResult
		Success = 0
		Pending = 1
		''' <summary>Some templates failed.</summary>
		Warning = 2
		''' <summary>Every template failed.</summary>
		[Error] = 3
		''' <summary>No node is running.</summary>
		ServerNotReady = 4
	End Enum

	''' <summary>
	''' The outcome for one template of an insert or delete task.
	''' </summary>
	Public Enum ClusterInsertDeleteStatus
		Success = 0
		AlreadyExists = 1
		NotFound = 2
		InvalidTemplate = 3
	End Enum

	''' <summary>
	''' The kind of a packet; an answer carries the kind of its request.
	''' </summary>
	Public Enum ClusterPacketType
		NodesInfo
		ServerInfo
		ResultsInfo
		TasksInfo
		TasksShortInfo
		UpdateDatabaseIds
		DatabaseFlush
		DatabaseUpdate
		ServerStart
		ServerKill
		NodeStop
		NodeKill
		InsertTemplates
		InsertRequest
		DeleteTemplates
		DeleteRequest
		''' <summary>The client port's packets follow.</summary>
		Task
		ProgressRequest
		ResultRequest
		ResultDelete
	End Enum
End Namespace
