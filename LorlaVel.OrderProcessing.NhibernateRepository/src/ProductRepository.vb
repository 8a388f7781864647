' Product repository whose lookups and writes all come from BaseRepository.
Imports LorlaVel.OrderProcessing.Model

Public Class ProductRepository
    Inherits BaseRepository(Of Product)
    Implements IProductRepository

End Class
