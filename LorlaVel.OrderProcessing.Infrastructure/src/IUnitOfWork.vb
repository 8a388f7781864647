''' <summary>
''' Collects saves and deletes and writes them together on Commit.
''' </summary>
Public Interface IUnitOfWork
    Sub Save(ByVal Entity As IAggregateRoot)
    Sub Delete(ByVal Entity As IAggregateRoot)
    Sub Commit()
End Interface
