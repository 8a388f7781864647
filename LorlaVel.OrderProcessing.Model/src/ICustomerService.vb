''' <summary>
''' Contract for listing customers, finding one by Guid, saving and removing customers.
''' </summary>
Public Interface ICustomerService
    Function FindAll() As List(Of Customer)
    Function FindBy(ByVal Id As Guid) As Customer
    Sub Save(ByVal Customer As Customer)
    Sub Remove(ByVal Customer As Customer)
End Interface
