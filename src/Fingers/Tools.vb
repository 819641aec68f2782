Imports Neurotec.Biometrics

Namespace Fingers

    ''' <summary>
    ''' Holds one shared extractor, moves extractor and matcher settings to and from
    ''' Settings.Default, and turns finger enums into readable text.
    ''' </summary>
    Public Class Tools

        ''' <summary>
        ''' The extractor is created on first read, and every later caller gets the same instance.
        ''' </summary>
        Public Shared ReadOnly Property Extractor() As NFExtractor
            Get
                ' Every method in this class reaches the extractor through this getter, so they
                ' all share one object. Values applied by LoadExtractorSettings are the ones
                ' SaveExtractorSettings later reads back, and no member of this class ever
                ' replaces the instance.
                If _extractor Is Nothing Then
                    _extractor = New NFExtractor()
                End If
                Return _extractor
            End Get
        End Property
        ''' <summary>
        ''' Backing field for Extractor. It stays Nothing until the getter first runs, and only the
        ''' getter assigns it.
        ''' </summary>
        Private Shared _extractor As NFExtractor = Nothing

        ''' <summary>
        ''' Copies the extractor's current values and the duplicate-check flag into the settings.
        ''' Save writes every setting, so matcher values changed but not yet saved are stored as
        ''' well.
        ''' </summary>
        Public Shared Sub SaveExtractorSettings()
            ' Going through the property instead of the field makes sure an instance exists. If
            ' SaveExtractorSettings runs before anything has read Extractor or loaded settings, it
            ' stores the values of a freshly created extractor.
            Dim nfExtractor As NFExtractor = Tools.Extractor
            With Settings.Default
                ' Each settings name pairs with one extractor property:
                ' ExtractorMinimalMinutiaeCount with MinMinutiaCount, ExtractorRidgeCounts with
                ' ExtractedRidgeCounts, and the rest by matching suffix. LoadExtractorSettings
                ' reads the same seven pairs back, so renaming or adding one here needs the
                ' matching change there.
                .ExtractorMinimalMinutiaeCount = nfExtractor.MinMinutiaCount
                .ExtractorMode = nfExtractor.Mode
                .ExtractorQualityThreshold = nfExtractor.QualityThreshold
                .ExtractorReturnedImage = nfExtractor.ReturnedImage
                .ExtractorTemplateSize = nfExtractor.TemplateSize
                .ExtractorUseQuality = nfExtractor.UseQuality
                .ExtractorRidgeCounts = nfExtractor.ExtractedRidgeCounts
                ' The flag comes from the shared field, not from the extractor. It therefore
                ' records whatever the CheckForDuplicatedFingerprintsDuringEnrollment property was
                ' last set to or last loaded as.
                .CheckForDuplicatedFingerprintsDuringEnrollment = _checkForDuplicatedFingerprintsDuringEnrollment

                ' Nothing in this method is guarded, so an exception from a property read or from
                ' Save reaches the caller. If a read fails partway, the assignments already made
                ' stay in Settings.Default in memory without being written.
                .Save()
            End With
        End Sub

        ''' <summary>
        ''' Reset runs first, so a setting that fails to apply falls back to the extractor default
        ''' rather than an earlier value. Each assignment has its own Try, so one rejected or
        ''' unreadable value does not stop the rest.
        ''' </summary>
        Public Shared Sub LoadExtractorSettings()
            ' This is the same shared instance that SaveExtractorSettings reads. A load followed
            ' by a save therefore writes back only values the extractor accepted, plus defaults
            ' for the rest.
            Dim nfExtractor As NFExtractor = Tools.Extractor
            With Settings.Default
                ' Because Reset runs before any assignment, a stored value that the extractor
                ' rejects ends up as its default. For example, if the stored TemplateSize throws,
                ' the extractor keeps the default size, and a later SaveExtractorSettings writes
                ' that default over the rejected stored value.
                nfExtractor.Reset()

                ' The empty Catch blocks swallow any exception, whether it comes from reading the
                ' setting or from the extractor's setter. Nothing is logged or returned, so the
                ' caller cannot tell which values were applied.
                Try
                    nfExtractor.UseQuality = .ExtractorUseQuality
                Catch
                End Try
                Try
                    nfExtractor.QualityThreshold = .ExtractorQualityThreshold
                Catch
                End Try
                Try
                    ' Mode is applied after the first UseQuality and QualityThreshold assignments
                    ' but before the second ones. Moving the repeated pair above this line would
                    ' change which assignment is the last one.
                    nfExtractor.Mode = .ExtractorMode
                Catch
                End Try
                Try
                    nfExtractor.TemplateSize = .ExtractorTemplateSize
                Catch
                End Try
                Try
                    nfExtractor.ReturnedImage = .ExtractorReturnedImage
                Catch
                End Try
                ' UseQuality and QualityThreshold were already applied above. These later
                ' assignments, made after Mode, TemplateSize and ReturnedImage, are the values
                ' that remain.
                Try
                    nfExtractor.UseQuality = .ExtractorUseQuality
                Catch
                End Try
                Try
                    nfExtractor.QualityThreshold = .ExtractorQualityThreshold
                Catch
                End Try
                Try
                    ' MinMinutiaCount and ExtractedRidgeCounts are each applied once, after every
                    ' other extractor value. A failure here leaves the default from Reset in
                    ' place.
                    nfExtractor.MinMinutiaCount = .ExtractorMinimalMinutiaeCount
                Catch
                End Try
                Try
                    nfExtractor.ExtractedRidgeCounts = .ExtractorRidgeCounts
                Catch
                End Try
                Try
                    ' This writes the field directly instead of going through the property setter.
                    ' The result is the same, because the setter only stores the value.
                    _checkForDuplicatedFingerprintsDuringEnrollment = .CheckForDuplicatedFingerprintsDuringEnrollment
                Catch
                    ' If the stored flag cannot be read, duplicate checking stays on.
                    _checkForDuplicatedFingerprintsDuringEnrollment = True
                End Try
            End With
        End Sub

        ''' <summary>
        ''' There is no reset here, so any item that fails keeps the matcher's current value. Each
        ''' item is guarded separately.
        ''' </summary>
        Public Shared Sub LoadMatcherSettings(ByVal matcher As NMatcher)
            ' There is no Nothing check on matcher. If it is Nothing, each assignment throws
            ' inside its own Try and is caught, so the method returns normally having applied
            ' nothing.
            With Settings.Default
                Try
                    ' The settings map to matcher properties as MatcherSpeed to
                    ' FingersMatchingSpeed, MatcherMode to FingersMode, and
                    ' MatcherMaximalRotation, MatcherMinimalMatchedFingerCount and
                    ' MatcherMinimalMatchedFingerThreshold to the matching Fingers properties.
                    ' SaveMatcherSettings writes the same five pairs.
                    matcher.FingersMatchingSpeed = .MatcherSpeed
                Catch
                End Try
                Try
                    matcher.FingersMode = .MatcherMode
                Catch
                End Try
                Try
                    matcher.FingersMaximalRotation = .MatcherMaximalRotation
                Catch
                End Try
                Try
                    ' The count and its threshold are set separately. If the matcher rejects the
                    ' count, the threshold is still attempted, so the matcher can end up with a
                    ' loaded threshold next to its previous count.
                    matcher.FingersMinMatchedCount = .MatcherMinimalMatchedFingerCount
                Catch
                End Try
                Try
                    matcher.FingersMinMatchedCountThreshold = .MatcherMinimalMatchedFingerThreshold
                Catch
                End Try
            End With
        End Sub

        ''' <summary>
        ''' Save writes every setting, including extractor values changed since the last
        ''' SaveExtractorSettings.
        ''' </summary>
        Public Shared Sub SaveMatcherSettings(ByVal matcher As NMatcher)
            ' Unlike LoadMatcherSettings, this does not tolerate a Nothing matcher. Reading the
            ' first property throws before any setting changes and before Save runs, and the
            ' exception reaches the caller.
            With Settings.Default
                .MatcherMaximalRotation = matcher.FingersMaximalRotation
                .MatcherMinimalMatchedFingerCount = matcher.FingersMinMatchedCount
                .MatcherMinimalMatchedFingerThreshold = matcher.FingersMinMatchedCountThreshold
                .MatcherMode = matcher.FingersMode
                .MatcherSpeed = matcher.FingersMatchingSpeed

                ' An exception from Save is not caught. In that case the five values are already
                ' copied into Settings.Default in memory but not written.
                .Save()
            End With
        End Sub

        ''' <summary>
        ''' Known members map to spaced wording. Any other value falls back to Enum.ToString, which
        ''' gives the member name, or the number if the value is undefined.
        ''' </summary>
        Public Shared Function NFImpressionTypeToString(ByVal impression As NFImpressionType) As String
            ' Each known member returns a fixed English phrase made by splitting the member name
            ' into words and lower-casing all but the first. For example,
            ' LiveScanOpticalContactRolled gives "Live scan optical contact rolled", and Nonlive
            ' stays one word.
            Select Case impression

                Case NFImpressionType.LatentImpression
                    Return "Latent impression"
                Case NFImpressionType.LatentLift
                    Return "Latent lift"
                Case NFImpressionType.LatentPalmImpression
                    Return "Latent palm impression"
                Case NFImpressionType.LatentPalmLift
                    Return "Latent palm lift"
                Case NFImpressionType.LatentPalmPhoto
                    Return "Latent palm photo"
                Case NFImpressionType.LatentPalmTracing
                    Return "Latent palm tracing"
                Case NFImpressionType.LatentPhoto
                    Return "Latent photo"
                Case NFImpressionType.LatentTracing
                    Return "Latent tracing"
                Case NFImpressionType.LiveScanContactless
                    Return "Live scan contactless"
                Case NFImpressionType.LiveScanNonOpticalContactlessPlain
                    Return "Live scan non optical contactless plain"
                Case NFImpressionType.LiveScanNonOpticalContactlessRolled
                    Return "Live scan non optical contactless rolled"
                Case NFImpressionType.LiveScanNonOpticalContactPlain
                    Return "Live scan non optical contact plain"
                Case NFImpressionType.LiveScanNonOpticalContactRolled
                    Return "Live scan non optical contact rolled"
                Case NFImpressionType.LiveScanOpticalContactlessPlain
                    Return "Live scan optical contactless plain"
                Case NFImpressionType.LiveScanOpticalContactlessRolled
                    Return "Live scan optical contactless rolled"
                Case NFImpressionType.LiveScanOpticalContactPlain
                    Return "Live scan optical contact plain"
                Case NFImpressionType.LiveScanOpticalContactRolled
                    Return "Live scan optical contact rolled"
                Case NFImpressionType.LiveScanPalm
                    Return "Live scan palm"
                Case NFImpressionType.LiveScanPlain
                    Return "Live scan plain"
                Case NFImpressionType.LiveScanRolled
                    Return "Live scan rolled"
                Case NFImpressionType.LiveScanVerticalSwipe
                    Return "Live scan vertical swipe"
                Case NFImpressionType.NonliveScanPalm
                    Return "Nonlive scan palm"
                Case NFImpressionType.NonliveScanPlain
                    Return "Nonlive scan plain"
                Case NFImpressionType.NonliveScanRolled
                    Return "Nonlive scan rolled"
                Case NFImpressionType.Other
                    Return "Other"
                Case NFImpressionType.Unknown
                    Return "Unknown"
                Case Else
                    Return impression.ToString()
            End Select
        End Function

        ''' <summary>
        ''' Pairs val with the text from NFImpressionTypeToString.
        ''' </summary>
        Public Shared Function WrapNFImpressionType(ByVal val As NFImpressionType) As Wrapper(Of NFImpressionType)
            ' The label is computed here, once, and passed with val to the Wrapper constructor.
            ' Its text is exactly what NFImpressionTypeToString returns for the same value.
            Return New Wrapper(Of NFImpressionType)(val, NFImpressionTypeToString(val))
        End Function

        ''' <summary>
        ''' Uses the same mapping scheme as NFImpressionTypeToString, with the same fallback for
        ''' values not listed.
        ''' </summary>
        Public Shared Function NFPositionToString(ByVal position As NFPosition) As String
            ' Names are split into words the same way, with no punctuation added. For example,
            ' LeftWritersPalm gives "Left writers palm" and PlainRightFourFingers gives "Plain
            ' right four fingers".
            Select Case position

                Case NFPosition.LeftFullPalm
                    Return "Left full palm"
                Case NFPosition.LeftHypothenar
                    Return "Left hypothenar"
                Case NFPosition.LeftIndexFinger
                    Return "Left index finger"
                Case NFPosition.LeftIndexMiddleFingers
                    Return "Left index middle fingers"
                Case NFPosition.LeftIndexMiddleRingFingers
                    Return "Left index middle ring fingers"
                Case NFPosition.LeftInterdigital
                    Return "Left interdigital"
                Case NFPosition.LeftLittleFinger
                    Return "Left little finger"
                Case NFPosition.LeftLowerPalm
                    Return "Left lower palm"
                Case NFPosition.LeftMiddleFinger
                    Return "Left middle finger"
                Case NFPosition.LeftMiddleRingFingers
                    Return "Left middle ring fingers"
                Case NFPosition.LeftMiddleRingLittleFingers
                    Return "Left middle ring little fingers"
                Case NFPosition.LeftOther
                    Return "Left other"
                Case NFPosition.LeftRingFinger
                    Return "Left ring finger"
                Case NFPosition.LeftRingLittleFingers
                    Return "Left ring little fingers"
                Case NFPosition.LeftThenar
                    Return "Left thenar"
                Case NFPosition.LeftThumb
                    Return "Left thumb"
                Case NFPosition.LeftUpperPalm
                    Return "Left upper palm"
                Case NFPosition.LeftWritersPalm
                    Return "Left writers palm"
                Case NFPosition.PlainLeftFourFingers
                    Return "Plain left four fingers"
                Case NFPosition.PlainLeftThumb
                    Return "Plain left thumb"
                Case NFPosition.PlainRightFourFingers
                    Return "Plain right four fingers"
                Case NFPosition.PlainRightThumb
                    Return "Plain right thumb"
                Case NFPosition.PlainThumbs
                    Return "Plain thumbs"
                Case NFPosition.RightFullPalm
                    Return "Right full palm"
                Case NFPosition.RightHypothenar
                    Return "Right hypothenar"
                Case NFPosition.RightIndexFinger
                    Return "Right index finger"
                Case NFPosition.RightIndexMiddleFingers
                    Return "Right index middle fingers"
                Case NFPosition.RightIndexMiddleRingFingers
                    Return "Right index middle ring fingers"
                Case NFPosition.RightInterdigital
                    Return "Right interdigital"
                Case NFPosition.RightLittleFinger
                    Return "Right little finger"
                Case NFPosition.RightLowerPalm
                    Return "Right lower palm"
                Case NFPosition.RightMiddleFinger
                    Return "Right middle finger"
                Case NFPosition.RightMiddleRingFingers
                    Return "Right middle ring fingers"
                Case NFPosition.RightMiddleRingLittleFingers
                    Return "Right middle ring little fingers"
                Case NFPosition.RightOther
                    Return "Right other"
                Case NFPosition.RightRingFinger
                    Return "Right ring finger"
                Case NFPosition.RightRingLittleFingers
                    Return "Right ring little fingers"
                Case NFPosition.RightThenar
                    Return "Right thenar"
                Case NFPosition.RightThumb
                    Return "Right thumb"
                Case NFPosition.RightUpperPalm
                    Return "Right upper palm"
                Case NFPosition.RightWritersPalm
                    Return "Right writers palm"
                ' Unknown appears in both lookups and maps to "Unknown" in each, so the two enums
                ' show the same text for their unknown member.
                Case NFPosition.Unknown
                    Return "Unknown"
                Case NFPosition.UnknownFourFingers
                    Return "Unknown four fingers"
                Case NFPosition.UnknownPalm
                    Return "Unknown palm"
                Case NFPosition.UnknownThreeFingers
                    Return "Unknown three fingers"
                Case NFPosition.UnknownTwoFingers
                    Return "Unknown two fingers"
                Case Else
                    Return position.ToString()
            End Select
        End Function

        ''' <summary>
        ''' This mirrors WrapNFImpressionType for positions: val and NFPositionToString(val) go to
        ''' the Wrapper constructor, so the label matches NFPositionToString exactly.
        ''' </summary>
        Public Shared Function WrapNFPosition(ByVal val As NFPosition) As Wrapper(Of NFPosition)
            Return New Wrapper(Of NFPosition)(val, NFPositionToString(val))
        End Function

        ''' <summary>
        ''' This is a process-wide flag. It is persisted only by SaveExtractorSettings and restored
        ''' only by LoadExtractorSettings.
        ''' </summary>
        Public Shared Property CheckForDuplicatedFingerprintsDuringEnrollment() As Boolean
            Get
                ' The getter and setter only read and write the shared field. Setting the flag
                ' does not persist it: a later SaveExtractorSettings writes it, and a later
                ' LoadExtractorSettings overwrites it with the stored value.
                Return _checkForDuplicatedFingerprintsDuringEnrollment
            End Get
            Set(ByVal value As Boolean)
                ' Any Boolean is accepted without checks, and the new value is seen at once by
                ' every caller in the process.
                _checkForDuplicatedFingerprintsDuringEnrollment = value
            End Set
        End Property
        ''' <summary>
        ''' Starts as True to match the settings default until LoadExtractorSettings runs.
        ''' </summary>
        Private Shared _checkForDuplicatedFingerprintsDuringEnrollment As Boolean = True
    End Class

End Namespace
