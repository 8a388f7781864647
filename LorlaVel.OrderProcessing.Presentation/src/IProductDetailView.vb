''' <summary>
''' Product edit screen: supplies ProductId, exchanges name, price and stock, receives the save
''' caption.
''' </summary>
Public Interface IProductDetailView
    Inherits IBaseView
    ReadOnly Property ProductId() As Guid
    Property Name() As String
    Property Price() As Decimal
    Property Stock() As Integer
    WriteOnly Property SaveButtonText() As String
End Interface
