' Customer repository whose lookups and writes all come from BaseRepository.
Imports LorlaVel.OrderProcessing.Model

Public Class CustomerRepository
    Inherits BaseRepository(Of Customer)
    Implements ICustomerRepository

End Class
