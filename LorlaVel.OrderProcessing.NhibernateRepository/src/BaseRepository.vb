' Generic NHibernate data access for the aggregate repositories: reads use the session bound to
' the current context, and writes either commit in their own transaction or go to an injected unit
' of work. Until Inject is called, each Save or Remove commits at once. Filtered reads hand their
' Query to QueryTranslator to build the criteria.
Imports NHibernate
Imports LorlaVel.OrderProcessing.Infrastructure

Public MustInherit Class BaseRepository(Of T As IAggregateRoot)
    Implements IRepository(Of T)

    ''' <summary>
    ''' Stays Nothing unless Inject is called, and whether it is set decides if Save and Remove
    ''' commit immediately or defer to the unit of work.
    ''' </summary>
    Private _UnitOfWork As IUnitOfWork

    Public Sub Inject(ByVal UnitOfWork As IUnitOfWork) Implements IRepository(Of T).Inject
        _UnitOfWork = UnitOfWork
    End Sub

    Public Function FindAll() As System.Collections.Generic.IList(Of T) Implements IRepository(Of T).FindAll
        Dim lCriteria As ICriteria = SessionFactory.GetCurrentSession().CreateCriteria(GetType(T))
        Return lCriteria.List(Of T)

    End Function

    Public Function FindBy(ByVal Query As Query) As System.Collections.Generic.IList(Of T) Implements IRepository(Of T).FindBy
        Dim lCriteria As ICriteria = SessionFactory.GetCurrentSession.CreateCriteria(GetType(T))
        lCriteria = QueryTranslator.GetCriteriaFrom(lCriteria, Query)
        Return lCriteria.List(Of T)

    End Function

    ''' <summary>
    ''' Looks up by primary key; NHibernate's Get returns Nothing when no row has that Id.
    ''' </summary>
    Public Function FindBy(ByVal Id As System.Guid) As T Implements IRepository(Of T).FindById
        Return SessionFactory.GetCurrentSession.Get(Of T)(Id)

    End Function

    Public Sub Remove(ByVal Entity As T) Implements IRepository(Of T).Remove
        If _UnitOfWork Is Nothing Then
            Using lTransaction As ITransaction = SessionFactory.GetCurrentSession.BeginTransaction
                SessionFactory.GetCurrentSession.Delete(Entity)

                Try
                    lTransaction.Commit()
                Catch ex As Exception
                    lTransaction.Rollback()
                    Throw
                End Try
            End Using
        Else
            _UnitOfWork.Delete(Entity)
        End If
    End Sub

    ''' <summary>
    ''' Without a unit of work, a version conflict on commit becomes a ConcurrencyException naming
    ''' the entity, and any other failure rolls back and rethrows the original exception.
    ''' </summary>
    Public Sub Save(ByVal Entity As T) Implements IRepository(Of T).Save
        If _UnitOfWork Is Nothing Then
            Using lTransaction As ITransaction = SessionFactory.GetCurrentSession.BeginTransaction
                SessionFactory.GetCurrentSession.SaveOrUpdate(Entity)
                Try
                    lTransaction.Commit()
                Catch ex As StaleObjectStateException
                    Throw New ConcurrencyException(String.Format("Please reload the {0} as changes have been made to it since you have loaded it.", Entity.ToString), ex)
                Catch ex As Exception
                    lTransaction.Rollback()
                    Throw
                End Try
            End Using
        Else
            _UnitOfWork.Save(Entity)
        End If
    End Sub
End Class
