Public Class clsPlayerList

    Private mcolPlayers As New Collection

    ''' <summary>
    ''' Returns the player whose PlayerID is Index. A number and its CStr form find the same
    ''' player, since every player is keyed by CStr(PlayerID). Nothing when no player has it.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsPlayer
        Get
            On Error GoTo Oops

            Item = mcolPlayers.Item(CStr(Index))

            Exit Property
Oops:
            Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oPlayer As clsPlayer)
        ' New players are appended with PlayerID = Count + 1, so the position equals the PlayerID.
        mcolPlayers.Add(oPlayer, CStr(oPlayer.PlayerID))
    End Sub

    Public Function Count() As Integer
        Count = mcolPlayers.Count
    End Function

End Class
