' Adapts the DatabaseConnection contract to a matching cluster reached through the shared
' ClusterClient.Instance. The stored MatchingServerConnection is used only by CheckConnection.
' Enroll and delete calls go to the singleton whether or not a server connection is set. Table and
' column lists are fixed arrays, not queried.
Imports System.Collections.Generic
Imports Neurotec.Cluster


Public Class AcceleratorDatabaseConnection
	Inherits DatabaseConnection

	#Region "Private fields"

	Private _serverConn As MatchingServerConnection

	#End Region


	#Region "Public constructors"

	Public Sub New()
		' With no server connection, CheckConnection returns False until ServerConnection is
		' assigned.
		Me.New(Nothing)
	End Sub

	Public Sub New(ByVal serverConn As MatchingServerConnection)
		MyBase.New("Accelerator")
		Me._serverConn = serverConn
	End Sub

	#End Region


	#Region "Public properties"

	Public Property ServerConnection() As MatchingServerConnection
		Get
			Return _serverConn
		End Get
		Set
			Me._serverConn = value
		End Set
	End Property

	#End Region

	#Region "Public methods"

	Public Overrides Function CheckConnection() As Boolean
		Dim cc As ClusterClient = ClusterClient.Instance

		If Me._serverConn Is Nothing Then
			Return False
		End If

		Return cc.CheckServerConnection(Me._serverConn)
	End Function

	Public Overrides Sub EnrollTemplate(ByVal templateId As String, ByVal packetTemplate As Byte(), ByVal customFields As Dictionary(Of String, String))
		Dim cc As ClusterClient = ClusterClient.Instance

		' customFields is not passed on; the id and template become one-element parallel arrays.
		cc.DatabaseInsert(New String() {templateId}, New Byte()() {packetTemplate})
	End Sub

	Public Overrides Sub DeleteTemplate(ByVal templateId As String)
		Dim cc As ClusterClient = ClusterClient.Instance

		cc.DatabaseDelete(New String() {templateId})
	End Sub

	Public Overrides Sub DeleteTemplates(ByVal templateIds As String())
		Dim cc As ClusterClient = ClusterClient.Instance

		cc.DatabaseDelete(templateIds)
	End Sub

	Public Overrides Function GetTables() As String()
		Return New String() {"usertbl"}
	End Function

	Public Overrides Function GetColumns(ByVal table As String) As String()
		' The same three columns come back for any table argument.
		Return New String() {"dbid", "hash_name", "template"}
	End Function

	#End Region
End Class
