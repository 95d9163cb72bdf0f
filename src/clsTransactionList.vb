Public Class clsTransactionList

    Private mcolTransactions As New Collection

    ''' <summary>
    ''' Index is a 1-based position, in the order the transactions were added.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsTransaction
        Get
            On Error GoTo Oops

            Item = mcolTransactions.Item(Index)

            Exit Property
Oops:
            Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oTransaction As clsTransaction)
        mcolTransactions.Add(oTransaction)
    End Sub

    Public Function Count() As Integer
        Count = mcolTransactions.Count
    End Function

End Class
