''' <summary>
''' Customer edit screen: supplies CustomerId, exchanges name, email and address fields, and
''' receives the save caption.
''' </summary>
Public Interface ICustomerView
    Inherits IBaseView
    ReadOnly Property CustomerId() As Guid
    Property Name() As String
    Property Email() As String
    Property Street() As String
    Property City() As String
    Property County() As String
    Property PostCode() As String
    WriteOnly Property SaveButtonText() As String
End Interface
