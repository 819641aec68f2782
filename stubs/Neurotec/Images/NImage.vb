' Stand-in for the SDK's image classes (Neurotec.Images): an NImage holds a System.Drawing bitmap;
' NGrayscaleImage is an 8-bit grey NImage whose grey values the stand-in extractors read.
Imports System.Drawing.Imaging
Imports System.IO

Namespace Neurotec
	''' <summary>
	''' Base of the stand-in's objects that can be copied.
	''' </summary>
	Public MustInherit Class NObject
		Implements IDisposable

		Public MustOverride Function Clone() As Object

		''' <summary>
		''' The base Dispose frees nothing in this stub, unlike the SDK's NObject, which releases
		''' the native object it wraps.
		''' </summary>
		Public Overridable Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class
End Namespace

Namespace Neurotec.Images
	Public Class NImage
		Inherits NObject

		Protected _bitmap As Bitmap

		''' <summary>
		''' Keeps a 32-bit copy of the given bitmap.
		''' </summary>
		Public Sub New(ByVal bitmap As Bitmap)
			If bitmap Is Nothing Then Throw New ArgumentNullException("bitmap")
			_bitmap = New Bitmap(bitmap.Width, bitmap.Height, PixelFormat.Format32bppArgb)
			Using g As Graphics = Graphics.FromImage(_bitmap)
				g.DrawImage(bitmap, 0, 0, bitmap.Width, bitmap.Height)
			End Using
		End Sub

		Public Shared Function FromFile(ByVal fileName As String) As NImage
			Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read)
				Using bmp As New Bitmap(stream)
					Return New NImage(bmp)
				End Using
			End Using
		End Function

		Public Shared Function FromBitmap(ByVal bitmap As Bitmap) As NImage
			Return New NImage(bitmap)
		End Function

		Public ReadOnly Property Width() As UInteger
			Get
				Return CUInt(_bitmap.Width)
			End Get
		End Property

		Public ReadOnly Property Height() As UInteger
			Get
				Return CUInt(_bitmap.Height)
			End Get
		End Property

		Public Function ToBitmap() As Bitmap
			Return New Bitmap(_bitmap)
		End Function

		Public Function ToGrayscale() As NGrayscaleImage
			Return NGrayscaleImage.FromBitmap(_bitmap)
		End Function

		Public Overrides Function Clone() As Object
			Return New NImage(_bitmap)
		End Function

		Public Function Crop(ByVal left As UInteger, ByVal top As UInteger, ByVal width As UInteger, ByVal height As UInteger) As NImage
			Dim rect As New Rectangle(CInt(left), CInt(top), CInt(width), CInt(height))
			rect.Intersect(New Rectangle(0, 0, _bitmap.Width, _bitmap.Height))
			If rect.Width <= 0 OrElse rect.Height <= 0 Then Throw New ArgumentOutOfRangeException("width", "Crop rectangle lies outside the image")
			Using part As Bitmap = _bitmap.Clone(rect, _bitmap.PixelFormat)
				Dim result As NImage = New NImage(part)
				If TypeOf Me Is NGrayscaleImage Then Return result.ToGrayscale()
				Return result
			End Using
		End Function

		''' <summary>
		''' Saves in the format that the file extension names (PNG when it names none known).
		''' </summary>
		Public Sub Save(ByVal fileName As String)
			Dim format As ImageFormat = ImageFormat.Png
			Select Case Path.GetExtension(fileName).ToLowerInvariant()
				Case ".bmp" : format = ImageFormat.Bmp
				Case ".jpg", ".jpeg" : format = ImageFormat.Jpeg
				Case ".gif" : format = ImageFormat.Gif
				Case ".tif", ".tiff" : format = ImageFormat.Tiff
			End Select
			_bitmap.Save(fileName, format)
		End Sub

		Public Overrides Sub Dispose()
			If _bitmap IsNot Nothing Then _bitmap.Dispose()
			_bitmap = Nothing
		End Sub
	End Class

	''' <summary>
	''' An 8-bit grey image; Pixels holds the grey values row by row.
	''' </summary>
	Public Class NGrayscaleImage
		Inherits NImage

		Private ReadOnly _pixels As Byte()

		Public Sub New(ByVal width As Integer, ByVal height As Integer, ByVal pixels As Byte())
			MyBase.New(ToBitmap(width, height, pixels))
			_pixels = CType(pixels.Clone(), Byte())
		End Sub

		Public Overloads Shared Function FromBitmap(ByVal bitmap As Bitmap) As NGrayscaleImage
			Dim w As Integer = bitmap.Width, h As Integer = bitmap.Height
			Dim pixels(w * h - 1) As Byte
			Using copy As New Bitmap(w, h, PixelFormat.Format32bppArgb)
				Using g As Graphics = Graphics.FromImage(copy)
					g.DrawImage(bitmap, 0, 0, w, h)
				End Using
				Dim data As BitmapData = copy.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
				Dim raw(data.Stride * h - 1) As Byte
				Runtime.InteropServices.Marshal.Copy(data.Scan0, raw, 0, raw.Length)
				copy.UnlockBits(data)
				For y As Integer = 0 To h - 1
					For x As Integer = 0 To w - 1
						Dim i As Integer = y * data.Stride + x * 4
						pixels(y * w + x) = CByte((raw(i) * 114 + raw(i + 1) * 587 + raw(i + 2) * 299) \ 1000)
					Next
				Next
			End Using
			Return New NGrayscaleImage(w, h, pixels)
		End Function

		Public ReadOnly Property Pixels() As Byte()
			Get
				Return _pixels
			End Get
		End Property

		Public Overrides Function Clone() As Object
			Return New NGrayscaleImage(CInt(Width), CInt(Height), _pixels)
		End Function

		Private Overloads Shared Function ToBitmap(ByVal width As Integer, ByVal height As Integer, ByVal pixels As Byte()) As Bitmap
			If pixels Is Nothing OrElse pixels.Length <> width * height Then Throw New ArgumentException("Pixel count does not match the size")
			Dim bmp As New Bitmap(width, height, PixelFormat.Format32bppArgb)
			Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
			Dim raw(data.Stride * height - 1) As Byte
			For y As Integer = 0 To height - 1
				For x As Integer = 0 To width - 1
					Dim v As Byte = pixels(y * width + x)
					Dim i As Integer = y * data.Stride + x * 4
					raw(i) = v : raw(i + 1) = v : raw(i + 2) = v : raw(i + 3) = 255
				Next
			Next
			Runtime.InteropServices.Marshal.Copy(raw, 0, data.Scan0, raw.Length)
			bmp.UnlockBits(data)
			Return bmp
		End Function
	End Class

	''' <summary>
	''' File dialog filters for the formats NImage reads and writes.
	''' </summary>
	Public NotInheritable Class NImages
		Private Const Formats As String = "*.png;*.bmp;*.jpg;*.jpeg;*.gif;*.tif;*.tiff"

		Public Shared Function GetOpenFileFilterString(ByVal addAllImages As Boolean, ByVal addAllFiles As Boolean) As String
			Dim filter As String = "PNG (*.png)|*.png|BMP (*.bmp)|*.bmp|JPEG (*.jpg;*.jpeg)|*.jpg;*.jpeg|GIF (*.gif)|*.gif|TIFF (*.tif;*.tiff)|*.tif;*.tiff"
			If addAllImages Then filter = "All images (" & Formats & ")|" & Formats & "|" & filter
			If addAllFiles Then filter &= "|All files (*.*)|*.*"
			Return filter
		End Function

		Public Shared Function GetSaveFileFilterString() As String
			Return GetOpenFileFilterString(False, False)
		End Function
	End Class
End Namespace
