' Stand-in for the SDK's finger and palm scanner (Neurotec.Devices.NFScanner): each capture previews and returns the sample image.
Imports Neurotec.Biometrics
Imports Neurotec.Images

Namespace Neurotec.Devices
	Public Class NFScannerPreviewEventArgs
		Inherits EventArgs

		Private ReadOnly _image As NImage
		Private ReadOnly _status As NBiometricStatus
		Private ReadOnly _objects As NBiometricAttributes()

		Public Sub New(ByVal image As NImage, ByVal status As NBiometricStatus, ByVal objects As NBiometricAttributes())
			_image = image
			_status = status
			_objects = objects
		End Sub

		Public ReadOnly Property Image() As NImage
			Get
				Return _image
			End Get
		End Property

		Public ReadOnly Property Status() As NBiometricStatus
			Get
				Return _status
			End Get
		End Property

		''' <summary>
		''' One entry per finger (or palm) of the captured position.
		''' </summary>
		Public ReadOnly Property Objects() As NBiometricAttributes()
			Get
				Return _objects
			End Get
		End Property
	End Class

	Public Class NFScanner
		Inherits NBiometricDevice

		Private Shared ReadOnly FingerPositions As NFPosition() = {NFPosition.RightThumb, NFPosition.RightIndexFinger, NFPosition.RightMiddleFinger, NFPosition.RightRingFinger, NFPosition.RightLittleFinger, _
			NFPosition.LeftThumb, NFPosition.LeftIndexFinger, NFPosition.LeftMiddleFinger, NFPosition.LeftRingFinger, NFPosition.LeftLittleFinger, _
			NFPosition.PlainRightFourFingers, NFPosition.PlainLeftFourFingers, NFPosition.PlainThumbs}
		Private Shared ReadOnly PalmPositions As NFPosition() = {NFPosition.RightFullPalm, NFPosition.RightWritersPalm, NFPosition.RightUpperPalm, NFPosition.RightLowerPalm, _
			NFPosition.RightInterdigital, NFPosition.RightThenar, NFPosition.RightHypothenar, NFPosition.LeftFullPalm, NFPosition.LeftWritersPalm, NFPosition.LeftUpperPalm, _
			NFPosition.LeftLowerPalm, NFPosition.LeftInterdigital, NFPosition.LeftThenar, NFPosition.LeftHypothenar}

		Public Event Preview As EventHandler(Of NFScannerPreviewEventArgs)

		Friend Sub New(ByVal deviceType As NDeviceType, ByVal displayName As String, ByVal sampleFile As String)
			MyBase.New(deviceType, displayName, sampleFile)
		End Sub

		Private ReadOnly Property IsPalmScanner() As Boolean
			Get
				Return DeviceType = NDeviceType.PalmScanner
			End Get
		End Property

		Public Function GetSupportedImpressionTypes() As NFImpressionType()
			If IsPalmScanner Then Return New NFImpressionType() {NFImpressionType.LiveScanPalm}
			Return New NFImpressionType() {NFImpressionType.LiveScanPlain, NFImpressionType.LiveScanRolled}
		End Function

		Public Function GetSupportedPositions() As NFPosition()
			' In this stub the positions come from a fixed list chosen only by device type,
			' whereas the SDK's scanner reports the positions its device supports.
			Return CType(If(IsPalmScanner, PalmPositions, FingerPositions).Clone(), NFPosition())
		End Function

		''' <summary>
		''' The sample image, or Nothing when the capture was cancelled.
		''' </summary>
		Public Function Capture(ByVal impressionType As NFImpressionType, ByVal position As NFPosition) As NImage
			Dim status As NBiometricStatus
			Return Capture(impressionType, position, Nothing, True, -1, status)
		End Function

		''' <summary>
		''' Raises Preview once with the sample and one attribute per present finger, then waits the
		''' capture time; status is Canceled (and the result Nothing) when Cancel came first.
		''' </summary>
		Public Function Capture(ByVal impressionType As NFImpressionType, ByVal position As NFPosition, ByVal missingPositions As NFPosition(), ByVal manual As Boolean, ByVal timeout As Integer, ByRef status As NBiometricStatus) As NImage
			Dim image As NImage = LoadSample()
			Dim objects As New List(Of NBiometricAttributes)
			For Each finger As NFPosition In FingersOf(position)
				If missingPositions Is Nothing OrElse Array.IndexOf(missingPositions, finger) < 0 Then objects.Add(New NBiometricAttributes(finger, NBiometricStatus.Ok))
			Next
			If objects.Count = 0 Then objects.Add(New NBiometricAttributes(position, NBiometricStatus.Ok))
			RaiseEvent Preview(Me, New NFScannerPreviewEventArgs(CType(image.Clone(), NImage), NBiometricStatus.Ok, objects.ToArray()))
			If WaitCanceled() Then
				image.Dispose()
				status = NBiometricStatus.Canceled
				Return Nothing
			End If
			status = NBiometricStatus.Ok
			Return image
		End Function

		''' <summary>
		''' The single fingers a slap position holds; any other position stands for itself.
		''' </summary>
		Private Shared Function FingersOf(ByVal position As NFPosition) As NFPosition()
			Select Case position
				Case NFPosition.PlainRightFourFingers
					Return New NFPosition() {NFPosition.RightIndexFinger, NFPosition.RightMiddleFinger, NFPosition.RightRingFinger, NFPosition.RightLittleFinger}
				Case NFPosition.PlainLeftFourFingers
					Return New NFPosition() {NFPosition.LeftIndexFinger, NFPosition.LeftMiddleFinger, NFPosition.LeftRingFinger, NFPosition.LeftLittleFinger}
				Case NFPosition.PlainThumbs
					Return New NFPosition() {NFPosition.LeftThumb, NFPosition.RightThumb}
				Case Else
					Return New NFPosition() {position}
			End Select
		End Function
	End Class
End Namespace
