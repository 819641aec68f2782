' Stand-in for the SDK's iris scanner (Neurotec.Devices.NIrisScanner): each capture previews and returns the sample image, both eyes side by side for the two-eye position.
Imports System.Drawing.Imaging
Imports Neurotec.Biometrics
Imports Neurotec.Images

Namespace Neurotec.Devices
	Public Class NIrisScannerPreviewEventArgs
		Inherits EventArgs

		Private ReadOnly _image As NImage

		Public Sub New(ByVal image As NImage)
			_image = image
		End Sub

		Public ReadOnly Property Image() As NImage
			Get
				Return _image
			End Get
		End Property
	End Class

	Public Class NIrisScanner
		Inherits NBiometricDevice

		Public Event Preview As EventHandler(Of NIrisScannerPreviewEventArgs)

		Friend Sub New(ByVal displayName As String, ByVal sampleFile As String)
			MyBase.New(NDeviceType.IrisScanner, displayName, sampleFile)
		End Sub

		Public Function GetSupportedPositions() As NEPosition()
			Return New NEPosition() {NEPosition.Left, NEPosition.Right, NEPosition.Both}
		End Function

		Public Function Capture(ByVal position As NEPosition, ByVal missingPositions As NEPosition(), ByVal manual As Boolean, ByVal timeout As Integer, ByRef status As NBiometricStatus) As NImage
			Dim attributes As NEAttributes() = Nothing
			Return Capture(position, missingPositions, manual, timeout, status, attributes)
		End Function

		''' <summary>
		''' Raises Preview once, then waits the capture time. For NEPosition.Both the image holds the
		''' sample twice, the right eye in the left half (as seen facing the person) and the left eye
		''' in the right half; attributes give each eye's half. Nothing with status Canceled when
		''' Cancel came first.
		''' </summary>
		Public Function Capture(ByVal position As NEPosition, ByVal missingPositions As NEPosition(), ByVal manual As Boolean, ByVal timeout As Integer, ByRef status As NBiometricStatus, ByRef attributes As NEAttributes()) As NImage
			Dim image As NImage = LoadSample()
			Dim w As Integer = CInt(image.Width), h As Integer = CInt(image.Height)
			If position = NEPosition.Both Then
				Using eye As Bitmap = image.ToBitmap(), both As New Bitmap(2 * w, h, PixelFormat.Format32bppArgb)
					Using g As Graphics = Graphics.FromImage(both)
						g.DrawImage(eye, 0, 0, w, h)
						g.DrawImage(eye, w, 0, w, h)
					End Using
					image.Dispose()
					image = New NImage(both)
				End Using
				attributes = New NEAttributes() {New NEAttributes(NEPosition.Right, New Rectangle(0, 0, w, h)), New NEAttributes(NEPosition.Left, New Rectangle(w, 0, w, h))}
			Else
				attributes = New NEAttributes() {New NEAttributes(position, New Rectangle(0, 0, w, h))}
			End If
			RaiseEvent Preview(Me, New NIrisScannerPreviewEventArgs(CType(image.Clone(), NImage)))
			If WaitCanceled() Then
				image.Dispose()
				attributes = Nothing
				status = NBiometricStatus.Canceled
				Return Nothing
			End If
			status = NBiometricStatus.Ok
			Return image
		End Function
	End Class
End Namespace
