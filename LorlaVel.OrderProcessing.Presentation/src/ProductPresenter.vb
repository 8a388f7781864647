' Loads, edits and saves one product through a product detail view, covering both adding and
' editing. GetSelectedProduct picks the product and the mode together: an empty ProductId gives a
' new Product in Add mode, any other id is fetched in Edit mode, and the result is cached in
' SelectedProduct. Display copies that product into the view; SaveProduct copies the view back
' onto it, checks its broken rules and calls the service only when there are none.
Imports LorlaVel.OrderProcessing.Model

Public Class ProductPresenter
    Private _view As IProductDetailView
    Private ProductService As IProductService

    ''' <summary>
    ''' Stays Nothing when FindBy returns Nothing, so the lookup is tried again on the next call.
    ''' </summary>
    Private SelectedProduct As Product
    ''' <summary>
    ''' Holds Edit (value 0) until GetSelectedProduct first assigns it.
    ''' </summary>
    Private _mode As Mode

    Public Sub New(ByVal View As IProductDetailView)
        Me.New(View, StructureMap.ObjectFactory.GetInstance(Of IProductService))
    End Sub
    Public Sub New(ByVal View As IProductDetailView, ByVal ProductService As IProductService)
        _view = View
        Me.ProductService = ProductService

    End Sub

    Public Sub Display()

        ' Must run before setButtonText and setTitleText because it is what sets _mode; called
        ' later, an add screen would show the Edit captions.
        Dim product As Product = GetSelectedProduct()

        clearInfoAndErrorMessages()
        setButtonText()
        setTitleText()

        If product Is Nothing Then
            _view.ErrorMessage(String.Format("Could not find details from Product with Id of {0}.", _view.ProductId))
        Else
            UpdateView(product)
        End If

    End Sub

    Private Sub setButtonText()
        If _mode = Mode.Add Then
            _view.SaveButtonText = "Add Product"
        Else
            _view.SaveButtonText = "Save Product"
        End If
    End Sub

    Private Sub setTitleText()
        If _mode = Mode.Add Then
            _view.ViewTitle("Add Product")
        Else
            _view.ViewTitle("Edit Product")
        End If
    End Sub

    Private Sub clearInfoAndErrorMessages()
        _view.ErrorMessage(String.Empty)
        _view.InfoMessage(String.Empty)
    End Sub

    ''' <summary>
    ''' For example, a ProductId of Guid.Empty yields a new Product and Mode.Add, while any other id
    ''' calls FindBy and sets Mode.Edit; once cached, neither branch runs again.
    ''' </summary>
    Private Function GetSelectedProduct() As Product
        If SelectedProduct Is Nothing Then
            If _view.ProductId = Guid.Empty Then
                SelectedProduct = New Product
                _mode = Mode.Add
            Else
                SelectedProduct = ProductService.FindBy(_view.ProductId)
                _mode = Mode.Edit
            End If
        End If
        Return SelectedProduct
    End Function

    Private Sub UpdateView(ByVal SelectedProduct As Product)
        _view.Name = SelectedProduct.Name
        _view.Price = SelectedProduct.Price
        _view.Stock = SelectedProduct.Stock
    End Sub

    Public Sub SaveProduct()

        ' Reuses the cached product, so in Edit mode the edits land on the same instance Display
        ' loaded.
        Dim productToSave As Product = GetSelectedProduct()
        If productToSave Is Nothing Then
            clearInfoAndErrorMessages()
            _view.ErrorMessage(String.Format("Could not find details from Product with Id of {0}.", _view.ProductId))
            Return
        End If

        ' View values are copied onto the product before validation, so the broken rules judge
        ' what the user entered.
        UpdateFromView(productToSave)

        clearInfoAndErrorMessages()
        If productToSave.GetBrokenRules.Count = 0 Then
            Try
                ProductService.Save(productToSave)
                ' After an add, the view fields are blanked, yet SelectedProduct still holds the
                ' saved product and _mode stays Add, so another save on this presenter reuses that
                ' instance.
                If Me._mode = Mode.Add Then
                    _view.InfoMessage(String.Format("Product '{0}' has been added", productToSave.Name))
                    ClearView()
                Else
                    _view.InfoMessage("Product has been saved")
                End If
            Catch ex As Exception
                Dim errorMessage As String = String.Format("A problem occurred while saving Product '{0}'. {1}{2}", productToSave.Name, System.Environment.NewLine, ex.Message)
                _view.ErrorMessage(errorMessage)
            End Try
        Else
            DisplayErrorsIn(productToSave)
        End If
    End Sub

    Private Sub UpdateFromView(ByVal Product As Product)
        Product.Name = _view.Name
        Product.Price = _view.Price
        Product.Stock = _view.Stock
    End Sub

    Private Sub ClearView()
        _view.Name = String.Empty
        _view.Stock = 0
        _view.Price = Decimal.Zero
    End Sub

    ''' <summary>
    ''' Builds one message: a heading, a blank line, then the Rule text of each broken rule on its
    ''' own line; GetBrokenRules is called again here rather than reusing the earlier result.
    ''' </summary>
    Private Sub DisplayErrorsIn(ByVal Product As Product)
        Dim ErrorMessage As New System.Text.StringBuilder
        ErrorMessage.Append("There were some problems when trying to save this Product:")
        ErrorMessage.Append(System.Environment.NewLine)
        ErrorMessage.Append(System.Environment.NewLine)
        For Each rule As Infrastructure.BrokenRule In Product.GetBrokenRules
            ErrorMessage.Append(rule.Rule)
            ErrorMessage.Append(System.Environment.NewLine)

        Next
        _view.ErrorMessage(ErrorMessage.ToString)
    End Sub

End Class
