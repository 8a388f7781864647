Imports LorlaVel.OrderProcessing.Infrastructure
Imports LorlaVel.OrderProcessing.Model

''' <summary>
''' Product lookups and writes; each write is committed through the unit of work.
''' </summary>
Public Class ProductService
    Implements IProductService

    Private _ProductRepository As IProductRepository
    Private _UnitOfWork As IUnitOfWork

    ''' <summary>
    ''' Injecting the unit of work lets the repository's saves and removes be written by the Commit
    ''' calls below.
    ''' </summary>
    Public Sub New(ByVal ProductRepository As IProductRepository, ByVal UnitOfWork As IUnitOfWork)
        _ProductRepository = ProductRepository
        _UnitOfWork = UnitOfWork
        _ProductRepository.Inject(UnitOfWork)
    End Sub

    Public Function FindAll() As List(Of Product) Implements IProductService.FindAll
        ' Copies the repository's result into a List so callers get List members such as Exists.
        Return New List(Of Product)(_ProductRepository.FindAll())
    End Function

    Public Function FindBy(ByVal Id As Guid) As Product Implements IProductService.FindBy
        Return _ProductRepository.FindById(Id)
    End Function

    Public Sub Save(ByVal Product As Product) Implements IProductService.Save
        _ProductRepository.Save(Product)
        ' Each Save is committed on its own straight away.
        _UnitOfWork.Commit()
    End Sub

    Public Sub Remove(ByVal Product As Product) Implements IProductService.Remove
        _ProductRepository.Remove(Product)
        ' Whether a product held by orders may be removed is checked by the presenter, not here.
        ' Commit writes whatever the repository queued.
        _UnitOfWork.Commit()
    End Sub
End Class
