''' <summary>
''' A game simulated through CSimEngine as dayschedule's RunSim drives it, on TestLeague's league
''' (the quick start cannot build one yet): team 2 at team 1 on day 150.
''' </summary>
<Collection("League")>
Public Class EngineTests

    ''' <summary>dayschedule.RunSim.vb's steps for a game of day 27 to 296 between teams up to 64.</summary>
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

    ''' <summary>
    ''' A game between two sides at the fastest pace and one between two at the slowest each have
    ''' the sport's possessions a side: attempts + 0.44 x free throws + turnovers - offensive
    ''' rebounds, the two sides' mean per 48 minutes.
    ''' </summary>
    <Fact>
    Public Sub AGameAtTheFastestOrTheSlowestPaceHasTheSportsPossessions()
        For Each iPace As Integer In {10, 1}
            TestLeague.MakeLeague("ENGPACE")
            TestLeague.AddRosters()
            For c As Integer = 1 To 4
                NonPlayerList.Item(c).OffPace = iPace
            Next
            Dim oGame As clsSchedule = SimulateTheDaysGame()
            Dim iOT As Integer = Enumerable.Range(17, 4).Count(Function(i) oGame.GetHomeInc(i) > 0)
            Dim dPoss As Double = Enumerable.Range(1, 2).Select(Function(t) TeamStatsList.Item(t)).Sum(Function(s) s.TeamFGA + 0.44 * s.TeamFTA + s.TeamTurnovers - s.TeamOffRebounds) / 2
            Assert.InRange(dPoss * 48 / (48 + 5 * iOT), 90, 110)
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

    ''' <summary>
    ''' The user's game of the quick-start league's opening day (day 120, reached as InfoLeague
    ''' reaches it; the day's other games are simulated first in the same way) played live as a user
    ''' plays it: the day schedule's sim stops at it, Play 2D with his side under his control, the
    ''' starting lineups, then the game page's controls, fast forward to the end and leave. The
    ''' result is kept: schedule, records, stats and the box score page.
    ''' </summary>
    <Fact>
    Public Sub AGamePlayedLiveFromTheDayScheduleIsKept()
        Dim sName As String = "LV" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim webui As WebUI = QuickStartLeague(sName)
        Dim Act = Function(s As String) As String
                      Dim sOut As String = webui.Execute(s)
                      Assert.False(Regex.IsMatch(sOut, "^(error|note:|no function|no button|unknown action|cannot open)", RegexOptions.Multiline), s & vbLf & sOut)
                      Return sOut
                  End Function
        Try
            Dim iUser As Integer = UserLoaded
            ExamineStaffBudget()
            Act("go setupschedule.html") : Act("press Default")
            UserLoaded = 0 : League.GameDate = 106
            AdvanceClick(webui) : AdvanceClick(webui)
            UserLoaded = iUser : League.GameDate = 119
            AdvanceDate(1)
            Dim iTeam As Integer = NonPlayerList.Item(iUser).TeamID
            Dim lDay = Enumerable.Range(1, ScheduleList(120).Count).Select(Function(i) ScheduleList(120).Item(i)).ToList()
            Dim oGame As clsSchedule = lDay.Single(Function(g) g.Home = iTeam Or g.Visitor = iTeam)
            For Each g As clsSchedule In lDay.Where(Function(x) x IsNot oGame)
                g_iProgress = 0 : GamePlayedID = g.GameNo
                Call New CSimEngine With {.HomeID = g.Home, .VisitorID = g.Visitor, .GameType = GameTypes.PostSeason}.Initialize()
            Next
            Dim iSide As Integer = If(oGame.Home = iTeam, 0, 1), sSide As String = If(iSide = 0, "h", "v")

            Act("go dayschedule.html") : Act("set iLG 1") : Act("set iDate 120") : Act("press DisplayDay")
            Assert.Contains("vbPrepGame(", Act("press SimDays"))
            Act(If(iSide = 0, "set iHctrl 1", "set iActrl 1"))
            Assert.Contains("=== page startinglineups.html", Act("press Play2D"))
            Assert.Contains("=== page gamescreen.html", Act("press TipOff"))
            Act("set stratdisplayteam " & iSide) : Act("set iSpeed 11") : Act("press ChangeSpeed")
            Act("call loadUpdateOptions {""b1"":false,""b2"":true,""b3"":false,""b4"":false}")
            Assert.Contains("vbUpdatePlay('Y')", Act("press Play"))
            ' at the dead ball: a bench player in for the point guard, then another offence
            Act("press UpdateCoaching") : Act("set pos 1") : Act("set iPlayer " & TeamList.Item(iTeam).GetDepthChart(6))
            Assert.Contains("""makesub"":true", Act("press MakeSub").Replace(" ", ""))
            For Each k As String In {"OffStrat", "Pace", "Crash", "3s", "2for1", "LastShot"}
                Act("set " & sSide & k & " 2")
            Next
            Act("press UpdateFromStrategyOffPage")
            Assert.Contains(If(iSide = 0, "vbUpdateOffStrat('2', '2', '2', '2', '2', '2',", "'2', '2', '2', '2', '2', '2')"), Act("press UpdateToStrategyOffPage"))
            ' a time-out once his side has the ball, and a play called in it
            Dim bBall As Boolean = False
            For i As Integer = 1 To 60
                Dim m = Regex.Matches(Act("press Play"), "vbUpdateTimeout\('(.)', '(.)'\)")
                bBall = m.Count > 0 AndAlso m(m.Count - 1).Groups(iSide + 1).Value = "Y"
                If bBall Then Exit For
            Next
            Assert.True(bBall)
            Dim TimeOuts = Function() CInt(Regex.Match(Act("show #" & If(iSide = 0, "home", "away") & "timeouts"), "TO : (\d+)").Groups(1).Value)
            Dim iTimeOuts As Integer = TimeOuts()
            Act("call loadCallTimeOut {""iTeam"":" & iSide & "}")
            Act("press Play")
            Assert.Equal(iTimeOuts - 1, TimeOuts())
            Assert.Contains("""timeout"":true", Act("press UpdateTimeout").Replace(" ", ""))
            Act("set playcall 1") : Act("set p1 0") : Act("set p2 0") : Act("press CallPlay")
            ' play on, pause while it runs, then fast forward to the final horn and leave
            Act("call loadUpdateOptions {""b1"":true,""b2"":false,""b3"":false,""b4"":false}")
            Dim tPlay = Task.Run(Function() Act("press Play"))
            Thread.Sleep(1000)
            Act("call pauseGame")
            Assert.True(tPlay.Wait(60000))
            Assert.DoesNotContain("vbShowHalfPost('P')", tPlay.Result)
            Dim bOver As Boolean = False
            For i As Integer = 1 To 50
                bOver = Act("call loadPlay {""bFF"":true}").Contains("vbShowHalfPost('P')")
                If bOver Then Exit For
            Next
            Assert.True(bOver)
            Assert.Contains(CStr(oGame.HomeScore), Act("show #homescore"))
            Assert.Contains(CStr(oGame.VisitorScore), Act("show #awayscore"))
            Assert.Contains("=== page dayschedule.html", Act("press KillGame"))

            Assert.True(oGame.HomeScore > 0 And oGame.VisitorScore > 0 And oGame.HomeScore <> oGame.VisitorScore)
            Dim bWon As Boolean = If(iSide = 0, oGame.HomeScore > oGame.VisitorScore, oGame.VisitorScore > oGame.HomeScore)
            Assert.Equal(If(bWon, 1, 0), TeamList.Item(iTeam).Wins)
            Assert.Equal(If(bWon, 0, 1), TeamList.Item(iTeam).Losses)
            g_SelectedBox = CStr(oGame.GameNo)
            Act("go boxscore.html")
            For Each t As Integer In {oGame.Visitor, oGame.Home}
                Dim iScore As Integer = If(t = oGame.Home, oGame.HomeScore, oGame.VisitorScore)
                Dim lStats = Enumerable.Range(1, PlayerList.Count).Select(Function(i) PlayerList.Item(i)).Where(Function(p) p.TeamID = t) _
                    .Select(Function(p) p.clsGameStatsList.Item(CStr(oGame.GameNo))).Where(Function(s) s IsNot Nothing).ToList()
                Assert.Equal(iScore, lStats.Sum(Function(s) s.Points))
                Assert.Equal(iScore, TeamStatsList.Item(t).TeamPoints)
                Assert.All(lStats.Where(Function(s) s.Minutes > 0), Sub(s) Assert.Equal(1, CurrentStatsList.Item(s.PlayerID).G))
                ' the box score page: the players' points, starters and bench, add up to the score
                Dim sGrid As String = Act("show #" & If(t = oGame.Home, "home", "away") & "sboxgrid") & Act("show #" & If(t = oGame.Home, "home", "away") & "bboxgrid")
                Assert.Equal(iScore, Regex.Matches(sGrid, "^\| \d+ \|.*\| (\d+) \| [+-]?\d+$", RegexOptions.Multiline).Cast(Of Match)().Sum(Function(m) CInt(m.Groups(1).Value)))
            Next
            League.TeamLoaded = iTeam
            Dim iOwn As Integer = If(iSide = 0, oGame.HomeScore, oGame.VisitorScore), iOpp As Integer = If(iSide = 0, oGame.VisitorScore, oGame.HomeScore)
            Assert.Contains("<a boxscoreID = " & oGame.GameNo & " class='boxscore-link'>" & If(bWon, "W ", "L ") & iOwn & "-" & iOpp, CStr(New teamschedule().loadShowSchedule(webui, Nothing)))
        Finally
            RemoveSave(sName)
        End Try
    End Sub

    ''' <summary>
    ''' Day 242 of TestLeague's league, the All-Star break (no games), with the four dunkers and eight
    ''' shooters CAllStarSetup flags at the end of day 241: the day's sim runs the contests, and the
    ''' day schedule shows both with their Results, which name each contest's champion.
    ''' </summary>
    <Fact>
    Public Sub TheAllStarContestsShowOnTheirDayWithTheirResults()
        TestLeague.MakeLeague("ENGASW")
        TestLeague.AddRosters()
        Dim webui As WebUI = OpenShippedData()
        For id As Integer = 1 To 12
            PlayerList.Item(id).DunkContestant = id <= 4
            PlayerList.Item(id + 12).ThreeContestant = id <= 8
        Next
        League.GameDate = 242
        ' the development clubs' GM and coach, whom the day's end asks whether they are human
        NonPlayerList.Add(New clsNonPlayer With {.NonPlayerID = 5, .IsHuman = True})
        For t As Integer = 33 To 64
            TeamList.Item(t).GMID = 5 : TeamList.Item(t).SetCoachID(5, 1)
        Next
        webui.Execute("go dayschedule.html") : webui.Execute("press SimDays")
        Assert.Equal(243, League.GameDate)
        webui.Execute("set iDate 242") : webui.Execute("press DisplayDay")
        Dim sDay As String = webui.Execute("show #gamegrid1") & webui.Execute("show #gamegrid2")
        Assert.Matches("(?s)Slam Dunk Contest.*Results.*3-Point Contest.*Results", sDay)
        Dim Champ = Function(iFirst As Integer, iScore As Func(Of clsPlayer, Integer)) PlayerList.Item(Enumerable.Range(iFirst, If(iFirst = 1, 4, 8)).OrderByDescending(Function(id) iScore(PlayerList.Item(id))).First()).GetLastName
        Assert.Contains(Champ(1, Function(p) p.DunkScore2), webui.Execute("press ShowDunk") & webui.Execute("show #DunkChamp"))
        Assert.Contains(Champ(13, Function(p) p.ThreeScore2), webui.Execute("press ShowThree") & webui.Execute("show #3ptChamp"))
    End Sub

    ''' <summary>
    ''' The quick start's league with ten rookies and ten sophomores on its teams, two a position,
    ''' and two more of each outside them: the All-Star setup takes those two for each squad's
    ''' slots 11 and 12.
    ''' </summary>
    <Fact>
    Public Sub TheAllStarSetupFillsTheRookieAndSophomoreBenchesFromOutsideTheLeague()
        Dim sName As String = "AS" & Guid.NewGuid().ToString("N").Substring(0, 8)
        QuickStartLeague(sName)
        Try
            Dim lPlayers As List(Of clsPlayer) = Enumerable.Range(1, PlayerList.Count).Select(Function(i) PlayerList.Item(i)).Where(Function(p) p.TimeInjured = 0).ToList()
            Dim lOutside As New List(Of clsPlayer)
            ' a season's numbers for the squads, the 3-point contest and the coaches' teams
            For i As Integer = 1 To PlayerList.Count
                PlayerList.Item(i).SetExperience(3, 1)
                With CurrentStatsList.Item(i)
                    .PPG = 1 + i Mod 13 : .FG3PM = 1 : .FG3PPct = 30 + i Mod 13
                End With
            Next
            For t As Integer = 1 To 44
                TeamList.Item(t).Wins = t
            Next
            For iExp As Integer = 0 To 1
                For iPos As Integer = 1 To 5
                    For Each p As clsPlayer In lPlayers.Where(Function(x) x.GetExperience(1) = 3 And x.Position = iPos And x.TeamID >= 1 And x.TeamID <= League.NumTeams).Take(2).ToList()
                        p.SetExperience(iExp, 1)
                    Next
                Next
                For Each p As clsPlayer In lPlayers.Where(Function(x) x.GetExperience(1) = 3 And (x.TeamID = 0 Or x.TeamID > League.NumTeams)).Take(2).ToList()
                    p.SetExperience(iExp, 1)
                    lOutside.Add(p)
                Next
            Next
            Assert.Equal(4, lOutside.Count)
            Call New CAllStarSetup().Initialize()
            Assert.All(lOutside.Take(2), Sub(p) Assert.True(p.RookieReserve))
            Assert.All(lOutside.Skip(2), Sub(p) Assert.True(p.SophReserve))
        Finally
            RemoveSave(sName)
        End Try
    End Sub

End Class
