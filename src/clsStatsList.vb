Public Class clsStatsList

    Private mcolStats As New Collection

    ''' <summary>
    ''' An Integer Index is a 1-based position, and a String Index is a PlayerID key. Lines are added
    ''' in PlayerList order, so both find the line of the player with that PlayerID.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsStat
        Get
            On Error GoTo Oops

            Item = mcolStats.Item(Index)

            Exit Property
Oops:
            Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oStat As clsStat)
        mcolStats.Add(oStat, CStr(oStat.PlayerID))
    End Sub

    Public Function Count() As Integer
        Count = mcolStats.Count
    End Function

End Class
