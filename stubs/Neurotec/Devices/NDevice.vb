' Stand-in for the SDK's device manager and device base (Neurotec.Devices): one stand-in device per kind, listed only when an environment variable names its sample file.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Threading
Imports Neurotec.Images

Namespace Neurotec.Devices
	<Flags()> _
	Public Enum NDeviceType
		None = 0
		Camera = 1
		Microphone = 2
		FingerScanner = 4
		PalmScanner = 8
		IrisScanner = 32
	End Enum

	Public MustInherit Class NDevice
		Private ReadOnly _deviceType As NDeviceType
		Private ReadOnly _displayName As String
		Private ReadOnly _sampleFile As String

		Protected Sub New(ByVal deviceType As NDeviceType, ByVal displayName As String, ByVal sampleFile As String)
			_deviceType = deviceType
			_displayName = displayName
			_sampleFile = sampleFile
		End Sub

		Public ReadOnly Property DeviceType() As NDeviceType
			Get
				Return _deviceType
			End Get
		End Property

		Public ReadOnly Property DisplayName() As String
			Get
				Return _displayName
			End Get
		End Property

		''' <summary>
		''' The file the stand-in device plays back.
		''' </summary>
		Protected ReadOnly Property SampleFile() As String
			Get
				Return _sampleFile
			End Get
		End Property

		Public Overrides Function ToString() As String
			Return _displayName
		End Function
	End Class

	''' <summary>
	''' A scanner that returns its sample image after one preview; a capture waits briefly so that
	''' Cancel can stop it. A Cancel with no capture running stops the next one.
	''' </summary>
	Public MustInherit Class NBiometricDevice
		Inherits NDevice

		Private Const CaptureMilliseconds As Integer = 300
		Private ReadOnly _cancelLock As New Object()
		Private _cancelPending As Boolean

		Protected Sub New(ByVal deviceType As NDeviceType, ByVal displayName As String, ByVal sampleFile As String)
			MyBase.New(deviceType, displayName, sampleFile)
		End Sub

		Public Sub Cancel()
			SyncLock _cancelLock
				_cancelPending = True
				Monitor.PulseAll(_cancelLock)
			End SyncLock
		End Sub

		Public Sub StartSequence()
		End Sub

		Public Sub EndSequence()
		End Sub

		Protected Function LoadSample() As NImage
			Return NImage.FromFile(SampleFile)
		End Function

		''' <summary>
		''' Waits the capture time; True when a cancel came before or during it (and clears it).
		''' </summary>
		Protected Function WaitCanceled() As Boolean
			SyncLock _cancelLock
				If Not _cancelPending Then Monitor.Wait(_cancelLock, CaptureMilliseconds)
				Dim canceled As Boolean = _cancelPending
				_cancelPending = False
				Return canceled
			End SyncLock
		End Function
	End Class

	Public Class NDeviceManagerDeviceEventArgs
		Inherits EventArgs

		Private ReadOnly _device As NDevice

		Public Sub New(ByVal device As NDevice)
			_device = device
		End Sub

		Public ReadOnly Property Device() As NDevice
			Get
				Return _device
			End Get
		End Property
	End Class

	''' <summary>
	''' Lists the stand-in devices of the given types whose sample file is named by its environment
	''' variable (NEUROTEC_STUB_FSCANNER, _PSCANNER, _IRISSCANNER, _CAMERA, _MICROPHONE).
	''' Devices are never plugged in or out, so the events are never raised.
	''' </summary>
	Public Class NDeviceManager
		Implements IDisposable

		Private ReadOnly _devices As New List(Of NDevice)

		Public Event DeviceAdded As EventHandler(Of NDeviceManagerDeviceEventArgs)
		Public Event DeviceRemoved As EventHandler(Of NDeviceManagerDeviceEventArgs)

		Public Sub New(ByVal deviceTypes As NDeviceType)
			If (deviceTypes And NDeviceType.FingerScanner) <> 0 AndAlso HasSample("NEUROTEC_STUB_FSCANNER") Then
				_devices.Add(New NFScanner(NDeviceType.FingerScanner, "Stand-in finger scanner", Sample("NEUROTEC_STUB_FSCANNER")))
			End If
			If (deviceTypes And NDeviceType.PalmScanner) <> 0 AndAlso HasSample("NEUROTEC_STUB_PSCANNER") Then
				_devices.Add(New NFScanner(NDeviceType.PalmScanner, "Stand-in palm scanner", Sample("NEUROTEC_STUB_PSCANNER")))
			End If
			If (deviceTypes And NDeviceType.IrisScanner) <> 0 AndAlso HasSample("NEUROTEC_STUB_IRISSCANNER") Then
				_devices.Add(New NIrisScanner("Stand-in iris scanner", Sample("NEUROTEC_STUB_IRISSCANNER")))
			End If
			If (deviceTypes And NDeviceType.Camera) <> 0 AndAlso HasSample("NEUROTEC_STUB_CAMERA") Then
				_devices.Add(New NCamera("Stand-in camera", Sample("NEUROTEC_STUB_CAMERA")))
			End If
			If (deviceTypes And NDeviceType.Microphone) <> 0 AndAlso HasSample("NEUROTEC_STUB_MICROPHONE") Then
				_devices.Add(New NMicrophone("Stand-in microphone", Sample("NEUROTEC_STUB_MICROPHONE")))
			End If
		End Sub

		Public ReadOnly Property Devices() As ReadOnlyCollection(Of NDevice)
			Get
				Return _devices.AsReadOnly()
			End Get
		End Property

		Public Sub Dispose() Implements IDisposable.Dispose
			_devices.Clear()
		End Sub

		Private Shared Function Sample(ByVal variable As String) As String
			Return Environment.GetEnvironmentVariable(variable)
		End Function

		Private Shared Function HasSample(ByVal variable As String) As Boolean
			Return Not String.IsNullOrEmpty(Sample(variable)) AndAlso File.Exists(Sample(variable))
		End Function
	End Class
End Namespace
