' Stand-in for the SDK's camera and microphone (Neurotec.Devices.NCamera, NMicrophone): they play back the sample image or GIF, and the sample WAV, in real time.
Imports System.Diagnostics
Imports System.Threading
Imports Neurotec.Images
Imports Neurotec.Media
Imports Neurotec.Sound

Namespace Neurotec.Devices
	''' <summary>
	''' Shows the sample's frames in turn, each for its GIF delay, one frame every 30 ms at most.
	''' </summary>
	Public Class NCamera
		Inherits NDevice

		Private Const FrameMilliseconds As Integer = 30
		Private _clip As FrameSequence
		Private _format As NVideoFormat
		Private _capturing As Boolean
		Private ReadOnly _clock As New Stopwatch()
		Private _lastFrame As TimeSpan

		Friend Sub New(ByVal displayName As String, ByVal sampleFile As String)
			MyBase.New(NDeviceType.Camera, displayName, sampleFile)
		End Sub

		Public ReadOnly Property IsCapturing() As Boolean
			Get
				Return _capturing
			End Get
		End Property

		Public Sub StartCapturing()
			Load()
			_clock.Restart()
			_lastFrame = TimeSpan.FromMilliseconds(-FrameMilliseconds)
			_capturing = True
		End Sub

		Public Sub StopCapturing()
			_capturing = False
		End Sub

		''' <summary>
		''' The frame due now, or Nothing when not capturing.
		''' </summary>
		Public Function GetFrame() As NImage
			If Not _capturing Then Return Nothing
			Dim wait As TimeSpan = _lastFrame + TimeSpan.FromMilliseconds(FrameMilliseconds) - _clock.Elapsed
			If wait > TimeSpan.Zero Then Thread.Sleep(wait)
			_lastFrame = _clock.Elapsed
			Dim time As New TimeSpan(_lastFrame.Ticks Mod _clip.Length.Ticks)
			Return New NImage(_clip.Frames(_clip.IndexAt(time)))
		End Function

		''' <summary>
		''' The one format, the sample's frame size.
		''' </summary>
		Public Function GetFormats() As NMediaFormat()
			Load()
			Return New NMediaFormat() {_format}
		End Function

		Public Function GetCurrentFormat() As NMediaFormat
			Load()
			Return _format
		End Function

		Public Sub SetCurrentFormat(ByVal format As NMediaFormat)
		End Sub

		Private Sub Load()
			If _clip IsNot Nothing Then Return
			_clip = FrameSequence.Read(SampleFile)
			_format = New NVideoFormat(_clip.Frames(0).Width, _clip.Frames(0).Height)
		End Sub
	End Class

	''' <summary>
	''' Hands out the sample sound in 100 ms pieces, each when its time comes, from the start again
	''' after the end.
	''' </summary>
	Public Class NMicrophone
		Inherits NDevice

		Private Const ChunkMilliseconds As Integer = 100
		Private _wave As WaveData
		Private _format As NAudioFormat
		Private _capturing As Boolean
		Private ReadOnly _clock As New Stopwatch()
		Private _index As Integer
		Private _served As Long

		Friend Sub New(ByVal displayName As String, ByVal sampleFile As String)
			MyBase.New(NDeviceType.Microphone, displayName, sampleFile)
		End Sub

		Public Sub StartCapturing()
			Load()
			_index = 0
			_served = 0
			_clock.Restart()
			_capturing = True
		End Sub

		Public Sub StopCapturing()
			_capturing = False
		End Sub

		''' <summary>
		''' The next 100 ms of sound, returned once it has "been recorded"; Nothing when not capturing.
		''' </summary>
		Public Function GetSoundSample() As NSoundBuffer
			If Not _capturing Then Return Nothing
			Dim wait As Long = (_served + 1) * ChunkMilliseconds - _clock.ElapsedMilliseconds
			If wait > 0 Then Thread.Sleep(CInt(wait))
			Dim chunk As NSoundBuffer = _wave.Chunk(_index, ChunkMilliseconds)
			If chunk Is Nothing Then
				_index = 0
				chunk = _wave.Chunk(0, ChunkMilliseconds)
			End If
			_index += 1
			_served += 1
			Return chunk
		End Function

		Public Function GetFormats() As NMediaFormat()
			Load()
			Return New NMediaFormat() {_format}
		End Function

		Public Function GetCurrentFormat() As NMediaFormat
			Load()
			Return _format
		End Function

		Public Sub SetCurrentFormat(ByVal format As NMediaFormat)
		End Sub

		Private Sub Load()
			If _wave IsNot Nothing Then Return
			_wave = WaveData.Read(SampleFile)
			_format = New NAudioFormat(_wave.SampleRate, _wave.Channels)
		End Sub
	End Class
End Namespace
