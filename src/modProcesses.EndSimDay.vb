' Runs the end-of-day step of the season simulation and decides whether simulation continues.
' CheckEndSimDay first confirms that every game on the current day has a score, then advances the
' date and runs injuries, weekly and monthly activity, CPU trades, notifications, CPU roster
' moves, tournament, cup, playoff and all-star setup, and autosave, finally setting the shared
' flags that stop or continue the sim. DailyInjuries rolls injuries and resets motivation for
' every player. ComputerTrades flags trade-block players and calls DoCPUTrades, and ComputerMoves
' runs a roster setup for one team. The routines share global state such as DaysToSim, bKillSim,
' intDay4Sim and League.GameDate.
Option Strict Off
Option Explicit On
Imports ElectricUI

Partial Module modProcesses
    Public Sub CheckEndSimDay()
        Dim x As Integer
        Dim intCPI(136) As Double
        Dim intSalCap As Double
        Dim z As Integer
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim evalGames As Boolean
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim g As Integer
        Dim h As Integer
        Dim wasDevelopDay As Boolean
        Dim i As Boolean
        Dim quitsim As Boolean
        Dim saveOK As Boolean
        Dim msg As String
        Dim strSQL As String
        Dim y As Integer

        Dim objPlayoffScheduleMaker As New CPlayoffScheduleMaker
        Dim objAllStarTeamSetup As New CAllStarSetup
        Dim allpromisequery As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim allpromiseresults As New List(Of Dictionary(Of String, Object))

        ' intDay4Sim keeps the day being finished; the trade and development checks below use it
        ' rather than League.GameDate, which AdvanceDate changes.
        intDay4Sim = League.GameDate

        intSalCap = (League.SalaryCap / SalaryFactor)

        ' i starts True and any game with a VisitorScore of 0 clears it, so the day only advances
        ' once every game on it has a score; if the day has no games, i stays True and the day
        ' advances.
        i = True

        PSDoevents()

        For x = 1 To ScheduleList(intDay4Sim).Count
            If ScheduleList(intDay4Sim).Item(x).VisitorScore = 0 Then
                i = False
            End If
        Next

        If i Then
            ' DaysToSim drops by one per completed day, and once it reaches zero the sim stops at
            ' the check further down.
            DaysToSim = DaysToSim - 1

            AdvanceDate(1)

            For x = 1 To PlayerList.Count
                ' Only active players on team IDs 1 to 32 accrue service days.
                If (PlayerList.Item(x).TeamID > 0 And PlayerList.Item(x).TeamID <= 32) And PlayerList.Item(x).Inactive = False Then
                    PlayerList.Item(x).ServiceDays = PlayerList.Item(x).ServiceDays + 1
                End If
            Next x

            ' This check runs on the date as set by AdvanceDate, before the one-day adjustment
            ' below, and clears all five defensive matchup slots of each team.
            If League.GameDate < 299 Or League.GameDate >= 352 Or League.GameDate = 311 Or _
                                    League.GameDate = 325 Or League.GameDate = 339 Then
                For x = 1 To TeamList.Count
                    For z = 1 To 5
                        TeamList.Item(x).SetDefMatchup(0, z)
                    Next z
                Next x
            End If

            ' From here until the matching increment, every date test runs against a value one
            ' lower than the date AdvanceDate left.
            League.GameDate = League.GameDate - 1

            ' Injuries, trades and notifications start at day 120; intangibles and promise checks
            ' run only from 120 through 296.
            If League.GameDate >= 120 Then
                If League.GameDate <= 296 Then
                    If League.UseInteraction Then
                        Call UpdateIntangibles()
                    End If
                    Call PromiseCheck(True)
                End If
                Call DailyInjuries()
                ' Weekly activity fires when the date leaves remainder 5 after division by 7, e.g.
                ' date 201: Int(201/7) = 28, 201 - 196 = 5.
                a = Int(League.GameDate / 7) ' weekly
                If League.GameDate - (7 * a) = 5 And League.GameDate <= 299 Then
                    Call WeeklyActivity()
                End If

                ' These six dates are each one less than the autosave dates below, because the
                ' date is restored in between.
                If League.GameDate = 164 Or League.GameDate = 195 Or League.GameDate = 226 Or League.GameDate = 254 Or League.GameDate = 285 Or _
                                   League.GameDate = 296 Then
                    Call MonthlyActivity()
                End If
                ' TradeOffer is cleared before ComputerTrades so the notification check further
                ' down only sees values set during this pass.
                TradeOffer = False
                ' CPU trades run through day 234; on day 236 every player's trade-block flag is
                ' cleared; day 235 does neither.
                If intDay4Sim <= 234 Then
                    Call ComputerTrades()
                ElseIf intDay4Sim = 236 Then
                    For x = 1 To PlayerList.Count
                        PlayerList.Item(x).TradeBlock = False
                    Next x
                End If
                For x = 1 To TeamList.Count
                    If TeamList.Item(x).HumanOwned Then
                        z = TeamList.Item(x).NumPlayers
                        For b = 1 To z
                            ' Only injuries dated on the current adjusted date and lasting more
                            ' than 7 days produce a toast for human-owned teams.
                            If PlayerList.Item(TeamList.Item(x).GetCurrentPlayers(b)).DayInjured = League.GameDate And PlayerList.Item(TeamList.Item(x).GetCurrentPlayers(b)).TimeInjured > 7 Then
                                msg = PlayerList.Item(TeamList.Item(x).GetCurrentPlayers(b)).GetFirstName + " " + PlayerList.Item(TeamList.Item(x).GetCurrentPlayers(b)).GetLastName + " has suffered an injury."
                                ' The name is placed inside a single-quoted JavaScript string, so
                                ' apostrophes and double quotes are replaced with HTML entities
                                ' first.
                                msg = msg.Replace("'", "&apos;")
                                msg = msg.Replace("""", "&quot;")
                                g_webUI.executeJavaScript("injuryToast('" & msg & "')")
                                ' Setting DaysToSim to zero makes the quit check at the end of the
                                ' day stop the simulation.
                                If bInjuryStop Then DaysToSim = 0
                            End If
                        Next b

                    End If
                Next x
                ' Email handling runs only outside multiplayer leagues and reads the whole Emails
                ' table of each human GM's owner database.
                If League.IsMPLeague = False Then
                    'get emails since one or more may have ben sent
                    For x = 1 To TeamList.Count
                        If TeamList.Item(x).HumanOwned AndAlso NonPlayerList.Item(TeamList.Item(x).GMID).IsHuman Then
                            allpromiseresults = g_ownerDB(CShort(TeamList.Item(x).GMID)).loadDataListSQL("SELECT * FROM Emails")


                            For Each row In allpromiseresults

                                If row("TeamID") = TeamList.Item(x).TeamID Then
                                    ' An email needing action that arrived today can stop the sim;
                                    ' an older one still needing action is marked as taken through
                                    ' a parameterized UPDATE, so it no longer counts as pending.
                                    If row("ActionNeeded") And row("ActionTaken") = 0 And row("Day") = League.GameDate Then
                                        If bEmailStop Then
                                            DaysToSim = 0
                                        End If
                                    ElseIf row("ActionNeeded") = 1 And row("ActionTaken") = 0 And row("Day") < League.GameDate Then
                                        allpromisequery = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                        allpromisequery.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 1})
                                        allpromisequery.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ID", .value = row("ID")})

                                        strSQL = "UPDATE Emails SET ActionTaken = @ActionTaken WHERE ID = @ID"
                                        g_ownerDB(TeamList.Item(x).GMID).preparedInsert(strSQL, allpromisequery, Nothing)
                                    End If
                                End If
                            Next
                        End If
                    Next
                    If TradeOffer Then
                        msg = "You have a trade offer waiting in your email inbox!"
                        g_webUI.executeJavaScript("tradenotifyToast('" & msg & "')")
                        If bEmailStop Then DaysToSim = 0
                    End If
                End If
            End If

            ' Player development runs on days 203 and 273 of the day being finished.
            If intDay4Sim = 203 Or intDay4Sim = 273 Then
                Call DevelopPlayers()
            End If

            ' h is the last team index handled by the second ComputerMoves loop: 64 when foreign
            ' leagues are ignored, otherwise 136.
            If League.IgnoreForeign Then h = 64 Else h = 136

            For x = 1 To League.NumTeams
                ' A team gets CPU roster moves when its GM (or, in local mode, its first coach) is
                ' not human, or for every team when AutoDepth is on.
                If (League.LocalMode = False And NonPlayerList.Item(TeamList.Item(x).GMID).IsHuman = False) Or _
                     (League.LocalMode And NonPlayerList.Item(TeamList.Item(x).GetCoachID(1)).IsHuman = False) Or League.AutoDepth Then
                    Call ComputerMoves(TeamList.Item(x).TeamID)
                End If
            Next x

            For x = 33 To h
                If (League.LocalMode = False And NonPlayerList.Item(TeamList.Item(x).GMID).IsHuman = False) Or _
                      (League.LocalMode And NonPlayerList.Item(TeamList.Item(x).GetCoachID(1)).IsHuman = False) Or League.AutoDepth Then
                    Call ComputerMoves(TeamList.Item(x).TeamID)
                End If
            Next x
            '
            ' Setup the Southern League tournament at the beginning of month 5
            '
            If League.GameDate = 23 Then
                objPlayoffScheduleMaker.SetupSLTournament()
                '
                ' Update the SL tournament during days 24 and 25 of month 5
                '
            ElseIf League.GameDate = 24 Or League.GameDate = 25 Then
                objPlayoffScheduleMaker.UpdateSLTournament()
            End If

            ' From day 296 on, playoff brackets 1 and 2 are initialized every day; bracket 3 joins
            ' from day 334 and the cup updates on 316 only when foreign leagues are played.
            If League.GameDate >= 296 Then
                For x = 1 To 2
                    objPlayoffScheduleMaker.Initialize(x)
                Next x

                If (League.GameDate >= 334 And League.IgnoreForeign = False) Then objPlayoffScheduleMaker.Initialize(3)
                If League.GameDate = 316 And League.IgnoreForeign = False Then objPlayoffScheduleMaker.UpdateCup()
            ElseIf League.GameDate = 241 Then
                ' Day 241 builds the all-star teams; the listed dates after it update the cup,
                ' again only when foreign leagues are played.
                objAllStarTeamSetup.Initialize()
            ElseIf (League.GameDate = 206 Or League.GameDate = 262 Or League.GameDate = 282 Or League.GameDate = 287 Or League.GameDate = 289 Or League.GameDate = 290) _
                And League.IgnoreForeign = False Then
                'update cup
                objPlayoffScheduleMaker.UpdateCup()
            End If

            ' Restores the date lowered earlier, so the autosave and end checks see the date
            ' AdvanceDate set.
            League.GameDate = League.GameDate + 1

            If League.GameDate = 165 Or League.GameDate = _
                    196 Or League.GameDate = _
                    227 Or League.GameDate = _
                   255 Or League.GameDate = _
                   286 Or League.GameDate = _
                   297 Then
                If League.AutoSave Then
                    Call autoSave()
                End If
            End If

            ' Day 353 always ends the run whatever DaysToSim holds.
            If League.GameDate = 353 Then DaysToSim = 0

            ' Ending sets bKillSim and clears g_iStartSim; continuing copies the new date into
            ' intDay4Sim and intCurrentDay for the next day.
            If DaysToSim <= 0 Then
                quitsim = True
                bKillSim = True
            Else
                quitsim = False
            End If

            If quitsim Then
                g_iStartSim = 0
            Else
                intDay4Sim = League.GameDate
                intCurrentDay = intDay4Sim
            End If
        Else
            ' An unfinished day stops the sim without advancing the date or touching DaysToSim.
            bKillSim = True
        End If
    End Sub

    ''' <summary>
    ''' Each call builds a new CRosterSetup and initializes it for the given team ID, with False as
    ''' the second argument.
    ''' </summary>
    Public Sub ComputerMoves(ByRef intTeam As Integer)
        Dim objCRS As New CRosterSetup
        objCRS.Initialize(intTeam, False)
    End Sub

    ''' <summary>
    ''' Rolls daily injuries for uninjured players on teams and recomputes motivation from contract
    ''' length, coach personality and attitude.
    ''' </summary>
    Public Sub DailyInjuries()
        Dim x As Integer
        Dim a As Integer
        Dim objPlayer As clsPlayer
        Dim chance As Integer
        Dim x1 As Integer
        Dim testInj As Boolean
        '
        'See if any players get injured....
        '
        For x = 1 To PlayerList.Count
            objPlayer = PlayerList.Item(x)
            ' Only players without an injury and on team IDs 1 to 999 are rolled.
            If objPlayer.InjuryID = 0 And objPlayer.TeamID > 0 And objPlayer.TeamID < 1000 Then
                testInj = True
                ' Team IDs up to 64 stop rolling after day 296, foreign teams above 64 after day
                ' 328.
                If objPlayer.TeamID <= 64 Then 'nba team, in nba season?
                    If League.GameDate > 296 Then testInj = False
                ElseIf objPlayer.TeamID > 64 Then 'foreign team, in foreign season?
                    If League.GameDate > 328 Then testInj = False
                End If

                If testInj Then 'run chance for injury for each player on team every day 
                    If League.InjuryFactor > 0 Then
                        ' With InjuryFactor 100 the roll spans 1 to 300, and a result of 5 or less
                        ' injures, roughly 5 in 300 per day; factor 200 halves the range to 1 to
                        ' 150, doubling the odds; a factor of 0 or less forces 1000, so no injury.
                        chance = RandomRange(1, Int(300 / (League.InjuryFactor / 100))) 'top end chance is 3% - 10% serious injury
                    Else
                        chance = 1000
                    End If

                    If chance <= 5 Then 'injured! -- lower the chance if 3% for injury, higher chance if 10% injury
                        ' The injury ID is drawn from 21 to 40 and the healing time from 1 to 4
                        ' days, stored as both remaining and total length.
                        x1 = RandomRange(21, 40)
                        'set days to heal
                        a = RandomRange(1, 4)
                        objPlayer.TimeInjured = a
                        objPlayer.InjuryLength = a
                        objPlayer.DayInjured = League.GameDate
                        objPlayer.InjuryID = x1
                    End If
                End If
            End If
            ' Team IDs 0, 500 and 1000 count as free agents and get full motivation.
            If objPlayer.TeamID = 0 Or objPlayer.TeamID = 500 Or objPlayer.TeamID = 1000 Then 'fa
                objPlayer.Motivation = 100
            Else 'with team
                ' Base motivation comes from the furthest contract year with a nonzero value, from
                ' 80 for year 7 up to 100 for year 1; with no nonzero year, the old value is kept.
                If objPlayer.GetContractYear(7) > 0 Then
                    objPlayer.Motivation = 80
                ElseIf objPlayer.GetContractYear(6) > 0 Then
                    objPlayer.Motivation = 85
                ElseIf objPlayer.GetContractYear(5) > 0 Then
                    objPlayer.Motivation = 90
                ElseIf objPlayer.GetContractYear(4) > 0 Then
                    objPlayer.Motivation = 90
                ElseIf objPlayer.GetContractYear(3) > 0 Then
                    objPlayer.Motivation = 95
                ElseIf objPlayer.GetContractYear(2) > 0 Then
                    objPlayer.Motivation = 95
                ElseIf objPlayer.GetContractYear(1) > 0 Then
                    objPlayer.Motivation = 100
                End If
                ' Worked example: contract through year 3 gives 95, a coach with personality 7 or
                ' more adds 5 for 100, and any attitude below 20 but none below 10 subtracts 5 for
                ' 95; the cap to 100 applies only after these changes.
                If NonPlayerList.Item(TeamList.Item(objPlayer.TeamID).GetCoachID(1)).Personality >= 7 Then objPlayer.Motivation = objPlayer.Motivation + 5 'LEADER
                If (objPlayer.AttitudeC < 10 Or objPlayer.AttitudeT < 10 Or objPlayer.AttitudeO < 10) Then
                    objPlayer.Motivation = objPlayer.Motivation - 10
                ElseIf (objPlayer.AttitudeC < 20 Or objPlayer.AttitudeT < 20 Or objPlayer.AttitudeO < 20) Then
                    objPlayer.Motivation = objPlayer.Motivation - 5
                End If
                If objPlayer.Motivation > 100 Then objPlayer.Motivation = 100
            End If
        Next x
    End Sub

    ''' <summary>
    ''' Updates trade-block flags for CPU-run teams and starts CPU trades, with rules that depend on
    ''' the date and team record.
    ''' </summary>
    Private Sub ComputerTrades()
        Dim x As Integer
        Dim z As Integer
        Dim a As Integer
        Dim curTeam As Integer
        Dim curPlayer As Integer
        Dim msg As String
        Dim endyear As Boolean

        For x = 1 To League.NumTeams
            ' The block is rebuilt each day: any attitude value of 20 or less puts a player on it,
            ' otherwise the flag is cleared, for teams with a non-human GM or when AutoManage is
            ' on.
            If NonPlayerList.Item(TeamList.Item(x).GMID).IsHuman = False Or League.AutoManage Then
                'find guys with bad attitude - put on block
                a = TeamList.Item(x).NumPlayers
                For z = 1 To a
                    If PlayerList.Item(TeamList.Item(x).GetCurrentPlayers(z)).AttitudeC <= 20 Or PlayerList.Item(TeamList.Item(x).GetCurrentPlayers(z)).AttitudeT <= 20 Or PlayerList.Item(TeamList.Item(x).GetCurrentPlayers(z)).AttitudeO <= 20 Then
                        PlayerList.Item(TeamList.Item(x).GetCurrentPlayers(z)).TradeBlock = True
                    Else
                        PlayerList.Item(TeamList.Item(x).GetCurrentPlayers(z)).TradeBlock = False
                    End If
                Next z

                ' From day 154, healthy players aged 26 or more with Credits of 930 or more in
                ' depth-chart slots 9 to 12 are added to the block.
                If League.GameDate >= 154 Then
                    'put vets w/ high sal/playtime on trading block
                    For z = 9 To 12
                        If TeamList.Item(x).GetDepthChart(z) > 0 Then
                            If PlayerList.Item(TeamList.Item(x).GetDepthChart(z)).Credits >= 930 And _
                                PlayerList.Item(TeamList.Item(x).GetDepthChart(z)).Age >= 26 And _
                                PlayerList.Item(TeamList.Item(x).GetDepthChart(z)).InjuryID = 0 Then
                                PlayerList.Item(TeamList.Item(x).GetDepthChart(z)).TradeBlock = True
                            End If
                        End If
                    Next z
                End If

                ' From day 226, teams with WinPct of 450 or less also block every healthy player
                ' aged 26 or more with Credits of 630 or more.
                If League.GameDate >= 226 Then
                    If TeamList.Item(x).WinPct <= 450 Then
                        a = TeamList.Item(x).NumPlayers
                        For z = 1 To a
                            If PlayerList.Item(TeamList.Item(x).GetCurrentPlayers(z)).Credits >= 630 And _
                                PlayerList.Item(TeamList.Item(x).GetCurrentPlayers(z)).Age >= 26 And _
                                PlayerList.Item(TeamList.Item(x).GetCurrentPlayers(z)).TimeInjured = 0 Then
                                PlayerList.Item(TeamList.Item(x).GetCurrentPlayers(z)).TradeBlock = True
                            End If
                        Next z
                    End If

                End If


            End If
        Next x

        ' Days 232 and 233 let CPU teams with WinPct of 575 or more trade; before day 220 CPU
        ' teams under 15 players trade on a 5 in 100 roll; days 220 to 227 also need WinPct of 525
        ' or more; days 228 to 231 run no CPU trades.
        If League.GameDate > 231 And League.GameDate <= 233 Then
            For x = 1 To League.NumTeams
                If NonPlayerList.Item(TeamList.Item(x).GMID).IsHuman = False And TeamList.Item(x).WinPct >= 575 Then
                    TradeCameFrom = "sim"
                    curTeam = TeamList.Item(x).TeamID
                    endyear = False
                    DoCPUTrades(curTeam, endyear)
                End If
            Next x
        ElseIf League.GameDate < 228 Then
            If League.GameDate < 220 Then
                For x = 1 To League.NumTeams
                    If NonPlayerList.Item(TeamList.Item(x).GMID).IsHuman = False And TeamList.Item(x).NumPlayers < 15 Then
                        ' Int(Rnd() * 100) + 1 yields 1 to 100, so the test passes for 5 of the
                        ' 100 values.
                        If CInt(Int(Rnd() * 100) + 1) <= 5 Then
                            TradeCameFrom = "sim"
                            curTeam = TeamList.Item(x).TeamID
                            endyear = False
                            DoCPUTrades(curTeam, endyear)
                        End If
                    End If
                Next x
            Else
                For x = 1 To League.NumTeams
                    If NonPlayerList.Item(TeamList.Item(x).GMID).IsHuman = False And TeamList.Item(x).NumPlayers < 15 Then
                        If CInt(Int(Rnd() * 100) + 1) <= 5 Then
                            If TeamList.Item(x).WinPct >= 525 And TeamList.Item(x).NumPlayers < 15 Then
                                TradeCameFrom = "sim"
                                curTeam = TeamList.Item(x).TeamID
                                endyear = False
                                DoCPUTrades(curTeam, endyear)
                            End If
                        End If
                    End If
                Next x
            End If
        End If
    End Sub
End Module
