''' <summary>
''' Raised when an entity was changed by someone else since it was loaded.
''' </summary>
Public Class ConcurrencyException
    Inherits Exception

    Public Sub New(ByVal Message As String, ByVal InnerException As Exception)
        MyBase.New(Message, InnerException)
    End Sub
End Class
