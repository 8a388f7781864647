' Gives each web request its own NHibernate session. BeginRequest opens one and binds it to the
' current session context, so SessionFactory.GetCurrentSession works for the repositories during
' the request. EndRequest then unbinds, closes and disposes it.
Imports System
Imports System.Web
Imports NHibernate
Imports NHibernate.Context

Public Class NHibernateHttpModule
    Implements IHttpModule


#Region " IHttpModule Members "

    Public Sub Dispose() Implements System.Web.IHttpModule.Dispose

    End Sub

    Public Sub Init(ByVal context As System.Web.HttpApplication) Implements System.Web.IHttpModule.Init
        AddHandler context.EndRequest, AddressOf Application_EndRequest
        AddHandler context.BeginRequest, AddressOf Application_BeginRequest
    End Sub

    Public Sub Application_BeginRequest( _
                ByVal sender As Object, _
                ByVal e As EventArgs)

        ' open the session 
        CurrentSessionContext.Bind(SessionFactory.GetNewSession)

    End Sub

    Public Sub Application_EndRequest( _
                ByVal sender As Object, _
                ByVal e As EventArgs)

        ' commit transaction is based on transaction objects.
        Dim s As ISession = (CurrentSessionContext.Unbind(SessionFactory.GetSessionFactory))
        ' Unbind hands back the session that BeginRequest bound, so the session opened for this
        ' request is the one closed here.
        s.Close()
        s.Dispose()

    End Sub

#End Region

End Class
