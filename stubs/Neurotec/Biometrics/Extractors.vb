' Stand-in for the SDK's extractors (Neurotec.Biometrics NFExtractor, NLExtractor, NEExtractor, NSExtractor and their detection details): each turns a grey image or sound into a small feature vector.
Imports Neurotec.Images
Imports Neurotec.Sound

Namespace Neurotec.Biometrics
	''' <summary>
	''' Finger (or palm) extractor. The "minutiae" are the 16x16 cells with strong local variation,
	''' the quality comes from the contrast, and the vector is the ridge flow in the image's detail box.
	''' </summary>
	Public Class NFExtractor
		Implements IDisposable

		Public Sub New()
			Reset()
		End Sub

		''' <summary>
		''' A palm extractor works the same way here.
		''' </summary>
		Public Sub New(ByVal isPalm As Boolean)
			Reset()
		End Sub

		Public Property MinMinutiaCount As Integer
		Public Property ReturnedImage As NfeReturnedImage
		Public Property ExtractedRidgeCounts As NFRidgeCountsType
		Public Property UseQuality As Boolean
		Public Property QualityThreshold As Byte
		Public Property Mode As UInteger
		Public Property TemplateSize As NfeTemplateSize

		Public Sub Reset()
			MinMinutiaCount = 10
			ReturnedImage = NfeReturnedImage.Binarized
			ExtractedRidgeCounts = NFRidgeCountsType.None
			UseQuality = False
			QualityThreshold = 40
			Mode = 0
			TemplateSize = NfeTemplateSize.Large
		End Sub

		Public Function Extract(ByVal image As NGrayscaleImage, ByVal position As NFPosition, ByVal impression As NFImpressionType, ByRef status As NfeExtractionStatus) As NFRecord
			Dim all As Rectangle = FeatureMath.Bounds(image)
			Dim stdDev As Double = FeatureMath.StdDev(image, all)
			Dim cells As List(Of Rectangle) = FeatureMath.TexturedCells(image, all)
			If stdDev < FeatureMath.BlankLimit OrElse cells.Count = 0 OrElse cells.Count < MinMinutiaCount Then
				status = NfeExtractionStatus.TooFewMinutiae
				Return Nothing
			End If
			Dim quality As Byte = FeatureMath.Quality(stdDev)
			If UseQuality AndAlso quality < QualityThreshold Then
				status = NfeExtractionStatus.QualityCheckFailed
				Return Nothing
			End If
			status = NfeExtractionStatus.TemplateCreated
			Return New NFRecord(position, impression, all.Width, all.Height, FeatureMath.Orientation(image, FeatureMath.DetailBox(image, all), 16)) With {.Quality = quality}
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class

	Public Class NleFace
		Public Property Rectangle As Rectangle
	End Class

	Public Class NleDetectionDetails
		Public Property FaceAvailable As Boolean
		Public Property Face As Rectangle
		Public Property LeftEyeCenter As Point
		Public Property RightEyeCenter As Point
	End Class

	''' <summary>
	''' Face extractor. The face is the image's detail box (cut square at its top); the
	''' confidence is the contrast in that box, the quality the share of it that is textured.
	''' </summary>
	Public Class NLExtractor
		Implements IDisposable

		Private _frames As Integer
		Private _best As NLRecord
		Private _bestQuality As Integer
		Private _bestFrame As Integer = -1
		Private _failure As NleExtractionStatus = NleExtractionStatus.FaceNotDetected

		Public Property FaceConfidenceThreshold As Double = 50
		Public Property FaceQualityThreshold As Byte = 10
		Public Property MinIod As Integer = 40
		Public Property MaxIod As Integer = 4000
		Public Property MaxRollAngleDeviation As Short = 15
		Public Property MaxYawAngleDeviation As Short = 15
		Public Property FavorLargestFace As Boolean = True
		Public Property UseLivenessCheck As Boolean
		Public Property LivenessThreshold As Double = 50
		Public Property MaxStreamDurationInFrames As Integer = 10
		Public Property DetectAllFeaturePoints As Boolean = True
		''' <summary>Small and Compact give 8x8 vectors, Medium 16x16, Large 32x32.</summary>
		Public Property TemplateSize As NleTemplateSize = NleTemplateSize.Large

		Public Function DetectFaces(ByVal image As NGrayscaleImage) As NleFace()
			Dim box As Rectangle = FindFace(image, 0)
			If box.IsEmpty Then Return New NleFace() {}
			Return New NleFace() {New NleFace() With {.Rectangle = box}}
		End Function

		''' <summary>
		''' Eyes sit at 30% and 70% of the face width, 40% down; the subject's right eye is on the image's left.
		''' </summary>
		Public Function DetectFacialFeatures(ByVal image As NGrayscaleImage, ByVal face As NleFace) As NleDetectionDetails
			Dim r As Rectangle = face.Rectangle
			Dim eyeY As Integer = r.Top + r.Height * 2 \ 5
			Return New NleDetectionDetails() With {.FaceAvailable = True, .Face = r,
				.RightEyeCenter = New Point(r.Left + r.Width * 3 \ 10, eyeY), .LeftEyeCenter = New Point(r.Left + r.Width * 7 \ 10, eyeY)}
		End Function

		Public Function Extract(ByVal image As NGrayscaleImage, ByRef details As NleDetectionDetails, ByRef status As NleExtractionStatus) As NLTemplate
			Dim quality As Integer
			Dim record As NLRecord = ExtractRecord(image, details, status, quality)
			If record Is Nothing Then Return Nothing
			Return ToTemplate(record)
		End Function

		Public Sub ExtractStart()
			_frames = 0
			_best = Nothing
			_bestQuality = -1
			_bestFrame = -1
			_failure = NleExtractionStatus.FaceNotDetected
		End Sub

		''' <summary>
		''' Returns None until MaxStreamDurationInFrames frames were given, then Ok when a frame gave
		''' a face, else the last frame's failure.
		''' </summary>
		Public Function ExtractNext(ByVal image As NGrayscaleImage, ByRef details As NleDetectionDetails) As NleExtractionStatus
			Dim status As NleExtractionStatus, quality As Integer
			Dim record As NLRecord = ExtractRecord(image, details, status, quality)
			If record Is Nothing Then
				_failure = status
			ElseIf quality > _bestQuality Then
				_best = record
				_bestQuality = quality
				_bestFrame = _frames
			End If
			_frames += 1
			If _frames < MaxStreamDurationInFrames Then Return NleExtractionStatus.None
			Return If(_best IsNot Nothing, NleExtractionStatus.Ok, _failure)
		End Function

		''' <summary>
		''' The template of the frame with the highest quality; bestFrame counts ExtractNext calls from 0.
		''' </summary>
		Public Function ExtractEnd(ByRef bestFrame As Integer, ByRef status As NleExtractionStatus) As NLTemplate
			bestFrame = _bestFrame
			status = If(_best IsNot Nothing, NleExtractionStatus.Ok, _failure)
			Dim template As NLTemplate = If(_best IsNot Nothing, ToTemplate(_best), Nothing)
			ExtractStart()
			Return template
		End Function

		Private Function ExtractRecord(ByVal image As NGrayscaleImage, ByRef details As NleDetectionDetails, ByRef status As NleExtractionStatus, ByRef quality As Integer) As NLRecord
			Dim box As Rectangle = FindFace(image, quality)
			If box.IsEmpty Then
				details = New NleDetectionDetails()
				status = NleExtractionStatus.FaceNotDetected
				Return Nothing
			End If
			details = DetectFacialFeatures(image, New NleFace() With {.Rectangle = box})
			If quality < FaceQualityThreshold Then
				status = NleExtractionStatus.QualityCheckFailed
				Return Nothing
			End If
			status = NleExtractionStatus.Ok
			Dim side As Integer = 32
			If TemplateSize = NleTemplateSize.Medium Then side = 16
			If TemplateSize = NleTemplateSize.Small OrElse TemplateSize = NleTemplateSize.Compact Then side = 8
			Return New NLRecord(FeatureMath.Vector(image, box, side))
		End Function

		''' <summary>
		''' The detail box, cut square at its top; empty when no cell is textured or the
		''' confidence (the contrast quality inside the box) is below FaceConfidenceThreshold. quality
		''' is the share (0..100) of the box that textured cells cover.
		''' </summary>
		Private Function FindFace(ByVal image As NGrayscaleImage, ByRef quality As Integer) As Rectangle
			Dim all As Rectangle = FeatureMath.Bounds(image)
			If FeatureMath.StdDev(image, all) < FeatureMath.BlankLimit Then Return Rectangle.Empty
			Dim cells As List(Of Rectangle) = FeatureMath.TexturedCells(image, all)
			If cells.Count = 0 Then Return Rectangle.Empty
			Dim box As Rectangle = FeatureMath.DetailBox(image, all)
			If FeatureMath.Quality(FeatureMath.StdDev(image, box)) < FaceConfidenceThreshold Then Return Rectangle.Empty
			quality = Math.Min(100, 100 * cells.Where(Function(c) c.IntersectsWith(box)).Count() * FeatureMath.CellSize * FeatureMath.CellSize \ (box.Width * box.Height))
			If box.Height > box.Width Then box.Height = box.Width
			Return box
		End Function

		Private Shared Function ToTemplate(ByVal record As NLRecord) As NLTemplate
			Dim template As New NLTemplate()
			template.Records.Add(record)
			Return template
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class

	Public Class NeeSegmentationDetails
		Public Property InnerBoundaryCenter As Point
		Public Property InnerBoundaryRadius As Integer
		Public Property OuterBoundaryCenter As Point
		Public Property OuterBoundaryRadius As Integer
	End Class

	''' <summary>
	''' Iris extractor. The pupil is the darkest 4% of the image: its centroid is the centre, its
	''' area gives the inner radius (kept within InnerBoundaryFrom..To); the outer radius is 2.5
	''' times that (kept within OuterBoundaryFrom..To), and the vector samples the ring between them.
	''' </summary>
	Public Class NEExtractor
		Implements IDisposable

		Private _innerBoundaryFrom As Integer = 20
		Private _innerBoundaryTo As Integer = 60
		Private _outerBoundaryFrom As Integer = 50
		Private _outerBoundaryTo As Integer = 140

		Public Property Deinterlace As Boolean

		''' <summary>Radii are pixels; values below 1 are refused.</summary>
		Public Property InnerBoundaryFrom As Integer
			Get
				Return _innerBoundaryFrom
			End Get
			Set(ByVal value As Integer)
				_innerBoundaryFrom = Radius(value)
			End Set
		End Property

		Public Property InnerBoundaryTo As Integer
			Get
				Return _innerBoundaryTo
			End Get
			Set(ByVal value As Integer)
				_innerBoundaryTo = Radius(value)
			End Set
		End Property

		Public Property OuterBoundaryFrom As Integer
			Get
				Return _outerBoundaryFrom
			End Get
			Set(ByVal value As Integer)
				_outerBoundaryFrom = Radius(value)
			End Set
		End Property

		Public Property OuterBoundaryTo As Integer
			Get
				Return _outerBoundaryTo
			End Get
			Set(ByVal value As Integer)
				_outerBoundaryTo = Radius(value)
			End Set
		End Property

		Private Shared Function Radius(ByVal value As Integer) As Integer
			If value < 1 Then Throw New ArgumentOutOfRangeException("value", "A boundary radius must be at least 1.")
			Return value
		End Function

		Public Function Extract(ByVal image As NGrayscaleImage, ByVal position As NEPosition, ByRef details As NeeSegmentationDetails, ByRef status As NeeExtractionStatus) As NERecord
			Dim all As Rectangle = FeatureMath.Bounds(image)
			If FeatureMath.StdDev(image, all) < FeatureMath.BlankLimit OrElse FeatureMath.TexturedCells(image, all).Count = 0 Then
				details = Nothing
				status = NeeExtractionStatus.SegmentationFailed
				Return Nothing
			End If
			Dim p As Byte() = image.Pixels, w As Integer = all.Width
			Dim histogram(255) As Integer
			For Each v As Byte In p
				histogram(v) += 1
			Next
			Dim limit As Integer = 0, seen As Integer = histogram(0)
			While seen < p.Length \ 25 AndAlso limit < 255
				limit += 1
				seen += histogram(limit)
			End While
			Dim sx As Long = 0, sy As Long = 0, n As Long = 0
			For i As Integer = 0 To p.Length - 1
				If p(i) <= limit Then
					sx += i Mod w
					sy += i \ w
					n += 1
				End If
			Next
			Dim center As New Point(CInt(sx \ n), CInt(sy \ n))
			Dim inner As Integer = Clamp(CInt(Math.Sqrt(n / Math.PI)), _innerBoundaryFrom, _innerBoundaryTo)
			Dim outer As Integer = Math.Max(inner + 1, Clamp(inner * 5 \ 2, _outerBoundaryFrom, _outerBoundaryTo))
			details = New NeeSegmentationDetails() With {.InnerBoundaryCenter = center, .InnerBoundaryRadius = inner, .OuterBoundaryCenter = center, .OuterBoundaryRadius = outer}
			Dim features As Single() = Annulus(image, center, inner, outer)
			If features.All(Function(f) f = 0) Then
				status = NeeExtractionStatus.QualityCheckFailed
				Return Nothing
			End If
			status = NeeExtractionStatus.TemplateCreated
			Return New NERecord(position, all.Width, all.Height, features)
		End Function

		''' <summary>
		''' The iris ring sampled at 32 angles on 8 circles between the boundaries; each circle's mean
		''' is taken away, so only the texture along it counts.
		''' </summary>
		Private Shared Function Annulus(ByVal image As NGrayscaleImage, ByVal center As Point, ByVal inner As Integer, ByVal outer As Integer) As Single()
			Dim p As Byte() = image.Pixels, w As Integer = CInt(image.Width), h As Integer = CInt(image.Height)
			Dim v(8 * 32 - 1) As Double
			For r As Integer = 0 To 7
				Dim radius As Double = inner + (r + 0.5) * (outer - inner) / 8
				Dim mean As Double = 0
				For a As Integer = 0 To 31
					Dim x As Integer = Math.Max(0, Math.Min(w - 1, CInt(center.X + radius * Math.Cos(a * Math.PI / 16))))
					Dim y As Integer = Math.Max(0, Math.Min(h - 1, CInt(center.Y + radius * Math.Sin(a * Math.PI / 16))))
					v(r * 32 + a) = p(y * w + x)
					mean += v(r * 32 + a) / 32
				Next
				For a As Integer = 0 To 31
					v(r * 32 + a) -= mean
				Next
			Next
			Return FeatureMath.Normalize(v)
		End Function

		Private Shared Function Clamp(ByVal value As Integer, ByVal low As Integer, ByVal high As Integer) As Integer
			Return Math.Max(low, Math.Min(Math.Max(low, high), value))
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class

	''' <summary>
	''' Voice extractor. ExtractNext gathers sound until MaxPhraseDurationRaw milliseconds were
	''' given; the phrase needs 300 ms of voiced 20 ms frames (RMS above 2% of full scale). The
	''' vector is the log power of the voiced frames in 16 bands from 150 Hz up.
	''' </summary>
	Public Class NSExtractor
		Private Const MinVoicedMilliseconds As Integer = 300
		Private Const VoicedLevel As Double = 0.02 * 32768

		Private ReadOnly _samples As New List(Of Short)()
		Private _sampleRate As Integer = 8000
		Private _phraseId As Integer
		Private _maxPhraseDurationRaw As Integer = 5000

		''' <summary>Milliseconds; values below 1 are refused.</summary>
		Public Property MaxPhraseDurationRaw As Integer
			Get
				Return _maxPhraseDurationRaw
			End Get
			Set(ByVal value As Integer)
				If value < 1 Then Throw New ArgumentOutOfRangeException("value", "The phrase duration must be at least 1 ms.")
				_maxPhraseDurationRaw = value
			End Set
		End Property

		Public Property MaxPauseDurationRaw As Integer = 1000
		Public Property UseSpeakerDetection As Boolean = True

		Public Sub ExtractStart(ByVal phraseId As Integer)
			_phraseId = phraseId
			_samples.Clear()
		End Sub

		Public Function ExtractNext(ByVal buffer As NSoundBuffer) As NseExtractionStatus
			_sampleRate = buffer.SampleRate
			_samples.AddRange(buffer.Samples)
			If _samples.Count * 1000L < CLng(_maxPhraseDurationRaw) * _sampleRate Then Return NseExtractionStatus.None
			Return If(VoicedFrames().Count * 20 < MinVoicedMilliseconds, NseExtractionStatus.TooShort, NseExtractionStatus.TemplateCreated)
		End Function

		''' <summary>
		''' The record of the sound gathered since ExtractStart, or Nothing with TooShort when it holds too little voice.
		''' </summary>
		Public Function ExtractEnd(ByRef status As NseExtractionStatus) As NSRecord
			Dim frames As List(Of Integer) = VoicedFrames()
			Dim record As NSRecord = Nothing
			If frames.Count * 20 < MinVoicedMilliseconds Then
				status = NseExtractionStatus.TooShort
			Else
				status = NseExtractionStatus.TemplateCreated
				record = New NSRecord(_phraseId, Spectrum(frames))
			End If
			_samples.Clear()
			Return record
		End Function

		Private ReadOnly Property FrameLength() As Integer
			Get
				Return Math.Max(1, _sampleRate \ 50)
			End Get
		End Property

		''' <summary>
		''' Start indexes of the 20 ms frames whose RMS is above VoicedLevel.
		''' </summary>
		Private Function VoicedFrames() As List(Of Integer)
			Dim frames As New List(Of Integer)()
			Dim length As Integer = FrameLength
			For start As Integer = 0 To _samples.Count - length Step length
				Dim sum As Double = 0
				For i As Integer = start To start + length - 1
					sum += CDbl(_samples(i)) * _samples(i)
				Next
				If Math.Sqrt(sum / length) > VoicedLevel Then frames.Add(start)
			Next
			Return frames
		End Function

		''' <summary>
		''' Goertzel power of each frame at 16 frequencies spaced evenly on a log scale from 150 Hz
		''' to 4 kHz (or 45% of the sample rate), summed, logged and normalised.
		''' </summary>
		Private Function Spectrum(ByVal frames As List(Of Integer)) As Single()
			Dim top As Double = Math.Min(4000, 0.45 * _sampleRate)
			Dim power(15) As Double
			For k As Integer = 0 To 15
				Dim coeff As Double = 2 * Math.Cos(2 * Math.PI * 150 * Math.Pow(top / 150, k / 15.0) / _sampleRate)
				For Each start As Integer In frames
					Dim s1 As Double = 0, s2 As Double = 0
					For i As Integer = start To start + FrameLength - 1
						Dim s As Double = _samples(i) + coeff * s1 - s2
						s2 = s1
						s1 = s
					Next
					power(k) += s1 * s1 + s2 * s2 - coeff * s1 * s2
				Next
				power(k) = Math.Log(1 + power(k) / frames.Count)
			Next
			Return FeatureMath.Normalize(power)
		End Function
	End Class
End Namespace
