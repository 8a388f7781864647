Imports LorlaVel.OrderProcessing.Infrastructure

''' <summary>
''' The repository of Product, adding nothing beyond IRepository of Product.
''' </summary>
Public Interface IProductRepository
    Inherits IRepository(Of Product)
End Interface
