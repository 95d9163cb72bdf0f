Option Strict Off
Option Explicit On

Partial Public Class CEndSeason

    Private ReadOnly sRecordNames() As String = {"Points", "Rebounds", "Assists", "Steals", "Blocks"}

    ''' <summary>
    ''' Enters each player's season totals in his team's and his league's season record books
    ''' (league 1 from CurrentStatsList, 2 the development league from DLeagueStatsList, 3 Europe).
    ''' </summary>
    Private Sub CheckForRecords()
        Dim i As Integer, k As Integer, t As Integer
        Dim oStat As clsStat
        Dim dValue(4) As Double

        For i = 1 To PlayerList.Count
            t = PlayerList.Item(i).TeamID
            If t >= 1 And t <= 136 Then
                If t > 32 And t <= 64 Then oStat = DLeagueStatsList.Item(i) Else oStat = CurrentStatsList.Item(i)
                If oStat IsNot Nothing AndAlso oStat.G > 0 Then
                    dValue(0) = oStat.Points
                    dValue(1) = oStat.ORebs + oStat.DRebs
                    dValue(2) = oStat.Assists
                    dValue(3) = oStat.Steals
                    dValue(4) = oStat.Blocks
                    For k = 0 To 4
                        AddRecord(sRecordNames(k), PlayerList.Item(i).PlayerID, t, dValue(k), "season")
                    Next k
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Enters a leaving player's career totals in the career books of his (last) team and league.
    ''' </summary>
    Private Sub CheckForCareerRecords(ByVal lPid As Integer)
        Dim t As Integer
        Dim dValue(4) As Double
        Dim k As Integer

        With PlayerList.Item(lPid)
            If .TeamID >= 1 And .TeamID <= 136 Then t = .TeamID Else t = .LastTeamID
            dValue(0) = .CareerPoints
            dValue(1) = .CareerRebounds
            dValue(2) = .CareerAssists
            dValue(3) = .CareerSteals
            dValue(4) = .CareerBlocks
        End With
        For k = 0 To 4
            AddRecord(sRecordNames(k), lPid, t, dValue(k), "career")
        Next k
    End Sub

    Private Sub AddRecord(ByVal sRecord As String, ByVal lPid As Integer, ByVal iTeam As Integer, ByVal dValue As Double, ByVal sType As String)
        Dim iLeague As Integer
        Dim oTeamBooks As clsTeamRecordList, oLeagueBooks As clsTeamRecordList

        If dValue <= 0 Or iTeam < 1 Or iTeam > 136 Then Exit Sub
        If iTeam <= 32 Then iLeague = 1 Else If iTeam <= 64 Then iLeague = 2 Else iLeague = 3
        If sType = "season" Then
            oTeamBooks = TeamSeasonRecordList
            oLeagueBooks = LeagueSeasonRecordList
        Else
            oTeamBooks = TeamCareerRecordList
            oLeagueBooks = LeagueCareerRecordList
        End If
        If oTeamBooks IsNot Nothing AndAlso oTeamBooks(CStr(iTeam)) IsNot Nothing Then UpdateTeamRecord(sRecord, lPid, iTeam, dValue, sType, "team")
        If oLeagueBooks IsNot Nothing AndAlso oLeagueBooks(CStr(iLeague)) IsNot Nothing Then UpdateTeamRecord(sRecord, lPid, iLeague, dValue, sType, "league")
    End Sub

    ''' <summary>
    ''' New contract demands for the season. Coaches and GMs ask each team (1 to 136) for the pay of
    ''' the job they can hold (head coach for level 1 and GMs, else assistant, CalcCoachMaxPay at
    ''' middling spend) scaled by their evaluations (80 is par) and greed, take three quarters of it
    ''' at least, and negotiate three times (a team that fired them, -1, stays closed). Players ask
    ''' their worth (GetCredDollarValue) scaled by greed, within the league maximum.
    ''' </summary>
    Public Sub SetNewDemands()
        Dim i As Integer, t As Integer
        Dim dQuality As Double
        Dim iDemand As Integer

        For i = 1 To NonPlayerList.Count
            With NonPlayerList.Item(i)
                If (.IsCoach Or .IsGM) And Not .IsHuman Then
                    dQuality = (.GetEvalOff(2) + .GetEvalDef(2) + .GetEvalPot(2) + .GetDevPlayer(2) + .GetStrategy(2)) / 5
                    For t = 1 To Math.Min(TeamList.Count, 136)
                        iDemand = Int(CalcCoachMaxPay(t, 3, If(.IsGM Or .CoachLevel <= 1, 1, 2)) * dQuality / 80 * (0.75 + .Greed * 0.05))
                        .SetCurrentDemand(iDemand, t)
                        .SetMinimumAccepting(Int(iDemand * 0.75), t)
                        .SetYearsDemand(If(.Age >= 60, 1, If(.Age >= 50, 2, 3)), t)
                        .SetMinimumYears(1, t)
                        If .GetChancesLeft(t) >= 0 Then .SetChancesLeft(3, t)
                    Next t
                End If
            End With
        Next i

        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                If .TeamID > 0 And .TeamID <= 136 Then
                    .CurrentDemand = Int(GetCredDollarValue(.PlayerID) * (0.9 + .Greed / 500))
                    If .CurrentDemand > League.GetLeagueMax(.GetExperience(1)) Then .CurrentDemand = League.GetLeagueMax(.GetExperience(1))
                    .MinimumAccepting = Int(.CurrentDemand * (0.75 + .Greed / 400))
                    .YearsDemand = Math.Max(1, Math.Min(5, 36 - .Age))
                    .MinimumYears = Math.Max(1, .YearsDemand - 2)
                    .ChancesLeft = 3
                End If
            End With
        Next i
    End Sub

    ''' <summary>
    ''' The contracts move on a season: every running contract loses a year and its later years
    ''' (and options) move up; the team payroll follows the new first year. A contract that ends now
    ''' keeps its last salary until ContractDecisions frees the player. Players who stay with a team
    ''' of the league earn a Bird year. The development league's players, whose rosters the season's
    ''' end empties (RetirePlayers), are free again for its draft (CDlgDraft).
    ''' </summary>
    Public Sub UpdateContracts()
        Dim i As Integer, y As Integer
        Dim iOld As Integer

        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                If .TeamID > 32 And .TeamID <= 64 Then
                    .LastTeamID = .TeamID
                    .TeamID = 0
                    .ContractYearsLeft = 0
                ElseIf .TeamID > 0 And .TeamID <= 136 And .ContractYearsLeft > 0 Then
                    .ContractYearsLeft = .ContractYearsLeft - 1
                    If .ContractYearsLeft > 0 Then
                        iOld = .GetContractYear(1)
                        For y = 1 To 6
                            .SetContractYear(.GetContractYear(y + 1), y)
                            .SetOptionType(.GetOptionType(y + 1), y)
                        Next y
                        .SetContractYear(0, 7)
                        .SetOptionType(0, 7)
                        TeamList.Item(.TeamID).TeamSalary = TeamList.Item(.TeamID).TeamSalary - iOld + .GetContractYear(1)
                    End If
                    If .TeamID <= 32 Then .BirdYears = .BirdYears + 1
                End If
            End With
        Next i

        For i = 1 To Math.Min(TeamList.Count, 64)
            If i <= 32 Then
                TeamList.Item(i).CapStatus = League.SalaryCap - TeamList.Item(i).TeamSalary
            Else
                TeamList.Item(i).TeamSalary = 0
                TeamList.Item(i).CapStatus = 420000
            End If
            TeamList.Item(i).UsedMidException = False
            TeamList.Item(i).UsedLowException = False
            TeamList.Item(i).OfferedMidException = False
            TeamList.Item(i).OfferedLowException = False
        Next i
    End Sub

    ''' <summary>
    ''' Owners set the season's plans: spending follows OwnerSpend, and the goal (PlanWin 0
    ''' rebuilding to 5 championship) follows OwnerWin, a step higher after a winning season (WinPct
    ''' 600) and a step lower after a losing one (under 400).
    ''' </summary>
    Public Sub SetOwnerPlans()
        Dim t As Integer
        Dim iPlan As Integer

        For t = 1 To League.NumTeams
            With TeamList.Item(t)
                .PlanSpend = .OwnerSpend
                iPlan = .OwnerWin - 1
                If .WinPct >= 600 Then
                    iPlan = iPlan + 1
                ElseIf .WinPct < 400 Then
                    iPlan = iPlan - 1
                End If
                .PlanWin = Math.Max(0, Math.Min(5, iPlan))
            End With
        Next t
    End Sub

End Class
