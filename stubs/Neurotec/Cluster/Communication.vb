' Stands in for the SDK's cluster connection (Neurotec.Cluster.Communication): a TCP client of the matching server stand-in.
Imports System.IO
Imports System.Net.Sockets

Namespace Neurotec.Cluster
	''' <summary>
	''' One TCP connection to a port of the server. Every request gets an answer; a broken
	''' connection gives CommunicationError.
	''' </summary>
	Public Class Communication
		Private ReadOnly _client As TcpClient

		''' <summary>
		''' Connects at once; throws when the server cannot be reached.
		''' </summary>
		Public Sub New(ByVal address As String, ByVal port As Integer)
			_client = New TcpClient(address, port)
		End Sub

		''' <summary>
		''' Returns the status the server answered with.
		''' </summary>
		Public Function SendPacket(ByVal packet As AdminPacket) As ClusterStatusCode
			Return Send(packet)
		End Function

		Public Function SendPacket(ByVal packet As ClientPacket) As ClusterStatusCode
			Return Send(packet)
		End Function

		''' <summary>
		''' Returns Success when an answer came back; its own status is read through its getters.
		''' </summary>
		Public Function SendReceivePacket(ByVal packet As AdminPacket, ByRef received As AdminPacketReceived) As ClusterStatusCode
			Dim answer As Packet = Exchange(packet)
			If answer Is Nothing Then Return ClusterStatusCode.CommunicationError
			received = New AdminPacketReceived(answer)
			Return ClusterStatusCode.Success
		End Function

		Public Function SendReceivePacket(ByVal packet As ClientPacket, ByRef received As ClientPacketReceived) As ClusterStatusCode
			Dim answer As Packet = Exchange(packet)
			If answer Is Nothing Then Return ClusterStatusCode.CommunicationError
			received = New ClientPacketReceived(answer)
			Return ClusterStatusCode.Success
		End Function

		Public Sub Close()
			_client.Close()
		End Sub

		Private Function Send(ByVal packet As Packet) As ClusterStatusCode
			Dim answer As Packet = Exchange(packet)
			If answer Is Nothing Then Return ClusterStatusCode.CommunicationError
			Return answer.Status
		End Function

		''' <summary>
		''' The answer, or Nothing when the connection failed.
		''' </summary>
		Private Function Exchange(ByVal packet As Packet) As Packet
			Try
				packet.Write(_client.GetStream())
				Return Packet.Read(_client.GetStream())
			Catch ex As IOException
				Return Nothing
			End Try
		End Function
	End Class
End Namespace
