''' <summary>
''' A quick-start league (Pat Doe, head coach of team 5) taken through the calendar's steps to the
''' season (training staff levels of the workouts, the default schedule, training camp and the
''' development-league assignments as the commissioner advances them, the season's opening day)
''' and three days of games simulated as dayschedule's RunSim simulates them, with game logs on.
''' </summary>
Public Class InfoLeague
    Implements IDisposable

    ''' <summary>
    ''' A random suffix of eight hex characters gives each fixture its own save name, so it cannot
    ''' clash with a save left from an earlier run; Dispose removes the save under this name.
    ''' </summary>
    Public ReadOnly Name As String = "IP" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Public ReadOnly WebUI As WebUI
    Public ReadOnly User As Integer

    ''' <summary>
    ''' The order of steps matters. The league is made and its user kept first, then the default
    ''' schedule is pressed, then come the calendar steps. The loop over days 120 to 122 reads games
    ''' from ScheduleList, which only holds them once the schedule exists.
    ''' </summary>
    Public Sub New()
        WebUI = QuickStartLeague(Name)
        ' User keeps the coach QuickStartLeague left logged in, so he can be put back after the
        ' two advance clicks run with UserLoaded cleared; the tests read L.User, not UserLoaded.
        User = UserLoaded
        ExamineStaffBudget()
        WebUI.Execute("go setupschedule.html")
        WebUI.Execute("press Default")
        UserLoaded = 0
        League.GameDate = 106
        AdvanceClick(WebUI)
        AdvanceClick(WebUI)
        UserLoaded = User
        ' Setting the date to 119 means the single AdvanceDate(1) lands on day 120, the first day
        ' the loop below simulates.
        League.GameDate = 119
        AdvanceDate(1)
        ' Game logs are turned on before any game is simulated, because
        ' TheBoxScoreTotalsEqualTheGamesScore reads the log file written for a game of day 120.
        Call New options().loadUpdateGameLogs(WebUI, Fields("bVal", True))
        For d As Integer = 120 To 122
            ' ScheduleList(d) is indexed from 1, hence Range(1, Count). The day's games are copied
            ' with ToList before the loop, so simulating one cannot change the sequence being
            ' walked.
            For Each oGame As clsSchedule In Enumerable.Range(1, ScheduleList(d).Count).Select(Function(i) ScheduleList(d).Item(i)).ToList()
                ' The progress counter is reset to zero and GamePlayedID taken from the schedule
                ' entry for each game, before the engine for that game is initialized.
                g_iProgress = 0
                GamePlayedID = oGame.GameNo
                Dim SimGame As New CSimEngine With {.HomeID = oGame.Home, .VisitorID = oGame.Visitor, .GameType = GameTypes.PostSeason}
                SimGame.Initialize()
            Next
            ' Each simulated day is followed by one AdvanceDate, and
            ' TheScheduleShowsThePlayedResults counts the still-unplayed games from day 123 on.
            AdvanceDate(1)
        Next
    End Sub

    ''' <summary>
    ''' As an xUnit class fixture this runs once, after every test of InfoPagesTests, and deletes
    ''' the save made by the constructor.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveSave(Name)
    End Sub

End Class

