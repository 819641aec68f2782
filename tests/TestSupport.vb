Imports System.Reflection
Imports System.Drawing.Imaging

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shared helpers for the tests: private members, message capture and generated samples.
''' </summary>
Public Module TestSupport
	Private Const AnyMember As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

	''' <summary>
	''' Reads a field of obj by name, looking through its base classes.
	''' </summary>
	Public Function GetField(Of T)(ByVal obj As Object, ByVal name As String) As T
		Dim type As Type = obj.GetType()
		While type IsNot Nothing
			' A WithEvents field is stored under its name with a leading underscore.
			Dim field As FieldInfo = If(type.GetField(name, AnyMember Or BindingFlags.DeclaredOnly), type.GetField("_" & name, AnyMember Or BindingFlags.DeclaredOnly))
			If field IsNot Nothing Then Return CType(field.GetValue(obj), T)
			type = type.BaseType
		End While
		Throw New MissingFieldException(obj.GetType().Name, name)
	End Function

	''' <summary>
	''' Calls a method of obj by name (private ones too), looking through its base classes.
	''' </summary>
	Public Function CallMethod(ByVal obj As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
		Dim type As Type = obj.GetType()
		While type IsNot Nothing
			For Each method As MethodInfo In type.GetMethods(AnyMember Or BindingFlags.DeclaredOnly)
				If method.Name = name AndAlso method.GetParameters().Length = args.Length Then
					Try
						Return method.Invoke(obj, args)
					Catch ex As TargetInvocationException
						Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
					End Try
				End If
			Next
			type = type.BaseType
		End While
		Throw New MissingMethodException(obj.GetType().Name, name)
	End Function

	''' <summary>
	''' Raises a control's Click the way the mouse would.
	''' </summary>
	Public Sub Click(ByVal control As Control)
		CallMethod(control, "OnClick", EventArgs.Empty)
	End Sub

	''' <summary>
	''' Captures every message box; each is answered with answer.
	''' </summary>
	Public Function CaptureMessages(Optional ByVal answer As DialogResult = DialogResult.OK) As List(Of String)
		Dim messages As New List(Of String)()
		Utilities.MessageHandler = Function(text, caption, buttons)
									   SyncLock messages
										   messages.Add(text)
									   End SyncLock
									   Return answer
								   End Function
		Return messages
	End Function

	''' <summary>
	''' Processes window messages until condition holds or the time runs out.
	''' </summary>
	Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal milliseconds As Integer = 10000) As Boolean
		Dim watch As Stopwatch = Stopwatch.StartNew()
		While Not condition()
			If watch.ElapsedMilliseconds > milliseconds Then Return False
			Application.DoEvents()
			Threading.Thread.Sleep(10)
		End While
		Return True
	End Function

	''' <summary>
	''' A random grey texture: different seeds give unrelated samples.
	''' </summary>
	Public Function NoiseImage(ByVal seed As Integer, Optional ByVal width As Integer = 128, Optional ByVal height As Integer = 128) As Bitmap
		Dim random As New Random(seed)
		Dim bmp As New Bitmap(width, height, PixelFormat.Format32bppArgb)
		For y As Integer = 0 To height - 1
			For x As Integer = 0 To width - 1
				Dim v As Integer = random.Next(256)
				bmp.SetPixel(x, y, Color.FromArgb(v, v, v))
			Next
		Next
		Return bmp
	End Function

	''' <summary>
	''' A flat grey image, which the extractors refuse.
	''' </summary>
	Public Function BlankImage(Optional ByVal width As Integer = 128, Optional ByVal height As Integer = 128) As Bitmap
		Dim bmp As New Bitmap(width, height, PixelFormat.Format32bppArgb)
		Using g As Graphics = Graphics.FromImage(bmp)
			g.Clear(Color.Gray)
		End Using
		Return bmp
	End Function

	''' <summary>
	''' Saves bmp as a PNG in the temporary folder and returns its path.
	''' </summary>
	Public Function SaveTemp(ByVal bmp As Bitmap, Optional ByVal extension As String = ".png") As String
		Dim path As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
		bmp.Save(path, ImageFormat.Png)
		Return path
	End Function
End Module
