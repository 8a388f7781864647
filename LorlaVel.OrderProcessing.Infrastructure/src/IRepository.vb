''' <summary>
''' Loads, queries, saves and removes entities of T. The services call Inject with their unit of
''' work in their constructors.
''' </summary>
Public Interface IRepository(Of T)
    Sub Inject(ByVal UnitOfWork As IUnitOfWork)
    Function FindAll() As IList(Of T)
    Function FindBy(ByVal Query As Query) As IList(Of T)
    Function FindById(ByVal Id As Guid) As T
    Sub Remove(ByVal Entity As T)
    Sub Save(ByVal Entity As T)
End Interface
