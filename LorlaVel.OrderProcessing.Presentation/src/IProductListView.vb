''' <summary>
''' Product list screen that only receives the products to display.
''' </summary>
Public Interface IProductListView
    Inherits IBaseView
    WriteOnly Property Products() As List(Of Model.Product)
End Interface
