' Customer aggregate root holding a name, an email and an address. Its validate override records
' failures in the inherited BrokenRules collection rather than throwing. Checks run only when the
' base class asks for them, so any values can be set freely beforehand.
Imports LorlaVel.OrderProcessing.Infrastructure

Public Class Customer
    Inherits BusinessBase(Of Customer)
    Implements IAggregateRoot
    Private _address As Address
    Private _Name As String
    Private _Email As String
    Private _orders As IList(Of Order)

    Public Sub New()
    End Sub


    Public Property Address() As Address
        Get
            Return _address
        End Get
        Set(ByVal value As Address)
            _address = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property

    Public Function Orders() As IList(Of Order)
        Return _orders
    End Function

    ''' <summary>
    ''' Only the presence of Address is checked here, not its contents. Email and Name are not
    ''' trimmed, so a value of spaces passes the required check. Nothing and "" both fail it. Each
    ''' field adds at most one rule: either required or too long (over 50).
    ''' </summary>
    Protected Overrides Sub validate()
        If Me.Address Is Nothing Then
            BrokenRules.Add(New BrokenRule("Address", "A Customer must have an address"))
        End If

        If String.IsNullOrEmpty(Email) Then
            BrokenRules.Add(New BrokenRule("Email", "Email is a required value"))
        ElseIf Email.Length > 50 Then
            BrokenRules.Add(New BrokenRule("Email", "Email should be 50 chars or less"))
        End If

        If String.IsNullOrEmpty(Name) Then
            BrokenRules.Add(New BrokenRule("Name", "Name is a required value"))
        ElseIf Name.Length > 50 Then
            BrokenRules.Add(New BrokenRule("Name", "Name should be 50 chars or less"))
        End If
    End Sub
End Class
