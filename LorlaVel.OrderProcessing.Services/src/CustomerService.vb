Imports LorlaVel.OrderProcessing.Infrastructure
Imports LorlaVel.OrderProcessing.Model

''' <summary>
''' Customer lookups and writes; each write is committed through the unit of work.
''' </summary>
Public Class CustomerService
    Implements ICustomerService

    Private _CustomerRepository As ICustomerRepository
    Private _UnitOfWork As IUnitOfWork

    ''' <summary>
    ''' Handing the repository this unit of work puts its saves and removes into the same unit that
    ''' Commit below writes.
    ''' </summary>
    Public Sub New(ByVal CustomerRepository As ICustomerRepository, ByVal UnitOfWork As IUnitOfWork)
        _CustomerRepository = CustomerRepository
        _UnitOfWork = UnitOfWork
        _CustomerRepository.Inject(UnitOfWork)
    End Sub

    Public Function FindAll() As List(Of Customer) Implements ICustomerService.FindAll
        ' Copies into a List so callers get List members such as Exists.
        Return New List(Of Customer)(_CustomerRepository.FindAll())
    End Function

    Public Function FindBy(ByVal Id As Guid) As Customer Implements ICustomerService.FindBy
        Return _CustomerRepository.FindById(Id)
    End Function

    Public Sub Save(ByVal Customer As Customer) Implements ICustomerService.Save
        _CustomerRepository.Save(Customer)
        ' Commits straight after each write, so every call to Save or Remove is its own commit.
        _UnitOfWork.Commit()
    End Sub

    Public Sub Remove(ByVal Customer As Customer) Implements ICustomerService.Remove
        _CustomerRepository.Remove(Customer)
        ' The removal is only written to the database by this Commit.
        _UnitOfWork.Commit()
    End Sub
End Class
