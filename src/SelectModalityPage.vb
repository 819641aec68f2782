' Lets the user either prepare a new biometric template by choosing modalities, or load an
' existing template from a file, either an NTemplate or a standards-based record. The constructor
' and EnableControls set each modality checkbox from its extraction license and, when
' WizardData.UseLocalDb is set outside enrollment, its matching license. The last choice for each
' box is restored from a dictionary shared by all instances. EnableStandardsControls enables the
' record-format buttons from the standards licenses. On Next, a loaded file fills WizardData's
' new-template lists and the capture pages are removed, or else an Add...Page is inserted for each
' checked modality. The Next and Settings handlers are attached when the page opens and detached
' when it closes.
Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Gui
Imports Neurotec.Biometrics.Standards
Imports Neurotec.Images
Imports Neurotec.IO
Imports Neurotec.Licensing
Imports System.IO
Imports System.ComponentModel
Imports Neurotec.Collections.ObjectModel

Public Partial Class SelectModalityPage
	Inherits WizardPage

	''' <summary>
	''' Shared by every instance for the life of the process, keyed by a checkbox's plain label such
	''' as "Fingerprints", so a choice made on one page instance comes back on the next. The
	''' constructor and EnableControls add an entry only the first time an enabled box is seen;
	''' wizard_ClickNext overwrites it later.
	''' </summary>
	Private Shared _lastSelectedModalities As New Dictionary(Of String, Boolean)

#Region "Constructors"
	''' <summary>
	''' Runs the parameterless constructor first, so the license checks and control setup are done
	''' before the title is set.
	''' </summary>
	Public Sub New(ByVal title As String)
		Me.New()
		Me.Title = title
	End Sub

	Public Sub New()
		' This call is required by the designer.
		Me.InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Dim fingerExtractor As Boolean = NLicense.IsComponentActivated("Biometrics.FingerExtraction")
		' A matching license is only required with a local database; otherwise matching counts as
		' available. Enrollment needs extraction alone. For example, with finger extraction
		' licensed, finger matching not licensed and UseLocalDb set, the box is enabled under
		' Enroll but disabled with the "(No license present)" suffix in any other scenario.
		Dim fingerMatching As Boolean = True
		Dim isEnroll As Boolean = WizardData.Scenario = WizardScenario.Enroll
		If WizardData.UseLocalDb Then
			fingerMatching = NLicense.IsComponentActivated("Biometrics.FingerMatching")
		End If
		If fingerExtractor AndAlso (fingerMatching OrElse isEnroll) Then
			chbFingerprints.Enabled = True
			chbFingerprints.Text = "Fingerprints"
			' The label has just been set to its plain text, so it is the dictionary key. The
			' first visit defaults the box to checked and records that. Later visits reuse the
			' stored value.
			If _lastSelectedModalities.ContainsKey(chbFingerprints.Text) Then
				chbFingerprints.Checked = _lastSelectedModalities(chbFingerprints.Text)
			Else
				chbFingerprints.Checked = True
				_lastSelectedModalities.Add(chbFingerprints.Text, chbFingerprints.Checked)
			End If

		Else
			chbFingerprints.Enabled = False
			chbFingerprints.Text = "Fingerprints (No license present)"
		End If

		Dim faceExtractor As Boolean = NLicense.IsComponentActivated("Biometrics.FaceExtraction")
		Dim faceMatching As Boolean = True
		If WizardData.UseLocalDb Then
			faceMatching = NLicense.IsComponentActivated("Biometrics.FaceMatching")
		End If
		If faceExtractor AndAlso (faceMatching OrElse isEnroll) Then
			chbFaces.Enabled = True
			chbFaces.Text = "Faces"
			If _lastSelectedModalities.ContainsKey(chbFaces.Text) Then
				chbFaces.Checked = _lastSelectedModalities.Item(chbFaces.Text)
			Else
				chbFaces.Checked = True
				_lastSelectedModalities.Add(chbFaces.Text, chbFaces.Checked)
			End If
		Else
			chbFaces.Enabled = False
			chbFaces.Text = "Faces (No license present)"
		End If

		Dim irisExtractor As Boolean = NLicense.IsComponentActivated("Biometrics.IrisExtraction")
		Dim irisMatching As Boolean = True
		If WizardData.UseLocalDb Then
			irisMatching = NLicense.IsComponentActivated("Biometrics.IrisMatching")
		End If
		If irisExtractor AndAlso (irisMatching OrElse isEnroll) Then
			chbIrises.Enabled = True
			chbIrises.Text = "Irises"
			If _lastSelectedModalities.ContainsKey(chbIrises.Text) Then
				chbIrises.Checked = _lastSelectedModalities.Item(chbIrises.Text)
			Else
				chbIrises.Checked = True
				_lastSelectedModalities.Add(chbIrises.Text, chbIrises.Checked)
			End If
		Else
			chbIrises.Enabled = False
			chbIrises.Text = "Irises (No license present)"
		End If

		Dim palmExtractor As Boolean = NLicense.IsComponentActivated("Biometrics.PalmExtraction")
		Dim palmMatching As Boolean = True
		If WizardData.UseLocalDb Then
			palmMatching = NLicense.IsComponentActivated("Biometrics.PalmMatching")
		End If
		If palmExtractor AndAlso (palmMatching OrElse isEnroll) Then
			chbPalms.Enabled = True
			chbPalms.Text = "Palms"
			If _lastSelectedModalities.ContainsKey(chbPalms.Text) Then
				chbPalms.Checked = _lastSelectedModalities.Item(chbPalms.Text)
			Else
				' Palms is the one modality that starts unchecked. In non-enroll scenarios,
				' wizard_ClickNext rejects palms combined with any other modality, so checking
				' every box by default would fail there.
				chbPalms.Checked = False
				_lastSelectedModalities.Add(chbPalms.Text, chbPalms.Checked)
			End If
		Else
			chbPalms.Enabled = False
			chbPalms.Text = "Palms (No license present)"
		End If

		Dim voiceExtractor As Boolean = NLicense.IsComponentActivated("Biometrics.VoiceExtraction")
		Dim voiceMatching As Boolean = True
		If WizardData.UseLocalDb Then
			voiceMatching = NLicense.IsComponentActivated("Biometrics.VoiceMatching")
		End If

		If voiceExtractor AndAlso (voiceMatching OrElse isEnroll) Then
			chbVoice.Enabled = True
			chbVoice.Text = "Voice"
			If _lastSelectedModalities.ContainsKey(chbVoice.Text) Then
				chbVoice.Checked = _lastSelectedModalities.Item(chbVoice.Text)
			Else
				chbVoice.Checked = True
				_lastSelectedModalities.Add(chbVoice.Text, chbVoice.Checked)
			End If
		Else
			chbVoice.Enabled = False
			chbVoice.Text = "Voice (No license present)"
		End If

		' Offers *.dat and *.data files first, with an all-files fallback. The same dialog serves
		' NTemplate, AN and BDIF record loading.
		openTemplateDialog.Filter = "Template (*.dat;*.data)|*.dat;*.data| All files (*.*) | *.*"
		' Only the extractor flags are passed on. The standards buttons that need image extraction
		' also depend on them, while matching licenses play no part there.
		EnableStandardsControls(fingerExtractor, faceExtractor, irisExtractor)

	End Sub

