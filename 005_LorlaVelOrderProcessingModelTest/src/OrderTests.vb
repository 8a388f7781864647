Imports NUnit.Framework
Imports LorlaVel.OrderProcessing.Model
Imports LorlaVel.OrderProcessing.Infrastructure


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

End Class
