Partial Public Class CPlayoffScheduleMaker

    ''' <summary>
    ''' Builds the first-round playoff series for one league and adds every game to ScheduleList.
    ''' League 1 reads seeds from each team's PlayoffSeed. Leagues 2 and up take Conf1Seeds and
    ''' Conf2Seeds as already filled and write the seeds back onto the teams. A playoff type that
    ''' matches no branch credits nobody and schedules no games.
    ''' </summary>
    Private Sub SetupBrackets(ByVal iLeague As Integer)
        ' Shared loop counter for every branch. In league 1 it walks TeamList positions 1 to
        ' NumTeams, and in leagues 2 and up it walks a fixed block of team indexes and then the
        ' seed slots 1 to 4.
        Dim i As Integer
        ' This first instance is replaced before any game is built. Every game block below assigns
        ' a new clsSchedule before setting its fields, so no game added to ScheduleList has its
        ' date, number or teams overwritten by a later block.
        Dim objNewGame As New clsSchedule
        ' Holds one TeamID while two seed slots trade places. The three-step swap needs it because
        ' the first assignment would otherwise overwrite one of the two IDs.
        Dim iTemp As Integer

        ' An iLeague below 1 matches no branch, and the call changes nothing.
        If iLeague = 1 Then
            ' Upper bound of the seeding scan. The scan starts at index 1, so an entry at TeamList
            ' index 0 is never reset or seeded here.
            Dim iNumT As Integer = League.NumTeams

            ' Only slots 1 to 8 are cleared, which matches the largest bracket below. A slot the
            ' chosen bracket needs that no team fills stays 0 and indexes TeamList(0).
            For i = 1 To 8
                ' Clearing first keeps seeds left by an earlier call, or by another league, out of
                ' this bracket. A slot that no team claims then holds 0 rather than a stale
                ' TeamID.
                Conf1Seeds(i) = 0
                ' Conference 2 is cleared over the same eight slots, because every bracket branch
                ' below reads both arrays with the same slot numbers.
                Conf2Seeds(i) = 0
            Next

            ' Only seeded teams are touched, and StillInPlayoffs on unseeded teams is left as
            ' found.
            For i = 1 To iNumT
                ' Every team in the scan has its series record zeroed, seeded or not. Each call
                ' therefore starts all playoff win and loss counts from 0.
                TeamList(i).PlayoffWins = 0 : TeamList(i).PlayoffLosses = 0
                ' A seed of 0 or below means the team did not qualify.
                If TeamList(i).PlayoffSeed > 0 Then
                    ' The flag is set before any bracket type is checked. A seeded team is
                    ' therefore marked as in the playoffs even when sPlayoffType matches no branch
                    ' below and the team gets no games.
                    TeamList(i).StillInPlayoffs = True
                    ' Any ConferenceID other than 1 is filed under conference 2.
                    If TeamList(i).ConferenceID = 1 Then
                        ' The slot stores TeamID, and every later step uses it as a TeamList
                        ' index, so a team's TeamID must equal its position in TeamList.
                        ' PlayoffSeed is used directly as the slot number. If two teams in one
                        ' conference share a seed, only the later one in TeamList is kept.
                        Conf1Seeds(TeamList(i).PlayoffSeed) = TeamList(i).TeamID
                    Else
                        ' Example: a team with ConferenceID 2, PlayoffSeed 3 and TeamID 17 puts 17
                        ' into Conf2Seeds(3).
                        Conf2Seeds(TeamList(i).PlayoffSeed) = TeamList(i).TeamID
                    End If
                End If
            Next

            ' This type reads only slots 1 and 2 of each conference. Teams seeded 3 or lower are
            ' still flagged by the scan above, but they get no credit and no games in this branch.
            If sPlayoffType = "7-7" Then
                ' Reads the head coach's counter and writes it back plus one. The second argument
                ' to GetPlayoffs and SetPlayoffs picks the counter, 1 here. Every seed is credited
                ' before any swap below, so the swaps never change who is credited.
                NonPlayerList(TeamList(Conf1Seeds(1)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(1)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                ' The GetPlayoffs call is evaluated as the argument before SetPlayoffs runs, so
                ' the counter rises by exactly one per call. GetCoachID(1) picks which entry of
                ' NonPlayerList is updated.
                NonPlayerList(TeamList(Conf1Seeds(2)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(2)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                ' Conference 2's top two seeds are credited the same way. This happens before
                ' either conference's wins swap, so crediting follows the seed slots as the scan
                ' filled them.
                NonPlayerList(TeamList(Conf2Seeds(1)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(1)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(2)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(2)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                ' TeamPlayoffs rises by one for each seeded team in the bracket on every call.
                ' Running this setup twice for one season would therefore count the appearance
                ' twice.
                TeamList(Conf1Seeds(1)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(2)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(1)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(2)).TeamPlayoffs += 1

                ' Home advantage goes to the team with more wins, not to the better seed. The
                ' slots swap only when the lower seed has strictly more wins, so a tie keeps seed
                ' order. The swap stays in Conf1Seeds, so after this point slot 1 may not hold
                ' seed 1, while each team's PlayoffSeed is unchanged.
                If TeamList(Conf1Seeds(2)).Wins > TeamList(Conf1Seeds(1)).Wins Then
                    ' Example: seed 1 has 50 wins in slot 1 and seed 2 has 52 wins in slot 2. Seed
                    ' 2's ID goes to iTemp, slot 2 takes seed 1, and slot 1 takes seed 2 from
                    ' iTemp.
                    iTemp = Conf1Seeds(2)
                    Conf1Seeds(2) = Conf1Seeds(1)
                    Conf1Seeds(1) = iTemp
                End If

                ' Each game bumps League.TotalGames first and takes the new value as GameNo.
                ' Numbers therefore run on from the league's count in the order games are added.
                ' With TotalGames at 1000, this series gets 1001 to 1007 and conference 2 gets
                ' 1008 to 1014. ScheduleList must already hold a list for every day used.
                objNewGame = New clsSchedule
                ' Conference 1 plays seven games on days 299, 300, 302, 303, 305, 307 and 309.
                ' Slot 1 hosts games 1, 2, 5 and 7, and slot 2 hosts games 3, 4 and 6, so the team
                ' with more wins gets four home games to three. All seven games are added now,
                ' whatever the series outcome.
                objNewGame.GameDate = 299
                ' The counter is raised before it is read. The first game of the call gets
                ' TotalGames plus one, so no number already counted is reused.
                League.TotalGames += 1
                ' GameNo takes the counter's value at this moment. The later increments for other
                ' games leave this game's number as set.
                objNewGame.GameNo = League.TotalGames
                ' Home and Visitor hold TeamIDs taken from the seed slots, so they index TeamList
                ' in the same way the seeding scan did.
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(2)
                ' Games are appended, so within a day's list they appear in the order they are
                ' built here, after any games already on that day.
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 2 is the very next day, 300, and is again hosted by slot 1. The team with
                ' more wins therefore opens with two straight home games.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 3 comes after a one-day gap, on day 302. It moves the series to slot 2's
                ' home court.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 302
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 4 on day 303 is slot 2's second straight home game. After four games each
                ' team has hosted two.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 5 on day 305 returns to slot 1, two days after game 4.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 305
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 6 on day 307 is slot 2's third and last home game of the series.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 307
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 7 on day 309 is slot 1's fourth home game. With TotalGames at 1000 on
                ' entry, this game is number 1007.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 309
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Conference 2 is paired only after all conference 1 games are added, so its game
                ' numbers always follow theirs.
                If TeamList(Conf2Seeds(2)).Wins > TeamList(Conf2Seeds(1)).Wins Then
                    ' This is the same swap as in conference 1, using conference 2's own records.
                    ' Teams from the two conferences are never compared with each other.
                    iTemp = Conf2Seeds(2)
                    Conf2Seeds(2) = Conf2Seeds(1)
                    Conf2Seeds(1) = iTemp
                End If

                objNewGame = New clsSchedule
                ' Conference 2 runs one day behind conference 1, on days 300, 301, 303, 304, 306,
                ' 308 and 310, with the same home pattern. Both conferences play on days 300 and
                ' 303.
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                ' Slot 1 of conference 2 opens at home on day 300. With TotalGames at 1000 on
                ' entry, this is game 1008.
                objNewGame.Home = Conf2Seeds(1)
                objNewGame.Visitor = Conf2Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                ' Game 2 is on day 301, the day after conference 1's game 2. With TotalGames at
                ' 1000 on entry, this is game 1009.
                objNewGame.GameDate = 301
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(1)
                objNewGame.Visitor = Conf2Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 3 on day 303 moves to slot 2's home. On the same day conference 1 plays its
                ' game 4.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(2)
                objNewGame.Visitor = Conf2Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 4 on day 304 is slot 2's second home game. With TotalGames at 1000 on
                ' entry, this is game 1011.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 304
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(2)
                objNewGame.Visitor = Conf2Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 5 returns to slot 1 on day 306, a day that conference 1 does not use.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 306
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(1)
                objNewGame.Visitor = Conf2Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 6 on day 308 is slot 2's last home game. With TotalGames at 1000 on entry,
                ' this is game 1013.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 308
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(2)
                objNewGame.Visitor = Conf2Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 7 on day 310 closes the branch. With TotalGames at 1000 on entry, this is
                ' game 1014, and TotalGames leaves the call 14 higher.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 310
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(1)
                objNewGame.Visitor = Conf2Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)
            ElseIf sPlayoffType = "7-7-7" Then
                ' With this type each conference has four seeds, and all eight coaches and teams
                ' are credited before pairing.
                NonPlayerList(TeamList(Conf1Seeds(1)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(1)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                ' Each of the eight credit lines reads and writes the same counter in one
                ' statement, so each coach gains exactly one per call. Two seeds sharing one coach
                ' ID would raise that coach by two.
                NonPlayerList(TeamList(Conf1Seeds(2)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(2)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf1Seeds(3)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(3)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf1Seeds(4)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(4)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                ' Conference 2's four seeds are credited with the same expression, before any swap
                ' in either conference.
                NonPlayerList(TeamList(Conf2Seeds(1)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(1)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(2)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(2)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(3)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(3)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(4)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(4)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                ' Each of the eight seeded teams gains one TeamPlayoffs, whatever slot it ends up
                ' in after the swaps below.
                TeamList(Conf1Seeds(1)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(2)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(3)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(4)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(1)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(2)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(3)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(4)).TeamPlayoffs += 1

                ' Pairings are 1 against 4 and 2 against 3. Each pair swaps only within itself, so
                ' a team never moves to the other pairing.
                If TeamList(Conf1Seeds(4)).Wins > TeamList(Conf1Seeds(1)).Wins Then
                    ' Example: seed 4 has 45 wins and seed 1 has 44. Seed 4 moves into slot 1 and
                    ' hosts games 1, 2, 5 and 7 against seed 1, now in slot 4.
                    iTemp = Conf1Seeds(4)
                    Conf1Seeds(4) = Conf1Seeds(1)
                    Conf1Seeds(1) = iTemp
                End If

                ' The second pairing compares only seeds 2 and 3, so its result does not depend on
                ' whether the 1-4 pair swapped.
                If TeamList(Conf1Seeds(3)).Wins > TeamList(Conf1Seeds(2)).Wins Then
                    iTemp = Conf1Seeds(3)
                    Conf1Seeds(3) = Conf1Seeds(2)
                    Conf1Seeds(2) = iTemp
                End If

                ' Both series in a conference share each game day, with the same days and home
                ' pattern as the two-team bracket. Within a day the 1-4 game is added before the
                ' 2-3 game, which fixes their GameNo order. With TotalGames at 1000, conference 1
                ' takes 1001 to 1014.
                objNewGame = New clsSchedule
                ' With TotalGames at 1000 on entry, this 1-4 opener is game 1001.
                objNewGame.GameDate = 299
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' The 2-3 opener shares day 299 and takes the next number, 1002 with TotalGames at
                ' 1000 on entry.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 299
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                ' Game 2 of the 1-4 series is on day 300. With TotalGames at 1000 on entry, the
                ' two series' game 2s are numbered 1003 and 1004.
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 3 of both series, on day 302, moves to the higher slots 4 and 3. Those
                ' slots host games 3, 4 and 6 of their series.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 302
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(4)
                objNewGame.Visitor = Conf1Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' The 2-3 series' game 3 is hosted by slot 3. With TotalGames at 1000 on entry,
                ' this is game 1006.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 302
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(3)
                objNewGame.Visitor = Conf1Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                ' Game 4 on day 303 is the second straight home game for slots 4 and 3.
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(4)
                objNewGame.Visitor = Conf1Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(3)
                objNewGame.Visitor = Conf1Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                ' Game 5 on day 305 returns both series to slots 1 and 2. With TotalGames at 1000
                ' on entry, these are games 1009 and 1010.
                objNewGame.GameDate = 305
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 305
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                ' Game 6 on day 307 is the last home game for slots 4 and 3.
                objNewGame.GameDate = 307
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(4)
                objNewGame.Visitor = Conf1Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 307
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(3)
                objNewGame.Visitor = Conf1Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                ' Game 7 on day 309 gives slot 1 its fourth home game. With TotalGames at 1000 on
                ' entry, this is game 1013, and the 2-3 game 7 that follows is 1014.
                objNewGame.GameDate = 309
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 309
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Conference 2 follows the day-later schedule, 300 to 310.
                If TeamList(Conf2Seeds(4)).Wins > TeamList(Conf2Seeds(1)).Wins Then
                    iTemp = Conf2Seeds(4)
                    Conf2Seeds(4) = Conf2Seeds(1)
                    Conf2Seeds(1) = iTemp
                End If

                ' Conference 2's 2-3 pair is checked on its own, just as in conference 1.
                If TeamList(Conf2Seeds(3)).Wins > TeamList(Conf2Seeds(2)).Wins Then
                    iTemp = Conf2Seeds(3)
                    Conf2Seeds(3) = Conf2Seeds(2)
                    Conf2Seeds(2) = iTemp
                End If

                ' Conference 2's games are numbered after all fourteen conference 1 games. With
                ' TotalGames at 1000 on entry, they run from 1015 to 1028.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(1)
                objNewGame.Visitor = Conf2Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(2)
                objNewGame.Visitor = Conf2Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 2 of both conference 2 series is on day 301, a day conference 1 leaves
                ' empty.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 301
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(1)
                objNewGame.Visitor = Conf2Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 301
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(2)
                objNewGame.Visitor = Conf2Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 3 for conference 2 falls on day 303, hosted by slots 4 and 3, while
                ' conference 1 plays its game 4 that same day.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(4)
                objNewGame.Visitor = Conf2Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(3)
                objNewGame.Visitor = Conf2Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 4 on day 304 is the second straight home game for conference 2's slots 4
                ' and 3.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 304
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(4)
                objNewGame.Visitor = Conf2Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 304
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(3)
                objNewGame.Visitor = Conf2Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 5 on day 306 returns both conference 2 series to slots 1 and 2.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 306
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(1)
                objNewGame.Visitor = Conf2Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 306
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(2)
                objNewGame.Visitor = Conf2Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 6 on day 308 is the third home game for slots 4 and 3.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 308
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(4)
                objNewGame.Visitor = Conf2Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 308
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(3)
                objNewGame.Visitor = Conf2Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 7 on day 310 is numbered 1027 for the 1-4 series and 1028 for the 2-3
                ' series, with TotalGames at 1000 on entry.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 310
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(1)
                objNewGame.Visitor = Conf2Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 310
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(2)
                objNewGame.Visitor = Conf2Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)
            ElseIf sPlayoffType = "7-7-7-7" Then
                ' With this type each conference has eight seeds, and all sixteen coaches and
                ' teams are credited.
                NonPlayerList(TeamList(Conf1Seeds(1)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(1)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                ' The sixteen credit lines follow one pattern, slot by slot. Every slot from 1 to
                ' 8 in both arrays must hold a team, or the lookup falls on whatever TeamList(0)
                ' holds.
                NonPlayerList(TeamList(Conf1Seeds(2)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(2)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf1Seeds(3)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(3)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf1Seeds(4)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(4)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf1Seeds(5)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(5)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf1Seeds(6)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(6)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf1Seeds(7)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(7)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf1Seeds(8)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(8)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                ' Conference 2's eight seeds are credited in slot order, before any swap.
                NonPlayerList(TeamList(Conf2Seeds(1)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(1)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(2)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(2)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(3)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(3)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(4)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(4)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(5)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(5)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(6)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(6)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(7)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(7)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(8)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(8)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                ' Each of the sixteen seeded teams gains one TeamPlayoffs, before the swaps move
                ' any of them between home and away slots.
                TeamList(Conf1Seeds(1)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(2)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(3)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(4)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(5)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(6)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(7)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(8)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(1)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(2)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(3)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(4)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(5)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(6)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(7)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(8)).TeamPlayoffs += 1

                ' Pairings are 1-8, 2-7, 3-6 and 4-5. Each pair swaps on strictly more wins,
                ' always within itself.
                If TeamList(Conf1Seeds(8)).Wins > TeamList(Conf1Seeds(1)).Wins Then
                    ' Example: seed 8 has 40 wins and seed 1 has 38. The two IDs trade slots, so
                    ' seed 8 hosts games 1, 2, 5 and 7.
                    iTemp = Conf1Seeds(8)
                    Conf1Seeds(8) = Conf1Seeds(1)
                    Conf1Seeds(1) = iTemp
                End If

                ' Seeds 2 and 7 are compared only with each other, whatever happened to the 1-8
                ' pair.
                If TeamList(Conf1Seeds(7)).Wins > TeamList(Conf1Seeds(2)).Wins Then
                    iTemp = Conf1Seeds(7)
                    Conf1Seeds(7) = Conf1Seeds(2)
                    Conf1Seeds(2) = iTemp
                End If

                ' The 3-6 pair uses the same strictly-more-wins test, so equal records keep seed 3
                ' at home.
                If TeamList(Conf1Seeds(6)).Wins > TeamList(Conf1Seeds(3)).Wins Then
                    iTemp = Conf1Seeds(6)
                    Conf1Seeds(6) = Conf1Seeds(3)
                    Conf1Seeds(3) = iTemp
                End If

                ' The 4-5 pair is last. Each of the four swaps touches only its own two slots, so
                ' their order does not change any result.
                If TeamList(Conf1Seeds(5)).Wins > TeamList(Conf1Seeds(4)).Wins Then
                    iTemp = Conf1Seeds(5)
                    Conf1Seeds(5) = Conf1Seeds(4)
                    Conf1Seeds(4) = iTemp
                End If

                ' Each game day holds four series per conference, with the same days and home
                ' pattern. With TotalGames at 1000, conference 1 takes 1001 to 1028 (4 series of
                ' 7) and conference 2 takes 1029 to 1056.
                objNewGame = New clsSchedule
                ' Each day adds its four games in pairing order 1-8, 2-7, 3-6, 4-5. Game numbers
                ' within a day therefore follow that order, and 1001 is this 1-8 opener when
                ' TotalGames is 1000 on entry.
                objNewGame.GameDate = 299
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(8)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 299
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(7)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 299
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(3)
                objNewGame.Visitor = Conf1Seeds(6)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 299
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(4)
                objNewGame.Visitor = Conf1Seeds(5)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Day 300 repeats the day 299 home teams. With TotalGames at 1000 on entry, its
                ' four games are 1005 to 1008.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(8)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(7)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(3)
                objNewGame.Visitor = Conf1Seeds(6)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(4)
                objNewGame.Visitor = Conf1Seeds(5)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Day 302 flips the hosts to slots 8, 7, 6 and 5, which host games 3, 4 and 6 of
                ' their series.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 302
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(8)
                objNewGame.Visitor = Conf1Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 302
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(7)
                objNewGame.Visitor = Conf1Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 302
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(6)
                objNewGame.Visitor = Conf1Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 302
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(5)
                objNewGame.Visitor = Conf1Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Day 303 gives slots 8 to 5 a second straight home game. With TotalGames at 1000
                ' on entry, these are games 1013 to 1016.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(8)
                objNewGame.Visitor = Conf1Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(7)
                objNewGame.Visitor = Conf1Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(6)
                objNewGame.Visitor = Conf1Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(5)
                objNewGame.Visitor = Conf1Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 5 on day 305 returns all four series to slots 1 to 4.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 305
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(8)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 305
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(7)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 305
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(3)
                objNewGame.Visitor = Conf1Seeds(6)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 305
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(4)
                objNewGame.Visitor = Conf1Seeds(5)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 6 on day 307 is the last home game for slots 8 to 5.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 307
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(8)
                objNewGame.Visitor = Conf1Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 307
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(7)
                objNewGame.Visitor = Conf1Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 307
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(6)
                objNewGame.Visitor = Conf1Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 307
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(5)
                objNewGame.Visitor = Conf1Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 7 on day 309 gives slots 1 to 4 their fourth home game. With TotalGames at
                ' 1000 on entry, the four game 7s are 1025 to 1028.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 309
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(8)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 309
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(7)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 309
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(3)
                objNewGame.Visitor = Conf1Seeds(6)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 309
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(4)
                objNewGame.Visitor = Conf1Seeds(5)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Conference 2 follows the day-later schedule, 300 to 310.
                If TeamList(Conf2Seeds(8)).Wins > TeamList(Conf2Seeds(1)).Wins Then
                    ' Conference 2's swaps run only after all 28 conference 1 games are added, and
                    ' they use only conference 2's own records.
                    iTemp = Conf2Seeds(8)
                    Conf2Seeds(8) = Conf2Seeds(1)
                    Conf2Seeds(1) = iTemp
                End If

                If TeamList(Conf2Seeds(7)).Wins > TeamList(Conf2Seeds(2)).Wins Then
                    iTemp = Conf2Seeds(7)
                    Conf2Seeds(7) = Conf2Seeds(2)
                    Conf2Seeds(2) = iTemp
                End If

                If TeamList(Conf2Seeds(6)).Wins > TeamList(Conf2Seeds(3)).Wins Then
                    iTemp = Conf2Seeds(6)
                    Conf2Seeds(6) = Conf2Seeds(3)
                    Conf2Seeds(3) = iTemp
                End If

                If TeamList(Conf2Seeds(5)).Wins > TeamList(Conf2Seeds(4)).Wins Then
                    iTemp = Conf2Seeds(5)
                    Conf2Seeds(5) = Conf2Seeds(4)
                    Conf2Seeds(4) = iTemp
                End If

                ' With TotalGames at 1000 on entry, this first conference 2 game is 1029.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(1)
                objNewGame.Visitor = Conf2Seeds(8)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(2)
                objNewGame.Visitor = Conf2Seeds(7)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(3)
                objNewGame.Visitor = Conf2Seeds(6)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 300
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(4)
                objNewGame.Visitor = Conf2Seeds(5)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Day 301 holds conference 2's game 2 of all four series, with no conference 1
                ' games beside them.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 301
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(1)
                objNewGame.Visitor = Conf2Seeds(8)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 301
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(2)
                objNewGame.Visitor = Conf2Seeds(7)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 301
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(3)
                objNewGame.Visitor = Conf2Seeds(6)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 301
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(4)
                objNewGame.Visitor = Conf2Seeds(5)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 3 on day 303 is hosted by slots 8 to 5, on the same day as conference 1's
                ' game 4.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(8)
                objNewGame.Visitor = Conf2Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(7)
                objNewGame.Visitor = Conf2Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(6)
                objNewGame.Visitor = Conf2Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 303
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(5)
                objNewGame.Visitor = Conf2Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 304
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(8)
                objNewGame.Visitor = Conf2Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 304
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(7)
                objNewGame.Visitor = Conf2Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 304
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(6)
                objNewGame.Visitor = Conf2Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 304
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(5)
                objNewGame.Visitor = Conf2Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 5 on day 306 returns conference 2's series to slots 1 to 4.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 306
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(1)
                objNewGame.Visitor = Conf2Seeds(8)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 306
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(2)
                objNewGame.Visitor = Conf2Seeds(7)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 306
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(3)
                objNewGame.Visitor = Conf2Seeds(6)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 306
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(4)
                objNewGame.Visitor = Conf2Seeds(5)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 6 on day 308 is the third home game for slots 8 to 5.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 308
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(8)
                objNewGame.Visitor = Conf2Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 308
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(7)
                objNewGame.Visitor = Conf2Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 308
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(6)
                objNewGame.Visitor = Conf2Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 308
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(5)
                objNewGame.Visitor = Conf2Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 7 on day 310 closes the bracket. With TotalGames at 1000 on entry, the four
                ' game 7s are 1053 to 1056, and TotalGames leaves the call 56 higher.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 310
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(1)
                objNewGame.Visitor = Conf2Seeds(8)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 310
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(2)
                objNewGame.Visitor = Conf2Seeds(7)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 310
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(3)
                objNewGame.Visitor = Conf2Seeds(6)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                objNewGame = New clsSchedule
                objNewGame.GameDate = 310
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(4)
                objNewGame.Visitor = Conf2Seeds(5)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)
            End If
        ElseIf iLeague = 2 Then
            Dim iNumT As Integer = 16

            ' Teams 33 to 64 are reset, which assumes this league's teams sit in that range of
            ' TeamList. Conf1Seeds and Conf2Seeds are not rebuilt here and must already hold this
            ' league's team IDs in slots 1 to 4.
            For i = 33 To 64
                ' Clearing the whole block first means only the teams placed in the seed slots
                ' below end up seeded. Any other team in 33 to 64 keeps seed 0.
                TeamList(i).PlayoffSeed = 0
                ' The flag is cleared in the same pass, so a team from this block that is not in
                ' slots 1 to 4 leaves the call marked as out.
                TeamList(i).StillInPlayoffs = False
            Next

            ' One loop covers both conferences, marking the four slots of each. These writes come
            ' after the clearing loop, so they are not undone.
            For i = 1 To 4
                ' PlayoffSeed is written before the wins swap below, so it keeps seed order even
                ' where the home slots change.
                TeamList(Conf1Seeds(i)).PlayoffSeed = i
                ' Only teams named in the slots are flagged, so the flag follows Conf1Seeds and
                ' not any record held on the team.
                TeamList(Conf1Seeds(i)).StillInPlayoffs = True
                ' Conference 2 also uses seeds 1 to 4, so a PlayoffSeed value alone does not tell
                ' which conference a team is in.
                TeamList(Conf2Seeds(i)).PlayoffSeed = i
                TeamList(Conf2Seeds(i)).StillInPlayoffs = True
            Next

            ' Each pairing gets a single game, with both conferences on day 306, so the wins swap
            ' decides who hosts the only game. The coach and team credit is given only when the
            ' type matches, but the seeds above are marked in any case.
            If sPlayoffType = "1-1-3" Then
                ' League 2 credits the same counter 1 as league 1.
                NonPlayerList(TeamList(Conf1Seeds(1)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(1)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                ' Each credit line raises counter 1 of the coach found through GetCoachID(1) by
                ' exactly one.
                NonPlayerList(TeamList(Conf1Seeds(2)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(2)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf1Seeds(3)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(3)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf1Seeds(4)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(4)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                ' Conference 2's four seeds are credited in the same way, before either
                ' conference's swap.
                NonPlayerList(TeamList(Conf2Seeds(1)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(1)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(2)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(2)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(3)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(3)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                NonPlayerList(TeamList(Conf2Seeds(4)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf2Seeds(4)).GetCoachID(1)).GetPlayoffs(1) + 1, 1)
                ' Each of the eight seeded teams gains one TeamPlayoffs on every call of this
                ' branch.
                TeamList(Conf1Seeds(1)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(2)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(3)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(4)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(1)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(2)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(3)).TeamPlayoffs += 1
                TeamList(Conf2Seeds(4)).TeamPlayoffs += 1

                ' Example: seed 4 has 50 wins and seed 1 has 48. They trade slots, and seed 4
                ' hosts the single game.
                If TeamList(Conf1Seeds(4)).Wins > TeamList(Conf1Seeds(1)).Wins Then
                    iTemp = Conf1Seeds(4)
                    Conf1Seeds(4) = Conf1Seeds(1)
                    Conf1Seeds(1) = iTemp
                End If

                ' The 2-3 pair is tested on its own. Equal wins leave seed 2 as host.
                If TeamList(Conf1Seeds(3)).Wins > TeamList(Conf1Seeds(2)).Wins Then
                    iTemp = Conf1Seeds(3)
                    Conf1Seeds(3) = Conf1Seeds(2)
                    Conf1Seeds(2) = iTemp
                End If

                ' With TotalGames at 1000 on entry, the four games are numbered 1001 and 1002 for
                ' conference 1, then 1003 and 1004 for conference 2.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 306
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' The 2-3 game is added after the 1-4 game, so it comes second in day 306's list.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 306
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Conference 2's pairs swap on the same strictly-more-wins rule, independent of
                ' conference 1.
                If TeamList(Conf2Seeds(4)).Wins > TeamList(Conf2Seeds(1)).Wins Then
                    iTemp = Conf2Seeds(4)
                    Conf2Seeds(4) = Conf2Seeds(1)
                    Conf2Seeds(1) = iTemp
                End If

                If TeamList(Conf2Seeds(3)).Wins > TeamList(Conf2Seeds(2)).Wins Then
                    iTemp = Conf2Seeds(3)
                    Conf2Seeds(3) = Conf2Seeds(2)
                    Conf2Seeds(2) = iTemp
                End If

                ' Conference 2's 1-4 game is added after both conference 1 games on the same day,
                ' 306.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 306
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(1)
                objNewGame.Visitor = Conf2Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' The 2-3 game of conference 2 is the fourth and last game this branch adds.
                ' TotalGames leaves the call 4 higher.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 306
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf2Seeds(2)
                objNewGame.Visitor = Conf2Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)
            End If
        ElseIf iLeague >= 3 Then
            ' Block size used by the two formulas below. Each league from 3 up owns eight
            ' consecutive TeamList entries.
            Dim iNumT As Integer = 8
            ' This league's teams are a block of 8 starting at 65. League 3 covers 65 to 72 and
            ' league 4 covers 73 to 80.
            Dim iTeamStart As Integer = ((iLeague - 3) * iNumT) + 65
            ' Example: for league 5, iTeamStart is (5-3)*8+65 = 81 and iTeamEnd is (5-2)*8+64 =
            ' 88.
            Dim iTeamEnd As Integer = ((iLeague - 2) * iNumT) + 64

            ' Only this league's block of eight is reset. Seeds and flags of teams in other
            ' leagues stay as they were.
            For i = iTeamStart To iTeamEnd
                ' Every team in the block is first set to seed 0, so only the four named in
                ' Conf1Seeds end up seeded.
                TeamList(i).PlayoffSeed = 0
                TeamList(i).StillInPlayoffs = False
            Next

            ' These leagues use only Conf1Seeds, which must already hold the four team IDs.
            For i = 1 To 4
                ' Seeds follow slot order 1 to 4. Nothing in this branch changes the slots
                ' afterward, so a team's PlayoffSeed always matches its slot here.
                TeamList(Conf1Seeds(i)).PlayoffSeed = i
                ' Conf2Seeds is not read in this branch, so no team is flagged through it.
                TeamList(Conf1Seeds(i)).StillInPlayoffs = True
            Next

            ' If the type differs, the seeds and flags set above remain, but no coach or team
            ' credit is given and no games are added.
            If sPlayoffType = "3-5" Then
                ' These leagues credit counter 3 instead of counter 1.
                NonPlayerList(TeamList(Conf1Seeds(1)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(1)).GetCoachID(1)).GetPlayoffs(3) + 1, 3)
                NonPlayerList(TeamList(Conf1Seeds(2)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(2)).GetCoachID(1)).GetPlayoffs(3) + 1, 3)
                NonPlayerList(TeamList(Conf1Seeds(3)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(3)).GetCoachID(1)).GetPlayoffs(3) + 1, 3)
                NonPlayerList(TeamList(Conf1Seeds(4)).GetCoachID(1)).SetPlayoffs(NonPlayerList(TeamList(Conf1Seeds(4)).GetCoachID(1)).GetPlayoffs(3) + 1, 3)
                ' Each of the four seeded teams gains one TeamPlayoffs, the same team counter as
                ' in leagues 1 and 2.
                TeamList(Conf1Seeds(1)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(2)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(3)).TeamPlayoffs += 1
                TeamList(Conf1Seeds(4)).TeamPlayoffs += 1

                ' This bracket has no wins swap, so seeds 1 and 2 keep home advantage whatever
                ' their records. They host days 335 and 339, and the lower seeds host day 337.
                ' Each pairing plays three games, two days apart.
                objNewGame = New clsSchedule
                ' With TotalGames at 1000 on entry, the six games are 1001 to 1006, added day by
                ' day in 1-4 then 2-3 order.
                objNewGame.GameDate = 335
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' The 2-3 game shares day 335 and is numbered right after the 1-4 game.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 335
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 2 of each pairing is on day 337, two days after game 1, with seeds 4 and 3
                ' at home.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 337
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(4)
                objNewGame.Visitor = Conf1Seeds(1)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' The 2-3 pairing's game 2 is hosted by seed 3. With TotalGames at 1000 on entry,
                ' this is game 1004.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 337
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(3)
                objNewGame.Visitor = Conf1Seeds(2)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' Game 3 on day 339 returns to seeds 1 and 2, giving each of them two home games
                ' to one.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 339
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(1)
                objNewGame.Visitor = Conf1Seeds(4)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)

                ' This is the last game the branch adds. With TotalGames at 1000 on entry, it is
                ' game 1006, and TotalGames leaves the call 6 higher.
                objNewGame = New clsSchedule
                objNewGame.GameDate = 339
                League.TotalGames += 1
                objNewGame.GameNo = League.TotalGames
                objNewGame.Home = Conf1Seeds(2)
                objNewGame.Visitor = Conf1Seeds(3)
                ScheduleList(objNewGame.GameDate).Add(objNewGame)
            End If
        End If
    End Sub

End Class
