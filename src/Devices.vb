Imports Neurotec.Devices

''' <summary>
''' The device managers of every device kind the pages use, created once.
''' </summary>
Public NotInheritable Class Devices
	Implements IDisposable

	''' <summary>
	''' The private constructor keeps other code from creating more, so every page shares this one
	''' instance and its five managers, created when the class is first used.
	''' </summary>
	Public Shared ReadOnly Instance As New Devices()

	''' <summary>
	''' Each manager is built for one device type in its field initializer, so all five exist before
	''' any property is read.
	''' </summary>
	Private ReadOnly _cameras As New NDeviceManager(NDeviceType.Camera)
	Private ReadOnly _fingerScanners As New NDeviceManager(NDeviceType.FingerScanner)
	Private ReadOnly _irisScanners As New NDeviceManager(NDeviceType.IrisScanner)
	Private ReadOnly _palmScanners As New NDeviceManager(NDeviceType.PalmScanner)
	Private ReadOnly _microphones As New NDeviceManager(NDeviceType.Microphone)

	Private Sub New()
	End Sub

	Public ReadOnly Property Cameras() As NDeviceManager
		Get
			Return _cameras
		End Get
	End Property

	Public ReadOnly Property FingerScanners() As NDeviceManager
		Get
			Return _fingerScanners
		End Get
	End Property

	Public ReadOnly Property IrisScanners() As NDeviceManager
		Get
			Return _irisScanners
		End Get
	End Property

	Public ReadOnly Property PalmScanners() As NDeviceManager
		Get
			Return _palmScanners
		End Get
	End Property

	Public ReadOnly Property Microphones() As NDeviceManager
		Get
			Return _microphones
		End Get
	End Property

	''' <summary>
	''' Disposes each of the five managers in turn; Program.Main calls this in its Finally block,
	''' after the main form has closed.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		_cameras.Dispose()
		_fingerScanners.Dispose()
		_irisScanners.Dispose()
		_palmScanners.Dispose()
		_microphones.Dispose()
	End Sub
End Class
