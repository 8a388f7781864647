''' <summary>
''' Address subtype whose validate override adds no checks and throws nothing.
''' </summary>
Public Class NullAddress
    Inherits Address


    Protected Overrides Sub validate()

    End Sub


End Class
