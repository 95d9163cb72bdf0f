''' <summary>
''' The matchup maker and the tournament maker through their pages' own functions, on a small
''' historical.db made here (the project ships none): two clubs of 12 players in 1990.
''' </summary>
<Collection("League")>
Public Class ExhibitionTests

    Private Shared ReadOnly Disk As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "app", "disk")
    Private Shared ReadOnly Historical As String = Path.Combine(Disk, "setup_files", "historical.db")

    ''' <summary>Only the tables and columns the exhibition pages and the game read.</summary>
    Private Shared Sub MakeHistorical()
        Directory.CreateDirectory(Path.GetDirectoryName(Historical))
        File.Delete(Historical)
        Using cn As New SQLiteConnection("Data Source=" & Historical)
            cn.Open()
            Dim Exec = Sub(sql As String, args As Object())
                           Using cmd As New SQLiteCommand(sql, cn)
                               For i As Integer = 0 To args.Length - 1
                                   cmd.Parameters.AddWithValue("@p" & i, args(i))
                               Next
                               cmd.ExecuteNonQuery()
                           End Using
                       End Sub
            Exec("CREATE TABLE ExhibitionTeams(TeamID INTEGER, CityName TEXT, TeamName TEXT, TeamAbbrev TEXT, LogoPath TEXT, CourtPath TEXT, HomeJerseyPath TEXT, AwayJerseyPath TEXT, AltJerseyPath TEXT, HomeNoColor INTEGER, AwayNoColor INTEGER, AltNoColor INTEGER, PrimeColor INTEGER, SecondColor INTEGER)", {})
            Exec("CREATE TABLE UniqueIDs(UniqueID TEXT, FirstName TEXT, LastName TEXT, Position INTEGER, Feet INTEGER, Inches INTEGER, Weight INTEGER, BirthYear INTEGER, Jersey1 INTEGER)", {})
            Exec("CREATE TABLE SeasonStats(PlayerID TEXT, SeasonID INTEGER, ExhibID INTEGER, G INTEGER, Minutes INTEGER, FGA INTEGER, FTA INTEGER, FG3PA INTEGER, FGPct REAL, FG3PPct REAL, FTPct REAL, PPG REAL, APG REAL, ORPG REAL, DRPG REAL, BPG REAL, SPG REAL)", {})
            For t As Integer = 1 To 2
                Exec("INSERT INTO ExhibitionTeams VALUES(@p0, @p1, @p2, @p3, 'l.png', 'c.png', 'h.png', 'a.png', 't.png', 16777215, 0, 255, @p4, 0)",
                     {t, If(t = 1, "Boston", "Chicago"), "Club" & t, "CL" & t, t * 1000})
                For p As Integer = 1 To 12
                    Dim sID As String = "p" & t & "_" & p
                    Exec("INSERT INTO UniqueIDs VALUES(@p0, 'First', @p1, @p2, 6, @p3, 200, 1965, @p4)", {sID, "Last" & t & p, 1 + (p - 1) Mod 5, p Mod 12, p})
                    Exec("INSERT INTO SeasonStats VALUES(@p0, 1990, @p1, @p2, 1500, 900, 300, 100, 0.48, 0.35, 0.78, @p3, 4, 1.5, 4, 0.8, 1.1)", {sID, t, 80 - p, 22 - p})
                Next
            Next
            ' one row more: club 1 also in 1991, for the same-club-other-season check
            Exec("INSERT INTO SeasonStats VALUES('p1_1', 1991, 1, 80, 1500, 900, 300, 100, 0.48, 0.35, 0.78, 20, 4, 1.5, 4, 0.8, 1.1)", {})
        End Using
    End Sub

    ''' <summary>Runs handler calls with the console captured, so toasts can be seen.</summary>
    Private Shared Function Captured(a As Action) As String
        Dim oOut As TextWriter = Console.Out
        Dim sw As New StringWriter
        Console.SetOut(sw)
        Try
            a()
        Finally
            Console.SetOut(oOut)
        End Try
        Return sw.ToString()
    End Function

    ''' <summary>The game page as the host drives it: computer-run sides, fast forward, until the post-game view.</summary>
    Private Shared Sub PlayToTheEnd(webui As WebUI)
        webui.Execute("call loadUpdateOptions {""b1"":true,""b2"":false,""b3"":false,""b4"":false}")
        For i As Integer = 1 To 500
            If webui.Execute("call loadPlay {""bFF"":true}").Contains("vbShowHalfPost('P')") Then Exit Sub
        Next
        Assert.Fail("the game did not end")
    End Sub

    Private Shared Function Score(webui As WebUI, sId As String) As Integer
        Return CInt(Text.RegularExpressions.Regex.Match(webui.Execute("show #" & sId).Replace("#" & sId, ""), "\d+").Value)
    End Function

    ''' <summary>
    ''' The matchup page with the 1990 clubs 1 (home) and 2 shown, the home side's control iHomeControl
    ''' (the visitors' the computer's), and the game started; returns each loadShowTeam's "ok".
    ''' </summary>
    Private Shared Function StartMatchup(ByVal iHomeControl As Integer) As Boolean()
        g_webUI = New WebUI
        Dim mm As New matchupmaker
        mm.OnLoadStart(g_webUI, Nothing)
        mm.loadPageItems(g_webUI, Fields())
        mm.loadTeams(g_webUI, Fields("year", 1990, "side", 0))
        mm.loadTeams(g_webUI, Fields("year", 1990, "side", 1))
        Dim bShown() As Boolean = {CBool(mm.loadShowTeam(g_webUI, Fields("team", 1, "side", 0))("ok")), CBool(mm.loadShowTeam(g_webUI, Fields("team", 2, "side", 1))("ok"))}
        mm.loadControl(g_webUI, Fields("teamcontrol", iHomeControl, "side", 0))
        mm.loadControl(g_webUI, Fields("teamcontrol", 0, "side", 1))
        mm.loadAdvanceMM(g_webUI, Fields())
        Return bShown
    End Function

    <Fact>
    Public Sub MatchupPlaysToAFinalScore()
        MakeHistorical()
        Try
            Dim bShown() As Boolean = StartMatchup(0)
            Assert.False(bShown(0))
            Assert.True(bShown(1))
            Assert.Equal(0, GamePlayType)
            PlayToTheEnd(g_webUI)
            Dim iHome As Integer = Score(g_webUI, "homescore"), iAway As Integer = Score(g_webUI, "awayscore")
            Assert.True(iHome > 0 And iAway > 0 And iHome <> iAway, iHome & "-" & iAway)
        Finally
            ExhibGame = False
            File.Delete(Historical)
        End Try
    End Sub

    ''' <summary>
    ''' At the tip each side's first string, PG to C, is slots 1 to 5 of its depth chart: the
    ''' substitutions fall back on them when the bench has no one left for a position.
    ''' </summary>
    <Fact>
    Public Sub TheGameTakesEachPositionsFirstStringFromTheDepthChart()
        MakeHistorical()
        Try
            StartMatchup(0)
            Dim oFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            Dim oPage As Object = GetType(WebUI).GetField("mPage", oFlags).GetValue(g_webUI)
            For Each oTeam As Object In oPage.GetType().GetField("mTeam", oFlags).GetValue(oPage)
                Assert.Equal(CType(oTeam.DepthChart, Integer()).Skip(1).Take(5), {oTeam.Depth_PG1, oTeam.Depth_SG1, oTeam.Depth_SF1, oTeam.Depth_PF1, oTeam.Depth_C1}.Cast(Of Integer)())
            Next
        Finally
            ExhibGame = False
            File.Delete(Historical)
        End Try
    End Sub

    ''' <summary>
    ''' The user's coach (home) yells at the referee until he is threatened with a technical, then
    ''' calls a time-out: the technical is charged once and the time-out taken, and he stays.
    ''' </summary>
    <Fact>
    Public Sub ATechnicalBeforeATimeOutIsChargedOnce()
        MakeHistorical()
        Try
            StartMatchup(1)
            ' play stops at each dead ball; the tip and the first possession, then ten complaints
            ' (the referee threatens at least one of them, the tolerance falling as he goes on)
            g_webUI.Execute("call loadUpdateOptions {""b1"":true,""b2"":true,""b3"":false,""b4"":false}")
            g_webUI.Execute("call loadPlay {""bFF"":true}")
            For i As Integer = 1 To 10
                g_webUI.Execute("call loadYellRef {""iTeam"":0}")
            Next
            g_webUI.Execute("call loadCallTimeOut {""iTeam"":0}")
            For i As Integer = 1 To 3
                g_webUI.Execute("call loadPlay {""bFF"":true}")
            Next
            Dim sPBP As String = g_webUI.Execute("show #pbptxt")
            Assert.Contains("Timeout called by", sPBP)
            Assert.DoesNotContain("has ejected", sPBP)
        Finally
            ExhibGame = False
            File.Delete(Historical)
        End Try
    End Sub

    ''' <summary>
    ''' Players named O'Neal, played at full view (no fast forward, no frames): every scorer's,
    ''' rebounder's or blocker's toast is a call with three whole JavaScript strings.
    ''' </summary>
    <Fact>
    Public Sub AToastForAPlayerWithAnApostropheInHisNameIsAWholeScript()
        MakeHistorical()
        Try
            Using cn As New SQLiteConnection("Data Source=" & Historical)
                cn.Open()
                Using cmd As New SQLiteCommand("UPDATE UniqueIDs SET LastName = @p0", cn)
                    cmd.Parameters.AddWithValue("@p0", "O'Neal")
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            StartMatchup(0)
            g_webUI.Execute("call loadChangeSpeed {""iSpeed"":11}")
            g_webUI.Execute("call loadUpdateOptions {""b1"":true,""b2"":true,""b3"":false,""b4"":false}")
            Dim lToasts As New List(Of String)
            For i As Integer = 1 To 40
                lToasts.AddRange(Regex.Matches(g_webUI.Execute("call loadPlay {""bFF"":false}"), "^script: showInfoToast\(.*$", RegexOptions.Multiline).Cast(Of Match)().Select(Function(m) m.Value.TrimEnd()))
                If lToasts.Count >= 3 Then Exit For
            Next
            Assert.NotEmpty(lToasts)
            Assert.All(lToasts, Sub(t) Assert.Matches("^script: showInfoToast\('(?:[^'\\]|\\.)*', '(?:[^'\\]|\\.)*', '(?:[^'\\]|\\.)*'\)$", t))
        Finally
            ExhibGame = False
            File.Delete(Historical)
        End Try
    End Sub

    <Fact>
    Public Sub MatchupRefusesTheSameClubInTheSameSeason()
        MakeHistorical()
        Try
            g_webUI = New WebUI
            Dim mm As New matchupmaker
            mm.OnLoadStart(g_webUI, Nothing)
            mm.loadTeams(g_webUI, Fields("year", 1990, "side", 0))
            mm.loadTeams(g_webUI, Fields("year", 1990, "side", 1))
            mm.loadShowTeam(g_webUI, Fields("team", 1, "side", 0))
            Assert.False(mm.loadShowTeam(g_webUI, Fields("team", 1, "side", 1))("ok"))
            mm.loadTeams(g_webUI, Fields("year", 1991, "side", 1))
            Assert.True(mm.loadShowTeam(g_webUI, Fields("team", 1, "side", 1))("ok"))
        Finally
            File.Delete(Historical)
        End Try
    End Sub

    <Fact>
    Public Sub TournamentRefusesEmptyAndExistingNamesAndUnassignedSeeds()
        MakeHistorical()
        Dim sName As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim sFile As String = Path.Combine(Disk, "tournaments", sName & ".trn")
        Try
            g_webUI = New WebUI
            Dim ts As New tournamentmakersetup
            ts.OnLoadStart(g_webUI, Nothing)
            Dim sOut As String = Captured(Sub() Assert.False(ts.loadCreateTM(g_webUI, Fields("s1", ""))("ok")))
            Assert.Contains("You need to enter a file name!", sOut)
            Assert.True(ts.loadCreateTM(g_webUI, Fields("s1", sName))("ok"))
            sOut = Captured(Sub() Assert.False(ts.loadCreateTM(g_webUI, Fields("s1", sName))("ok")))
            Assert.Contains("You already have a saved tournament with that file name", sOut)
            ts.loadTeams(g_webUI, Fields("year", 1990))
            ts.loadSetSeed(g_webUI, Fields("team", 1, "seed", 1, "year", 1990))
            sOut = Captured(Sub() ts.loadMakeTM(g_webUI, Fields()))
            Assert.Contains("One or more seeds still has not been assigned!", sOut)
            Using db As New ElectricUI.Au.DataAccess.SQLite(sFile)
                Assert.Empty(db.loadDataListSQL("SELECT * FROM Seeds"))
            End Using
        Finally
            File.Delete(sFile)
            File.Delete(Historical)
        End Try
    End Sub

    <Fact>
    Public Sub TournamentGameResultIsWrittenBackToItsFile()
        MakeHistorical()
        Dim sName As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim sFile As String = Path.Combine(Disk, "tournaments", sName & ".trn")
        Try
            g_webUI = New WebUI
            Dim ts As New tournamentmakersetup
            ts.OnLoadStart(g_webUI, Nothing)
            Assert.True(ts.loadCreateTM(g_webUI, Fields("s1", sName))("ok"))
            ts.loadTeams(g_webUI, Fields("year", 1990))
            For iSeed As Integer = 1 To 16
                ts.loadSetSeed(g_webUI, Fields("team", 1 + iSeed Mod 2, "seed", iSeed, "year", 1990))
            Next
            ts.loadMakeTM(g_webUI, Fields())
            Assert.Equal(sName & ".trn", TMFile)

            ' tournamentmaker.html, where loadMakeTM went, played as its buttons call it
            Assert.Contains("""ok"":true", g_webUI.Execute("call loadNextGame {}").Replace(" ", ""))
            Assert.Equal(1, iTMGameNumber)
            g_webUI.Execute("call loadPlayTM {}")
            g_webUI.Execute("call loadAdvanceTM {}")
            Assert.Equal(100, GamePlayType)
            PlayToTheEnd(g_webUI)
            Dim iHome As Integer = Score(g_webUI, "homescore"), iAway As Integer = Score(g_webUI, "awayscore")
            g_webUI.Execute("call loadKillGame {}")

            Using db As New ElectricUI.Au.DataAccess.SQLite(sFile)
                Dim rGame = db.loadDataListSQL("SELECT * FROM Scores WHERE GameNumber = 1")(0)
                Assert.Equal(iHome, CInt(rGame("HomeScore")))
                Assert.Equal(iAway, CInt(rGame("AwayScore")))
                Assert.Equal(If(iHome > iAway, 1, 16), CInt(db.loadDataListSQL("SELECT Home FROM Scores WHERE GameNumber = 9")(0)("Home")))
            End Using

            ' back on the tournament page (as when loaded again later): the bracket shows the result, next is 2 v 15
            g_webUI.Execute("call loadNextGame {}")
            Assert.Equal(2, iTMGameNumber)
            ' The page the game left for may still be loading (the game page navigates from its own thread).
            Dim sw = Diagnostics.Stopwatch.StartNew()
            Do Until g_webUI.Execute("show #WestR1_1").Contains(CStr(iHome)) OrElse sw.ElapsedMilliseconds > 10000
                Threading.Thread.Sleep(200)
                g_webUI.Execute("call loadNextGame {}")
            Loop
            Assert.Contains(CStr(iHome), g_webUI.Execute("show #WestR1_1"))
        Finally
            ExhibGame = False
            GamePlayType = 0
            g_miscDB = Nothing
            File.Delete(sFile)
            File.Delete(Historical)
        End Try
    End Sub

End Class
