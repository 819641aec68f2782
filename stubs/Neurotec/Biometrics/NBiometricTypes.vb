' Stand-in for the SDK's position and impression helpers (Neurotec.Biometrics.NBiometricTypes).
Namespace Neurotec.Biometrics
	''' <summary>
	''' Classifies finger and palm positions and impression types by the groups in Enums.vb.
	''' </summary>
	Public NotInheritable Class NBiometricTypes
		Private Sub New()
		End Sub

		Public Shared Function IsPositionPalm(ByVal position As NFPosition) As Boolean
			Return position >= NFPosition.UnknownPalm AndAlso position <= NFPosition.LeftHypothenar
		End Function

		''' <summary>
		''' Every position whose name says Left (LeftThumb, PlainLeftFourFingers, LeftUpperPalm, ...).
		''' </summary>
		Public Shared Function IsPositionLeft(ByVal position As NFPosition) As Boolean
			Return position.ToString().Contains("Left")
		End Function

		Public Shared Function IsPositionLeftAndRight(ByVal position As NFPosition) As Boolean
			Return position = NFPosition.PlainThumbs
		End Function

		''' <summary>
		''' One finger, or Unknown (an image of one finger whose position is not known).
		''' </summary>
		Public Shared Function IsPositionSingleFinger(ByVal position As NFPosition) As Boolean
			Return position >= NFPosition.Unknown AndAlso position <= NFPosition.LeftLittleFinger
		End Function

		Public Shared Function IsPositionFourFingers(ByVal position As NFPosition) As Boolean
			Return position = NFPosition.PlainLeftFourFingers OrElse position = NFPosition.PlainRightFourFingers OrElse position = NFPosition.UnknownFourFingers
		End Function

		Public Shared Function IsImpressionTypePalm(ByVal impression As NFImpressionType) As Boolean
			Return impression >= NFImpressionType.LiveScanPalm AndAlso impression <= NFImpressionType.LatentPalmLift
		End Function

		Public Shared Function IsImpressionTypeRolled(ByVal impression As NFImpressionType) As Boolean
			Return impression.ToString().Contains("Rolled")
		End Function
	End Class
End Namespace
