Imports LorlaVel.OrderProcessing.Model

''' <summary>
''' The views the presenters are handed: each prints what a presenter writes, and hands back what
''' the command line gave.
''' </summary>
Public Class ConsoleView
    Implements IProductDetailView, IProductListView, IOrderDetailView

    ''' <summary>
    ''' Serves as both ProductId and OrderId, so one class works for every presenter.
    ''' </summary>
    Private _Id As Guid
    ''' <summary>
    ''' Name, Price and Stock come from the command line. Their setters only print, so the getters
    ''' keep returning these values whatever a presenter writes.
    ''' </summary>
    Private _Name As String
    Private _Price As Decimal
    Private _Stock As Integer
    ''' <summary>
    ''' Read by Program to decide whether an edit may go on to SaveProduct.
    ''' </summary>
    Private _HasError As Boolean

    ''' <summary>
    ''' The defaults let commands that give only an Id build a view with no product values.
    ''' </summary>
    Public Sub New(ByVal Id As Guid, Optional ByVal Name As String = Nothing, Optional ByVal Price As Decimal = 0, Optional ByVal Stock As Integer = 0)
        _Id = Id
        _Name = Name
        _Price = Price
        _Stock = Stock
    End Sub

    ''' <summary>
    ''' True when the last message a presenter wrote through ErrorMessage was not empty.
    ''' </summary>
    Public ReadOnly Property HasError() As Boolean
        Get
            Return _HasError
        End Get
    End Property

    Public Sub ErrorMessage(ByVal Message As String) Implements IBaseView.ErrorMessage
        ' In VB, Nothing compares equal to String.Empty, so writing Nothing or an empty message
        ' clears the flag and prints nothing.
        _HasError = Message <> String.Empty
        If _HasError Then Console.WriteLine("Error: {0}", Message)
    End Sub

    Public Sub InfoMessage(ByVal Message As String) Implements IBaseView.InfoMessage
        ' Empty or Nothing info messages are skipped.
        If Message <> String.Empty Then Console.WriteLine("Info: {0}", Message)
    End Sub

    Public Sub ViewTitle(ByVal title As String) Implements IBaseView.ViewTitle
        Console.WriteLine("== {0} ==", title)
    End Sub

    Public ReadOnly Property ProductId() As Guid Implements IProductDetailView.ProductId
        Get
            Return _Id
        End Get
    End Property

    Public ReadOnly Property OrderId() As Guid Implements IOrderDetailView.OrderId
        Get
            Return _Id
        End Get
    End Property

    Public Property Name() As String Implements IProductDetailView.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            ' The value is printed but not stored, so a presenter clearing Name after an add does
            ' not change what the getter returns.
            Console.WriteLine("Name: {0}", value)
        End Set
    End Property

    Public Property Price() As Decimal Implements IProductDetailView.Price
        Get
            Return _Price
        End Get
        Set(ByVal value As Decimal)
            Console.WriteLine("Price: {0}", value)
        End Set
    End Property

    Public Property Stock() As Integer Implements IProductDetailView.Stock
        Get
            Return _Stock
        End Get
        Set(ByVal value As Integer)
            Console.WriteLine("Stock: {0}", value)
        End Set
    End Property

    ''' <summary>
    ''' The presenters only ever write these properties, so they are WriteOnly and just print.
    ''' </summary>
    Public WriteOnly Property SaveButtonText() As String Implements IProductDetailView.SaveButtonText
        Set(ByVal value As String)
            Console.WriteLine("[{0}]", value)
        End Set
    End Property

    Public WriteOnly Property Products() As List(Of Product) Implements IProductListView.Products
        Set(ByVal value As List(Of Product))
            For Each lProduct As Product In value
                ' One line per product, giving its Id, Name, Price and current Stock.
                Console.WriteLine("{0}  {1}  price {2}  stock {3}", lProduct.Id, lProduct.Name, lProduct.Price, lProduct.Stock)
            Next
        End Set
    End Property

    Public WriteOnly Property Order() As Order Implements IOrderDetailView.Order
        Set(ByVal value As Order)
            ' Prints the order header, then each item with its Qty, its own recorded price and its
            ' product's current stock, which lets a user see why shipping is refused.
            Console.WriteLine("Order {0} of {1} for {2}: {3}", value.Id, value.OrderDate, value.Customer.Name, value.Status)
            For Each lItem As Item In value.Items
                Console.WriteLine("  {0} x {1} at {2} (stock {3})", lItem.Qty, lItem.Product.Name, lItem.Price, lItem.Product.Stock)
            Next
        End Set
    End Property

    Public WriteOnly Property CancelOrderButtonVisible() As Boolean Implements IOrderDetailView.CancelOrderButtonVisible
        Set(ByVal value As Boolean)
            Console.WriteLine("Cancel button visible: {0}", value)
        End Set
    End Property

    Public WriteOnly Property ShipOrderButtonVisible() As Boolean Implements IOrderDetailView.ShipOrderButtonVisible
        Set(ByVal value As Boolean)
            Console.WriteLine("Ship button visible: {0}", value)
        End Set
    End Property
End Class
