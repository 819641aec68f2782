Imports System.Drawing.Imaging
Imports System.IO
Imports Neurotec.Biometrics
Imports Neurotec.Samples

''' <summary>
''' Loading ANSI/NIST, ANSI and ISO record files on the modality page. Their choices sit behind
''' licence checks that are refused, so the record type is chosen directly and Next is clicked
''' with the file dialog answered, as a user would.
''' </summary>
<Collection("WizardData")>
Public Class StandardsTests
	Implements IDisposable

	Private Const US As Char = ChrW(&H1F), RS As Char = ChrW(&H1E), GS As Char = ChrW(&H1D), FS As Char = ChrW(&H1C)

	Private ReadOnly _messages As List(Of String) = CaptureMessages(DialogResult.Yes)
	Private ReadOnly _wizard As WizardForm = MainForm.CreateWizard(WizardScenario.Enroll)
	Private ReadOnly _page As SelectModalityPage

	Public Sub New()
		_wizard.Show()
		_wizard.ShowPage(0, False)
		_page = CType(_wizard.GetCurrentPage(), SelectModalityPage)
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		CloseWizard(_wizard, Function() True)
	End Sub

	''' <summary>
	''' Chooses the record type, clicks Next and answers the file dialog with the bytes; returns the
	''' Summary page's list entries (Nothing when the wizard stayed on this page).
	''' </summary>
	Private Function Load(ByVal choice As String, ByVal bytes As Byte()) As Object()
		Dim name As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dat")
		File.WriteAllBytes(name, bytes)
		Control(Of RadioButton)(_page, "rbStandards").Checked = True
		Control(Of RadioButton)(_page, choice).Checked = True
		AnswerFileDialog(Control(Of OpenFileDialog)(_page, "openTemplateDialog"), name)
		ClickNext(_wizard)
		If _wizard.CurrentPageNumber = 0 Then Return Nothing
		Return Control(Of ListView)(_wizard.GetCurrentPage(), "listView").Items.Cast(Of ListViewItem)().Select(Function(i) i.Tag).ToArray()
	End Function

#Region "Record bytes"
	Private Shared Function Number(ByVal value As Long, ByVal size As Integer) As Byte()
		Dim bytes(size - 1) As Byte
		For i As Integer = size - 1 To 0 Step -1
			bytes(i) = CByte(value And &HFF)
			value >>= 8
		Next
		Return bytes
	End Function

	Private Shared Function Ascii(ByVal value As String) As Byte()
		Return Text.Encoding.ASCII.GetBytes(value)
	End Function

	Private Shared Function Encode(ByVal bmp As Bitmap, ByVal format As ImageFormat) As Byte()
		Using stream As New MemoryStream()
			bmp.Save(stream, format)
			bmp.Dispose()
			Return stream.ToArray()
		End Using
	End Function

	''' <summary>
	''' Joins the parts and writes the record length (size bytes at offset 8) into them.
	''' </summary>
	Private Shared Function Record(ByVal size As Integer, ByVal ParamArray parts As Byte()()) As Byte()
		Dim bytes As Byte() = parts.SelectMany(Function(p) p).ToArray()
		Number(bytes.Length, size).CopyTo(bytes, 8)
		Return bytes
	End Function

	''' <summary>
	''' A finger image record whose views hold the given image data, compressed as compression says.
	''' </summary>
	Private Shared Function FIRecord(ByVal ansi As Boolean, ByVal compression As Byte, ByVal ParamArray images As Byte()()) As Byte()
		Dim parts As New List(Of Byte())()
		parts.Add(Ascii("FIR" & ChrW(0) & "010" & ChrW(0)))
		parts.Add(Number(0, If(ansi, 10, 6)))
		parts.Add(Number(0, 4))
		parts.Add(New Byte() {CByte(images.Length), 1, 1, 244, 1, 244, 1, 244, 1, 244, 8, compression, 0, 0})
		For Each image As Byte() In images
			' Right index finger, live-scan rolled, 128 x 128.
			parts.Add(Number(14 + image.Length, 4))
			parts.Add(New Byte() {2, 1, 1, 80, 1, 0, 128, 0, 128, 0})
			parts.Add(image)
		Next
		Return Record(6, parts.ToArray())
	End Function

	Private Shared Function FMRecord(ByVal ansi As Boolean) As Byte()
		Dim minutiae As Byte() = {&H40, 10, 0, 20, 30, 60, &H80, 90, 0, 40, 64, 60, 0, 50, 0, 100, 128, 60}
		Dim parts As New List(Of Byte())()
		parts.Add(Ascii("FMR" & ChrW(0) & " 20" & ChrW(0)))
		parts.Add(Number(0, If(ansi, 6, 4)))
		' Capture equipment, 128 x 128, 197 px/cm, one view: left index finger, view 0 live-scan rolled, quality 70.
		parts.Add(New Byte() {0, 0, 0, 128, 0, 128, 0, 197, 0, 197, 1, 0, 7, 1, 70, 3})
		parts.Add(minutiae)
		parts.Add(Number(0, 2))
		Return Record(If(ansi, 2, 4), parts.ToArray())
	End Function

	Private Shared Function Tagged(ByVal type As Integer, ByVal ParamArray fields As String()) As String
		Dim body As String = ""
		For i As Integer = 0 To fields.Length - 1
			body &= GS & String.Format("{0}.{1:000}:{2}", type, i + 2, fields(i))
		Next
		body &= FS
		Dim length As Integer = body.Length
		While String.Format("{0}.001:{1}", type, length).Length + body.Length <> length
			length = String.Format("{0}.001:{1}", type, length).Length + body.Length
		End While
		Return String.Format("{0}.001:{1}", type, length) & body
	End Function
#End Region

	<Theory()> _
	<InlineData(True)> _
	<InlineData(False)> _
	Public Sub FingerMinutiaeRecordLoadsItsViewAsAFinger(ByVal ansi As Boolean)
		Dim loaded As Object() = Load(If(ansi, "rbFMRecordAnsi", "rbFMRecordIso"), FMRecord(ansi))
		Dim finger As NFRecord = CType(Assert.Single(loaded), Fingers.FingerRecord).Template
		Assert.Equal(NFPosition.LeftIndexFinger, finger.Position)
		Assert.Equal(NFImpressionType.LiveScanRolled, finger.ImpressionType)
		Assert.Equal(70, finger.Quality)
		Assert.Equal(3, finger.Features.Count(Function(f) f > 0))
	End Sub

	<Theory()> _
	<InlineData(True)> _
	<InlineData(False)> _
	Public Sub FingerImageRecordLoadsThroughExtraction(ByVal ansi As Boolean)
		Dim loaded As Object() = Load(If(ansi, "rbFIRecordAnsi", "rbFIRecordIso"), FIRecord(ansi, 5, Encode(NoiseImage(31), ImageFormat.Png)))
		Dim finger As Fingers.FingerRecord = CType(Assert.Single(loaded), Fingers.FingerRecord)
		Assert.Equal(NFPosition.RightIndexFinger, finger.Template.Position)
		Assert.Equal(NFImpressionType.LiveScanRolled, finger.Template.ImpressionType)
		Assert.Equal(128UI, finger.OriginalImage.Width)
	End Sub

	<Fact()> _
	Public Sub FaceImageRecordLoadsThroughExtraction()
		Dim image As Byte() = Encode(NoiseImage(32), ImageFormat.Jpeg)
		Dim block As Byte() = New Byte(19) {}.Concat(New Byte() {1, 0, 0, 128, 0, 128, 1, 2, 0, 0, 0, 0}).Concat(image).ToArray()
		Number(block.Length, 4).CopyTo(block, 0)
		Dim loaded As Object() = Load("rbFCRecordIso", Record(4, Ascii("FAC" & ChrW(0) & "010" & ChrW(0)), Number(0, 4), Number(1, 2), block))
		Assert.IsType(Of Faces.FaceRecord)(Assert.Single(loaded))
	End Sub

	<Fact()> _
	Public Sub IrisImageRecordLoadsThroughExtraction()
		Dim image As Byte() = Encode(NoiseImage(33), ImageFormat.Jpeg)
		' One subtype (right eye) with one mono JPEG image of 128 x 128, 8 bits.
		Dim loaded As Object() = Load("rbIIRecordAnsi", Record(4, Ascii("IIR" & ChrW(0) & "010" & ChrW(0)), Number(0, 4),
			New Byte() {0, 0, 1, 0, 45, 0, 0, 0, 0, 0, 6, 0, 128, 0, 128, 8, 0}, New Byte(15) {},
			New Byte() {1, 0, 1, 0, 1, 80, 0, 0, 0, 0}, Number(image.Length, 4), image))
		Assert.IsType(Of Irises.IrisRecord)(Assert.Single(loaded))
	End Sub

	''' <summary>
	''' Type-1 lists a Type-2, a binary Type-4 (skipped by its length) and a Type-9 with standard minutiae.
	''' </summary>
	<Fact()> _
	Public Sub AnsiNistTransactionLoadsItsMinutiaeRecordAsAFinger()
		Dim type4 As Byte() = Number(22, 4).Concat(New Byte() {1, 0, 2, 255, 255, 255, 255, 255, 0, 0, 2, 0, 2, 0, 1, 2, 3, 4}).ToArray()
		Dim text1 As String = Tagged(1, "0200", "1" & US & "3" & RS & "2" & US & "00" & RS & "4" & US & "01" & RS & "9" & US & "02")
		Dim text9 As String = Tagged(9, "02", "1", "S", "X", "7", "U", "", "", "3", "0",
			"1" & US & "01000200090" & US & "50" & US & "A" & RS & "2" & US & "03000400180" & US & "50" & US & "B" & RS & "3" & US & "05000900270" & US & "50" & US & "A")
		Dim bytes As Byte() = Ascii(text1 & Tagged(2, "00")).Concat(type4).Concat(Ascii(text9)).ToArray()
		Dim finger As NFRecord = CType(Assert.Single(Load("rbANTemplate", bytes)), Fingers.FingerRecord).Template
		Assert.Equal(NFPosition.LeftIndexFinger, finger.Position)
		Assert.Equal(NFImpressionType.LiveScanRolled, finger.ImpressionType)
		Assert.Equal(3, finger.Features.Count(Function(f) f > 0))
	End Sub

	''' <summary>
	''' A broken record shows its error, keeps the wizard on the page and leaves no records, also
	''' when an earlier view of the file was already extracted.
	''' </summary>
	<Theory()> _
	<InlineData("rbFIRecordIso", "The record's image data cannot be decoded.")> _
	<InlineData("rbFIRecordAnsi", "WSQ image data cannot be decoded here.")> _
	<InlineData("rbFMRecordAnsi", "The record is cut short")> _
	Public Sub BrokenRecordShowsItsErrorAndLeavesNoRecords(ByVal choice As String, ByVal message As String)
		Dim png As Byte() = Encode(NoiseImage(34), ImageFormat.Png)
		Dim bytes As Byte()
		If choice = "rbFIRecordIso" Then
			bytes = FIRecord(False, 5, png, png.Take(100).ToArray())
		ElseIf choice = "rbFIRecordAnsi" Then
			bytes = FIRecord(True, 2, png)
		Else
			bytes = FMRecord(True).Take(40).ToArray()
			Number(40, 2).CopyTo(bytes, 8)
		End If
		Assert.Null(Load(choice, bytes))
		Assert.Contains(message, Assert.Single(_messages))
		Assert.Empty(WizardData.NewFingers)
		Assert.Empty(WizardData.Fingers)
	End Sub

	<Fact()> _
	Public Sub WithoutLicencesEachStandardsChoiceIsDisabledOnce()
		Assert.False(Control(Of RadioButton)(_page, "rbStandards").Enabled)
		For Each choice As String In New String() {"rbANTemplate", "rbFMRecordAnsi", "rbFMRecordIso", "rbFIRecordAnsi", "rbFIRecordIso", "rbFCRecordAnsi", "rbFCRecordIso", "rbIIRecordAnsi", "rbIIRecordIso"}
			Dim button As RadioButton = Control(Of RadioButton)(_page, choice)
			Assert.False(button.Enabled)
			Assert.EndsWith(") (No license present)", button.Text)
			Assert.Equal(1, button.Text.Split(New String() {"(No license present)"}, StringSplitOptions.None).Length - 1)
		Next
	End Sub
End Class
