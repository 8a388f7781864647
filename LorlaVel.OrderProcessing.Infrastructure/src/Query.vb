''' <summary>
''' Criteria that all must hold, translated by the repository that runs the query.
''' </summary>
Public Class Query
    Private _Criteria As New List(Of Criteria)

    Public ReadOnly Property Criteria() As IList(Of Criteria)
        Get
            Return _Criteria
        End Get
    End Property
End Class
