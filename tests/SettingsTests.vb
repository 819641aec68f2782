Imports System.IO
Imports Neurotec.Biometrics
Imports Neurotec.Cluster

''' <summary>
''' The settings form, its panels and the stored settings. Each test points LocalApplicationData
''' (XDG_DATA_HOME under Mono) at a fresh folder and drops the values the Settings classes hold,
''' so the stored settings start empty; a restart is simulated by reloading them from that folder
''' after setting the extractor or matcher back to another value.
''' </summary>
Public Class SettingsTests
	Implements IDisposable

	''' <summary>
	''' A GUID in "N" format (32 hex digits, no hyphens) gives each test instance its own settings
	''' folder, so no test reads values saved by another; Dispose deletes it.
	''' </summary>
	Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "settings-tests-" & Guid.NewGuid().ToString("N"))
	''' <summary>
	''' Read before the constructor overwrites the variable, so Dispose can put it back; when the
	''' variable was unset this is Nothing, and setting Nothing removes the variable again.
	''' </summary>
	Private ReadOnly _previousFolder As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
	''' <summary>
	''' Holds the text of every message box routed through Utilities.MessageHandler; tests assert it
	''' is empty, or holds exactly one expected message.
	''' </summary>
	Private ReadOnly _messages As New List(Of String)()
	''' <summary>
	''' Undo actions built in the constructor and run in the order they were added by Dispose.
	''' </summary>
	Private ReadOnly _restore As New List(Of Action)()

	''' <summary>
	''' The shared extractors, the local matcher and the matching mode get their values back after
	''' each test, so the tests of other classes see them as they were.
	''' </summary>
	Public Sub New()
		' Captured before any test changes it; the lambda closes over this local, not the shared
		' property.
		Dim useLocalDb As Boolean = WizardData.UseLocalDb
		_restore.Add(Sub() WizardData.UseLocalDb = useLocalDb)
		' Snapshots the shared objects before the folder switch and reload, so Dispose restores
		' the values they had before this test class touched them.
		For Each driven As Object In New Object() {Fingers.Tools.Extractor, Faces.Tools.Extractor, Irises.Tools.Extractor, Palms.Tools.Extractor, Voices.Tools.Extractor, LocalMatcher.Instance.Matcher}
			' Only readable and writable properties can be put back, and indexed ones are skipped
			' because GetValue without index arguments cannot read them.
			For Each prop As Reflection.PropertyInfo In driven.GetType().GetProperties().Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0)
				' Declared inside the loop so each closure keeps its own target and value instead
				' of the last iteration's.
				Dim target As Object = driven, value As Object = prop.GetValue(driven)
				_restore.Add(Sub() prop.SetValue(target, value))
			Next
		Next
		' Must precede ReloadSettings so the reload reads from the empty test folder and not from
		' the real user folder.
		Environment.SetEnvironmentVariable("XDG_DATA_HOME", _folder)
		ReloadSettings()
		' Message boxes are replaced by a recorder that answers OK, so no dialog blocks the test
		' and every message can be asserted.
		Utilities.MessageHandler = Function(text, caption, buttons)
									   _messages.Add(text)
									   Return DialogResult.OK
								   End Function
	End Sub

	''' <summary>
	''' The order matters: values are restored, the data folder variable is reset, and only then are
	''' settings reloaded, so Settings.Default once more reads the real user folder for later test
	''' classes.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		Utilities.MessageHandler = Nothing
		' Puts back UseLocalDb first, then every extractor and matcher property snapshotted in the
		' constructor.
		_restore.ForEach(Sub(restore) restore())
		Environment.SetEnvironmentVariable("XDG_DATA_HOME", _previousFolder)
		ReloadSettings()
		' Guarded because a test that never saves creates no folder; the recursive delete removes
		' user.config and db.xml together.
		If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
	End Sub

#Region "Helpers"
	''' <summary>
	''' Reload discards each settings class's in-memory values, so the next read goes to the stored
	''' file; this is what stands in for an application restart.
	''' </summary>
	Private Shared Sub ReloadSettings()
		Fingers.Settings.Default.Reload()
		Faces.Settings.Default.Reload()
		Irises.Settings.Default.Reload()
		Palms.Settings.Default.Reload()
		Voices.Settings.Default.Reload()
		Matching.Settings.Default.Reload()
	End Sub

	''' <summary>
	''' Controls.Find with True searches nested containers, and Single throws when the name matches
	''' no control or several, so a renamed or duplicated control fails loudly; CType throws if the
	''' control has another type.
	''' </summary>
	Private Shared Function Find(Of T As Control)(ByVal owner As Control, ByVal name As String) As T
		Return CType(owner.Controls.Find(name, True).Single(), T)
	End Function

	''' <summary>
	''' Shorthand for a NumericUpDown found by name anywhere inside owner.
	''' </summary>
	Private Shared Function Nud(ByVal owner As Control, ByVal name As String) As NumericUpDown
		Return Find(Of NumericUpDown)(owner, name)
	End Function

	''' <summary>
	''' Shorthand for a CheckBox found by name anywhere inside owner.
	''' </summary>
	Private Shared Function Check(ByVal owner As Control, ByVal name As String) As CheckBox
		Return Find(Of CheckBox)(owner, name)
	End Function

	Private Shared Sub Choose(ByVal owner As Control, ByVal name As String, ByVal text As String)
		Dim combo As ComboBox = Find(Of ComboBox)(owner, name)
		' Items are matched by their ToString text, the caption the user sees; First throws when
		' no item has that caption.
		combo.SelectedItem = combo.Items.Cast(Of Object)().First(Function(item) item.ToString() = text)
	End Sub

	Private Shared Function Chosen(ByVal owner As Control, ByVal name As String) As String
		' Throws NullReferenceException when nothing is selected, which fails the calling test.
		Return Find(Of ComboBox)(owner, name).SelectedItem.ToString()
	End Function

	''' <summary>
	''' Changes a new panel and saves it, reloads the stored settings, runs forget (which sets the
	''' driven extractor or matcher to other values), then hands a new panel to check.
	''' </summary>
	Private Sub AssertKept(Of TPanel As {UserControl, SettingsPanelInterface, New})(ByVal change As Action(Of TPanel), ByVal forget As Action, ByVal check As Action(Of TPanel))
		' The first panel is disposed before the reload, so nothing but the stored settings can
		' carry values to the second panel.
		Using panel As New TPanel()
			change(panel)
			panel.SaveSettings()
		End Using
		' Without this reload the second panel could read the values still cached in memory, and
		' the test would not show that they were written to disk.
		ReloadSettings()
		' After forget, any expected value found on the extractor or matcher in check must have
		' been applied again from the stored settings, not left over from the first panel.
		forget()
		Using panel As New TPanel()
			check(panel)
		End Using
		' Any message box raised while saving, loading or checking fails the test.
		Assert.Empty(_messages)
	End Sub

	''' <summary>
	''' Shows the form the way the pages do and runs act on it once it is open; act ends by
	''' clicking a button that closes it.
	''' </summary>
	Private Shared Sub WhileShown(ByVal group As SettingsForm.SettingsGroup, ByVal panelName As String, ByVal act As Action(Of SettingsForm))
		' The Tick handler cannot throw into the test directly, so its exception is kept here and
		' rethrown once the form has closed.
		Dim failure As Exception = Nothing
		' A Windows Forms timer ticks on the UI thread, so act runs on the thread that owns the
		' form; 50 ms is only the polling interval.
		Using timer As New Timer() With {.Interval = 50}
			AddHandler timer.Tick, Sub()
									   ' Polls until the settings form is open; earlier ticks
									   ' return and wait for the next one.
									   Dim form As SettingsForm = Application.OpenForms.OfType(Of SettingsForm)().FirstOrDefault()
									   If form Is Nothing Then Return
									   ' Stopped before act so act runs once, even if it takes
									   ' longer than the interval or pumps messages.
									   timer.Stop()
									   Try
										   act(form)
									   Catch ex As Exception
										   failure = ex
										   ' Closing the form here lets ShowSettingsForm return
										   ' when act fails before clicking its closing button, so
										   ' the test does not hang.
										   form.Close()
									   End Try
								   End Sub
			' Started before the show call, because the code after it only runs once the form has
			' closed.
			timer.Start()
			SettingsForm.ShowSettingsForm(Nothing, group, panelName)
		End Using
		' The original exception becomes InnerException, keeping its stack trace, while its
		' message becomes the test's failure text.
		If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
	End Sub

	Private Shared Function ShownPanel(ByVal form As SettingsForm) As Control
		' pnlContainer holds the panels, and Single requires exactly one of them to be visible:
		' the panel the form is showing.
		Return Find(Of Panel)(form, "pnlContainer").Controls.Cast(Of Control)().Single(Function(c) c.Visible)
	End Function
#End Region

#Region "Stored settings"
	<Fact>
	Public Sub Provider_KeepsValuesInTheUserFolder_ForANewInstance()
		' A fresh instance rather than Default, so the second instance can only see the values
		' through the stored file.
		Dim first As New Matching.Settings()
		first.TaskMode = ClusterTaskMode.First
		first.Query = "SELECT id FROM nodes"
		first.Save()

		Dim second As New Matching.Settings()
		Assert.Equal(ClusterTaskMode.First, second.TaskMode)
		Assert.Equal("SELECT id FROM nodes", second.Query)
		' ResultsLimit is never set in this test, so 100 is what the settings class gives when
		' nothing is stored.
		Assert.Equal(100, second.ResultsLimit)
		' Never stored and without a default: the getter refuses, so the loaders keep their own value.
		Assert.Throws(Of NullReferenceException)(Function() second.MatchingThreshold)
		' Proves Save wrote user.config below the redirected folder and not below the real user
		' profile.
		Assert.True(File.Exists(Path.Combine(_folder, "Neurotec", "NeurotecSamples", "user.config")))
	End Sub

	<Fact>
	Public Sub Start_AppliesStoredFaceSettingsToTheExtractorAndTheLocalMatcher()
		Faces.Settings.Default.ExtractorMinIod = 55
		Faces.Settings.Default.MatcherThreshold = 60
		Faces.Settings.Default.Save()
		' Save and reload first, so Program.LoadSettings has to take the values from disk.
		ReloadSettings()
		' Both targets get values other than the stored ones (40 and 48 against 55 and 60), so the
		' assertions below show what LoadSettings applied.
		Faces.Tools.Extractor.MinIod = 40
		LocalMatcher.Instance.Matcher.FacesMatchingThresholdNew = 48
		' Local matching is chosen because it is the mode in which the local matcher is expected
		' to take the stored face threshold.
		WizardData.UseLocalDb = True

		Program.LoadSettings()

		Assert.Equal(55, Faces.Tools.Extractor.MinIod)
		Assert.Equal(60, LocalMatcher.Instance.Matcher.FacesMatchingThresholdNew)
	End Sub

	''' <summary>
	''' The probe is the gallery image with its pixels above grey 64 moved weight of the way to
	''' other noise (the dark pupil stays), a pair that scores about 40: above the general
	''' threshold of 12, below the modality's threshold of 72. A finger probe also holds a finger
	''' that matches exactly, and two matched fingers are needed.
	''' </summary>
	<Theory>
	<InlineData("Faces", 0.294, "MatcherThreshold")>
	<InlineData("Irises", 0.296, "MatcherThreshold")>
	<InlineData("Fingers", 0.204, "MatcherMinimalMatchedFingerThreshold")>
	Public Sub StoredModalityThresholdsDecideALocalIdentification(ByVal modality As String, ByVal weight As Double, ByVal setting As String)
		' gallery and probe are built from the same arguments, and other from another seed, so
		' probe is turned into an altered copy of gallery below.
		Dim gallery As Bitmap = NoiseImage(1, 64, 64), probe As Bitmap = NoiseImage(1, 64, 64), other As Bitmap = NoiseImage(2, 64, 64)
		For y As Integer = 0 To 63
			For x As Integer = 0 To 63
				Dim v As Integer = probe.GetPixel(x, y).R
				' Only pixels above 64 move toward other, so the dark ones stay unchanged. For
				' weight 0.294, v = 200 and other 100: 0.706 * 200 + 0.294 * 100 = 170.6, which
				' rounds to 171.
				If v > 64 Then v = CInt(Math.Round((1 - weight) * v + weight * other.GetPixel(x, y).R))
				' The blended grey is written to all three channels so the image stays grey.
				probe.SetPixel(x, y, Color.FromArgb(v, v, v))
			Next
		Next
		' The database file lives in the test folder, so Dispose removes it with the settings.
		Dim database As Database = Database.Load(Path.Combine(_folder, "db.xml"))
		' Only one record is stored. For fingers its second finger comes from other, which the
		' probe also holds, so that finger matches exactly.
		database.Add(New Record("pair", TemplateOf(modality, gallery, other).Save().ToByteArray()))
		' Set well below the probe's score, so only the modality's own threshold can reject it.
		Matching.Settings.Default.MatchingThreshold = 12
		' Needing two matched fingers means the exact second finger alone cannot produce a match;
		' the altered first finger must also pass the threshold.
		Fingers.Settings.Default.MatcherMinimalMatchedFingerCount = 2
		' Finds the modality's settings class by its full type name and reads its shared Default
		' through reflection, so one theory serves all three modalities.
		Dim settings As Configuration.ApplicationSettingsBase = CType(Reflection.Assembly.GetAssembly(GetType(Program)).GetType("Neurotec.Samples." & modality & ".Settings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
		For Each threshold As Integer In {72, 12}
			' Set in memory only, without Save; LoadMatcherSettings reads the current value. With
			' 72 the score of about 40 is rejected, with 12 it passes.
			settings(setting) = threshold
			Program.LoadMatcherSettings(LocalMatcher.Instance.Matcher)
			' The progress callback does nothing; only the returned matches matter.
			Dim found As MatchingResult() = LocalMatcher.Instance.Identify(TemplateOf(modality, probe, other), database, Sub(percent, count) Return)
			' With 72 there must be no single result, with 12 exactly one.
			Assert.Equal(threshold = 12, found.Length = 1)
		Next
	End Sub

	''' <summary>
	''' A face or iris template of the first image, or a finger template of both.
	''' </summary>
	Private Shared Function TemplateOf(ByVal modality As String, ByVal first As Bitmap, ByVal second As Bitmap) As NTemplate
		Dim template As New NTemplate()
		' Only the first bitmap is used here; for fingers the second is converted separately
		' below.
		Dim image As Neurotec.Images.NGrayscaleImage = Neurotec.Images.NImage.FromBitmap(first).ToGrayscale()
		Select Case modality
			Case "Faces"
				Dim details As NleDetectionDetails = Nothing, status As NleExtractionStatus
				' The detection details and status are not checked; the first face record returned
				' is the one added.
				template.AddFaces().Records.Add(Faces.Tools.Extractor.Extract(image, details, status).Records(0))
			Case "Irises"
				Dim details As NeeSegmentationDetails = Nothing, status As NeeExtractionStatus
				template.AddIrises().Records.Add(Irises.Tools.Extractor.Extract(image, NEPosition.Unknown, details, status))
			Case Else
				Dim status As NfeExtractionStatus
				' Status is overwritten by the next extraction and is never checked.
				template.AddFingers().Records.Add(Fingers.Tools.Extractor.Extract(image, NFPosition.RightIndexFinger, NFImpressionType.LiveScanPlain, status))
				template.AddFingers().Records.Add(Fingers.Tools.Extractor.Extract(Neurotec.Images.NImage.FromBitmap(second).ToGrayscale(), NFPosition.RightMiddleFinger, NFImpressionType.LiveScanPlain, status))
		End Select
		Return template
	End Function
#End Region

#Region "Extraction panels"
	<Fact>
	Public Sub FingerprintsPanel_KeepsMinutiaCountAndReturnedImage()
		' Held in a local so forget and check act on the same shared extractor.
		Dim extractor As NFExtractor = Fingers.Tools.Extractor
		AssertKept(Of Fingers.ExtractorParametersPanel)(
			Sub(p)
				Check(p, "chbMinimalMinutiaCount").Checked = True
				Nud(p, "nudMinimalMinutiaCount").Value = 25
				Choose(p, "cbReturnedImage", "Skeletonized")
			End Sub,
			Sub()
				' Set to differ from the saved values, so the assertions after reload show the
				' panel applied the stored 25 and Skeletonized again.
				extractor.MinMinutiaCount = 10
				extractor.ReturnedImage = NfeReturnedImage.None
			End Sub,
			Sub(p)
				Assert.Equal(25D, Nud(p, "nudMinimalMinutiaCount").Value)
				Assert.Equal("Skeletonized", Chosen(p, "cbReturnedImage"))
				Assert.Equal(25, extractor.MinMinutiaCount)
				Assert.Equal(NfeReturnedImage.Skeletonized, extractor.ReturnedImage)
				' Only resets the controls to their defaults; nothing is saved, so the stored
				' settings of this test are untouched.
				p.LoadDefaultSettings()
				Assert.Equal(10D, Nud(p, "nudMinimalMinutiaCount").Value)
				Assert.Equal("Binarized", Chosen(p, "cbReturnedImage"))
			End Sub)
	End Sub

	<Fact>
	Public Sub FacesPanel_KeepsIodFrameCountTemplateSizeAndDetectAll()
		Dim extractor As NLExtractor = Faces.Tools.Extractor
		AssertKept(Of Faces.ExtractorParametersPanel)(
			Sub(p)
				Nud(p, "nudMinIOD").Value = 60
				Nud(p, "nudLiveEnrollFrameCount").Value = 5
				Choose(p, "cbEnrollTemplateSize", "Compact")
				Check(p, "chbDetectAllFeatures").Checked = True
			End Sub,
			Sub()
				' Both differ from the values entered, so the check cannot pass on leftovers.
				extractor.MinIod = 40
				extractor.MaxStreamDurationInFrames = 10
			End Sub,
			Sub(p)
				Assert.Equal(60D, Nud(p, "nudMinIOD").Value)
				Assert.Equal("Compact", Chosen(p, "cbEnrollTemplateSize"))
				Assert.True(Check(p, "chbDetectAllFeatures").Checked)
				Assert.Equal(60, extractor.MinIod)
				' Frame count and template size are read from Faces.Tools and not from the
				' extractor, and detect-all only from the stored setting.
				Assert.Equal(5, Faces.Tools.LiveEnrolFrameCount)
				Assert.Equal(NleTemplateSize.Compact, Faces.Tools.EnrollTemplateSize)
				Assert.True(Faces.Settings.Default.ExtractorDetectAllFeaturesNonLive)
				p.LoadDefaultSettings()
				Assert.Equal(40D, Nud(p, "nudMinIOD").Value)
				' Defaults here are 40 for the minimum IOD and Large for the template size.
				Assert.Equal("Large", Chosen(p, "cbEnrollTemplateSize"))
			End Sub)
	End Sub

	<Fact>
	Public Sub IrisesPanel_KeepsInnerBoundary()
		Dim extractor As NEExtractor = Irises.Tools.Extractor
		AssertKept(Of Irises.ExtractorParametersPanel)(
			Sub(p) Nud(p, "nudInnerFrom").Value = 30,
			Sub() extractor.InnerBoundaryFrom = 20,
			Sub(p)
				Assert.Equal(30D, Nud(p, "nudInnerFrom").Value)
				Assert.Equal(30, extractor.InnerBoundaryFrom)
				p.LoadDefaultSettings()
				Assert.Equal(20D, Nud(p, "nudInnerFrom").Value)
			End Sub)
	End Sub

	<Fact>
	Public Sub PalmsPanel_KeepsMinutiaCountAndRidgeCounts()
		Dim extractor As NFExtractor = Palms.Tools.Extractor
		AssertKept(Of Palms.ExtractorParametersPanel)(
			Sub(p)
				Nud(p, "nudMinimalMinutiaCount").Value = 30
				Choose(p, "cbRidgeCounts", "Four neighbors")
			End Sub,
			Sub() extractor.Reset(),
			Sub(p)
				Assert.Equal(30D, Nud(p, "nudMinimalMinutiaCount").Value)
				Assert.Equal(30, extractor.MinMinutiaCount)
				' The combo caption "Four neighbors" must map to FourNeighbors on the extractor.
				Assert.Equal(NFRidgeCountsType.FourNeighbors, extractor.ExtractedRidgeCounts)
				p.LoadDefaultSettings()
				Assert.Equal("None", Chosen(p, "cbRidgeCounts"))
			End Sub)
	End Sub

	<Fact>
	Public Sub VoicesPanel_KeepsPhraseDurationAndSpeakerDetection()
		Dim extractor As NSExtractor = Voices.Tools.Extractor
		AssertKept(Of Voices.ExtractorParametersPanel)(
			Sub(p)
				Nud(p, "nudMaxPhraseDuration").Value = 8000
				Check(p, "chbUseSpeakerDetection").Checked = False
			End Sub,
			Sub()
				' Differs from the entered 8000 and from the unticked speaker detection.
				extractor.MaxPhraseDurationRaw = 5000
				extractor.UseSpeakerDetection = True
			End Sub,
			Sub(p)
				Assert.Equal(8000D, Nud(p, "nudMaxPhraseDuration").Value)
				Assert.False(Check(p, "chbUseSpeakerDetection").Checked)
				Assert.Equal(8000, extractor.MaxPhraseDurationRaw)
				Assert.False(extractor.UseSpeakerDetection)
				p.LoadDefaultSettings()
				Assert.Equal(5000D, Nud(p, "nudMaxPhraseDuration").Value)
				Assert.True(Check(p, "chbUseSpeakerDetection").Checked)
			End Sub)
	End Sub

	''' <summary>
	''' The controls clamp typed values to their range, so the range is widened here to let an
	''' outside value reach the panel's own check.
	''' </summary>
	<Theory>
	<InlineData("Faces", "nudFaceConfidenceThreshold", 150, "Invalid value for 'Face confidence threshold', you have to specify a number between 0.0 and 100.0!")>
	<InlineData("Fingerprints", "nudQualityThreshold", 150, "Quality threshold should be between 0 and 100 %")>
	Public Sub ExtractionPanel_RefusesAValueOutsideItsRange(ByVal panelName As String, ByVal control As String, ByVal value As Integer, ByVal message As String)
		' The CType on the first branch gives If a common type, UserControl, for both panel kinds.
		Dim panel As UserControl = If(panelName = "Faces", CType(New Faces.ExtractorParametersPanel(), UserControl), New Fingers.ExtractorParametersPanel())
		Using panel
			' Remembered so the test can check that the refused value is put back.
			Dim before As Decimal = Nud(panel, control).Value
			' Without widening, the control would clamp 150 to its maximum and the panel's own
			' range check would never be reached.
			Nud(panel, control).Maximum = 1000
			Nud(panel, control).Value = value
			CType(panel, SettingsPanelInterface).SaveSettings()
			' Exactly one message, with exactly this text.
			Assert.Equal(message, Assert.Single(_messages))
			Assert.Equal(before, Nud(panel, control).Value)
		End Using
	End Sub
#End Region

#Region "Matching panels"
	<Theory, InlineData(True), InlineData(False)>
	Public Sub GeneralPanel_KeepsThresholdAndFusion(ByVal local As Boolean)
		' Decides where the saved values go: the local matcher when True, only the stored settings
		' otherwise; the assertions below switch on the same flag.
		WizardData.UseLocalDb = local
		Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
		AssertKept(Of Matching.GeneralParametersPanel)(
			Sub(p)
				' Across these tests, a caption whose percentage is ten times smaller maps to a
				' threshold 12 higher: 1% is 24, 0.1% is 36, 0.001% is 60 and 0.0001% is 72.
				Choose(p, "cbMatchingThreshold", "0.001%")
				Choose(p, "cbFusionType", "Select by iris then fuse")
			End Sub,
			Sub()
				' 48 differs from the 60 expected, so a local pass proves the threshold was
				' applied again.
				matcher.MatchingThreshold = 48
				matcher.FusionType = NMFusionType.FuseAlways
			End Sub,
			Sub(p)
				Assert.Equal("0.001%", Chosen(p, "cbMatchingThreshold"))
				Assert.Equal("Select by iris then fuse", Chosen(p, "cbFusionType"))
				Assert.Equal(60, If(local, matcher.MatchingThreshold, Matching.Settings.Default.MatchingThreshold))
				Assert.Equal(NMFusionType.SelectByIrisThenFuse, If(local, matcher.FusionType, Matching.Settings.Default.FusionType))
				p.LoadDefaultSettings()
				' The default caption is 0.01% with Fuse always.
				Assert.Equal("0.01%", Chosen(p, "cbMatchingThreshold"))
				Assert.Equal("Fuse always", Chosen(p, "cbFusionType"))
			End Sub)
	End Sub

	<Theory, InlineData(True), InlineData(False)>
	Public Sub FingersMatcherPanel_KeepsSpeedAndRotation(ByVal local As Boolean)
		WizardData.UseLocalDb = local
		Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
		AssertKept(Of Fingers.MatcherParametersPanel)(
			Sub(p)
				Choose(p, "cbSpeed", "High")
				Nud(p, "nudMaxRotation").Value = 90
			End Sub,
			Sub()
				matcher.FingersMatchingSpeed = NMatchingSpeed.Low
				' 128 differs from any value the panel derives from 90 degrees.
				matcher.FingersMaximalRotation = 128
			End Sub,
			Sub(p)
				Assert.Equal("High", Chosen(p, "cbSpeed"))
				Assert.Equal(90D, Nud(p, "nudMaxRotation").Value)
				Assert.Equal(NMatchingSpeed.High, If(local, matcher.FingersMatchingSpeed, Fingers.Settings.Default.MatcherSpeed))
				' The expected value goes through the same conversion the panel uses, instead of
				' repeating its result.
				Assert.Equal(Utilities.MaximalRotationFromDegrees(90), If(local, matcher.FingersMaximalRotation, Fingers.Settings.Default.MatcherMaximalRotation))
				p.LoadDefaultSettings()
				Assert.Equal("Low", Chosen(p, "cbSpeed"))
			End Sub)
	End Sub

	<Theory, InlineData(True), InlineData(False)>
	Public Sub FacesMatcherPanel_KeepsSpeedAndThreshold(ByVal local As Boolean)
		WizardData.UseLocalDb = local
		Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
		AssertKept(Of Faces.MatcherParametersPanel)(
			Sub(p)
				Choose(p, "cbSpeed", "Medium")
				Choose(p, "cbThreshold", "0.0001%")
			End Sub,
			Sub()
				matcher.FacesMatchingSpeed = NMatchingSpeed.Low
				matcher.FacesMatchingThresholdNew = 48
			End Sub,
			Sub(p)
				Assert.Equal("Medium", Chosen(p, "cbSpeed"))
				Assert.Equal("0.0001%", Chosen(p, "cbThreshold"))
				Assert.Equal(NMatchingSpeed.Medium, If(local, matcher.FacesMatchingSpeed, Faces.Settings.Default.MatcherSpeed))
				' 0.0001% maps to 72, six steps of 12 above zero for a ratio of one in a million.
				Assert.Equal(72, If(local, matcher.FacesMatchingThresholdNew, Faces.Settings.Default.MatcherThreshold))
				p.LoadDefaultSettings()
				Assert.Equal("0.01%", Chosen(p, "cbThreshold"))
			End Sub)
	End Sub

	<Theory, InlineData(True), InlineData(False)>
	Public Sub IrisesMatcherPanel_KeepsThresholdAndMatchedCount(ByVal local As Boolean)
		WizardData.UseLocalDb = local
		Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
		AssertKept(Of Irises.MatcherParametersPanel)(
			Sub(p)
				Choose(p, "cbThreshold", "1%")
				Nud(p, "nudMinMatchedIrisCount").Value = 2
			End Sub,
			Sub()
				matcher.IrisesMatchingThreshold = 48
				matcher.IrisesMinMatchedCount = 1
			End Sub,
			Sub(p)
				Assert.Equal("1%", Chosen(p, "cbThreshold"))
				Assert.Equal(2D, Nud(p, "nudMinMatchedIrisCount").Value)
				' 1% maps to 24.
				Assert.Equal(24, If(local, matcher.IrisesMatchingThreshold, Irises.Settings.Default.MatcherThreshold))
				Assert.Equal(2, If(local, matcher.IrisesMinMatchedCount, Irises.Settings.Default.MatcherMinMatchedIrisCount))
				p.LoadDefaultSettings()
				Assert.Equal(1D, Nud(p, "nudMinMatchedIrisCount").Value)
			End Sub)
	End Sub

	<Theory, InlineData(True), InlineData(False)>
	Public Sub PalmsMatcherPanel_KeepsSpeedAndMatchedCount(ByVal local As Boolean)
		WizardData.UseLocalDb = local
		Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
		AssertKept(Of Palms.MatcherParametersPanel)(
			Sub(p)
				Choose(p, "cbSpeed", "High")
				Nud(p, "nudMinMatchedPalmsCount").Value = 3
			End Sub,
			Sub()
				matcher.PalmsMatchingSpeed = NMatchingSpeed.Low
				matcher.PalmsMinMatchedCount = 1
			End Sub,
			Sub(p)
				Assert.Equal("High", Chosen(p, "cbSpeed"))
				Assert.Equal(3D, Nud(p, "nudMinMatchedPalmsCount").Value)
				Assert.Equal(NMatchingSpeed.High, If(local, matcher.PalmsMatchingSpeed, Palms.Settings.Default.MatcherSpeed))
				' The stored setting is read under its own name, MatcherMinimalMatchedPalmsCount,
				' not the control's name.
				Assert.Equal(3, If(local, matcher.PalmsMinMatchedCount, Palms.Settings.Default.MatcherMinimalMatchedPalmsCount))
				p.LoadDefaultSettings()
				Assert.Equal(1D, Nud(p, "nudMinMatchedPalmsCount").Value)
			End Sub)
	End Sub

	<Theory, InlineData(True), InlineData(False)>
	Public Sub VoicesMatcherPanel_KeepsUniquePhrasesOnly(ByVal local As Boolean)
		WizardData.UseLocalDb = local
		Dim matcher As NMatcher = LocalMatcher.Instance.Matcher
		AssertKept(Of Voices.MatcherParametersPanel)(
			Sub(p) Check(p, "chbUniquePhrasesOnly").Checked = False,
			Sub() matcher.VoicesUniquePhrasesOnly = True,
			Sub(p)
				Assert.False(Check(p, "chbUniquePhrasesOnly").Checked)
				' The unticked box must reach the matcher when local, or the stored setting when
				' remote.
				Assert.False(If(local, matcher.VoicesUniquePhrasesOnly, Voices.Settings.Default.MatcherUniquePhrasesOnly))
				p.LoadDefaultSettings()
				Assert.True(Check(p, "chbUniquePhrasesOnly").Checked)
			End Sub)
	End Sub

	<Fact>
	Public Sub RemotePanel_KeepsTaskModeAndResultsLimit()
		' Remote mode only, because that is the mode in which the form offers this panel.
		WizardData.UseLocalDb = False
		AssertKept(Of Matching.RemoteMatcherParametersPanel)(
			Sub(p)
				Choose(p, "cbTaskMode", "Details")
				Check(p, "chbResultsLimit").Checked = True
				Nud(p, "nudResultsLimit").Value = 250
			End Sub,
			Sub()
			End Sub,
			Sub(p)
				Assert.Equal("Details", Chosen(p, "cbTaskMode"))
				Assert.Equal(250D, Nud(p, "nudResultsLimit").Value)
				Assert.Equal(ClusterTaskMode.Details, Matching.Settings.Default.TaskMode)
				Assert.True(Matching.Settings.Default.UseResultsLimit)
				p.LoadDefaultSettings()
				Assert.Equal("Normal", Chosen(p, "cbTaskMode"))
				' The default results limit matches the 100 the provider test sees when nothing is
				' stored.
				Assert.Equal(100D, Nud(p, "nudResultsLimit").Value)
			End Sub)
	End Sub
#End Region

#Region "Settings form"
	<Fact>
	Public Sub Form_ShowsTheAskedPanel_AndCancelChangesNothing()
		Dim extractor As NEExtractor = Irises.Tools.Extractor
		' Captured before the form opens, so Cancel can be shown to leave it unchanged.
		Dim before As Integer = extractor.InnerBoundaryFrom
		WhileShown(SettingsForm.SettingsGroup.Extraction, "Irises",
			Sub(form)
				Dim shown As Control = ShownPanel(form)
				Assert.IsType(Of Irises.ExtractorParametersPanel)(shown)
				Assert.Equal("Irises", Find(Of ListBox)(form, "lbPanels").SelectedItem)
				' Edited but not saved, so only Cancel decides what happens to it.
				Nud(shown, "nudInnerFrom").Value = before + 5
				Find(Of Button)(form, "btnCancel").PerformClick()
			End Sub)
		ReloadSettings()
		Assert.Equal(before, extractor.InnerBoundaryFrom)
		' The getter still throws, as for a value that was never stored, so Cancel wrote nothing
		' to disk.
		Assert.Throws(Of NullReferenceException)(Function() Irises.Settings.Default.ExtractorInnerBoundaryFrom)
	End Sub

	<Fact>
	Public Sub Form_DefaultButtonResetsTheShownPanel()
		WhileShown(SettingsForm.SettingsGroup.Extraction, "Faces",
			Sub(form)
				Dim shown As Control = ShownPanel(form)
				' Both values differ from the defaults (40 and 15), so a reset is visible.
				Nud(shown, "nudMinIOD").Value = 70
				Nud(shown, "nudMaxRollAngleDeviation").Value = 100
				' Default resets the panel while the form stays open; Cancel then closes it
				' without saving.
				Find(Of Button)(form, "btnDefault").PerformClick()
				Assert.Equal(40D, Nud(shown, "nudMinIOD").Value)
				Assert.Equal(15D, Nud(shown, "nudMaxRollAngleDeviation").Value)
				Find(Of Button)(form, "btnCancel").PerformClick()
			End Sub)
	End Sub

	''' <summary>
	''' With no panel asked for, the first one shows; Remote is offered only for remote matching,
	''' and OK saves the panels.
	''' </summary>
	<Theory, InlineData(True), InlineData(False)>
	Public Sub Form_MatchingListsRemoteOnlyWhenRemote_AndOkSaves(ByVal local As Boolean)
		WizardData.UseLocalDb = local
		' Set apart from the 36 that 0.1% maps to, so the final assertion can tell whether OK
		' reached the matcher.
		LocalMatcher.Instance.Matcher.MatchingThreshold = 48
		' An empty panel name asks for no particular panel, so the first entry, General, must be
		' shown.
		WhileShown(SettingsForm.SettingsGroup.Matching, "",
			Sub(form)
				Dim list As ListBox = Find(Of ListBox)(form, "lbPanels")
				Dim expected As New List(Of String) From {"General", "Fingers", "Faces", "Irises", "Palms", "Voices"}
				If Not local Then expected.Add("Remote")
				' Remote is listed last, and only when matching is not local.
				Assert.Equal(expected, list.Items.Cast(Of String)())
				Assert.Equal(0, list.SelectedIndex)
				Choose(ShownPanel(form), "cbMatchingThreshold", "0.1%")
				Find(Of Button)(form, "btnOk").PerformClick()
			End Sub)
		ReloadSettings()
		' OK saves the threshold in both modes.
		Assert.Equal(36, Matching.Settings.Default.MatchingThreshold)
		' The matcher only takes the new value in local mode; in remote mode it keeps its 48.
		Assert.Equal(If(local, 36, 48), LocalMatcher.Instance.Matcher.MatchingThreshold)
		Assert.Empty(_messages)
	End Sub
#End Region
End Class
