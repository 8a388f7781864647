Imports NHibernate.Context
Imports NUnit.Framework
Imports LorlaVel.OrderProcessing.Model
Imports LorlaVel.OrderProcessing.NhibernateRepository

''' <summary>
''' Wires the services with the program's own registry and binds a session for the test's thread,
''' as NHibernateHttpModule does for a request.
''' </summary>
Public MustInherit Class DatabaseFixture

    <OneTimeSetUp()> Public Sub ConfigureContainer()
        UI.MVCWeb.BootStrapper.ConfigureStructureMap()
    End Sub

    <SetUp()> Public Sub BindSession()
        CurrentSessionContext.Bind(SessionFactory.GetNewSession)
    End Sub

    <TearDown()> Public Sub UnbindSession()
        CurrentSessionContext.Unbind(SessionFactory.GetSessionFactory).Dispose()
    End Sub

    ''' <summary>
    ''' Ends this session and binds a fresh one, so what follows is read from the database.
    ''' </summary>
    Protected Sub NewSession()
        UnbindSession()
        BindSession()
    End Sub

    Protected Function GetService(Of T)() As T
        Return StructureMap.ObjectFactory.GetInstance(Of T)()
    End Function

    Protected Function SaveProduct(ByVal Name As String, ByVal Price As Decimal, ByVal Stock As Integer) As Product
        Dim lProduct As New Product
        lProduct.Name = Name
        lProduct.Price = Price
        lProduct.Stock = Stock
        GetService(Of IProductService).Save(lProduct)
        Return lProduct
    End Function

    ''' <summary>
    ''' Saves a customer and places an order for it holding one of the product.
    ''' </summary>
    Protected Function PlaceOrder(ByVal Product As Product) As Order
        Dim lCustomer As New Customer
        lCustomer.Name = "Mrs Buyer"
        lCustomer.Email = "buyer@example.com"
        lCustomer.Address = New Address("1 High Street", "Leeds", "West Yorkshire", "LS1 1AA")
        GetService(Of ICustomerService).Save(lCustomer)

        Dim lOrder As New Order
        lOrder.Customer = lCustomer
        lOrder.DespatchAddress = lCustomer.Address
        lOrder.Add(Product)
        GetService(Of IOrderService).Place(lOrder)
        Return lOrder
    End Function
End Class
