' Holds one extracted fingerprint or palmprint record together with its original and processed
' images. AddToTemplate adds the record to the finger or palm section of a template. CreateView
' shows the images and the record in a new NFView docked inside a given panel. Dispose releases
' the record and both images.
Imports System.Windows.Forms
Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Gui
Imports Neurotec.Images
Imports System


Namespace Fingers
Public Class FingerRecord
	Inherits AbstractBiometricRecord

#Region "Private fields"

	Private _nfRecord As NFRecord
	''' <summary>
	''' Set only through the protected constructor; the public one always passes False, so only a
	''' derived type can create a palm record.
	''' </summary>
	Private ReadOnly _isPalm As Boolean
	Private _originalImage As NImage

#End Region

	Public Property Template() As NFRecord
		Get
			Return _nfRecord
		End Get
		Set
			_nfRecord = value
		End Set
	End Property

	Public ReadOnly Property IsPalm() As Boolean
		Get
			Return _isPalm
		End Get
	End Property

	Public Property OriginalImage() As NImage
		Get
			Return _originalImage
		End Get
		Set
			_originalImage = value
		End Set
	End Property

	#Region "Constructors"

	Protected Sub New(ByVal rec As NFRecord, ByVal originalImg As NImage, ByVal bmp As NImage, ByVal isPalmValue As Boolean)
		_nfRecord = rec
		_image = bmp
		_isPalm = isPalmValue
		_originalImage = originalImg
	End Sub

	Public Sub New(ByVal rec As NFRecord, ByVal originalBmp As NImage, ByVal bmp As NImage)
		Me.New(rec, originalBmp, bmp, False)
	End Sub

	#End Region

	#Region "Overriden implementations"

	Public Overrides Sub AddToTemplate(ByVal tmpl As NTemplate)
		If Not IsPalm Then
			' The section is created on first use, so adding to a template that has none still
			' succeeds.
			If tmpl.Fingers Is Nothing Then
				tmpl.AddFingers()
			End If
			tmpl.Fingers.Records.AddCopy(_nfRecord)
		Else
			If tmpl.Palms Is Nothing Then
				tmpl.AddPalms()
			End If
			tmpl.Palms.Records.AddCopy(_nfRecord)
		End If
	End Sub

	Public Overrides Function CreateView(ByVal hostPanel As Panel) As Object
		Dim nfView As NFView = New NFView()
		nfView.AutoScroll = True
		If _image IsNot Nothing Then
			nfView.ResultImage = _image.ToBitmap()
		Else
			nfView.ResultImage = Nothing
		End If
		' The original image is shown by default and switches to Result only when the processed
		' image exists but the original does not.
		nfView.ShownImage = ShownImage.Original
		If _originalImage IsNot Nothing Then
			nfView.Image = _originalImage.ToBitmap()
		Else
			nfView.Image = Nothing
		End If
		If _originalImage Is Nothing AndAlso _image IsNot Nothing Then
			nfView.ShownImage = ShownImage.Result
		End If
		nfView.Template = _nfRecord
		nfView.Dock = DockStyle.Fill
		hostPanel.Controls.Add(nfView)
		hostPanel.PerformLayout()
		hostPanel.Invalidate()
		Return nfView
	End Function

	Public Overrides Function ToString() As String
		Return String.Format("Finger [{0}]", Tools.NFPositionToString(_nfRecord.Position))
	End Function

	''' <summary>
	''' Each field is set to Nothing after disposal, so a second Dispose call skips it.
	''' </summary>
	Public Overrides Sub Dispose()
		If _nfRecord IsNot Nothing Then
			_nfRecord.Dispose()
			_nfRecord = Nothing
		End If
		If _image IsNot Nothing Then
			_image.Dispose()
			_image = Nothing
		End If
		If _originalImage IsNot Nothing Then
			_originalImage.Dispose()
			_originalImage = Nothing
		End If
	End Sub

	#End Region

End Class
End Namespace
