' Order repository contract that adds a lookup of the orders containing a product.
Imports LorlaVel.OrderProcessing.Infrastructure


Public Interface IOrderRepository
    Inherits IRepository(Of Order)

    Function FindAllOrdersContainingProductBy(ByVal ProductId As Guid) As IList(Of Order)
End Interface
