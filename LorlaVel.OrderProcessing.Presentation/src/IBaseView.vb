''' <summary>
''' Error, info and title methods that every view contract here extends.
''' </summary>
Public Interface IBaseView
    Sub ErrorMessage(ByVal Message As String)
    Sub InfoMessage(ByVal Message As String)
    Sub ViewTitle(ByVal title As String)
End Interface
