''' <summary>
''' A quick-start league (its user the head coach of team 5) taken from its first day through a
''' whole season into the next season's draft as the user takes it: the side menu's Advance, the page a stage
''' opens and its button, and the day schedule's Sim on the days that are played. On the way it
''' keeps what the tests check: the All-Star break's games and awards, the draft, the standings and
''' the web site when the regular season ends, the playoffs' end, and the players before and after
''' the season's end.
''' </summary>
Public Class SeasonRun

    ''' <summary>The buttons a user presses on a stage's page, in turn.</summary>
    Private Shared ReadOnly StagePages As New Dictionary(Of String, String()) From {
        {"html/collegedraft.html", {"StartDraft", "CPUFinish", "EndDraft"}}, {"html/setupschedule.html", {"Default"}},
        {"html/summerinvites.html", {"Advance"}}, {"html/trainingcamp.html", {"RunCamp"}},
        {"html/setuprookies.html", {"Default"}}, {"html/lottery.html", {"EndLottery"}},
        {"html/coachhireoffseason.html", {"EndDay"}}, {"html/workouts.html", {"EndWorkouts"}}, {"html/freeagentsoffseason.html", {"EndDay"}},
        {"html/dlgdraft.html", {"EndDraft"}}}

    Public ReadOnly FirstSeason As Integer, NextSeason As Integer
    ''' <summary>Day 245: the games of days 243 and 244 whose home is a squad (day, home, visitor, home and visiting score), and the season's award names.</summary>
    Public ReadOnly AllStar As New List(Of Integer()), Awards As New List(Of String)
    ''' <summary>After the next season's draft, for each Draft row: its team (after the trades recorded of the player), the player's team, and whether that roster holds him.</summary>
    Public ReadOnly Drafted As New List(Of Tuple(Of Integer, Integer, Boolean))
    ''' <summary>Day 297, for each league team: wins, losses, and the games it won and lost in the schedule of days 120 to 296.</summary>
    Public ReadOnly Standings As New List(Of Integer())
    ''' <summary>The web site published on day 297, by file name, and the league's games played by then: box-score page, home and visiting city, home and visiting score.</summary>
    Public ReadOnly Site As Dictionary(Of String, String), Played As New List(Of String())
    ''' <summary>Each league team's titles on day 120 and day 353, and its wins in the games from day 340 on (the final).</summary>
    Public ReadOnly Titles As New List(Of Integer())
    ''' <summary>Day 363 and the next season's day 1, by PlayerID: team, age and contract years left.</summary>
    Public ReadOnly Before As New Dictionary(Of Integer, Integer()), After As New Dictionary(Of Integer, Integer())

    Public Sub New()
        TestLeague.RemoveSave("SEASON")
        Dim webui As WebUI = TestLeague.QuickStartLeague("SEASON")
        FirstSeason = League.SeasonID
        RunTo(webui, 120)
        Dim iTitles() As Integer = Enumerable.Range(1, League.NumTeams).Select(Function(t) TeamList.Item(t).TeamChampionships).ToArray()
        RunTo(webui, 245)
        For d As Integer = 243 To 244
            For g As Integer = 1 To ScheduleList(d).Count
                With ScheduleList(d).Item(g)
                    If .Home > 500 Then AllStar.Add({d, .Home, .Visitor, .HomeScore, .VisitorScore})
                End With
            Next
        Next
        Awards.AddRange(g_gameDB.loadDataListSQL("SELECT Season, AwardName FROM Awards").Where(Function(r) CInt(r("Season")) = League.SeasonID).Select(Function(r) CStr(r("AwardName"))))
        RunTo(webui, 297)
        For t As Integer = 1 To League.NumTeams
            Dim iWon As Integer = 0, iLost As Integer = 0
            For d As Integer = 120 To 296
                For g As Integer = 1 To ScheduleList(d).Count
                    With ScheduleList(d).Item(g)
                        If .Home = t Or .Visitor = t Then
                            If (.Home = t) = (.HomeScore > .VisitorScore) Then iWon += 1 Else iLost += 1
                        End If
                    End With
                Next
            Next
            Standings.Add({TeamList.Item(t).Wins, TeamList.Item(t).Losses, iWon, iLost})
        Next
        For d As Integer = 120 To 296
            For g As Integer = 1 To ScheduleList(d).Count
                With ScheduleList(d).Item(g)
                    If .Home <= League.NumTeams Then Played.Add({"Game" & .GameNo & ".html", TeamList.Item(.Home).GetCityName, TeamList.Item(.Visitor).GetCityName, CStr(.HomeScore), CStr(.VisitorScore)})
                End With
            Next
        Next
        ' the commissioner publishes the site with the box scores of the season's games
        Call New commishoffice().loadHTML(webui, TestLeague.Fields("b1", True, "b2", False, "b3", False, "b4", True, "b5", False))
        Site = Directory.GetFiles(Path.Combine(TestLeague.Saves, "SEASON", "Website"), "*.html").ToDictionary(Function(f) Path.GetFileName(f), Function(f) File.ReadAllText(f))
        RunTo(webui, 353)
        For t As Integer = 1 To League.NumTeams
            Dim iFinal As Integer = 0
            For d As Integer = 340 To 352
                For g As Integer = 1 To ScheduleList(d).Count
                    With ScheduleList(d).Item(g)
                        If (.Home = t And .HomeScore > .VisitorScore) Or (.Visitor = t And .VisitorScore > .HomeScore) Then iFinal += 1
                    End With
                Next
            Next
            Titles.Add({iTitles(t - 1), TeamList.Item(t).TeamChampionships, iFinal})
        Next
        RunTo(webui, 363)
        Snapshot(Before)
        RunTo(webui, 1)
        Snapshot(After)
        NextSeason = League.SeasonID
        ' the rookie class made on day 119 is drafted on the new season's day 9; the draft's End moves to day 11
        RunTo(webui, 11)
        ' computer teams may trade a drafted player between the draft's picks: each trade is recorded
        ' for its two teams in turn, and the player goes from the one that held him to the other
        Dim oTrades As List(Of clsTransaction) = Enumerable.Range(1, TransactionList.Count).Select(Function(i) TransactionList.Item(i)).Where(Function(t) t.Season = League.SeasonID AndAlso t.GetAction.Contains(" trade <a playerID=")).ToList()
        For Each row In g_gameDB.loadDataListSQL("SELECT PlayerID, TeamID FROM Draft WHERE SeasonID = " & League.SeasonID)
            Dim p As clsPlayer = Enumerable.Range(1, PlayerList.Count).Select(Function(i) PlayerList.Item(i)).First(Function(x) x.GetUniqueID = CStr(row("PlayerID")))
            Dim iTeam As Integer = CInt(row("TeamID"))
            For k As Integer = 0 To oTrades.Count - 2 Step 2
                If oTrades(k).GetAction.Contains("playerID=" & p.PlayerID & " ") Then iTeam = If(iTeam = oTrades(k).TeamID, oTrades(k + 1).TeamID, oTrades(k).TeamID)
            Next
            Drafted.Add(Tuple.Create(iTeam, p.TeamID, Enumerable.Range(1, 20).Any(Function(k) TeamList.Item(p.TeamID).GetCurrentPlayers(k) = p.PlayerID)))
        Next
    End Sub

    Private Shared Sub Snapshot(ByVal d As Dictionary(Of Integer, Integer()))
        For i As Integer = 1 To PlayerList.Count
            With PlayerList.Item(i)
                d(.PlayerID) = { .TeamID, .Age, .ContractYearsLeft}
            End With
        Next
    End Sub

    ''' <summary>
    ''' Advances or sims until the date is iDay, keeping the stage pages shown in oPages; a day that
    ''' does not move on three times fails with what the host printed.
    ''' </summary>
    Friend Shared Sub RunTo(ByVal webui As WebUI, ByVal iDay As Integer, Optional ByVal oPages As HashSet(Of String) = Nothing)
        Dim iStuck As Integer, sOut As String = ""
        Do Until League.GameDate = iDay
            Dim d As Integer = League.GameDate
            If GetPlaySim() Then
                sOut = webui.Execute("go dayschedule.html") & webui.Execute("set iDays " & If(iDay > d, iDay - d, 400)) & webui.Execute("press SimDays")
            Else
                Dim oNext As Dictionary(Of String, Object) = New sidemenu().loadAdvance(webui, Nothing)
                If Not CBool(oNext("action")) Then
                    If oPages IsNot Nothing Then oPages.Add(CStr(oNext("nextpage")))
                    sOut = webui.Execute("go " & CStr(oNext("nextpage")))
                    If StagePages.ContainsKey(CStr(oNext("nextpage"))) Then
                        For Each sButton As String In StagePages(CStr(oNext("nextpage")))
                            sOut &= webui.Execute("press " & sButton)
                        Next
                    End If
                ElseIf CBool(oNext("reload")) Then
                    ' the page reloads, and its user menu reads the new day's stage
                    sOut = webui.Execute("go dashboard.html")
                End If
            End If
            If League.GameDate = d Then iStuck += 1 Else iStuck = 0
            If iStuck = 3 Then Throw New Exception("day " & d & " does not move on: " & sOut)
        Loop
    End Sub

End Class

<Collection("League")>
Public Class SeasonTests
    Implements IClassFixture(Of SeasonRun)

    Private ReadOnly Run As SeasonRun

    Public Sub New(ByVal oRun As SeasonRun)
        Run = oRun
    End Sub

    <Fact>
    Public Sub TheAllStarBreakPlaysTheRookieAndAllStarGamesAndNamesTheirMVPs()
        Assert.Equal({"243: 503-504", "244: 501-502"}, Run.AllStar.Select(Function(g) g(0) & ": " & g(1) & "-" & g(2)).ToArray())
        Assert.All(Run.AllStar, Sub(g) Assert.True(g(3) > 0 And g(4) > 0))
        Assert.Single(Run.Awards, "All-Star Game MVP")
        Assert.Single(Run.Awards, "Rookie/Sophmore Game MVP")
    End Sub

    <Fact>
    Public Sub TheDraftPutsEachPickOnTheDraftingTeam()
        Assert.Equal(2 * League.NumTeams, Run.Drafted.Count)
        Assert.All(Run.Drafted, Sub(p)
                                    Assert.Equal(p.Item1, p.Item2)
                                    Assert.True(p.Item3)
                                End Sub)
    End Sub

    <Fact>
    Public Sub RegularSeasonStandingsAgreeWithTheGamesAndThePlayoffsCrownOneChampion()
        Assert.All(Run.Standings, Sub(s)
                                      Assert.Equal(82, s(0) + s(1))
                                      Assert.Equal({s(2), s(3)}, {s(0), s(1)})
                                  End Sub)
        ' the final's winner (four wins from day 340 on) is the one team with a new title
        Dim oChampions = Run.Titles.Where(Function(t) t(1) = t(0) + 1).ToList()
        Assert.Single(oChampions)
        Assert.Equal(4, oChampions(0)(2))
        Assert.All(Run.Titles.Except(oChampions), Sub(t) Assert.Equal(t(0), t(1)))
    End Sub

    <Fact>
    Public Sub ThePublishedSiteHoldsABoxScoreForEachGamePlayedAndNoDeadLink()
        Assert.Equal(League.NumTeams * 41, Run.Played.Count)
        Assert.All(Run.Played, Sub(g)
                                   Dim sText As String = Regex.Replace(Run.Site(g(0)), "<[^>]*>", " ")
                                   Assert.All(g.Skip(1), Sub(s) Assert.Contains(s, sText))
                               End Sub)
        Assert.All(Run.Site, Sub(p)
                                 For Each m As Match In Regex.Matches(p.Value, "href\s*=\s*['""]?([^'""\s>]+)")
                                     If Not m.Groups(1).Value.StartsWith("http") And Not m.Groups(1).Value.StartsWith("#") Then Assert.True(Run.Site.ContainsKey(m.Groups(1).Value), p.Key & " links to " & m.Groups(1).Value)
                                 Next
                             End Sub)
    End Sub

    <Fact>
    Public Sub TheSeasonsEndStartsTheNextSeason()
        Assert.Equal(Run.FirstSeason + 1, Run.NextSeason)
        ' players who stay with their league team are a year older with a contract year less
        Dim oStayed = Run.Before.Where(Function(b) b.Value(0) >= 1 And b.Value(0) <= League.NumTeams And b.Value(2) >= 2 AndAlso Run.After(b.Key)(0) = b.Value(0)).ToList()
        Assert.True(oStayed.Count > 200, oStayed.Count.ToString())
        Assert.All(oStayed, Sub(b) Assert.Equal({b.Value(1) + 1, b.Value(2) - 1}, {Run.After(b.Key)(1), Run.After(b.Key)(2)}))
    End Sub

End Class

<Collection("League")>
Public Class GMOffseasonTests

    ''' <summary>
    ''' A GM takes the coach hiring, workouts and free agency stages himself, and the development
    ''' league's draft as he manages his affiliate's lineup: each page's button runs the day as the
    ''' calendar runs it for the computer teams (a page that did not would hold the date), so his league
    ''' passes the development draft (day 108), its free agents signed in free agency.
    ''' </summary>
    <Fact>
    Public Sub TheGMsStagePagesRunTheOffseasonDays()
        Dim oPages As New HashSet(Of String)
        TestLeague.RemoveSave("GMOFF")
        Dim webui As WebUI = TestLeague.QuickStartLeague("GMOFF", True)
        Try
            webui.Execute("go depth.html") : webui.Execute("set manage true") : webui.Execute("press MngAffiliate")
            SeasonRun.RunTo(webui, 27, oPages)
            Dim iSigned As Integer = Enumerable.Range(1, League.NumTeams).Sum(Function(t) TeamList.Item(t).NumPlayers)
            SeasonRun.RunTo(webui, 103, oPages)
            ' the new league's free agents were on the market and the teams with room signed them
            Assert.True(Enumerable.Range(1, League.NumTeams).Sum(Function(t) TeamList.Item(t).NumPlayers) > iSigned)
            SeasonRun.RunTo(webui, 119, oPages)
            Assert.Subset(oPages, New HashSet(Of String) From {"html/coachhireoffseason.html", "html/workouts.html", "html/freeagentsoffseason.html", "html/dlgdraft.html"})
        Finally
            TestLeague.RemoveSave("GMOFF")
        End Try
    End Sub

End Class
