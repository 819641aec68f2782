Imports Neurotec.Biometrics
Imports Neurotec.Images

''' <summary>
''' A captured biometric sample of one modality: its image, if any, and the record that goes
''' into the template.
''' </summary>
Public MustInherit Class AbstractBiometricRecord
	Protected _image As NImage

	Public Property Image() As NImage
		Get
			Return _image
		End Get
		Set(ByVal value As NImage)
			_image = value
		End Set
	End Property

	''' <summary>
	''' Adds a copy of this record to the template.
	''' </summary>
	Public MustOverride Sub AddToTemplate(ByVal tmpl As NTemplate)

	''' <summary>
	''' Creates the control that shows the record inside host.
	''' </summary>
	Public MustOverride Function CreateView(ByVal host As Panel) As Object

	Public Overridable Sub Dispose()
		If _image IsNot Nothing Then _image.Dispose()
		_image = Nothing
	End Sub
End Class
