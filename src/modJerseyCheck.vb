Module modJerseyCheck
    ''' <summary>
    ''' True when no player on the team's roster wears the number, so it is free to give out.
    ''' </summary>
    Public Function JerseyCheck(ByVal iTeam As Integer, ByVal iJersey As Integer) As Boolean
        Dim i As Integer
        Dim iPID As Integer
        For i = 1 To TeamList.Item(iTeam).NumPlayers
            iPID = TeamList.Item(iTeam).GetCurrentPlayers(i)
            If iPID > 0 Then
                If PlayerList.Item(iPID).JerseyNum = iJersey Then Return False
            End If
        Next i
        Return True
    End Function
End Module
