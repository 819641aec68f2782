''' <summary>
''' Lists the record ids of the local database; OK or a double-click picks the selected one.
''' </summary>
Public Class LocalDatabaseBrowserForm

	Public Sub New()
		InitializeComponent()
	End Sub

	Public Sub ShowItems(ByVal db As Database)
		lbRecords.Items.Clear()
		For Each id As String In db.Ids
			lbRecords.Items.Add(id)
		Next
	End Sub

	Public Function GetSelectedDBID() As String
		Return CStr(lbRecords.SelectedItem)
	End Function

	Private Sub lbRecords_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbRecords.SelectedIndexChanged
		btnOk.Enabled = lbRecords.SelectedItem IsNot Nothing
	End Sub

	Private Sub lbRecords_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lbRecords.DoubleClick
		If lbRecords.SelectedItem IsNot Nothing Then DialogResult = DialogResult.OK
	End Sub
End Class
