Partial Public Class CPlayoffScheduleMaker

    ''' <summary>
    ''' Two teams tied on wins at ranks k and k+1 of conference list iConf (1 or 2) swap when the
    ''' lower one is ahead on head-to-head wins, then conference wins (total wins in leagues 3 to 11,
    ''' which rank by division wins), then division wins.
    ''' </summary>
    Private Sub BreakTie(ByVal iConf As Integer, ByVal k As Integer, ByVal iLeague As Integer)
        Dim iTeam1 As Integer, iTeam2 As Integer

        If iConf = 1 Then
            iTeam1 = Conf1Teams(k)
            iTeam2 = Conf1Teams(k + 1)
        Else
            iTeam1 = Conf2Teams(k)
            iTeam2 = Conf2Teams(k + 1)
        End If
        If iTeam1 = 0 Or iTeam2 = 0 Then Exit Sub

        If TieValue(iTeam2, iTeam1, iLeague) > TieValue(iTeam1, iTeam2, iLeague) Then
            If iConf = 1 Then
                Conf1Teams(k) = iTeam2
                Conf1Teams(k + 1) = iTeam1
            Else
                Conf2Teams(k) = iTeam2
                Conf2Teams(k + 1) = iTeam1
            End If
        End If
    End Sub

    Private Function TieValue(ByVal iTeam As Integer, ByVal iOpp As Integer, ByVal iLeague As Integer) As Long
        With TeamList.Item(iTeam)
            Return CLng(.GetvsTeamW(iOpp)) * 1000000 + CLng(If(iLeague >= 3, .Wins, .ConfWins)) * 1000 + .DivWins
        End With
    End Function

End Class
