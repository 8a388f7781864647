' One line of an order, holding a product, a quantity, a unit price and a back-reference to its
' parent Order. Order.Add creates items and fills these fields. Order.validate copies each item's
' broken rules into its own list, so item failures surface on the order.
Imports LorlaVel.OrderProcessing.Infrastructure

Public Class Item
    Inherits BusinessBase(Of Item)
    Private _Product As Product
    Private _Qty As Integer
    Private _Price As Decimal
    Private _Order As Order

    Public Sub New()

    End Sub

    Public Property Order() As Order
        Get
            Return _Order
        End Get
        Set(ByVal value As Order)
            _Order = value
        End Set
    End Property


    Public Property Product() As Product
        Get
            Return _Product
        End Get
        Set(ByVal value As Product)
            _Product = value
        End Set
    End Property

    Public Property Qty() As Integer
        Get
            Return _Qty
        End Get
        Set(ByVal value As Integer)
            _Qty = value
        End Set
    End Property

    Public Property Price() As Decimal
        Get
            Return _Price
        End Get
        Set(ByVal value As Decimal)
            _Price = value
        End Set
    End Property

    ''' <summary>
    ''' The four checks are independent, so an item with Qty 0 and Price 0 reports two rules. Price
    ''' must be strictly positive, while Product accepts a price of 0. A free product added through
    ''' Order.Add therefore gives an item, and so an order, that fails validation.
    ''' </summary>
    Protected Overrides Sub validate()
        If Qty <= 0 Then
            BrokenRules.Add(New BrokenRule("Qty", "An item qty must be greater than 0."))
        End If

        If Order Is Nothing Then
            BrokenRules.Add(New BrokenRule("Order", "An item must have a parent order."))
        End If

        If Product Is Nothing Then
            BrokenRules.Add(New BrokenRule("Product", "An item contain a product."))
        End If

        If Price <= 0 Then
            BrokenRules.Add(New BrokenRule("Price", "The price of a product must be greater than 0."))
        End If
    End Sub

End Class
