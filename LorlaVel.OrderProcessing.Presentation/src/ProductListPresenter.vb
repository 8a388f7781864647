' Shows all products in a product list view and removes a product only when no order contains it.
' Removal asks the order service first, then looks the product up, removes it and calls Display
' again so the list is refetched from FindAll.
Imports LorlaVel.OrderProcessing.Model

Public Class ProductListPresenter
    Private _View As IProductListView
    Private _ProductService As IProductService
    Private _OrderService As IOrderService

    Public Sub New(ByVal View As IProductListView)
        ' The resolved services are passed order service first, matching the parameter order of
        ' the second constructor.
        Me.New(View, StructureMap.ObjectFactory.GetInstance(Of IOrderService), StructureMap.ObjectFactory.GetInstance(Of IProductService))
    End Sub
    Public Sub New(ByVal View As IProductListView, ByVal OrderService As IOrderService, ByVal ProductService As IProductService)
        _View = View
        _ProductService = ProductService
        _OrderService = OrderService
    End Sub

    Public Sub Display()
        clearInfoAndErrorMessages()

        _View.Products = _ProductService.FindAll()
    End Sub

    Public Sub RemoveProductBy(ByVal ProductId As Guid)
        clearInfoAndErrorMessages()

        ' Any order containing the product blocks removal; a count of 0 means removal may go
        ' ahead.
        Dim IsProductAssociatedWithOnOrders As Boolean = _OrderService.FindAllOrdersContainingProductBy(ProductId).Count <> 0

        If IsProductAssociatedWithOnOrders = False Then

            Dim Product As Product = _ProductService.FindBy(ProductId)

            If Product IsNot Nothing Then
                _ProductService.Remove(Product)
                ' Display clears the messages and reloads the whole list, so a successful removal
                ' shows no info message.
                Display()
            Else
                _View.ErrorMessage(String.Format("Could not find a product with the Id {0}", ProductId))
            End If

        Else
            _View.ErrorMessage("This product is associated with some orders and so it cannot be removed")
        End If

    End Sub

    Private Sub clearInfoAndErrorMessages()
        _View.ErrorMessage(String.Empty)
        _View.InfoMessage(String.Empty)
    End Sub

End Class
