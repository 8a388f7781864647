' Product aggregate root with a name, a price and a stock level. Its validate override records
' broken rules rather than throwing. Order reads Price when adding an item and Stock when deciding
' whether it can be processed.
Imports LorlaVel.OrderProcessing.Infrastructure

Public Class Product
    Inherits BusinessBase(Of Product)
    Implements IAggregateRoot
    Private _Name As String
    Private _Price As Decimal
    Private _Stock As Integer

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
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

    Public Property Stock() As Integer
        Get
            Return _Stock
        End Get
        Set(ByVal value As Integer)
            _Stock = value
        End Set
    End Property

    ''' <summary>
    ''' Zero is allowed for both Stock and Price, and only negatives are rejected. Name must be
    ''' non-empty and at most 50 characters, so a 51-character name adds the length rule.
    ''' </summary>
    Protected Overrides Sub validate()
        If Stock < 0 Then
            BrokenRules.Add(New BrokenRule("Stock", "Stock cannot be a negative number"))
        End If

        If Price < 0 Then
            BrokenRules.Add(New BrokenRule("Price", "Price cannot be a negative number"))
        End If


        If String.IsNullOrEmpty(Name) Then
            BrokenRules.Add(New BrokenRule("Name", "Name is a required value"))
        ElseIf Name.Length > 50 Then
            BrokenRules.Add(New BrokenRule("Name", "Name should be 50 chars or less"))
        End If
    End Sub
End Class
