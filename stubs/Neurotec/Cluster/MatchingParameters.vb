' Stands in for the SDK's cluster matching parameters (Neurotec.Cluster.MatchingParameters): an NMatcher's settings carried to the server.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Neurotec.Biometrics

Namespace Neurotec.Cluster
	''' <summary>
	''' The values of every settable NMatcher property of a plain type (numbers, flags, enums),
	''' by name, as invariant text.
	''' </summary>
	Public Class MatchingParameters
		Private ReadOnly _values As New Dictionary(Of String, String)()

		''' <summary>
		''' Copies the settings of matcher.
		''' </summary>
		Public Sub New(ByVal matcher As NMatcher)
			For Each setting As PropertyInfo In Settings()
				_values(setting.Name) = Convert.ToString(setting.GetValue(matcher, Nothing), CultureInfo.InvariantCulture)
			Next
		End Sub

		''' <summary>
		''' Reads parameters written by Save.
		''' </summary>
		Public Sub New(ByVal data As Byte())
			Using reader As New BinaryReader(New MemoryStream(data))
				For i As Integer = 1 To reader.ReadInt32()
					_values(reader.ReadString()) = reader.ReadString()
				Next
			End Using
		End Sub

		Public Function Save() As Byte()
			Using stream As New MemoryStream()
				Using writer As New BinaryWriter(stream)
					writer.Write(_values.Count)
					For Each value As KeyValuePair(Of String, String) In _values
						writer.Write(value.Key)
						writer.Write(value.Value)
					Next
				End Using
				Return stream.ToArray()
			End Using
		End Function

		''' <summary>
		''' Sets matcher's properties to the carried values.
		''' </summary>
		Public Sub ApplyTo(ByVal matcher As NMatcher)
			For Each setting As PropertyInfo In Settings()
				Dim text As String = Nothing
				If Not _values.TryGetValue(setting.Name, text) Then Continue For
				Dim type As Type = setting.PropertyType
				setting.SetValue(matcher, If(type.IsEnum, [Enum].Parse(type, text), Convert.ChangeType(text, type, CultureInfo.InvariantCulture)), Nothing)
			Next
		End Sub

		Private Shared Function Settings() As IEnumerable(Of PropertyInfo)
			Return GetType(NMatcher).GetProperties().Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso (p.PropertyType.IsPrimitive OrElse p.PropertyType.IsEnum))
		End Function
	End Class
End Namespace
