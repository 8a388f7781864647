''' <summary>
''' Contract for an order-creation screen: the presenter pushes customer and product lists, button
''' states, order items and address fields into it, reads back the Order it holds, and can call
''' clearOrder.
''' </summary>
Public Interface ICreateOrderView
    Inherits IBaseView
    WriteOnly Property Customers() As List(Of Model.Customer)
    WriteOnly Property SelectCustomerButtonEnabled() As Boolean
    WriteOnly Property Products() As List(Of Model.Product)
    WriteOnly Property SelectProductButtonEnabled() As Boolean
    ReadOnly Property Order() As Model.Order
    WriteOnly Property OrderItems() As ObjectModel.ReadOnlyCollection(Of LorlaVel.OrderProcessing.Model.Item)
    WriteOnly Property CreateOrderButtonEnabled() As Boolean
    WriteOnly Property CustomerName() As String
    WriteOnly Property Street() As String
    WriteOnly Property City() As String
    WriteOnly Property County() As String
    WriteOnly Property PostCode() As String
    Sub clearOrder()
End Interface
