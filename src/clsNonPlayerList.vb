Public Class clsNonPlayerList

    Private mcolNonPlayers As New Collection

    ''' <summary>
    ''' An Integer Index is a 1-based position, and a String Index is a NonPlayerID key. Records are
    ''' appended with NonPlayerID = Count + 1, so the position equals the NonPlayerID.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsNonPlayer
        Get
            On Error GoTo Oops

            Item = mcolNonPlayers.Item(Index)

            Exit Property
Oops:
            Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oNonPlayer As clsNonPlayer)
        mcolNonPlayers.Add(oNonPlayer, CStr(oNonPlayer.NonPlayerID))
    End Sub

    Public Function Count() As Integer
        Count = mcolNonPlayers.Count
    End Function

End Class
