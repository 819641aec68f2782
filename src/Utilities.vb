Imports System.IO
Imports System.Reflection
Imports Neurotec.Images

''' <summary>
''' Shared helpers: message boxes, image conversion and the rotation unit the matchers use.
''' </summary>
Public NotInheritable Class Utilities
	Private Const Caption As String = "Biometric enrollment wizard"

	''' <summary>
	''' When set, shows a message in place of MessageBox.Show (text, caption, buttons). Left
	''' Nothing by the program.
	''' </summary>
	Public Shared MessageHandler As Func(Of String, String, MessageBoxButtons, DialogResult)

	Private Sub New()
	End Sub

	Private Shared Function Show(ByVal text As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
		If MessageHandler IsNot Nothing Then Return MessageHandler(text, Caption, buttons)
		Return MessageBox.Show(text, Caption, buttons, icon)
	End Function

#Region "Messages"
	Public Shared Sub ShowError(ByVal ex As Exception)
		ShowError(ex.Message)
	End Sub

	Public Shared Sub ShowError(ByVal message As String)
		Show(message, MessageBoxButtons.OK, MessageBoxIcon.Error)
	End Sub

	Public Shared Sub ShowError(ByVal format As String, ByVal ParamArray args() As Object)
		ShowError(String.Format(format, args))
	End Sub

	Public Shared Sub ShowInformation(ByVal message As String)
		Show(message, MessageBoxButtons.OK, MessageBoxIcon.Information)
	End Sub

	''' <summary>
	''' Returns True when the user answers Yes.
	''' </summary>
	Public Shared Function ShowQuestion(ByVal message As String) As Boolean
		Return Show(message, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
	End Function

	Public Shared Function ShowQuestion(ByVal format As String, ByVal ParamArray args() As Object) As Boolean
		Return ShowQuestion(String.Format(format, args))
	End Function
#End Region

	''' <summary>
	''' Returns the value, or throws when it is Nothing so that callers fall back to defaults.
	''' </summary>
	Public Shared Function NotNull(ByVal value As Object) As Object
		If value Is Nothing Then Throw New ArgumentNullException("value")
		Return value
	End Function

	''' <summary>
	''' A new grayscale copy of the image for the extractors; the source stays untouched.
	''' </summary>
	Public Shared Function ConvertImage(ByVal image As NImage) As NGrayscaleImage
		Return image.ToGrayscale()
	End Function

	''' <summary>
	''' The matchers hold a rotation in 1/256 of a full turn.
	''' </summary>
	Public Shared Function MaximalRotationFromDegrees(ByVal degrees As Integer) As Byte
		Return CByte(Math.Min(255, Math.Round(degrees * 256.0 / 360.0)))
	End Function

	Public Shared Function MaximalRotationToDegrees(ByVal rotation As Byte) As Integer
		Return CInt(Math.Round(rotation * 360.0 / 256.0))
	End Function

	Public Shared Function GetCurrentApplicationLocation() As String
		Return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
	End Function
End Class
