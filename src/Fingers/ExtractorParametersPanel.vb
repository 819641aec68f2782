' Settings panel that edits the fingerprint extractor held by Tools. Combo boxes are filled from
' fixed value and label tables, and each control is read and written through a private property.
' LoadSettings has Tools reload its stored settings, then copies the extractor's values into the
' controls. SaveSettings writes every control value back onto the extractor, saves it through
' Tools and reloads, so the panel ends up showing what the extractor holds. LoadDefaultSettings
' fills the controls from a fresh extractor and saves nothing.
Imports System.ComponentModel
Imports System.Windows.Forms

Imports Neurotec.Biometrics
Imports System


Namespace Fingers
Partial Public Class ExtractorParametersPanel
	Inherits UserControl
	Implements SettingsPanelInterface

#Region "Constant wrappers for settings values"

	''' <summary>
	''' Pairs each numeric mode written to NFExtractor.Mode with its display label; the combo box
	''' lists them in this array order, not numeric order, and the tables are shared by every panel
	''' instance.
	''' </summary>
	Private Shared ReadOnly extractorModes As Wrapper(Of UInt32)() = {
		New Wrapper(Of UInt32)(0UI, "General"),
		New Wrapper(Of UInt32)(900UI, "Atmel Finger Chip"),
		New Wrapper(Of UInt32)(811UI, "Authentec Aes2501B"),
		New Wrapper(Of UInt32)(810UI, "Authentec Aes4000"),
		New Wrapper(Of UInt32)(800UI, "Authentec AFS2"),
		New Wrapper(Of UInt32)(200UI, "BiometriKa FX2000"),
		New Wrapper(Of UInt32)(201UI, "BiometriKa FX3000"),
		New Wrapper(Of UInt32)(1000UI, "BMF BLP100"),
		New Wrapper(Of UInt32)(1300UI, "CrossMatch Verifier 300"),
		New Wrapper(Of UInt32)(100UI, "DigitalPersona U.are.U"),
		New Wrapper(Of UInt32)(1600UI, "Digent Izzix"),
		New Wrapper(Of UInt32)(1200UI, "Ethentica"),
		New Wrapper(Of UInt32)(1800UI, "Fujitsu MBF200"),
		New Wrapper(Of UInt32)(1900UI, "Futronic FS80"),
		New Wrapper(Of UInt32)(400UI, "Identix TouchView"),
		New Wrapper(Of UInt32)(700UI, "IdenticatorTechnology DF90"),
		New Wrapper(Of UInt32)(401UI, "Identix DFR2090"),
		New Wrapper(Of UInt32)(300UI, "Keytronic SecureDesktop"),
		New Wrapper(Of UInt32)(2000UI, "LighTuning LTT-C500"),
		New Wrapper(Of UInt32)(1400UI, "Nitgen Fingkey Hamster"),
		New Wrapper(Of UInt32)(500UI, "PreciseBiometrics 100CS"),
		New Wrapper(Of UInt32)(1100UI, "Secugen Hamster"),
		New Wrapper(Of UInt32)(1700UI, "Startek FM200"),
		New Wrapper(Of UInt32)(1500UI, "Testech Bio-i"),
		New Wrapper(Of UInt32)(2100UI, "Tacoma CMOS"),
		New Wrapper(Of UInt32)(600UI, "Upek TouchChip")
	}

	Private Shared ReadOnly extractorTemplateSizes As Wrapper(Of NfeTemplateSize)() = {
		New Wrapper(Of NfeTemplateSize)(NfeTemplateSize.Small, "Small"),
		New Wrapper(Of NfeTemplateSize)(NfeTemplateSize.Large, "Large")
	}

	Private Shared ReadOnly extractorReturnedImages As Wrapper(Of NfeReturnedImage)() = {
		New Wrapper(Of NfeReturnedImage)(NfeReturnedImage.None, "None"),
		New Wrapper(Of NfeReturnedImage)(NfeReturnedImage.Binarized, "Binarized"),
		New Wrapper(Of NfeReturnedImage)(NfeReturnedImage.Skeletonized, "Skeletonized")
	}

	Private Shared ReadOnly extractorRidgeCounts As Wrapper(Of NFRidgeCountsType)() = {
		New Wrapper(Of NFRidgeCountsType)(NFRidgeCountsType.None, "None"),
		New Wrapper(Of NFRidgeCountsType)(NFRidgeCountsType.FourNeighbors, "Four neighbors"),
		New Wrapper(Of NFRidgeCountsType)(NFRidgeCountsType.FourNeighborsWithIndexes, "Four neighbors with indexes"),
		New Wrapper(Of NFRidgeCountsType)(NFRidgeCountsType.EightNeighbors, "Eight neighbors"),
		New Wrapper(Of NFRidgeCountsType)(NFRidgeCountsType.EightNeighborsWithIndexes, "Eight neighbors with indexes")
	}

#End Region

	Public Sub New()
		InitializeComponent()

		' BeginUpdate and EndUpdate stop the combo box from redrawing after each added item.
		cbMode.BeginUpdate()
		For Each mode As Wrapper(Of UInt32) In extractorModes
			cbMode.Items.Add(mode)
		Next
		cbMode.EndUpdate()

		cbTemplateSize.BeginUpdate()
		For Each templateSizeItem As Wrapper(Of NfeTemplateSize) In extractorTemplateSizes
			cbTemplateSize.Items.Add(templateSizeItem)
		Next
		cbTemplateSize.EndUpdate()


		cbReturnedImage.BeginUpdate()
		For Each returnedImageItem As Wrapper(Of NfeReturnedImage) In extractorReturnedImages
			cbReturnedImage.Items.Add(returnedImageItem)
		Next
		cbReturnedImage.EndUpdate()

		cbRidgeCounts.BeginUpdate()
		For Each ridgeCount As Wrapper(Of NFRidgeCountsType) In extractorRidgeCounts
			cbRidgeCounts.Items.Add(ridgeCount)
		Next
		cbRidgeCounts.EndUpdate()

		' Runs only after every list is filled, because loading settings assigns selections to
		' these combo boxes.
		Me.LoadSettings()

	End Sub

	Private Property TemplateExtractionMode() As UInt32
		Get
			' An item must be selected: with none, the cast yields Nothing and reading Value
			' throws, which SaveSettings catches and reports like any other failed setting.
			Dim value As Wrapper(Of UInt32) = DirectCast(cbMode.SelectedItem, Wrapper(Of UInt32))
			Return value.Value
		End Get
		Set
			Me.cbMode.SelectedItem = value
		End Set
	End Property

	Private Property TemplateSize() As NfeTemplateSize
		Get
			Dim value As Wrapper(Of NfeTemplateSize) = DirectCast(cbTemplateSize.SelectedItem, Wrapper(Of NfeTemplateSize))
			Return value.Value
		End Get
		Set
			Me.cbTemplateSize.SelectedItem = value
		End Set
	End Property

	Private Property ReturnedImage() As NfeReturnedImage
		Get
			Dim value As Wrapper(Of NfeReturnedImage) = DirectCast(cbReturnedImage.SelectedItem, Wrapper(Of NfeReturnedImage))
			Return value.Value
		End Get
		Set
			Me.cbReturnedImage.SelectedItem = value
		End Set
	End Property

	Private Property UseMinimalMinutiaeCount() As Boolean
		Get
			Return Me.chbMinimalMinutiaCount.Checked
		End Get
		Set
			Me.chbMinimalMinutiaCount.Checked = value
		End Set
	End Property


	Private Property MinimalMinutiaeCount() As Integer
		Get
			' Convert.ToInt32 rounds the Decimal value of the numeric box to the nearest integer,
			' with ties going to the even number.
			Return Convert.ToInt32(nudMinimalMinutiaCount.Value)
		End Get
		Set
			nudMinimalMinutiaCount.Value = value
		End Set
	End Property

	Private Property UseExtractorQualityThreshold() As Boolean
		Get
			Return Me.chbUseQuality.Checked
		End Get
		Set
			Me.chbUseQuality.Checked = value
		End Set
	End Property

	Private Property ExtractorQualityThreshold() As Byte
		Get
			' Convert.ToByte rounds (50.6 becomes 51) and throws for values outside 0..255, and
			' the check below rejects 101..255, so any out-of-range entry surfaces as an exception
			' that both the Validating handler and SaveSettings rely on.
			Dim value As Byte = Convert.ToByte(nudQualityThreshold.Value)
			If value < 0 OrElse value > 100 Then
				Throw New Exception("Quality threshold should be between 0 and 100 %")
			End If
			Return value
		End Get
		Set
			Me.nudQualityThreshold.Value = value
		End Set
	End Property

	Private Property RidgeCounts() As NFRidgeCountsType
		Get
			Dim value As Wrapper(Of NFRidgeCountsType) = DirectCast(cbRidgeCounts.SelectedItem, Wrapper(Of NFRidgeCountsType))
			Return value.Value
		End Get
		Set
			Me.cbRidgeCounts.SelectedItem = value
		End Set
	End Property

	Private Sub chbMinimalMinutiaCount_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chbMinimalMinutiaCount.CheckedChanged
		' The count box is editable only while the checkbox is ticked; SaveSettings reads the
		' checkbox itself, not this Enabled state, to decide whether the count is used.
		nudMinimalMinutiaCount.Enabled = chbMinimalMinutiaCount.Checked
	End Sub

	Private Sub nudQualityThreshold_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles nudQualityThreshold.Validating
		Try
			' Reading the property runs its range checks; the returned value is discarded.
			Dim threshold As Integer = ExtractorQualityThreshold
			errorProvider.SetError(CType(sender, Control), "")

		Catch ex As Exception
			' The message appears beside the box, and cancelling keeps focus there until a valid
			' value is entered.
			errorProvider.SetError(CType(sender, Control), ex.Message)
			e.Cancel = True
		End Try

	End Sub

	Private Sub chbUseQuality_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chbUseQuality.CheckedChanged
		nudQualityThreshold.Enabled = chbUseQuality.Checked
	End Sub

	Public Sub SaveSettings() Implements SettingsPanelInterface.SaveSettings
		Dim extractor As NFExtractor = Tools.Extractor

		' Each setting is written in its own Try, so a rejected or unreadable value is reported
		' and the remaining settings are still applied.
		Try
			extractor.UseQuality = UseExtractorQualityThreshold
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try

		Try
			extractor.QualityThreshold = ExtractorQualityThreshold
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try

		Try
			extractor.Mode = TemplateExtractionMode
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try

		Try
			extractor.TemplateSize = TemplateSize
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try

		Try
			extractor.ReturnedImage = ReturnedImage
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try

		Try
			extractor.ExtractedRidgeCounts = RidgeCounts
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try

		Try
			' An unticked box stores 0, and UpdateSettingsUsingExtractor reads 0 back as unticked;
			' for example, unticked with 20 in the box saves 0, and after the reload the box shows
			' 0, unticked.
			If chbMinimalMinutiaCount.Checked Then
				extractor.MinMinutiaCount = MinimalMinutiaeCount
			Else
				extractor.MinMinutiaCount = 0
			End If
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try

		' Duplicate checking is a Tools setting, not an extractor property, so it is assigned
		' here, before saving.
		Tools.CheckForDuplicatedFingerprintsDuringEnrollment = Me.chbCheckForDuplicates.Checked
		' The LoadSettings call below then refreshes every control from the extractor, so a
		' setting whose write failed shows the extractor's current value again.
		Tools.SaveExtractorSettings()

		'reload the updated settings
		LoadSettings()
	End Sub

	Public ReadOnly Property DisplayName() As String Implements SettingsPanelInterface.DisplayName
		Get
			Return "Fingerprints"
		End Get
	End Property

	''' <summary>
	''' Each checkbox is set after its numeric box; changing it can fire the CheckedChanged handler
	''' that enables or disables that box.
	''' </summary>
	Private Sub UpdateSettingsUsingExtractor(ByVal extractor As NFExtractor)
		Me.TemplateSize = extractor.TemplateSize
		Me.ReturnedImage = extractor.ReturnedImage
		Me.TemplateExtractionMode = extractor.Mode
		Me.ExtractorQualityThreshold = extractor.QualityThreshold
		Me.UseExtractorQualityThreshold = extractor.UseQuality
		Me.MinimalMinutiaeCount = extractor.MinMinutiaCount
		Me.UseMinimalMinutiaeCount = extractor.MinMinutiaCount > 0
		Me.RidgeCounts = extractor.ExtractedRidgeCounts
	End Sub

	Public Sub LoadSettings() Implements SettingsPanelInterface.LoadSettings
		' Tools reloads its stored extractor settings before the controls are filled from
		' Tools.Extractor.
		Tools.LoadExtractorSettings()
		Me.chbCheckForDuplicates.Checked = Tools.CheckForDuplicatedFingerprintsDuringEnrollment
		UpdateSettingsUsingExtractor(Tools.Extractor)
	End Sub

	Public Sub LoadDefaultSettings() Implements SettingsPanelInterface.LoadDefaultSettings
		' A new NFExtractor supplies the default values and is disposed when the Using block ends;
		' nothing is saved until SaveSettings runs.
		Using extractor = New NFExtractor()
			UpdateSettingsUsingExtractor(extractor)
		End Using
		Me.chbCheckForDuplicates.Checked = True
	End Sub
End Class
End Namespace
