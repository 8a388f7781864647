''' <summary>
''' Raised by Address with every rule that the new address breaks.
''' </summary>
Public Class InvalidAddressException
    Inherits Exception

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class
