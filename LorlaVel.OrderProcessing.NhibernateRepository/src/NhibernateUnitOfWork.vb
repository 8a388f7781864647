' Collects saves and deletes in the current contextual session and flushes them when Commit runs a
' transaction. A version conflict is rolled back and turned into a ConcurrencyException.
Imports LorlaVel.OrderProcessing.Infrastructure
Imports NHibernate

Public Class NhibernateUnitOfWork
    Implements LorlaVel.OrderProcessing.Infrastructure.IUnitOfWork

    ''' <summary>
    ''' Taken once at construction, so the unit of work must be created while a session is bound to
    ''' the current context, for example during a request.
    ''' </summary>
    Private _Session As ISession

    Public Sub New()
        _Session = SessionFactory.GetCurrentSession()
    End Sub

    Public Sub Save(ByVal Entity As Infrastructure.IAggregateRoot) Implements IUnitOfWork.Save
        _Session.SaveOrUpdate(Entity)
    End Sub

    Public Sub Commit() Implements IUnitOfWork.Commit
        Using lTransaction As ITransaction = _Session.BeginTransaction()
            Try
                lTransaction.Commit()
            Catch ex As StaleObjectStateException
                lTransaction.Rollback()
                Throw New ConcurrencyException("Please reload the screen as changes have been made to an entity since first viewing.", ex)
            Catch
                lTransaction.Rollback()
                Throw
            End Try

        End Using
    End Sub

    Public Sub Delete(ByVal Entity As Infrastructure.IAggregateRoot) Implements Infrastructure.IUnitOfWork.Delete
        _Session.Delete(Entity)
    End Sub
End Class
