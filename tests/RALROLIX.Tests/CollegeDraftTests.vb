''' <summary>
''' The college draft page with the user's team on the clock, on a plain install without the
''' historical.db add-on.
''' </summary>
<Collection("League")>
Public Class CollegeDraftTests

    Private Shared ReadOnly Historical As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "app", "disk", "setup_files", "historical.db")

    ''' <summary>
    ''' A quick-start league (Pat Doe, GM of team 5) whose small rookie class, made by the rookie
    ''' generator, becomes the draft pool at the season's end; the calendar runs on to the draft, and
    ''' Skip to your pick lets the computer teams pick until the user's team is on the clock. There
    ''' oCheck gets the page and the user's team; then the draft is ended and the league removed.
    ''' </summary>
    Private Shared Sub OnTheClock(ByVal sName As String, ByVal oCheck As Action(Of WebUI, Integer))
        Dim oGen As New CRookieGen
        Directory.CreateDirectory(Path.GetDirectoryName(Historical))
        File.Delete(Historical)
        RemoveSave(sName)
        Dim webui As WebUI = QuickStartLeague(sName, True)
        Do While RookieList.Count < 10
            oGen.CreateRookie(RandomRange(1, 5), RandomRange(0, 4))
        Loop
        League.GameDate = 363
        SeasonRun.RunTo(webui, 9)
        webui.Execute("go collegedraft.html")
        webui.Execute("press StartDraft")
        webui.Execute("press SkipPick")
        Try
            oCheck(webui, NonPlayerList.Item(UserLoaded).TeamID)
        Finally
            webui.Execute("press ForcePause")
            webui.Execute("press EndDraft")
            RemoveSave(sName)
        End Try
    End Sub

    Private Shared Function Drafted(ByVal sWhere As String) As List(Of Dictionary(Of String, Object))
        Return g_gameDB.loadDataListSQL("SELECT * FROM Draft WHERE SeasonID = " & League.SeasonID & sWhere)
    End Function

    <Fact>
    Public Sub YourPickDraftsTheChosenProspectOntoTheUsersTeam()
        OnTheClock("HPICK", Sub(webui, iTeam)
            Dim oChosen As clsPlayer = Enumerable.Range(1, PlayerList.Count).Select(Function(i) PlayerList.Item(i)).First(Function(p) p.TeamID = 500)
            webui.Execute("set HumanPick " & oChosen.PlayerID)
            webui.Execute("press HumanPick")
            Assert.Equal(iTeam, oChosen.TeamID)
            Assert.Contains(oChosen.PlayerID, Enumerable.Range(1, TeamList.Item(iTeam).NumPlayers).Select(Function(k) TeamList.Item(iTeam).GetCurrentPlayers(k)))
            Assert.Equal(iTeam, CInt(Assert.Single(Drafted(" AND PlayerID = '" & oChosen.GetUniqueID & "'"))("TeamID")))
            Assert.False(File.Exists(Historical))
        End Sub)
    End Sub

    <Fact>
    Public Sub YourPickWithNobodyOrATakenProspectChosenDraftsNobody()
        OnTheClock("HREFUSE", Sub(webui, iTeam)
            Dim iRoster As Integer = TeamList.Item(iTeam).NumPlayers
            Dim iPicks As Integer = Drafted("").Count
            Dim oTaken As clsPlayer = Enumerable.Range(1, PlayerList.Count).Select(Function(i) PlayerList.Item(i)).First(Function(p) p.GetUniqueID = CStr(Drafted(" AND Pick = 1")(0)("PlayerID")))
            Dim iTakenBy As Integer = oTaken.TeamID
            webui.Execute("press HumanPick")
            webui.Execute("set HumanPick " & oTaken.PlayerID)
            webui.Execute("press HumanPick")
            Assert.Equal(iTakenBy, oTaken.TeamID)
            Assert.Equal(iRoster, TeamList.Item(iTeam).NumPlayers)
            Assert.Equal(iPicks, Drafted("").Count)
        End Sub)
    End Sub

    <Fact>
    Public Sub CutsceneShowsAClassOfFewerThanTenRookies()
        MakeLeague("HCUT")
        Dim oRookie As New clsPlayer With {.PlayerID = 1, .TeamID = 500, .Credits = 900}
        oRookie.SetFirstName("Rory") : oRookie.SetLastName("Rookie")
        PlayerList.Add(oRookie)
        Dim oScene As New cs_draft
        Try
            Dim dIntro As Dictionary(Of String, Object) = oScene.loadGetLogo(Nothing, Nothing)
            Assert.Equal("Rory Rookie", dIntro("rookietext1"))
            Assert.Equal("", dIntro("rookietext2"))
            Assert.Equal("", oScene.loadGetRookie(Nothing, Fields("spot", 2))("rookieimage"))
        Finally
            RemoveSave("HCUT")
        End Try
    End Sub

End Class
