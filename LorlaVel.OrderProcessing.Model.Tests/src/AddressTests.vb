Imports NUnit.Framework
Imports LorlaVel.OrderProcessing.Model
Imports LorlaVel.OrderProcessing.Infrastructure

<TestFixture()> Public Class AddressTests

    <Test()> Public Sub An_Invalid_Address_Throws_With_Every_Broken_Rule()
        ' Street is empty and City is only spaces, so both count as missing. The 51-character
        ' PostCode exceeds 50, and the non-empty County breaks no rule, so the message never
        ' mentions it.
        Dim ex As InvalidAddressException = Assert.Throws(Of InvalidAddressException)(
            Function() New Address("", "  ", "County", New String("x"c, 51)))

        StringAssert.Contains("Street is a required value", ex.Message)
        StringAssert.Contains("City is a required value", ex.Message)
        StringAssert.Contains("PostCode should be 50 chars or less", ex.Message)
        StringAssert.DoesNotContain("County", ex.Message)
    End Sub

End Class
