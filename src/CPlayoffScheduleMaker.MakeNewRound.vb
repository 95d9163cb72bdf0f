' Builds the next round of playoff games for one league from the results of the round just
' finished. The current day (intDay) is turned into a playoff week using thresholds chosen by
' iLeague. Teams whose losses in the finished series reach the format's limit are then marked out.
' The surviving opponents are paired by seed, bracket slot or scan order, depending on the format
' string sPlayoffType, and for each pairing the team with more wins gets the home-heavy slots. A
' fixed run of games is appended to the per-day lists in ScheduleList, each numbered from the
' shared League.TotalGames counter, and last the league's series win and loss counters are zeroed,
' which has to follow the elimination and bracket checks because both read those counters.
Partial Public Class CPlayoffScheduleMaker

    ''' <summary>
    ''' iLeague selects both the day thresholds and the team range reset at the end: 1 covers teams
    ''' 1 to League.NumTeams, 2 covers indexes 33 to 64, and 3 or more covers one block of eight (3
    ''' gives 65 to 72, 4 gives 73 to 80). The format branch is picked by sPlayoffType alone, so the
    ''' caller must pass a league whose week numbers fit the format; for example the 1-1-3 branch
    ''' schedules days 308 to 315, which line up with the weeks the iLeague 2 thresholds return.
    ''' </summary>
    Private Sub MakeNewRound(ByVal iLeague As Integer)

        ' Set up local variables and objects
        Dim lWeek, lHighSeedCnt, lLowSeedCnt, i As Integer
        ' lHighWins and lLowWins hold the Wins (or DivWins in the 3-5 format) of the two teams
        ' found by the plain scans; they are set only when a surviving team is found, so a side
        ' with no survivor compares as zero.
        Dim lHighWins, lLowWins As Integer
        Dim lHighTeamID, lLowTeamID As Integer
        ' Every game below assigns a fresh clsSchedule to tmpSchedule before filling it, so each
        ' entry added to ScheduleList is a separate instance; the instance created here is
        ' replaced before it is ever used.
        Dim tmpSchedule As New clsSchedule

        'Start date of week 5 is day 310
        'Start date of week 6 is day 324
        'Start date of week 7 is day 338
        lWeek = 0
        ' Worked example for league 1: intDay 315 fails the 310 test and passes the 324 test, so
        ' lWeek is 2; intDay 339 fails all three upper bounds and lands in week 4. Every possible
        ' day falls into one of the four tests, so lWeek is never left at 0 for league 1.
        If iLeague = 1 Then
            If intDay <= 310 Then       'Week Five
                lWeek = 1
            ElseIf intDay <= 324 Then   'Week Six
                lWeek = 2
            ElseIf intDay <= 338 Then   'Week Seven
                lWeek = 3
            ElseIf intDay > 338 Then    'Week Eight Begins
                lWeek = 4
            End If
        ElseIf iLeague = 2 Then
            ' League 2 weeks are only one or two days wide: day 306 or earlier is week 1, day 307
            ' or 308 is week 2, and day 309 onward is week 3. These match the single games placed
            ' on day 308 and the series starting on day 311 in the 1-1-3 branch.
            If intDay <= 306 Then
                lWeek = 1
            ElseIf intDay <= 308 Then
                lWeek = 2
            ElseIf intDay > 308 Then
                lWeek = 3
            End If
        Else    ' = Conf Tournir
            'We don't use the system to determine week for conference.
            If intDay <= 339 Then
                ' Any iLeague other than 1 or 2, including the leagues of 3 and up served by the
                ' 3-5 branch, gets only two weeks split at day 339. Day 340 gives week 2, which is
                ' the week in which the 3-5 branch builds its series starting on day 342.
                lWeek = 1     ' First week of Conference Tournament
            ElseIf intDay > 339 Then    ' Set up for second week
                lWeek = 2
            End If
        End If

        ' Both IDs start at 0; when no branch below matches the current week, nothing is scheduled
        ' and they stay unused. Each pairing block resets them again before its own search, so
        ' values from an earlier pairing never carry over.
        lHighTeamID = 0
        lLowTeamID = 0
        ' The 7-7 format schedules only in week 2, pairing the sole survivor of conference 1 with
        ' the sole survivor of conference 2. PromiseCheck(False) runs on every call in this
        ' format, before the elimination pass, whereas the longer formats call it on one
        ' particular day only.
        If sPlayoffType = "7-7" Then
            'Clear the seeding for all the loosing teams since the start of the playoffs
            PromiseCheck(False)
            ' A team is marked out when it has exactly four series losses and a positive seed;
            ' teams with seed 0 are never touched here. PlayoffLosses is read before the reset at
            ' the end of this method zeroes it, so the counts still describe the series just
            ' finished.
            For i = 1 To League.NumTeams
                If TeamList(i).PlayoffLosses = 4 And TeamList(i).PlayoffSeed > 0 Then    ' Trains the loosing teams from playoff contention
                    TeamList(i).StillInPlayoffs = False
                End If
            Next i
            ' Now best two teams fight it out for
            ' The start of WEEK 7 = Day 324

            ' Get HIGH winner and LOW winner
            If lWeek = 2 Then
                ' Each scan keeps the last qualifying team in index order, so it relies on exactly
                ' one conference 1 team still being in the playoffs. With none, the ID stays 0 and
                ' lHighWins keeps its starting zero.
                lHighTeamID = 0
                lLowTeamID = 0
                For i = 1 To League.NumTeams
                    ' See if there is a winner
                    If TeamList(i).ConferenceID = 1 And TeamList(i).StillInPlayoffs = True Then
                        lHighWins = TeamList(i).Wins
                        lHighTeamID = TeamList(i).TeamID
                    End If
                Next i
                For i = 1 To League.NumTeams
                    ' See if there is a winner
                    If TeamList(i).ConferenceID = 2 And TeamList(i).StillInPlayoffs = True Then
                        lLowWins = TeamList(i).Wins
                        lLowTeamID = TeamList(i).TeamID
                    End If
                Next i
                ' Home advantage goes to the finalist with strictly more Wins; on a tie the
                ' conference 1 team keeps it. Example: conference 1 champion at 48 Wins and
                ' conference 2 champion at 52 causes a swap, so the conference 2 team becomes
                ' lHighTeamID and hosts games 1, 2, 5 and 7.
                If lLowWins > lHighWins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                ' The seven games run every second day from 312 to 324 in a 2-2-1-1-1 pattern: the
                ' high team hosts days 312, 314, 320 and 324, the low team 316, 318 and 322.
                ' League.TotalGames is bumped before being copied into GameNo, so each game gets
                ' the next unused number, and each game goes into the list for its own day. All
                ' seven are added now, before any of them is played.
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 312
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 314
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                ' Game 3 is the first one the lower team hosts. Every seven-game block in this
                ' method uses this same order of hosts, differing only in its starting day, so a
                ' change to the order here should be made in all of them to keep series
                ' consistent.
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 316
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 318
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 320
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 322
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 324
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

            End If

        ElseIf sPlayoffType = "7-7-7" Then
            'Clear the seeding for all the loosing teams since the start of the playoffs
            For i = 1 To League.NumTeams
                ' The 7-7-7 format drops teams on the same four-loss rule. Here
                ' PromiseCheck(False) runs only when intDay is 312, the first day of the week 2
                ' series, and only after the elimination pass has run.
                If TeamList(i).PlayoffLosses = 4 And TeamList(i).PlayoffSeed > 0 Then    ' Trains the loosing teams from playoff contention
                    TeamList(i).StillInPlayoffs = False
                End If
            Next i
            ' Now best two teams fight it out for
            ' The start of WEEK 7 = Day 324
            'Put promise check here to avoid bug of somehow having two different winning teams - it only happens vary rarely
            If intDay = 312 Then PromiseCheck(False)

            ' Get HIGH winner and LOW winner
            If lWeek = 2 Then
                ' Week 2 builds one series inside each conference. The seed search keeps the
                ' smallest surviving seed in lHighSeedCnt and moves the other one into
                ' lLowSeedCnt, which identifies both remaining teams when exactly two conference 1
                ' teams are left.
                lHighTeamID = 0
                lLowTeamID = 0
                lHighSeedCnt = 0
                lLowSeedCnt = 0
                For i = 1 To League.NumTeams
                    ' See if there is a winner
                    If TeamList(i).ConferenceID = 1 And TeamList(i).StillInPlayoffs = True Then
                        ' Trace with surviving seeds 3 then 1: seed 3 arrives while the high mark
                        ' is 0, so low becomes 0 and high 3; seed 1 is smaller, so low becomes 3
                        ' and high 1. In the other order, seed 1 sets high to 1, then seed 3 fails
                        ' the test and becomes low. Either way high ends at 1 and low at 3.
                        If TeamList(i).PlayoffSeed < lHighSeedCnt Or lHighSeedCnt = 0 Then
                            lLowSeedCnt = lHighSeedCnt
                            lHighSeedCnt = TeamList(i).PlayoffSeed
                        Else
                            lLowSeedCnt = TeamList(i).PlayoffSeed
                        End If
                    End If
                Next i
                ' The second scan turns the two seed numbers back into team IDs and does not check
                ' StillInPlayoffs, so it depends on each seed number appearing only once among
                ' conference 1 teams.
                For i = 1 To League.NumTeams
                    ' Determine teams
                    If TeamList(i).ConferenceID = 1 Then
                        If TeamList(i).PlayoffSeed = lHighSeedCnt Then
                            lHighTeamID = TeamList(i).TeamID
                        ElseIf TeamList(i).PlayoffSeed = lLowSeedCnt Then
                            lLowTeamID = TeamList(i).TeamID
                        End If
                    End If
                Next i
                ' TeamList is indexed here by TeamID rather than by loop position, so this step
                ' assumes a team's TeamID equals its index in TeamList. The better seed keeps home
                ' advantage unless the lower seed has strictly more Wins; equal Wins leave the
                ' seed order unchanged.
                If TeamList(lLowTeamID).Wins > TeamList(lHighTeamID).Wins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                ' Conference 1's series takes days 312 to 324 in the standard seven-game host
                ' order, numbered from League.TotalGames like every other game.
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 312
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 314
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 316
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 318
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 320
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 322
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 324
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                ' Conference 2 repeats the same search from cleared values. Its series uses the
                ' same days as conference 1's, so after this branch each of days 312 to 324 holds
                ' two games, one per conference.
                lHighTeamID = 0
                lLowTeamID = 0
                lHighSeedCnt = 0
                lLowSeedCnt = 0
                For i = 1 To League.NumTeams
                    ' See if there is a leader
                    If TeamList(i).ConferenceID = 2 And TeamList(i).StillInPlayoffs = True Then
                        If TeamList(i).PlayoffSeed < lHighSeedCnt Or lHighSeedCnt = 0 Then
                            lLowSeedCnt = lHighSeedCnt
                            lHighSeedCnt = TeamList(i).PlayoffSeed
                        Else
                            lLowSeedCnt = TeamList(i).PlayoffSeed
                        End If
                    End If
                Next i
                For i = 1 To League.NumTeams
                    ' Determine teams
                    If TeamList(i).ConferenceID = 2 Then
                        If TeamList(i).PlayoffSeed = lHighSeedCnt Then
                            lHighTeamID = TeamList(i).TeamID
                        ElseIf TeamList(i).PlayoffSeed = lLowSeedCnt Then
                            lLowTeamID = TeamList(i).TeamID
                        End If
                    End If
                Next i
                ' Same TeamID-as-index lookup and strict Wins comparison as for conference 1; with
                ' equal Wins the better surviving seed hosts the first two games.
                If TeamList(lLowTeamID).Wins > TeamList(lHighTeamID).Wins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 312
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 314
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 316
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 318
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 320
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 322
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 324
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

            ElseIf lWeek = 3 Then
                ' SECOND ROUND PLAYOFF
                lHighTeamID = 0
                ' Week 3 of 7-7-7 is the final between the two conference champions. Each scan
                ' keeps the last surviving team of its conference, so exactly one survivor per
                ' conference is expected once the week 2 losers were marked out at the top of this
                ' call.
                lLowTeamID = 0
                For i = 1 To League.NumTeams
                    ' See if there is a leader
                    If TeamList(i).ConferenceID = 1 And TeamList(i).StillInPlayoffs = True Then
                        lHighWins = TeamList(i).Wins
                        lHighTeamID = TeamList(i).TeamID
                    End If
                Next i
                For i = 1 To League.NumTeams
                    ' See if there is a leader
                    If TeamList(i).ConferenceID = 2 And TeamList(i).StillInPlayoffs = True Then
                        lLowWins = TeamList(i).Wins
                        lLowTeamID = TeamList(i).TeamID
                    End If
                Next i
                ' The champion with strictly more Wins becomes the high team; on a tie the
                ' conference 1 champion keeps home advantage.
                If lLowWins > lHighWins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                ' The final runs every second day from 326 to 338, seven games with the high team
                ' hosting the first, second, fifth and seventh.
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 326
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 328
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 330
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 332
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 334
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 336
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 338
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

            End If
        ElseIf sPlayoffType = "7-7-7-7" Then
            'Clear the seeding for all the loosing teams since the start of the playoffs
            For i = 1 To League.NumTeams
                ' The 7-7-7-7 format drops teams on the same four-loss rule, and calls
                ' PromiseCheck(False) only when intDay is 326, the first day of the week 3 series.
                If TeamList(i).PlayoffLosses = 4 And TeamList(i).PlayoffSeed > 0 Then    ' Trains the loosing teams from playoff contention
                    TeamList(i).StillInPlayoffs = False
                End If
            Next i
            ' Now best two teams fight it out for
            ' The start of WEEK 7 = Day 324
            'Put promise check here to avoid bug of somehow having two different winning teams - it only happens vary rarely
            If intDay = 326 Then PromiseCheck(False)
            ' Get HIGH winner and LOW winner
            If lWeek = 2 Then
                ' Week 2 of the four-round format follows a fixed bracket in each conference: the
                ' winner of the 1-versus-8 series meets the winner of 4-versus-5, and the winner
                ' of 2-versus-7 meets the winner of 3-versus-6. A series winner is recognised by
                ' PlayoffWins equal to 4, which is why the counters are zeroed only at the end of
                ' this method.
                lHighTeamID = 0
                lLowTeamID = 0
                For i = 1 To League.NumTeams
                    ' Example: if seed 8 won its series and seed 5 won the other, the 8 seed's ID
                    ' goes to lHighTeamID and the 5 seed's to lLowTeamID. The losing team of each
                    ' pair has fewer than four PlayoffWins and leaves the ID alone.
                    If TeamList(i).PlayoffSeed = 1 And TeamList(i).ConferenceID = 1 Then
                        If TeamList(i).PlayoffWins = 4 Then lHighTeamID = TeamList(i).TeamID
                    ElseIf TeamList(i).PlayoffSeed = 8 And TeamList(i).ConferenceID = 1 Then
                        If TeamList(i).PlayoffWins = 4 Then lHighTeamID = TeamList(i).TeamID
                    ElseIf TeamList(i).PlayoffSeed = 4 And TeamList(i).ConferenceID = 1 Then
                        If TeamList(i).PlayoffWins = 4 Then lLowTeamID = TeamList(i).TeamID
                    ElseIf TeamList(i).PlayoffSeed = 5 And TeamList(i).ConferenceID = 1 Then
                        If TeamList(i).PlayoffWins = 4 Then lLowTeamID = TeamList(i).TeamID
                    End If
                Next i
                ' The first swap orders the pair by seed: with high at seed 8 and low at seed 5, 5
                ' is smaller, so the 5 seed becomes lHighTeamID. The second swap then lets Wins
                ' override seed when the lower seed has strictly more, so the host can end up
                ' being the worse seed.
                If TeamList(lLowTeamID).PlayoffSeed < TeamList(lHighTeamID).PlayoffSeed Then
                    Dim lTemp As Integer = lLowTeamID
                    lLowTeamID = lHighTeamID
                    lHighTeamID = lTemp
                End If
                If TeamList(lLowTeamID).Wins > TeamList(lHighTeamID).Wins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                ' The 1/8 against 4/5 series of conference 1 takes days 312 to 324 in the standard
                ' seven-game host order.
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 312
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 314
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 316
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 318
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 320
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 322
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 324
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                ' Second half of conference 1's bracket, the 2/7 winner against the 3/6 winner.
                ' The IDs are cleared first so that the pair found for the other half is not
                ' reused if a slot finds no four-win team.
                lHighTeamID = 0
                lLowTeamID = 0
                For i = 1 To League.NumTeams
                    If TeamList(i).PlayoffSeed = 2 And TeamList(i).ConferenceID = 1 Then
                        If TeamList(i).PlayoffWins = 4 Then lHighTeamID = TeamList(i).TeamID
                    ElseIf TeamList(i).PlayoffSeed = 7 And TeamList(i).ConferenceID = 1 Then
                        If TeamList(i).PlayoffWins = 4 Then lHighTeamID = TeamList(i).TeamID
                    ElseIf TeamList(i).PlayoffSeed = 3 And TeamList(i).ConferenceID = 1 Then
                        If TeamList(i).PlayoffWins = 4 Then lLowTeamID = TeamList(i).TeamID
                    ElseIf TeamList(i).PlayoffSeed = 6 And TeamList(i).ConferenceID = 1 Then
                        If TeamList(i).PlayoffWins = 4 Then lLowTeamID = TeamList(i).TeamID
                    End If
                Next i
                ' Same two-step ordering: first by seed so the better seed is high, then by Wins
                ' if the other team has strictly more.
                If TeamList(lLowTeamID).PlayoffSeed < TeamList(lHighTeamID).PlayoffSeed Then
                    Dim lTemp As Integer = lLowTeamID
                    lLowTeamID = lHighTeamID
                    lHighTeamID = lTemp
                End If
                If TeamList(lLowTeamID).Wins > TeamList(lHighTeamID).Wins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                ' Both conference 1 series share days 312 to 324, and conference 2 adds two more
                ' below, so each of those days ends up with four games in week 2.
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 312
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 314
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 316
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 318
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 320
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 322
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 324
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                ' Conference 2 repeats the 1/8 against 4/5 pairing with the same PlayoffWins test
                ' and the same seed and Wins ordering.
                lHighTeamID = 0
                lLowTeamID = 0
                For i = 1 To League.NumTeams
                    If TeamList(i).PlayoffSeed = 1 And TeamList(i).ConferenceID = 2 Then
                        If TeamList(i).PlayoffWins = 4 Then lHighTeamID = TeamList(i).TeamID
                    ElseIf TeamList(i).PlayoffSeed = 8 And TeamList(i).ConferenceID = 2 Then
                        If TeamList(i).PlayoffWins = 4 Then lHighTeamID = TeamList(i).TeamID
                    ElseIf TeamList(i).PlayoffSeed = 4 And TeamList(i).ConferenceID = 2 Then
                        If TeamList(i).PlayoffWins = 4 Then lLowTeamID = TeamList(i).TeamID
                    ElseIf TeamList(i).PlayoffSeed = 5 And TeamList(i).ConferenceID = 2 Then
                        If TeamList(i).PlayoffWins = 4 Then lLowTeamID = TeamList(i).TeamID
                    End If
                Next i
                If TeamList(lLowTeamID).PlayoffSeed < TeamList(lHighTeamID).PlayoffSeed Then
                    Dim lTemp As Integer = lLowTeamID
                    lLowTeamID = lHighTeamID
                    lHighTeamID = lTemp
                End If
                If TeamList(lLowTeamID).Wins > TeamList(lHighTeamID).Wins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 312
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 314
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 316
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 318
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 320
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 322
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 324
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                ' Conference 2's other half, 2/7 against 3/6, completes the four week 2 series of
                ' this format.
                lHighTeamID = 0
                lLowTeamID = 0
                For i = 1 To League.NumTeams
                    If TeamList(i).PlayoffSeed = 2 And TeamList(i).ConferenceID = 2 Then
                        If TeamList(i).PlayoffWins = 4 Then lHighTeamID = TeamList(i).TeamID
                    ElseIf TeamList(i).PlayoffSeed = 7 And TeamList(i).ConferenceID = 2 Then
                        If TeamList(i).PlayoffWins = 4 Then lHighTeamID = TeamList(i).TeamID
                    ElseIf TeamList(i).PlayoffSeed = 3 And TeamList(i).ConferenceID = 2 Then
                        If TeamList(i).PlayoffWins = 4 Then lLowTeamID = TeamList(i).TeamID
                    ElseIf TeamList(i).PlayoffSeed = 6 And TeamList(i).ConferenceID = 2 Then
                        If TeamList(i).PlayoffWins = 4 Then lLowTeamID = TeamList(i).TeamID
                    End If
                Next i
                If TeamList(lLowTeamID).PlayoffSeed < TeamList(lHighTeamID).PlayoffSeed Then
                    Dim lTemp As Integer = lLowTeamID
                    lLowTeamID = lHighTeamID
                    lHighTeamID = lTemp
                End If
                If TeamList(lLowTeamID).Wins > TeamList(lHighTeamID).Wins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 312
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 314
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 316
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 318
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 320
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 322
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 324
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

            ElseIf lWeek = 3 Then
                ' Week 3 of the four-round format is the conference final. The seed search used by
                ' 7-7-7 finds the two surviving seeds of conference 1 and maps them back to team
                ' IDs, expecting exactly two survivors.
                lHighTeamID = 0
                lLowTeamID = 0
                lHighSeedCnt = 0
                lLowSeedCnt = 0
                For i = 1 To League.NumTeams
                    ' See if there is a leader
                    If TeamList(i).ConferenceID = 1 And TeamList(i).StillInPlayoffs = True Then
                        If TeamList(i).PlayoffSeed < lHighSeedCnt Or lHighSeedCnt = 0 Then
                            lLowSeedCnt = lHighSeedCnt
                            lHighSeedCnt = TeamList(i).PlayoffSeed
                        Else
                            lLowSeedCnt = TeamList(i).PlayoffSeed
                        End If
                    End If
                Next i
                For i = 1 To League.NumTeams
                    ' Determine teams
                    If TeamList(i).ConferenceID = 1 Then
                        If TeamList(i).PlayoffSeed = lHighSeedCnt Then
                            lHighTeamID = TeamList(i).TeamID
                        ElseIf TeamList(i).PlayoffSeed = lLowSeedCnt Then
                            lLowTeamID = TeamList(i).TeamID
                        End If
                    End If
                Next i
                If TeamList(lLowTeamID).Wins > TeamList(lHighTeamID).Wins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                ' Conference finals run every second day from 326 to 338 in the standard
                ' seven-game host order.
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 326
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 328
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 330
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 332
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 334
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 336
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 338
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                ' Conference 2's final is found from cleared values and placed on the same days as
                ' conference 1's, so each of days 326 to 338 holds two games.
                lHighTeamID = 0
                lLowTeamID = 0
                lHighSeedCnt = 0
                lLowSeedCnt = 0
                For i = 1 To League.NumTeams
                    ' See if there is a leader
                    If TeamList(i).ConferenceID = 2 And TeamList(i).StillInPlayoffs = True Then
                        If TeamList(i).PlayoffSeed < lHighSeedCnt Or lHighSeedCnt = 0 Then
                            lLowSeedCnt = lHighSeedCnt
                            lHighSeedCnt = TeamList(i).PlayoffSeed
                        Else
                            lLowSeedCnt = TeamList(i).PlayoffSeed
                        End If
                    End If
                Next i
                For i = 1 To League.NumTeams
                    ' Determine teams
                    If TeamList(i).ConferenceID = 2 Then
                        If TeamList(i).PlayoffSeed = lHighSeedCnt Then
                            lHighTeamID = TeamList(i).TeamID
                        ElseIf TeamList(i).PlayoffSeed = lLowSeedCnt Then
                            lLowTeamID = TeamList(i).TeamID
                        End If
                    End If
                Next i
                If TeamList(lLowTeamID).Wins > TeamList(lHighTeamID).Wins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 326
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 328
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 330
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 332
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 334
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 336
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 338
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

            ElseIf lWeek = 4 Then
                ' Week 4 is the league final: the last surviving team of each conference is taken,
                ' with one survivor per conference expected after the conference finals.
                lHighTeamID = 0
                lLowTeamID = 0
                For i = 1 To League.NumTeams
                    ' See if there is a winner
                    If TeamList(i).ConferenceID = 1 And TeamList(i).StillInPlayoffs = True Then
                        lHighWins = TeamList(i).Wins
                        lHighTeamID = TeamList(i).TeamID
                    End If
                Next i
                For i = 1 To League.NumTeams
                    ' See if there is a winner
                    If TeamList(i).ConferenceID = 2 And TeamList(i).StillInPlayoffs = True Then
                        lLowWins = TeamList(i).Wins
                        lLowTeamID = TeamList(i).TeamID
                    End If
                Next i
                If lLowWins > lHighWins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                ' The final runs every second day from 340 to 352; like the other formats, the
                ' team with strictly more Wins hosts games 1, 2, 5 and 7, and a tie leaves the
                ' conference 1 champion as host.
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 340
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 342
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 344
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 346
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 348
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 350
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 352
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)
            End If
        ElseIf sPlayoffType = "1-1-3" Then
            'Clear the seeding for all the loosing teams since the start of the playoffs
            For i = 33 To 64
                ' The 1-1-3 format works only on indexes 33 to 64, the same range the end of this
                ' method resets for iLeague 2. A single loss with a positive seed eliminates,
                ' matching the one-game semifinals scheduled below.
                If TeamList(i).PlayoffLosses = 1 And TeamList(i).PlayoffSeed > 0 Then    ' Trains the loosing teams from playoff contention
                    TeamList(i).StillInPlayoffs = False
                End If
            Next i
            ' Now best two teams fight it out for
            ' The start of WEEK 5 = Day 308
            If lWeek = 2 Then ' Leader winner and second highest winner
                ' Get HIGH winner and LOW winner
                lHighTeamID = 0
                ' Week 2 semifinal for the teams with ConferenceID 2 or less: the seed search
                ' finds the two best surviving seeds, which then meet in one game.
                lLowTeamID = 0
                lHighSeedCnt = 0
                lLowSeedCnt = 0
                For i = 33 To 64
                    ' See if there is a leader
                    If TeamList(i).ConferenceID <= 2 And TeamList(i).StillInPlayoffs = True Then
                        If TeamList(i).PlayoffSeed < lHighSeedCnt Or lHighSeedCnt = 0 Then
                            lLowSeedCnt = lHighSeedCnt
                            lHighSeedCnt = TeamList(i).PlayoffSeed
                        Else
                            lLowSeedCnt = TeamList(i).PlayoffSeed
                        End If
                    End If
                Next i
                For i = 33 To 64
                    ' Determine teams
                    If TeamList(i).ConferenceID <= 2 Then
                        If TeamList(i).PlayoffSeed = lHighSeedCnt Then
                            lHighTeamID = TeamList(i).TeamID
                        ElseIf TeamList(i).PlayoffSeed = lLowSeedCnt Then
                            lLowTeamID = TeamList(i).TeamID
                        End If
                    End If
                Next i
                ' TeamList is indexed by TeamID here too; the team with strictly more Wins hosts,
                ' and on a tie the better seed hosts.
                If TeamList(lLowTeamID).Wins > TeamList(lHighTeamID).Wins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                ' One game on day 308 decides this group, since a single loss removes the loser at
                ' the next call.
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 308
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                ' Get HIGH winner and LOW winner
                lHighTeamID = 0
                ' The same search is repeated for ConferenceID 3 or 4, after clearing the seed
                ' marks so the first group's seeds do not carry over.
                lLowTeamID = 0
                lHighSeedCnt = 0
                lLowSeedCnt = 0
                For i = 33 To 64
                    ' See if there is a leader
                    If (TeamList(i).ConferenceID = 3 Or TeamList(i).ConferenceID = 4) And TeamList(i).StillInPlayoffs = True Then
                        If TeamList(i).PlayoffSeed < lHighSeedCnt Or lHighSeedCnt = 0 Then
                            lLowSeedCnt = lHighSeedCnt
                            lHighSeedCnt = TeamList(i).PlayoffSeed
                        Else
                            lLowSeedCnt = TeamList(i).PlayoffSeed
                        End If
                    End If
                Next i
                For i = 33 To 64
                    ' Determine teams
                    If TeamList(i).ConferenceID = 3 Or TeamList(i).ConferenceID = 4 Then
                        If TeamList(i).PlayoffSeed = lHighSeedCnt Then
                            lHighTeamID = TeamList(i).TeamID
                        ElseIf TeamList(i).PlayoffSeed = lLowSeedCnt Then
                            lLowTeamID = TeamList(i).TeamID
                        End If
                    End If
                Next i
                If TeamList(lLowTeamID).Wins > TeamList(lHighTeamID).Wins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                ' This semifinal is also placed on day 308, so both single games share that day's
                ' list.
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 308
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

            ElseIf lWeek = 3 Then   ' Conference Final (3 out of 5)
                ' The week 3 final scans the whole range in index order without regard to
                ' conference: the first survivor becomes the high team and any later survivor
                ' overwrites the low team, so with exactly two survivors these are the two
                ' semifinal winners.
                lHighTeamID = 0
                lLowTeamID = 0
                For i = 33 To 64
                    ' See if there is a leader
                    If TeamList(i).StillInPlayoffs = True Then
                        If lHighTeamID = 0 Then
                            lHighWins = TeamList(i).Wins
                            lHighTeamID = TeamList(i).TeamID
                        Else
                            lLowWins = TeamList(i).Wins
                            lLowTeamID = TeamList(i).TeamID
                        End If
                    End If
                Next i
                ' The team with strictly more Wins takes the high slot; on a tie the survivor with
                ' the lower index stays high.
                If lLowWins > lHighWins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                ' The final has three games on days 311, 313 and 315, with the high team hosting
                ' the first and third and the low team the second.
                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 311
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 313
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 315
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

            End If

        ElseIf sPlayoffType = "3-5" Then
            ' Each league from 3 upward owns a block of eight teams. For iLeague 3, b is 0 times 8
            ' plus 65, which is 65, and e is 1 times 8 plus 64, which is 72; iLeague 4 gives 73 to
            ' 80.
            Dim b As Integer = ((iLeague - 3) * 8) + 65
            Dim e As Integer = ((iLeague - 2) * 8) + 64
            'Clear the seeding for all the loosing teams since the start of the playoffs
            For i = b To e
                ' In this format two losses with a positive seed eliminate a team, matching the
                ' best-of-five final scheduled below.
                If TeamList(i).PlayoffLosses = 2 And TeamList(i).PlayoffSeed > 0 Then    ' Trains the loosing teams from playoff contention
                    TeamList(i).StillInPlayoffs = False
                End If
            Next i

            ' Now best two teams fight it out for
            ' The start of WEEK 7 = Day 338
            If lWeek = 2 Then
                ' Week 2 pairs the survivors of the block in index order: the first becomes the
                ' high team and any later survivor overwrites the low team, so exactly two
                ' survivors are expected.
                lHighTeamID = 0
                lLowTeamID = 0
                For i = b To e
                    ' See if there is a winner
                    If TeamList(i).StillInPlayoffs = True Then
                        If lHighTeamID = 0 Then
                            ' Unlike the other formats, this one compares DivWins rather than Wins
                            ' when deciding the host.
                            lHighWins = TeamList(i).DivWins
                            lHighTeamID = TeamList(i).TeamID
                        Else
                            lLowWins = TeamList(i).DivWins
                            lLowTeamID = TeamList(i).TeamID
                        End If
                    End If
                Next i
                ' Example: first survivor at 5 DivWins and second at 7 causes a swap, so the
                ' second survivor hosts games 1, 2 and 5; equal DivWins leave the first survivor
                ' as host.
                If lLowWins > lHighWins Then
                    Dim lTemp As Integer = lHighTeamID
                    lHighTeamID = lLowTeamID
                    lLowTeamID = lTemp
                End If
                ' Draw up schedule as a best of 5
                tmpSchedule = New clsSchedule()
                ' Five games on days 342, 343, 346, 347 and 349, in a 2-2-1 pattern: the high team
                ' hosts the first two and the fifth, the low team the third and fourth.
                tmpSchedule.GameDate = 342
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 343
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 346
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 347
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lLowTeamID
                tmpSchedule.Visitor = lHighTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

                tmpSchedule = New clsSchedule()
                tmpSchedule.GameDate = 349
                League.TotalGames = League.TotalGames + 1
                tmpSchedule.GameNo = League.TotalGames
                tmpSchedule.Home = lHighTeamID
                tmpSchedule.Visitor = lLowTeamID
                ScheduleList(tmpSchedule.GameDate).Add(tmpSchedule)

            End If
        End If

        ' The series counters are zeroed only after the elimination pass and the bracket lookups
        ' above have read them, so the next call sees counts from the series scheduled now. Teams
        ' marked out keep StillInPlayoffs False, since nothing here sets it back.
        If iLeague = 1 Then
            For i = 1 To League.NumTeams
                TeamList(i).PlayoffWins = 0
                TeamList(i).PlayoffLosses = 0
            Next i
        ElseIf iLeague = 2 Then
            ' League 2 resets indexes 33 to 64, the same range the 1-1-3 branch scans.
            For i = 33 To 64
                TeamList(i).PlayoffWins = 0
                TeamList(i).PlayoffLosses = 0
            Next i
        ElseIf iLeague >= 3 Then
            ' Leagues 3 and up reset their own block of eight, using the same formula as the 3-5
            ' branch; for iLeague 3 that is 65 to 72.
            Dim b As Integer = ((iLeague - 3) * 8) + 65
            Dim e As Integer = ((iLeague - 2) * 8) + 64
            For i = b To e
                TeamList(i).PlayoffWins = 0
                TeamList(i).PlayoffLosses = 0
            Next i
        End If
    End Sub

End Class
