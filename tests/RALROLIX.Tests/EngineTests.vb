''' <summary>
''' A game simulated through CSimEngine as dayschedule's RunSim drives it, on TestLeague's league
''' (the quick start cannot build one yet): team 2 at team 1 on day 150.
''' </summary>
<Collection("League")>
Public Class EngineTests

    ''' <summary>dayschedule.3.vb's steps for a game of day 27 to 296 between teams up to 64.</summary>
    Private Shared Function SimulateTheDaysGame() As clsSchedule
        Dim oGame As clsSchedule = ScheduleList.Item(League.GameDate).Item(1)
        g_iProgress = 0
        Dim SimGame As New CSimEngine
        GamePlayedID = oGame.GameNo
        SimGame.HomeID = oGame.Home
        SimGame.VisitorID = oGame.Visitor
        SimGame.GameType = GameTypes.PostSeason
        SimGame.Initialize()
        Assert.NotEqual(0, g_iProgress)
        Return oGame
    End Function

    ''' <summary>The game's line of each of the team's players.</summary>
    Private Shared Function BoxScore(ByVal iTeam As Integer) As List(Of clsGameStat)
        Return Enumerable.Range(1, PlayerList.Count).Select(Function(i) PlayerList.Item(i)).Where(Function(p) p.TeamID = iTeam) _
            .Select(Function(p) p.clsGameStatsList.Item(p.clsGameStatsList.Count)).ToList()
    End Function

    <Fact>
    Public Sub SimulatedGameHasAWinnerAndItsNumbersAddUp()
        TestLeague.MakeLeague("ENGSIM")
        TestLeague.AddRosters()
        Dim oGame As clsSchedule = SimulateTheDaysGame()

        Assert.NotEqual(oGame.HomeScore, oGame.VisitorScore)
        Dim iWinner As Integer = If(oGame.HomeScore > oGame.VisitorScore, 1, 2)
        Assert.Equal(1, TeamList.Item(iWinner).Wins)
        Assert.Equal(1, TeamList.Item(3 - iWinner).Losses)

        ' overtime periods are the filled slots 17 to 20 of the running score
        Dim iOT As Integer = Enumerable.Range(17, 4).Count(Function(i) oGame.GetHomeInc(i) > 0)
        For t As Integer = 1 To 2
            Dim iScore As Integer = If(t = 1, oGame.HomeScore, oGame.VisitorScore)
            Assert.Equal(iScore, BoxScore(t).Sum(Function(s) s.Points))
            ' the quarter fields hold the running score; the box score page shows their differences
            Dim iRunning() As Integer = If(t = 1, {0, oGame.HomeQ1, oGame.HomeQ2, oGame.HomeQ3, oGame.HomeQ4, oGame.HomeQOT},
                                                  {0, oGame.VisitorQ1, oGame.VisitorQ2, oGame.VisitorQ3, oGame.VisitorQ4, oGame.VisitorQOT})
            Dim iPeriods As Integer = If(iOT = 0, 4, 5)
            Dim iQuarters = Enumerable.Range(1, iPeriods).Select(Function(q) iRunning(q) - iRunning(q - 1)).ToList()
            Assert.All(iQuarters, Sub(q) Assert.True(q >= 0, String.Join(",", iRunning)))
            Assert.Equal(iScore, iQuarters.Sum())

            ' the team's five on the floor, lineup by lineup, cover the whole game to the second
            Dim oStat As clsTeamStat = TeamStatsList.Item(t)
            Dim lSeconds As Long = Enumerable.Range(1, 500).Where(Function(k) oStat.GetLineupCombo(1, k) > 0).Sum(Function(k) oStat.GetLineupStat(2, k))
            Assert.Equal(4 * 720 + 300 * iOT, lSeconds)
            ' each player's minutes are his seconds rounded (less than half a minute off, or up to
            ' one for a stint under a minute), so the box score's total is 240 give or take that
            Dim iPlayed As Integer = BoxScore(t).Where(Function(s) s.Minutes > 0).Count()
            Assert.InRange(BoxScore(t).Sum(Function(s) s.Minutes), 240 + 25 * iOT - iPlayed \ 2, 240 + 25 * iOT + iPlayed)
        Next
    End Sub

    <Fact>
    Public Sub AnInjuredStarterIsTakenOffTheFloorAndNeverComesBack()
        TestLeague.MakeLeague("ENGINJ")
        TestLeague.AddRosters()
        ' team 1's first starter, placed on the floor by Initialize, carries an injury that keeps
        ' a player out (code 3); the substitution matrix calls for him in most stretches
        PlayerList.Item(1).InjuryID = 1
        SimulateTheDaysGame()
        Assert.Equal(0, BoxScore(1).Single(Function(s) s.PlayerID = 1).Minutes)
    End Sub

End Class
