Imports System.ComponentModel

''' <summary>
''' A modal progress dialog that runs one piece of work on a BackgroundWorker.
''' </summary>
Public Class LongTaskForm
	Private ReadOnly _work As DoWorkEventHandler
	Private ReadOnly _argument As Object
	Private _result As RunWorkerCompletedEventArgs

	Private Sub New(ByVal title As String, ByVal work As DoWorkEventHandler, ByVal argument As Object)
		InitializeComponent()
		Text = title
		lblTitle.Text = title
		_work = work
		_argument = argument
	End Sub

	''' <summary>
	''' Runs work(argument) while the dialog is shown. An exception thrown by the work comes back
	''' in the result's Error and is not raised.
	''' </summary>
	Public Shared Function RunLongTask(ByVal title As String, ByVal work As DoWorkEventHandler, ByVal argument As Object) As RunWorkerCompletedEventArgs
		Using form As New LongTaskForm(title, work, argument)
			form.ShowDialog()
			Return form._result
		End Using
	End Function

	''' <summary>
	''' Same as RunLongTask, for callers off the UI thread: it runs on owner's thread and
	''' returns when the work is done.
	''' </summary>
	Public Shared Function RunLongTask(ByVal title As String, ByVal work As DoWorkEventHandler, ByVal argument As Object, ByVal owner As Control) As RunWorkerCompletedEventArgs
		If owner.InvokeRequired Then
			Return CType(owner.Invoke(New Func(Of RunWorkerCompletedEventArgs)(Function() RunLongTask(title, work, argument))), RunWorkerCompletedEventArgs)
		End If
		Return RunLongTask(title, work, argument)
	End Function

	Private Sub LongTaskForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
		AddHandler backgroundWorker.DoWork, _work
		backgroundWorker.RunWorkerAsync(_argument)
	End Sub

	Private Sub backgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles backgroundWorker.RunWorkerCompleted
		_result = e
		Close()
	End Sub

	Private Sub LongTaskForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
		' The dialog stays until the work has finished.
		If _result Is Nothing Then e.Cancel = True
	End Sub
End Class
