''' <summary>
''' Customer list screen that only receives the customers to display.
''' </summary>
Public Interface ICustomerListView
    Inherits IBaseView
    WriteOnly Property Customers() As List(Of Model.Customer)
End Interface
