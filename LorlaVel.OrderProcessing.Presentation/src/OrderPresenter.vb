' Drives an order detail view: it looks up the order by the view's OrderId through IOrderService,
' then displays, cancels or processes it. Every public action first sends empty text to both
' message methods, then writes either an error or the refreshed order with its button visibility
' and a confirmation. The parameterless cancel and Process overloads fetch the order themselves
' and hand it to the overloads that take an Order, so a missing order yields the same "does not
' exist" message on all three paths.
Imports LorlaVel.OrderProcessing.Infrastructure
Imports LorlaVel.OrderProcessing.Model

Public Class OrderPresenter
    Private _view As IOrderDetailView
    Private _OrderService As IOrderService

    Public Sub New(ByVal view As IOrderDetailView)
        ' Resolves the order service from the StructureMap container; the second constructor lets
        ' a caller supply its own service.
        Me.New(view, StructureMap.ObjectFactory.GetInstance(Of IOrderService))
    End Sub

    Public Sub New(ByVal view As IOrderDetailView, ByVal orderService As IOrderService)
        _view = view
        _OrderService = orderService
    End Sub

    Public Sub Display()
        clearInfoAndErrorMessages()
        Dim order As Order = _OrderService.FindBy(_view.OrderId)
        If order IsNot Nothing Then
            UpdateViewFrom(order)
        Else
            _view.ErrorMessage(String.Format("Order Id {0} does not exist", _view.OrderId))
        End If
    End Sub

    ''' <summary>
    ''' Shared by display, cancel and process, so button visibility always follows CanCancel and
    ''' CanProcess of the order as it stands after the action.
    ''' </summary>
    Private Sub UpdateViewFrom(ByVal order As Order)
        _view.Order = order
        _view.CancelOrderButtonVisible = order.CanCancel
        _view.ShipOrderButtonVisible = order.CanProcess
        ' The stock warning appears only for orders that are still placed and lack stock. It
        ' goes through ErrorMessage after the buttons are set.
        If order.Status = OrderStatus.placed And Not order.HaveEnoughStockToProcess Then
            _view.ErrorMessage("We don't have enough stock to fulfill this order.")
        End If
    End Sub

    Public Sub cancel()
        cancel(_OrderService.FindBy(_view.OrderId))
    End Sub

    Public Sub cancel(ByVal order As Order)
        clearInfoAndErrorMessages()
        If order IsNot Nothing Then
            ' CanCancel is checked before Cancel, so an order that may not be cancelled is neither
            ' changed nor saved.
            If order.CanCancel Then
                order.Cancel()
                ' Save runs before the view refresh and is not wrapped in Try, so an exception
                ' from Save escapes and leaves the view showing the earlier order.
                _OrderService.Save(order)
                UpdateViewFrom(order)
                _view.InfoMessage("This order has been cancelled.")
            Else
                _view.ErrorMessage("This order cannot be cancelled.")
            End If
        Else
            ' Reached when the order passed in is Nothing; the message names the view's OrderId,
            ' not an id taken from the argument.
            _view.ErrorMessage(String.Format("Order Id {0} does not exist", _view.OrderId))
        End If
    End Sub

    Public Sub Process()
        Process(_OrderService.FindBy(_view.OrderId))
    End Sub

    Public Sub Process(ByVal Order As Order)
        clearInfoAndErrorMessages()
        If Order IsNot Nothing Then
            If Order.CanProcess Then
                ' Only ConcurrencyException is caught and shown as an error; any other exception
                ' from Process escapes to the caller, and in both cases UpdateViewFrom is skipped.
                Try
                    _OrderService.Process(Order)
                    UpdateViewFrom(Order)
                    _view.InfoMessage("This order has been processed.")
                Catch ex As ConcurrencyException
                    _view.ErrorMessage(ex.Message)
                End Try
            Else
                _view.ErrorMessage("This order cannot be processed.")
            End If
        Else
            _view.ErrorMessage(String.Format("Order Id {0} does not exist", _view.OrderId))
        End If
    End Sub

    ''' <summary>
    ''' Sends empty text to both message methods at the start of each action, before any new message
    ''' is written.
    ''' </summary>
    Private Sub clearInfoAndErrorMessages()
        _view.ErrorMessage(String.Empty)
        _view.InfoMessage(String.Empty)
    End Sub

End Class
