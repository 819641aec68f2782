Imports System.Resources

Namespace My.Resources
	''' <summary>
	''' The program's bitmaps and the hand drawing, read from Resources.resx.
	''' </summary>
	<Global.Microsoft.VisualBasic.HideModuleName()> _
	Friend Module Resources
		Private _resourceManager As ResourceManager

		Friend ReadOnly Property ResourceManager() As ResourceManager
			Get
				If _resourceManager Is Nothing Then
					_resourceManager = New ResourceManager("Neurotec.Samples.Resources", GetType(Resources).Assembly)
				End If
				Return _resourceManager
			End Get
		End Property

		Friend ReadOnly Property saveHS() As System.Drawing.Bitmap
			Get
				Return CType(ResourceManager.GetObject("saveHS"), System.Drawing.Bitmap)
			End Get
		End Property

		Friend ReadOnly Property openfolderHS() As System.Drawing.Bitmap
			Get
				Return CType(ResourceManager.GetObject("openfolderHS"), System.Drawing.Bitmap)
			End Get
		End Property

		Friend ReadOnly Property Delete() As System.Drawing.Bitmap
			Get
				Return CType(ResourceManager.GetObject("Delete"), System.Drawing.Bitmap)
			End Get
		End Property

		Friend ReadOnly Property _stop() As System.Drawing.Bitmap
			Get
				Return CType(ResourceManager.GetObject("stop"), System.Drawing.Bitmap)
			End Get
		End Property

		Friend ReadOnly Property play() As System.Drawing.Bitmap
			Get
				Return CType(ResourceManager.GetObject("play"), System.Drawing.Bitmap)
			End Get
		End Property

		''' <summary>
		''' The hand drawing, UTF-8 SVG of the left hand.
		''' </summary>
		Friend ReadOnly Property hand() As Byte()
			Get
				Return CType(ResourceManager.GetObject("hand"), Byte())
			End Get
		End Property
	End Module
End Namespace
