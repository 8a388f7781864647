' Checks Product validation the same way. Each failing test sets name, price and stock so that
' only one value is out of range, then searches GetBrokenRules for that rule's message. The final
' test expects no broken rules at all.
Imports NUnit.Framework
Imports LorlaVel.OrderProcessing.Model
Imports LorlaVel.OrderProcessing.Infrastructure


<TestFixture()> Public Class ProductTests

    <Test()> Public Sub A_Product_Has_A_Broken_Business_Rule_If_Stock_Is_A_Negative_Figure()

        'Arrange
        Dim Product As New Product

        'Force Property Change
        Product.Name = "Hat"
        Product.Price() = 33.99
        ' Name and price are valid here, so a broken stock rule can only come from the -9.
        Product.Stock = -9

        'Act
        Dim ContainsRule As Boolean = ContainsBrokenRules("Stock cannot be a negative number", Product.GetBrokenRules)

        'Assert
        Assert.IsTrue(ContainsRule)

    End Sub

    ''' <summary>
    ''' The name set below runs well past 50 characters, while price and stock stay within range.
    ''' </summary>
    <Test()> Public Sub A_Product_Has_A_Broken_Business_Rule_If_Its_Name_Is_Over_50_Chars()

        'Arrange
        Dim Product As New Product

        'Force Property Change
        Product.Name = "Hatsfgdfgdfgdfgdfgdfgdgdfgdfgdfgdfgdfgdfdggdfggfgdfggfddfgdfg"
        Product.Price() = 33.99
        Product.Stock = 9

        'Act
        Dim ContainsRule As Boolean = ContainsBrokenRules("Name should be 50 chars or less", Product.GetBrokenRules)

        'Assert
        Assert.IsTrue(ContainsRule)

    End Sub

    <Test()> Public Sub A_Product_Has_A_Broken_Business_Rule_If_It_Has_No_Name()

        'Arrange
        Dim Product As New Product

        'Force Property Change
        Product.Price() = 33.99
        ' Name is never assigned, so the product is validated with no name at all.
        Product.Stock = 9

        'Act
        Dim ContainsRule As Boolean = ContainsBrokenRules("Name is a required value", Product.GetBrokenRules)

        'Assert
        Assert.IsTrue(ContainsRule)

    End Sub

    <Test()> Public Sub A_Product_Has_A_Broken_Business_Rule_If_Its_Price_Is_A_Negative_Figure()

        'Arrange
        Dim Product As New Product

        'Force Property Change
        Product.Name = "Hat"
        ' A negative price with a valid name and positive stock isolates the price rule. These
        ' tests only assert that their rule is present, not that it is the only one.
        Product.Price() = -33.99
        Product.Stock = 1


        'Act
        Dim ContainsRule As Boolean = ContainsBrokenRules("Price cannot be a negative number", Product.GetBrokenRules)

        'Assert
        Assert.IsTrue(ContainsRule)

    End Sub

    <Test()> Public Sub A_Product_Is_Valid_If_It_Has_A_Price_Name_And_Stock()

        'Arrange
        Dim Product As New Product

        'Force Property Change
        Product.Name = "Hat"
        Product.Price() = 33.99
        ' A count of zero means every Product rule must pass with these values, so a new rule they
        ' break fails this test.
        Product.Stock = 1

        'Assert
        Assert.AreEqual(0, Product.GetBrokenRules.Count)

    End Sub

    ''' <summary>
    ''' Uses the same exact-text search as in CustomerTests, so the message strings in these tests
    ''' must match the model's rule text character for character.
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
