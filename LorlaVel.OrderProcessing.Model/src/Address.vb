' Holds a postal address of street, city, county and post code, exposed through read-only
' properties. The four-argument constructor stores the values and then runs validate. Unlike the
' BusinessBase entities, validate collects every failing rule into one message and throws
' InvalidAddressException instead of recording broken rules. The parameterless constructor skips
' validation and leaves every field Nothing. validate is overridable, and NullAddress overrides
' it.
Imports System.Text
Imports LorlaVel.OrderProcessing.Infrastructure

Public Class Address
    Private _street As String
    Private _city As String
    Private _county As String
    Private _postCode As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal Street As String, ByVal City As String, ByVal County As String, ByVal PostCode As String)
        _street = Street
        _city = City
        _county = County
        _postCode = PostCode
        ' Validation must run after all four fields are assigned because validate reads them
        ' through the properties.
        validate()

    End Sub

    Public ReadOnly Property Street() As String
        Get
            Return _street
        End Get
    End Property

    Public ReadOnly Property City() As String
        Get
            Return _city
        End Get
    End Property

    Public ReadOnly Property County() As String
        Get
            Return _county
        End Get
    End Property

    Public ReadOnly Property PostCode() As String
        Get
            Return _postCode
        End Get
    End Property

    ''' <summary>
    ''' Each field must be non-Nothing, because Trim is called on it directly. A value that is empty
    ''' or only whitespace fails the required check. Otherwise its untrimmed length must be 50 or
    ''' less, so a 51-character street gives "Street should be 50 chars or less". A field reports at
    ''' most one message, and all messages are gathered before anything is thrown.
    ''' </summary>
    Protected Overridable Sub validate()
        Dim brokenRules As New StringBuilder()
        If String.IsNullOrEmpty(Street.Trim) Then
            brokenRules.AppendLine("Street is a required value")
        ElseIf Street.Length > 50 Then
            brokenRules.AppendLine("Street should be 50 chars or less")
        End If

        If String.IsNullOrEmpty(City.Trim) Then
            brokenRules.AppendLine("City is a required value")
        ElseIf City.Length > 50 Then
            brokenRules.AppendLine("City should be 50 chars or less")
        End If

        If String.IsNullOrEmpty(County.Trim) Then
            brokenRules.AppendLine("County is a required value")
        ElseIf County.Length > 50 Then
            brokenRules.AppendLine("County should be 50 chars or less")
        End If

        If String.IsNullOrEmpty(PostCode.Trim) Then
            brokenRules.AppendLine("PostCode is a required value")
        ElseIf PostCode.Length > 50 Then
            brokenRules.AppendLine("PostCode should be 50 chars or less")
        End If

        ' The exception is thrown only when at least one rule was appended, and it carries every
        ' failure at once.
        If Not String.IsNullOrEmpty(brokenRules.ToString()) Then
            Throw New InvalidAddressException(String.Format("Broken rules on Address, please correct the following errors:{0}{1}", Environment.NewLine, brokenRules.ToString()))
        End If
    End Sub
End Class
