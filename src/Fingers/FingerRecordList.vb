' Shows finger records in a tree. Each top-level node holds one record in its Tag, and a segmented
' record gets one child node per segmented finger. Adding and reading records may be called from
' any thread, because those calls are passed to the tree's UI thread. Removing a node keeps the
' segmented record's lists in step with the tree. Selection changes, including the tree becoming
' empty, raise SelectedRecordChanged.
#Region "Imported namespaces."

Imports System.Drawing
Imports System.Windows.Forms

Imports Neurotec.Biometrics
Imports Neurotec.Collections
Imports System.ComponentModel


#End Region

Namespace Fingers
	Partial Public Class FingerRecordList
		Inherits UserControl

#Region "Private types"

		Private Delegate Sub AddRecordDel(ByVal record As FingerRecord)
		Private Delegate Function GetRecordsDel() As FingerRecord()
#End Region

#Region "Public constructor"

		Public Sub New()
			InitializeComponent()
		End Sub

#End Region

#Region "Local events"

		Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
			Dim selected As TreeNode = treeView.SelectedNode
			If selected.Parent IsNot Nothing Then
				Dim multiRecord As SegmentedFingerRecord = TryCast(selected.Parent.Tag, SegmentedFingerRecord)
				' A child's Index is its position in both Segments and SegmentedFingers, so the
				' same entry is dropped from each. For example, removing the second of three
				' children removes index 1 from both lists.
				multiRecord.Segments.RemoveAt(selected.Index)
				multiRecord.SegmentedFingers.RemoveAt(selected.Index)
				If multiRecord.SegmentedFingers.Count = 0 Then
					' Removing the selected row itself moves the selection on, as below.
					treeView.SelectedNode = selected.Parent
					treeView.Nodes.Remove(selected.Parent)
					treeView.Invalidate()
					' Called directly once the tree is empty, so Remove is disabled and listeners
					' are still told.
					If treeView.Nodes.Count = 0 Then treeView_AfterSelect(Me, New TreeViewEventArgs(selected, TreeViewAction.Unknown))
					Return
				End If
				' With one finger left, the parent node stands for that finger alone: its Tag and
				' text take that finger over and the child nodes are dropped.
				If multiRecord.SegmentedFingers.Count = 1 Then
					selected.Parent.Tag = multiRecord.SegmentedFingers(0)
					selected.Parent.Text = multiRecord.SegmentedFingers(0).ToString()
					selected.Parent.Nodes.Clear()
					Return
				End If
			End If
			selected.Remove()
			If treeView.Nodes.Count = 0 Then
				treeView_AfterSelect(Me, New TreeViewEventArgs(selected, TreeViewAction.Unknown))
			End If
		End Sub

		Private Sub treeView_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles treeView.AfterSelect
			btnRemove.Enabled = treeView.SelectedNode IsNot Nothing
			RaiseEvent SelectedRecordChanged(Me, EventArgs.Empty)
		End Sub

#End Region

#Region "Private methods"

		Private Function GetRecords() As FingerRecord()
			' An empty tree gives an upper bound of -1, which makes a zero-length array.
			Dim records As FingerRecord() = New FingerRecord(treeView.Nodes.Count - 1) {}
			For i As Integer = 0 To records.Length - 1
				' TryCast yields Nothing for a Tag that is not a FingerRecord.
				records(i) = TryCast(treeView.Nodes(i).Tag, FingerRecord)
			Next
			Return records
		End Function

#End Region

#Region "Public events"

		Public Event SelectedRecordChanged As EventHandler

#End Region

#Region "Public properties"

		Public ReadOnly Property RecordCount() As Integer
			Get
				Return treeView.Nodes.Count
			End Get
		End Property

		Public ReadOnly Property Records() As FingerRecord()
			Get
				If treeView.InvokeRequired Then
					' EndInvoke right after BeginInvoke blocks the caller until the UI thread has
					' built the array.
					Dim res As IAsyncResult = treeView.BeginInvoke(New GetRecordsDel(AddressOf GetRecords))
					Return DirectCast(treeView.EndInvoke(res), FingerRecord())
				Else
					Return GetRecords()
				End If
			End Get
		End Property

		Public ReadOnly Property Selected() As FingerRecord
			Get
				Dim node As TreeNode = treeView.SelectedNode
				If node IsNot Nothing Then
					Return TryCast(node.Tag, FingerRecord)
				End If
				Return Nothing
			End Get
		End Property

		Public Property SelectedIndex() As Integer
			Get
				Dim node As TreeNode = treeView.SelectedNode
				If node Is Nothing Then
					Return -1
				End If
				Return node.Index
			End Get
			Set(ByVal value As Integer)
				' Out-of-range values, including the -1 the getter returns, clear the selection
				' instead of throwing.
				If value < 0 OrElse value >= treeView.Nodes.Count Then
					treeView.SelectedNode = Nothing
				Else
					treeView.SelectedNode = treeView.Nodes(value)
				End If
			End Set
		End Property
#End Region

#Region "Public methods"

		Public Sub AddFingerRecord(ByVal record As FingerRecord)
			If treeView.InvokeRequired Then
				Dim addRec As New AddRecordDel(AddressOf AddFingerRecord)
				' Queued without waiting, so RecordCount read right after may not yet include this
				' record.
				treeView.BeginInvoke(addRec, New Object() {record})
			Else
				Dim node As New TreeNode(record.ToString(), 0, 0)
				If TypeOf record Is SegmentedFingerRecord Then
					For Each rec As FingerRecord In DirectCast(record, SegmentedFingerRecord).SegmentedFingers
						Dim subNode As New TreeNode(rec.ToString())
						subNode.Tag = rec
						node.Nodes.Add(subNode)
					Next
				End If
				treeView.Nodes.Add(node)
				node.Tag = record
			End If
		End Sub

		Public Sub AddFingerRecordRange(ByVal records As IEnumerable(Of FingerRecord))
			For Each rec As FingerRecord In records
				AddFingerRecord(rec)
			Next
		End Sub

		Public Function GetFingerRecord(ByVal index As Integer) As FingerRecord
			' Indexes top-level nodes only, so a segmented record's child fingers cannot be
			' reached here.
			Return TryCast(treeView.Nodes(index).Tag, FingerRecord)
		End Function

		Public Sub ClearRecords()
			treeView.Nodes.Clear()
			treeView.SelectedNode = Nothing
			btnRemove.Enabled = False
		End Sub

#End Region

	End Class

End Namespace
