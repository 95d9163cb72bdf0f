Public Class clsTeamStatsList

    Private mcolTeamStats As New Collection

    ''' <summary>
    ''' An Integer Index is a 1-based position, and a String Index is a TeamID key. Entries are
    ''' added in TeamList order.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsTeamStat
        Get
            On Error GoTo Oops

            Item = mcolTeamStats.Item(Index)

            Exit Property
Oops:
            Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oTeamStat As clsTeamStat)
        ' Keyed by TeamID, so adding a second entry with the same TeamID raises an error.
        mcolTeamStats.Add(oTeamStat, CStr(oTeamStat.TeamID))
    End Sub

    Public Function Count() As Integer
        Count = mcolTeamStats.Count
    End Function

End Class
