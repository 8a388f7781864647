' Order repository adding one query: all orders with at least one item whose product Id matches.
Imports LorlaVel.OrderProcessing.Model
Imports NHibernate

Public Class OrderRepository
    Inherits BaseRepository(Of Order)
    Implements IOrderRepository

    Public Function FindAllOrdersContainingProductBy(ByVal ProductId As System.Guid) As System.Collections.Generic.IList(Of Model.Order) Implements IOrderRepository.FindAllOrdersContainingProductBy
        ' The Guid is bound to the ProductID parameter in its string form.
        Return SessionFactory.GetCurrentSession.CreateQuery("select o from Order o, elements(o.Items) as i where i.Product.Id = :ProductID") _
                                .SetString("ProductID", ProductId.ToString).List(Of Order)

    End Function
End Class
