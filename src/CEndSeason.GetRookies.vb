' Moves players into the draft pool at season end. It takes players flagged for the next draft off
' their teams, turns each generated rookie into a player record with fresh stats, and may pull
' young players with Country above 1 from teams above 64 into the same pool. Every pool player
' gets TeamID 500, and his contract, award, training and counter fields are reset. Each rookie
' first takes over a placeholder player whose first name is "rookie"; only when none is left is a
' new player appended, together with rows in CurrentStatsList, DLeagueStatsList and
' PlayoffStatsList under the same ID. Team cleanup always runs while TeamID still names the old
' team, before it becomes 500.
Imports System.Data.SQLite
Imports ElectricUI.Au

Partial Public Class CEndSeason
    ''' <summary>
    ''' Runs four passes in a fixed order: release draft-flagged players, write rookies into
    ''' PlayerList and the stats lists, optionally import college stats, then roll foreign
    ''' declarations. PlayerList, TeamList and RookieList are walked with Item from 1 to Count. The
    ''' stats lists are read at position PlayerID, so they must stay aligned with PlayerList for the
    ''' per-rookie seeding to reach the right rows.
    ''' </summary>
    Private Sub GetRookies()
        Dim x As Integer
        Dim i As Integer
        Dim z As Integer
        Dim a As Integer
        ' ID of the player row the current rookie ends up in, whether reused or appended; it also
        ' serves as the index into all three stats lists.
        Dim newPID As Integer
        Dim newPlayer As clsPlayer
        Dim newstat As New clsStat
        ' Set when a "rookie" placeholder was taken over for the current rookie; it decides
        ' between that path and appending a new player.
        Dim pidEx As Boolean
        Dim dice As Integer
        ' Set only when a player's declaration roll succeeds in the last pass; it gates the notice
        ' and the team cleanup.
        Dim newForeignPExists As Boolean
        Dim oparameters As New List(Of DataAccess.insertParameterSQLite)
        Dim omessage As String
        Dim ocommand As String
        Dim inc As Integer
        ' The values from potential through ageMult are scratch terms of the endurance formula;
        ' each run overwrites them, so nothing carries between players.
        Dim potential As Double
        Dim exp As Double
        Dim expMax As Double
        Dim incBonus As Double
        Dim incRate As Double
        Dim ageMult As Double

        ' First pass: each player flagged InNextDraft is released from his team and reset as a
        ' draft entrant.
        For i = 1 To PlayerList.Count
            If PlayerList.Item(i).InNextDraft = True Then
                With PlayerList.Item(i)
                    ' Only TeamID 33 through 64 gets roster cleanup; any other team ID skips
                    ' straight to the field resets. The team is found through .TeamID, so this
                    ' block must run before TeamID is set to 500 further down.
                    If .TeamID > 32 And .TeamID <= 64 Then
                        ' Every one of the 15 depth-chart slots is checked, so a player listed
                        ' more than once is cleared from each slot.
                        For z = 1 To 15
                            If TeamList.Item(.TeamID).GetDepthChart(z) = .PlayerID Then
                                TeamList.Item(.TeamID).SetDepthChart(0, z)
                            End If
                        Next
                        ' Compacts the 20-slot roster: later slots shift left one place and slot
                        ' 20 becomes 0. Example: a player in slot 3 sees slots 4 to 20 move into 3
                        ' to 19.
                        For z = 1 To 20
                            If TeamList.Item(.TeamID).GetCurrentPlayers(z) = .PlayerID Then
                                'swap out possible guy on current DL with dead space that will be replaced later.
                                TeamList.Item(.TeamID).NumPlayers -= 1
                                ' This reads Inactive before the reset below sets it to False;
                                ' reversing the order would never decrement NumInactive.
                                If .Inactive = True Then
                                    TeamList.Item(.TeamID).NumInactive -= 1
                                End If
                                For a = z To 19
                                    TeamList.Item(.TeamID).SetCurrentPlayers(TeamList.Item(.TeamID).GetCurrentPlayers(a + 1), a)
                                Next
                                TeamList.Item(.TeamID).SetCurrentPlayers(0, 20)
                                ' Setting the loop variable to 20 makes Next leave the loop, so
                                ' only the first matching slot is removed and the counts drop
                                ' once.
                                z = 20
                            End If
                        Next
                        ' Every cell of the 5 by 26 SubMatrix that holds this player is set to 0.
                        For z = 1 To 5
                            For a = 1 To 26
                                If TeamList.Item(.TeamID).GetSubMatrix(z, a) = .PlayerID Then
                                    TeamList.Item(.TeamID).SetSubMatrix(0, z, a)
                                End If
                            Next
                        Next
                        ' LastTeamID is zeroed only for players that went through the roster
                        ' cleanup.
                        .LastTeamID = 0
                    End If
                    ' From here the resets apply to every flagged player, whatever his team:
                    ' attitudes and motivation go to 100, and contract, demand, career and high
                    ' totals, training allocations and trade flags go to zero or False.
                    .AttitudeC = 100
                    .AttitudeO = 100
                    .AttitudeT = 100
                    .CareerAssists = 0
                    .CareerBlocks = 0
                    .CareerPoints = 0
                    .CareerRebounds = 0
                    .CareerSteals = 0
                    .CanBeExtended = False
                    .ContractValue = 0
                    .ContractYears = 0
                    .ContractYearsLeft = 0
                    .ContractPitch = 0
                    .HighAssists = 0
                    .HighBlocks = 0
                    .HighPoints = 0
                    .HighRebounds = 0
                    .HighSteals = 0
                    .Inactive = False
                    .MinimumAccepting = 0
                    .MinimumRaise = 0
                    .MinimumYears = 0
                    .MonthG = 0
                    .MonthScore = 0
                    .Motivation = 100
                    .NinetyDayNoTrade = False
                    .NotTradeable = False
                    .OnTwoWay = False
                    .OwnedBy = 0
                    .RaiseDemand = 0
                    .Rhythm = 0
                    .RightsHeld = 0
                    ' All seven contract-year and option-type slots are cleared together.
                    For z = 1 To 7
                        .SetContractYear(0, z)
                        .SetOptionType(0, z)
                    Next
                    .TC_3PT = 0
                    .TC_Agility = 0
                    .TC_FGD = 0
                    .TC_FGI = 0
                    .TC_FGJ = 0
                    .TC_FreeTime = 0
                    .TC_FT = 0
                    .TC_WeightTrain = 0
                    ' 500 is the pool team ID on every path in this method; clearing InNextDraft
                    ' means a repeat pass over PlayerList skips him.
                    .TeamID = 500
                    .InNextDraft = False
                    .YearsDemand = 0
                End With
            End If
        Next
        ' Second pass: each generated rookie becomes a player row, either by taking over a
        ' placeholder or by appending a new one.
        For i = 1 To RookieList.Count
            With RookieList.Item(i)
                ' The increment changes the RookieList entry itself, and the player row copies the
                ' raised age, which also feeds the endurance formula. Example: a rookie stored at
                ' 20 becomes a 21-year-old player.
                .Age += 1
            End With
            ' TotalPIDs rises once per rookie, whether a placeholder is reused or a player is
            ' appended.
            League.TotalPIDs += 1
            'check if player exists in playerList at Player("rookie")
            pidEx = False
            ' Linear scan; the first player whose first name is exactly "rookie" is taken over.
            For x = 1 To PlayerList.Count
                If PlayerList.Item(x).GetFirstName() = "rookie" Then
                    pidEx = True
                    ' A reused row keeps its existing PlayerID, and that ID indexes the stats rows
                    ' seeded after this loop.
                    newPID = PlayerList.Item(x).PlayerID
                    With PlayerList.Item(x)
                        ' Identity, ratings and personality come from the rookie; contract, award,
                        ' injury, draft and trade fields are reset.
                        .Age = RookieList.Item(i).Age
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

                        ' Boom/bust roll from 1 to 100: 1-5 gives BoomYear 2, 6-10 BustYear 2,
                        ' 11-30 BoomYear 1, 31-50 BustYear 1, and 51 and up neither. The two are
                        ' never both nonzero. Example: a roll of 27 sets BoomYear 1 and BustYear
                        ' 0.
                        dice = ModGlobals.RandomRange(1, 100)
                        If dice <= 5 Then
                            .BoomYear = 2
                            .BustYear = 0
                        ElseIf dice <= 10 Then
                            .BoomYear = 0
                            .BustYear = 2
                        ElseIf dice <= 30 Then
                            .BoomYear = 1
                            .BustYear = 0
                        ElseIf dice <= 50 Then
                            .BoomYear = 0
                            .BustYear = 1
                        Else
                            .BoomYear = 0
                            .BustYear = 0
                        End If
                        .ChancesLeft = 0
                        ' Setting clsGameStatsList to Nothing drops any game log the placeholder
                        ' carried.
                        .clsGameStatsList = Nothing
                        .Consistency = RookieList.Item(i).Consistency
                        .ContractValue = 0
                        .ContractYears = 0
                        .ContractYearsLeft = 0
                        .ContractPitch = 0
                        .Country = RookieList.Item(i).Country
                        .Credits = RookieList.Item(i).Credits
                        .CurrentDemand = 0
                        .DayInjured = 0
                        .DaysLeftUntilTradeable = 0
                        .DepthC = RookieList.Item(i).DepthC
                        .DepthPF = RookieList.Item(i).DepthPF
                        .DepthPG = RookieList.Item(i).DepthPG
                        .DepthSF = RookieList.Item(i).DepthSF
                        .DepthSG = RookieList.Item(i).DepthSG
                        .Destiny = RookieList.Item(i).Destiny
                        ' Draft fields are zeroed; a DraftYear of 0 is also one of the conditions
                        ' the foreign pass uses to pick candidates.
                        .DraftPick = 0
                        .DraftRound = 0
                        .DraftYear = 0
                        .DunkContestant = False
                        .DunkScore1 = 0
                        .DunkScore2 = 0
                        .Durability = RookieList.Item(i).Durability
                        .Exception = False
                        .Greed = RookieList.Item(i).Greed
                        .HallOfFame = False
                        .Height = RookieList.Item(i).Height
                        .HighAssists = 0
                        .HighBlocks = 0
                        .HighPoints = 0
                        .HighRebounds = 0
                        .HighSteals = 0
                        .Inactive = False
                        .InjuryID = 0
                        .IsRFA = False
                        .JerseyNum = 0
                        .LastTeamID = 0
                        .Loyalty = RookieList.Item(i).Loyalty
                        .MinimumAccepting = 0
                        .MinimumRaise = 0
                        .MinimumYears = 0
                        .MonthG = 0
                        .MonthScore = 0
                        .Motivation = 100
                        .NinetyDayNoTrade = False
                        .NotTradeable = False
                        .OnTwoWay = False
                        .OwnedBy = 0
                        .Personality = RookieList.Item(i).Personality
                        .PlayerOfGame = 0
                        .PlayerOfMonth = 0
                        .PlayerOfWeek = 0
                        .PlayForWinner = RookieList.Item(i).PlayForWinner
                        .PlayingTime = RookieList.Item(i).PlayingTime
                        .Position = RookieList.Item(i).Position
                        .RaiseDemand = 0
                        .Rhythm = 0
                        .RightsHeld = 0
                        .RookieOfMonth = 0
                        .RookieOptionAvailable = False
                        .RookieOptionTaken = False
                        .RookieReserve = False
                        .RookieStarter = False
                        .ServiceDays = 0
                        .SetCollege(RookieList.Item(i).GetCollege)
                        For z = 1 To 7
                            .SetContractYear(0, z)
                            .SetOptionType(0, z)
                        Next
                        .SetDisplayHeight(RookieList.Item(i).GetDisplayHeight)
                        ' Both experience slots start at 0.
                        For z = 1 To 2
                            .SetExperience(0, z)
                        Next
                        ' Writing the rookie's name also renames the placeholder, so later rookies
                        ' in this loop no longer match it as "rookie".
                        .SetFirstName(RookieList.Item(i).GetFirstName)
                        .SetLastName(RookieList.Item(i).GetLastName)
                        ' The player's photo comes from the rookie's GetEndPhoto.
                        .SetPhoto(RookieList.Item(i).GetEndPhoto)
                        .DunkRate = RookieList.Item(i).DunkRate
                        .RARate = RookieList.Item(i).RARate
                        ' Each rating has two slots, and for every rating listed both are copied
                        ' one to one from the rookie.
                        For z = 1 To 2
                            .SetBballIQ(RookieList.Item(i).GetBballIQ(z), z)
                            .SetBlock(RookieList.Item(i).GetBlock(z), z)
                            .SetDefender(RookieList.Item(i).GetDefender(z), z)
                            .SetDiscipline(RookieList.Item(i).GetDiscipline(z), z)
                            .SetDrawFoul(RookieList.Item(i).GetDrawFoul(z), z)
                            .SetDReb(RookieList.Item(i).GetDReb(z), z)
                            .SetFG_ATB(RookieList.Item(i).GetFG_ATB(z), z)
                            .SetFG_COR(RookieList.Item(i).GetFG_COR(z), z)
                            .SetFG_RA(RookieList.Item(i).GetFG_RA(z), z)
                            .SetFG_ITP(RookieList.Item(i).GetFG_ITP(z), z)
                            .SetFG_MID(RookieList.Item(i).GetFG_MID(z), z)
                            .SetFT(RookieList.Item(i).GetFT(z), z)
                            .SetHandling(RookieList.Item(i).GetHandling(z), z)
                            .SetOReb(RookieList.Item(i).GetOReb(z), z)
                            .SetPassing(RookieList.Item(i).GetPassing(z), z)
                            .SetPrefDriveKick(RookieList.Item(i).GetPrefDriveKick(z), z)
                            .SetPrefDriveShot(RookieList.Item(i).GetPrefDriveShot(z), z)
                            .SetPrefPostUp(RookieList.Item(i).GetPrefPostUp(z), z)
                            .SetPrefPullUp(RookieList.Item(i).GetPrefPullUp(z), z)
                            .SetPrefCS(RookieList.Item(i).GetPrefCS(z), z)
                            .SetPrefPass(RookieList.Item(i).GetPrefPass(z), z)
                            .SetScoring(RookieList.Item(i).GetScoring(z), z)
                            .SetSteal(RookieList.Item(i).GetSteal(z), z)
                            .SetLocATB(RookieList.Item(i).GetLocATB(z), z)
                            .SetLocCorner(RookieList.Item(i).GetLocCorner(z), z)
                            .SetLocMidrange(RookieList.Item(i).GetLocMidrange(z), z)
                            .SetLocPaint(RookieList.Item(i).GetLocPaint(z), z)
                        Next
                        ' All four scouted-credit and scouted-potential slots are cleared, so
                        ' scouting done on the placeholder does not carry over.
                        For z = 1 To 4
                            .SetScoutedCredits(0, z)
                            .SetScoutedPotential(0, z)
                        Next
                        .SixtyDayNoTrade = False
                        .SophReserve = False
                        .SophStarter = False
                        ' SubOut is reset to 85, the same value used on every path in this method.
                        .SubOut = 85
                        .TC_3PT = 0
                        .TC_Agility = 0
                        .TC_FGD = 0
                        .TC_FGI = 0
                        .TC_FGJ = 0
                        .TC_FreeTime = 0
                        .TC_FT = 0
                        .TC_WeightTrain = 0
                        .TeamID = 500
                        .ThirtyDayNoTrade = False
                        .ThreeContestant = False
                        .ThreeScore1 = 0
                        .ThreeScore2 = 0
                        .TimeInjured = 0
                        .TitlesWon = 0
                        .TradeBlock = False
                        ' ChooseUnique is given the new first and last names, which is why this
                        ' follows SetFirstName and SetLastName.
                        .SetUniqueID(ModGlobals.ChooseUnique(.GetFirstName, .GetLastName))
                        .WeekG = 0
                        .WeekScore = 0
                        .InNextDraft = False
                        .Weight = RookieList.Item(i).Weight
                        .WorkEthic = RookieList.Item(i).WorkEthic
                        .YearsDemand = 0
                        .DoubleDoubles = 0
                        .TripleDoubles = 0
                        'endurance
                        potential = ((.Age - 18) / 18) * (.Age / 29) * 11
                        exp = ((40 - .Age) / 18) * (26 / .Age) * 3.5
                        expMax = ((exp - 1) * (21 / .Age)) * 2
                        incBonus = (3 * (potential / 11))
                        ' ageMult depends only on weight: 265 gives 0, each 26.5 above that costs
                        ' a point, and lighter players gain one per 26.5 below.
                        ageMult = ((.Weight - 265) / 265) * 10
                        incRate = ((potential / 11) + (exp / 3.5))
                        ' Int rounds down, so 86.49 becomes 86. EnduranceMax is set to 100
                        ' whatever the computed value is.
                        .Endurance = Int(100 - ((potential + exp) * (incRate)) - expMax + incBonus - ageMult)
                        .EnduranceMax = 100
                    End With
                End If
                ' Forcing x to Count makes Next leave the scan, so only the first placeholder is
                ' used for this rookie.
                If pidEx = True Then
                    'wipe stats for player then move on to next rookie
                    x = PlayerList.Count
                End If
            Next
            ' No placeholder was found, so a new player and three stats rows are appended.
            If pidEx = False Then
                ' newPID and the PlayerID set below both use Count + 1 taken before the Add, so
                ' the new ID is the next position in PlayerList.
                newPID = PlayerList.Count + 1
                'create new PID matching clsPlayer
                newPlayer = New clsPlayer
                ' This block mirrors the placeholder branch field by field and also sets PlayerID,
                ' so a change made to one branch should be made to the other.
                With newPlayer
                    .Age = RookieList.Item(i).Age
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

                    ' Same boom/bust bands as in the placeholder branch.
                    dice = ModGlobals.RandomRange(1, 100)
                    If dice <= 5 Then
                        .BoomYear = 2
                        .BustYear = 0
                    ElseIf dice <= 10 Then
                        .BoomYear = 0
                        .BustYear = 2
                    ElseIf dice <= 30 Then
                        .BoomYear = 1
                        .BustYear = 0
                    ElseIf dice <= 50 Then
                        .BoomYear = 0
                        .BustYear = 1
                    Else
                        .BoomYear = 0
                        .BustYear = 0
                    End If
                    .ChancesLeft = 0
                    .clsGameStatsList = Nothing
                    .Consistency = RookieList.Item(i).Consistency
                    .ContractValue = 0
                    .ContractYears = 0
                    .ContractYearsLeft = 0
                    .ContractPitch = 0
                    .Country = RookieList.Item(i).Country
                    .Credits = RookieList.Item(i).Credits
                    .CurrentDemand = 0
                    .DayInjured = 0
                    .DaysLeftUntilTradeable = 0
                    .DepthC = RookieList.Item(i).DepthC
                    .DepthPF = RookieList.Item(i).DepthPF
                    .DepthPG = RookieList.Item(i).DepthPG
                    .DepthSF = RookieList.Item(i).DepthSF
                    .DepthSG = RookieList.Item(i).DepthSG
                    .Destiny = RookieList.Item(i).Destiny
                    .DraftPick = 0
                    .DraftRound = 0
                    .DraftYear = 0
                    .DunkContestant = False
                    .DunkScore1 = 0
                    .DunkScore2 = 0
                    .Durability = RookieList.Item(i).Durability
                    .Exception = False
                    .Greed = RookieList.Item(i).Greed
                    .HallOfFame = False
                    .Height = RookieList.Item(i).Height
                    .HighAssists = 0
                    .HighBlocks = 0
                    .HighPoints = 0
                    .HighRebounds = 0
                    .HighSteals = 0
                    .Inactive = False
                    .InjuryID = 0
                    .IsRFA = False
                    .JerseyNum = 0
                    .LastTeamID = 0
                    .Loyalty = RookieList.Item(i).Loyalty
                    .MinimumAccepting = 0
                    .MinimumRaise = 0
                    .MinimumYears = 0
                    .MonthG = 0
                    .MonthScore = 0
                    .Motivation = 100
                    .NinetyDayNoTrade = False
                    .NotTradeable = False
                    .OnTwoWay = False
                    .OwnedBy = 0
                    .Personality = RookieList.Item(i).Personality
                    ' Assigned from the same Count + 1 as newPID, before the player is added.
                    .PlayerID = PlayerList.Count + 1
                    .PlayerOfGame = 0
                    .PlayerOfMonth = 0
                    .PlayerOfWeek = 0
                    .PlayForWinner = RookieList.Item(i).PlayForWinner
                    .PlayingTime = RookieList.Item(i).PlayingTime
                    .Position = RookieList.Item(i).Position
                    .RaiseDemand = 0
                    .Rhythm = 0
                    .RookieOfMonth = 0
                    .RookieOptionAvailable = False
                    .RookieOptionTaken = False
                    .RookieReserve = False
                    .RookieStarter = False
                    .ServiceDays = 0
                    .SetCollege(RookieList.Item(i).GetCollege)
                    For z = 1 To 7
                        .SetContractYear(0, z)
                        .SetOptionType(0, z)
                    Next
                    .SetDisplayHeight(RookieList.Item(i).GetDisplayHeight)
                    For z = 1 To 2
                        .SetExperience(0, z)
                    Next
                    .SetFirstName(RookieList.Item(i).GetFirstName)
                    .SetLastName(RookieList.Item(i).GetLastName)
                    .SetPhoto(RookieList.Item(i).GetEndPhoto)
                    .DunkRate = RookieList.Item(i).DunkRate
                    .RARate = RookieList.Item(i).RARate
                    For z = 1 To 2
                        .SetBballIQ(RookieList.Item(i).GetBballIQ(z), z)
                        .SetBlock(RookieList.Item(i).GetBlock(z), z)
                        .SetDefender(RookieList.Item(i).GetDefender(z), z)
                        .SetDiscipline(RookieList.Item(i).GetDiscipline(z), z)
                        .SetDrawFoul(RookieList.Item(i).GetDrawFoul(z), z)
                        .SetDReb(RookieList.Item(i).GetDReb(z), z)
                        .SetFG_ATB(RookieList.Item(i).GetFG_ATB(z), z)
                        .SetFG_COR(RookieList.Item(i).GetFG_COR(z), z)
                        .SetFG_RA(RookieList.Item(i).GetFG_RA(z), z)
                        .SetFG_ITP(RookieList.Item(i).GetFG_ITP(z), z)
                        .SetFG_MID(RookieList.Item(i).GetFG_MID(z), z)
                        .SetFT(RookieList.Item(i).GetFT(z), z)
                        .SetHandling(RookieList.Item(i).GetHandling(z), z)
                        .SetOReb(RookieList.Item(i).GetOReb(z), z)
                        .SetPassing(RookieList.Item(i).GetPassing(z), z)
                        .SetPrefDriveKick(RookieList.Item(i).GetPrefDriveKick(z), z)
                        .SetPrefDriveShot(RookieList.Item(i).GetPrefDriveShot(z), z)
                        .SetPrefPostUp(RookieList.Item(i).GetPrefPostUp(z), z)
                        .SetPrefPullUp(RookieList.Item(i).GetPrefPullUp(z), z)
                        .SetPrefCS(RookieList.Item(i).GetPrefCS(z), z)
                        .SetPrefPass(RookieList.Item(i).GetPrefPass(z), z)
                        .SetScoring(RookieList.Item(i).GetScoring(z), z)
                        .SetSteal(RookieList.Item(i).GetSteal(z), z)
                        .SetLocATB(RookieList.Item(i).GetLocATB(z), z)
                        .SetLocCorner(RookieList.Item(i).GetLocCorner(z), z)
                        .SetLocMidrange(RookieList.Item(i).GetLocMidrange(z), z)
                        .SetLocPaint(RookieList.Item(i).GetLocPaint(z), z)
                    Next
                    For z = 1 To 4
                        .SetScoutedCredits(0, z)
                        .SetScoutedPotential(0, z)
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
                    .TeamID = 500
                    .ThirtyDayNoTrade = False
                    .ThreeContestant = False
                    .ThreeScore1 = 0
                    .ThreeScore2 = 0
                    .TimeInjured = 0
                    .TitlesWon = 0
                    .TradeBlock = False
                    .SetUniqueID(ModGlobals.ChooseUnique(.GetFirstName, .GetLastName))
                    .WeekG = 0
                    .WeekScore = 0
                    .InNextDraft = False
                    .Weight = RookieList.Item(i).Weight
                    .WorkEthic = RookieList.Item(i).WorkEthic
                    .YearsDemand = 0
                    .DoubleDoubles = 0
                    .TripleDoubles = 0
                    'endurance
                    potential = ((.Age - 18) / 18) * (.Age / 29) * 11
                    exp = ((40 - .Age) / 18) * (26 / .Age) * 3.5
                    expMax = ((exp - 1) * (21 / .Age)) * 2
                    incBonus = (3 * (potential / 11))
                    ageMult = ((.Weight - 265) / 265) * 10
                    incRate = ((potential / 11) + (exp / 3.5))
                    .Endurance = Int(100 - ((potential + exp) * (incRate)) - expMax + incBonus - ageMult)
                    .EnduranceMax = 100

                End With
                ' Added only after every field is set. The three stats rows are appended right
                ' after, so each stats list grows in step with PlayerList.
                PlayerList.Add(newPlayer)
                'now create stats for player
                newstat = New clsStat
                ' Each stats list gets its own clsStat object tagged with newPID, so the three
                ' rows never share state.
                newstat.PlayerID = newPID
                CurrentStatsList.Add(newstat)

                newstat = New clsStat
                newstat.PlayerID = newPID
                DLeagueStatsList.Add(newstat)

                newstat = New clsStat
                newstat.PlayerID = newPID
                PlayoffStatsList.Add(newstat)

            End If
            ' Runs for reused and new players alike. The current-season row at position newPID has
            ' its counting totals zeroed, and its per-game averages and shooting percentages are
            ' seeded from the rookie's figures. dRPG and ORPG are zeroed even though RPG is
            ' copied.
            With CurrentStatsList.Item(newPID)
                .APG = RookieList.Item(i).APG
                .Assists = 0
                .Blocks = 0
                .BPG = RookieList.Item(i).BPG
                .DoubleDoubles = 0
                .DQ = 0
                .DRebs = 0
                .DrivesFaced = 0
                .DrivesStopped = 0
                .dRPG = 0
                .Ejections = 0
                .FG3PA = 0
                .FG3PM = 0
                .FG3PPct = RookieList.Item(i).FG3Percent
                .FGA = 0
                .FGM = 0
                .FGPct = RookieList.Item(i).FGPercent
                .Fouls = 0
                .FTA = 0
                .FTM = 0
                .FTPct = RookieList.Item(i).FTPercent
                .G = 0
                .GS = 0
                .Minutes = 0
                .MPG = RookieList.Item(i).MPG
                .OffFloor = 0
                .OnFloor = 0
                .ORebs = 0
                .ORPG = 0
                .PlayerID = newPID
                .Points = 0
                .PointsAllowed = 0
                .PPG = RookieList.Item(i).PPG
                .RPG = RookieList.Item(i).RPG
                .SeasonID = 0
                .ShotsFaced = 0
                .SPG = RookieList.Item(i).SPG
                .Steals = 0
                ' SetTeam(0) detaches the row from any team.
                .SetTeam(0)
                .Techs = 0
                .TOForced = 0
                .TOPG = RookieList.Item(i).TOPG
                .Touches = 0
                .TripleDoubles = 0
                .Turnovers = 0
                ' Both 16-slot FG location arrays, set through SetFGLocA and SetFGLocM, are
                ' zeroed.
                For z = 1 To 16
                    .SetFGLocA(0, z)
                    .SetFGLocM(0, z)
                Next
            End With
            ' The DLeagueStatsList row is fully zeroed, with nothing taken from the rookie.
            With DLeagueStatsList.Item(newPID)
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
                .PlayerID = newPID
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
                For z = 1 To 16
                    .SetFGLocA(0, z)
                    .SetFGLocM(0, z)
                Next
            End With
            ' The PlayoffStatsList row is zeroed the same way.
            With PlayoffStatsList.Item(newPID)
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
                .PlayerID = newPID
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
                For z = 1 To 16
                    .SetFGLocA(0, z)
                    .SetFGLocM(0, z)
                Next
            End With
        Next
        ' The optional college import runs only after every rookie has a player ID and all three
        ' stats rows.
        If bGetCollegeStats = True Then
            ImportDDSCBStats()
        End If
        ' Final pass, skipped when IgnoreForeign is set: eligible players may declare for the
        ' draft and leave their teams.
        If ModGlobals.League.IgnoreForeign = False Then
            For i = 1 To PlayerList.Count
                ' Reset for each player so that one success does not carry over to the next.
                newForeignPExists = False
                With PlayerList.Item(i)
                    ' Candidates are 24 or younger, with DraftYear 0 and Country above 1, on a
                    ' TeamID above 64 other than 500 and 1000. Excluding 500 keeps out players
                    ' already in the pool.
                    If .Age <= 24 And .DraftYear = 0 And .TeamID > 64 And .TeamID <> 500 And .TeamID <> 1000 And .Country > 1 Then
                        'evaluate chance of leaving for draft
                        inc = 0
                        ' Declaration chance by Credits, first matching tier wins: 1950+ gives 95,
                        ' 1600+ 85, 1250+ 70, 930+ 55, 630+ 35, 370+ 20, and anything lower 0.
                        If .Credits >= 1950 Then
                            inc = 95
                        ElseIf .Credits >= 1600 Then
                            inc = 85
                        ElseIf .Credits >= 1250 Then
                            inc = 70
                        ElseIf .Credits >= 930 Then
                            inc = 55
                        ElseIf .Credits >= 630 Then
                            inc = 35
                        ElseIf .Credits >= 370 Then
                            inc = 20
                        Else
                            inc = 0
                        End If
                        ' The player declares when the 1 to 100 roll is at or below his tier's
                        ' chance. Example: Credits of 1000 give 55, so a roll of 40 declares and a
                        ' roll of 60 does not.
                        dice = ModGlobals.RandomRange(1, 100)
                        If dice <= inc Then
                            newForeignPExists = True
                        End If
                    End If
                    If newForeignPExists = True Then
                        ' Only human-owned teams get a notice; the player leaves his team either
                        ' way.
                        If TeamList.Item(.TeamID).HumanOwned = True Then
                            omessage = "I am writing to inform you that " & .GetFirstName & " " & .GetLastName & " has declared himself eligible for our draft. He will immediately be leaving your team and preparing for the draft. If he should go undrafted he will become a free agent to be signed by any team in any league."
                            ' A new parameter list for each notice keeps earlier players'
                            ' parameters out of this insert.
                            oparameters = New List(Of DataAccess.insertParameterSQLite)
                            ' The sender is built from League.GetSaveName(1) plus a fixed suffix.
                            oparameters.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = League.GetSaveName(1) & " League Commissioner"})
                            oparameters.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Draft Declaration"})
                            oparameters.Add(New DataAccess.insertParameterSQLite With {.name = "@Message", .value = omessage})
                            oparameters.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                            oparameters.Add(New DataAccess.insertParameterSQLite With {.name = "@UserID", .value = TeamList.Item(PlayerList.Item(i).TeamID).GMID})
                            oparameters.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                            oparameters.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                            oparameters.Add(New DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                            oparameters.Add(New DataAccess.insertParameterSQLite With {.name = "@Player", .value = PlayerList.Item(i).PlayerID})
                            oparameters.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = PlayerList.Item(i).TeamID})
                            oparameters.Add(New DataAccess.insertParameterSQLite With {.name = "@Type", .value = "eurodraftnotify"})
                            ' The INSERT uses named parameters, so the message text containing
                            ' player names is bound as a value rather than spliced into the SQL.
                            ocommand = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                            ' The notice goes to the database of the team's GM: GMID indexes
                            ' NonPlayerList, and that entry's NonPlayerID indexes g_ownerDB.
                            g_ownerDB(NonPlayerList.Item(TeamList.Item(.TeamID).GMID).NonPlayerID).preparedInsert(ocommand, oparameters, Nothing)
                        End If
                        ' Same depth chart, roster and SubMatrix removal as in the first pass,
                        ' done while .TeamID still names the old team.
                        For z = 1 To 15
                            If TeamList.Item(.TeamID).GetDepthChart(z) = .PlayerID Then
                                TeamList.Item(.TeamID).SetDepthChart(0, z)
                            End If
                        Next
                        For z = 1 To 20
                            If TeamList.Item(.TeamID).GetCurrentPlayers(z) = .PlayerID Then
                                'swap out possible guy on current DL with dead space that will be replaced later.
                                For a = z To 19
                                    TeamList.Item(.TeamID).SetCurrentPlayers(TeamList.Item(.TeamID).GetCurrentPlayers(a + 1), a)
                                Next
                                TeamList.Item(.TeamID).SetCurrentPlayers(0, 20)
                                z = 20
                            End If
                        Next
                        ' Unlike the first pass, NumPlayers and NumInactive are adjusted after the
                        ' roster loop, once for each declaring player, whether or not a roster
                        ' slot matched.
                        TeamList.Item(.TeamID).NumPlayers -= 1
                        If .Inactive = True Then
                            TeamList.Item(.TeamID).NumInactive -= 1
                        End If
                        For z = 1 To 5
                            For a = 1 To 26
                                If TeamList.Item(.TeamID).GetSubMatrix(z, a) = .PlayerID Then
                                    TeamList.Item(.TeamID).SetSubMatrix(0, z, a)
                                End If
                            Next
                        Next
                        ' Only status, contract, award and counter fields are reset here; ratings,
                        ' names, Country, Credits, Age, Weight and UniqueID stay as they were.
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
                        ' Same boom/bust bands as for rookies.
                        dice = ModGlobals.RandomRange(1, 100)
                        If dice <= 5 Then
                            .BoomYear = 2
                            .BustYear = 0
                        ElseIf dice <= 10 Then
                            .BoomYear = 0
                            .BustYear = 2
                        ElseIf dice <= 30 Then
                            .BoomYear = 1
                            .BustYear = 0
                        ElseIf dice <= 50 Then
                            .BoomYear = 0
                            .BustYear = 1
                        Else
                            .BoomYear = 0
                            .BustYear = 0
                        End If
                        .ChancesLeft = 0
                        .clsGameStatsList = Nothing
                        .ContractValue = 0
                        .ContractYears = 0
                        .ContractYearsLeft = 0
                        .ContractPitch = 0
                        .CurrentDemand = 0
                        .DayInjured = 0
                        .DaysLeftUntilTradeable = 0
                        .DraftPick = 0
                        .DraftRound = 0
                        .DraftYear = 0
                        .DunkContestant = False
                        .DunkScore1 = 0
                        .DunkScore2 = 0
                        .Exception = False
                        .HallOfFame = False
                        .HighAssists = 0
                        .HighBlocks = 0
                        .HighPoints = 0
                        .HighRebounds = 0
                        .HighSteals = 0
                        .Inactive = False
                        .InjuryID = 0
                        .IsRFA = False
                        .JerseyNum = 0
                        .LastTeamID = 0
                        .MinimumAccepting = 0
                        .MinimumRaise = 0
                        .MinimumYears = 0
                        .MonthG = 0
                        .MonthScore = 0
                        .Motivation = 100
                        .NinetyDayNoTrade = False
                        .NotTradeable = False
                        .OnTwoWay = False
                        .OwnedBy = 0
                        .RaiseDemand = 0
                        .Rhythm = 0
                        .RookieOptionAvailable = False
                        .RookieOptionTaken = False
                        .RookieReserve = False
                        .RookieStarter = False
                        .ServiceDays = 0
                        For z = 1 To 7
                            .SetContractYear(0, z)
                            .SetOptionType(0, z)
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
                        ' TeamID 500 puts the player in the same pool as the rookies and the
                        ' players released in the first pass.
                        .TeamID = 500
                        .ThirtyDayNoTrade = False
                        .ThreeContestant = False
                        .ThreeScore1 = 0
                        .ThreeScore2 = 0
                        .TimeInjured = 0
                        .TitlesWon = 0
                        .TradeBlock = False
                        .WeekG = 0
                        .WeekScore = 0
                        .InNextDraft = False
                        .YearsDemand = 0
                        .DoubleDoubles = 0
                        .TripleDoubles = 0
                        'endurance
                        potential = ((.Age - 18) / 18) * (.Age / 29) * 11
                        exp = ((40 - .Age) / 18) * (26 / .Age) * 3.5
                        expMax = ((exp - 1) * (21 / .Age)) * 2
                        incBonus = (3 * (potential / 11))
                        ageMult = ((.Weight - 265) / 265) * 10
                        incRate = ((potential / 11) + (exp / 3.5))
                        .Endurance = Int(100 - ((potential + exp) * (incRate)) - expMax + incBonus - ageMult)
                        .EnduranceMax = 100
                    End If
                End With

            Next
        End If
    End Sub
End Class
