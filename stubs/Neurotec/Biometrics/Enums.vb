' Stand-in for the SDK's biometric enumerations (Neurotec.Biometrics); the member names are the
' ones the program uses, the values are the stand-in's own.
Namespace Neurotec.Biometrics
	<Flags()> _
	Public Enum NBiometricType
		None = 0
		Face = 2
		Voice = 4
		Iris = 16
		Finger = 8
		Palm = 32
	End Enum

	Public Enum NBiometricStatus
		Ok = 0
		Canceled = 1
		Timeout = 2
		BadObject = 3
		SourceError = 4
	End Enum

	Public Enum NFPosition
		Unknown = 0
		RightThumb = 1
		RightIndexFinger = 2
		RightMiddleFinger = 3
		RightRingFinger = 4
		RightLittleFinger = 5
		LeftThumb = 6
		LeftIndexFinger = 7
		LeftMiddleFinger = 8
		LeftRingFinger = 9
		LeftLittleFinger = 10
		PlainRightFourFingers = 13
		PlainLeftFourFingers = 14
		PlainThumbs = 15
		UnknownPalm = 20
		RightFullPalm = 21
		RightWritersPalm = 22
		LeftFullPalm = 23
		LeftWritersPalm = 24
		RightLowerPalm = 25
		RightUpperPalm = 26
		LeftLowerPalm = 27
		LeftUpperPalm = 28
		RightOther = 29
		LeftOther = 30
		RightInterdigital = 31
		RightThenar = 32
		RightHypothenar = 33
		LeftInterdigital = 34
		LeftThenar = 35
		LeftHypothenar = 36
		RightIndexMiddleFingers = 40
		RightMiddleRingFingers = 41
		RightRingLittleFingers = 42
		LeftIndexMiddleFingers = 43
		LeftMiddleRingFingers = 44
		LeftRingLittleFingers = 45
		RightIndexMiddleRingFingers = 46
		RightMiddleRingLittleFingers = 47
		LeftIndexMiddleRingFingers = 48
		LeftMiddleRingLittleFingers = 49
		PlainLeftThumb = 50
		PlainRightThumb = 51
		UnknownTwoFingers = 52
		UnknownThreeFingers = 53
		UnknownFourFingers = 54
	End Enum

	Public Enum NFImpressionType
		LiveScanPlain = 0
		NonliveScanPlain = 1
		LiveScanRolled = 2
		NonliveScanRolled = 3
		LatentImpression = 4
		LatentTracing = 5
		LatentPhoto = 6
		LatentLift = 7
		LiveScanVerticalSwipe = 8
		LiveScanPalm = 10
		NonliveScanPalm = 11
		LatentPalmImpression = 12
		LatentPalmTracing = 13
		LatentPalmPhoto = 14
		LatentPalmLift = 15
		LiveScanOpticalContactPlain = 20
		LiveScanOpticalContactRolled = 21
		LiveScanNonOpticalContactPlain = 22
		LiveScanNonOpticalContactRolled = 23
		LiveScanOpticalContactlessPlain = 24
		LiveScanOpticalContactlessRolled = 25
		LiveScanNonOpticalContactlessPlain = 26
		LiveScanNonOpticalContactlessRolled = 27
		LiveScanContactless = 28
		Other = 29
		Unknown = 255
	End Enum

	Public Enum NFRidgeCountsType
		None = 0
		FourNeighbors = 1
		EightNeighbors = 2
		FourNeighborsWithIndexes = 5
		EightNeighborsWithIndexes = 6
	End Enum

	Public Enum NfeExtractionStatus
		None = 0
		TemplateCreated = 1
		TooFewMinutiae = 90
		QualityCheckFailed = 100
	End Enum

	Public Enum NfeReturnedImage
		None = 0
		Binarized = 1
		Skeletonized = 2
	End Enum

	Public Enum NfeTemplateSize
		Small = 0
		Large = 1
	End Enum

	Public Enum NEPosition
		Unknown = 0
		Right = 1
		Left = 2
		Both = 3
	End Enum

	Public Enum NeeExtractionStatus
		None = 0
		TemplateCreated = 1
		SegmentationFailed = 2
		QualityCheckFailed = 100
	End Enum

	Public Enum NleExtractionStatus
		None = 0
		Ok = 1
		TemplateCreated = 1
		FaceNotDetected = 2
		EyesNotDetected = 3
		FaceTooCloseToImageBorder = 4
		QualityCheckGrayscaleDensityFailed = 100
		QualityCheckFailed = 101
		QualityCheckSharpnessFailed = 102
		LivenessCheckFailed = 200
		GeneralizationFailed = 300
		TemplateCreationFailed = 400
	End Enum

	Public Enum NleTemplateSize
		Small = 0
		Compact = 32
		Medium = 64
		Large = 128
	End Enum

	Public Enum NseExtractionStatus
		None = 0
		TemplateCreated = 1
		TooShort = 2
		TooNoisy = 3
	End Enum

	Public Enum NMatchingSpeed
		Low = 0
		Medium = 128
		High = 256
	End Enum

	Public Enum NMFusionType
		FuseAlways = 0
		SelectByFaceThenFuse = 1
		SelectByIrisThenFuse = 2
	End Enum
End Namespace
