' Builds one generated basketball player for a given country, overall target and team, then
' registers that player in the class's shared league lists. Identity comes first (name, college or
' nation label, photo), then a random position sets height, weight and jersey number, and age sets
' the experience that drives the rating passes. Ratings are built in a fixed order:
' PlayerGenerator, then the position generator, then SetInitialRatings, then up to five
' DevelopPlayer passes. The result either overwrites the first PlayerList entry whose first name
' is "rookie" or is appended with a new ID. In both cases the stats entries at that ID in the
' three stats lists are zeroed, League.TotalPIDs grows by one, and a team roster is extended when
' a team is given.
Partial Public Class CEuroGen

    ''' <summary>
    ''' Reads and changes shared state of the class (PlayerList, CurrentStatsList, DLeagueStatsList,
    ''' PlayoffStatsList, TeamList, League) and queries g_defaultDB for country and college rows.
    ''' The incoming iPos is only used as the variable the position is later drawn into. bInitCreate
    ''' chooses between an older age range with accumulated experience and a younger one with none.
    ''' </summary>
    Private Sub CreateEuroRookie(ByVal iPos As Integer, ByVal iOverall As Integer, ByVal iTeam As Integer, ByVal iCountry As Integer, ByVal bInitCreate As Boolean)
        Dim objPlayer As New clsPlayer

        Dim lngCollegeID As Integer
        Dim iNation As String
        Dim i As Integer
        Dim j As Integer
        Dim tm As Integer
        Dim hasPID As Boolean
        Dim X As Integer
        Dim Z As Integer
        Dim Start As Boolean
        Dim bCreated As Boolean
        Dim lngPlayerID As Integer

        Dim csStat As New clsStat
        Dim tmpSQL As String
        Dim dbTmp As System.Collections.Generic.List(Of Dictionary(Of String, Object))
        Dim breakage As Double
        Dim length As Double
        Dim stress As Double
        Dim natHardiness As Double
        Dim recovery As Double

        dbTmp = New System.Collections.Generic.List(Of Dictionary(Of String, Object))

        ' The country name comes from the Countries row with this Id; if several rows come back
        ' the last one wins, and if none come back iNation is never assigned.
        tmpSQL = "SELECT * FROM Countries WHERE Id = " & iCountry
        dbTmp = g_defaultDB.loadDataListSQL(tmpSQL)
        For Each dRow In dbTmp
            iNation = dRow.Item("Country")
        Next

        With objPlayer

            ' Country Id 1 takes the US path, with a college and US name pools; every other
            ' country uses its own name as the college label and as the key for the name pools.
            If iCountry = 1 Then
                Start = False
                ' Keeps drawing random college Ids until the drawn row has Prestige of at least
                ' 70; only such a row becomes the player's college, so the number of queries
                ' depends on how many colleges in the drawn Id range reach that bar.
                Do While Start = False
                    lngCollegeID = RandomRange(1, 333)
                    tmpSQL = "SELECT SchoolName, Prestige FROM Colleges WHERE Id = " & lngCollegeID
                    dbTmp = g_defaultDB.loadDataListSQL(tmpSQL)
                    ' dbTmp(0) relies on every drawn Id having a row in Colleges.
                    If dbTmp(0).Item("Prestige") >= 70 Then
                        Start = True
                        .SetCollege(dbTmp(0).Item("SchoolName"))
                    End If
                Loop
                .SetFirstName(GetFirstName(True, "US", 0))
                .SetLastName(GetLastName(True, "US"))

                ' Photo file names come from numbered bands: one starts at 1 and runs to BlackEnd,
                ' one starts at 1000, one at 2000. With WhiteEnd = 50, for example, the 1000 band
                ' covers 1000 to 1049. A band count of zero or less falls back to default.png.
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
                ' For non-US players the nation name fills the college field, and the same nation
                ' name selects the name pools.
                .SetCollege(iNation)
                .SetFirstName(GetFirstName(False, iNation, 0))
                .SetLastName(GetLastName(False, iNation))

                ' These three nations draw from the BlackEnd band, China from the AsianEnd band,
                ' and every other nation from the WhiteEnd band.
                If iNation = "Nigeria" Or iNation = "Argentina" Or iNation = "Brazil" Then
                    If BlackEnd > 0 Then
                        .SetPhoto(RandomRange(1, BlackEnd) & ".png")
                    Else
                        .SetPhoto("default.png")
                    End If
                Else
                    If iNation = "China" Then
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

            ' The position is drawn here, whatever iPos was passed in, and this drawn value is
            ' what the generator chain at the end reads.
            iPos = RandomRange(1, 5)
            .Position = iPos

            ' Height is in inches and the display form is feet-inches: for Height = 77, Int(77 /
            ' 12) = 6 and 77 - 72 = 5, giving "6-5". Each position has its own height and weight
            ' bands.
            If iPos = 1 Then
                ' Position 1 has three builds: j = 1 gives the short band, j of 95 or more the
                ' tall band, and any other value the middle band.
                j = RandomRange(1, 100)
                If j = 1 Then
                    .Height = RandomRange(65, 68)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = RandomRange(145, 165)
                Else
                    If j >= 95 Then
                        .Height = RandomRange(76, 78)
                        .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                        .Weight = RandomRange(175, 215)
                    Else
                        .Height = RandomRange(71, 76)
                        .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                        .Weight = RandomRange(155, 195)
                    End If
                End If

            ElseIf iPos = 2 Then
                .Height = RandomRange(74, 80)
                .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                .Weight = RandomRange(185, 225)

            ElseIf iPos = 3 Then
                .Height = RandomRange(77, 82)
                .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                .Weight = RandomRange(195, 235)

            ElseIf iPos = 4 Then
                .Height = RandomRange(80, 83)
                .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                .Weight = RandomRange(215, 255)

            ElseIf iPos = 5 Then
                ' Position 5 uses j of 1 or 2 for a heavier build of up to 89 inches and 305
                ' pounds; otherwise it uses the 81 to 83 inch band.
                j = RandomRange(1, 10)
                If j <= 2 Then
                    .Height = RandomRange(81, 89)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = RandomRange(265, 305)
                Else
                    .Height = RandomRange(81, 83)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = RandomRange(245, 285)
                End If

            End If
            ' Credits start at zero here and are copied into a reused slot later.
            .Credits = 0
            'Set current information
            .Country = iCountry
            .Position = iPos

            ' With bInitCreate the age is drawn from 17 to 31 and the second experience slot is
            ' Age - 17, so age 25 gives 8; otherwise ages 16 to 20 start with zero in both slots.
            ' The second slot later decides how many DevelopPlayer passes run.
            If bInitCreate = True Then
                .Age = RandomRange(17, 31)
                .SetExperience(0, 1)
                .SetExperience((.Age - 17), 2)
            Else
                .Age = RandomRange(16, 20)
                .SetExperience(0, 1)
                .SetExperience(0, 2)
            End If


            hasPID = False

            ' Draws a jersey number from a position-specific range and repeats until JerseyCheck
            ' returns True for the team and number. With iTeam of 0 or less, the first draw is
            ' kept unchecked.
            Do Until hasPID = True
                If .Position = 1 Then
                    tm = RandomRange(1, 25)
                ElseIf .Position = 2 Then
                    tm = RandomRange(1, 25)
                ElseIf .Position = 3 Then
                    tm = RandomRange(15, 45)
                ElseIf .Position = 4 Then
                    tm = RandomRange(30, 55)
                ElseIf .Position = 5 Then
                    tm = RandomRange(40, 55)
                End If
                If iTeam > 0 Then
                    hasPID = JerseyCheck(iTeam, tm)
                Else
                    hasPID = True
                End If
            Loop

            ' The accepted number is stored on objPlayer and later copied into a reused slot as
            ' well.
            .JerseyNum = tm

        End With

        ' The general generator receives Age - 17 (this is -1 for a 16-year-old in the younger
        ' range) and the overall target. The position generator, SetInitialRatings and the
        ' training passes then run on its output in that order.
        PlayerGenerator((objPlayer.Age - 17), objPlayer, iOverall)

        ' Any iPos other than 1 to 4 goes to CGenerator.
        If iPos = 1 Then
            PGGenerator(objPlayer)
        ElseIf iPos = 2 Then
            SGGenerator(objPlayer)
        ElseIf iPos = 3 Then
            SFGenerator(objPlayer)
        ElseIf iPos = 4 Then
            PFGenerator(objPlayer)
        Else
            CGenerator(objPlayer)
        End If

        '2nd Phase Apply
        SetInitialRatings(objPlayer)
        'Apply training
        If objPlayer.GetExperience(2) > 0 Then
            ' Runs one DevelopPlayer pass per year in the second experience slot, capped at five.
            ' Experience 8 (age 25) gives five passes and experience 2 (age 19) gives two;
            ' iterations past five do nothing.
            For X = 1 To objPlayer.GetExperience(2)
                If X <= 5 Then
                    DevelopPlayer(objPlayer)
                End If
            Next X
        End If
        'Set General Characteristics
        With objPlayer
            ' Resets career, award, contract and event fields so the new player starts with a
            ' blank record; these are the values stored when no rookie slot is reused.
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
            ' Destiny is chosen once here and copied into a reused slot below, so both paths keep
            ' the same draw.
            .Destiny = ChooseDestiny()
            .DraftPick = 0
            .DraftRound = 0
            .DraftYear = 0
            .DunkContestant = False
            .DunkScore1 = 0
            .DunkScore2 = 0
            ' This Endurance of 100 is replaced by the age and weight formula in both storage
            ' paths, while EnduranceMax stays at 100.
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
            .NinetyDayNoTrade = False
            .PlayerOfGame = 0
            .PlayerOfMonth = 0
            .PlayerOfWeek = 0
            .Rhythm = 0
            .RookieOfMonth = 0
            .RookieOptionAvailable = False
            .RookieOptionTaken = False
            .RookieReserve = False
            .RookieStarter = False
            ' Contract years and option types use indexes 1 to 7, and all of them are zeroed.
            For Z = 1 To 7
                .SetContractYear(0, Z)
                .SetOptionType(0, Z)
            Next Z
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
            ' TeamID is later read back through objPlayer.TeamID when a slot is reused.
            .TeamID = iTeam
            .ThirtyDayNoTrade = False
            .ThreeContestant = False
            .ThreeScore1 = 0
            .ThreeScore2 = 0
            .TimeInjured = 0
            .TitlesWon = 0
            .TradeBlock = False
            ' The unique ID comes from ChooseUnique, based on the generated first and last names.
            .SetUniqueID(ChooseUnique(CStr(.GetFirstName), CStr(.GetLastName)))
            .OwnedBy = 0
            .MonthG = 0
            .MonthScore = 0
            .WeekG = 0
            .WeekScore = 0
            .DoubleDoubles = 0
            .TripleDoubles = 0
        End With


        ' Looks for a reusable entry: the first player in PlayerList whose first name is "rookie"
        ' is overwritten in place and keeps its PlayerID, so no stats entries are added for it.
        ' bCreated starts False from its declaration because nothing sets it before this loop.
        ' PlayerList is read with indexes 1 to Count.
        Start = False
        For X = 1 To PlayerList.Count
            If PlayerList.Item(X).GetFirstName = "rookie" Then
                bCreated = True

                lngPlayerID = PlayerList.Item(X).PlayerID

                With PlayerList.Item(X)
                    ' Every field that matters is reassigned from objPlayer or reset, because the
                    ' existing object still holds its earlier occupant's data; any field left out
                    ' of this block keeps its old value.
                    .Age = objPlayer.Age
                    .AllStarReserve = False
                    .AllStarStarter = False
                    .AttitudeC = 100
                    .AttitudeO = 100
                    .AttitudeT = 100
                    .BirdYears = 0
                    .BreakdownAge = 0
                    .CareerAssists = 0
                    .CareerBlocks = 0
                    .CareerPoints = 0
                    .CareerRebounds = 0
                    .CareerSteals = 0
                    .CanBeExtended = False
                    .BoomYear = objPlayer.BoomYear
                    .BustYear = objPlayer.BustYear
                    .ChancesLeft = 0
                    ' Drops the previous occupant's game stats list rather than clearing its
                    ' items.
                    .clsGameStatsList = Nothing
                    .Consistency = objPlayer.Consistency
                    .ContractValue = 0
                    .ContractYears = 0
                    .ContractYearsLeft = 0
                    .ContractPitch = 0
                    .Country = objPlayer.Country
                    .Credits = objPlayer.Credits
                    .CurrentDemand = 0
                    .DayInjured = 0
                    .DaysLeftUntilTradeable = 0
                    .DepthC = objPlayer.DepthC
                    .DepthPF = objPlayer.DepthPF
                    .DepthPG = objPlayer.DepthPG
                    .DepthSF = objPlayer.DepthSF
                    .DepthSG = objPlayer.DepthSG
                    .Destiny = objPlayer.Destiny
                    .DraftPick = 0
                    .DraftRound = 0
                    .DraftYear = 0
                    .DunkContestant = False
                    .DunkScore1 = 0
                    .DunkScore2 = 0
                    .Durability = objPlayer.Durability
                    .Exception = False
                    .Greed = objPlayer.Greed
                    .HallOfFame = False
                    .Height = objPlayer.Height
                    .HighAssists = 0
                    .HighBlocks = 0
                    .HighPoints = 0
                    .HighRebounds = 0
                    .HighSteals = 0
                    .Inactive = False
                    .InjuryID = 0
                    .IsRFA = False
                    .JerseyNum = objPlayer.JerseyNum
                    .LastTeamID = 0
                    .Loyalty = objPlayer.Loyalty
                    .MinimumAccepting = 0
                    .MinimumRaise = 0
                    .MinimumYears = 0
                    .MonthG = 0
                    .MonthScore = 0
                    .Motivation = 100
                    .NinetyDayNoTrade = False
                    .NotTradeable = False
                    .OwnedBy = 0
                    .Personality = objPlayer.Personality
                    .PlayerOfGame = 0
                    .PlayerOfMonth = 0
                    .PlayerOfWeek = 0
                    .PlayForWinner = objPlayer.PlayForWinner
                    .PlayingTime = objPlayer.PlayingTime
                    .Position = objPlayer.Position
                    .RaiseDemand = 0
                    .Rhythm = 0
                    .RookieOfMonth = 0
                    .RookieOptionAvailable = False
                    .RookieOptionTaken = False
                    .RookieReserve = False
                    .RookieStarter = False
                    .SetCollege(objPlayer.GetCollege)
                    For Z = 1 To 7
                        .SetContractYear(0, Z)
                        .SetOptionType(0, Z)
                    Next Z
                    .SetDisplayHeight(objPlayer.GetDisplayHeight)
                    For Z = 1 To 2
                        .SetExperience(objPlayer.GetExperience(Z), Z)
                    Next Z
                    ' Names are copied before SetUniqueID below, which reads this entry's own name
                    ' getters. Moving that call above these lines would derive the ID from the old
                    ' name.
                    .SetFirstName(objPlayer.GetFirstName)
                    .SetLastName(objPlayer.GetLastName)
                    .SetPhoto(objPlayer.GetPhoto)
                    .DunkRate = objPlayer.DunkRate
                    .RARate = objPlayer.RARate
                    ' Each rating keeps two slots, 1 and 2, and both are copied so the reused
                    ' entry matches the generated player exactly.
                    For Z = 1 To 2
                        .SetBballIQ(objPlayer.GetBballIQ(Z), Z)
                        .SetBlock(objPlayer.GetBlock(Z), Z)
                        .SetDefender(objPlayer.GetDefender(Z), Z)
                        .SetDiscipline(objPlayer.GetDiscipline(Z), Z)
                        .SetDrawFoul(objPlayer.GetDrawFoul(Z), Z)
                        .SetDReb(objPlayer.GetDReb(Z), Z)
                        .SetFG_RA(objPlayer.GetFG_RA(Z), Z)
                        .SetFG_ITP((objPlayer.GetFG_ITP(Z)), Z)
                        .SetFG_MID((objPlayer.GetFG_MID(Z)), Z)
                        .SetFG_COR(objPlayer.GetFG_COR(Z), Z)
                        .SetFG_ATB(objPlayer.GetFG_ATB(Z), Z)
                        .SetFT(objPlayer.GetFT(Z), Z)
                        .SetHandling(objPlayer.GetHandling(Z), Z)
                        .SetOReb(objPlayer.GetOReb(Z), Z)
                        .SetPassing(objPlayer.GetPassing(Z), Z)
                        .SetPrefDriveKick(objPlayer.GetPrefDriveKick(Z), Z)
                        .SetPrefDriveShot(objPlayer.GetPrefDriveShot(Z), Z)
                        .SetPrefPass(objPlayer.GetPrefPass(Z), Z)
                        .SetPrefCS(objPlayer.GetPrefCS(Z), Z)
                        .SetPrefPullUp(objPlayer.GetPrefPullUp(Z), Z)
                        .SetPrefPostUp(objPlayer.GetPrefPostUp(Z), Z)
                        .SetScoring(objPlayer.GetScoring(Z), Z)
                        .SetSteal(objPlayer.GetSteal(Z), Z)
                    Next Z
                    ' Scouting credits and potential use slots 1 to 4; they are zeroed so no
                    ' earlier scouting carries over.
                    For Z = 1 To 4
                        .SetScoutedCredits(0, Z)
                        .SetScoutedPotential(0, Z)
                    Next Z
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
                    .TeamID = objPlayer.TeamID
                    .ThirtyDayNoTrade = False
                    .ThreeContestant = False
                    .ThreeScore1 = 0
                    .ThreeScore2 = 0
                    .TimeInjured = 0
                    .TitlesWon = 0
                    .TradeBlock = False
                    .SetUniqueID(ChooseUnique(CStr(.GetFirstName), CStr(.GetLastName)))
                    .WeekG = 0
                    .WeekScore = 0
                    .Weight = objPlayer.Weight
                    .WorkEthic = objPlayer.WorkEthic
                    .YearsDemand = 0
                    .DoubleDoubles = 0
                    .TripleDoubles = 0

                    ' Endurance combines age terms and a weight term. For Age 20 and Weight 200:
                    ' breakage ≈ 0.843, length ≈ 5.056, stress ≈ 8.517, natHardiness ≈ 0.230 and
                    ' recovery ≈ -2.453. The bracket is then about 8.972 - 8.517 + 0.230 + 2.453 ≈
                    ' 3.138, so Endurance = Int(96.86) = 96. Below age 18 breakage is negative,
                    ' and a weight above 265 makes recovery positive, which raises Endurance.
                    breakage = ((.Age - 18) / 18) * (.Age / 29) * 11 ' increase as age passes
                    length = ((40 - .Age) / 18) * (26 / .Age) * 3.5 ' shrink as age passes
                    stress = (length - 1) * (21 / .Age) * 2
                    natHardiness = (breakage / 11) * 3
                    recovery = ((.Weight - 265) / 265) * 10
                    .Endurance = Int(100 - (((breakage + length) * (breakage / 11 + length / 3.5)) - stress + natHardiness - recovery))
                    .EnduranceMax = 100

                End With
            End If
            ' Setting X to the count makes Next step past the end, so only the first "rookie"
            ' entry found is reused.
            If bCreated = True Then
                X = PlayerList.Count
            End If
        Next X

        ' A new player gets ID Count + 1, so IDs match positions in PlayerList. The stats blocks
        ' below index the three stats lists by that same ID, which relies on each list keeping the
        ' same length as PlayerList.
        If bCreated = False Then
            lngPlayerID = PlayerList.Count + 1
            objPlayer.PlayerID = lngPlayerID

            ' The same endurance formula as in the reused-slot branch is applied to objPlayer
            ' before it is stored.
            breakage = ((objPlayer.Age - 18) / 18) * (objPlayer.Age / 29) * 11 ' increase as age passes
            length = ((40 - objPlayer.Age) / 18) * (26 / objPlayer.Age) * 3.5 ' shrink as age passes
            stress = (length - 1) * (21 / objPlayer.Age) * 2
            natHardiness = (breakage / 11) * 3
            recovery = ((objPlayer.Weight - 265) / 265) * 10
            objPlayer.Endurance = Int(100 - (((breakage + length) * (breakage / 11 + length / 3.5)) - stress + natHardiness - recovery))

            ' objPlayer itself is added, so it becomes the list entry that later code reads and
            ' changes.
            PlayerList.Add(objPlayer)

            ' A separate clsStat is created for each list so the three entries do not share one
            ' object.
            csStat = New clsStat
            csStat.PlayerID = lngPlayerID
            CurrentStatsList.Add(csStat)
            csStat = New clsStat
            csStat.PlayerID = lngPlayerID
            DLeagueStatsList.Add(csStat)
            csStat = New clsStat
            csStat.PlayerID = lngPlayerID
            PlayoffStatsList.Add(csStat)
        End If

        ' This runs for both branches: for a reused slot it clears the previous occupant's totals,
        ' and for a new player it fills the entry just added. Shot location counters use indexes 1
        ' to 16.
        With CurrentStatsList.Item(lngPlayerID)
            .APG = 0
            .Assists = 0
            .Blocks = 0
            .BPG = 0
            .DoubleDoubles = 0
            .DQ = 0
            .DRebs = 0
            .DrivesFaced = 0
            .DrivesStopped = 0
            .dRPG = 0
            .Ejections = 0
            .FG3PA = 0
            .FG3PM = 0
            .FG3PPct = 0
            .FGA = 0
            .FGM = 0
            .FGPct = 0
            .Fouls = 0
            .FTA = 0
            .FTM = 0
            .FTPct = 0
            .G = 0
            .GS = 0
            .Minutes = 0
            .MPG = 0
            .OffFloor = 0
            .OnFloor = 0
            .ORebs = 0
            .ORPG = 0
            .PlayerID = lngPlayerID
            .Points = 0
            .PointsAllowed = 0
            .PPG = 0
            .RPG = 0
            .SeasonID = 0
            .ShotsFaced = 0
            .SPG = 0
            .Steals = 0
            .SetTeam(0)
            .Techs = 0
            .TOForced = 0
            .TOPG = 0
            .Touches = 0
            .TripleDoubles = 0
            .Turnovers = 0
            For Z = 1 To 16
                .SetFGLocA(0, Z)
                .SetFGLocM(0, Z)
            Next Z
        End With

        ' The same reset is applied to the D-League stats entry at this ID, with the same 16
        ' shot-location slots.
        With DLeagueStatsList.Item(lngPlayerID)
            .APG = 0
            .Assists = 0
            .Blocks = 0
            .BPG = 0
            .DoubleDoubles = 0
            .DQ = 0
            .DRebs = 0
            .DrivesFaced = 0
            .DrivesStopped = 0
            .dRPG = 0
            .Ejections = 0
            .FG3PA = 0
            .FG3PM = 0
            .FG3PPct = 0
            .FGA = 0
            .FGM = 0
            .FGPct = 0
            .Fouls = 0
            .FTA = 0
            .FTM = 0
            .FTPct = 0
            .G = 0
            .GS = 0
            .Minutes = 0
            .MPG = 0
            .OffFloor = 0
            .OnFloor = 0
            .ORebs = 0
            .ORPG = 0
            .PlayerID = lngPlayerID
            .Points = 0
            .PointsAllowed = 0
            .PPG = 0
            .RPG = 0
            .SeasonID = 0
            .ShotsFaced = 0
            .SPG = 0
            .Steals = 0
            .SetTeam(0)
            .Techs = 0
            .TOForced = 0
            .TOPG = 0
            .Touches = 0
            .TripleDoubles = 0
            .Turnovers = 0
            For Z = 1 To 16
                .SetFGLocA(0, Z)
                .SetFGLocM(0, Z)
            Next Z
        End With

        ' The same reset is applied to the playoff stats entry at this ID, so all three lists hold
        ' zeroed rows for the player.
        With PlayoffStatsList.Item(lngPlayerID)
            .APG = 0
            .Assists = 0
            .Blocks = 0
            .BPG = 0
            .DoubleDoubles = 0
            .DQ = 0
            .DRebs = 0
            .DrivesFaced = 0
            .DrivesStopped = 0
            .dRPG = 0
            .Ejections = 0
            .FG3PA = 0
            .FG3PM = 0
            .FG3PPct = 0
            .FGA = 0
            .FGM = 0
            .FGPct = 0
            .Fouls = 0
            .FTA = 0
            .FTM = 0
            .FTPct = 0
            .G = 0
            .GS = 0
            .Minutes = 0
            .MPG = 0
            .OffFloor = 0
            .OnFloor = 0
            .ORebs = 0
            .ORPG = 0
            .PlayerID = lngPlayerID
            .Points = 0
            .PointsAllowed = 0
            .PPG = 0
            .RPG = 0
            .SeasonID = 0
            .ShotsFaced = 0
            .SPG = 0
            .Steals = 0
            .SetTeam(0)
            .Techs = 0
            .TOForced = 0
            .TOPG = 0
            .Touches = 0
            .TripleDoubles = 0
            .Turnovers = 0
            For Z = 1 To 16
                .SetFGLocA(0, Z)
                .SetFGLocM(0, Z)
            Next Z
        End With

        ' TotalPIDs grows in both branches, including when an existing slot was reused and
        ' PlayerList did not grow.
        League.TotalPIDs = League.TotalPIDs + 1

        'Add to team's roster
        If iTeam > 0 Then
            ' NumPlayers is incremented first and the new count becomes the roster slot index, so
            ' slots fill upward from 1. Swapping these two lines would overwrite the last filled
            ' slot.
            TeamList.Item(iTeam).NumPlayers = TeamList.Item(iTeam).NumPlayers + 1
            TeamList.Item(iTeam).SetCurrentPlayers(lngPlayerID, TeamList.Item(iTeam).NumPlayers)
        End If

    End Sub

End Class
