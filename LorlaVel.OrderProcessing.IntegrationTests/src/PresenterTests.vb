Imports NUnit.Framework
Imports LorlaVel.OrderProcessing.Model
Imports LorlaVel.OrderProcessing.Presentation

''' <summary>
''' Records what a presenter writes; Id, Name, Price and Stock are what the user gave.
''' </summary>
Public Class RecordingView
    Implements IProductDetailView, IProductListView, IOrderDetailView

    ''' <summary>
    ''' The single Id answers both ProductId and OrderId, so one view serves whichever presenter is
    ''' handed it.
    ''' </summary>
    Public Id As Guid
    ''' <summary>
    ''' Only the latest message is kept. A test resets it to Nothing to prove a later call writes it
    ''' again.
    ''' </summary>
    Public LastError As String
    Public LastInfo As String

    Public Sub ErrorMessage(ByVal Message As String) Implements IBaseView.ErrorMessage
        LastError = Message
    End Sub

    Public Sub InfoMessage(ByVal Message As String) Implements IBaseView.InfoMessage
        LastInfo = Message
    End Sub

    ''' <summary>
    ''' Titles are not checked by any test, so they are dropped.
    ''' </summary>
    Public Sub ViewTitle(ByVal title As String) Implements IBaseView.ViewTitle
    End Sub

    Public ReadOnly Property ProductId() As Guid Implements IProductDetailView.ProductId, IOrderDetailView.OrderId
        Get
            Return Id
        End Get
    End Property

    ''' <summary>
    ''' Auto-properties store what a presenter writes, so a test can read it back or set what the
    ''' user typed.
    ''' </summary>
    Public Property Name As String Implements IProductDetailView.Name
    Public Property Price As Decimal Implements IProductDetailView.Price
    Public Property Stock As Integer Implements IProductDetailView.Stock
    Public Property SaveButtonText As String Implements IProductDetailView.SaveButtonText
    Public Property Products As List(Of Product) Implements IProductListView.Products
    Public Property Order As Order Implements IOrderDetailView.Order
    Public Property CancelOrderButtonVisible As Boolean Implements IOrderDetailView.CancelOrderButtonVisible
    Public Property ShipOrderButtonVisible As Boolean Implements IOrderDetailView.ShipOrderButtonVisible
End Class

