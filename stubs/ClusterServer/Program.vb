' Stands in for the matching cluster server that the program's ClusterClient talks to (client port: matching tasks; admin port: nodes, tasks, templates). It matches with the stand-in NMatcher and speaks the stand-in's own packet format (Neurotec.Cluster.Packet).
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Neurotec.Cluster

''' <summary>
''' Reads the command line, then serves both ports on 127.0.0.1 until the process is ended.
''' </summary>
Module Program
	Private Const Usage As String = "Usage: mono ClusterServer.exe <client port> <admin port> [<database type> <connection> <table> <id column> <template column>]" & vbLf & _
		"  <database type>: sqlite (<connection> is the database file), mysql or postgres (<connection> is a connection string)." & vbLf & _
		"  Without a database the gallery holds only what insert tasks add."

	Function Main(ByVal args As String()) As Integer
		Dim clientPort, adminPort As Integer
		If (args.Length <> 2 AndAlso args.Length <> 7) OrElse Not Integer.TryParse(args(0), clientPort) OrElse Not Integer.TryParse(args(1), adminPort) Then
			Console.Error.WriteLine(Usage)
			Return 1
		End If
		Dim table As TemplateTable = Nothing
		If args.Length = 7 Then
			If Not TemplateTable.Types.Contains(args(2)) Then
				Console.Error.WriteLine(Usage)
				Return 1
			End If
			table = New TemplateTable(args(2), args(3), args(4), args(5), args(6))
		End If
		Dim server As New Server(table)
		Listen(clientPort, server, False)
		Listen(adminPort, server, True)
		Console.WriteLine("Listening on 127.0.0.1, client port {0}, admin port {1}; {2} templates.", clientPort, adminPort, server.TemplateCount)
		Thread.Sleep(Timeout.Infinite)
		Return 0
	End Function

	Private Sub Listen(ByVal port As Integer, ByVal server As Server, ByVal admin As Boolean)
		Dim listener As New TcpListener(IPAddress.Loopback, port)
		listener.Start()
		Dim acceptor As New Thread(Sub()
									   While True
										   Dim client As TcpClient = listener.AcceptTcpClient()
										   Dim worker As New Thread(Sub() Serve(client, server, admin)) With {.IsBackground = True}
										   worker.Start()
									   End While
								   End Sub) With {.IsBackground = True}
		acceptor.Start()
	End Sub

	''' <summary>
	''' Answers the connection's requests in turn until the client closes it.
	''' </summary>
	Private Sub Serve(ByVal client As TcpClient, ByVal server As Server, ByVal admin As Boolean)
		Using client
			Try
				Dim stream As NetworkStream = client.GetStream()
				Do
					Dim request As Packet = Packet.Read(stream)
					If request Is Nothing Then Exit Do
					server.Handle(request, admin).Write(stream)
				Loop
			Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is InvalidDataException
			End Try
		End Using
	End Sub
End Module
