Imports ElectricUI.Au.DataAccess

''' <summary>Creating a league behind the licence check: the quick start through create and create4.</summary>
<Collection("League")>
Public Class CreateLeagueTests

    <Fact>
    Public Sub QuickStartBuildsALeagueWithTheUsersJob()
        Dim sName As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Try
            QuickStartLeague(sName)

            Assert.True(File.Exists(Path.Combine(Saves, sName & ".pbb")))
            Assert.NotNull(g_gameDB)
            Assert.Equal(30, League.NumTeams)
            For Each t As Integer In Enumerable.Range(1, 30).Concat(Enumerable.Range(33, 32))
                Dim oTeam As clsTeam = TeamList.Item(t)
                Assert.True(oTeam.NumPlayers >= 12, "team " & t & " has " & oTeam.NumPlayers & " players")
                For iPos As Integer = 1 To 5
                    Dim p As Integer = iPos
                    Assert.True(Enumerable.Range(1, oTeam.NumPlayers).Any(Function(k) PlayerList.Item(oTeam.GetCurrentPlayers(k)).Position = p), "team " & t & " position " & p)
                Next
                Assert.NotNull(NonPlayerList.Item(oTeam.GMID))
                For c As Integer = 1 To 4
                    Assert.NotNull(NonPlayerList.Item(oTeam.GetCoachID(c)))
                Next
            Next
            Assert.Equal(PlayerList.Count, CurrentStatsList.Count)
            Assert.True(Enumerable.Range(1, PlayerList.Count).Any(Function(k) PlayerList.Item(k).TeamID = 0))

            Dim oUser As clsNonPlayer = NonPlayerList.Item(UserLoaded)
            Assert.Equal("Pat", oUser.GetFirstName)
            Assert.True(oUser.IsHuman)
            Assert.Equal(5, oUser.TeamID)
            Assert.Equal(oUser.NonPlayerID, TeamList.Item(5).GetCoachID(1))
            Assert.True(TeamList.Item(5).HumanOwned)
            Assert.True(g_ownerDB.ContainsKey(oUser.NonPlayerID))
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
        File.WriteAllText(Path.Combine(Saves, sName & ".pbb"), "")
        League = Nothing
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
