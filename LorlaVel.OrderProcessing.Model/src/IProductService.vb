''' <summary>
''' Contract for listing products, finding one by Guid, saving and removing products.
''' </summary>
Public Interface IProductService
    Function FindAll() As List(Of Product)
    Function FindBy(ByVal Id As Guid) As Product
    Sub Save(ByVal Product As Product)
    Sub Remove(ByVal Product As Product)
End Interface
