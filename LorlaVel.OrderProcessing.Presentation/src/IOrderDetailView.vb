''' <summary>
''' Order detail screen: supplies OrderId and receives the Order and the cancel and ship button
''' visibility.
''' </summary>
Public Interface IOrderDetailView
    Inherits IBaseView
    ReadOnly Property OrderId() As Guid
    WriteOnly Property Order() As Model.Order

    WriteOnly Property CancelOrderButtonVisible() As Boolean

    WriteOnly Property ShipOrderButtonVisible() As Boolean
End Interface
