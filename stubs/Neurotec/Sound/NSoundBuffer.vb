' Stand-in for the SDK's sound classes (Neurotec.Sound): a buffer of 16-bit PCM samples and
' the sound level, which is their RMS.
Namespace Neurotec.Sound
	Public Class NSoundBuffer
		Implements IDisposable

		Private ReadOnly _samples As Short()
		Private ReadOnly _sampleRate As Integer

		Public Sub New(ByVal sampleRate As Integer, ByVal samples As Short())
			_sampleRate = sampleRate
			_samples = samples
		End Sub

		Public ReadOnly Property SampleRate() As Integer
			Get
				Return _sampleRate
			End Get
		End Property

		Public ReadOnly Property Samples() As Short()
			Get
				Return _samples
			End Get
		End Property

		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class
End Namespace

Namespace Neurotec.Sound.Processing
	Public NotInheritable Class NSoundProc
		''' <summary>
		''' The RMS of the samples, from 0 (silence) to 1 (full scale).
		''' </summary>
		Public Shared Function GetSoundLevel(ByVal buffer As NSoundBuffer) As Double
			If buffer Is Nothing OrElse buffer.Samples.Length = 0 Then Return 0
			Dim sum As Double = 0
			For Each s As Short In buffer.Samples
				sum += CDbl(s) * s
			Next
			Return Math.Sqrt(sum / buffer.Samples.Length) / 32768.0
		End Function
	End Class
End Namespace
