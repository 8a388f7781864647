Imports NUnit.Framework
Imports LorlaVel.OrderProcessing.Model
Imports LorlaVel.OrderProcessing.Infrastructure

''' <summary>
''' Each test writes through the services, then reads back after NewSession, so the asserts check
''' stored rows and not objects the first session still holds.
''' </summary>
<TestFixture()> Public Class PersistenceTests
    Inherits DatabaseFixture

    <Test()> Public Sub A_Customer_Is_Saved_And_Found_With_Its_Address()
        Dim Customer As New Customer
        Customer.Name = "Mr Saved"
        Customer.Email = "saved@example.com"
        Customer.Address = New Address("2 Mill Lane", "York", "North Yorkshire", "YO1 2BB")
        GetService(Of ICustomerService).Save(Customer)
        ' Without a fresh session, FindBy could hand back the same Customer instance, and the
        ' asserts would prove nothing about storage.
        NewSession()

        Dim Found As Customer = GetService(Of ICustomerService).FindBy(Customer.Id)
        Assert.AreEqual("Mr Saved", Found.Name)
        ' PostCode is read from the reloaded Address, so this checks that the address was stored
        ' with the customer.
        Assert.AreEqual("YO1 2BB", Found.Address.PostCode)
        Assert.IsTrue(GetService(Of ICustomerService).FindAll.Exists(Function(c) c.Id = Customer.Id))
    End Sub

    <Test()> Public Sub A_Product_Is_Saved_Found_And_Removed()
        Dim Product As Product = SaveProduct("Scarf", 12.5D, 4)
        NewSession()

        Dim Service As IProductService = GetService(Of IProductService)()
        Dim Found As Product = Service.FindBy(Product.Id)
        Assert.AreEqual(12.5D, Found.Price)
        ' Removes the instance loaded in this session. The next session must then find nothing,
        ' and FindBy is expected to give Nothing.
        Service.Remove(Found)
        NewSession()

        Assert.IsNull(GetService(Of IProductService).FindBy(Product.Id))
    End Sub

    <Test()> Public Sub A_Placed_Order_Is_Found_By_Status_And_By_Its_Product()
        Dim Order As Order = PlaceOrder(SaveProduct("Gloves", 8D, 3))
        NewSession()

        Dim Service As IOrderService = GetService(Of IOrderService)()
        Assert.IsTrue(Service.GetAllOrdersBy(OrderStatus.placed).Exists(Function(o) o.Id = Order.Id))
        Assert.IsFalse(Service.GetAllOrdersBy(OrderStatus.shipped).Exists(Function(o) o.Id = Order.Id))
        ' PlaceOrder puts exactly one item in the order, so Items(0) holds the Gloves product.
        Dim Containing As List(Of Order) = Service.FindAllOrdersContainingProductBy(Order.Items(0).Product.Id)
        ' The product was created in this test, so only this order holds it and the count is
        ' exactly 1.
        Assert.AreEqual(1, Containing.Count)
        Assert.AreEqual(Order.Id, Containing(0).Id)
    End Sub

    <Test()> Public Sub Processing_An_Order_Ships_It_And_Lowers_The_Stock()
        ' Stock starts at 3 and PlaceOrder orders one, so after Process the stock should be 3 - 1
        ' = 2.
        Dim Order As Order = PlaceOrder(SaveProduct("Boots", 40D, 3))
        NewSession()

        Dim Service As IOrderService = GetService(Of IOrderService)()
        Service.Process(Service.FindBy(Order.Id))
        NewSession()

        Dim Shipped As Order = GetService(Of IOrderService).FindBy(Order.Id)
        Assert.AreEqual(OrderStatus.shipped, Shipped.Status)
        Assert.IsTrue(Shipped.ShippedDate.HasValue)
        Assert.AreEqual(2, Shipped.Items(0).Product.Stock)
    End Sub

    <Test()> Public Sub A_Cancelled_Order_Is_Saved()
        Dim Order As Order = PlaceOrder(SaveProduct("Belt", 15D, 1))
        ' Cancel changes only the in-memory order, and the Save below is what stores the cancelled
        ' status.
        Order.Cancel()
        GetService(Of IOrderService).Save(Order)
        NewSession()

        Assert.AreEqual(OrderStatus.cancelled, GetService(Of IOrderService).FindBy(Order.Id).Status)
    End Sub

    <Test()> Public Sub Callers_At_The_Same_Time_Share_One_Session_Factory()
        ' Unbinds while the old factory still exists, because UnbindSession asks GetSessionFactory
        ' for the factory the session was bound to.
        UnbindSession()
        ' Clears the private static factory so the four threads below all race to build a new one.
        GetType(NhibernateRepository.SessionFactory).GetField("_SessionFactory", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
        Dim Factories(3) As NHibernate.ISessionFactory
        Dim Threads As New List(Of Threading.Thread)
        For i As Integer = 0 To 3
            ' Copies i so each lambda writes its own slot rather than sharing the loop variable.
            Dim n As Integer = i
            Threads.Add(New Threading.Thread(Sub() Factories(n) = NhibernateRepository.SessionFactory.GetSessionFactory))
        Next
        ' Starts every thread before joining any, so the calls overlap. Distinct.Count = 1 then
        ' means all four got the same instance.
        Threads.ForEach(Sub(t) t.Start())
        Threads.ForEach(Sub(t) t.Join())
        ' Rebinds so TearDown has a session to unbind.
        BindSession()
        Assert.AreEqual(1, Factories.Distinct.Count)
    End Sub

    <Test()> Public Sub Saving_An_Order_Changed_By_Another_Session_Throws_ConcurrencyException()
        Dim Placed As Order = PlaceOrder(SaveProduct("Hat", 20D, 1))
        NewSession()
        Dim Service As IOrderService = GetService(Of IOrderService)()
        Dim Stale As Order = Service.FindBy(Placed.Id)

        ' Unlike UnbindSession, this keeps the first session open so that Stale can be saved
        ' through it later.
        Dim FirstSession As NHibernate.ISession = NHibernate.Context.CurrentSessionContext.Unbind(NhibernateRepository.SessionFactory.GetSessionFactory)
        BindSession()
        Dim Other As IOrderService = GetService(Of IOrderService)()
        Dim Fresh As Order = Other.FindBy(Placed.Id)
        Fresh.Cancel()
        Other.Save(Fresh)
        ' Disposes the second session after its save has committed the cancelled order.
        UnbindSession()
        NHibernate.Context.CurrentSessionContext.Bind(FirstSession)

        Stale.Cancel()
        ' Stale still holds the state loaded before the other session's save, and the test expects
        ' Save to raise ConcurrencyException.
        Assert.Throws(Of ConcurrencyException)(Sub() Service.Save(Stale))
    End Sub
End Class
