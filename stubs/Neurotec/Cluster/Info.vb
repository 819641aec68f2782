' Stands in for the SDK's cluster records (Neurotec.Cluster): what the server reports about its nodes, tasks and results.
Namespace Neurotec.Cluster
	''' <summary>
	''' One hit of a matching task. md holds the saved NMatchingDetails (only in Details mode).
	''' </summary>
	Public Class ClusterResults
		Public id As String
		Public similarity As Integer
		Public md As Byte()
	End Class

	''' <summary>
	''' A matching node of the server and the templates it holds.
	''' </summary>
	Public Class NodeInfo
		Public id As Integer
		Public running As Boolean
		Public templateCount As Integer
	End Class

	''' <summary>
	''' A matching task held by the server; progress is 100 when its results are ready, -1 when it failed.
	''' </summary>
	Public Class TaskInfo
		Public taskId As Integer
		Public mode As ClusterTaskMode
		Public query As String
		Public progress As Integer
		Public resultCount As Integer
	End Class

	Public Class TaskShortInfo
		Public taskId As Integer
		Public progress As Integer
	End Class

	Public Class ClusterServerStatus
		Public nodeCount As Integer
		Public runningNodeCount As Integer
		Public templateCount As Integer
		Public taskCount As Integer
	End Class
End Namespace
