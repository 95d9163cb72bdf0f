''' <summary>
''' A player's game log (clsPlayer.clsGameStatsList), one clsGameStat per game in the order played.
''' </summary>
Public Class clsGameStatsList

    Private mcolGameStats As New Collection

    ''' <summary>
    ''' An Integer Index is a 1-based position, and a String Index is a GameID key.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsGameStat
        Get
            On Error GoTo Oops

            Item = mcolGameStats.Item(Index)

            Exit Property
Oops:
            Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oGameStat As clsGameStat)
        ' Keyed by GameID. A game logged a second time is appended without a key, so the GameID
        ' lookup keeps finding the first row.
        Dim sKey As String = oGameStat.GetGameID & ""
        If mcolGameStats.Contains(sKey) Then
            mcolGameStats.Add(oGameStat)
        Else
            mcolGameStats.Add(oGameStat, sKey)
        End If
    End Sub

    Public Function Count() As Integer
        Count = mcolGameStats.Count
    End Function

End Class
