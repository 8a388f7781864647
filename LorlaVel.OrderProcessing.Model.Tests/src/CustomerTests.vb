' Checks Customer validation through the list that GetBrokenRules returns. Each failing test
' builds a customer that breaks one rule and searches for that rule's exact message. The last test
' fills every field and expects an empty list.
Imports NUnit.Framework
Imports LorlaVel.OrderProcessing.Model
Imports LorlaVel.OrderProcessing.Infrastructure

<TestFixture()> Public Class CustomerTests

    <Test()> Public Sub A_Customer_Is_Not_Valid_Unless_He_Has_An_Address()

        Dim Customer As New Customer
        Customer.Name = "Mr Test"
        Customer.Email = "MrTest@Test.com"
        ' No Address is assigned, so the address rule is under test. The short name and email keep
        ' the length rules passing.
        Assert.IsTrue(ContainsBrokenRules("A Customer must have an address", Customer.GetBrokenRules()))

    End Sub

    <Test()> Public Sub A_Customers_Email_Address_Has_To_Be_No_Greater_Than_50_Chars_Otherwise_The_Customer_Is_Invalid()

        Dim Customer As New Customer
        Customer.Name = "Mr Test"
        Customer.Email = "MrTest@Testrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrrr.com"
        Assert.IsTrue(ContainsBrokenRules("Email should be 50 chars or less", Customer.GetBrokenRules))

    End Sub

    <Test()> Public Sub A_Customers_Name_Has_To_Be_No_Greater_Than_50_Chars_Otherwise_The_Customer_Is_Invalid()

        Dim Customer As New Customer
        Customer.Name = "Mr Test xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx"
        Customer.Email = "MrTest@Test.com"
        Assert.IsTrue(ContainsBrokenRules("Name should be 50 chars or less", Customer.GetBrokenRules))

    End Sub

    <Test()> Public Sub A_Customer_Is_Valid_If_They_Have_No_Broken_Rules()

        Dim Customer As New Customer
        Dim Address As New Address("My Street", "My City", "My County", "Post Code")
        Customer.Name = ("Mr Test")
        Customer.Email = ("MrTest@test.com")
        Customer.Address = Address
        ' Checking for a count of zero means any rule added to Customer that this data breaks will
        ' fail this test.
        Assert.AreEqual(0, Customer.GetBrokenRules.Count)

    End Sub

    ''' <summary>
    ''' Walks the list in order and returns True on the first rule whose text equals the expected
    ''' message. An empty list gives False.
    ''' </summary>
    Private Function ContainsBrokenRules(ByVal ExpectedBrokeRule As String, ByVal ListOFBrokenRules As IList(Of BrokenRule)) As Boolean

        For Each BrokenRule In ListOFBrokenRules
            If ExpectedBrokeRule = BrokenRule.Rule Then
                Return True
            End If
        Next
        Return False

    End Function
End Class