#End Region

#Region "Private functions"

	''' <summary>
	''' Repeats the constructor's license rules for all five boxes. RadioButtonCheckedChanged calls
	''' it after it has enabled every box on returning to "Prepare new template", so unlicensed
	''' boxes are disabled and relabelled again. Saved choices are restored from
	''' _lastSelectedModalities.
	''' </summary>
	Private Sub EnableControls()
		Dim faceExtractor As Boolean
		Dim faceMatching As Boolean

		Dim fingerExtractor As Boolean
		Dim fingerMatching As Boolean

		Dim irisExtractor As Boolean
		Dim irisMatching As Boolean

		Dim palmExtractor As Boolean
		Dim palmMatching As Boolean

		Dim voiceExtractor As Boolean
		Dim voiceMatching As Boolean

		Dim isEnroll As Boolean = WizardData.Scenario = WizardScenario.Enroll

		' check extractors licenses
		fingerExtractor = NLicense.IsComponentActivated("Biometrics.FingerExtraction")
		faceExtractor = NLicense.IsComponentActivated("Biometrics.FaceExtraction")
		irisExtractor = NLicense.IsComponentActivated("Biometrics.IrisExtraction")
		palmExtractor = NLicense.IsComponentActivated("Biometrics.PalmExtraction")
		voiceExtractor = NLicense.IsComponentActivated("Biometrics.VoiceExtraction")

		' check matching licenses
		fingerMatching = True
		faceMatching = True
		irisMatching = True
		palmMatching = True
		voiceMatching = True
		' Same rule as the constructor: matching licenses are consulted only with a local
		' database.
		If WizardData.UseLocalDb Then
			fingerMatching = NLicense.IsComponentActivated("Biometrics.FingerMatching")
			faceMatching = NLicense.IsComponentActivated("Biometrics.FaceMatching")
			irisMatching = NLicense.IsComponentActivated("Biometrics.IrisMatching")
			palmMatching = NLicense.IsComponentActivated("Biometrics.PalmMatching")
			voiceMatching = NLicense.IsComponentActivated("Biometrics.VoiceMatching")
		End If

		If fingerExtractor AndAlso (fingerMatching OrElse isEnroll) Then
			chbFingerprints.Enabled = True
			chbFingerprints.Text = "Fingerprints"
			If _lastSelectedModalities.ContainsKey(chbFingerprints.Text) Then
				chbFingerprints.Checked = _lastSelectedModalities.Item(chbFingerprints.Text)
			Else
				chbFingerprints.Checked = True
				_lastSelectedModalities.Add(chbFingerprints.Text, chbFingerprints.Checked)
			End If
		Else
			chbFingerprints.Enabled = False
			chbFingerprints.Text = "Fingerprints (No license present)"
		End If

		If faceExtractor AndAlso (faceMatching OrElse isEnroll) Then
			chbFaces.Enabled = True
			chbFaces.Text = "Faces"
			If _lastSelectedModalities.ContainsKey(chbFaces.Text) Then
				chbFaces.Checked = _lastSelectedModalities.Item(chbFaces.Text)
			Else
				chbFaces.Checked = True
				_lastSelectedModalities.Add(chbFaces.Text, chbFaces.Checked)
			End If
		Else
			chbFaces.Enabled = False
			chbFaces.Text = "Faces (No license present)"
		End If

		If irisExtractor AndAlso (irisMatching OrElse isEnroll) Then
			chbIrises.Enabled = True
			chbIrises.Text = "Irises"
			If _lastSelectedModalities.ContainsKey(chbIrises.Text) Then
				chbIrises.Checked = _lastSelectedModalities.Item(chbIrises.Text)
			Else
				chbIrises.Checked = True
				_lastSelectedModalities.Add(chbIrises.Text, chbIrises.Checked)
			End If
		Else
			chbIrises.Enabled = False
			chbIrises.Text = "Irises (No license present)"
		End If

		If palmExtractor AndAlso (palmMatching OrElse isEnroll) Then
			chbPalms.Enabled = True
			chbPalms.Text = "Palms"
			If _lastSelectedModalities.ContainsKey(chbPalms.Text) Then
				chbPalms.Checked = _lastSelectedModalities.Item(chbPalms.Text)
			Else
				chbPalms.Checked = False
				_lastSelectedModalities.Add(chbPalms.Text, chbPalms.Checked)
			End If
		Else
			chbPalms.Enabled = False
			chbPalms.Text = "Palms (No license present)"
		End If

		If voiceExtractor AndAlso (voiceMatching OrElse isEnroll) Then
			chbVoice.Enabled = True
			chbVoice.Text = "Voice"
			If _lastSelectedModalities.ContainsKey(chbVoice.Text) Then
				chbVoice.Checked = _lastSelectedModalities.Item(chbVoice.Text)
			Else
				chbVoice.Checked = True
				_lastSelectedModalities.Add(chbVoice.Text, chbVoice.Checked)
			End If
		Else
			chbVoice.Enabled = False
			chbVoice.Text = "Voice (No license present)"
		End If
	End Sub

	''' <summary>
	''' Enables each template-format radio button from the standards licenses, adding a suffix to
	''' the label of any that is disabled. The suffix is appended to the current text rather than
	''' replacing it, so this expects to run once per instance, as it does from the constructor.
	''' </summary>
	Private Sub EnableStandardsControls(ByVal fingerExtractor As Boolean, ByVal faceExtractor As Boolean, ByVal irisExtractor As Boolean)
		Dim fingers As Boolean
		Dim fingerTemplates As Boolean
		Dim faces As Boolean
		Dim irises As Boolean
		fingers = NLicense.IsComponentActivated("Biometrics.Standards.Fingers")
		fingerTemplates = NLicense.IsComponentActivated("Biometrics.Standards.FingerTemplates")
		faces = NLicense.IsComponentActivated("Biometrics.Standards.Faces")
		irises = NLicense.IsComponentActivated("Biometrics.Standards.Irises")

		Dim enableANTemplate As Boolean
		Dim enableFMRecord As Boolean
		Dim enableFIRecord As Boolean
		Dim enableFCRecord As Boolean
		Dim enableIIRecord As Boolean

		' AN templates and FM records only need the finger-templates license because they already
		' hold templates. FI, FC and II records hold images, and their loaders run an extractor,
		' so they also need that modality's extraction license.
		enableANTemplate = fingerTemplates
		rbANTemplate.Enabled = enableANTemplate
		If Not enableANTemplate Then
			rbANTemplate.Text &= " (No license present)"
		End If

		enableFMRecord = fingerTemplates
		rbFMRecordAnsi.Enabled = enableFMRecord
		rbFMRecordIso.Enabled = enableFMRecord
		If Not enableFMRecord Then
			rbFMRecordAnsi.Text &= " (No license present)"
			rbFMRecordIso.Text &= " (No license present)"
		End If


		enableFIRecord = fingers AndAlso fingerExtractor
		rbFIRecordAnsi.Enabled = enableFIRecord
		rbFIRecordIso.Enabled = enableFIRecord
		If Not enableFIRecord Then
			rbFIRecordAnsi.Text &= " (No license present)"
			rbFIRecordIso.Text &= " (No license present)"
		End If

		enableFCRecord = faces AndAlso faceExtractor
		rbFCRecordAnsi.Enabled = enableFCRecord
		rbFCRecordIso.Enabled = enableFCRecord
		If Not enableFCRecord Then
			rbFCRecordAnsi.Text &= " (No license present)"
			rbFCRecordIso.Text &= " (No license present)"
		End If


		enableIIRecord = irises AndAlso irisExtractor
		rbIIRecordAnsi.Enabled = enableIIRecord
		rbIIRecordIso.Enabled = enableIIRecord
		If Not enableIIRecord Then
			rbIIRecordAnsi.Text &= " (No license present)"
			rbIIRecordIso.Text &= " (No license present)"
		End If

		' The "standards" choice itself is enabled only if at least one record format is usable.
		rbStandards.Enabled = enableANTemplate OrElse enableFMRecord _
		 OrElse enableFIRecord OrElse enableFCRecord _
		 OrElse enableIIRecord

		' When the AN template button is unusable, the selection moves to the ANSI button of the
		' first usable format, in the order FM, FI, FC, II. If none is usable, the selection is
		' left as it is.
		If Not enableANTemplate Then
			If enableFMRecord Then
				rbFMRecordAnsi.Checked = True
			ElseIf enableFIRecord Then
				rbFIRecordAnsi.Checked = True
			ElseIf enableFCRecord Then
				rbFCRecordAnsi.Checked = True
			ElseIf enableIIRecord Then
				rbIIRecordAnsi.Checked = True
			End If
		End If
	End Sub

	''' <summary>
	''' Returns True only when a file was chosen and its contents were loaded into WizardData. A
	''' cancelled dialog returns False without touching WizardData. Any exception, or a worker
	''' error, shows the error, clears the new templates so no partial load remains, and returns
	''' False. The button checks select the loader in this order: NTemplate, AN template, then a
	''' BDIF record.
	''' </summary>
	Private Function LoadTemplateFromFileDialog() As Boolean
		If openTemplateDialog.ShowDialog() = DialogResult.OK Then
			Try
				Dim buffer As Byte() = File.ReadAllBytes(openTemplateDialog.FileName)
				If (rBtnLoad.Checked) Then
					Return LoadNTemplate(buffer)
				ElseIf (rbANTemplate.Checked) Then
					Return LoadANTemplate(buffer)
				Else
					' ISO if any ISO button of the four record types is checked, otherwise ANSI.
					' Only one radio button in the group is checked, so this follows the chosen
					' format.
					Dim standard As BdifStandard = IIf(rbFMRecordIso.Checked OrElse rbFIRecordIso.Checked _
					                                   OrElse rbFCRecordIso.Checked OrElse rbIIRecordIso.Checked, _
					                                   BdifStandard.Iso, BdifStandard.Ansi)
					' FM records already contain minutiae and are converted in place. FI, II and
					' FC records need feature extraction from images, so they run through
					' LongTaskForm.
					If (rbFMRecordAnsi.Checked OrElse rbFMRecordIso.Checked) Then
						Return LoadFMRecord(buffer, standard)

					Else

						' The worker receives this array as e.Argument and reads the buffer at
						' index 0 and the standard at index 1, so the order must match those
						' loaders.
						Dim args As Object() = New Object() {buffer, standard}
						Dim e As RunWorkerCompletedEventArgs
						If (rbFIRecordAnsi.Checked OrElse rbFIRecordIso.Checked) Then
							e = LongTaskForm.RunLongTask("Loading record ...", AddressOf LoadFIRecord, args)
						ElseIf (rbIIRecordAnsi.Checked OrElse rbIIRecordIso.Checked) Then
							e = LongTaskForm.RunLongTask("Loading record ...", AddressOf LoadIIRecord, args)
						Else
							' Reached when neither an FI nor an II button is checked; the
							' remaining BDIF option here is FC.
							e = LongTaskForm.RunLongTask("Loading record ...", AddressOf LoadFCRecord, args)
						End If

						' An exception inside the worker is not rethrown here. It arrives in
						' e.Error, so it needs its own error display and cleanup beside the Catch
						' below.
						If Not e.Error Is Nothing Then
							Utilities.ShowError(e.Error.ToString)
							WizardData.ClearNewTemplates()
							Return False
						Else
							Return CType(e.Result, Boolean)
						End If
					End If
				End If
			Catch ex As Exception
				Utilities.ShowError(ex.ToString)
				WizardData.ClearNewTemplates()
				Return False
			End Try
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Parses the buffer as an ANSI/NIST-style transaction with standard validation, converts it to
	''' an NTemplate and passes it to the shared NTemplate loader.
	''' </summary>
	Private Function LoadANTemplate(ByVal bytes As Byte()) As Boolean
		Dim template As New ANTemplate(New NBuffer(bytes), ANValidationLevel.Standard)
		Return LoadNTemplate(template.ToNTemplate)
	End Function

	Private Function LoadFMRecord(ByVal bytes As Byte(), ByVal standard As Neurotec.Biometrics.Standards.BdifStandard) As Boolean
		Dim template As New FMRecord(New NBuffer(bytes), standard)
		Return LoadNTemplate(template.ToNTemplate)
	End Function

	''' <summary>
	''' Background worker body. It clears the new templates, then extracts one fingerprint template
	''' per finger view, using that view's position and impression type. A status other than
	''' TemplateCreated throws, stopping the loop. Records already added stay in NewFingers until
	''' LoadTemplateFromFileDialog clears them on the error.
	''' </summary>
	Private Sub LoadFIRecord(ByVal sender As Object, ByVal e As DoWorkEventArgs)
		Dim bytes As Byte() = CType(CType(e.Argument, Object())(0), Byte())
		Dim standard As Neurotec.Biometrics.Standards.BdifStandard = CType(CType(e.Argument, Object())(1), Neurotec.Biometrics.Standards.BdifStandard)

		WizardData.ClearNewTemplates()
		Using template As New FIRecord(bytes, standard)
			Dim extractor As NFExtractor = Fingers.Tools.Extractor
			For Each fingerView As FirFingerView In template.FingerViews
				Using nImage As NImage = fingerView.ToNImage
					Using nImage8 As NGrayscaleImage = nImage.ToGrayscale()
						Dim status As NfeExtractionStatus
						Dim fingerRecord As New Fingers.FingerRecord(Nothing, Nothing, Nothing)
						' Both images are cloned before being stored because the Using blocks
						' dispose nImage and nImage8 at the end of each iteration.
						fingerRecord.OriginalImage = TryCast(nImage.Clone, NImage)
						fingerRecord.Template = extractor.Extract(nImage8, fingerView.Position, fingerView.ImpressionType, status)
						If status <> NfeExtractionStatus.TemplateCreated Then Throw New SampleException(String.Format("Failed to extract finger image, reason: {0}", status))
						fingerRecord.Image = TryCast(nImage8.Clone, NImage)
						WizardData.NewFingers.Add(fingerRecord)
					End Using
				End Using
			Next fingerView
		End Using
		e.Result = True
	End Sub

	Private Sub LoadIIRecord(ByVal sender As Object, ByVal e As DoWorkEventArgs)
		Dim bytes As Byte() = CType(CType(e.Argument, Object())(0), Byte())
		Dim standard As Neurotec.Biometrics.Standards.BdifStandard = CType(CType(e.Argument, Object())(1), Neurotec.Biometrics.Standards.BdifStandard)

		WizardData.ClearNewTemplates()

		Using template As New IIRecord(bytes, standard)

			Dim extractor As NEExtractor = Irises.Tools.Extractor
			For Each irisImage As IirIrisImage In template.IrisImages
				Using nImage As NImage = irisImage.ToNImage
					Using nImage8 As NGrayscaleImage = nImage.ToGrayscale()
						' segDetails is filled by Extract and kept with the record. Iris position
						' is passed as Unknown because the loop does not read a position from the
						' record's images.
						Dim segDetails As NeeSegmentationDetails = Nothing
						Dim status As NeeExtractionStatus
						Dim record As NERecord = extractor.Extract(nImage8, NEPosition.Unknown, segDetails, status)
						If status <> NeeExtractionStatus.TemplateCreated Then Throw New SampleException(String.Format("Failed to extract iris image, reason: {0}", status))

						WizardData.NewIrises.Add(New Irises.IrisRecord(record, segDetails, TryCast(nImage.Clone, NImage)))
					End Using
				End Using
			Next irisImage
		End Using

		e.Result = True
	End Sub

	Private Sub LoadFCRecord(ByVal sender As Object, ByVal e As DoWorkEventArgs)
		Dim bytes As Byte() = CType(CType(e.Argument, Object())(0), Byte())
		Dim standard As Neurotec.Biometrics.Standards.BdifStandard = CType(CType(e.Argument, Object())(1), Neurotec.Biometrics.Standards.BdifStandard)

		WizardData.ClearNewTemplates()

		Using template As New FCRecord(bytes, standard)
			Dim extractor As NLExtractor = Faces.Tools.Extractor
			' The face template size follows the scenario, using the enrollment size for Enroll
			' and the identification size otherwise. It is set once before the loop, so every face
			' in the record uses it.
			extractor.TemplateSize = IIf(WizardData.Scenario = WizardScenario.Enroll, Faces.Tools.EnrollTemplateSize, Faces.Tools.IdentificationTemplateSize)
			For Each faceView As FcrFaceImage In template.FaceImages
				Using nImage As NImage = faceView.ToNImage()
					Using nImage8 As NGrayscaleImage = nImage.ToGrayscale()
						Dim details As NleDetectionDetails = Nothing
						Dim status As NleExtractionStatus
						Dim faceTemplate As NLTemplate = extractor.Extract(nImage8, details, status)
						If status <> NleExtractionStatus.TemplateCreated Then Throw New SampleException(String.Format("Face extraction failed, reason: {0}", status))
						' The detection details are wrapped in a one-element array because the
						' FaceRecord takes an array of them.
						WizardData.NewFaces.Add(New Faces.FaceRecord(faceTemplate, TryCast(nImage.Clone, NImage), New NleDetectionDetails() {details}))
					End Using
				End Using
			Next faceView

			' e.Result is only reached if every face extracted. A failure throws first and reaches
			' the caller through e.Error.
			e.Result = True
		End Using
	End Sub


	''' <summary>
	''' Clears the new templates, then copies each modality that the NTemplate contains into
	''' WizardData's lists without images. Fingers, palms, irises and voices get one wrapper per
	''' record. Faces become a single FaceRecord holding the whole face part. It always returns
	''' True; parsing or conversion exceptions propagate to LoadTemplateFromFileDialog's Catch.
	''' </summary>
	Private Function LoadNTemplate(ByVal template As NTemplate) As Boolean
		WizardData.ClearNewTemplates()

		If Not template.Fingers Is Nothing Then
			For Each record As NFRecord In template.Fingers.Records
				WizardData.NewFingers.Add(New Fingers.FingerRecord(record, Nothing, Nothing))
			Next record
		End If

		If Not template.Palms Is Nothing Then
			For Each palm As NFRecord In template.Palms.Records
				WizardData.NewPalms.Add(New Palms.PalmRecord(palm, Nothing, Nothing))
			Next palm
		End If

		If Not template.Irises Is Nothing Then
			For Each nirecord As NERecord In template.Irises.Records
				WizardData.NewIrises.Add(New Irises.IrisRecord(nirecord))
			Next nirecord
		End If

		If Not template.Voices Is Nothing Then
			For Each voicerecord As NSRecord In template.Voices.Records
				WizardData.NewVoices.Add(New Voices.VoiceRecord(Nothing, voicerecord))
			Next voicerecord
		End If

		If Not template.Faces Is Nothing Then
			WizardData.NewFaces.Add(New Faces.FaceRecord(template.Faces, Nothing, Nothing))
		End If

		Return True
	End Function

	''' <summary>
	''' Builds the NTemplate from raw file bytes; a buffer that is not a valid NTemplate throws
	''' here.
	''' </summary>
	Private Function LoadNTemplate(ByVal bytes() As Byte) As Boolean
		Return LoadNTemplate(New NTemplate(bytes))
	End Function

