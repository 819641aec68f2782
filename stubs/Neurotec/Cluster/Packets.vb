' Stands in for the SDK's cluster packets (Neurotec.Cluster) in a length-prefixed binary format of the stand-in's own.
Imports System.IO
Imports System.Text

Namespace Neurotec.Cluster
	''' <summary>
	''' A request or an answer: its kind and a list of values. On the wire: an Int32 length, then
	''' the kind (Int32) and the values, each a tag byte (0 Nothing, 1 Int32, 2 String, 3 bytes,
	''' 4 list) and its data. Enums and Booleans travel as Int32; any other object as the list of
	''' its public fields. An answer's first value is its ClusterStatusCode.
	''' </summary>
	Public Class Packet
		Private ReadOnly _type As ClusterPacketType
		Private ReadOnly _values As Object()

		Public Sub New(ByVal type As ClusterPacketType, ByVal ParamArray values() As Object)
			_type = type
			_values = values
		End Sub

		''' <summary>
		''' Takes over the kind and values of an answer.
		''' </summary>
		Protected Sub New(ByVal answer As Packet)
			Me.New(answer._type, answer._values)
		End Sub

		Public ReadOnly Property Type() As ClusterPacketType
			Get
				Return _type
			End Get
		End Property

		''' <summary>
		''' The value at index, converted to T (arrays and records are rebuilt from their lists).
		''' </summary>
		Public Function GetValue(Of T)(ByVal index As Integer) As T
			Return CType(ConvertValue(_values(index), GetType(T)), T)
		End Function

		''' <summary>
		''' The status an answer carries.
		''' </summary>
		Friend ReadOnly Property Status() As ClusterStatusCode
			Get
				Return GetValue(Of ClusterStatusCode)(0)
			End Get
		End Property

		''' <summary>
		''' Reads the value at index of an answer when its status is Success; returns the status.
		''' </summary>
		Protected Function GetResult(Of T)(ByVal index As Integer, ByRef value As T) As ClusterStatusCode
			If Status = ClusterStatusCode.Success Then value = GetValue(Of T)(index)
			Return Status
		End Function

		''' <summary>
		''' Reads item itemIndex of the array at index of an answer.
		''' </summary>
		Protected Function GetItem(Of T)(ByVal index As Integer, ByVal itemIndex As Integer, ByRef value As T) As ClusterStatusCode
			Dim items As T() = Nothing
			If GetResult(index, items) = ClusterStatusCode.Success Then value = items(itemIndex)
			Return Status
		End Function

		''' <summary>
		''' The stand-in holds nothing unmanaged.
		''' </summary>
		Public Sub DestroyPacket()
		End Sub

		Public Sub Write(ByVal stream As Stream)
			Using body As New MemoryStream()
				Using writer As New BinaryWriter(body, Encoding.UTF8, True)
					writer.Write(CInt(_type))
					WriteValue(writer, _values)
				End Using
				stream.Write(BitConverter.GetBytes(CInt(body.Length)), 0, 4)
				body.WriteTo(stream)
			End Using
		End Sub

		''' <summary>
		''' The next packet of stream, or Nothing when the other side has closed it.
		''' </summary>
		Public Shared Function Read(ByVal stream As Stream) As Packet
			Using reader As New BinaryReader(stream, Encoding.UTF8, True)
				Dim length As Integer
				Try
					length = reader.ReadInt32()
				Catch ex As EndOfStreamException
					Return Nothing
				End Try
				Dim body As Byte() = reader.ReadBytes(length)
				If body.Length < length Then Throw New EndOfStreamException()
				Using bodyReader As New BinaryReader(New MemoryStream(body))
					Dim type As ClusterPacketType = CType(bodyReader.ReadInt32(), ClusterPacketType)
					Return New Packet(type, CType(ReadValue(bodyReader), Object()))
				End Using
			End Using
		End Function

		Private Shared Sub WriteValue(ByVal writer As BinaryWriter, ByVal value As Object)
			If value Is Nothing Then
				writer.Write(CByte(0))
			ElseIf TypeOf value Is Integer OrElse TypeOf value Is Boolean OrElse value.GetType().IsEnum Then
				writer.Write(CByte(1))
				writer.Write(Convert.ToInt32(value))
			ElseIf TypeOf value Is String Then
				writer.Write(CByte(2))
				writer.Write(CStr(value))
			ElseIf TypeOf value Is Byte() Then
				writer.Write(CByte(3))
				writer.Write(CType(value, Byte()).Length)
				writer.Write(CType(value, Byte()))
			ElseIf TypeOf value Is Array Then
				writer.Write(CByte(4))
				writer.Write(CType(value, Array).Length)
				For Each item As Object In CType(value, Array)
					WriteValue(writer, item)
				Next
			Else
				WriteValue(writer, value.GetType().GetFields().Select(Function(f) f.GetValue(value)).ToArray())
			End If
		End Sub

		Private Shared Function ReadValue(ByVal reader As BinaryReader) As Object
			Select Case reader.ReadByte()
				Case 0 : Return Nothing
				Case 1 : Return reader.ReadInt32()
				Case 2 : Return reader.ReadString()
				Case 3 : Return reader.ReadBytes(reader.ReadInt32())
				Case 4
					Dim items(reader.ReadInt32() - 1) As Object
					For i As Integer = 0 To items.Length - 1
						items(i) = ReadValue(reader)
					Next
					Return items
				Case Else : Throw New InvalidDataException("Bad cluster packet.")
			End Select
		End Function

		Private Shared Function ConvertValue(ByVal value As Object, ByVal type As Type) As Object
			If value Is Nothing OrElse type.IsInstanceOfType(value) Then Return value
			If type.IsEnum Then Return [Enum].ToObject(type, value)
			If type Is GetType(Boolean) Then Return CInt(value) <> 0
			Dim items As Object() = CType(value, Object())
			If type.IsArray Then
				Dim result As Array = Array.CreateInstance(type.GetElementType(), items.Length)
				For i As Integer = 0 To items.Length - 1
					result.SetValue(ConvertValue(items(i), type.GetElementType()), i)
				Next
				Return result
			End If
			Dim record As Object = Activator.CreateInstance(type)
			Dim fields As Reflection.FieldInfo() = type.GetFields()
			For i As Integer = 0 To fields.Length - 1
				fields(i).SetValue(record, ConvertValue(items(i), fields(i).FieldType))
			Next
			Return record
		End Function
	End Class

	''' <summary>
	''' A request to the server's admin port.
	''' </summary>
	Public Class AdminPacket
		Inherits Packet

		Private Sub New(ByVal type As ClusterPacketType, ByVal ParamArray values() As Object)
			MyBase.New(type, values)
		End Sub

		Public Shared Function CreatePacket_NodesInfoRequest() As AdminPacket
			Return New AdminPacket(ClusterPacketType.NodesInfo)
		End Function

		Public Shared Function CreatePacket_ServerInfoRequest() As AdminPacket
			Return New AdminPacket(ClusterPacketType.ServerInfo)
		End Function

		Public Shared Function CreatePacket_ResultsInfoRequest() As AdminPacket
			Return New AdminPacket(ClusterPacketType.ResultsInfo)
		End Function

		Public Shared Function CreatePacket_TasksInfoRequest() As AdminPacket
			Return New AdminPacket(ClusterPacketType.TasksInfo)
		End Function

		Public Shared Function CreatePacket_TasksShortInfoRequest() As AdminPacket
			Return New AdminPacket(ClusterPacketType.TasksShortInfo)
		End Function

		Public Shared Function CreatePacket_UpdateDatabaseIDs(ByVal ids As String()) As AdminPacket
			Return New AdminPacket(ClusterPacketType.UpdateDatabaseIds, New Object() {ids})
		End Function

		Public Shared Function CreatePacket_DatabaseFlush() As AdminPacket
			Return New AdminPacket(ClusterPacketType.DatabaseFlush)
		End Function

		Public Shared Function CreatePacket_DatabaseUpdate() As AdminPacket
			Return New AdminPacket(ClusterPacketType.DatabaseUpdate)
		End Function

		Public Shared Function CreatePacket_ServerStart() As AdminPacket
			Return New AdminPacket(ClusterPacketType.ServerStart)
		End Function

		Public Shared Function CreatePacket_ServerKill() As AdminPacket
			Return New AdminPacket(ClusterPacketType.ServerKill)
		End Function

		''' <summary>
		''' Node 0 stands for every node.
		''' </summary>
		Public Shared Function CreatePacket_NodeStop(ByVal nodeId As Integer) As AdminPacket
			Return New AdminPacket(ClusterPacketType.NodeStop, nodeId)
		End Function

		Public Shared Function CreatePacket_NodeKill(ByVal nodeId As Integer) As AdminPacket
			Return New AdminPacket(ClusterPacketType.NodeKill, nodeId)
		End Function

		Public Shared Function CreatePacket_InsertTemplates(ByVal ids As String(), ByVal templates As Byte()()) As AdminPacket
			Return New AdminPacket(ClusterPacketType.InsertTemplates, ids, templates)
		End Function

		Public Shared Function CreatePacket_InsertRequest(ByVal taskId As Integer) As AdminPacket
			Return New AdminPacket(ClusterPacketType.InsertRequest, taskId)
		End Function

		Public Shared Function CreatePacket_DeleteTemplates(ByVal ids As String()) As AdminPacket
			Return New AdminPacket(ClusterPacketType.DeleteTemplates, New Object() {ids})
		End Function

		Public Shared Function CreatePacket_DeleteRequest(ByVal taskId As Integer) As AdminPacket
			Return New AdminPacket(ClusterPacketType.DeleteRequest, taskId)
		End Function
	End Class

	''' <summary>
	''' The server's answer to an AdminPacket. Insert and delete task answers hold the task's
	''' result, then one status and one error text per template.
	''' </summary>
	Public Class AdminPacketReceived
		Inherits Packet

		Friend Sub New(ByVal answer As Packet)
			MyBase.New(answer)
		End Sub

		Public Function GetNodesInfo(ByRef nodes As NodeInfo()) As ClusterStatusCode
			Return GetResult(1, nodes)
		End Function

		Public Function GetServerInfo(ByRef status As ClusterServerStatus) As ClusterStatusCode
			Return GetResult(1, status)
		End Function

		Public Function GetResults(ByRef taskIds As Integer()) As ClusterStatusCode
			Return GetResult(1, taskIds)
		End Function

		Public Function GetTasksInfo(ByRef tasks As TaskInfo()) As ClusterStatusCode
			Return GetResult(1, tasks)
		End Function

		Public Function GetTasksShortInfo(ByRef tasks As TaskShortInfo()) As ClusterStatusCode
			Return GetResult(1, tasks)
		End Function

		Public Function GetInsertTaskId(ByRef taskId As Integer) As ClusterStatusCode
			Return GetResult(1, taskId)
		End Function

		Public Function GetInsertTaskResult(ByRef result As ClusterInsertDeleteResult) As ClusterStatusCode
			Return GetResult(1, result)
		End Function

		Public Function GetInsertTaskStatus(ByVal index As Integer, ByRef status As ClusterInsertDeleteStatus) As ClusterStatusCode
			Return GetItem(2, index, status)
		End Function

		Public Function GetInsertTaskError(ByVal index As Integer, ByRef message As String) As ClusterStatusCode
			Return GetItem(3, index, message)
		End Function

		Public Function GetDeleteTaskId(ByRef taskId As Integer) As ClusterStatusCode
			Return GetResult(1, taskId)
		End Function

		Public Function GetDeleteTaskResult(ByRef result As ClusterInsertDeleteResult) As ClusterStatusCode
			Return GetResult(1, result)
		End Function

		Public Function GetDeleteTaskStatus(ByVal index As Integer, ByRef status As ClusterInsertDeleteStatus) As ClusterStatusCode
			Return GetItem(2, index, status)
		End Function

		Public Function GetDeleteTaskError(ByVal index As Integer, ByRef message As String) As ClusterStatusCode
			Return GetItem(3, index, message)
		End Function
	End Class

	''' <summary>
	''' A request to the server's client port.
	''' </summary>
	Public Class ClientPacket
		Inherits Packet

		Private Sub New(ByVal type As ClusterPacketType, ByVal ParamArray values() As Object)
			MyBase.New(type, values)
		End Sub

		''' <summary>
		''' A resultsLimit of 0 or less means no limit.
		''' </summary>
		Public Shared Function CreateTask(ByVal mode As ClusterTaskMode, ByVal template As Byte(), ByVal query As String, ByVal params As MatchingParameters, ByVal resultsLimit As Integer) As ClientPacket
			Return New ClientPacket(ClusterPacketType.Task, mode, template, query, If(params Is Nothing, Nothing, params.Save()), resultsLimit)
		End Function

		Public Shared Function CreateProgressRequest(ByVal taskId As Integer) As ClientPacket
			Return New ClientPacket(ClusterPacketType.ProgressRequest, taskId)
		End Function

		''' <summary>
		''' Asks for count results from the 1-based position first.
		''' </summary>
		Public Shared Function CreateResultRequest(ByVal taskId As Integer, ByVal first As Integer, ByVal count As Integer) As ClientPacket
			Return New ClientPacket(ClusterPacketType.ResultRequest, taskId, first, count)
		End Function

		Public Shared Function CreateResultDelete(ByVal taskId As Integer) As ClientPacket
			Return New ClientPacket(ClusterPacketType.ResultDelete, taskId)
		End Function
	End Class

	''' <summary>
	''' The server's answer to a ClientPacket.
	''' </summary>
	Public Class ClientPacketReceived
		Inherits Packet

		Friend Sub New(ByVal answer As Packet)
			MyBase.New(answer)
		End Sub

		''' <summary>
		''' -1 when the server refused the task.
		''' </summary>
		Public Function GetTaskID(ByRef taskId As Integer) As ClusterStatusCode
			Return GetResult(1, taskId)
		End Function

		''' <summary>
		''' progress is 0..100, or -1 when the task failed.
		''' </summary>
		Public Function GetTaskProgress(ByRef progress As Integer, ByRef resultCount As Integer) As ClusterStatusCode
			If GetResult(1, progress) = ClusterStatusCode.Success Then GetResult(2, resultCount)
			Return Status
		End Function

		Public Function GetResultsErrorString(ByRef message As String) As ClusterStatusCode
			Return GetResult(1, message)
		End Function

		Public Function GetResults(ByRef results As ClusterResults()) As ClusterStatusCode
			Return GetResult(2, results)
		End Function
	End Class
End Namespace
