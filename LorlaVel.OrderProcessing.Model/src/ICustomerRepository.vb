Imports LorlaVel.OrderProcessing.Infrastructure

''' <summary>
''' The repository of Customer, adding nothing beyond IRepository of Customer.
''' </summary>
Public Interface ICustomerRepository
    Inherits IRepository(Of Customer)
End Interface
