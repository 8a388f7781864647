''' <summary>
''' Order list screen: supplies a status and receives a list of orders.
''' </summary>
Public Interface IOrderListView
    Inherits IBaseView
    ReadOnly Property OrderStatus() As Model.OrderStatus
    WriteOnly Property Orders() As List(Of Model.Order)
End Interface
