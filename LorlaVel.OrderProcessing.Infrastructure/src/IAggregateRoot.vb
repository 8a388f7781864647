''' <summary>
''' Marks the entities that a repository loads and saves as a whole.
''' </summary>
Public Interface IAggregateRoot
End Interface
