''' <summary>
''' Exception carrying a message and an optional inner exception, both passed to the base class.
''' </summary>
Friend Class SampleException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub


    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class
