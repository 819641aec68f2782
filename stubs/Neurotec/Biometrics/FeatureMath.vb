' Helper of the SDK stand-in, standing in for no SDK type: the grey-image measures and feature vectors its extractors and matcher share.
Imports Neurotec.Images

Namespace Neurotec.Biometrics
	''' <summary>
	''' Contrast, textured cells and small zero-mean, unit-norm feature vectors.
	''' </summary>
	Friend NotInheritable Class FeatureMath
		''' <summary>Below this std-dev of its grey values an image counts as blank.</summary>
		Friend Const BlankLimit As Double = 4
		''' <summary>A cell whose grey values vary by more than this std-dev counts as textured.</summary>
		Friend Const CellLimit As Double = 8
		Friend Const CellSize As Integer = 16

		Private Sub New()
		End Sub

		Friend Shared Function Bounds(ByVal image As NGrayscaleImage) As Rectangle
			Return New Rectangle(0, 0, CInt(image.Width), CInt(image.Height))
		End Function

		Friend Shared Function StdDev(ByVal image As NGrayscaleImage, ByVal rect As Rectangle) As Double
			Dim p As Byte() = image.Pixels, w As Integer = CInt(image.Width)
			Dim n As Integer = rect.Width * rect.Height
			If n <= 0 Then Return 0
			Dim sum As Double = 0, sq As Double = 0
			For y As Integer = rect.Top To rect.Bottom - 1
				For x As Integer = rect.Left To rect.Right - 1
					Dim v As Double = p(y * w + x)
					sum += v
					sq += v * v
				Next
			Next
			Dim mean As Double = sum / n
			Return Math.Sqrt(Math.Max(0, sq / n - mean * mean))
		End Function

		''' <summary>
		''' Quality 0..100 from contrast: twice the std-dev of the grey values, capped at 100.
		''' </summary>
		Friend Shared Function Quality(ByVal stdDev As Double) As Byte
			Return CByte(Math.Min(100, Math.Round(stdDev * 2)))
		End Function

		''' <summary>
		''' The whole 16x16-pixel cells inside rect whose grey values vary strongly.
		''' </summary>
		Friend Shared Function TexturedCells(ByVal image As NGrayscaleImage, ByVal rect As Rectangle) As List(Of Rectangle)
			Dim cells As New List(Of Rectangle)()
			For y As Integer = rect.Top To rect.Bottom - CellSize Step CellSize
				For x As Integer = rect.Left To rect.Right - CellSize Step CellSize
					Dim cell As New Rectangle(x, y, CellSize, CellSize)
					If StdDev(image, cell) > CellLimit Then cells.Add(cell)
				Next
			Next
			Return cells
		End Function

		''' <summary>
		''' The box around all cells; empty when there are none.
		''' </summary>
		Friend Shared Function Union(ByVal cells As List(Of Rectangle)) As Rectangle
			If cells.Count = 0 Then Return Rectangle.Empty
			Dim box As Rectangle = cells(0)
			For Each cell As Rectangle In cells
				box = Rectangle.Union(box, cell)
			Next
			Return box
		End Function

		''' <summary>
		''' Where the image has detail: the box of two standard deviations around the centroid of
		''' the grey-value steps above the noise (a whole-image box when there are none). Unlike the
		''' cell box it follows the image pixel by pixel, so a shifted sample gives the same vector.
		''' </summary>
		Friend Shared Function DetailBox(ByVal image As NGrayscaleImage, ByVal rect As Rectangle) As Rectangle
			Dim p As Byte() = image.Pixels, w As Integer = CInt(image.Width)
			Dim sum As Double = 0, sx As Double = 0, sy As Double = 0, sxx As Double = 0, syy As Double = 0
			For y As Integer = rect.Top To rect.Bottom - 2
				For x As Integer = rect.Left To rect.Right - 2
					Dim i As Integer = y * w + x
					Dim g As Double = Math.Abs(CInt(p(i + 1)) - p(i)) + Math.Abs(CInt(p(i + w)) - p(i))
					If g <= 2 * CellLimit Then Continue For
					sum += g
					sx += g * x
					sy += g * y
					sxx += g * x * x
					syy += g * y * y
				Next
			Next
			If sum = 0 Then Return rect
			Dim mx As Double = sx / sum, my As Double = sy / sum
			Dim dx As Double = 2 * Math.Sqrt(Math.Max(0, sxx / sum - mx * mx)), dy As Double = 2 * Math.Sqrt(Math.Max(0, syy / sum - my * my))
			Dim box As Rectangle = Rectangle.Intersect(rect, Rectangle.FromLTRB(CInt(mx - dx), CInt(my - dy), CInt(mx + dx) + 1, CInt(my + dy) + 1))
			Return If(box.Width < 2 OrElse box.Height < 2, rect, box)
		End Function

		''' <summary>
		''' The grey values of rect averaged down to side x side cells, zero-mean and unit norm.
		''' </summary>
		Friend Shared Function Vector(ByVal image As NGrayscaleImage, ByVal rect As Rectangle, ByVal side As Integer) As Single()
			Dim p As Byte() = image.Pixels, w As Integer = CInt(image.Width)
			Dim v(side * side - 1) As Double
			For gy As Integer = 0 To side - 1
				Dim y0 As Integer = rect.Top + gy * rect.Height \ side
				Dim y1 As Integer = Math.Max(y0 + 1, rect.Top + (gy + 1) * rect.Height \ side)
				For gx As Integer = 0 To side - 1
					Dim x0 As Integer = rect.Left + gx * rect.Width \ side
					Dim x1 As Integer = Math.Max(x0 + 1, rect.Left + (gx + 1) * rect.Width \ side)
					Dim sum As Double = 0
					For y As Integer = y0 To y1 - 1
						For x As Integer = x0 To x1 - 1
							sum += p(y * w + x)
						Next
					Next
					v(gy * side + gx) = sum / ((y1 - y0) * (x1 - x0))
				Next
			Next
			Return Normalize(v)
		End Function

		''' <summary>
		''' The ridge flow of rect on a side x side grid: per cell the doubled-angle gradient
		''' orientation (sums of gx*gx - gy*gy and of 2*gx*gy), each half zero-mean, the whole unit
		''' norm. Unlike grey values it does not depend on the outline of the finger.
		''' </summary>
		Friend Shared Function Orientation(ByVal image As NGrayscaleImage, ByVal rect As Rectangle, ByVal side As Integer) As Single()
			Dim p As Byte() = image.Pixels, w As Integer = CInt(image.Width), cells As Integer = side * side
			Dim v(2 * cells - 1) As Double
			For y As Integer = Math.Max(1, rect.Top) To Math.Min(CInt(image.Height) - 2, rect.Bottom - 1)
				For x As Integer = Math.Max(1, rect.Left) To Math.Min(w - 2, rect.Right - 1)
					Dim gx As Double = CInt(p(y * w + x + 1)) - p(y * w + x - 1)
					Dim gy As Double = CInt(p((y + 1) * w + x)) - p((y - 1) * w + x)
					Dim c As Integer = ((y - rect.Top) * side \ rect.Height) * side + (x - rect.Left) * side \ rect.Width
					v(c) += gx * gx - gy * gy
					v(cells + c) += 2 * gx * gy
				Next
			Next
			For half As Integer = 0 To cells Step cells
				Dim mean As Double = 0
				For i As Integer = half To half + cells - 1
					mean += v(i) / cells
				Next
				For i As Integer = half To half + cells - 1
					v(i) -= mean
				Next
			Next
			Return Normalize(v)
		End Function

		Friend Shared Function Normalize(ByVal v As Double()) As Single()
			Dim mean As Double = v.Average(), norm As Double = 0
			For i As Integer = 0 To v.Length - 1
				v(i) -= mean
				norm += v(i) * v(i)
			Next
			norm = Math.Sqrt(norm)
			Dim result(v.Length - 1) As Single
			If norm > 0 Then
				For i As Integer = 0 To v.Length - 1
					result(i) = CSng(v(i) / norm)
				Next
			End If
			Return result
		End Function

		''' <summary>
		''' Cosine similarity. A square vector of a finer grid (a larger template size) is first
		''' summed down to the coarser grid of the other; vectors that cannot be aligned give 0.
		''' </summary>
		Friend Shared Function Similarity(ByVal a As Single(), ByVal b As Single()) As Double
			If a.Length > b.Length Then Return Similarity(b, a)
			If a.Length = 0 Then Return 0
			If b.Length <> a.Length Then b = Pool(b, a.Length)
			If b Is Nothing Then Return 0
			Dim dot As Double = 0, na As Double = 0, nb As Double = 0
			For i As Integer = 0 To a.Length - 1
				dot += CDbl(a(i)) * b(i)
				na += CDbl(a(i)) * a(i)
				nb += CDbl(b(i)) * b(i)
			Next
			If na = 0 OrElse nb = 0 Then Return 0
			Return dot / Math.Sqrt(na * nb)
		End Function

		Private Shared Function Pool(ByVal v As Single(), ByVal length As Integer) As Single()
			Dim side As Integer = CInt(Math.Sqrt(v.Length)), target As Integer = CInt(Math.Sqrt(length))
			If side * side <> v.Length OrElse target * target <> length OrElse side Mod target <> 0 Then Return Nothing
			Dim k As Integer = side \ target
			Dim result(length - 1) As Single
			For y As Integer = 0 To side - 1
				For x As Integer = 0 To side - 1
					result((y \ k) * target + x \ k) += v(y * side + x)
				Next
			Next
			Return result
		End Function
	End Class
End Namespace
