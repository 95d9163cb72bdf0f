Partial Public Class create4
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Builds the league the create pages chose (League, teams and staff from create or create2 and
    ''' create3, the human from this page): the players of the roster source, the staff and players
    ''' the options generate, rosters, record books and the other league lists. It then writes the
    ''' league's first .pbb, which makes its folder, career.pbb and .coa files, and loads that save
    ''' back as a saved league is loaded. loadleague runs it when it finds no league open.
    ''' </summary>
    Friend Sub BuildLeague()
        Dim oFake As New CFictional
        Dim oEuro As New CEuroGen
        Dim oRoster As New CRosterSetup
        Dim sFile As String
        Dim i As Integer
        Dim c As Integer

        ' Day 0 is the fantasy draft, which only a league with InitialDraft holds.
        If League.InitialDraft Then League.GameDate = 0 Else League.GameDate = 1
        ' The league's folder and databases first: the roster moves and generators write to them.
        modBinary.OpenLeagueFiles()

        LoadLists()
        LoadPlayers()
        If CV_Fictionalize = True Then oFake.FictionalPlayers()

        ' Development and European clubs keep only staff that belong to them; the generators fill
        ' every place left empty (a custom or fictional league has no staff of its own there).
        For i = 33 To TeamList.Count
            With TeamList.Item(i)
                If Not OwnStaff(.GMID, i) Then .GMID = 0
                For c = 1 To 4
                    If Not OwnStaff(.GetCoachID(c), i) Then .SetCoachID(0, c)
                Next c
            End With
        Next i
        oFake.FictionalDLCoaches(True)
        If CV_DisableEuro = False Then oEuro.FictionalEuroCoaches(True)

        ' Rosters in PlayerList order; the European clubs are filled by their generator.
        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                If .TeamID > 0 And .TeamID < 500 Then
                    TeamList.Item(.TeamID).NumPlayers += 1
                    TeamList.Item(.TeamID).SetCurrentPlayers(.PlayerID, TeamList.Item(.TeamID).NumPlayers)
                End If
            End With
        Next i
        If CV_DisableEuro = False Then oEuro.FictionalEuroPlayers(True)
        If CV_Fictionalize = True Then oFake.FictionalizeNumbers()

        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                If .GetUniqueID = "" Then .SetUniqueID(ChooseUnique(.GetFirstName, .GetLastName))
            End With
        Next i
        If CV_RandomPotential = True Then RandomizePotential()
        For i = 1 To PlayerList.Count
            PlayerList.Item(i).Credits = CalcCredits(i)
        Next i
        SetDisplayedRatings(True)

        For i = 1 To TeamList.Count
            With TeamList.Item(i)
                If CV_RandomOwner = True And (.TeamID > 32 Or .TeamID <= League.NumTeams) Then
                    .OwnerSpend = OwnerTrait()
                    .OwnerWin = OwnerTrait()
                    .OwnerPatience = OwnerTrait()
                    .OwnerStar = OwnerTrait()
                End If
                If CV_ResetPicks = True Then
                    For c = 1 To 6
                        .SetDraftPicks(.TeamID, c)
                    Next c
                End If
                .TeamSalary = 0
                For c = 1 To .NumPlayers
                    .TeamSalary += PlayerList.Item(.GetCurrentPlayers(c)).GetContractYear(1)
                Next c
                If .TeamID <= 32 Then
                    .CapStatus = League.SalaryCap - .TeamSalary
                ElseIf .TeamID <= 64 Then
                    .CapStatus = 420000 - .TeamSalary
                End If
            End With
        Next i

        For i = 1 To PlayerList.Count
            CurrentStatsList.Add(NewStat(i))
            DLeagueStatsList.Add(NewStat(i))
            PlayoffStatsList.Add(NewStat(i))
        Next i
        League.TotalPIDs = PlayerList.Count
        League.TotalOIDs = NonPlayerList.Count

        For i = 1 To TeamList.Count
            If i <= League.NumTeams Or i > 32 Then oRoster.Initialize(i, False)
        Next i
        ' SummerTeamList's slots 33 to 36 are the All-Star weekend's squads that CAllStarSetup fills.
        For i = SummerTeamList.Count + 1 To 36
            SummerTeamList.Add(New clsTeam With {.TeamID = i})
        Next i

        sFile = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName(0) & ".pbb"
        modBinary.StoreBinary(sFile)
        CleanStructure()
        LoadGameBinary(sFile)

        ' The multiplayer commissioner's password from the create page.
        If CV_Mode = 2 Then
            Dim lParams As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
            lParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Password", .value = CV_CommPW})
            g_commishDB.preparedInsert("UPDATE Commish SET Password = @Password", lParams)
        End If
    End Sub

    ''' <summary>
    ''' The lists a league starts with: colleges and countries (keyed by name, in Id order), the
    ''' injury kinds, empty stats and season lists, and a record book for every team and league.
    ''' </summary>
    Private Sub LoadLists()
        Dim oCollege As clsCollege
        Dim oInjury As clsInjury

        CollegeList = New clsCollegeList
        For Each row In g_defaultDB.loadDataListSQL("SELECT * FROM Colleges ORDER BY Id")
            oCollege = New clsCollege
            oCollege.SetCollegeName(row("SchoolName"))
            oCollege.SetCollegeLogo(row("Logo"))
            oCollege.Prestige = row("Prestige")
            ' Lower picks are better, so the first pick drafted from it always counts.
            oCollege.HighestDrafted = 99
            CollegeList.Add(oCollege)
        Next
        CountryList = New clsCollegeList
        For Each row In g_defaultDB.loadDataListSQL("SELECT * FROM Countries ORDER BY Id")
            oCollege = New clsCollege
            oCollege.SetCollegeName(row("Country"))
            oCollege.SetCollegeLogo(row("Flag"))
            oCollege.HighestDrafted = 99
            CountryList.Add(oCollege)
        Next
        InjuryList = New clsInjuryList
        For Each row In g_defaultDB.loadDataListSQL("SELECT * FROM Injuries ORDER BY InjuryID")
            oInjury = New clsInjury
            oInjury.InjuryID = row("InjuryID")
            oInjury.SetInjuryName(row("InjuryName"))
            oInjury.InjuryCode = row("InjuryCode")
            oInjury.EffShooting = row("EffShooting")
            InjuryList.Add(oInjury)
        Next

        PlayerList = New clsPlayerList
        CurrentStatsList = New clsStatsList
        DLeagueStatsList = New clsStatsList
        PlayoffStatsList = New clsStatsList
        FAList = New clsFAList
        TransactionList = New clsTransactionList
        AwardList = New clsAwardList
        SuggestionList = New clsSuggestionList
        RookieList = New clsRookieList
        UniqueList = New List(Of Unique_Input)
        TeamSeasonRecordList = NewBooks(TeamList.Count)
        TeamCareerRecordList = NewBooks(TeamList.Count)
        TeamGameRecordList = NewBooks(TeamList.Count)
        ' League books: 1 pro, 2 development, 3 to 11 the European leagues (GetEuroDivision - 10).
        LeagueSeasonRecordList = NewBooks(11)
        LeagueCareerRecordList = NewBooks(11)
        LeagueGameRecordList = NewBooks(11)
    End Sub

    Private Function NewBooks(ByVal iCount As Integer) As clsTeamRecordList
        Dim oBook As clsTeamRecord
        NewBooks = New clsTeamRecordList
        For i As Integer = 1 To iCount
            oBook = New clsTeamRecord
            oBook.TeamID = i
            ' CascadeRecords works on the slots themselves, so all 31 must exist.
            For k As Integer = 0 To 30
                oBook(k) = New clsTeamRecordInd
            Next k
            NewBooks.Add(oBook)
        Next i
    End Function

    ''' <summary>
    ''' Reads the Players table of the roster source (the editor layout plus last season's line).
    ''' A pro TeamID is an original team, moved to the team of this league size that has it as OrigID
    ''' as SetupTeams does for staff; a player whose team is not in the league becomes a free agent.
    ''' TeamID 500 (the draft pool) is kept. Last season's per-game marks enter the record books
    ''' unless the league starts without the roster's history (delete data, fictional players).
    ''' </summary>
    Private Sub LoadPlayers()
        Dim dbRoster As New ElectricUI.Au.DataAccess.SQLite(CV_RosterSource, True, False)
        Dim p As clsPlayer
        Dim iTeam As Integer
        Dim i As Integer

        For Each row In dbRoster.loadDataListSQL("SELECT * FROM Players ORDER BY PlayerID")
            p = New clsPlayer
            With p
                .PlayerID = PlayerList.Count + 1
                iTeam = row("TeamID")
                If iTeam > 0 And iTeam <= 32 Then
                    iTeam = 0
                    For i = 1 To League.NumTeams
                        If TeamList.Item(i).OrigID = row("TeamID") Then iTeam = i
                    Next i
                ElseIf iTeam > TeamList.Count And iTeam <> 500 Then
                    iTeam = 0
                End If
                .TeamID = iTeam
                .LastTeamID = iTeam
                .SetUniqueID(row("UniqueID"))
                .SetFirstName(row("FirstName"))
                .SetLastName(row("LastName"))
                .SetPhoto("default.png")
                .Position = row("Position")
                .DepthPG = row("DepthPG")
                .DepthSG = row("DepthSG")
                .DepthSF = row("DepthSF")
                .DepthPF = row("DepthPF")
                .DepthC = row("DepthC")
                .Age = row("Age")
                .Country = row("Country")
                .Destiny = ChooseDestiny()
                .SetExperience(row("ProExperience"), 1)
                .JerseyNum = row("JerseyNum")
                .Height = row("Feet") * 12 + row("Inches")
                .SetDisplayHeight(row("Feet") & "-" & row("Inches"))
                .Weight = row("Weight")
                .SetCollege(row("College"))
                .DraftRound = row("DraftRound")
                .DraftPick = row("DraftPick")
                .Motivation = row("Motivation")
                .AttitudeC = row("AttitudeC")
                .AttitudeO = row("AttitudeO")
                .AttitudeT = row("AttitudeT")
                .Consistency = row("Consistency")
                .Greed = row("Greed")
                .Loyalty = row("Loyalty")
                .PlayForWinner = row("PlayForWinner")
                .PlayingTime = row("PlayingTime")
                .Personality = row("Personality")
                .Durability = row("Durability")
                .WorkEthic = row("WorkEthic")
                .DunkRate = row("DunkRate")
                .RARate = row("RARate")
                For i = 1 To 2
                    .SetPrefPass(row("Pass"), i)
                    .SetPrefDriveKick(row("DriveKick"), i)
                    .SetPrefDriveShot(row("DriveShot"), i)
                    .SetPrefCS(row("CS"), i)
                    .SetPrefPullUp(row("PullUp"), i)
                    .SetPrefPostUp(row("PostUp"), i)
                    .SetLocATB(row("LocATB"), i)
                    .SetLocCorner(row("LocCorner"), i)
                    .SetLocMidrange(row("LocMidrange"), i)
                    .SetLocPaint(row("LocPaint"), i)
                Next i
                ' Slot 1 the current rating, slot 2 the potential (_POT).
                For i = 1 To 2
                    Dim s As String = If(i = 1, "", "_POT")
                    .SetFG_MID(row("FG_MID" & s), i)
                    .SetFT(row("FT" & s), i)
                    .SetFG_ITP(row("FG_ITP" & s), i)
                    .SetFG_RA(row("FG_RA" & s), i)
                    .SetFG_COR(row("FG_COR" & s), i)
                    .SetFG_ATB(row("FG_ATB" & s), i)
                    .SetScoring(row("Scoring" & s), i)
                    .SetPassing(row("Passing" & s), i)
                    .SetHandling(row("Handling" & s), i)
                    .SetOReb(row("OReb" & s), i)
                    .SetDReb(row("DReb" & s), i)
                    .SetBlock(row("Block" & s), i)
                    .SetSteal(row("Steal" & s), i)
                    .SetDefender(row("Defender" & s), i)
                    .SetDiscipline(row("Discipline" & s), i)
                    .SetDrawFoul(row("DrawFoul" & s), i)
                    .SetBballIQ(row("BBallIQ" & s), i)
                Next i
                .Endurance = row("Endurance")
                .EnduranceMax = 100
                .SubOut = 85
                If CV_ClearInjuries = False Then
                    .TimeInjured = row("TimeInjured")
                    .InjuryID = row("InjuryID")
                End If
                ' A free agent has no contract; one moved out of the league loses his.
                If iTeam > 0 And iTeam < 500 Then
                    .ContractYears = row("ContractYears")
                    .ContractYearsLeft = row("ContractYearsLeft")
                    For i = 1 To 7
                        .SetContractYear(row("ContractYear" & i), i)
                        .SetOptionType(row("OptionYear" & i), i)
                        .ContractValue += .GetContractYear(i)
                    Next i
                    .Exception = row("Exception")
                    .RightsHeld = row("RightsHeld")
                End If
            End With
            PlayerList.Add(p)

            If CV_DeleteData = False And CV_Fictionalize = False And iTeam > 0 And iTeam <= 64 AndAlso row("GP") > 0 Then
                SeasonMark("PPG", p, row("PPG"))
                SeasonMark("APG", p, row("APG"))
                SeasonMark("RPG", p, row("ORPG") + row("DRPG"))
                SeasonMark("BPG", p, row("BPG"))
                SeasonMark("SPG", p, row("SPG"))
            End If
        Next
        dbRoster.Dispose()
    End Sub

    ''' <summary>
    ''' Enters last season's mark in the player's team book, and a pro player's in the league book.
    ''' </summary>
    Private Sub SeasonMark(ByVal sRecord As String, ByVal p As clsPlayer, ByVal dValue As Double)
        UpdateTeamRecord(sRecord, p.GetFirstName, p.GetLastName, League.SeasonID - 1, p.TeamID, dValue, "season", "team")
        If p.TeamID <= 32 Then UpdateTeamRecord(sRecord, p.GetFirstName, p.GetLastName, League.SeasonID - 1, p.TeamID, dValue, "season", "league")
    End Sub

    Private Function OwnStaff(ByVal iID As Integer, ByVal iTeam As Integer) As Boolean
        Return iID > 0 AndAlso NonPlayerList.Item(iID) IsNot Nothing AndAlso NonPlayerList.Item(iID).TeamID = iTeam
    End Function

    ''' <summary>
    ''' An owner trait 1 to 5, weighted 10, 20, 40, 20 and 10 percent as in OwnerChange.
    ''' </summary>
    Private Function OwnerTrait() As Integer
        Dim n As Integer = RandomRange(1, 100)
        If n <= 10 Then Return 1
        If n <= 30 Then Return 2
        If n <= 70 Then Return 3
        If n <= 90 Then Return 4
        Return 5
    End Function

    Private Function NewStat(ByVal iPID As Integer) As clsStat
        NewStat = New clsStat
        With NewStat
            .PlayerID = iPID
            .SetTeam("")
            .MPG = 0 : .FGPct = 0 : .FTPct = 0 : .FG3PPct = 0 : .PPG = 0 : .APG = 0
            .ORPG = 0 : .DRPG = 0 : .RPG = 0 : .SPG = 0 : .BPG = 0 : .TOPG = 0
        End With
    End Function

End Class
