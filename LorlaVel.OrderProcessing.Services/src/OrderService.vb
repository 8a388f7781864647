Imports LorlaVel.OrderProcessing.Infrastructure
Imports LorlaVel.OrderProcessing.Model

''' <summary>
''' Order lookups and writes; each write is committed through the unit of work.
''' </summary>
Public Class OrderService
    Implements IOrderService

    Private _OrderRepository As IOrderRepository
    Private _ProductRepository As IProductRepository
    Private _UnitOfWork As IUnitOfWork

    ''' <summary>
    ''' Both repositories get the same unit of work, so Process can commit the stock changes and the
    ''' order together.
    ''' </summary>
    Public Sub New(ByVal OrderRepository As IOrderRepository, ByVal ProductRepository As IProductRepository, ByVal UnitOfWork As IUnitOfWork)
        _OrderRepository = OrderRepository
        _ProductRepository = ProductRepository
        _UnitOfWork = UnitOfWork
        _OrderRepository.Inject(UnitOfWork)
        _ProductRepository.Inject(UnitOfWork)
    End Sub

    Public Function FindBy(ByVal Id As Guid) As Order Implements IOrderService.FindBy
        Return _OrderRepository.FindById(Id)
    End Function

    Public Function GetAllOrdersBy(ByVal Status As OrderStatus) As List(Of Order) Implements IOrderService.GetAllOrdersBy
        Dim lQuery As New Query
        ' One Equals criterion on Status. The repository turns the Query into its own lookup.
        lQuery.Criteria.Add(New Criteria("Status", Status, CriteriaOperator.Equals))
        Return New List(Of Order)(_OrderRepository.FindBy(lQuery))
    End Function

    Public Function FindAllOrdersContainingProductBy(ByVal ProductId As Guid) As List(Of Order) Implements IOrderService.FindAllOrdersContainingProductBy
        Return New List(Of Order)(_OrderRepository.FindAllOrdersContainingProductBy(ProductId))
    End Function

    Public Sub Place(ByVal Order As Order) Implements IOrderService.Place
        ' Placing an order is only a save here. Order's own rules are not checked by this method.
        Save(Order)
    End Sub

    ''' <summary>
    ''' Ships the order and takes each item's Qty off its product's Stock, all in one commit.
    ''' </summary>
    Public Sub Process(ByVal Order As Order) Implements IOrderService.Process
        ' Order.Process runs first, so a cancelled order throws InvalidOperationException before
        ' any stock is touched.
        Order.Process()
        For Each lItem As Item In Order.Items
            ' Example: Boots with Stock 3 and an item of Qty 1 leaves Stock 2, as PersistenceTests
            ' expects.
            lItem.Product.Stock -= lItem.Qty
            _ProductRepository.Save(lItem.Product)
        Next
        _OrderRepository.Save(Order)
        ' The single Commit writes every product save and the order save together.
        _UnitOfWork.Commit()
    End Sub

    Public Sub Save(ByVal Order As Order) Implements IOrderService.Save
        _OrderRepository.Save(Order)
        _UnitOfWork.Commit()
    End Sub
End Class
