' Shows the face extractor's settings in a settings panel and moves them between the shared
' extractor from Tools and the form controls. LoadSettings fills the controls from that extractor
' and from the template-size and detect-all-features settings kept by Tools. SaveSettings writes
' the controls back one field at a time, then reloads. LoadDefaultSettings fills the controls from
' a fresh extractor and leaves the shared one alone. Typed private properties sit between the
' controls and the extractor; some of their getters throw on out-of-range values, which the
' Validating handlers and SaveSettings turn into visible errors.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Neurotec.Images
Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Client

Namespace Faces
Partial Public Class ExtractorParametersPanel
	Inherits UserControl
	Implements SettingsPanelInterface

	''' <summary>
	''' Shared item list for both template-size combo boxes; each wrapper pairs an enum value with
	''' its display text, and entry 0 (Small) becomes the initial selection.
	''' </summary>
	Private Shared ReadOnly templateSizes() As Wrapper(Of NleTemplateSize) = _
		New Wrapper(Of NleTemplateSize)() {New Wrapper(Of NleTemplateSize)(NleTemplateSize.Small, "Small"), New Wrapper(Of NleTemplateSize)(NleTemplateSize.Compact, "Compact"), New Wrapper(Of NleTemplateSize)(NleTemplateSize.Medium, "Medium"), New Wrapper(Of NleTemplateSize)(NleTemplateSize.Large, "Large")}

	Public Sub New()
		InitializeComponent()
		' The combos are filled before LoadSettings runs, so the template-size properties have
		' items to select from.
		fillTemplateSizes(cbEnrollTemplateSize)
		fillTemplateSizes(cbIdentificationTemplateSize)
		LoadSettings()
	End Sub

	''' <summary>
	''' Both combos get the same shared wrapper array, and selecting index 0 means SelectedItem is
	''' not Nothing when the template-size getters cast it.
	''' </summary>
	Public Sub fillTemplateSizes(ByVal combo As ComboBox)
		combo.Items.AddRange(templateSizes)
		combo.SelectedIndex = 0
	End Sub

	Private Property FaceConfidenceThreshold() As Double
		Get
			Dim value As Double = Convert.ToDouble(nudFaceConfidenceThreshold.Value)
			' Both ends are inclusive, so 0 and 100 pass while 100.5 throws; callers show the
			' exception message.
			If value < 0 OrElse value > 100 Then
				Throw New Exception("Invalid value for 'Face confidence threshold', you have to specify a number between 0.0 and 100.0!")
			End If
			Return value
		End Get
		Set(ByVal value As Double)
			nudFaceConfidenceThreshold.Value = Convert.ToDecimal(value)
		End Set
	End Property

	Private Property FaceQualityThreshold() As Byte
		Get
			' Convert.ToByte rounds a fractional Decimal and throws OverflowException outside
			' 0..255, so the Validating handler below reports such values as errors.
			Return Convert.ToByte(nudFaceQualityThreshold.Value)
		End Get
		Set(ByVal value As Byte)
			nudFaceQualityThreshold.Value = value
		End Set
	End Property

	Private Property MinimalIOD() As Integer
		Get
			Dim value As Integer = Convert.ToInt32(nudMinIOD.Value)
			' The accepted range is 40 to 32768 inclusive, so 39 throws; each IOD bound is checked
			' on its own.
			If value < 40 OrElse value > 32768 Then
				Throw New Exception("Invalid value for 'MinimalIOD', you have to specify a number between 40 and 32768!")
			End If
			Return value
		End Get
		Set(ByVal value As Integer)
			' Assigning NumericUpDown.Value throws ArgumentOutOfRangeException when the value lies
			' outside the control's Minimum and Maximum, which would stop LoadSettings at this
			' line.
			nudMinIOD.Value = value
		End Set
	End Property

	Private Property MaximalIOD() As Integer
		Get
			Dim value As Integer = Convert.ToInt32(nudMaxIOD.Value)
			If value < 40 OrElse value > 32768 Then
				Throw New Exception("Invalid value for 'MaximalIOD', you have to specify a number between 40 and 32768!")
			End If
			Return value
		End Get
		Set(ByVal value As Integer)
			nudMaxIOD.Value = value
		End Set
	End Property

	Private Property MaxRollAngleDeviation() As Short
		Get
			' Convert.ToInt16 rounds before the 0 to 180 check, so 180.4 becomes 180 and passes.
			Dim value As Short = Convert.ToInt16(nudMaxRollAngleDeviation.Value)
			If value < 0 OrElse value > 180 Then
				Throw New Exception("Invalid value for 'Max roll angle deviation', you have to specify a number between 0 and 180!")
			End If
			Return value
		End Get
		Set(ByVal value As Short)
			nudMaxRollAngleDeviation.Value = value
		End Set
	End Property

	Private Property EnrollTemplateSize() As NleTemplateSize
		Get
			' The direct cast relies on the combo holding only wrapper items, as fillTemplateSizes
			' ensures.
			Dim item As Wrapper(Of NleTemplateSize) = CType(cbEnrollTemplateSize.SelectedItem, Wrapper(Of NleTemplateSize))
			Return item.Value
		End Get
		Set(ByVal value As NleTemplateSize)
			cbEnrollTemplateSize.SelectedItem = value
		End Set
	End Property

	Private Property IdentificationTemplateSize() As NleTemplateSize
		Get
			Dim item As Wrapper(Of NleTemplateSize) = CType(cbIdentificationTemplateSize.SelectedItem, Wrapper(Of NleTemplateSize))
			Return item.Value
		End Get
		Set(ByVal value As NleTemplateSize)
			cbIdentificationTemplateSize.SelectedItem = value
		End Set
	End Property

	Private Property LiveEnrolFrameCount() As Integer
		Get
			Return Convert.ToInt32(nudLiveEnrollFrameCount.Value)
		End Get
		Set(ByVal value As Integer)
			nudLiveEnrollFrameCount.Value = value
		End Set
	End Property

	Private Property MaxYawAngleDeviation() As Short
		Get
			' Unlike the roll angle, the yaw getter does no range check of its own.
			Return Convert.ToInt16(nudYaw.Value)
		End Get
		Set(ByVal value As Short)
			nudYaw.Value = value
		End Set
	End Property

	Private Sub nudMinIOD_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudMinIOD.Validating
	End Sub

	Private Sub nudMaxIOD_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudMaxIOD.Validating
	End Sub

	Private Sub nudFaceQualityThreshold_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudFaceQualityThreshold.Validating
		Try
			' The property is read only to run its conversion and range check; success clears the
			' error icon, while failure shows the message and sets e.Cancel so focus stays on the
			' control.
			Dim value As Byte = FaceQualityThreshold
			errorProvider.SetError(CType(sender, Control), "")
		Catch ex As Exception
			errorProvider.SetError(CType(sender, Control), ex.Message)
			e.Cancel = True
		End Try
	End Sub

	Private Sub nudMaxRollAngleDeviation_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudMaxRollAngleDeviation.Validating
		Try
			Dim value As Short = MaxRollAngleDeviation
			errorProvider.SetError(CType(sender, Control), "")
		Catch ex As Exception
			errorProvider.SetError(CType(sender, Control), ex.Message)
			e.Cancel = True
		End Try
	End Sub

	Public Sub SaveSettings() Implements SettingsPanelInterface.SaveSettings
		Dim extractor As NLExtractor = Tools.Extractor
		' Each field gets its own Try, so one rejected value shows an error and the remaining
		' fields are still written.
		Try
			extractor.FaceConfidenceThreshold = FaceConfidenceThreshold 
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		Try
			extractor.FaceQualityThreshold = FaceQualityThreshold 
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		Try
			extractor.MinIod = MinimalIOD 
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		Try
			extractor.MaxIod = MaximalIOD
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		Try
			extractor.MaxRollAngleDeviation = MaxRollAngleDeviation 
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		Try
			extractor.FavorLargestFace = chbFavorLargestFace.Checked 
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		Try
			' The liveness threshold is written straight from the control, with no range check in
			' this panel.
			extractor.LivenessThreshold = Convert.ToDouble(nudLivenessThreshold.Value)
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		Try
			extractor.UseLivenessCheck = chbUseLivenessCheck.Checked 
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		Try
			extractor.MaxYawAngleDeviation = MaxYawAngleDeviation 
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		Try
			extractor.MaxStreamDurationInFrames = LiveEnrolFrameCount
		Catch ex As Exception
			Utilities.ShowError(ex)
		End Try
		' Template sizes and detect-all-features are not set on the extractor here but handed to
		' Tools for storage.
		Tools.SaveExtractorSettings(EnrollTemplateSize, IdentificationTemplateSize, chbDetectAllFeatures.Checked)
		' Reloading makes every control show the extractor's current value, including fields whose
		' getter threw and so were never assigned.
		LoadSettings()
	End Sub

	Public ReadOnly Property DisplayName() As String Implements SettingsPanelInterface.DisplayName
		Get
			Return "Faces"
		End Get
	End Property

	Public Sub LoadSettings() Implements SettingsPanelInterface.LoadSettings
		Dim detectAllFeatures As Boolean
		Dim enrollSize As NleTemplateSize
		Dim identificationSize As NleTemplateSize
		' The three locals are handed to Tools.LoadExtractorSettings, which supplies the stored
		' template sizes and feature flag.
		Tools.LoadExtractorSettings(enrollSize, identificationSize, detectAllFeatures)
		Dim extractor As NLExtractor = Tools.Extractor
		FaceConfidenceThreshold = extractor.FaceConfidenceThreshold
		FaceQualityThreshold = extractor.FaceQualityThreshold
		MinimalIOD = extractor.MinIod
		MaximalIOD = extractor.MaxIod
		MaxRollAngleDeviation = extractor.MaxRollAngleDeviation
		EnrollTemplateSize = enrollSize
		IdentificationTemplateSize = identificationSize
		chbFavorLargestFace.Checked = extractor.FavorLargestFace
		chbUseLivenessCheck.Checked = extractor.UseLivenessCheck
		nudLivenessThreshold.Value = Convert.ToDecimal(extractor.LivenessThreshold)
		LiveEnrolFrameCount = extractor.MaxStreamDurationInFrames
		' Yaw is set on the control directly rather than through MaxYawAngleDeviation, with the
		' same effect.
		nudYaw.Value = extractor.MaxYawAngleDeviation
		chbDetectAllFeatures.Checked = detectAllFeatures
	End Sub

	Public Sub LoadDefaultSettings() Implements SettingsPanelInterface.LoadDefaultSettings
		' A temporary extractor supplies the library's default values; Using disposes it, and the
		' shared extractor stays unchanged until SaveSettings.
		Using extractor As New NLExtractor()
			FaceConfidenceThreshold = extractor.FaceConfidenceThreshold
			FaceQualityThreshold = extractor.FaceQualityThreshold
			MinimalIOD = extractor.MinIod
			MaximalIOD = extractor.MaxIod
			MaxRollAngleDeviation = extractor.MaxRollAngleDeviation
			chbFavorLargestFace.Checked = extractor.FavorLargestFace
			chbUseLivenessCheck.Checked = extractor.UseLivenessCheck
			nudLivenessThreshold.Value = Convert.ToDecimal(extractor.LivenessThreshold)
			' Template-size defaults depend on WizardData.AcceleratorMode: Small for both when it
			' is set, Large for both otherwise.
			If WizardData.AcceleratorMode Then
				EnrollTemplateSize = NleTemplateSize.Small
				IdentificationTemplateSize = NleTemplateSize.Small
			Else
				EnrollTemplateSize = NleTemplateSize.Large
				IdentificationTemplateSize = NleTemplateSize.Large
			End If
			LiveEnrolFrameCount = extractor.MaxStreamDurationInFrames
			MaxYawAngleDeviation = extractor.MaxYawAngleDeviation
			' Detect-all-features always defaults to checked, whatever the mode.
			chbDetectAllFeatures.Checked = True
		End Using
	End Sub

End Class
End Namespace
