' Holds the single NHibernate session factory for the assembly, which is built lazily on first
' request. It hands out either new sessions or the one bound to the current context.
Imports System
Imports NHibernate
Imports NHibernate.Cfg
Imports log4net.Config

Public Class SessionFactory

#Region " Private variables & methods "

    Private Shared _SessionFactory As ISessionFactory
    Private Shared ReadOnly _Lock As New Object

    ''' <summary>
    ''' Loads the mappings from this assembly, sets up log4net and reads the NHibernate
    ''' configuration before building the factory.
    ''' </summary>
    Private Shared Sub Init()
        Dim lConfig As New Configuration
        lConfig.AddAssembly("LorlaVel.OrderProcessing.NhibernateRepository")
        XmlConfigurator.Configure()
        lConfig.Configure()
        _SessionFactory = lConfig.BuildSessionFactory
    End Sub

#End Region

    Public Shared Function GetSessionFactory() As ISessionFactory
        ' Built on first use, then shared by every caller; the lock lets only one caller build it.
        SyncLock _Lock
            If _SessionFactory Is Nothing Then
                Init()
            End If
        End SyncLock
        Return _SessionFactory
    End Function

    Public Shared Function GetNewSession() As ISession
        Return (SessionFactory.GetSessionFactory.OpenSession())
    End Function

    ''' <summary>
    ''' Needs a session to be bound already, as NHibernateHttpModule does for each request.
    ''' </summary>
    Public Shared Function GetCurrentSession() As ISession
        Return (SessionFactory.GetSessionFactory.GetCurrentSession())
    End Function
End Class
