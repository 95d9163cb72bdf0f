''' <summary>
''' The league the tests work on, made in memory behind the licence check: a save folder with the
''' career and commissioner databases from the shipped templates, the league's lists and 64 teams
''' (1 to 32 affiliated with 33). AddRosters gives teams 1 and 2 what a game needs.
''' </summary>
Friend Module TestLeague

    Friend ReadOnly Saves As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "app", "disk", "saves")

    Friend Sub MakeLeague(ByVal sName As String)
        Dim oTeam As clsTeam
        If Directory.Exists(Path.Combine(Saves, sName)) Then Directory.Delete(Path.Combine(Saves, sName), True)
        Directory.CreateDirectory(Path.Combine(Saves, sName))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "app", "data", "career.db"), Path.Combine(Saves, sName, "career.pbb"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "app", "data", "user.db"), Path.Combine(Saves, sName, "commish.coa"))
        g_gameDB = New ElectricUI.Au.DataAccess.SQLite(Path.Combine(Saves, sName, "career.pbb"))
        g_commishDB = New ElectricUI.Au.DataAccess.SQLite(Path.Combine(Saves, sName, "commish.coa"))
        g_ownerDB = New Dictionary(Of Short, ElectricUI.Au.DataAccess.SQLite)
        League = New clsLeague
        League.SetSaveName(sName, 0)
        For i As Integer = 0 To 3
            League.SetLeagueName("Test League " & i, i)
        Next
        League.NumTeams = 2 : League.GameDate = 150 : League.SeasonID = 2024 : League.IgnoreForeign = True
        League.SetFTPSite("none") : League.SetFTPPath("LeagueFiles")
        TeamList = New clsTeamList : PlayerList = New clsPlayerList : NonPlayerList = New clsNonPlayerList
        CurrentStatsList = New clsStatsList : DLeagueStatsList = New clsStatsList : TeamStatsList = New clsTeamStatsList
        TransactionList = New clsTransactionList : FAList = New clsFAList : InjuryList = New clsInjuryList
        SuggestionList = New clsSuggestionList : RookieList = New clsRookieList : ScheduleList = New clsScheduleMasterList
        For t As Integer = 1 To 64
            oTeam = New clsTeam
            oTeam.TeamID = t : oTeam.AffilID = If(t <= 32, 33, 0) : oTeam.ConferenceID = 1 : oTeam.DivisionID = 1
            oTeam.SetCityName("City" & t) : oTeam.SetTeamName("Team" & t) : oTeam.SetTeamAbbrev("C" & t)
            oTeam.SetArena("Arena" & t) : oTeam.SetOwnerName("Owner" & t)
            TeamList.Add(oTeam)
            TeamStatsList.Add(New clsTeamStat With {.TeamID = t})
        Next
    End Sub

    ''' <summary>
    ''' Teams 1 and 2 get twelve players each (IDs 1-12 and 13-24; slots 1-5 start at positions 1-5),
    ''' a head coach (1, 2) and a GM (3, 4); their substitution matrix brings bench players in for
    ''' two of every six stretches of a quarter. Day 150 holds game 1, team 2 at team 1. InjuryList
    ''' gets the 55 injuries the engine draws from (21-40 minor, the rest keep a player out).
    ''' </summary>
    Friend Sub AddRosters()
        Dim oTeam As clsTeam, oPlayer As clsPlayer, oCoach As clsNonPlayer
        Dim id, iPos As Integer, bBig As Boolean
        League.InjuryFactor = 100 : League.ThreeFactor = 100 : League.MakeGameLogs = False : League.IgnoreMilestones = True
        PlayoffStatsList = New clsStatsList : TeamGameRecordList = Nothing : LeagueGameRecordList = Nothing
        For i As Integer = 1 To 55
            Dim oInjury As New clsInjury With {.InjuryID = i, .InjuryCode = If(i > 20 And i <= 40, 1, 3), .EffShooting = 90}
            oInjury.SetInjuryName("Injury" & i)
            InjuryList.Add(oInjury)
        Next
        For c As Integer = 1 To 4
            oCoach = New clsNonPlayer With {.NonPlayerID = c, .TeamID = 2 - c Mod 2, .IsCoach = c <= 2, .IsGM = c > 2, .Personality = 5,
                .CrashDefReb = 5, .CrashOffReb = 5, .DefIntesity = 5, .FullCtD = 2, .OffPace = 5, .ZoneD = 2}
            oCoach.SetFirstName("Coach") : oCoach.SetLastName("C" & c) : oCoach.SetStrategy(75, 1)
            NonPlayerList.Add(oCoach)
        Next
        For t As Integer = 1 To 2
            oTeam = TeamList.Item(t)
            oTeam.Capacity = 18000 : oTeam.TeamFansPct = 60 : oTeam.UseCoachSetting = True : oTeam.OffStrat = 1 : oTeam.DefM2MStrat = 1
            oTeam.SetCoachID(t, 1) : oTeam.GMID = t + 2 : oTeam.TrainingStaff = 3
            For j As Integer = 1 To 5
                oTeam.SetDefDepth(j, j) : oTeam.SetDefAssign(0, j) : oTeam.SetDefMatchup(j, j)
            Next
            For j As Integer = 1 To 12
                id = (t - 1) * 12 + j : iPos = (j - 1) Mod 5 + 1 : bBig = iPos >= 4
                oPlayer = New clsPlayer With {.PlayerID = id, .TeamID = t, .Position = iPos, .JerseyNum = j, .Height = 74 + iPos * 2,
                    .Weight = 180 + iPos * 15, .Age = 26, .AttitudeT = 80, .AttitudeC = 80, .AttitudeO = 80, .Motivation = 100,
                    .Consistency = 75, .Durability = 70, .DunkRate = If(iPos >= 3, 1, 0), .RARate = 35,
                    .DepthPG = iPos <= 2, .DepthSG = iPos <= 3, .DepthSF = iPos >= 2 And iPos <= 4, .DepthPF = iPos >= 3, .DepthC = bBig,
                    .Endurance = 85, .EnduranceMax = 100, .SubOut = 85}
                oPlayer.SetFirstName("First" & id) : oPlayer.SetLastName("Last" & id)
                oPlayer.SetExperience(3, 1) : oPlayer.SetExperience(3, 2)
                For k As Integer = 1 To 2
                    oPlayer.SetLocPaint(If(bBig, 55, 25), k) : oPlayer.SetLocMidrange(25, k) : oPlayer.SetLocCorner(If(bBig, 5, 15), k) : oPlayer.SetLocATB(If(bBig, 15, 35), k)
                    oPlayer.SetPrefPass(If(bBig, 30, 45), k) : oPlayer.SetPrefDriveKick(If(bBig, 10, 20), k) : oPlayer.SetPrefDriveShot(If(bBig, 20, 25), k)
                    oPlayer.SetPrefCS(If(bBig, 20, 30), k) : oPlayer.SetPrefPullUp(If(bBig, 10, 25), k)
                Next
                oPlayer.SetFG_RA(60, 1) : oPlayer.SetFG_ITP(40, 1) : oPlayer.SetFG_MID(40, 1) : oPlayer.SetFG_COR(If(bBig, 25, 38), 1)
                oPlayer.SetFG_ATB(If(bBig, 25, 35), 1) : oPlayer.SetFT(If(bBig, 68, 80), 1) : oPlayer.SetScoring(If(j <= 5, 65, 55), 1)
                oPlayer.SetPassing(If(bBig, 48, 70), 1) : oPlayer.SetHandling(If(bBig, 48, 75), 1) : oPlayer.SetOReb(If(bBig, 70, 38), 1)
                oPlayer.SetDReb(If(bBig, 75, 48), 1) : oPlayer.SetBlock(If(bBig, 65, 32), 1) : oPlayer.SetSteal(55, 1)
                oPlayer.SetDefender(If(j <= 5, 65, 55), 1) : oPlayer.SetDiscipline(58, 1) : oPlayer.SetDrawFoul(10, 1)
                PlayerList.Add(oPlayer)
                For Each oList As clsStatsList In {CurrentStatsList, PlayoffStatsList, DLeagueStatsList}
                    oList.Add(New clsStat With {.PlayerID = id})
                Next
                oTeam.NumPlayers = j : oTeam.SetCurrentPlayers(id, j) : oTeam.SetDepthChart(id, j)
            Next
            For iCol As Integer = 1 To 26
                For s As Integer = 1 To 5
                    Dim m As Integer = (iCol - 1) Mod 6 + 1
                    Dim bBench As Boolean = iCol = 26 Or (iCol <= 24 And ((m = 3 And s Mod 2 = 1) Or (m = 4 And s Mod 2 = 0)))
                    oTeam.SetSubMatrix(oTeam.GetDepthChart(If(bBench, s + 5, s)), s, iCol)
                Next
            Next
        Next
        ScheduleList(150).Add(New clsSchedule With {.GameNo = 1, .GameDate = 150, .Home = 1, .Visitor = 2})
    End Sub

    ''' <summary>
    ''' Opens the shipped databases as the main menu does, behind its licence check.
    ''' </summary>
    Friend Function OpenShippedData() As WebUI
        Dim sData As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "app", "data")
        g_defaultDB = New ElectricUI.Au.DataAccess.SQLite(Path.Combine(sData, "default.db"), True, False)
        g_playercreationDB = New ElectricUI.Au.DataAccess.SQLite(Path.Combine(sData, "playercreation.db"), True, False)
        g_webUI = New WebUI()
        Return g_webUI
    End Function

    ''' <summary>
    ''' A league made as a user makes one: the quick start through create and create4's functions
    ''' (abbreviation sName, the user Pat Doe as head coach of team 5, or its GM with bGM), ending at
    ''' loadleague, which builds and loads the league.
    ''' </summary>
    Friend Function QuickStartLeague(ByVal sName As String, Optional ByVal bGM As Boolean = False) As WebUI
        Dim webui As WebUI = OpenShippedData()
        Call New create().loadQuickStart(webui, Fields("s1", sName))
        Dim oPersona As New create4
        oPersona.loadSavePlayer(webui, Fields("st1", "Pat", "st2", "Doe", "st3", "pw", "i0", 1, "i1", 40, "i2", 1, "i3", 5,
            "b1", bGM, "b2", Not bGM, "i4", 5, "i5", 5, "i6", 5, "i7", 5, "i8", 5, "i9", 5, "i10", 5, "i11", 5,
            "i12", 50, "i13", 50, "i14", 50, "i15", 50, "i16", 50, "i17", 60, "i18", 60, "i19", 60, "i20", 60, "i21", 60))
        oPersona.loadLeague(webui, Nothing)
        Return webui
    End Function

    ''' <summary>The JSON object a page's button sends: keys and values in turn.</summary>
    Friend Function Fields(ParamArray kv() As Object) As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)
        For i As Integer = 0 To kv.Length - 1 Step 2
            d(CStr(kv(i))) = kv(i + 1)
        Next
        Return d
    End Function

    Friend Sub RemoveSave(ByVal sName As String)
        File.Delete(Path.Combine(Saves, sName & ".pbb"))
        If Directory.Exists(Path.Combine(Saves, sName)) Then Directory.Delete(Path.Combine(Saves, sName), True)
    End Sub

End Module
