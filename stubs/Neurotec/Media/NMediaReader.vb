' Stand-in for the SDK's media reader and formats (Neurotec.Media): reads an animated GIF (or a single image) as video and a 16-bit PCM WAV file as audio.
Imports System.Diagnostics
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading
Imports Neurotec.Images
Imports Neurotec.Sound

Namespace Neurotec.Media
	Public Enum NMediaType
		Video = 1
		Audio = 2
	End Enum

	''' <summary>
	''' A format a device or source offers; shown in lists by ToString.
	''' </summary>
	Public MustInherit Class NMediaFormat
	End Class

	Public Class NVideoFormat
		Inherits NMediaFormat

		Private ReadOnly _size As Size

		Public Sub New(ByVal width As Integer, ByVal height As Integer)
			_size = New Size(width, height)
		End Sub

		Public Overrides Function ToString() As String
			Return String.Format("{0}x{1}", _size.Width, _size.Height)
		End Function
	End Class

	Public Class NAudioFormat
		Inherits NMediaFormat

		Private ReadOnly _sampleRate As Integer
		Private ReadOnly _channels As Integer

		Public Sub New(ByVal sampleRate As Integer, ByVal channels As Integer)
			_sampleRate = sampleRate
			_channels = channels
		End Sub

		Public Overrides Function ToString() As String
			Return String.Format("{0} Hz, 16 bit, {1} ch", _sampleRate, _channels)
		End Function
	End Class

	''' <summary>
	''' The source behind a reader; the stand-in keeps the chosen format and reads the file as it is.
	''' </summary>
	Public Class NMediaSource
		Private ReadOnly _formats As New Dictionary(Of NMediaType, NMediaFormat)

		Public Sub SetCurrentFormat(ByVal mediaType As NMediaType, ByVal format As NMediaFormat)
			_formats(mediaType) = format
		End Sub
	End Class

	Public Class NMediaReader
		Implements IDisposable

		Private Const ChunkMilliseconds As Integer = 100
		Private ReadOnly _source As New NMediaSource()
		Private ReadOnly _frameLock As New Object()
		Private _clip As FrameSequence
		Private _wave As WaveData
		Private _index As Integer
		Private _started As Boolean
		Private ReadOnly _clock As Stopwatch = Stopwatch.StartNew()
		Private _anchor As TimeSpan

		''' <summary>
		''' Reads the whole file at once; the last argument is not used by the stand-in.
		''' </summary>
		Public Sub New(ByVal fileName As String, ByVal mediaType As NMediaType, ByVal isUrl As Boolean)
			If mediaType = NMediaType.Video Then
				_clip = FrameSequence.Read(fileName)
			Else
				_wave = WaveData.Read(fileName)
			End If
		End Sub

		Public ReadOnly Property Source() As NMediaSource
			Get
				Return _source
			End Get
		End Property

		Public ReadOnly Property Length() As TimeSpan
			Get
				If _clip IsNot Nothing Then Return _clip.Length
				Return TimeSpan.FromSeconds(_wave.Samples.Length / _wave.SampleRate)
			End Get
		End Property

		''' <summary>
		''' Setting it seeks to the video frame shown at that time (or the audio chunk holding it).
		''' </summary>
		Public Property Position() As TimeSpan
			Get
				If _clip IsNot Nothing Then Return If(_index < _clip.Frames.Length, _clip.Starts(_index), _clip.Length)
				Return TimeSpan.FromMilliseconds(_index * ChunkMilliseconds)
			End Get
			Set(ByVal value As TimeSpan)
				_index = If(_clip IsNot Nothing, _clip.IndexAt(value), CInt(value.TotalMilliseconds) \ ChunkMilliseconds)
				Restart()
			End Set
		End Property

		Public Sub Start()
			_started = True
			Restart()
		End Sub

		''' <summary>
		''' Stops reading and returns to the start.
		''' </summary>
		Public Sub [Stop]()
			SyncLock _frameLock
				_started = False
				_index = 0
			End SyncLock
		End Sub

		''' <summary>
		''' The next frame, returned when its time comes; Nothing when stopped or at the end.
		''' </summary>
		Public Function ReadVideoSample(ByRef position As TimeSpan, ByRef duration As TimeSpan) As NImage
			If Not _started OrElse _clip Is Nothing OrElse _index >= _clip.Frames.Length Then Return Nothing
			position = _clip.Starts(_index)
			duration = _clip.Durations(_index)
			Dim wait As TimeSpan = _anchor + position - _clock.Elapsed
			' After a pause the reader starts keeping time again instead of rushing to catch up.
			If wait < TimeSpan.FromMilliseconds(-500) Then
				_anchor -= wait
			ElseIf wait > TimeSpan.Zero Then
				Thread.Sleep(wait)
			End If
			' Stop or Dispose may have come while waiting.
			SyncLock _frameLock
				If Not _started Then Return Nothing
				_index += 1
				Return New NImage(_clip.Frames(_index - 1))
			End SyncLock
		End Function

		''' <summary>
		''' The next 100 ms of sound; Nothing when stopped or at the end.
		''' </summary>
		Public Function ReadAudioSample() As NSoundBuffer
			If Not _started OrElse _wave Is Nothing Then Return Nothing
			Dim chunk As NSoundBuffer = _wave.Chunk(_index, ChunkMilliseconds)
			If chunk IsNot Nothing Then _index += 1
			Return chunk
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
			SyncLock _frameLock
				_started = False
				If _clip IsNot Nothing Then _clip.Dispose()
			End SyncLock
		End Sub

		Private Sub Restart()
			_anchor = _clock.Elapsed - Position
		End Sub
	End Class

	''' <summary>
	''' The frames of an animated GIF (or the one frame of any other image) with their display times.
	''' </summary>
	Friend Class FrameSequence
		Implements IDisposable

		Private Const FrameDelayTag As Integer = &H5100
		Public Frames As Bitmap()
		Public Starts As TimeSpan()
		Public Durations As TimeSpan()
		Public Length As TimeSpan

		Public Shared Function Read(ByVal fileName As String) As FrameSequence
			Dim result As New FrameSequence()
			Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read)
				Using img As Image = Image.FromStream(stream)
					Dim animated As Boolean = img.FrameDimensionsList.Contains(FrameDimension.Time.Guid)
					Dim count As Integer = If(animated, img.GetFrameCount(FrameDimension.Time), 1)
					ReDim result.Frames(count - 1), result.Starts(count - 1), result.Durations(count - 1)
					For i As Integer = 0 To count - 1
						If animated Then img.SelectActiveFrame(FrameDimension.Time, i)
						result.Frames(i) = New Bitmap(img)
						' GIF delays are in hundredths of a second, all frames' in one list or (under Mono) only
						' the active frame's; a missing or zero delay shows 100 ms.
						Dim hundredths As Integer = 0
						If Array.IndexOf(img.PropertyIdList, FrameDelayTag) >= 0 Then
							Dim delays As Byte() = img.GetPropertyItem(FrameDelayTag).Value
							If delays.Length >= (i + 1) * 4 Then
								hundredths = BitConverter.ToInt32(delays, i * 4)
							ElseIf delays.Length >= 4 Then
								hundredths = BitConverter.ToInt32(delays, 0)
							End If
						End If
						result.Starts(i) = result.Length
						result.Durations(i) = TimeSpan.FromMilliseconds(If(hundredths > 0, hundredths * 10, 100))
						result.Length += result.Durations(i)
					Next
				End Using
			End Using
			Return result
		End Function

		''' <summary>
		''' The frame shown at the given time (the last one past the end).
		''' </summary>
		Public Function IndexAt(ByVal time As TimeSpan) As Integer
			Dim i As Integer = 0
			While i < Frames.Length - 1 AndAlso Starts(i + 1) <= time
				i += 1
			End While
			Return i
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
			For Each frame As Bitmap In Frames
				frame.Dispose()
			Next
		End Sub
	End Class

	''' <summary>
	''' A 16-bit PCM WAV file read from its RIFF chunks ("fmt " and "data"); channels are mixed to one.
	''' </summary>
	Friend Class WaveData
		Public SampleRate As Integer
		Public Channels As Integer
		Public Samples As Short()

		Public Shared Function Read(ByVal fileName As String) As WaveData
			Dim ascii As Text.Encoding = Text.Encoding.ASCII
			Dim format As Integer = 0, bits As Integer = 0
			Dim data As Byte() = Nothing
			Dim result As New WaveData()
			Using reader As New BinaryReader(File.OpenRead(fileName))
				Dim riff As String = ascii.GetString(reader.ReadBytes(4))
				reader.ReadInt32()
				If riff <> "RIFF" OrElse ascii.GetString(reader.ReadBytes(4)) <> "WAVE" Then Throw New FormatException("Not a WAV file: " & fileName)
				While reader.BaseStream.Position + 8 <= reader.BaseStream.Length
					Dim id As String = ascii.GetString(reader.ReadBytes(4))
					Dim size As Integer = reader.ReadInt32()
					Dim body As Byte() = reader.ReadBytes(size)
					If size Mod 2 = 1 AndAlso reader.BaseStream.Position < reader.BaseStream.Length Then reader.ReadByte()
					If id = "fmt " AndAlso body.Length >= 16 Then
						format = BitConverter.ToUInt16(body, 0)
						result.Channels = BitConverter.ToUInt16(body, 2)
						result.SampleRate = BitConverter.ToInt32(body, 4)
						bits = BitConverter.ToUInt16(body, 14)
					ElseIf id = "data" Then
						data = body
					End If
				End While
			End Using
			' 1 is plain PCM, &HFFFE the extensible header that also carries PCM.
			If data Is Nothing OrElse (format <> 1 AndAlso format <> &HFFFE) OrElse bits <> 16 OrElse result.Channels < 1 Then
				Throw New NotSupportedException("Only 16-bit PCM WAV files can be read: " & fileName)
			End If
			Dim frameCount As Integer = data.Length \ (2 * result.Channels)
			ReDim result.Samples(frameCount - 1)
			For i As Integer = 0 To frameCount - 1
				Dim sum As Integer = 0
				For c As Integer = 0 To result.Channels - 1
					sum += BitConverter.ToInt16(data, (i * result.Channels + c) * 2)
				Next
				result.Samples(i) = CShort(sum \ result.Channels)
			Next
			Return result
		End Function

		''' <summary>
		''' The index-th piece of the given length, or Nothing past the end.
		''' </summary>
		Public Function Chunk(ByVal index As Integer, ByVal milliseconds As Integer) As NSoundBuffer
			Dim size As Integer = Math.Max(1, SampleRate * milliseconds \ 1000)
			Dim offset As Integer = index * size
			If offset >= Samples.Length Then Return Nothing
			Dim part(Math.Min(size, Samples.Length - offset) - 1) As Short
			Array.Copy(Samples, offset, part, 0, part.Length)
			Return New NSoundBuffer(SampleRate, part)
		End Function
	End Class
End Namespace
