Public Class clsScheduleList

    Private mcolGames As New Collection

    ''' <summary>
    ''' Index is a 1-based position among the day's games, in the order they were added.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsSchedule
        Get
            On Error GoTo Oops

            Item = mcolGames.Item(Index)

            Exit Property
Oops:
            Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oGame As clsSchedule)
        mcolGames.Add(oGame)
    End Sub

    Public Function Count() As Integer
        Count = mcolGames.Count
    End Function

    Public Sub Delete(ByVal Index As Integer)
        ' Later entries move up one place, so the list is one shorter.
        mcolGames.Remove(Index)
    End Sub

End Class
