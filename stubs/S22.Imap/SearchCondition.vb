' Stand-in for S22.Imap's SearchCondition: the conditions QUAVATRA uses, as MailKit queries.
Imports MailKit.Search

Public Class SearchCondition

    Friend ReadOnly Query As SearchQuery

    Private Sub New(ByVal query As SearchQuery)
        Me.Query = query
    End Sub

    Public Shared Function All() As SearchCondition
        Return New SearchCondition(SearchQuery.All)
    End Function

    ''' <summary>Messages that contain value in their header or body.</summary>
    Public Shared Function Text(ByVal value As String) As SearchCondition
        Return New SearchCondition(SearchQuery.MessageContains(value))
    End Function

    ''' <summary>Messages whose Date header is on or after date.</summary>
    Public Shared Function SentSince(ByVal [date] As DateTime) As SearchCondition
        Return New SearchCondition(SearchQuery.SentSince([date]))
    End Function

    Public Function [And](ByVal ParamArray other() As SearchCondition) As SearchCondition
        Dim query As SearchQuery = Me.Query
        For Each condition As SearchCondition In other
            query = query.And(condition.Query)
        Next
        Return New SearchCondition(query)
    End Function

End Class
