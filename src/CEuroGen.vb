' Generates fictional players and either places them on teams or leaves them unattached.
' FictionalEuroPlayers runs only during initial creation: for each team ID from 65 to 136 it fills
' the roster up to twelve, then adds five unattached players from that team's country.
' MakeEuroRookies tops up one team's roster through CreateEuroRookie. CreateEuro builds each
' clsPlayer from its country, position and age, then rates and develops it. It appends the player
' to the shared PlayerList, bumps League.TotalPIDs and, when a team is given, records the player
' in that team's roster slots.
Partial Public Class CEuroGen
    Private lCreditsAvail As Integer
    Private lTotalCredits As Integer
    Private dPointsAvail As Double
    Private iPctUsed As Integer
    Private iSourceChosen As Integer
    Private iSourceCount As Integer
    Private bSourceOK As Boolean
    Private iSourceRange As Integer

    ''' <summary>
    ''' When bInitCreate is False nothing is created.
    ''' </summary>
    Sub FictionalEuroPlayers(bInitCreate As Boolean)
        Dim yeah As Integer
        Dim pass As Integer
        Dim pos As Integer

        If bInitCreate Then
            ' Covers 72 team IDs, 65 through 136 inclusive.
            For yeah = 65 To 136
                For pass = 1 To 2
                    For pos = 1 To 5
                        ' The count is rechecked before every call because CreateEuro increments
                        ' NumPlayers, so this pass stops adding once a roster reaches twelve,
                        ' after at most ten players.
                        If TeamList.Item(yeah).NumPlayers < 12 Then
                            CreateEuro(pos, TeamList.Item(yeah).Overall, yeah, TeamList.Item(yeah).Country, bInitCreate)
                        End If
                    Next
                Next
                ' Country 1 sends CreateEuro down the branch that picks a college, US names and a
                ' photo without checking the country name.
                For pass = 1 To 2
                    If TeamList.Item(yeah).NumPlayers < 12 Then
                        CreateEuro(RandomRange(1, 5), TeamList.Item(yeah).Overall, yeah, 1, bInitCreate)
                    End If
                Next
                ' Team 0 with overall 10 creates an unattached player: no jersey check and no
                ' roster update, but the player still gets the team's country.
                For pass = 1 To 5
                    CreateEuro(pass, 10, 0, TeamList.Item(yeah).Country, bInitCreate)
                Next
            Next
        End If


    End Sub
    Sub MakeEuroRookies(iTeam As Integer)
        Dim numToAdd As Integer
        Dim junk As Integer
        Dim ahh As Integer
        ' Fifteen players adds none, fourteen adds one, and any other count, including above
        ' fifteen, adds two.
        If TeamList.Item(iTeam).NumPlayers = 15 Then
            numToAdd = 0
        ElseIf TeamList.Item(iTeam).NumPlayers = 14 Then
            numToAdd = 1
        Else
            numToAdd = 2
        End If
        For ahh = 1 To numToAdd
            junk = RandomRange(1, 5)
            CreateEuroRookie(junk, TeamList.Item(iTeam).Overall, iTeam, TeamList.Item(iTeam).Country, False)
        Next
        ' Odd team IDs also produce one unattached rookie of the team's country with overall 10.
        If IsOdd(iTeam) Then
            junk = RandomRange(1, 5)
            CreateEuroRookie(junk, 10, 0, TeamList.Item(iTeam).Country, False)
        End If
    End Sub
    Private Sub CreateEuro(iPos As Integer, iOverall As Integer, iTeam As Integer, iCountry As Integer, bInitCreate As Boolean)
        Dim p As clsPlayer = New clsPlayer
        Dim height As Integer
        Dim which As Integer
        Dim yr As Integer
        Dim cname As String
        Dim junk As Boolean
        Dim country As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))
        ' Expects the Countries table to return a row for iCountry, since country(0) is read at
        ' once. The country name drives the college, the name pools and the photo choice.
        country = g_defaultDB.loadDataListSQL("SELECT * FROM Countries WHERE Id = " & iCountry)
        cname = country(0).Item("Country")
        With p
            If iCountry = 1 Then
                ' Draws college IDs from 1 to 333 until one has Prestige of at least 70, reusing
                ' the country list for the result. junk starts False, so the loop always runs at
                ' least once.
                While Not junk
                    height = RandomRange(1, 333)
                    country = g_defaultDB.loadDataListSQL("SELECT SchoolName, Prestige FROM Colleges WHERE Id = " & height)
                    If country(0).Item("Prestige") >= 70 Then
                        junk = True
                        .SetCollege(country(0).Item("SchoolName"))
                    End If
                End While
                .SetFirstName(GetFirstName(True, "US", 0))
                .SetLastName(GetLastName(True, "US"))
                ' Rolls above 70 take the pool numbered from 1; the rest take the pool numbered
                ' from 1000. For example, a WhiteEnd of 50 gives the bounds 1000 and 1049. An
                ' empty pool falls back to default.png.
                If RandomRange(1, 100) > 70 Then
                    If BlackEnd > 0 Then
                        .SetPhoto(RandomRange(1, BlackEnd) & ".png")
                    Else
                        .SetPhoto("default.png")
                    End If
                Else
                    If WhiteEnd > 0 Then
                        .SetPhoto(RandomRange(1000, 999 + WhiteEnd) & ".png")
                    Else
                        .SetPhoto("default.png")
                    End If
                End If
            Else
                ' Non-US players list their country name as their college.
                .SetCollege(cname)
                .SetFirstName(GetFirstName(False, cname, 0))
                .SetLastName(GetLastName(False, cname))
                If cname = "Nigeria" Or cname = "Argentina" Or cname = "Brazil" Then
                    If BlackEnd > 0 Then
                        .SetPhoto(RandomRange(1, BlackEnd) & ".png")
                    Else
                        .SetPhoto("default.png")
                    End If
                Else
                    ' Chinese players draw from the pool numbered from 2000.
                    If cname = "China" Then
                        If AsianEnd > 0 Then
                            .SetPhoto(RandomRange(2000, 1999 + AsianEnd) & ".png")
                        Else
                            .SetPhoto("default.png")
                        End If
                    Else
                        If WhiteEnd > 0 Then
                            .SetPhoto(RandomRange(1000, 999 + WhiteEnd) & ".png")
                        Else
                            .SetPhoto("default.png")
                        End If
                    End If
                End If
            End If
            .Position = iPos
            'generate the right height & weight for the position
            If iPos = 1 Then
                ' For point guards, a roll of 1 makes a small player and 95 to 100 makes a tall
                ' one. Everything else gets the normal range.
                which = RandomRange(1, 100)
                If which = 1 Then
                    .Height = RandomRange(65, 68)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = RandomRange(145, 165)
                ElseIf which >= 95 Then
                    .Height = RandomRange(76, 78)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = RandomRange(175, 215)
                Else
                    .Height = RandomRange(71, 76)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = RandomRange(155, 195)
                End If
            ElseIf iPos = 2 Then
                .Height = RandomRange(74, 80)
                .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                .Weight = RandomRange(185, 225)
            ElseIf iPos = 3 Then
                .Height = RandomRange(77, 82)
                .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                .Weight = RandomRange(195, 235)
            ElseIf iPos = 4 Then
                .Height = RandomRange(80, 83)
                .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                .Weight = RandomRange(215, 255)
            ElseIf iPos = 5 Then
                ' For centers, rolls of 1 or 2 out of 10 give the wider height range and the
                ' heavier weights.
                which = RandomRange(1, 10)
                If which <= 2 Then
                    .Height = RandomRange(81, 89)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = RandomRange(265, 305)
                Else
                    .Height = RandomRange(81, 83)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    .Weight = RandomRange(245, 285)
                End If
            End If
            .Credits = 0
            .Country = iCountry
            .Position = iPos
            ' Slot 2 of experience is the number of years past the starting age: 17 for non-US
            ' players and 21 for country 1. A 25-year-old non-US player gets 8. Non-initial
            ' players are 16 to 20 with no experience.
            If bInitCreate Then
                .SetExperience(0, 1)
                If .Country > 1 Then
                    .Age = RandomRange(17, 31)
                    .SetExperience(.Age - 17, 2)
                Else
                    .Age = RandomRange(21, 31)
                    .SetExperience(.Age - 21, 2)
                End If
            Else
                .Age = RandomRange(16, 20)
                .SetExperience(0, 1)
                .SetExperience(0, 2)
            End If
            ' Draws jersey numbers from a range set by position until JerseyCheck accepts one for
            ' the team. Unattached players keep the first draw.
            Dim z As Integer = 0
            junk = False
            Do While Not junk
                If .Position = 1 Then
                    z = RandomRange(1, 25)
                ElseIf .Position = 2 Then
                    z = RandomRange(1, 25)
                ElseIf .Position = 3 Then
                    z = RandomRange(15, 45)
                ElseIf .Position = 4 Then
                    z = RandomRange(30, 55)
                ElseIf .Position = 5 Then
                    z = RandomRange(40, 55)
                End If
                If iTeam > 0 Then
                    junk = modJerseyCheck.JerseyCheck(iTeam, z)
                Else
                    junk = True
                End If
            Loop
            .JerseyNum = z
        End With
        ' The first argument is age minus 17, so 22 gives 5. Any position other than 1 to 4 is
        ' rated as a center.
        PlayerGenerator(p.Age - 17, p, iOverall)
        If iPos = 1 Then
            PGGenerator(p)
        ElseIf iPos = 2 Then
            SGGenerator(p)
        ElseIf iPos = 3 Then
            SFGenerator(p)
        ElseIf iPos = 4 Then
            PFGenerator(p)
        Else
            CGenerator(p)
        End If
        SetInitialRatings(p)
        ' DevelopPlayer runs once for each year in experience slot 2, capped at five calls. Eight
        ' years therefore gives five calls.
        If p.GetExperience(2) > 0 Then
            For yr = 1 To p.GetExperience(2)
                If yr <= 5 Then
                    DevelopPlayer(p)
                End If
            Next
        End If
        ' Clears contract, award, stat, injury, training and trade state so that the new player
        ' starts blank.
        With p
            .AllStarReserve = False
            .AllStarStarter = False
            .AttitudeC = 100
            .AttitudeO = 100
            .AttitudeT = 100
            .BirdYears = 0
            .BoomYear = 0
            .BustYear = 0
            .CareerAssists = 0
            .CareerBlocks = 0
            .CareerPoints = 0
            .CareerRebounds = 0
            .CareerSteals = 0
            .CanBeExtended = False
            .ChancesLeft = 0
            .ContractValue = 0
            .ContractYears = 0
            .ContractYearsLeft = 0
            .ContractPitch = 0
            .CurrentDemand = 0
            .DayInjured = 0
            .DaysLeftUntilTradeable = 0
            .Destiny = ChooseDestiny()
            .DraftPick = 0
            .DraftRound = 0
            .DraftYear = 0
            .DunkContestant = False
            .DunkScore1 = 0
            .DunkScore2 = 0
            .Endurance = 100
            .EnduranceMax = 100
            .Exception = False
            .HighAssists = 0
            .HighBlocks = 0
            .HighPoints = 0
            .HighRebounds = 0
            .HighSteals = 0
            .InjuryID = 0
            .IsRFA = False
            .Inactive = False
            .LastTeamID = 0
            .Motivation = 100
            .NinetyDayNoTrade = False
            ' The ID is the next index in PlayerList and must be set before the Add below, so IDs
            ' follow list order.
            .PlayerID = PlayerList.Count() + 1
            .PlayerOfGame = 0
            .PlayerOfMonth = 0
            .PlayerOfWeek = 0
            .RightsHeld = 0
            .Rhythm = 0
            .RookieOfMonth = 0
            .RookieOptionAvailable = False
            .RookieOptionTaken = False
            .RookieReserve = False
            .RookieStarter = False
            ' Reuses height as the index over the seven contract and option slots.
            For height = 1 To 7
                .SetContractYear(0, height)
                .SetOptionType(0, height)
            Next
            .SixtyDayNoTrade = False
            .SophReserve = False
            .SophStarter = False
            .SubOut = 85
            .TC_3PT = 0
            .TC_Agility = 0
            .TC_FGD = 0
            .TC_FGI = 0
            .TC_FGJ = 0
            .TC_FreeTime = 0
            .TC_FT = 0
            .TC_WeightTrain = 0
            .TeamID = iTeam
            .ThirtyDayNoTrade = False
            .ThreeContestant = False
            .ThreeScore1 = 0
            .ThreeScore2 = 0
            .TimeInjured = 0
            .TitlesWon = 0
            .TradeBlock = False
            ' Only players created after the initial pass get a unique ID from their name.
            If Not bInitCreate Then
                .SetUniqueID(ChooseUnique(.GetFirstName, .GetLastName))
            End If
            .OwnedBy = 0
            .MonthG = 0
            .MonthScore = 0
            .WeekG = 0
            .WeekScore = 0
            .DoubleDoubles = 0
            .TripleDoubles = 0
        End With
        PlayerList.Add(p)
        League.TotalPIDs += 1
        ' The incremented count is the roster slot index, so a team at 11 players stores the new
        ' ID in slot 12. That growth is what the NumPlayers checks in the callers see.
        If iTeam > 0 Then
            TeamList.Item(iTeam).NumPlayers += 1
            TeamList.Item(iTeam).SetCurrentPlayers(p.PlayerID, TeamList.Item(iTeam).NumPlayers)
        End If
    End Sub

End Class
