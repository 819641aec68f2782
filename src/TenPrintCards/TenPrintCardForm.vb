Imports Neurotec.Biometrics
Imports Neurotec.Images

Namespace TenPrintCards
	''' <summary>
	''' One rolled finger cut from a card: its record, the cut image and the grey image extracted.
	''' </summary>
	Public Class TenPrintCardFinger
		Public rec As NFRecord
		Public originalImg As NImage
		Public img As NImage
	End Class

	''' <summary>
	''' Reads a scanned ten-print card from an image file and extracts its ten rolled fingers. The
	''' card is read with a fixed layout: the top 40% holds the card's text, the next two fifths
	''' hold two rows of five rolled-finger boxes (right hand, then left hand, each from thumb to
	''' little finger), and the bottom fifth holds the slaps, which are not read.
	''' </summary>
	Public Class TenPrintCardForm
		Private Shared ReadOnly RolledPositions() As NFPosition = {NFPosition.RightThumb, NFPosition.RightIndexFinger, NFPosition.RightMiddleFinger, NFPosition.RightRingFinger, NFPosition.RightLittleFinger, NFPosition.LeftThumb, NFPosition.LeftIndexFinger, NFPosition.LeftMiddleFinger, NFPosition.LeftRingFinger, NFPosition.LeftLittleFinger}
		Private _card As NImage
		Private ReadOnly _results As New List(Of TenPrintCardFinger)()

		Public Sub New()
			InitializeComponent()
			openFileDialog.Filter = NImages.GetOpenFileFilterString(True, False)
		End Sub

		''' <summary>
		''' The ten rolled fingers, filled when the dialog closes with OK.
		''' </summary>
		Public ReadOnly Property Results() As List(Of TenPrintCardFinger)
			Get
				Return _results
			End Get
		End Property

		Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpen.Click
			If openFileDialog.ShowDialog() = DialogResult.OK Then
				Try
					_card = NImage.FromFile(openFileDialog.FileName)
					pbCard.Image = _card.ToBitmap()
					btnOk.Enabled = True
				Catch ex As Exception
					Utilities.ShowError(ex)
				End Try
			End If
		End Sub

		''' <summary>
		''' Cuts and extracts every box. When one fails, its finger and status are shown and the
		''' dialog stays open.
		''' </summary>
		Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
			_results.Clear()
			Dim w As UInteger = _card.Width \ 5UI, h As UInteger = _card.Height \ 5UI
			For i As Integer = 0 To RolledPositions.Length - 1
				Dim box As NImage = _card.Crop(CUInt(i Mod 5) * w, CUInt(2 + i \ 5) * h, w, h)
				Dim gray As NGrayscaleImage = Utilities.ConvertImage(box)
				Dim status As NfeExtractionStatus
				Dim record As NFRecord = Fingers.Tools.Extractor.Extract(gray, RolledPositions(i), NFImpressionType.NonliveScanRolled, status)
				If status <> NfeExtractionStatus.TemplateCreated Then
					Utilities.ShowError("{0}: template extraction failed: {1}", Fingers.Tools.NFPositionToString(RolledPositions(i)), status)
					Return
				End If
				_results.Add(New TenPrintCardFinger With {.rec = record, .originalImg = box, .img = gray})
			Next i
			DialogResult = DialogResult.OK
		End Sub
	End Class
End Namespace
