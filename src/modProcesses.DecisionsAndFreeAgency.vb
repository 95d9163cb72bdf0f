Option Strict Off
Option Explicit On

Partial Module modProcesses

    ''' <summary>
    ''' Day simulation: days still to sim, the day being simmed and the day on screen, the one-time
    ''' setup flag of a sim run (0 before it) and the stop flag of the run.
    ''' </summary>
    Public DaysToSim As Integer
    Public intDay4Sim As Integer
    Public intCurrentDay As Integer
    Public g_iStartSim As Integer
    Public bKillSim As Boolean
    ''' <summary>
    ''' Stop the sim on an injury of a human team's player / an e-mail that needs action (the
    ''' league's StopOnInjury and StopOnEmail when a sim starts), and a trade offer made today.
    ''' </summary>
    Public bInjuryStop As Boolean
    Public bEmailStop As Boolean
    Public TradeOffer As Boolean
    ''' <summary>
    ''' Free agency: the stories of the signings, and whether a human team's offer was decided.
    ''' </summary>
    Public sFAResult As String
    Public bBidDecision As Boolean
    ''' <summary>
    ''' Draft order by record (worst first, slot 1), as TeamID text.
    ''' </summary>
    Public sDraftOrder_Sim(32) As String

    ''' <summary>
    ''' Moves the date on by iDays, one day at a time. Each day an injured player is a day nearer
    ''' his return (healed when his days run out) and a player worn down by games (EnduranceMax,
    ''' which each game lowers) gets 2 points back, up to 100. Day 1 opens the year's draft pool (its
    ''' Rookies rows and the human owners' scouting reports), reaching day 7 holds the rookie combine, day
    ''' 27 recaps the summer league and day 120 opens the season (stats cleared, preview). Days
    ''' without a stage are passed over: 47 to 102 and 109 to 118. After day 365 the year starts
    ''' again at day 1.
    ''' </summary>
    Public Sub AdvanceDate(ByVal iDays As Integer)
        Dim i As Integer, p As Integer

        For i = 1 To iDays
            For p = 1 To PlayerList.Count
                With PlayerList.Item(p)
                    If .TimeInjured > 0 Then
                        .TimeInjured = .TimeInjured - 1
                        If .TimeInjured = 0 Then .InjuryID = 0
                    End If
                    If .EnduranceMax < 100 Then .EnduranceMax = Math.Min(100, .EnduranceMax + 2)
                End With
            Next p
            League.GameDate = League.GameDate + 1
            If League.GameDate > 365 Then League.GameDate = 1
            If League.GameDate = 47 Then League.GameDate = 103
            If League.GameDate = 109 Then League.GameDate = 119
            Select Case League.GameDate
                Case 1
                    SetupRookieRows()
                    GenerateRookieReports()
                Case 7
                    GenerateRookieCombine()
                Case 27
                    SummerLeagueRecap()
                Case 120
                    ' The preview reads last season's numbers, so it comes before they are reset.
                    SeasonPreview()
                    StartNewSeason()
            End Select
        Next i
    End Sub

    ''' <summary>
    ''' One Rookies row per prospect of the draft pool (TeamID 500), keyed by PlayerID: his credits
    ''' and the scouts' word on his two best and two weakest skills. The combine (day 7) fills in
    ''' its results.
    ''' </summary>
    Private Sub SetupRookieRows()
        Dim sSkills() As String = {"scoring", "passing", "ball handling", "rebounding", "shot blocking", "stealing", "defense"}
        Dim iOrder() As Integer
        Dim params As List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim i As Integer

        g_gameDB.executeSQL("DELETE FROM Rookies")
        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                If .TeamID = 500 Then
                    Dim iValue() As Integer = { .GetScoring(1), .GetPassing(1), .GetHandling(1), (.GetOReb(1) + .GetDReb(1)) \ 2, .GetBlock(1), .GetSteal(1), .GetDefender(1)}
                    iOrder = Enumerable.Range(0, 7).OrderByDescending(Function(k) iValue(k)).ToArray()
                    params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@RookieID", .value = PlayerList.Item(i).PlayerID})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Credits", .value = PlayerList.Item(i).Credits})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Strengths", .value = "Shows good " & sSkills(iOrder(0)) & " and " & sSkills(iOrder(1)) & "."})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Weaknesses", .value = "Needs work on his " & sSkills(iOrder(6)) & " and " & sSkills(iOrder(5)) & "."})
                    g_gameDB.preparedInsert("INSERT INTO Rookies (RookieID, Credits, Strengths, Weaknesses) VALUES (@RookieID, @Credits, @Strengths, @Weaknesses)", params, Nothing)
                End If
            End With
        Next i
    End Sub

    ''' <summary>
    ''' Each unattached coach takes the best offer made to him (salary plus the winning bonus the
    ''' offers are compared by in AICoachOffers) that reaches his minimum for that team; offers to
    ''' coaches who are hired are withdrawn. The day then ends.
    ''' </summary>
    Public Sub CoachDecisions()
        Dim c As Integer, t As Integer, s As Integer, y As Integer
        Dim iBestTeam As Integer, iBestSlot As Integer
        Dim dValue As Double, dBest As Double
        Dim trans As clsTransaction

        For c = 1 To NonPlayerList.Count
            With NonPlayerList.Item(c)
                If .TeamID = 0 And Not .IsHuman Then
                    iBestTeam = 0
                    dBest = -1
                    For t = 1 To TeamList.Count
                        For s = 1 To 4
                            If TeamList.Item(t).GetCoachOffering(s) = .NonPlayerID And TeamList.Item(t).GetCoachID(s) = 0 Then
                                dValue = TeamList.Item(t).GetCoachOfferSalary(s) + (TeamList.Item(t).WinPct * 500000 / 1000) * TeamList.Item(t).GetCoachOfferYears(s)
                                If TeamList.Item(t).GetCoachOfferSalary(s) >= .GetMinimumAccepting(t) And dValue > dBest Then
                                    dBest = dValue
                                    iBestTeam = t
                                    iBestSlot = s
                                End If
                            End If
                        Next s
                    Next t

                    If iBestTeam > 0 Then
                        TeamList.Item(iBestTeam).SetCoachID(.NonPlayerID, iBestSlot)
                        .TeamID = TeamList.Item(iBestTeam).TeamID
                        .ContractYears = TeamList.Item(iBestTeam).GetCoachOfferYears(iBestSlot)
                        For y = 1 To 7
                            If y <= .ContractYears Then .SetContractYear(TeamList.Item(iBestTeam).GetCoachOfferSalary(iBestSlot), y) Else .SetContractYear(0, y)
                        Next y

                        trans = New clsTransaction
                        trans.GameDate = League.GameDate
                        trans.TeamID = .TeamID
                        trans.Season = League.SeasonID
                        trans.SetAction(TeamList.Item(iBestTeam).GetCityName & " " & TeamList.Item(iBestTeam).GetTeamName & " hire " & .GetFirstName & " " & .GetLastName & If(iBestSlot = 1, " as head coach", " as an assistant coach") & " for " & .ContractYears & " years")
                        TransactionList.Add(trans)
                    End If
                End If
            End With
        Next c

        For t = 1 To TeamList.Count
            For s = 1 To 4
                c = TeamList.Item(t).GetCoachOffering(s)
                If c > 0 Then
                    If NonPlayerList.Item(c).TeamID > 0 Or TeamList.Item(t).GetCoachID(s) > 0 Then
                        TeamList.Item(t).SetCoachOffering(0, s)
                        TeamList.Item(t).SetCoachOfferSalary(0, s)
                        TeamList.Item(t).SetCoachOfferYears(0, s)
                    End If
                End If
            Next s
        Next t

        AdvanceDate(1)
    End Sub

    ''' <summary>
    ''' Contracts that ran out at the season's end make their players free agents. Options on the
    ''' coming season are settled: a player (1) or early-termination (3) option is declined when he
    ''' is worth a tenth more than it pays; a team option (2) of a computer-run team is declined
    ''' when he is worth under nine tenths of it. Human teams decide their own team options. The
    ''' league's players go to free agency (DeclinePlayer); the development and European clubs'
    ''' players are simply let go.
    ''' </summary>
    Public Sub ContractDecisions()
        Dim i As Integer
        Dim iValue As Integer
        Dim bLeave As Boolean

        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                If .TeamID > 0 And .TeamID <= 136 Then
                    bLeave = False
                    If .ContractYearsLeft <= 0 Then
                        bLeave = True
                    ElseIf .GetOptionType(1) > 0 Then
                        iValue = GetCredDollarValue(.PlayerID)
                        If .GetOptionType(1) = 2 Then
                            If (Not TeamList.Item(.TeamID).HumanOwned Or League.AutoOffseason) And iValue < .GetContractYear(1) * 0.9 Then bLeave = True
                        ElseIf iValue > .GetContractYear(1) * 1.1 Then
                            bLeave = True
                        End If
                        .SetOptionType(0, 1)
                    End If
                    If bLeave Then
                        If .TeamID <= League.NumTeams Then DeclinePlayer(.PlayerID) Else ReleasePlayer(.PlayerID)
                    End If
                End If
            End With
        Next i
    End Sub

    ''' <summary>
    ''' A development or European club lets a player go: HoldRights takes him off the roster and
    ''' ends his ties; the club's payroll drops by his salary and his contract years are cleared.
    ''' </summary>
    Private Sub ReleasePlayer(ByVal iPID As Integer)
        Dim b As Integer, iTeam As Integer

        With PlayerList.Item(iPID)
            iTeam = .TeamID
            TeamList.Item(iTeam).TeamSalary -= .GetContractYear(1)
            HoldRights(iPID, iTeam)
            .LastTeamID = iTeam
            For b = 1 To 7
                .SetContractYear(0, b)
                .SetOptionType(0, b)
            Next b
        End With
    End Sub

    ''' <summary>
    ''' First-round picks whose coming season is a team option (rookie scale, AddContracts): a
    ''' computer-run team keeps a player worth at least four fifths of the option year and lets the
    ''' others go after this season.
    ''' </summary>
    Public Sub RookieOptionDecisions()
        Dim i As Integer, y As Integer
        Dim trans As clsTransaction

        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                If .TeamID > 0 And .TeamID <= 32 And .DraftRound = 1 And Not .RookieOptionTaken And .GetOptionType(2) = 2 Then
                    If Not TeamList.Item(.TeamID).HumanOwned Or League.AutoOffseason Then
                        trans = New clsTransaction
                        trans.GameDate = League.GameDate
                        trans.TeamID = .TeamID
                        trans.Season = League.SeasonID
                        If GetCredDollarValue(.PlayerID) >= .GetContractYear(2) * 0.8 Then
                            .RookieOptionTaken = True
                            For y = 2 To 7
                                If .GetOptionType(y) = 2 Then .SetOptionType(0, y)
                            Next y
                            trans.SetAction(TeamList.Item(.TeamID).GetTeamName & " exercise the rookie option of <a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>")
                        Else
                            For y = 2 To 7
                                .SetContractYear(0, y)
                                .SetOptionType(0, y)
                            Next y
                            .ContractYearsLeft = 1
                            trans.SetAction(TeamList.Item(.TeamID).GetTeamName & " decline the rookie option of <a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>")
                        End If
                        .RookieOptionAvailable = False
                        TransactionList.Add(trans)
                    End If
                End If
            End With
        Next i
    End Sub

    ''' <summary>
    ''' This year's draftees get their first contract: a first-round pick the rookie scale of his
    ''' slot (League.GetRookie) for two years with team options on years three and four, raised 5%
    ''' a year; a second-round pick two years at the league minimum.
    ''' </summary>
    Public Sub AddContracts()
        Dim i As Integer, y As Integer
        Dim iSalary As Integer

        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                If .TeamID > 0 And .TeamID <= 32 And .DraftYear = League.SeasonID And .DraftRound > 0 And .ContractYears = 0 Then
                    For y = 1 To 7
                        .SetContractYear(0, y)
                        .SetOptionType(0, y)
                    Next y
                    If .DraftRound = 1 Then
                        iSalary = League.GetRookie(If(.DraftPick > 0 And .DraftPick <= 32, .DraftPick, 32))
                        .ContractYears = 4
                        For y = 1 To 4
                            .SetContractYear(Int(iSalary * (1 + (y - 1) * 0.05)), y)
                            If y >= 3 Then .SetOptionType(2, y)
                        Next y
                        .RookieOptionAvailable = True
                    Else
                        iSalary = League.GetLeagueMin(0)
                        .ContractYears = 2
                        .SetContractYear(iSalary, 1)
                        .SetContractYear(iSalary, 2)
                    End If
                    .RookieOptionTaken = False
                    .ContractYearsLeft = .ContractYears
                    .ContractValue = 0
                    For y = 1 To .ContractYears
                        .ContractValue = .ContractValue + .GetContractYear(y)
                    Next y
                    .BirdYears = 0
                    TeamList.Item(.TeamID).TeamSalary = TeamList.Item(.TeamID).TeamSalary + .GetContractYear(1)
                    TeamList.Item(.TeamID).CapStatus = League.SalaryCap - TeamList.Item(.TeamID).TeamSalary
                End If
            End With
        Next i
    End Sub

    ''' <summary>
    ''' Free agency opens for the prospects nobody drafted: they leave the draft pool (TeamID 500)
    ''' and join FAList asking the league minimum for one or two years. Players without a team who
    ''' are not on the list yet (a new league's free agents, or those left unsigned since the
    ''' list was emptied at the season's start) join it asking what they are worth
    ''' (GetCredDollarValue) for up to five years, fewer as they near 36.
    ''' </summary>
    Public Sub SetupFA()
        Dim i As Integer, j As Integer
        Dim oFreeAgent As clsFA
        Dim oListed As New HashSet(Of Integer)

        For i = 1 To FAList.Count
            oListed.Add(FAList.Item(i).PlayerID)
        Next i
        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                If .TeamID = 500 Or (.TeamID = 0 And Not oListed.Contains(.PlayerID)) Then
                    oFreeAgent = New clsFA
                    oFreeAgent.PlayerID = .PlayerID
                    oFreeAgent.BestOffer = 0
                    If .TeamID = 500 Then
                        .TeamID = 0
                        .LastTeamID = 500
                        oFreeAgent.SalaryDemand = League.GetLeagueMin(0)
                        oFreeAgent.YearsDemand = If(.Credits >= 630, 2, 1)
                    Else
                        oFreeAgent.SalaryDemand = GetCredDollarValue(.PlayerID)
                        oFreeAgent.YearsDemand = Math.Max(1, Math.Min(5, 36 - .Age))
                    End If
                    For j = 1 To 136
                        oFreeAgent.SetWillPlayFor(0, j)
                    Next j
                    FAList.Add(oFreeAgent)
                End If
            End With
        Next i
    End Sub

    ''' <summary>
    ''' Offers of the computer-run teams under FinanceModel 0: each team short of 15 players offers
    ''' one free agent a day (a listed player who has signed elsewhere meanwhile is passed over), the
    ''' best by credits whose demand it can pay from cap room, the mid or the low exception, or (for
    ''' a player asking little more) the league minimum. Then the day's decisions are made.
    ''' </summary>
    Public Sub AIFAOffers_fullsalary(ByVal bLoaded As Boolean)
        MakeAIFAOffers(True)
        PlayerDecisions(bLoaded)
    End Sub

    ''' <summary>
    ''' Offers under a limited salary model: a team pays only from its cap room, or the league
    ''' minimum; there are no exceptions. Then the day's decisions are made.
    ''' </summary>
    Public Sub AIFAOffers_limitedsalary(ByVal bLoaded As Boolean)
        MakeAIFAOffers(False)
        PlayerDecisions(bLoaded)
    End Sub

    Private Sub MakeAIFAOffers(ByVal bExceptions As Boolean)
        Dim t As Integer, f As Integer, y As Integer
        Dim iBest As Integer, iSalary As Integer, iPay As Integer
        Dim iMin As Integer, iLow As Integer
        Dim bException As Boolean, bBestException As Boolean
        Dim oFA As clsFA

        iLow = Int(League.SalaryCap * 0.03374 / 100000) * 100000
        For t = 1 To If(League.IgnoreForeign, League.NumTeams, 136)
            If t = League.NumTeams + 1 Then t = 65
            With TeamList.Item(t)
                If (Not .HumanOwned Or League.AutoOffseason) And .NumPlayers < 15 Then
                    iBest = 0
                    For f = 1 To FAList.Count
                        oFA = FAList.Item(f)
                        If oFA.GetSalaryOffer(t, 1) = 0 And oFA.GetWillPlayFor(t) > 0 And PlayerList.Item(oFA.PlayerID).TeamID = 0 Then
                            iMin = League.GetLeagueMin(PlayerList.Item(oFA.PlayerID).GetExperience(1))
                            bException = False
                            If t > 64 Then
                                iPay = If(.CapStatus >= oFA.SalaryDemand, oFA.SalaryDemand, 0)
                            ElseIf .CapStatus >= oFA.SalaryDemand Then
                                iPay = oFA.SalaryDemand
                            ElseIf bExceptions And Not .UsedMidException And Not .OfferedMidException And .MLEAmount >= oFA.SalaryDemand * 0.8 Then
                                iPay = .MLEAmount
                                bException = True
                            ElseIf bExceptions And Not .UsedLowException And Not .OfferedLowException And iLow >= oFA.SalaryDemand * 0.8 Then
                                iPay = iLow
                                bException = True
                            ElseIf oFA.SalaryDemand <= iMin * 1.25 Then
                                iPay = iMin
                            Else
                                iPay = 0
                            End If
                            If iPay > 0 Then
                                If iBest = 0 OrElse PlayerList.Item(oFA.PlayerID).Credits > PlayerList.Item(FAList.Item(iBest).PlayerID).Credits Then
                                    iBest = f
                                    iSalary = iPay
                                    bBestException = bException
                                End If
                            End If
                        End If
                    Next f

                    If iBest > 0 Then
                        oFA = FAList.Item(iBest)
                        oFA.SetSalaryYears(oFA.YearsDemand, t)
                        oFA.SetTotalSalary(0, t)
                        For y = 1 To 7
                            If y <= oFA.YearsDemand Then oFA.SetSalaryOffer(Int(iSalary * (1 + (y - 1) * 0.05)), t, y) Else oFA.SetSalaryOffer(0, t, y)
                            oFA.SetOptionOffer(0, t, y)
                            oFA.SetTotalSalary(oFA.GetTotalSalary(t) + oFA.GetSalaryOffer(t, y), t)
                        Next y
                        oFA.SetAvgSalary(Int(oFA.GetTotalSalary(t) / oFA.YearsDemand), t)
                        oFA.SetException(bBestException, t)
                        If bBestException Then
                            If iSalary = .MLEAmount Then .OfferedMidException = True Else .OfferedLowException = True
                        End If
                    End If
                End If
            End With
        Next t
    End Sub

    ''' <summary>
    ''' Camp settings before the camp runs: every team gets the computer's settings
    ''' (AITrainingCamp) except the human-run teams (without AutoOffseason) that made their own,
    ''' which keep them.
    ''' </summary>
    Public Sub CorrectTCSettings()
        Dim t As Integer, x As Integer, p As Integer
        Dim iTeamTC(136, 30) As Integer
        Dim iPlayerTC As New Dictionary(Of Integer, Integer())
        Dim bKeep(136) As Boolean

        For t = 1 To League.NumTeams
            With TeamList.Item(t)
                bKeep(t) = .HumanOwned And Not League.AutoOffseason And (.TC_Team_Running + .TC_Team_DefSet + .TC_Team_OffSet + .TC_Team_Strategy + .TC_Team_Film + .TC_Team_Scrimmage) > 0
                If bKeep(t) Then
                    iTeamTC(t, 0) = .TC_Team_Running : iTeamTC(t, 1) = .TC_Team_DefSet : iTeamTC(t, 2) = .TC_Team_OffSet
                    iTeamTC(t, 3) = .TC_Team_Strategy : iTeamTC(t, 4) = .TC_Team_Film : iTeamTC(t, 5) = .TC_Team_Scrimmage
                    For x = 1 To 5
                        iTeamTC(t, x * 5 + 1) = .GetTC_Pos_Hdl(x) : iTeamTC(t, x * 5 + 2) = .GetTC_Pos_Pass(x) : iTeamTC(t, x * 5 + 3) = .GetTC_Pos_Reb(x)
                        iTeamTC(t, x * 5 + 4) = .GetTC_Pos_Def(x) : iTeamTC(t, x * 5 + 5) = .GetTC_Pos_Off(x)
                    Next x
                    For x = 1 To .NumPlayers
                        p = .GetCurrentPlayers(x)
                        If p > 0 Then
                            With PlayerList.Item(p)
                                iPlayerTC(p) = New Integer() { .TC_FreeTime, .TC_WeightTrain, .TC_Agility, .TC_3PT, .TC_FGJ, .TC_FGI, .TC_FT}
                            End With
                        End If
                    Next x
                End If
            End With
        Next t

        AITrainingCamp()

        For t = 1 To League.NumTeams
            If bKeep(t) Then
                With TeamList.Item(t)
                    .TC_Team_Running = iTeamTC(t, 0) : .TC_Team_DefSet = iTeamTC(t, 1) : .TC_Team_OffSet = iTeamTC(t, 2)
                    .TC_Team_Strategy = iTeamTC(t, 3) : .TC_Team_Film = iTeamTC(t, 4) : .TC_Team_Scrimmage = iTeamTC(t, 5)
                    For x = 1 To 5
                        .SetTC_Pos_Hdl(iTeamTC(t, x * 5 + 1), x) : .SetTC_Pos_Pass(iTeamTC(t, x * 5 + 2), x) : .SetTC_Pos_Reb(iTeamTC(t, x * 5 + 3), x)
                        .SetTC_Pos_Def(iTeamTC(t, x * 5 + 4), x) : .SetTC_Pos_Off(iTeamTC(t, x * 5 + 5), x)
                    Next x
                End With
            End If
        Next t
        For Each p In iPlayerTC.Keys
            With PlayerList.Item(p)
                .TC_FreeTime = iPlayerTC(p)(0) : .TC_WeightTrain = iPlayerTC(p)(1) : .TC_Agility = iPlayerTC(p)(2)
                .TC_3PT = iPlayerTC(p)(3) : .TC_FGJ = iPlayerTC(p)(4) : .TC_FGI = iPlayerTC(p)(5) : .TC_FT = iPlayerTC(p)(6)
            End With
        Next
    End Sub

    ''' <summary>
    ''' An injury in training camp: one of the injuries of the game (1 to 50), out for as long as its
    ''' code implies.
    ''' </summary>
    Public Sub AssignTCInjury(ByVal iPID As Integer)
        Dim iInjury As Integer, iDays As Integer, iCode As Integer

        iInjury = RandomRange(1, 50)
        If InjuryList.Item(iInjury) Is Nothing Then iCode = 3 Else iCode = InjuryList.Item(iInjury).InjuryCode
        If iCode <= 2 Then
            iDays = RandomRange(1, 5)
        ElseIf iCode = 3 Then
            iDays = RandomRange(5, 20)
        Else
            iDays = RandomRange(20, 60)
        End If
        With PlayerList.Item(iPID)
            .InjuryID = iInjury
            .TimeInjured = iDays
            .InjuryLength = iDays
            .DayInjured = League.GameDate
        End With
    End Sub

    ''' <summary>
    ''' The head coach sets the team's strategy: his pace picks the offence (1 to 6) and his
    ''' defensive intensity the man-to-man scheme (1 to 4).
    ''' </summary>
    Public Sub SetTeamStrategy(ByVal iTeam As Integer)
        With TeamList.Item(iTeam)
            If .GetCoachID(1) > 0 Then
                .OffStrat = Math.Max(1, Math.Min(6, 1 + Int((NonPlayerList.Item(.GetCoachID(1)).OffPace - 2) * 6 / 8)))
                .DefM2MStrat = Math.Max(1, Math.Min(4, 1 + Int((NonPlayerList.Item(.GetCoachID(1)).DefIntesity - 1) * 4 / 10)))
            Else
                .OffStrat = 1
                .DefM2MStrat = 1
            End If
        End With
    End Sub

    ''' <summary>
    ''' The European guide: the best ten players of the European teams (65 to 136) at each
    ''' position by credits, written as EuroGuide rows (Position, Rank, PlayerID) as the fantasy
    ''' guide is.
    ''' </summary>
    Public Sub InitializeEuroGuide()
        Dim lPlayers As New List(Of clsPlayer)
        Dim i As Integer, iPos As Integer, iRank As Integer
        Dim params As List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        For i = 1 To PlayerList.Count
            If PlayerList.Item(i).TeamID >= 65 And PlayerList.Item(i).TeamID <= 136 Then lPlayers.Add(PlayerList.Item(i))
        Next i
        g_gameDB.executeSQL("DELETE FROM EuroGuide")
        For iPos = 1 To 5
            iRank = 0
            For Each p As clsPlayer In lPlayers.Where(Function(o) o.Position = iPos).OrderByDescending(Function(o) CalcCredits(o.PlayerID)).Take(10)
                iRank = iRank + 1
                params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Position", .value = iPos})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Rank", .value = iRank})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = p.PlayerID})
                g_gameDB.preparedInsert("INSERT INTO EuroGuide (Position, Rank, PlayerID) VALUES (@Position, @Rank, @PlayerID)", params, Nothing)
            Next
        Next iPos
    End Sub

End Module
