' Order aggregate root holding a customer, a despatch address, a list of items and a status. Add
' merges repeated products into one item by raising its quantity. Status starts as placed. Process
' moves it to shipped, but only when every item's quantity is covered by its product's stock.
' Cancel moves it to cancelled. Both check their CanX method first and throw
' InvalidOperationException otherwise. validate gathers order-level rules together with every
' item's broken rules.
Imports System.Collections.ObjectModel
Imports LorlaVel.OrderProcessing.Infrastructure

Public Class Order
    Inherits BusinessBase(Of Order)
    Implements IAggregateRoot
    Private _Customer As Customer
    Private _DespatchAddress As Address
    Private _OrderDate As Date
    Private _shippedDate As Nullable(Of Date)
    ''' <summary>
    ''' Status has no setter, so only Cancel and Process change this field after construction.
    ''' </summary>
    Private _status As OrderStatus = OrderStatus.placed
    Private _items As IList(Of Item)
    Private _version As Integer

    ''' <summary>
    ''' The order date is stamped with the local current time, and the item list starts empty, so
    ''' _items is never Nothing.
    ''' </summary>
    Public Sub New()
        _OrderDate = Now
        _items = New List(Of Item)
    End Sub

    Public Property OrderDate() As Date
        Get
            Return _OrderDate
        End Get
        Set(ByVal value As Date)
            _OrderDate = value
        End Set
    End Property


    Public Property Customer() As Customer
        Get
            Return _Customer
        End Get
        Set(ByVal value As Customer)
            _Customer = value
        End Set
    End Property

    Public Property DespatchAddress() As Address
        Get
            Return _DespatchAddress
        End Get
        Set(ByVal value As Address)
            _DespatchAddress = value
        End Set
    End Property

    Public ReadOnly Property Status() As OrderStatus
        Get
            Return _status
        End Get
    End Property

    Public ReadOnly Property ShippedDate() As Nullable(Of Date)
        Get
            Return _shippedDate
        End Get
    End Property

    Public ReadOnly Property Items() As ReadOnlyCollection(Of Item)
        Get
            ' A new ReadOnlyCollection is built on every call. It wraps the live list, so it
            ' reflects later changes, but callers cannot add or remove through it. The Item
            ' objects inside can still be changed, for example their Qty.
            Return New ReadOnlyCollection(Of Item)(_items)
        End Get
    End Property

    Public ReadOnly Property Version() As Integer
        Get
            Return _version
        End Get
    End Property


    ''' <summary>
    ''' The item is matched through the list's Remove. An item that is not present is ignored
    ''' without error.
    ''' </summary>
    Public Sub Remove(ByVal Item As Item)
        _items.Remove(Item)
    End Sub


    ''' <summary>
    ''' On the first add of a product, its current Price is copied into the new item, so later price
    ''' changes do not alter this order. Adding the same product again raises Qty instead of adding
    ''' a second line. For example, Add(p) twice gives one item with Qty 2. Product must not be
    ''' Nothing, because its Price is read.
    ''' </summary>
    Public Sub Add(ByVal Product As Product)
        If Not OrderContains(Product) Then
            Dim newItem As New Item
            newItem.Order = Me
            newItem.Product = Product
            newItem.Qty = 1
            newItem.Price = Product.Price
            _items.Add(newItem)
        Else
            IncreaseQtyOfItemWithMatching(Product)
        End If
    End Sub

    ''' <summary>
    ''' Every matching item is incremented. Since Add never creates two items for one product,
    ''' normally only one item matches.
    ''' </summary>
    Private Sub IncreaseQtyOfItemWithMatching(ByVal Product As Product)
        For Each i As Item In _items
            If i.Product.Equals(Product) Then
                i.Qty += 1
            End If
        Next
    End Sub


    ''' <summary>
    ''' Matching uses whatever equality Product.Equals defines. The loop scans the whole list
    ''' without stopping at the first match.
    ''' </summary>
    Private Function OrderContains(ByVal Product As Product) As Boolean
        Dim found As Boolean = False
        For Each i As Item In _items
            If i.Product.Equals(Product) Then
                found = True
            End If
        Next
        Return found
    End Function

    Public Function CanCancel() As Boolean
        If Status = OrderStatus.placed Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only a placed order can be processed, and then only if stock suffices. Shipped and cancelled
    ''' orders return False.
    ''' </summary>
    Public Function CanProcess() As Boolean
        If Status = OrderStatus.placed Then
            Return HaveEnoughStockToProcess()
        Else
            Return False
        End If
    End Function

    Public Sub Cancel()
        If CanCancel() Then
            _status = OrderStatus.cancelled
        Else
            Throw New InvalidOperationException("This order cannot be cancelled")
        End If
    End Sub

    ''' <summary>
    ''' ShippedDate is set only here. Once shipped, CanCancel returns False, so a processed order
    ''' cannot be cancelled.
    ''' </summary>
    Public Sub Process()
        If CanProcess() Then
            _status = OrderStatus.shipped
            _shippedDate = Now
        Else
            Throw New InvalidOperationException("This order cannot be processed")
        End If
    End Sub

    ''' <summary>
    ''' Each item's quantity is compared with its product's current Stock. An item with Qty 3 and
    ''' Stock 2 makes the result False. An order with no items returns True.
    ''' </summary>
    Public Function HaveEnoughStockToProcess() As Boolean
        Dim enoughStock As Boolean = True
        For Each i As Item In Items
            If i.Qty > i.Product.Stock Then
                enoughStock = False
            End If
        Next
        Return enoughStock
    End Function

    ''' <summary>
    ''' Rules are appended, never thrown. Item rules are copied through each item's GetBrokenRules,
    ''' so one check on the order reports both item and order problems. The empty-items rule means
    ''' an order needs at least one product before it is valid.
    ''' </summary>
    Protected Overrides Sub validate()
        If Items Is Nothing Then
            BrokenRules.Add(New BrokenRule("Items", "An order must have at least one order item"))
        ElseIf Items.Count = 0 Then
            BrokenRules.Add(New BrokenRule("Items", "An order must have at least one order item"))
        Else
            For Each orderItem As Item In Items
                For Each rule As BrokenRule In orderItem.GetBrokenRules
                    BrokenRules.Add(rule)
                Next
            Next
        End If

        If Me.Customer Is Nothing Then
            BrokenRules.Add(New BrokenRule("Customer", "An order must have a customer"))
        End If

        If Me.DespatchAddress Is Nothing Then
            BrokenRules.Add(New BrokenRule("DespatchAddress", "An order must have a Despatch Address"))
        Else
        End If

        ' This guards against status values outside placed, shipped and cancelled (0, 1 and 2).
        If Not System.Enum.IsDefined(GetType(OrderStatus), Me.Status) Then
            BrokenRules.Add(New BrokenRule("OrderStatus", "An order must have a valid status"))
        End If
    End Sub


End Class
