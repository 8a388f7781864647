Imports NUnit.Framework
Imports LorlaVel.OrderProcessing.Model
Imports LorlaVel.OrderProcessing.Infrastructure


''' <summary>
''' Tests Order's rules in memory only: no session or service is involved.
''' </summary>
<TestFixture()> Public Class OrderTests

    <Test()> Public Sub An_Order_Cannot_Be_Processed_Unless_All_OF_The_Items_Are_In_Stock()

        Dim Order As New Order
        Dim Customer As New Customer
        Dim Address As New Address("Street", "City", _
                                   "County", "PostCode")
        Customer.Address = Address
        Dim PinkHat As New Product
        Order.Customer = Customer
        Order.DespatchAddress = Address
        PinkHat.Name = "Hat"
        ' The Double literal 78.99 is converted to the Decimal Price.
        PinkHat.Price = 78.99
        ' Zero stock makes the item out of stock, so the order must refuse processing.
        PinkHat.Stock = 0
        Order.Add(PinkHat)

        Assert.IsFalse(Order.CanProcess)

    End Sub

    <Test()> Public Sub An_Order_Can_Be_Processed_If_All_Items_Are_In_Stock()
        Dim Order As New Order
        Dim Customer As New Customer
        Dim Address As New Address("Street", "City", _
        "County", "PostCode")
        Customer.Address = Address
        Dim PinkHat As New Product
        Order.Customer = Customer
        Order.DespatchAddress = Address
        PinkHat.Name = "Hat"
        PinkHat.Price = 78.99
        ' This test differs from the previous one only in stock, so together they pin the boundary
        ' between 0 and 1.
        PinkHat.Stock = 1
        Order.Add(PinkHat)

        Assert.IsTrue(Order.CanProcess)

    End Sub

    ''' <summary>
    ''' A second Add of the same product raises that item's Qty instead of adding an item.
    ''' </summary>
    <Test()> Public Sub Adding_The_Same_Product_Twice_Gives_One_Item_With_Qty_2()
        Dim Order As New Order
        Dim PinkHat As New Product
        PinkHat.Price = 10
        Order.Add(PinkHat)
        PinkHat.Price = 20
        Order.Add(PinkHat)

        Assert.AreEqual(1, Order.Items.Count)
        Assert.AreEqual(2, Order.Items(0).Qty)
        ' The item keeps the price of the first Add (10) and not the later 20, so an item's price
        ' is fixed when it is first added.
        Assert.AreEqual(10D, Order.Items(0).Price)
    End Sub

    ''' <summary>
    ''' A new order can be cancelled once. After that, both Cancel and Process throw
    ''' InvalidOperationException.
    ''' </summary>
    <Test()> Public Sub A_Cancelled_Order_Cannot_Be_Cancelled_Or_Processed()
        Dim Order As New Order
        Order.Cancel()

        Assert.AreEqual(OrderStatus.cancelled, Order.Status)
        Assert.Throws(Of InvalidOperationException)(Sub() Order.Cancel())
        Assert.Throws(Of InvalidOperationException)(Sub() Order.Process())
    End Sub

    <Test()> Public Sub An_Order_Lists_Its_Items_Broken_Rules_With_Its_Own()
        Dim Order As New Order
        ' A product priced 0 is valid, but an item priced 0 is not.
        Order.Add(New Product)

        Dim Rules As IList(Of BrokenRule) = Order.GetBrokenRules
        Assert.IsTrue(Rules.Any(Function(r) r.RelatesToProperty = "Price" And r.Rule = "The price of a product must be greater than 0."))
        ' No Customer and no DespatchAddress are set, so each gives its own rule besides the
        ' item's price rule.
        Assert.IsTrue(Rules.Any(Function(r) r.RelatesToProperty = "Customer"))
        Assert.IsTrue(Rules.Any(Function(r) r.RelatesToProperty = "DespatchAddress"))
        ' A second call still gives 3 and not 6, because GetBrokenRules clears the list before
        ' validating again.
        Assert.AreEqual(3, Order.GetBrokenRules.Count)
    End Sub

End Class
