Public Class clsFAList

    Private mcolFAs As New Collection

    ''' <summary>
    ''' Index is a 1-based position. Returns Nothing when the position has no entry.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsFA
        Get
            On Error GoTo Oops

            Item = mcolFAs.Item(Index)

            Exit Property
Oops:
            Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oFA As clsFA)
        mcolFAs.Add(oFA)
    End Sub

    Public Function Count() As Integer
        Count = mcolFAs.Count
    End Function

    Public Sub Delete(ByVal Index As Integer)
        ' Later entries move up one place, so the list is one shorter.
        mcolFAs.Remove(Index)
    End Sub

End Class