#End Region

	''' <summary>
	''' CheckedChanged fires for both the button losing its check and the one gaining it. Only the
	''' newly checked one is acted on, so the update runs once per switch. Back on "Prepare new
	''' template", EnableControls enables only the licensed boxes.
	''' </summary>
	Private Sub RadioButtonCheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rBtnLoad.CheckedChanged, rBtnEnrollNew.CheckedChanged, rbStandards.CheckedChanged
		Dim senderRadioButton As RadioButton = CType(sender, RadioButton)
		If senderRadioButton.Checked Then
			' Loading from a file or from a standard makes modality choice meaningless, so every
			' box is disabled; only "Prepare new template" enables them, and EnableControls then
			' applies licenses.
			chbPalms.Enabled = rBtnEnrollNew.Checked
			chbIrises.Enabled = rBtnEnrollNew.Checked
			chbFingerprints.Enabled = rBtnEnrollNew.Checked
			chbFaces.Enabled = rBtnEnrollNew.Checked
			chbVoice.Enabled = rBtnEnrollNew.Checked
			If rBtnEnrollNew.Checked Then EnableControls()
			' The record-format group is usable only while the standards option is selected.
			gbTemplateType.Enabled = rbStandards.Checked
		End If
	End Sub

	Private Sub wizard_ClickSettings(ByVal sender As Object, ByVal e As EventArgs)
		' Opens the settings form on its extraction group.
		SettingsForm.ShowSettingsForm(Me, SettingsForm.SettingsGroup.Extraction, "")
	End Sub

	''' <summary>
	''' Setting cancel to True keeps the wizard on this page. When loading, a successful file load
	''' removes every capture page and makes sure a SummaryPage is present. When preparing new
	''' templates, each checked modality's page is inserted after the nearest earlier modality page
	''' that exists, falling back to this page's Name, so the order is fingerprints, faces, irises,
	''' palms, voice. Example: with only faces and voice checked, faces goes after this page, and
	''' voice fails to find palms and irises but lands after faces.
	''' </summary>
	Private Sub wizard_ClickNext(ByVal sender As Object, ByVal e As EventArgs, ByRef cancel As Boolean)
		cancel = False
		If Not rBtnEnrollNew.Checked Then
			If LoadTemplateFromFileDialog() Then
				_wizard.RemovePage("AddFingerprintsPage")
				_wizard.RemovePage("AddFacesPage")
				_wizard.RemovePage("AddIrisesPage")
				_wizard.RemovePage("AddPalmsPage")
				_wizard.RemovePage("AddVoicesPage")
				If Not _wizard.ContainsPage("SummaryPage") Then _wizard.AddPage(New SummaryPage())
			Else
				cancel = True
				Return
			End If
		Else
			If chbFingerprints.Checked Then
				If Not _wizard.ContainsPage("AddFingerprintsPage") Then
					_wizard.InsertAfterPage(Name, New Fingers.AddFingerprintsPage())
				End If
			Else
				_wizard.RemovePage("AddFingerprintsPage")
			End If
			' Only enabled boxes are saved. An enabled box carries its plain label, which is the
			' key used on restore, and assigning through Item adds a missing key or overwrites an
			' existing one.
			If chbFingerprints.Enabled Then
				_lastSelectedModalities.Item(chbFingerprints.Text) = chbFingerprints.Checked
			End If

			If chbFaces.Checked Then
				If Not _wizard.ContainsPage("AddFacesPage") Then
					Dim tmpPage As WizardPage = New Faces.AddFacesPage
					If Not _wizard.InsertAfterPage("AddFingerprintsPage", tmpPage) Then
						_wizard.InsertAfterPage(Name, tmpPage)
					End If
				End If
			Else
				_wizard.RemovePage("AddFacesPage")
			End If
			If chbFaces.Enabled Then
				_lastSelectedModalities.Item(chbFaces.Text) = chbFaces.Checked
			End If

			If chbIrises.Checked Then
				Dim tmpPage As WizardPage = New Irises.AddIrisesPage
				If Not _wizard.ContainsPage("AddIrisesPage") Then
					If Not _wizard.InsertAfterPage("AddFacesPage", tmpPage) AndAlso _
					   Not _wizard.InsertAfterPage("AddFingerprintsPage", tmpPage) Then
						_wizard.InsertAfterPage(Name, tmpPage)
					End If
				End If
			Else
				_wizard.RemovePage("AddIrisesPage")
			End If
			If chbIrises.Enabled Then
				_lastSelectedModalities.Item(chbIrises.Text) = chbIrises.Checked
			End If

			If chbPalms.Checked Then
				' Outside enrollment, palms cannot be combined with any other modality. The pages
				' inserted or removed above for fingerprints, faces and irises, and their saved
				' choices, remain as set when this cancels.
				If WizardData.Scenario <> WizardScenario.Enroll AndAlso (chbFaces.Checked OrElse chbFingerprints.Checked OrElse chbIrises.Checked OrElse chbVoice.Checked) Then
					Utilities.ShowError("Matching results fusion of palms and other biometric modalities is not supported." & vbLf & "Please unselect palms or other modalities.")
					cancel = True
					Return
				Else
					If Not _wizard.ContainsPage("AddPalmsPage") Then
						Dim tmpPage As WizardPage = New Palms.AddPalmsPage
						If Not _wizard.InsertAfterPage("AddIrisesPage", tmpPage) AndAlso _
						   Not _wizard.InsertAfterPage("AddFacesPage", tmpPage) AndAlso _
						   Not _wizard.InsertAfterPage("AddFingerprintsPage", tmpPage) Then
							_wizard.InsertAfterPage(Name, tmpPage)
						End If
					End If
				End If

			Else
				_wizard.RemovePage("AddPalmsPage")
			End If
			If chbPalms.Enabled Then
				_lastSelectedModalities.Item(chbPalms.Text) = chbPalms.Checked
			End If

			If chbVoice.Checked Then
				If Not _wizard.ContainsPage("AddVoicesPage") Then
					Dim tmpPage As WizardPage = New Voices.AddVoicesPage
					If Not _wizard.InsertAfterPage("AddPalmsPage", tmpPage) AndAlso _
					   Not _wizard.InsertAfterPage("AddIrisesPage", tmpPage) AndAlso _
					   Not _wizard.InsertAfterPage("AddFacesPage", tmpPage) AndAlso _
					   Not _wizard.InsertAfterPage("AddFingerprintsPage", tmpPage) Then
						_wizard.InsertAfterPage(Name, tmpPage)
					End If
				End If
			Else
				_wizard.RemovePage("AddVoicesPage")
			End If

			If chbVoice.Enabled Then
				_lastSelectedModalities.Item(chbVoice.Text) = chbVoice.Checked
			End If

			' The empty-selection check runs after the pages have been adjusted. Cancelling keeps
			' the user here, and the next Next rebuilds the pages from the boxes again.
			If Not chbFingerprints.Checked AndAlso Not chbFaces.Checked AndAlso Not chbIrises.Checked AndAlso Not chbPalms.Checked AndAlso Not chbVoice.Checked Then
				Utilities.ShowError("Please select at least one biometrics type")
				cancel = True
				Return
			End If
		End If

	End Sub

	''' <summary>
	''' The wizard's ClickNext and ClickSettings events are shared by its pages, so handlers are
	''' attached on open and removed on close, and only the visible page responds. Previous is
	''' disabled here, so the user cannot go back from this page.
	''' </summary>
	Private Sub SelectModalityPage_PageOpened(ByVal page As WizardPage, ByVal prevPageCanceled As Boolean) Handles Me.PageOpened
		AddHandler _wizard.ClickNext, AddressOf wizard_ClickNext
		AddHandler _wizard.ClickSettings, AddressOf wizard_ClickSettings
		_wizard.ButtonCancelEnabled = True
		_wizard.ButtonNextEnabled = True
		_wizard.ButtonPreviousEnabled = False
		_wizard.ButtonSettingsEnabled = True
	End Sub

	Private Sub SelectModalityPage_PageClosed(ByVal page As WizardPage) Handles Me.PageClosed
		RemoveHandler _wizard.ClickNext, AddressOf wizard_ClickNext
		RemoveHandler _wizard.ClickSettings, AddressOf wizard_ClickSettings
	End Sub

End Class
