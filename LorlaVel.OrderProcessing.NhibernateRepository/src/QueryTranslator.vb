' Copies a Query's criteria onto the given ICriteria as NHibernate restrictions, which are joined
' by AND.
Imports LorlaVel.OrderProcessing.Infrastructure
Imports NHibernate
Imports NHibernate.Criterion

Public Class QueryTranslator

    Public Shared Function GetCriteriaFrom(ByVal Criteria As ICriteria, ByVal Query As Query) As ICriteria
        For Each lCriteria As Infrastructure.Criteria In Query.Criteria
            ' Operators without a case here add no restriction.
            Select Case lCriteria.CriteriaOperator
                Case Infrastructure.CriteriaOperator.BeginsWith
                    ' BeginsWith becomes a LIKE with a trailing wildcard: Value "Sm" gives the
                    ' pattern "Sm%".
                    Criteria.Add(Restrictions.Like(lCriteria.PropertyName, String.Format("{0}%", lCriteria.Value)))
                Case Infrastructure.CriteriaOperator.Equals
                    Criteria.Add(Restrictions.Eq(lCriteria.PropertyName, lCriteria.Value))
            End Select
        Next
        Return Criteria
    End Function
End Class
