Imports NHibernate.Context
Imports LorlaVel.OrderProcessing.NhibernateRepository

''' <summary>
''' Runs one presenter action named on the command line, with the program's own services.
''' </summary>
Public Module Program

    ''' <summary>
    ''' Printed for no arguments or an unknown command, both of which return 1.
    ''' </summary>
    Private Const Usage As String = "commands: products | add-product NAME PRICE STOCK | edit-product ID NAME PRICE STOCK | " &
        "remove-product ID | show-order ID | cancel-order ID | ship-order ID"

    ''' <summary>
    ''' Returns 0 once a known command has run, and 1 for usage errors. Arguments are read by
    ''' position, as Usage shows.
    ''' </summary>
    Public Function Main(ByVal args As String()) As Integer
        If args.Length = 0 Then
            Console.WriteLine(Usage)
            Return 1
        End If
        ' Wires the services and binds one session before any presenter runs, as DatabaseFixture
        ' does for each test.
        UI.MVCWeb.BootStrapper.ConfigureStructureMap()
        CurrentSessionContext.Bind(SessionFactory.GetNewSession)
        ' Finally unbinds and disposes the session on every exit, including the Return 1 in Case
        ' Else and any exception.
        Try
            Select Case args(0)
                Case "products"
                    Dim lPresenter As New ProductListPresenter(New ConsoleView(Guid.Empty))
                    lPresenter.Display()
                Case "add-product"
                    ' CDec and CInt parse by the current culture, so PRICE must use its decimal
                    ' separator.
                    Dim lPresenter As New ProductPresenter(New ConsoleView(Guid.Empty, args(1), CDec(args(2)), CInt(args(3))))
                    lPresenter.Display()
                    lPresenter.SaveProduct()
                Case "edit-product"
                    ' The Id must parse as a Guid. New Guid throws otherwise, before any presenter
                    ' runs.
                    Dim lView As New ConsoleView(New Guid(args(1)), args(2), CDec(args(3)), CInt(args(4)))
                    Dim lPresenter As New ProductPresenter(lView)
                    lPresenter.Display()
                    ' Display reports an unknown Id through ErrorMessage, and HasError then stops
                    ' the save.
                    If Not lView.HasError Then lPresenter.SaveProduct()
                Case "remove-product"
                    Dim lPresenter As New ProductListPresenter(New ConsoleView(Guid.Empty))
                    lPresenter.RemoveProductBy(New Guid(args(1)))
                Case "show-order"
                    Dim lPresenter As New OrderPresenter(New ConsoleView(New Guid(args(1))))
                    lPresenter.Display()
                Case "cancel-order"
                    Dim lPresenter As New OrderPresenter(New ConsoleView(New Guid(args(1))))
                    lPresenter.cancel()
                Case "ship-order"
                    Dim lPresenter As New OrderPresenter(New ConsoleView(New Guid(args(1))))
                    lPresenter.Process()
                Case Else
                    Console.WriteLine(Usage)
                    Return 1
            End Select
        Finally
            CurrentSessionContext.Unbind(SessionFactory.GetSessionFactory).Dispose()
        End Try
        Return 0
    End Function

End Module
