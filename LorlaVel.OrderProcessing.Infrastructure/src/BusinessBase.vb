''' <summary>
''' Base of the model's entities: an Id and the rules that validate finds broken.
''' </summary>
Public MustInherit Class BusinessBase(Of T)
    Private _id As Guid
    Protected BrokenRules As New List(Of BrokenRule)

    Public ReadOnly Property Id() As Guid
        Get
            Return _id
        End Get
    End Property

    ''' <summary>
    ''' Runs validate afresh on each call and returns the rules it found.
    ''' </summary>
    Public Function GetBrokenRules() As IList(Of BrokenRule)
        BrokenRules.Clear()
        validate()
        Return BrokenRules
    End Function

    Protected MustOverride Sub validate()
End Class
