' Wraps one iris template record, optionally with the image and segmentation details it came from,
' so it can be added to an NTemplate, shown in a host panel and disposed. Records built with the
' record-only constructor have no image, so they produce no view and no segmentation details.
Namespace Irises
Public Class IrisRecord
    Inherits AbstractBiometricRecord

    Private ReadOnly _irisRecord As Biometrics.NERecord
    Private ReadOnly _segmentationDetails As Biometrics.NeeSegmentationDetails

    Public ReadOnly Property Template As Biometrics.NERecord
        Get
            Return _irisRecord
        End Get
    End Property

    Public ReadOnly Property SegmentaitionDetails As Biometrics.NeeSegmentationDetails
        Get
            ' The check is on the image, not on the details, so a record built without an image
            ' always throws here.
            If _image Is Nothing Then Throw New InvalidOperationException("Segmentation details not available")
            Return _segmentationDetails
        End Get
    End Property

    Public Sub New(ByVal irisRecord As Biometrics.NERecord, ByVal segmentationDetails As Biometrics.NeeSegmentationDetails, ByVal image As Images.NImage)
        _irisRecord = irisRecord
        _segmentationDetails = segmentationDetails
        _image = image
    End Sub

    Public Sub New(ByVal irisRecord As Biometrics.NERecord)
        _irisRecord = irisRecord
        Image = Nothing
    End Sub

    Public Overrides Sub AddToTemplate(ByVal tmpl As Biometrics.NTemplate)
        ' The template's iris collection is created on demand before the copy is added. A null
        ' record adds nothing, though the collection may already have been created.
        If (tmpl.Irises Is Nothing) Then tmpl.AddIrises()
        If (_irisRecord IsNot Nothing) Then tmpl.Irises.Records.AddCopy(_irisRecord)
    End Sub

    Public Overrides Function CreateView(ByVal hostPanel As System.Windows.Forms.Panel) As Object
        If _image IsNot Nothing Then
            Dim view = New Biometrics.Gui.NEView()
            view.AutoScroll = True
            view.Image = _image.ToBitmap()
            view.SegmentationDetails = _segmentationDetails
            view.Dock = DockStyle.Fill
            hostPanel.Controls.Add(view)
            hostPanel.PerformLayout()
            hostPanel.Invalidate()
            Return view
        Else
            Return Nothing
        End If
    End Function

    Public Overrides Function ToString() As String
        Return "Iris"
    End Function

    Public Overrides Sub Dispose()
        If _irisRecord IsNot Nothing Then
            _irisRecord.Dispose()
        End If
        If _image IsNot Nothing Then
            _image.Dispose()
            ' Clearing the field stops CreateView and SegmentaitionDetails from using the disposed
            ' image.
            _image = Nothing
        End If
    End Sub
End Class
End Namespace