<TestFixture()> Public Class PresenterTests
    Inherits DatabaseFixture

    ''' <summary>
    ''' Builds a view whose Id the presenter will treat as the product or order to load. Guid.Empty
    ''' asks for a new product.
    ''' </summary>
    Private Function ViewOf(ByVal Id As Guid) As RecordingView
        Dim View As New RecordingView
        View.Id = Id
        Return View
    End Function

    <Test()> Public Sub Display_Shows_An_Order_Its_Buttons_And_The_Low_Stock_Warning()
        ' Stock 1 lets the order be placed. It is then saved as 0, so Display must find the stock
        ' too low.
        Dim Product As Product = SaveProduct("Coat", 60D, 1)
        Dim Placed As Order = PlaceOrder(Product)
        Product.Stock = 0
        GetService(Of IProductService).Save(Product)
        Dim View As RecordingView = ViewOf(Placed.Id)

        ' Call lets VB invoke a method on a new presenter without naming a variable.
        Call New OrderPresenter(View).Display()

        Assert.AreEqual(Placed.Id, View.Order.Id)
        Assert.IsTrue(View.CancelOrderButtonVisible)
        ' The order is still placed and can be cancelled, but it cannot be shipped with no stock.
        Assert.IsFalse(View.ShipOrderButtonVisible)
        Assert.AreEqual("We don't have enough stock to fulfill this order.", View.LastError)
    End Sub

    <Test()> Public Sub Display_Of_An_Unknown_Order_Says_It_Does_Not_Exist()
        ' A random Guid that no saved order has.
        Dim View As RecordingView = ViewOf(Guid.NewGuid)
        Call New OrderPresenter(View).Display()
        Assert.AreEqual(String.Format("Order Id {0} does not exist", View.Id), View.LastError)
    End Sub

    <Test()> Public Sub Cancel_Cancels_And_Saves_A_Placed_Order_But_Not_A_Shipped_One()
        Dim Placed As Order = PlaceOrder(SaveProduct("Cap", 5D, 1))
        Dim View As RecordingView = ViewOf(Placed.Id)
        Call New OrderPresenter(View).cancel()
        Assert.AreEqual("This order has been cancelled.", View.LastInfo)
        NewSession()
        Assert.AreEqual(OrderStatus.cancelled, GetService(Of IOrderService).FindBy(Placed.Id).Status)

        Dim Shipped As Order = PlaceOrder(SaveProduct("Tie", 5D, 1))
        ' Ships the second order through the service directly, so the presenter's cancel must
        ' refuse it.
        GetService(Of IOrderService).Process(Shipped)
        View = ViewOf(Shipped.Id)
        Call New OrderPresenter(View).cancel()
        Assert.AreEqual("This order cannot be cancelled.", View.LastError)
    End Sub

    <Test()> Public Sub Process_Ships_An_Order()
        Dim Placed As Order = PlaceOrder(SaveProduct("Sock", 3D, 2))
        Dim View As RecordingView = ViewOf(Placed.Id)
        Call New OrderPresenter(View).Process()
        Assert.AreEqual("This order has been processed.", View.LastInfo)
        ' After shipping, the presenter hides the ship button.
        Assert.IsFalse(View.ShipOrderButtonVisible)
        NewSession()
        Assert.AreEqual(OrderStatus.shipped, GetService(Of IOrderService).FindBy(Placed.Id).Status)
    End Sub

    <Test()> Public Sub Display_Lists_The_Products()
        Dim Product As Product = SaveProduct("Listed", 1D, 1)
        Dim View As New RecordingView
        Call New ProductListPresenter(View).Display()
        Assert.IsTrue(View.Products.Exists(Function(p) p.Id = Product.Id))
    End Sub

    <Test()> Public Sub A_Product_Is_Removed_Unless_An_Order_Holds_It()
        Dim Free As Product = SaveProduct("Free", 1D, 1)
        Dim View As New RecordingView
        ' View.Products then holds the list the presenter wrote after the removal, which must no
        ' longer include Free.
        Call New ProductListPresenter(View).RemoveProductBy(Free.Id)
        Assert.IsFalse(View.Products.Exists(Function(p) p.Id = Free.Id))

        Dim Ordered As Product = SaveProduct("Ordered", 1D, 1)
        ' Placing an order that holds the product makes the presenter refuse the removal and keep
        ' the product stored.
        PlaceOrder(Ordered)
        Call New ProductListPresenter(View).RemoveProductBy(Ordered.Id)
        Assert.AreEqual("This product is associated with some orders and so it cannot be removed", View.LastError)
        Assert.IsNotNull(GetService(Of IProductService).FindBy(Ordered.Id))
    End Sub

    <Test()> Public Sub A_New_Product_Is_Added()
        Dim View As RecordingView = ViewOf(Guid.Empty)
        Dim Presenter As New ProductPresenter(View)
        Presenter.Display()
        ' Guid.Empty makes Display prepare an add, shown by the button text.
        Assert.AreEqual("Add Product", View.SaveButtonText)
        View.Name = "Added"
        View.Price = 2.5D
        View.Stock = 4
        Presenter.SaveProduct()
        Assert.AreEqual("Product 'Added' has been added", View.LastInfo)
        ' After an add the presenter clears Name, ready for the next product.
        Assert.AreEqual(String.Empty, View.Name)
    End Sub

    <Test()> Public Sub A_Product_With_Broken_Rules_Is_Not_Saved_And_Every_Rule_Is_Shown()
        Dim View As RecordingView = ViewOf(Guid.Empty)
        Dim Presenter As New ProductPresenter(View)
        Presenter.Display()
        ' Name is left Nothing and Price is negative, so two rules break. The message lists Price
        ' before Name, after a heading and a blank line, each rule ending in NewLine.
        View.Price = -1D
        Presenter.SaveProduct()
        Dim NL As String = Environment.NewLine
        Assert.AreEqual("There were some problems when trying to save this Product:" & NL & NL &
                        "Price cannot be a negative number" & NL & "Name is a required value" & NL, View.LastError)
    End Sub

    <Test()> Public Sub An_Existing_Product_Is_Edited_And_An_Unknown_One_Not_Found()
        Dim Product As Product = SaveProduct("Before", 1D, 1)
        Dim View As RecordingView = ViewOf(Product.Id)
        Dim Presenter As New ProductPresenter(View)
        Presenter.Display()
        Assert.AreEqual("Before", View.Name)
        View.Name = "After"
        Presenter.SaveProduct()
        ' An existing Id gives the save message rather than the add message.
        Assert.AreEqual("Product has been saved", View.LastInfo)
        NewSession()
        Assert.AreEqual("After", GetService(Of IProductService).FindBy(Product.Id).Name)

        View = ViewOf(Guid.NewGuid)
        Presenter = New ProductPresenter(View)
        Presenter.Display()
        Dim NotFound As String = String.Format("Could not find details from Product with Id of {0}.", View.Id)
        Assert.AreEqual(NotFound, View.LastError)
        ' Clearing LastError proves that SaveProduct, and not just Display, reports the missing
        ' product.
        View.LastError = Nothing
        Presenter.SaveProduct()
        Assert.AreEqual(NotFound, View.LastError)
    End Sub
End Class
