''' <summary>
''' One condition of a Query: the property named by PropertyName compared with Value by
''' CriteriaOperator. All three fields are set only in the constructor and exposed read-only.
''' OrderService builds one on Status with Equals.
''' </summary>
Public Class Criteria
    Private _PropertyName As String
    Private _Value As Object
    Private _CriteriaOperator As CriteriaOperator

    Public Sub New(ByVal PropertyName As String, ByVal Value As Object, ByVal CriteriaOperator As CriteriaOperator)
        _PropertyName = PropertyName
        _Value = Value
        _CriteriaOperator = CriteriaOperator
    End Sub

    Public ReadOnly Property PropertyName() As String
        Get
            Return _PropertyName
        End Get
    End Property

    Public ReadOnly Property Value() As Object
        Get
            Return _Value
        End Get
    End Property

    Public ReadOnly Property CriteriaOperator() As CriteriaOperator
        Get
            Return _CriteriaOperator
        End Get
    End Property
End Class
