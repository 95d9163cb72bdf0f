''' <summary>Creating a league behind the licence check: the quick start through create and create4, the custom path through create2, create3 and create4.</summary>
<Collection("League")>
Public Class CreateLeagueTests

    <Fact>
    Public Sub QuickStartBuildsALeagueWithTheUsersJob()
        ' A GUID-based name, "T" plus eight hex digits, keeps this save apart from others.
        Dim sName As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Try
            QuickStartLeague(sName)

            Assert.True(File.Exists(Path.Combine(Saves, sName & ".pbb")))
            Assert.NotNull(g_gameDB)
            Assert.Equal(30, League.NumTeams)
            ' Checks teams 1 to 30 and 33 to 64; slots 31 and 32 are not checked.
            For Each t As Integer In Enumerable.Range(1, 30).Concat(Enumerable.Range(33, 32))
                Dim oTeam As clsTeam = TeamList.Item(t)
                Assert.True(oTeam.NumPlayers >= 12, "team " & t & " has " & oTeam.NumPlayers & " players")
                For iPos As Integer = 1 To 5
                    ' The position is copied into p so the lambda reads this iteration's value.
                    Dim p As Integer = iPos
                    Assert.True(Enumerable.Range(1, oTeam.NumPlayers).Any(Function(k) PlayerList.Item(oTeam.GetCurrentPlayers(k)).Position = p), "team " & t & " position " & p)
                Next
                Assert.NotNull(NonPlayerList.Item(oTeam.GMID))
                For c As Integer = 1 To 4
                    Assert.NotNull(NonPlayerList.Item(oTeam.GetCoachID(c)))
                Next
            Next
            ' Each player has exactly one current stat line.
            Assert.Equal(PlayerList.Count, CurrentStatsList.Count)
            ' At least one player is left as a free agent (TeamID 0).
            Assert.True(Enumerable.Range(1, PlayerList.Count).Any(Function(k) PlayerList.Item(k).TeamID = 0))

            Dim oUser As clsNonPlayer = NonPlayerList.Item(UserLoaded)
            Assert.Equal("Pat", oUser.GetFirstName)
            Assert.True(oUser.IsHuman)
            Assert.Equal(5, oUser.TeamID)
            ' The user fills team 5's coach slot 1.
            Assert.Equal(oUser.NonPlayerID, TeamList.Item(5).GetCoachID(1))
            Assert.True(TeamList.Item(5).HumanOwned)
            Assert.True(g_ownerDB.ContainsKey(oUser.NonPlayerID))
        Finally
            RemoveSave(sName)
        End Try
    End Sub

    <Fact>
    Public Sub CustomPathWithSixteenTeamsReachesTheOffice()
        Dim webui As WebUI = OpenShippedData()
        Dim sName As String = "C" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Try
            ' i2 = 16 sets the number of teams, as the NumTeams check below confirms.
            Call New create2().loadContinue(webui, Fields("b1a", True, "b4", False, "b2", False, "b3", False, "i1", 2021, "i2", 16,
                "b5", False, "b6", False, "b7", False, "b8", False, "b9", True))
            Call New create3().loadContinue(webui, Fields("s1", sName))
            Dim oPersona As New create4
            oPersona.loadSavePlayer(webui, Fields("st1", "Pat", "st2", "Doe", "st3", "pw", "i0", 1, "i1", 40, "i2", 1, "i3", 5,
                "b1", False, "b2", True, "i4", 5, "i5", 5, "i6", 5, "i7", 5, "i8", 5, "i9", 5, "i10", 5, "i11", 5,
                "i12", 50, "i13", 50, "i14", 50, "i15", 50, "i16", 50, "i17", 60, "i18", 60, "i19", 60, "i20", 60, "i21", 60))
            ' loadLeague finishes creation and moves to the office page.
            oPersona.loadLeague(webui, Nothing)

            Assert.Contains("=== page office.html", webui.Execute("show"))
            Assert.True(File.Exists(Path.Combine(Saves, sName & ".pbb")))
            Assert.Equal(sName, League.GetSaveName(0))
            Assert.Equal(16, CInt(League.NumTeams))
            For t As Integer = 1 To 16
                Assert.True(TeamList.Item(t).NumPlayers >= 12, "team " & t & " has " & TeamList.Item(t).NumPlayers & " players")
                Assert.NotNull(NonPlayerList.Item(TeamList.Item(t).GMID))
            Next
            ' Team slots 17 to 32 must hold no players in a 16-team league.
            Assert.Equal(0, Enumerable.Range(1, PlayerList.Count).Count(Function(k) PlayerList.Item(k).TeamID > 16 And PlayerList.Item(k).TeamID <= 32))
            Assert.Equal(5, NonPlayerList.Item(UserLoaded).TeamID)
        Finally
            RemoveSave(sName)
        End Try
    End Sub

    <Fact>
    Public Sub MultiplayerLeagueWithTwoUsersOffersBothLogins()
        Dim webui As WebUI = OpenShippedData()
        Dim sName As String = "M" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Try
            ' Choosing multiplayer comes first, before the same custom steps as the single-user
            ' test.
            Call New create().loadMP(webui, Fields("s1", "cpw"))
            Call New create2().loadContinue(webui, Fields("b1a", True, "b4", False, "b2", False, "b3", False, "i1", 2021, "i2", 16,
                "b5", False, "b6", False, "b7", False, "b8", False, "b9", True))
            Call New create3().loadContinue(webui, Fields("s1", sName))
            Dim oPersona As New create4
            ' Each pass saves one persona, Pat for team 5 and Sam for team 6, before the league is
            ' built.
            For t As Integer = 5 To 6
                oPersona.loadSavePlayer(webui, Fields("st1", If(t = 5, "Pat", "Sam"), "st2", "Doe", "st3", "pw", "i0", 1, "i1", 40, "i2", 1, "i3", t,
                    "b1", False, "b2", True, "i4", 5, "i5", 5, "i6", 5, "i7", 5, "i8", 5, "i9", 5, "i10", 5, "i11", 5,
                    "i12", 50, "i13", 50, "i14", 50, "i15", 50, "i16", 50, "i17", 60, "i18", 60, "i19", 60, "i20", 60, "i21", 60))
            Next
            oPersona.loadLeague(webui, Nothing)

            ' A multiplayer league opens on the commissioner's office, whose login list must offer
            ' both users.
            Assert.Contains("=== page commishoffice.html", webui.Execute("show"))
            Dim sLogins As String = webui.Execute("show #ddselectlogin")
            Assert.Contains("Pat Doe", sLogins)
            Assert.Contains("Sam Doe", sLogins)
        Finally
            RemoveSave(sName)
        End Try
    End Sub

    <Fact>
    Public Sub QuickStartRefusesAnAbbreviationInUse()
        Dim webui As WebUI = OpenShippedData()
        Dim sName As String = "D" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim oOut As TextWriter = Console.Out
        Dim sw As New StringWriter
        ' An empty save file with the chosen name makes the abbreviation already taken.
        File.WriteAllText(Path.Combine(Saves, sName & ".pbb"), "")
        ' Clearing League beforehand lets the last check tell that the refusal built nothing.
        League = Nothing
        ' Console output is captured to read the refusal message, and it is restored in Finally
        ' even if the call throws.
        Console.SetOut(sw)
        Try
            Call New create().loadQuickStart(webui, Fields("s1", sName))
        Finally
            Console.SetOut(oOut)
            RemoveSave(sName)
        End Try
        Assert.Contains("You already have a saved game with that abbreviation", sw.ToString())
        Assert.Null(League)
    End Sub

End Class