''' <summary>
''' The information pages, scouting and the player card on the league of InfoLeague, driven
''' through the page host as a user would, and through the handlers' own functions where a page
''' takes what a function returns.
''' </summary>
<Collection("League")>
Public Class InfoPagesTests
    Implements IClassFixture(Of InfoLeague)

    ''' <summary>
    ''' Every test shares this one league, so a test that changes players, teams, the date or the
    ''' logged-in user puts them back in a Finally block.
    ''' </summary>
    Private ReadOnly L As InfoLeague
    Private ReadOnly webui As WebUI

    ''' <summary>
    ''' g_webUI is set again for each test instance because ExhibitionTests, in the same League
    ''' collection, assigns its own new WebUI to it.
    ''' </summary>
    Public Sub New(ByVal oLeague As InfoLeague)
        L = oLeague
        webui = oLeague.WebUI
        g_webUI = webui
    End Sub

    ''' <summary>Runs the host actions in turn and returns what they printed; none may fail or write an element the page lacks.</summary>
    Private Function Act(ParamArray lines() As String) As String
        ' The output of every action is joined, so a caller can search the result of a whole
        ' sequence with one Contains.
        Dim sb As New Text.StringBuilder
        For Each sLine As String In lines
            Dim s As String = webui.Execute(sLine)
            ' With Multiline, ^ matches at each line start, so an error line anywhere in the
            ' output fails the test, and the action and its output become the message.
            Assert.False(Regex.IsMatch(s, "^(error|note:|no function|no button|unknown action|cannot open)", RegexOptions.Multiline), sLine & vbLf & s)
            sb.Append(s)
        Next
        Return sb.ToString()
    End Function

    ''' <summary>The IDs of the links of a kind (player, boxscore) on the page and the open card, in page order.</summary>
    Private Function LinkIDs(ByVal sKind As String) As List(Of Integer)
        ' Output lines look like "link [n] kind id ..."; group 1 takes the id, not the bracketed
        ' index.
        Return Regex.Matches(webui.Execute("links"), "^link \[\d+\] " & sKind & " (\d+) ", RegexOptions.Multiline).Cast(Of Match)().Select(Function(m) CInt(m.Groups(1).Value)).ToList()
    End Function

    Private Function FollowLink(ByVal sKind As String, ByVal iID As Integer) As String
        ' Here the bracketed index is taken, since "link n" follows a link by that index. The
        ' space after iID keeps id 12 from matching a link to 123.
        Dim m As Match = Regex.Match(webui.Execute("links"), "^link \[(\d+)\] " & sKind & " " & iID & " ", RegexOptions.Multiline)
        Assert.True(m.Success, sKind & " link " & iID)
        Return Act("link " & m.Groups(1).Value)
    End Function

    Private Function PlayerIDs(ByVal sHTML As String) As List(Of Integer)
        ' The \s* lets both "playerID=5" and "playerID = 5" count.
        Return Regex.Matches(sHTML, "playerID\s*=\s*(\d+)").Cast(Of Match)().Select(Function(m) CInt(m.Groups(1).Value)).ToList()
    End Function

    Private Function Players() As IEnumerable(Of clsPlayer)
        ' PlayerList is indexed from 1, so Range(1, Count) visits every player.
        Return Enumerable.Range(1, PlayerList.Count).Select(Function(i) PlayerList.Item(i))
    End Function

    Private Function Played(ByVal iTeam As Integer) As List(Of clsSchedule)
        ' These are the three days InfoLeague simulated; a game counts when the team is either
        ' home or visitor.
        Return Enumerable.Range(120, 3).SelectMany(Function(d) Enumerable.Range(1, ScheduleList(d).Count).Select(Function(i) ScheduleList(d).Item(i))) _
            .Where(Function(g) g.Home = iTeam Or g.Visitor = iTeam).ToList()
    End Function

    ''' <summary>
    ''' Logs in through dates.html as a user would, then checks the switch took; the scouting test
    ''' uses it to become user 0 and to return to L.User.
    ''' </summary>
    Private Sub Login(ByVal iUser As Integer)
        webui.Execute("go dates.html")
        webui.Execute("set i1 " & iUser)
        webui.Execute("press Login")
        Assert.Equal(iUser, UserLoaded)
    End Sub

    <Fact>
    Public Sub EveryInformationPageOpensOnTheLeague()
        ' Each page's heading line names the page and the handler that served it, e.g. "=== page
        ' leaders.html (handler leaders)".
        For Each sPage As String In {"teamschedule", "search", "leaders", "transactions", "milestones", "magazinefantasy", "magazinepreview", "dates", "scoutdraft"}
            Assert.Contains("=== page " & sPage & ".html (handler " & sPage & ")", Act("go " & sPage & ".html"))
        Next
        Assert.Contains("#topheading: KEY DATES", Act("go dates.html"))
    End Sub

    <Fact>
    Public Sub TheScheduleShowsThePlayedResults()
        ' The team is found through the user's coach record, so the test follows whichever team
        ' QuickStartLeague gave him.
        Dim iTeam As Integer = NonPlayerList.Item(L.User).TeamID
        ' TeamLoaded is set before opening the page, so the banner shows this team's record.
        League.TeamLoaded = iTeam
        Dim oTeam As clsTeam = TeamList.Item(iTeam)
        Assert.Contains(oTeam.Wins & "-" & oTeam.Losses, Act("go teamschedule.html", "show #teambanner"))

        ' The handler is called directly with no fields because it returns the table HTML that the
        ' page inserts.
        Dim sHTML As String = CStr(New teamschedule().loadShowSchedule(webui, Nothing))
        Dim lGames As List(Of clsSchedule) = Played(iTeam)
        Assert.NotEmpty(lGames)
        For Each g As clsSchedule In lGames
            Dim iOwn As Integer = If(g.Home = iTeam, g.HomeScore, g.VisitorScore)
            Dim iOpp As Integer = If(g.Home = iTeam, g.VisitorScore, g.HomeScore)
            ' With an own score of 101 against 97, the expected text is the box-score link
            ' followed by "W 101-97".
            Assert.Contains("<a boxscoreID = " & g.GameNo & " class='boxscore-link'>" & If(iOwn > iOpp, "W ", "L ") & iOwn & "-" & iOpp, sHTML)
        Next
        ' Each played game carries one box-score link, so the count of links equals wins plus
        ' losses.
        Assert.Equal(oTeam.Wins + oTeam.Losses, Regex.Matches(sHTML, "class='boxscore-link'").Count)
        ' the record after the last game played, and the games still to come without a result
        Assert.Contains("<td>" & oTeam.Wins & "-" & oTeam.Losses & "</td>", sHTML)
        ' Range(123, 365 - 122) covers days 123 through 365, which is 243 days; each of the team's
        ' games in that span must show " - " as its result.
        Dim iLeft As Integer = Enumerable.Range(123, 365 - 122).Sum(Function(d) Enumerable.Range(1, ScheduleList(d).Count).Count(Function(i) ScheduleList(d).Item(i).Home = iTeam Or ScheduleList(d).Item(i).Visitor = iTeam))
        Assert.Equal(iLeft, Regex.Matches(sHTML, "<td data-label='Result'> - </td>").Count)
    End Sub

    <Fact>
    Public Sub SearchFindsThePlayersThatMatchAndNoneThatDont()
        Act("go search.html")
        Dim oSearch As New search
        ' League 1 with only pos1 checked must return exactly the players with TeamID up to 32 and
        ' Position 1, compared as sorted ID lists.
        Dim sHTML As String = CStr(oSearch.loadSearch(webui, Fields("league", 1, "pos1", True, "pos2", False, "pos3", False, "pos4", False, "pos5", False)))
        Dim lExpected = Players().Where(Function(p) p.TeamID <= 32 And p.Position = 1).Select(Function(p) p.PlayerID).OrderBy(Function(i) i).ToList()
        Assert.NotEmpty(lExpected)
        Assert.Equal(lExpected, PlayerIDs(sHTML).OrderBy(Function(i) i).ToList())

        ' League 0 with pos4 and pos5 checked matches players with TeamID 0 or below and Position
        ' 4 or 5.
        sHTML = CStr(oSearch.loadSearch(webui, Fields("league", 0, "pos1", False, "pos2", False, "pos3", False, "pos4", True, "pos5", True)))
        lExpected = Players().Where(Function(p) p.TeamID <= 0 And p.Position >= 4).Select(Function(p) p.PlayerID).OrderBy(Function(i) i).ToList()
        Assert.NotEmpty(lExpected)
        Assert.Equal(lExpected, PlayerIDs(sHTML).OrderBy(Function(i) i).ToList())
        ' The lazy .*?</tr> keeps the search inside that player's own row.
        Assert.All(PlayerIDs(sHTML), Sub(id) Assert.Contains("Free Agent", Regex.Match(sHTML, "playerID=" & id & " .*?</tr>").Value))

        ' With no position checked, nothing is returned.
        Assert.Empty(PlayerIDs(CStr(oSearch.loadSearch(webui, Fields("league", 2, "pos1", False, "pos2", False, "pos3", False, "pos4", False, "pos5", False)))))
    End Sub

    <Fact>
    Public Sub ALeadersTotalEqualsHisStats()
        ' Only active players of teams 1 to 32 with at least one game count. The next assertion
        ' expects a row only for those with more than zero points.
        Dim lLeague1 = Players().Where(Function(p) p.TeamID >= 1 And p.TeamID <= 32 And Not p.Inactive And CurrentStatsList.Item(p.PlayerID).G > 0).ToList()
        Dim sHTML As String = CStr(New leaders().loadLeaders(webui, Fields("league", 1, "pagetype", 1, "categorychosen", 2, "stattype", 1, "statchoice", 0, "posfilter", 0, "pyrfilter", 0)))
        ' Each match captures the player's ID and the whole number in the cell right after his
        ' link.
        Dim lRows = Regex.Matches(sHTML, "playerID = (\d+) class ='player-link'>.*?</a></td><td>(\d+)</td>").Cast(Of Match)().ToList()
        Assert.Equal(lLeague1.Where(Function(p) CurrentStatsList.Item(p.PlayerID).Points > 0).Count(), lRows.Count)
        ' The first row must hold the league's highest points total.
        Assert.Equal(lLeague1.Max(Function(p) CurrentStatsList.Item(p.PlayerID).Points), CInt(lRows(0).Groups(2).Value))
        For Each m As Match In lRows.Take(10)
            Dim oPlayer As clsPlayer = PlayerList.Item(CInt(m.Groups(1).Value))
            Dim lGames = Enumerable.Range(1, oPlayer.clsGameStatsList.Count).Select(Function(k) oPlayer.clsGameStatsList.Item(k)).ToList()
            Assert.Equal(CurrentStatsList.Item(oPlayer.PlayerID).Points, CInt(m.Groups(2).Value))
            ' The sum of his per-game lines must equal the season total shown, tying the game
            ' stats to the season stats.
            Assert.Equal(lGames.Sum(Function(s) s.Points), CInt(m.Groups(2).Value))
        Next
        Dim lValues = lRows.Select(Function(m) CInt(m.Groups(2).Value)).ToList()
        ' Rows must be in non-increasing order; the list equals its own descending sort, so ties
        ' pass.
        Assert.Equal(lValues.OrderByDescending(Function(v) v).ToList(), lValues)

        ' the points-per-game card of the page
        Dim oBest As clsPlayer = lLeague1.OrderByDescending(Function(p) CurrentStatsList.Item(p.PlayerID).PPG).First()
        Act("go leaders.html", "set league 1", "set pagetype 1", "press LeagueChange")
        ' "0.0" rounds to one decimal, e.g. 250 points in 12 games shows as 20.8.
        Assert.Contains(Format(CurrentStatsList.Item(oBest.PlayerID).Points / CurrentStatsList.Item(oBest.PlayerID).G, "0.0") & " POINTS PER GAME", Act("show #statppg"))
        Assert.Contains(oBest.GetLastName, Act("show #leaderppg"))
    End Sub

    <Fact>
    Public Sub TransactionsListTheLogByKind()
        ' The expected log holds league teams' entries dated up to today or on day 364 and later.
        Dim lLog = Enumerable.Range(1, TransactionList.Count).Select(Function(i) TransactionList.Item(i)) _
            .Where(Function(t) t.TeamID >= 1 And t.TeamID <= League.NumTeams And (t.GameDate <= League.GameDate Or t.GameDate >= 364)).ToList()
        Act("go transactions.html")
        Dim oPage As New transactions
        ' Rows counts the table rows for one filter. Filter 0 must list the whole log, 1 the
        ' trades, 3 the assignments and recalls, and 2 no " assign " rows.
        Dim Rows = Function(iType As Integer) Regex.Matches(CStr(oPage.loadTransactions(webui, Fields("league", 1, "filtertype", iType))), "<tr><td><image.*?</td></tr>").Cast(Of Match)().Select(Function(m) m.Value).ToList()

        Assert.NotEmpty(lLog)
        Assert.Equal(lLog.Count, Rows(0).Count)
        Dim lMoves = Rows(3)
        Assert.Equal(lLog.Where(Function(t) t.GetAction.Contains("assign") Or t.GetAction.Contains("recall")).Count(), lMoves.Count)
        Assert.All(Rows(2), Sub(s) Assert.DoesNotContain(" assign ", s))
        Assert.Equal(lLog.Where(Function(t) t.GetAction.Contains("trade")).Count(), Rows(1).Count)
    End Sub

    <Fact>
    Public Sub MilestonesListThePlayersNearAMark()
        ' Players 1 and 2 are borrowed, and their career points are saved and put back in Finally
        ' so later tests see the real values.
        Dim oNear As clsPlayer = PlayerList.Item(1), oFar As clsPlayer = PlayerList.Item(2)
        Dim lNear As Long = oNear.CareerPoints, lFar As Long = oFar.CareerPoints
        Act("go milestones.html")
        Try
            ' 9800 is 200 short of 10,000, hence "200 to go"; 9400 is 600 short, and that player
            ' must not be listed.
            oNear.CareerPoints = 9800
            oFar.CareerPoints = 9400
            Dim sHTML As String = CStr(New milestones().loadShowPoints(webui, Nothing))
            Assert.Contains("10,000 Points", sHTML)
            Assert.Contains("playerID = " & oNear.PlayerID & " ", sHTML)
            Assert.Contains("200 to go", sHTML)
            Assert.DoesNotContain("playerID = " & oFar.PlayerID & " ", sHTML)
        Finally
            oNear.CareerPoints = lNear
            oFar.CareerPoints = lFar
        End Try
        ' This runs after the points are restored; no player in this league is close enough to a
        ' blocks mark to be listed.
        Assert.Contains("NONE IN RANGE", CStr(New milestones().loadShowBlocks(webui, Nothing)))
    End Sub

    <Fact>
    Public Sub TheFantasyGuideShowsItsRanks()
        ' Guide reads the FantasyGuide table straight from the game database in rank order;
        ' position 6 holds the 50 entries that ShowTop50 lists.
        Dim Guide = Function(iPos As Integer) g_gameDB.loadDataListSQL("SELECT PlayerID FROM FantasyGuide WHERE Position = " & iPos & " ORDER BY Rank").Select(Function(r) CInt(r("PlayerID"))).ToList()
        Act("go magazinefantasy.html", "press ShowTop50")
        Assert.Equal(50, Guide(6).Count)
        Assert.Equal(Guide(6), LinkIDs("player"))
        ' The stored strengths contain HTML tags, which are stripped before searching the
        ' displayed text.
        Dim sStrengths As String = CStr(g_gameDB.loadDataListSQL("SELECT Strengths FROM Players WHERE RookieID = " & Guide(6)(0))(0)("Strengths"))
        Assert.Contains(Regex.Replace(sStrengths, "<.*?>", ""), Act("show #magdisplayarea"))

        Act("set iPos 5", "press ShowTopPos")
        ' The position-5 list has 15 entries, and every one of them must be a position-5 player.
        Assert.Equal(15, Guide(5).Count)
        Assert.Equal(Guide(5), LinkIDs("player"))
        Assert.All(Guide(5), Sub(id) Assert.Equal(5, PlayerList.Item(id).Position))
    End Sub

    <Fact>
    Public Sub ThePreviewBrowsesTheConferenceByRank()
        Dim TeamAt = Function(iConf As Integer, iRank As Integer) TeamList.Item(CInt(g_gameDB.loadDataListSQL("SELECT TeamID FROM SeasonPrev WHERE ConfID = " & iConf & " AND ConfRank = " & iRank)(0)("TeamID")))
        Dim TeamName = Function(t As clsTeam) UCase(t.GetCityName & " " & t.GetTeamName)
        ' iConf1, the number of teams in conference 1, is also its last rank.
        Dim iConf1 As Integer = Enumerable.Range(1, League.NumTeams).Count(Function(t) TeamList.Item(t).ConferenceID = 1)

        Assert.Contains(TeamName(TeamAt(1, 1)), Act("go magazinepreview.html", "show #leftcol"))
        Assert.Contains(TeamName(TeamAt(1, 2)), Act("press NextTeam", "show #leftcol"))
        ' From rank 2, one LastTeam goes to rank 1 and the second wraps around to the last rank,
        ' iConf1.
        Assert.Contains(TeamName(TeamAt(1, iConf1)), Act("press LastTeam", "press LastTeam", "show #leftcol"))
        ' a rank past the conference's size is ignored
        Assert.Contains(TeamName(TeamAt(1, iConf1)), Act("set iTeam " & iConf1 + 1, "press ShowMagTeam", "show #leftcol"))
        Assert.Contains(TeamName(TeamAt(1, 3)), Act("set iTeam 3", "press ShowMagTeam", "show #leftcol"))
        Assert.Contains(TeamName(TeamAt(2, 1)), Act("press SwitchConf", "show #leftcol"))
    End Sub

    <Fact>
    Public Sub TheBoxScoreTotalsEqualTheGamesScore()
        ' Day 120 of league 1 is displayed, and its first game is the one checked.
        Act("go dayschedule.html", "set iLG 1", "set iDate 120", "press DisplayDay")
        Dim oGame As clsSchedule = ScheduleList(120).Item(1)
        Assert.Contains(oGame.GameNo, LinkIDs("boxscore"))
        FollowLink("boxscore", oGame.GameNo)
        ' Following the link records the game number, as a string, in g_SelectedBox.
        Assert.Equal(CStr(oGame.GameNo), g_SelectedBox)

        ' Each grid line is pipe-delimited, and the number taken is the one just before the last,
        ' possibly signed, column. A side's two grids are summed to get its points.
        Dim Points = Function(sGrid As String) Regex.Matches(Act("show #" & sGrid), "^\|.*\| (\d+) \| [+-]?\d+\s*$", RegexOptions.Multiline).Cast(Of Match)().Sum(Function(m) CInt(m.Groups(1).Value))
        Assert.Equal(oGame.VisitorScore, Points("awaysboxgrid") + Points("awaybboxgrid"))
        Assert.Equal(oGame.HomeScore, Points("homesboxgrid") + Points("homebboxgrid"))

        ' the chart's running score ends at the final score
        Dim sChart As String = Act("call returnCharts {}")
        ' The lazy [^\]]*? followed by (\d+)\] captures the last number in the xaway array, which
        ' is where the running score ends.
        Assert.Equal(oGame.VisitorScore, CInt(Regex.Match(sChart, """xaway"":\[[^\]]*?(\d+)\]").Groups(1).Value))
        Assert.Equal(oGame.HomeScore, CInt(Regex.Match(sChart, """xhome"":\[[^\]]*?(\d+)\]").Groups(1).Value))
        Assert.Contains("""team1"":""" & TeamList.Item(oGame.Visitor).GetTeamAbbrev & """", sChart)

        ' the game log the engine wrote is offered
        Assert.Contains("View Game Log", Act("show #boxscorebanner"))
        ' The log file is named from the converted date and the visitor's then the home team's
        ' abbreviation, in the save's gamelogs folder.
        Dim sLog As String = Path.Combine(Saves, L.Name, "gamelogs", ConvertLogDate(120) & "_" & TeamList.Item(oGame.Visitor).GetTeamAbbrev & "_" & TeamList.Item(oGame.Home).GetTeamAbbrev & ".html")
        Assert.Contains("<body>", File.ReadAllText(sLog))
    End Sub

    <Fact>
    Public Sub ThePlayerCardOpensFromAPlayerLink()
        Act("go dayschedule.html", "set iLG 1", "set iDate 120", "press DisplayDay")
        Dim oGame As clsSchedule = ScheduleList(120).Item(1)
        FollowLink("boxscore", oGame.GameNo)
        ' The home side's high scorer is certain to appear with a player link in the box score.
        Dim oPlayer As clsPlayer = PlayerList.Item(oGame.HomeHighPointsPlayer)
        Assert.Contains("script: vbDisplayPlayerCard()", FollowLink("player", oPlayer.PlayerID))
        Assert.Equal(oPlayer.PlayerID, g_SelectedPID)
        Assert.Contains(UCase(oPlayer.GetLastName), Act("show #playercardheader"))

        Dim sItems As String = Act("call ShowPlayerCardItems")
        Assert.Contains("""cardorder"":""N""", sItems)
        ' In RatingMode 1 the card shows the scoring rating times ten, so a rating of 7 appears as
        ' 70.
        Assert.Contains("""scr"":" & oPlayer.GetScoring(3) * If(League.RatingMode = 1, 10, 1) & ",", sItems)
        Dim sLogs As String = Act("call ShowPCGameLogs")
        Assert.Contains("<a boxscoreID = " & oGame.GameNo & " class='boxscore-link'>", sLogs)
        ' The high-point total is the one stored for the game, so his game-log row must show it.
        Assert.Contains("<td>" & oGame.HomeHighPoints & "</td>", sLogs)
        Assert.Contains("Head Coach", Act("call ShowPCScouting"))
        Act("close")
    End Sub

    <Fact>
    Public Sub ThePlayerCardStepsThroughThePagesOrder()
        Act("go magazinefantasy.html", "press ShowTop50")
        ' The card opened from this list gets card order "Y" and steps through the 50 IDs in page
        ' order.
        Dim lOrder As List(Of Integer) = LinkIDs("player")
        FollowLink("player", lOrder(0))
        Assert.Contains("""cardorder"":""Y""", Act("call ShowPlayerCardItems"))

        Act("call ShowNextPlayer")
        Assert.Equal(lOrder(1), g_SelectedPID)
        Assert.Contains(UCase(PlayerList.Item(lOrder(1)).GetLastName), Act("show #playercardheader"))
        Act("call ShowLastPlayer")
        Assert.Equal(lOrder(0), g_SelectedPID)
        ' back from the first card is the last one
        Act("call ShowLastPlayer")
        ' Index 49 is the 50th and last player of the top-50 list.
        Assert.Equal(lOrder(49), g_SelectedPID)
        Assert.Contains(UCase(PlayerList.Item(lOrder(49)).GetLastName), Act("show #playercardheader"))
        Act("close")
    End Sub

    <Fact>
    Public Sub AScoutedRegionCostsItsBudgetAndOnePastItIsRefused()
        Dim iTeam As Integer = NonPlayerList.Item(L.User).TeamID
        ' The date is saved here and restored in Finally, since the test moves it to 120.
        Dim iToday As Integer = League.GameDate
        ' the head coach who is not the team's GM sees no regions
        Act("go scoutdraft.html", "set iTeam " & iTeam)
        ' Before logging in as user 0, the page is inactive and shows no first region.
        Assert.Contains("""active"":""N"",""scout1"":""---""", Act("press Team"))
        Login(0)
        Try
            Act("go scoutdraft.html", "set iTeam " & iTeam)
            ' scouting is assigned up to the season's first day
            Assert.Contains("""active"":""N""", Act("press Team"))
            League.GameDate = 120
            Assert.Contains("""active"":""Y""", Act("press Team"))
            ' The budget is read from the page itself, so the test follows whatever the league
            ' assigns.
            Dim iBudget As Integer = CInt(Act("show #scoutpoints").Replace("#scoutpoints:", "").Trim())
            Assert.True(iBudget > 0)
            Dim iLeft As Integer = iBudget, bRefused As Boolean
            ' Regions are tried from cheapest to dearest. With a budget of 10 and costs 3, 4 and
            ' 5: 3 is accepted (7 left), 4 is accepted (3 left), 5 is refused and stays
            ' unassigned.
            For Each iRegion As Integer In Enumerable.Range(1, 10).OrderBy(Function(r) GetScoutEffortPoints(r))
                Dim sOut As String = Act("set iRegion " & iRegion, "set bVal true", "press UpdateScout")
                If GetScoutEffortPoints(iRegion) <= iLeft Then
                    Assert.Contains("""ok"":""Y""", sOut)
                    Assert.Equal(1, TeamList.Item(iTeam).GetScoutRegion(iRegion))
                    iLeft -= GetScoutEffortPoints(iRegion)
                Else
                    Assert.Contains("""ok"":""N""", sOut)
                    Assert.Equal(0, TeamList.Item(iTeam).GetScoutRegion(iRegion))
                    bRefused = True
                End If
                ' After every attempt the page's available points must match the test's own
                ' running balance.
                Assert.Equal(iLeft, CInt(Act("show #availpoints").Replace("#availpoints:", "").Trim()))
            Next
            ' At least one region must have been refused, and something spent.
            Assert.True(bRefused)
            Assert.True(iLeft < iBudget)
        Finally
            ' All ten regions are cleared and the date and user restored, whether the loop passed
            ' or failed.
            For r As Integer = 1 To 10
                TeamList.Item(iTeam).SetScoutRegion(0, r)
            Next
            League.GameDate = iToday
            Login(L.User)
        End Try
    End Sub

    <Fact>
    Public Sub ThePoolRanksTheProspectsAndAFullWatchListIsRefused()
        Dim oGen As New CRookieGen
        ' Rookies are generated until the pool holds at least three.
        Do While RookieList.Count < 3
            oGen.CreateRookie(RandomRange(1, 5), RandomRange(1, 4))
        Loop
        Act("go scoutdraft.html")
        Dim sHTML As String = Act("set viewoption 0", "press ShowRookies")
        ' The expected pool is ordered by Credits, highest first. Row i+1 shows its rank, a 0, the
        ' position and the name, and CardOrder(i + 1) must hold the same rookie, so the card steps
        ' in table order.
        Dim lRanked = Enumerable.Range(1, RookieList.Count).Select(Function(i) RookieList.Item(i)).OrderByDescending(Function(r) r.Credits).ToList()
        For i As Integer = 0 To lRanked.Count - 1
            Assert.Contains("<tr><td>" & i + 1 & "</td><td>0</td><td>" & ConvertPosition(lRanked(i).Position) & "</td><td>" & lRanked(i).GetFirstName & " " & lRanked(i).GetLastName & "</td>", sHTML)
            Assert.Equal(lRanked(i).RookieID, CardOrder(i + 1))
        Next

        Dim oTeam As clsTeam = TeamList.Item(NonPlayerList.Item(L.User).TeamID)
        Try
            ' Watch slots 1 to 100 are filled with IDs 1001 to 1100, so adding row 0 is refused
            ' and slot 100 still holds 1100.
            For i As Integer = 1 To 100
                oTeam.SetRookieFollow(1000 + i, i)
            Next
            Dim sOut As String = Act("set row 0", "press RookieWatchEdit")
            Assert.Contains("You have filled up your watch list", sOut)
            Assert.Contains("""onblock"":""N""", sOut)
            Assert.Equal(1100, oTeam.GetRookieFollow(100))
        Finally
            For i As Integer = 1 To 100
                oTeam.SetRookieFollow(0, i)
            Next
            ' A new rookie list replaces the pool, dropping the rookies this test generated.
            RookieList = New clsRookieList
        End Try
    End Sub

End Class
