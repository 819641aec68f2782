' Stand-in for the SDK's licence manager (Neurotec.Licensing.NLicense): a licence server that always refuses.
Namespace Neurotec.Licensing
	''' <summary>
	''' No component is ever obtained or activated, whatever is asked.
	''' </summary>
	Public NotInheritable Class NLicense
		Private Sub New()
		End Sub

		Public Shared Function IsComponentActivated(ByVal name As String) As Boolean
			Return False
		End Function

		Public Shared Function ObtainComponents(ByVal address As String, ByVal port As String, ByVal components As String) As Boolean
			Return False
		End Function

		Public Shared Sub ReleaseComponents(ByVal components As String)
		End Sub
	End Class
End Namespace
