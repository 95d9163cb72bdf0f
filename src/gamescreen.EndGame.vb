' Closes out a finished game: it runs once per game behind mWorking.EndGameCalled and turns the
' in-game arrays into lasting records. First the on-court players are folded back into the
' twelve-slot arrays mPlayers and mStats. Next it picks the player of the game and each side's
' leaders, writes the period scores, the matching schedule entry with attendance, the per-player
' game logs and the injury rolls. Then it adds the game's totals to the season, D-league or
' playoff lists chosen by GamePlayType, and updates standings, coach records, titles and seeds
' from the same score comparison. Index 0 is the home side and index 1 the visitor in every array
' used here.
Imports ElectricUI.Au.DataAccess
Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Expects the game to be over, with mInGame and mInGameStats still holding the five players on
    ''' court for each side. Players are addressed as side 0 or 1 and roster slot 1 to 12, and their
    ''' long-term data is looked up in the global lists by PlayerID. Only a strictly higher home
    ''' score counts as a home win anywhere below; every other result, including equal scores, takes
    ''' the visitor branch.
    ''' </summary>
    Private Sub EndGame()

        ' v and w walk the side (0 home, 1 visitor) and the roster slot (1 to 12). w is also
        ' reused to walk the day's schedule entries, so none of these counters keeps a meaning
        ' from one section to the next.
        Dim v As Integer
        Dim w As Integer
        ' Best weighted game score seen so far in the player-of-the-game search; it starts at 0 so
        ' the first player with any positive score becomes the first pick.
        Dim iBestGameScore As Integer
        Dim u As Integer
        Dim i As Integer
        Dim x As Integer
        ' e and o hold the side and slot of the current player-of-the-game pick. e is later reused
        ' as a loop counter over the scoring periods, so the pick must be turned into POTGID
        ' before those loops run.
        Dim e As Integer
        Dim o As Integer
        ' c and d are scratch values: c and d carry a side and slot into AssignPostGameInjury, and
        ' d is also reset for each player to count how many categories reached 10.
        Dim c As Integer
        Dim d As Integer

        'personal statistics output
        Dim outf As String

        ' ID of the chosen player of the game; it feeds the All-Star award row, the schedule entry
        ' and the PlayerOfGame counters, and it stays valid after e is reused.
        Dim POTGID As Integer
        Dim iGameScore As Integer
        ' Running maximum for the six leader passes; each pass sets it back to 0 before scanning a
        ' side.
        Dim iLeaderValue As Integer
        ' Number of schedule entries stored for League.GameDate; the search loop below stops early
        ' once it updates a match.
        Dim iGamesToday As Integer
        ' This value changes meaning as it goes: first a fan-interest score, then a percentage
        ' capped at 100, and finally the share of arena capacity filled.
        Dim dAttendancePct As Double
        ' Set from League.GameDate and the home team's ID range in the playoff path; it decides
        ' which series can end in a title.
        Dim iPlayoffRound As Integer
        ' Home team ID copied for the championship checks, paired with otherTeam for the visitor.
        Dim iHomeID As Integer
        ' Parameter list for the prepared SQLite insert; a fresh list is built before the award
        ' row so no earlier parameters carry over.
        Dim prms As New List(Of insertParameterSQLite)()
        ' SQL text for the award insert; values are bound through named parameters instead of
        ' being joined into the string.
        Dim sToExec As String

        'game results for personal stats data file
        Dim objGameStat As clsGameStat = New clsGameStat()

        'this has to be called only once per game
        If mWorking.EndGameCalled = False Then
            ' Runs before the game-type check, so tournament games get it too. The early Exit Sub
            ' paths below return before EndGameCalled is set, so for those game types a repeated
            ' call would run it again.
            UpdateLineupStats()

            ' GamePlayType picks the whole path: 1 to 99 continue through this method, 100 goes to
            ' UpdateTournament and returns, and 0, negatives or values above 100 return at once.
            If GamePlayType > 0 And GamePlayType < 100 Then  'regular season play
                ' The HTML game log is written only when the league has game logs turned on; the
                ' rest of the method does not depend on it.
                If League.MakeGameLogs = True Then
                    'open a new file for this game
                    'format: date_vabbrev_habbrev.htm
                    'eg November 9 1990, Los Angeles at Denver
                    'file is 901109_LAL_DEN.html
                    outf = My.Application.Info.DirectoryPath + "\app\disk\saves\" + League.GetSaveName(0) + "\gamelogs\" + ConvertLogDate(League.GameDate) + "_" + mTeam(1).TeamAbbrev + "_" + mTeam(0).TeamAbbrev + ".html"
                    ' The gamelogs folder under the current save is created on demand, so the
                    ' FileOpen below does not fail because the folder is missing.
                    If (System.IO.Directory.Exists(My.Application.Info.DirectoryPath + "\app\disk\saves\" + League.GetSaveName(0) + "\gamelogs") = False) Then
                        Call System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath + "\app\disk\saves\" + League.GetSaveName(0) + "\gamelogs")
                    End If
                    ' Legacy file number 5 in Output mode creates the file or truncates an
                    ' existing one, so a second game between the same two teams on the same date
                    ' replaces the earlier log. The body is the accumulated play-by-play text
                    ' sGamePBP wrapped in a minimal html/body pair.
                    FileOpen(5, outf, OpenMode.Output, OpenAccess.[Default], OpenShare.Default, -1)
                    PrintLine(5, "<html>")
                    PrintLine(5, "<body>")
                    PrintLine(5, sGamePBP)
                    PrintLine(5, "</body>")
                    PrintLine(5, "</html>")
                    ' Closing file number 5 right after writing frees that number for any other
                    ' legacy file I/O.
                    FileClose(5)
                End If

                PSDoevents()
            ElseIf GamePlayType = 100 Then
                ' Tournament games stop here after the lineup update and UpdateTournament; none of
                ' the schedule, stats, standings or story work below runs for them.
                UpdateTournament()
                Exit Sub
            Else
                Exit Sub
            End If

            ' Puts the game into the dead-ball state before the lineup arrays are rewritten below.
            mWorking.IsDeadball = True

            'reload in-game player stats array into main lineup array
            For v = 0 To 1
                ' Each on-court player's record and stat line are copied back into the roster slot
                ' holding the same PlayerID. After this, mPlayers and mStats hold the final
                ' numbers for the five players on the floor at the end. Bench slots with no
                ' matching on-court ID are left as they are.
                For w = 1 To 12
                    For u = 1 To 5
                        If mPlayers(v, w).PlayerID = mInGame(v, u).PlayerID Then
                            mPlayers(v, w) = mInGame(v, u)
                            mStats(v, w) = mInGameStats(v, u)
                        End If
                    Next u
                Next w
            Next v

            ' Only a strictly greater score replaces the pick, so a tie keeps the earlier slot. If
            ' no player scores above 0, e and o keep their starting value of 0 and the pick reads
            ' roster slot 0 of side 0.
            iBestGameScore = 0
            ' The winning side is scanned first with a plain comparison. Game score is 2 per
            ' point, 1 per offensive or defensive rebound, 1 per assist, and 2 per steal or block.
            ' For example, 20 points, 8 rebounds, 3 assists, 1 steal and 2 blocks give 40 + 8 + 3
            ' + 2 + 4 = 57.
            If mWorking.ScoreHome > mWorking.ScoreAway Then
                v = 0
                For w = 1 To 12
                    iGameScore = 0
                    iGameScore = mStats(v, w).Points * 2 + mStats(v, w).ORebs + mStats(v, w).DRebs + mStats(v, w).Assists + mStats(v, w).Steals * 2 + mStats(v, w).Blocks * 2
                    If iGameScore > iBestGameScore Then
                        e = v
                        o = w
                        iBestGameScore = iGameScore
                    End If
                Next w

                v = 1
                For w = 1 To 12
                    iGameScore = 0
                    iGameScore = mStats(v, w).Points * 2 + mStats(v, w).ORebs + mStats(v, w).DRebs + mStats(v, w).Assists + mStats(v, w).Steals * 2 + mStats(v, w).Blocks * 2
                    ' A losing-side player takes over only when his score is more than double the
                    ' current best, so against a best of 57 he needs at least 115.
                    If iGameScore > iBestGameScore * 2 Then
                        e = v
                        o = w
                        iBestGameScore = iGameScore
                    End If
                Next w
            Else
                ' Mirror of the block above with the visitor as winner: visitor slots use the
                ' plain comparison, then home slots use the doubled threshold.
                v = 1
                For w = 1 To 12
                    iGameScore = 0
                    iGameScore = mStats(v, w).Points * 2 + mStats(v, w).ORebs + mStats(v, w).DRebs + mStats(v, w).Assists + mStats(v, w).Steals * 2 + mStats(v, w).Blocks * 2
                    If iGameScore > iBestGameScore Then
                        e = v
                        o = w
                        iBestGameScore = iGameScore
                    End If
                Next w

                v = 0
                For w = 1 To 12
                    iGameScore = 0
                    iGameScore = mStats(v, w).Points * 2 + mStats(v, w).ORebs + mStats(v, w).DRebs + mStats(v, w).Assists + mStats(v, w).Steals * 2 + mStats(v, w).Blocks * 2
                    If iGameScore > iBestGameScore * 2 Then
                        e = v
                        o = w
                        iBestGameScore = iGameScore
                    End If
                Next w
            End If

            'POTG
            POTGID = mPlayers(e, o).PlayerID

            'add the MVP for all star awards
            If GamePlayType = 6 Then
                'add award to awards table
                prms = New List(Of insertParameterSQLite)()
                ' GamePlayType 6 writes one Awards row for the player of the game. PlayerList is
                ' indexed by PlayerID, while the row stores the value from GetUniqueID together
                ' with the player's name, the season and his team.
                prms.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(POTGID).GetUniqueID})
                prms.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(POTGID).GetFirstName + " " + PlayerList.Item(POTGID).GetLastName})
                prms.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                ' A home team ID of 33 or 34 gives the award name "All-Star Game MVP", and 35 or
                ' 36 gives the rookie/sophomore name. For any other home ID no @AwardName
                ' parameter is added to the list.
                If mTeam(0).TeamID = 33 Or mTeam(0).TeamID = 34 Then
                    prms.Add(New insertParameterSQLite With {.name = "@AwardName", .value = "All-Star Game MVP"})
                ElseIf mTeam(0).TeamID = 35 Or mTeam(0).TeamID = 36 Then
                    prms.Add(New insertParameterSQLite With {.name = "@AwardName", .value = "Rookie/Sophmore Game MVP"})
                End If
                prms.Add(New insertParameterSQLite With {.name = "@TeamID", .value = PlayerList.Item(POTGID).TeamID})
                sToExec = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
                ' Runs the parameterized insert against the game database, passing Nothing as the
                ' third argument.
                g_gameDB.preparedInsert(sToExec, prms, Nothing)
            End If

            'record scores in scoring array
            If mWorking.Quarter <= 4 Then
                ' Period scores live in 20-slot arrays. End-of-quarter totals go to index Quarter
                ' * 4, so quarters 1 to 4 land in slots 4, 8, 12 and 16. Only the final score for
                ' the period the game ended in is written here.
                mWorking.HomeScore(mWorking.Quarter * 4) = mWorking.ScoreHome
                mWorking.VisitorScore(mWorking.Quarter * 4) = mWorking.ScoreAway
            Else
                If mWorking.Quarter <= 7 Then
                    ' Overtime periods count on from quarter 5: quarter 5 maps to 5 - 4 + 16 = 17,
                    ' quarter 6 to 18 and quarter 7 to 19.
                    mWorking.HomeScore(mWorking.Quarter - 4 + (4 * 4)) = mWorking.ScoreHome
                    mWorking.VisitorScore(mWorking.Quarter - 4 + (4 * 4)) = mWorking.ScoreAway
                Else
                    'only store final score in last scoring period if more than 3 OTs happen
                    mWorking.HomeScore((4 * 4) + 4) = mWorking.ScoreHome
                    mWorking.VisitorScore((4 * 4) + 4) = mWorking.ScoreAway
                End If
            End If

            'update career playerstats
            If (GamePlayType = 1 Or GamePlayType = 3) And HomeID <= 32 And VisitorID <= 32 Then
                ' Career totals grow only for GamePlayType 1 or 3 when both team IDs are 32 or
                ' lower. Rebounds are stored as one combined figure. There is no PlayerID check
                ' here, so every slot's ID has to resolve in PlayerList.
                For v = 0 To 1
                    For w = 1 To 12
                        PlayerList.Item(mPlayers(v, w).PlayerID).CareerPoints = PlayerList.Item(mPlayers(v, w).PlayerID).CareerPoints + mStats(v, w).Points
                        PlayerList.Item(mPlayers(v, w).PlayerID).CareerAssists = PlayerList.Item(mPlayers(v, w).PlayerID).CareerAssists + mStats(v, w).Assists
                        PlayerList.Item(mPlayers(v, w).PlayerID).CareerRebounds = PlayerList.Item(mPlayers(v, w).PlayerID).CareerRebounds + mStats(v, w).ORebs + mStats(v, w).DRebs
                        PlayerList.Item(mPlayers(v, w).PlayerID).CareerSteals = PlayerList.Item(mPlayers(v, w).PlayerID).CareerSteals + mStats(v, w).Steals
                        PlayerList.Item(mPlayers(v, w).PlayerID).CareerBlocks = PlayerList.Item(mPlayers(v, w).PlayerID).CareerBlocks + mStats(v, w).Blocks
                    Next w
                Next v
            End If

            'record GAME high stats
            If GamePlayType < 5 Or GamePlayType >= 7 Then
                ' Single-game highs are kept for every type except 5 and 6. Each category is
                ' compared on its own, so one game can raise the points high while leaving the
                ' other highs unchanged. Rebounds again combine offensive and defensive.
                For v = 0 To 1
                    For w = 1 To 12
                        If (mStats(v, w).Points > PlayerList.Item(mPlayers(v, w).PlayerID).HighPoints) Then PlayerList.Item(mPlayers(v, w).PlayerID).HighPoints = mStats(v, w).Points
                        If (mStats(v, w).ORebs + mStats(v, w).DRebs > PlayerList.Item(mPlayers(v, w).PlayerID).HighRebounds) Then PlayerList.Item(mPlayers(v, w).PlayerID).HighRebounds = mStats(v, w).ORebs + mStats(v, w).DRebs
                        If (mStats(v, w).Assists > PlayerList.Item(mPlayers(v, w).PlayerID).HighAssists) Then PlayerList.Item(mPlayers(v, w).PlayerID).HighAssists = mStats(v, w).Assists
                        If (mStats(v, w).Steals > PlayerList.Item(mPlayers(v, w).PlayerID).HighSteals) Then PlayerList.Item(mPlayers(v, w).PlayerID).HighSteals = mStats(v, w).Steals
                        If (mStats(v, w).Blocks > PlayerList.Item(mPlayers(v, w).PlayerID).HighBlocks) Then PlayerList.Item(mPlayers(v, w).PlayerID).HighBlocks = mStats(v, w).Blocks
                    Next w
                Next v
            End If

            'find player leaders (sigh)
            iLeaderValue = 0
            ' Leader slots start at 0. If no player on a side records a positive value in a
            ' category, that slot stays 0, and the schedule fields below read roster slot 0 for
            ' that side.
            Dim hp As Object = 0
            Dim ha As Object = 0
            Dim hr As Integer = 0
            Dim p As Object = 0
            Dim a As Object = 0
            Dim r As Object = 0

            'home team
            For w = 1 To 12
                ' Each category is a separate pass over slots 1 to 12 with a strict greater-than.
                ' Ties go to the earlier slot: two home players with 22 points leave the lower
                ' slot as leader.
                If mStats(0, w).Points > iLeaderValue Then
                    iLeaderValue = mStats(0, w).Points
                    hp = w
                End If
            Next w

            iLeaderValue = 0
            For w = 1 To 12
                If mStats(0, w).Assists > iLeaderValue Then
                    iLeaderValue = mStats(0, w).Assists
                    ha = w
                End If
            Next w

            iLeaderValue = 0
            For w = 1 To 12
                If mStats(0, w).ORebs + mStats(0, w).DRebs > iLeaderValue Then
                    iLeaderValue = mStats(0, w).ORebs + mStats(0, w).DRebs
                    hr = w
                End If
            Next w

            'visitor team
            iLeaderValue = 0
            ' The same three passes for the visitor write p, a and r, which become the visitor
            ' leader fields in the schedule entry.
            For w = 1 To 12
                If mStats(1, w).Points > iLeaderValue Then
                    iLeaderValue = mStats(1, w).Points
                    p = w
                End If
            Next w

            iLeaderValue = 0
            For w = 1 To 12
                If mStats(1, w).Assists > iLeaderValue Then
                    iLeaderValue = mStats(1, w).Assists
                    a = w
                End If
            Next w

            iLeaderValue = 0
            For w = 1 To 12
                If mStats(1, w).ORebs + mStats(1, w).DRebs > iLeaderValue Then
                    iLeaderValue = mStats(1, w).ORebs + mStats(1, w).DRebs
                    r = w
                End If
            Next w


            'update schedule item if regular season/preseason game
            iGamesToday = ScheduleList.Item((League.GameDate)).Count()
            For w = 1 To iGamesToday

                ' An entry matches when its home and visitor IDs equal this game's teams. When the
                ' home team ID is above 32, any entry whose Home value is above 500 also matches.
                ' The first match receives all the results below.
                If (ScheduleList.Item((League.GameDate)).Item(w).Home = mTeam(0).TeamID And ScheduleList.Item((League.GameDate)).Item(w).Visitor = mTeam(1).TeamID) Or (ScheduleList.Item((League.GameDate)).Item(w).Home > 500 And mTeam(0).TeamID > 32) Then

                    ' Final scores are written first; the leader, period and attendance fields
                    ' then go to the same entry.
                    ScheduleList.Item((League.GameDate)).Item(w).HomeScore = mWorking.ScoreHome
                    ScheduleList.Item((League.GameDate)).Item(w).VisitorScore = mWorking.ScoreAway



                    'calculate home attendance
                    If GamePlayType < 5 Or GamePlayType >= 7 Then
                        ' Attendance is modelled only for types other than 5 and 6. Dates before
                        ' 133 (19 * 7) start from the home city's fan level plus RandomRange(0,
                        ' 20) - 10, with no win-percentage factor.
                        If League.GameDate < 19 * 7 Then
                            'pre-season
                            dAttendancePct = CType((mTeam(0).CityFans), Double)
                            dAttendancePct = dAttendancePct + RandomRange(0, 20) - 10
                        Else
                            'regular season
                            'new code (with win%)
                            If TeamList.Item(mTeam(0).TeamID).WinPct >= 700 Then dAttendancePct = (mTeam(0).CityFans * 1.2) : GoTo LeWinCalced
                            If TeamList.Item(mTeam(0).TeamID).WinPct >= 650 Then dAttendancePct = (mTeam(0).CityFans * 1.15) : GoTo LeWinCalced
                            If TeamList.Item(mTeam(0).TeamID).WinPct >= 600 Then dAttendancePct = (mTeam(0).CityFans * 1.1) : GoTo LeWinCalced
                            If TeamList.Item(mTeam(0).TeamID).WinPct >= 550 Then dAttendancePct = (mTeam(0).CityFans * 1.05) : GoTo LeWinCalced
                            If TeamList.Item(mTeam(0).TeamID).WinPct >= 450 Then dAttendancePct = (mTeam(0).CityFans * 1) : GoTo LeWinCalced
                            If TeamList.Item(mTeam(0).TeamID).WinPct >= 400 Then dAttendancePct = (mTeam(0).CityFans * 0.9) : GoTo LeWinCalced
                            If TeamList.Item(mTeam(0).TeamID).WinPct >= 350 Then dAttendancePct = (mTeam(0).CityFans * 0.8) : GoTo LeWinCalced
                            If TeamList.Item(mTeam(0).TeamID).WinPct >= 300 Then dAttendancePct = (mTeam(0).CityFans * 0.7) : GoTo LeWinCalced
                            If TeamList.Item(mTeam(0).TeamID).WinPct >= 250 Then dAttendancePct = (mTeam(0).CityFans * 0.6) : GoTo LeWinCalced
                            If TeamList.Item(mTeam(0).TeamID).WinPct >= 200 Then dAttendancePct = (mTeam(0).CityFans * 0.5) : GoTo LeWinCalced
                            ' Teams under 200 fall through every band and get the lowest factor,
                            ' 0.4 of CityFans.
                            dAttendancePct = (mTeam(0).CityFans * 0.4)
' The opponent's record then adds (WinPct / 1000 + 0.1) * 10, which is 1 to 11 points. For
' CityFans 50, own WinPct 620 and opponent 500: 50 * 1.1 = 55, plus (0.5 + 0.1) * 10 = 6, gives
' 61.
LeWinCalced:
                            'opponent win%
                            dAttendancePct += (TeamList.Item(mTeam(1).TeamID).WinPct / 1000 + 0.1) * 10
                        End If

                        'increase in attendance for last 2 weeks of season
                        If League.GameDate > 42 * 7 + 4 Then dAttendancePct += 10
                        'add in promotion modifiers
                        If (ScheduleList.Item((League.GameDate)).Item(w).Promotion) = 1 Then        'opening night
                            ' Promotion codes add fixed bonuses, from 10 for code 2 up to 50 for
                            ' code 7; any other code adds nothing. These bonuses stack with the
                            ' late-season +10 before the random swing and the cap.
                            dAttendancePct += 40
                        ElseIf (ScheduleList.Item((League.GameDate)).Item(w).Promotion) = 2 Then    'bobble head
                            dAttendancePct += 10
                        ElseIf (ScheduleList.Item((League.GameDate)).Item(w).Promotion) = 3 Then    'concert
                            dAttendancePct += 15
                        ElseIf (ScheduleList.Item((League.GameDate)).Item(w).Promotion) = 4 Then    'free shirt/hat
                            dAttendancePct += 20
                        ElseIf (ScheduleList.Item((League.GameDate)).Item(w).Promotion) = 5 Then    'marine recruitment
                            dAttendancePct += 25
                        ElseIf (ScheduleList.Item((League.GameDate)).Item(w).Promotion) = 6 Then    'outdoor game
                            dAttendancePct += 30
                        ElseIf (ScheduleList.Item((League.GameDate)).Item(w).Promotion) = 7 Then    'sell-out
                            dAttendancePct += 50
                        End If

                        'add inconsistency (lucky numbers like 13s)
                        dAttendancePct = dAttendancePct + RandomRange(0, 10) - 5
                        ' Only an upper cap is applied. The next formula keeps a floor of
                        ' Int(CityFans * 0.8) percent and uses the interest score to fill the gap
                        ' up to 100. With CityFans 50 and interest 75, the floor is 40, and 40 +
                        ' Int(60 * 0.75) = 85 percent.
                        If dAttendancePct > 100 Then dAttendancePct = 100

                        'attendance (random base attendance)
                        dAttendancePct = CType(((Int((mTeam(0).CityFans * 0.8))) + (Int((100 - Int((mTeam(0).CityFans * 0.8))) * (dAttendancePct / 100)))), Double)
                    Else
                        'eliminations basically full house every time
                        dAttendancePct = 100
                    End If

                    ' Attendance is Int of capacity times the percentage, so 85 percent of a
                    ' 20000-seat arena gives 17000. Types 5 and 6 skip the model with 100 percent
                    ' and fill the building.
                    ScheduleList.Item((League.GameDate)).Item(w).Attendance = CType(Int((mTeam(0).Capacity * (dAttendancePct / 100))), Integer)

                    ' POTGID was taken from the pick before e became a loop counter, so the player
                    ' of the game stored here is the one chosen above.
                    ScheduleList.Item((League.GameDate)).Item(w).POTG = POTGID
                    ' Leader slots are turned into PlayerIDs and totals. The visitor fields read
                    ' row 1 of mPlayers and mStats and the home fields read row 0. Rebound leaders
                    ' store offensive plus defensive.
                    ScheduleList.Item((League.GameDate)).Item(w).VisitorHighPointsPlayer = mPlayers(1, p).PlayerID
                    ScheduleList.Item((League.GameDate)).Item(w).VisitorHighPoints = mStats(1, p).Points
                    ScheduleList.Item((League.GameDate)).Item(w).VisitorHighReboundsPlayer = mPlayers(1, r).PlayerID
                    ScheduleList.Item((League.GameDate)).Item(w).VisitorHighRebounds = mStats(1, r).ORebs + mStats(1, r).DRebs
                    ScheduleList.Item((League.GameDate)).Item(w).VisitorHighAssistsPlayer = mPlayers(1, a).PlayerID
                    ScheduleList.Item((League.GameDate)).Item(w).VisitorHighAssists = mStats(1, a).Assists
                    ScheduleList.Item((League.GameDate)).Item(w).HomeHighPointsPlayer = mPlayers(0, hp).PlayerID
                    ScheduleList.Item((League.GameDate)).Item(w).HomeHighPoints = mStats(0, hp).Points
                    ScheduleList.Item((League.GameDate)).Item(w).HomeHighReboundsPlayer = mPlayers(0, hr).PlayerID
                    ScheduleList.Item((League.GameDate)).Item(w).HomeHighRebounds = mStats(0, hr).ORebs + mStats(0, hr).DRebs
                    ScheduleList.Item((League.GameDate)).Item(w).HomeHighAssistsPlayer = mPlayers(0, ha).PlayerID
                    ScheduleList.Item((League.GameDate)).Item(w).HomeHighAssists = mStats(0, ha).Assists

                    ' Slots 4, 8, 12 and 16 are the end-of-quarter entries in the Quarter * 4
                    ' layout used when the final score was written.
                    ScheduleList.Item((League.GameDate)).Item(w).VisitorQ1 = mWorking.VisitorScore(4)

                    ScheduleList.Item((League.GameDate)).Item(w).VisitorQ2 = mWorking.VisitorScore(8)

                    ScheduleList.Item((League.GameDate)).Item(w).VisitorQ3 = mWorking.VisitorScore(12)

                    ScheduleList.Item((League.GameDate)).Item(w).VisitorQ4 = mWorking.VisitorScore(16)

                    ' A non-zero slot 17 means at least one overtime score is stored; otherwise
                    ' the overtime field is not set here.
                    If mWorking.VisitorScore(17) <> 0 Then
                        ScheduleList.Item((League.GameDate)).Item(w).VisitorQOT = mWorking.VisitorScore(20)
                        ' The overtime total is the entry just before the first zero from 17 on.
                        ' With two OTs, 17 and 18 are filled and 19 is 0, so index 18 is stored.
                        ' If 17 to 20 are all non-zero, the slot 20 total set above is kept.
                        For e = 17 To 20
                            If mWorking.VisitorScore(e) = 0 Then
                                ScheduleList.Item((League.GameDate)).Item(w).VisitorQOT = mWorking.VisitorScore(e - 1)
                                e = 20
                            End If
                        Next e
                    End If

                    ' Home quarter fields read the same slots as the visitor's.
                    ScheduleList.Item((League.GameDate)).Item(w).HomeQ1 = mWorking.HomeScore(4)

                    ScheduleList.Item((League.GameDate)).Item(w).HomeQ2 = mWorking.HomeScore(8)

                    ScheduleList.Item((League.GameDate)).Item(w).HomeQ3 = mWorking.HomeScore(12)

                    ScheduleList.Item((League.GameDate)).Item(w).HomeQ4 = mWorking.HomeScore(16)

                    ' Home overtime uses the same slot-17 check and starts from the slot-20 total
                    ' as its default.
                    If mWorking.HomeScore(17) <> 0 Then
                        ScheduleList.Item((League.GameDate)).Item(w).HomeQOT = mWorking.HomeScore(20)
                        For e = 17 To 20
                            If mWorking.VisitorScore(e) = 0 Then
                                ScheduleList.Item((League.GameDate)).Item(w).HomeQOT = mWorking.HomeScore(e - 1)
                                e = 20
                            End If
                        Next e
                    End If

                    ' All 20 period slots for both sides are copied into the schedule entry, so
                    ' the full period history is kept alongside the four quarter fields and the
                    ' overtime total.
                    For e = 1 To 20
                        ScheduleList.Item((League.GameDate)).Item(w).SetHomeInc(mWorking.HomeScore(e), e)
                        ScheduleList.Item((League.GameDate)).Item(w).SetVisitorInc(mWorking.VisitorScore(e), e)
                    Next e


                    ' Lead changes and ties are copied straight from the working game state.
                    ScheduleList.Item((League.GameDate)).Item(w).LeadChanges = mWorking.LeadChanges
                    ScheduleList.Item((League.GameDate)).Item(w).Ties = mWorking.Ties

                    'For GameStatistics Table
                    ScheduleList.Item((League.GameDate)).Item(w).HomePointsInPaint = mTeam(0).PointsInPaint
                    ' Points in the paint, second-chance points, fast-break points and biggest
                    ' lead for both sides are copied as-is from mTeam.
                    ScheduleList.Item((League.GameDate)).Item(w).HomeSecondChancePoints = mTeam(0).SecondChancePoints
                    ScheduleList.Item((League.GameDate)).Item(w).HomeFastBreakPoints = mTeam(0).FastBreakPoints
                    ScheduleList.Item((League.GameDate)).Item(w).HomeBiggestLead = mTeam(0).BiggestLead

                    ScheduleList.Item((League.GameDate)).Item(w).VisitorPointsInPaint = mTeam(1).PointsInPaint
                    ScheduleList.Item((League.GameDate)).Item(w).VisitorSecondChancePoints = mTeam(1).SecondChancePoints
                    ScheduleList.Item((League.GameDate)).Item(w).VisitorFastBreakPoints = mTeam(1).FastBreakPoints
                    ScheduleList.Item((League.GameDate)).Item(w).VisitorBiggestLead = mTeam(1).BiggestLead

                    ' Setting the loop counter to the collection count makes the next increment
                    ' pass the bound, so only the first matching entry is updated.
                    w = ScheduleList.Item((League.GameDate)).Count()

                End If
            Next w

            'update personal statistic history
            For v = 0 To 1
                ' A clsGameStat log entry is appended to each rostered player's own list. Slots
                ' with PlayerID 0 or below are skipped, so empty roster spots leave no entry.
                For w = 1 To 12
                    If mPlayers(v, w).PlayerID > 0 Then

                        ' A new object for each player means each list holds its own entry, not
                        ' one shared instance that later passes would overwrite.
                        objGameStat = New clsGameStat()
                        objGameStat.PlayerID = mPlayers(v, w).PlayerID
                        objGameStat.GameDate = League.GameDate
                        objGameStat.SetGameID(GamePlayedID)
                        objGameStat.SetTeam(mTeam(v).TeamName)
                        objGameStat.TeamID = mTeam(v).TeamID
                        ' Home players (v = 0) get mTeam(1) as opponent and visitors get mTeam(0);
                        ' HomeID and VisitorID are stored the same way for both sides.
                        If v = 0 Then
                            objGameStat.SetOpponent(mTeam(1).TeamName)
                            objGameStat.OpponentID = mTeam(1).TeamID
                        Else
                            objGameStat.SetOpponent(mTeam(0).TeamName)
                            objGameStat.OpponentID = mTeam(0).TeamID
                        End If
                        objGameStat.HomeID = mTeam(0).TeamID
                        objGameStat.VisitorID = mTeam(1).TeamID
                        ' Minutes round to the nearest whole minute: 150 seconds gives Int(2.5) =
                        ' 2, and the 30-second remainder adds 1, so 3. Any time from 1 to 60
                        ' seconds counts as 1 minute, and no time counts as 0.
                        If mStats(v, w).SecondsPlayed > 60 Then
                            objGameStat.Minutes = Int(mStats(v, w).SecondsPlayed / 60)
                            If mStats(v, w).SecondsPlayed - (objGameStat.Minutes * 60) >= 30 Then
                                objGameStat.Minutes += 1
                            End If
                        ElseIf mStats(v, w).SecondsPlayed > 0 Then
                            objGameStat.Minutes = 1
                        Else
                            objGameStat.Minutes = 0
                        End If

                        objGameStat.FGA = mStats(v, w).FGA
                        objGameStat.FGM = mStats(v, w).FGM
                        objGameStat.FTA = mStats(v, w).FTA
                        objGameStat.FTM = mStats(v, w).FTM
                        objGameStat.FG3PA = mStats(v, w).FGA3
                        objGameStat.FG3PM = mStats(v, w).FGM3
                        objGameStat.Points = mStats(v, w).Points
                        objGameStat.ORebs = mStats(v, w).ORebs
                        objGameStat.DRebs = mStats(v, w).DRebs
                        objGameStat.Assists = mStats(v, w).Assists
                        objGameStat.Steals = mStats(v, w).Steals
                        objGameStat.Blocks = mStats(v, w).Blocks
                        objGameStat.Turnovers = mStats(v, w).Turnovers
                        objGameStat.Fouls = mStats(v, w).Fouls
                        ' The log's PlusMinus field is filled from the in-game OnFloor counter.
                        objGameStat.PlusMinus = mStats(v, w).OnFloor
                        objGameStat.Position = mPlayers(v, w).Position

                        ' Starter is set from GamesStarted = 1 and Rookie from Experience = 0;
                        ' otherwise both keep the object's starting value.
                        If mStats(v, w).GamesStarted = 1 Then objGameStat.Starter = True
                        If mPlayers(v, w).Experience = 0 Then objGameStat.Rookie = True
                        objGameStat.StartingPosition = mStats(v, w).StartingPosition

                        ' The entry goes into the player's clsGameStatsList for every game type
                        ' that reaches this point.
                        PlayerList.Item(mPlayers(v, w).PlayerID).clsGameStatsList.Add(objGameStat)

                        ' Maximum endurance drops once per game by Int(minutes / 10) + 1, so 34
                        ' minutes costs 4 and 5 minutes costs 1. Players with 0 minutes are not
                        ' charged.
                        If objGameStat.Minutes > 0 Then
                            'subtract 1 for every every full 10 minutes he played
                            PlayerList.Item(mPlayers(v, w).PlayerID).EnduranceMax = PlayerList.Item(mPlayers(v, w).PlayerID).EnduranceMax - (Int(objGameStat.Minutes / 10) + 1)
                        End If
                    End If
                Next w
            Next v

            'injuries
            If League.GameDate > 26 Or (League.GameDate <= 26 And League.AllowSummerInjuries = True) Then
                ' Injuries are rolled after day 26, or on any day when summer injuries are
                ' allowed. A player whose in-game endurance rating reached 0 after more than a
                ' minute on court gets AssignInjury, unless his InjuryID is already 51 or higher.
                ' Other players are tried with PostGameInjury only when PlayerList shows
                ' TimeInjured = 0.
                For v = 0 To 1
                    For w = 1 To 12
                        If mPlayers(v, w).PlayerID > 0 Then
                            If mPlayers(v, w).Rating_Endurance = 0 And mPlayers(v, w).InjuryID < 51 And mStats(v, w).SecondsPlayed > 60 Then
                                ' i and x are plain copies of the side and slot handed to
                                ' AssignInjury.
                                i = v
                                x = w
                                AssignInjury(i, x)
                            ElseIf PlayerList.Item(mPlayers(v, w).PlayerID).TimeInjured = 0 Then
                                'this will happen every game!
                                If PostGameInjury(v, w) = True Then
                                    'assign injury randomly
                                    c = v
                                    d = w
                                    ' A post-game injury is rolled for every healthy rostered
                                    ' player after every qualifying game. PostGameInjury decides
                                    ' from the side and slot whether one happens, and
                                    ' AssignPostGameInjury applies it.
                                    AssignPostGameInjury(c, d)
                                End If
                            End If
                        End If
                    Next w
                Next v
            End If

            'update regular season and playoff stats
            If GamePlayType = 1 Or GamePlayType = 3 Or GamePlayType = 5 Or GamePlayType = 7 Or GamePlayType = 8 Or GamePlayType = 10 Or GamePlayType = 11 Then
                'POTG
                If GamePlayType <> 5 Then
                    ' Player-of-the-game credit goes to these types except 5.
                    ' UpdatePlayerIntangibles runs only when league interaction is turned on.
                    PlayerList.Item(POTGID).PlayerOfGame += 1
                    If League.UseInteraction = True Then
                        UpdatePlayerIntangibles()
                    End If

                End If

                ' Season stats go to CurrentStatsList for home IDs up to 32 or above 64. Type 5
                ' and home IDs 33 to 64 use DLeagueStatsList instead. This branch has no PlayerID
                ' check, so every slot's ID needs an entry in CurrentStatsList.
                If GamePlayType <> 5 And (HomeID <= 32 Or HomeID > 64) Then
                    For v = 0 To 1
                        For w = 1 To 12
                            With CurrentStatsList.Item(mPlayers(v, w).PlayerID)

                                ' d is reset for each player and counts how many of points,
                                ' rebounds, assists, steals and blocks reach 10.
                                d = 0
                                ' Only players with time on court get GamesPlayedIn = 1 and the
                                ' WeekG and MonthG bumps. A player with no seconds keeps whatever
                                ' GamesPlayedIn already holds, but his other stat lines are still
                                ' added.
                                If mStats(v, w).SecondsPlayed > 0 Then
                                    mStats(v, w).GamesPlayedIn = 1

                                    'update minutes
                                    If mStats(v, w).SecondsPlayed > 60 Then
                                        ' Season minutes round the same way as the game log,
                                        ' except that play of 60 seconds or less adds exactly 1.
                                        .Minutes = .Minutes + Int(mStats(v, w).SecondsPlayed / 60)
                                        If mStats(v, w).SecondsPlayed - (Int(mStats(v, w).SecondsPlayed / 60) * 60) >= 30 Then .Minutes = .Minutes + 1
                                    Else
                                        .Minutes = .Minutes + 1
                                    End If
                                    PlayerList.Item(mPlayers(v, w).PlayerID).WeekG = PlayerList.Item(mPlayers(v, w).PlayerID).WeekG + 1
                                    PlayerList.Item(mPlayers(v, w).PlayerID).MonthG = PlayerList.Item(mPlayers(v, w).PlayerID).MonthG + 1

                                End If

                                ' Totals are added first, and each percentage is then recomputed
                                ' from the running totals: 45 makes from 100 attempts gives FGPct
                                ' 0.45. The greater-than-zero guards leave a rate unchanged while
                                ' its denominator is still 0.
                                .G = .G + mStats(v, w).GamesPlayedIn
                                .GS = .GS + mStats(v, w).GamesStarted

                                .FGA = .FGA + mStats(v, w).FGA
                                .FGM = .FGM + mStats(v, w).FGM
                                If .FGA > 0 Then .FGPct = .FGM / .FGA

                                .FTA = .FTA + mStats(v, w).FTA
                                .FTM = .FTM + mStats(v, w).FTM
                                If .FTA > 0 Then .FTPct = .FTM / .FTA

                                .FG3PA = .FG3PA + mStats(v, w).FGA3
                                .FG3PM = .FG3PM + mStats(v, w).FGM3
                                If .FG3PA > 0 Then .FG3PPct = .FG3PM / .FG3PA

                                .Points = .Points + mStats(v, w).Points

                                .Assists = .Assists + mStats(v, w).Assists
                                .ORebs = .ORebs + mStats(v, w).ORebs
                                .DRebs = .DRebs + mStats(v, w).DRebs

                                .Steals = .Steals + mStats(v, w).Steals
                                .Blocks = .Blocks + mStats(v, w).Blocks
                                .Turnovers = .Turnovers + mStats(v, w).Turnovers
                                .Fouls = .Fouls + mStats(v, w).Fouls

                                ' Averages divide by games actually played, so a player with no
                                ' appearances keeps his previous averages rather than dividing by
                                ' zero.
                                If .G > 0 Then
                                    .MPG = .Minutes / .G
                                    .PPG = .Points / .G
                                    .APG = .Assists / .G
                                    .ORPG = .ORebs / .G
                                    .dRPG = .DRebs / .G
                                    .RPG = (.ORebs + .DRebs) / .G
                                    .SPG = .Steals / .G
                                    .BPG = .Blocks / .G
                                    .TOPG = .Turnovers / .G
                                End If

                                ' A disqualification is counted only at exactly 6 fouls.
                                If mStats(v, w).Fouls = 6 Then .DQ = .DQ + 1
                                If mStats(v, w).Points >= 10 Then d += 1
                                If (mStats(v, w).ORebs + mStats(v, w).DRebs) >= 10 Then d += 1
                                If mStats(v, w).Assists >= 10 Then d += 1
                                If mStats(v, w).Steals >= 10 Then d += 1
                                If mStats(v, w).Blocks >= 10 Then d += 1

                                ' Exactly two categories at 10 or more count as a double-double,
                                ' and three or more count as both a double-double and a
                                ' triple-double. For example, 24 points, 11 rebounds and 10
                                ' assists give d = 3. The career counters on PlayerList move in
                                ' step with the season ones.
                                If d = 2 Then
                                    .DoubleDoubles += 1
                                    PlayerList.Item(mPlayers(v, w).PlayerID).DoubleDoubles += 1
                                    'is this a triple double
                                ElseIf d >= 3 Then
                                    .DoubleDoubles += 1
                                    .TripleDoubles += 1
                                    PlayerList.Item(mPlayers(v, w).PlayerID).DoubleDoubles += 1
                                    PlayerList.Item(mPlayers(v, w).PlayerID).TripleDoubles += 1
                                End If

                                'stats shooting locations
                                For i = 1 To 16
                                    ' Shot-location attempts and makes are kept in 16 location
                                    ' slots and added slot by slot through the Get and Set
                                    ' accessors.
                                    .SetFGLocA(.GetFGLocA(i) + mStats(v, w).FGLocA(i), i)
                                    .SetFGLocM(.GetFGLocM(i) + mStats(v, w).FGLocM(i), i)
                                Next i

                                'other statistics (duped ones)
                                .Touches = .Touches + mStats(v, w).Touches
                                ' The on/off-floor, defensive, charge and technical counters are
                                ' straight sums with no rates derived from them here.
                                .OnFloor = .OnFloor + mStats(v, w).OnFloor
                                .OffFloor = .OffFloor + mStats(v, w).OffFloor

                                .DrivesFaced = .DrivesFaced + mStats(v, w).DrivesFaced
                                .DrivesStopped = .DrivesStopped + mStats(v, w).DrivesStopped
                                .ShotsFaced = .ShotsFaced + mStats(v, w).ShotsFaced
                                .PointsAllowed = .PointsAllowed + mStats(v, w).PointsAllowed
                                .TOForced = .TOForced + mStats(v, w).TOForced

                                .Charges = .Charges + mStats(v, w).Charges
                                .Techs = .Techs + mStats(v, w).Techs

                                ' WeekScore and MonthScore add the same weighted game score used
                                ' to pick the player of the game, so 57 in this game adds 57 to
                                ' both.
                                PlayerList.Item(mPlayers(v, w).PlayerID).WeekScore += (mStats(v, w).Points * 2) + mStats(v, w).Assists + mStats(v, w).ORebs + mStats(v, w).DRebs + (mStats(v, w).Steals * 2) + (mStats(v, w).Blocks * 2)
                                PlayerList.Item(mPlayers(v, w).PlayerID).MonthScore += (mStats(v, w).Points * 2) + mStats(v, w).Assists + mStats(v, w).ORebs + mStats(v, w).DRebs + (mStats(v, w).Steals * 2) + (mStats(v, w).Blocks * 2)

                            End With
                        Next w
                    Next v
                Else
                    ' D-league path: the same accumulation into DLeagueStatsList, but slots with
                    ' PlayerID 0 or below are skipped.
                    For v = 0 To 1
                        For w = 1 To 12
                            If mPlayers(v, w).PlayerID > 0 Then
                                With DLeagueStatsList.Item(mPlayers(v, w).PlayerID)
                                    d = 0
                                    If mStats(v, w).SecondsPlayed > 0 Then
                                        mStats(v, w).GamesPlayedIn = 1

                                        'update minutes
                                        If mStats(v, w).SecondsPlayed > 60 Then
                                            .Minutes = .Minutes + Int(mStats(v, w).SecondsPlayed / 60)
                                            If mStats(v, w).SecondsPlayed - (Int(mStats(v, w).SecondsPlayed / 60) * 60) >= 30 Then .Minutes = .Minutes + 1
                                        Else
                                            .Minutes = .Minutes + 1
                                        End If

                                        PlayerList.Item(mPlayers(v, w).PlayerID).WeekG = PlayerList.Item(mPlayers(v, w).PlayerID).WeekG + 1
                                        PlayerList.Item(mPlayers(v, w).PlayerID).MonthG = PlayerList.Item(mPlayers(v, w).PlayerID).MonthG + 1

                                    End If

                                    .G = .G + mStats(v, w).GamesPlayedIn
                                    .GS = .GS + mStats(v, w).GamesStarted

                                    .FGA = .FGA + mStats(v, w).FGA
                                    .FGM = .FGM + mStats(v, w).FGM
                                    If .FGA > 0 Then .FGPct = .FGM / .FGA

                                    .FTA = .FTA + mStats(v, w).FTA
                                    .FTM = .FTM + mStats(v, w).FTM
                                    If .FTA > 0 Then .FTPct = .FTM / .FTA

                                    .FG3PA = .FG3PA + mStats(v, w).FGA3
                                    .FG3PM = .FG3PM + mStats(v, w).FGM3
                                    If .FG3PA > 0 Then .FG3PPct = .FG3PM / .FG3PA

                                    .Points = .Points + mStats(v, w).Points

                                    .Assists = .Assists + mStats(v, w).Assists
                                    .ORebs = .ORebs + mStats(v, w).ORebs
                                    .DRebs = .DRebs + mStats(v, w).DRebs

                                    .Steals = .Steals + mStats(v, w).Steals
                                    .Blocks = .Blocks + mStats(v, w).Blocks
                                    .Turnovers = .Turnovers + mStats(v, w).Turnovers
                                    .Fouls = .Fouls + mStats(v, w).Fouls

                                    If .G > 0 Then
                                        .MPG = .Minutes / .G
                                        .PPG = .Points / .G
                                        .APG = .Assists / .G
                                        .ORPG = .ORebs / .G
                                        .dRPG = .DRebs / .G
                                        .RPG = (.ORebs + .DRebs) / .G
                                        .SPG = .Steals / .G
                                        .BPG = .Blocks / .G
                                        .TOPG = .Turnovers / .G
                                    End If

                                    If mStats(v, w).Fouls = 6 Then .DQ = .DQ + 1
                                    If mStats(v, w).Points >= 10 Then d += 1
                                    If (mStats(v, w).ORebs + mStats(v, w).DRebs) >= 10 Then d += 1
                                    If mStats(v, w).Assists >= 10 Then d += 1
                                    If mStats(v, w).Steals >= 10 Then d += 1
                                    If mStats(v, w).Blocks >= 10 Then d += 1

                                    'stats shooting locations
                                    For i = 1 To 16
                                        .SetFGLocA(.GetFGLocA(i) + mStats(v, w).FGLocA(i), i)
                                        .SetFGLocM(.GetFGLocM(i) + mStats(v, w).FGLocM(i), i)
                                    Next i

                                    'other statistics (duped ones)
                                    .Touches = .Touches + mStats(v, w).Touches
                                    .OnFloor = .OnFloor + mStats(v, w).OnFloor
                                    .OffFloor = .OffFloor + mStats(v, w).OffFloor

                                    .DrivesFaced = .DrivesFaced + mStats(v, w).DrivesFaced
                                    .DrivesStopped = .DrivesStopped + mStats(v, w).DrivesStopped
                                    .ShotsFaced = .ShotsFaced + mStats(v, w).ShotsFaced
                                    .PointsAllowed = .PointsAllowed + mStats(v, w).PointsAllowed
                                    .TOForced = .TOForced + mStats(v, w).TOForced

                                    .Charges = .Charges + mStats(v, w).Charges
                                    .Techs = .Techs + mStats(v, w).Techs

                                    ' Week and month scores are added here only for players whose
                                    ' PlayerList team ID is above 32.
                                    If PlayerList.Item(mPlayers(v, w).PlayerID).TeamID > 32 Then
                                        PlayerList.Item(mPlayers(v, w).PlayerID).WeekScore += (mStats(v, w).Points * 2) + mStats(v, w).Assists + mStats(v, w).ORebs + mStats(v, w).DRebs + (mStats(v, w).Steals * 2) + (mStats(v, w).Blocks * 2)
                                        PlayerList.Item(mPlayers(v, w).PlayerID).MonthScore += (mStats(v, w).Points * 2) + mStats(v, w).Assists + mStats(v, w).ORebs + mStats(v, w).DRebs + (mStats(v, w).Steals * 2) + (mStats(v, w).Blocks * 2)
                                    End If

                                End With
                            End If
                        Next w
                    Next v
                End If
                'update team wins/losses etc
                If GamePlayType <> 5 Then
                    ' Coach records are split by home ID range: slot 1 for IDs up to 32, slot 2
                    ' for 33 to 64 and slot 3 above 64. Each team's coach is its GetCoachID(1).
                    If HomeID <= 32 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).SetWins(NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).GetWins(1) + 1, 1)
                            NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).SetLosses(NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).GetLosses(1) + 1, 1)
                        Else
                            NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).SetWins(NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).GetWins(1) + 1, 1)
                            NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).SetLosses(NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).GetLosses(1) + 1, 1)
                        End If
                    ElseIf HomeID <= 64 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).SetWins(NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).GetWins(2) + 1, 2)
                            NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).SetLosses(NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).GetLosses(2) + 1, 2)
                        Else
                            NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).SetWins(NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).GetWins(2) + 1, 2)
                            NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).SetLosses(NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).GetLosses(2) + 1, 2)
                        End If

                    Else
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).SetWins(NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).GetWins(3) + 1, 3)
                            NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).SetLosses(NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).GetLosses(3) + 1, 3)
                        Else
                            NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).SetWins(NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).GetWins(3) + 1, 3)
                            NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).SetLosses(NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).GetLosses(3) + 1, 3)
                        End If

                    End If
                    ' CheckForRecords and UpdateTeamStats run before this game's win and loss are
                    ' added to TeamList below.
                    Call CheckForRecords()
                    UpdateTeamStats()
                    ' Overall, home/away and head-to-head counters change together. SetvsTeamW and
                    ' SetvsTeamL store the running count under the opponent's team ID.
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        TeamList.Item(mTeam(0).TeamID).Wins = TeamList.Item(mTeam(0).TeamID).Wins + 1
                        TeamList.Item(mTeam(1).TeamID).Losses = TeamList.Item(mTeam(1).TeamID).Losses + 1
                        TeamList.Item(mTeam(0).TeamID).HomeWins = TeamList.Item(mTeam(0).TeamID).HomeWins + 1
                        TeamList.Item(mTeam(1).TeamID).AwayLosses = TeamList.Item(mTeam(1).TeamID).AwayLosses + 1
                        TeamList.Item(mTeam(0).TeamID).SetvsTeamW(TeamList.Item(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                        TeamList.Item(mTeam(1).TeamID).SetvsTeamL(TeamList.Item(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                    Else
                        TeamList.Item(mTeam(1).TeamID).Wins = TeamList.Item(mTeam(1).TeamID).Wins + 1
                        TeamList.Item(mTeam(0).TeamID).Losses = TeamList.Item(mTeam(0).TeamID).Losses + 1
                        TeamList.Item(mTeam(1).TeamID).AwayWins = TeamList.Item(mTeam(1).TeamID).AwayWins + 1
                        TeamList.Item(mTeam(0).TeamID).HomeLosses = TeamList.Item(mTeam(0).TeamID).HomeLosses + 1
                        TeamList.Item(mTeam(1).TeamID).SetvsTeamW(TeamList.Item(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                        TeamList.Item(mTeam(0).TeamID).SetvsTeamL(TeamList.Item(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                    End If
                    ' WinPct is wins over games times 1000, so a 30-20 record gives 600, the scale
                    ' the attendance bands read. Each team has just had a win or loss added, so
                    ' the denominator is at least 1.
                    TeamList.Item(mTeam(0).TeamID).WinPct = CType(TeamList.Item(mTeam(0).TeamID).Wins, Double) / CType((TeamList.Item(mTeam(0).TeamID).Wins + TeamList.Item(mTeam(0).TeamID).Losses), Double) * 1000
                    TeamList.Item(mTeam(1).TeamID).WinPct = CType(TeamList.Item(mTeam(1).TeamID).Wins, Double) / CType((TeamList.Item(mTeam(1).TeamID).Wins + TeamList.Item(mTeam(1).TeamID).Losses), Double) * 1000
                    'games played stat
                    TeamList.Item(mTeam(0).TeamID).GamesPlayed = TeamList.Item(mTeam(0).TeamID).GamesPlayed + 1
                    TeamList.Item(mTeam(1).TeamID).GamesPlayed = TeamList.Item(mTeam(1).TeamID).GamesPlayed + 1
                    'update division and conference wins (skip is preaseason)
                    If GamePlayType < 5 Then  'only update during regular season
                        ' Inside this path only types 1 and 3 pass the < 5 test. Conference
                        ' records change only when the teams share ConferenceID, and division
                        ' records only when they also share DivisionID.
                        If TeamList.Item(mTeam(0).TeamID).ConferenceID = TeamList.Item(mTeam(1).TeamID).ConferenceID Then
                            If mWorking.ScoreHome > mWorking.ScoreAway Then
                                TeamList.Item(mTeam(0).TeamID).ConfWins = TeamList.Item(mTeam(0).TeamID).ConfWins + 1
                                TeamList.Item(mTeam(1).TeamID).ConfLosses = TeamList.Item(mTeam(1).TeamID).ConfLosses + 1
                            Else
                                TeamList.Item(mTeam(1).TeamID).ConfWins = TeamList.Item(mTeam(1).TeamID).ConfWins + 1
                                TeamList.Item(mTeam(0).TeamID).ConfLosses = TeamList.Item(mTeam(0).TeamID).ConfLosses + 1
                            End If
                            If TeamList.Item(mTeam(0).TeamID).DivisionID = TeamList.Item(mTeam(1).TeamID).DivisionID Then
                                If mWorking.ScoreHome > mWorking.ScoreAway Then
                                    TeamList.Item(mTeam(0).TeamID).DivWins = TeamList.Item(mTeam(0).TeamID).DivWins + 1
                                    TeamList.Item(mTeam(1).TeamID).DivLosses = TeamList.Item(mTeam(1).TeamID).DivLosses + 1
                                Else
                                    TeamList.Item(mTeam(1).TeamID).DivWins = TeamList.Item(mTeam(1).TeamID).DivWins + 1
                                    TeamList.Item(mTeam(0).TeamID).DivLosses = TeamList.Item(mTeam(0).TeamID).DivLosses + 1
                                End If
                            End If
                        End If
                    ElseIf GamePlayType = 7 Or GamePlayType = 10 Then   'division-only playoffs
                        ' Types 7 and 10 update only division records, and 8 and 11 only
                        ' conference records, with no check that the teams share a division or
                        ' conference.
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            TeamList.Item(mTeam(0).TeamID).DivWins = TeamList.Item(mTeam(0).TeamID).DivWins + 1
                            TeamList.Item(mTeam(1).TeamID).DivLosses = TeamList.Item(mTeam(1).TeamID).DivLosses + 1
                        Else
                            TeamList.Item(mTeam(1).TeamID).DivWins = TeamList.Item(mTeam(1).TeamID).DivWins + 1
                            TeamList.Item(mTeam(0).TeamID).DivLosses = TeamList.Item(mTeam(0).TeamID).DivLosses + 1
                        End If
                    ElseIf GamePlayType = 8 Or GamePlayType = 11 Then   'conference-only playoffs
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            TeamList.Item(mTeam(0).TeamID).ConfWins = TeamList.Item(mTeam(0).TeamID).ConfWins + 1
                            TeamList.Item(mTeam(1).TeamID).ConfLosses = TeamList.Item(mTeam(1).TeamID).ConfLosses + 1
                        Else
                            TeamList.Item(mTeam(1).TeamID).ConfWins = TeamList.Item(mTeam(1).TeamID).ConfWins + 1
                            TeamList.Item(mTeam(0).TeamID).ConfLosses = TeamList.Item(mTeam(0).TeamID).ConfLosses + 1
                        End If
                    End If
                Else
                    ' Type 5 keeps its win and loss tally in SummerTeamList, with no coach,
                    ' record-check, percentage or head-to-head updates.
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        SummerTeamList.Item(mTeam(0).TeamID).Wins = SummerTeamList.Item(mTeam(0).TeamID).Wins + 1
                        SummerTeamList.Item(mTeam(1).TeamID).Losses = SummerTeamList.Item(mTeam(1).TeamID).Losses + 1
                    Else
                        SummerTeamList.Item(mTeam(1).TeamID).Wins = SummerTeamList.Item(mTeam(1).TeamID).Wins + 1
                        SummerTeamList.Item(mTeam(0).TeamID).Losses = SummerTeamList.Item(mTeam(0).TeamID).Losses + 1
                    End If
                End If

            ElseIf GamePlayType = 2 Or GamePlayType = 4 Or GamePlayType = 9 Or GamePlayType = 12 Then
                'playoffs
                PlayerList.Item(POTGID).PlayerOfGame += 1
                'store playoff stat
                If (League.GameDate >= 42 * 7 + 5) Then
                    ' Playoff types 2, 4, 9 and 12 credit the player of the game in every case.
                    ' Stats, series results and titles are recorded only from day 299 (42 * 7 + 5)
                    ' on, while days 297 and 298 go to the seeding games further down. The stat
                    ' accumulation mirrors the season path into PlayoffStatsList, without weekly
                    ' or monthly counters.
                    For v = 0 To 1
                        For w = 1 To 12
                            With PlayoffStatsList.Item(mPlayers(v, w).PlayerID)
                                d = 0
                                If mStats(v, w).SecondsPlayed > 0 Then
                                    mStats(v, w).GamesPlayedIn = 1

                                    'update minutes
                                    If mStats(v, w).SecondsPlayed > 60 Then
                                        .Minutes = .Minutes + Int(mStats(v, w).SecondsPlayed / 60)
                                        If mStats(v, w).SecondsPlayed - (Int(mStats(v, w).SecondsPlayed / 60) * 60) >= 30 Then .Minutes = .Minutes + 1
                                    Else
                                        .Minutes = .Minutes + 1
                                    End If
                                End If

                                .G = .G + mStats(v, w).GamesPlayedIn
                                .GS = .GS + mStats(v, w).GamesStarted

                                .FGA = .FGA + mStats(v, w).FGA
                                .FGM = .FGM + mStats(v, w).FGM
                                If .FGA > 0 Then .FGPct = .FGM / .FGA

                                .FTA = .FTA + mStats(v, w).FTA
                                .FTM = .FTM + mStats(v, w).FTM
                                If .FTA > 0 Then .FTPct = .FTM / .FTA

                                .FG3PA = .FG3PA + mStats(v, w).FGA3
                                .FG3PM = .FG3PM + mStats(v, w).FGM3
                                If .FG3PA > 0 Then .FG3PPct = .FG3PM / .FG3PA

                                .Points = .Points + mStats(v, w).Points

                                .Assists = .Assists + mStats(v, w).Assists
                                .ORebs = .ORebs + mStats(v, w).ORebs
                                .DRebs = .DRebs + mStats(v, w).DRebs

                                .Steals = .Steals + mStats(v, w).Steals
                                .Blocks = .Blocks + mStats(v, w).Blocks
                                .Turnovers = .Turnovers + mStats(v, w).Turnovers
                                .Fouls = .Fouls + mStats(v, w).Fouls

                                If .G > 0 Then
                                    .MPG = .Minutes / .G
                                    .PPG = .Points / .G
                                    .APG = .Assists / .G
                                    .ORPG = .ORebs / .G
                                    .dRPG = .DRebs / .G
                                    .RPG = (.ORebs + .DRebs) / .G
                                    .SPG = .Steals / .G
                                    .BPG = .Blocks / .G
                                    .TOPG = .Turnovers / .G
                                End If

                                If mStats(v, w).Fouls = 6 Then .DQ = .DQ + 1
                                If mStats(v, w).Points >= 10 Then d += 1
                                If (mStats(v, w).ORebs + mStats(v, w).DRebs) >= 10 Then d += 1
                                If mStats(v, w).Assists >= 10 Then d += 1
                                If mStats(v, w).Steals >= 10 Then d += 1
                                If mStats(v, w).Blocks >= 10 Then d += 1

                                If d = 2 Then
                                    .DoubleDoubles += 1
                                    PlayerList.Item(mPlayers(v, w).PlayerID).DoubleDoubles += 1
                                    'is this a triple double
                                ElseIf d >= 3 Then
                                    .DoubleDoubles += 1
                                    .TripleDoubles += 1
                                    PlayerList.Item(mPlayers(v, w).PlayerID).DoubleDoubles += 1
                                    PlayerList.Item(mPlayers(v, w).PlayerID).TripleDoubles += 1
                                End If

                                'stats shooting locations
                                For i = 1 To 16
                                    .SetFGLocA(.GetFGLocA(i) + mStats(v, w).FGLocA(i), i)
                                    .SetFGLocM(.GetFGLocM(i) + mStats(v, w).FGLocM(i), i)
                                Next i

                                'other statistics (duped ones)
                                .Touches = .Touches + mStats(v, w).Touches
                                .OnFloor = .OnFloor + mStats(v, w).OnFloor
                                .OffFloor = .OffFloor + mStats(v, w).OffFloor

                                .DrivesFaced = .DrivesFaced + mStats(v, w).DrivesFaced
                                .DrivesStopped = .DrivesStopped + mStats(v, w).DrivesStopped
                                .ShotsFaced = .ShotsFaced + mStats(v, w).ShotsFaced
                                .PointsAllowed = .PointsAllowed + mStats(v, w).PointsAllowed
                                .TOForced = .TOForced + mStats(v, w).TOForced

                                .Charges = .Charges + mStats(v, w).Charges
                                .Techs = .Techs + mStats(v, w).Techs

                            End With
                        Next w
                    Next v

                    'update team playoff stats
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        ' Series results go to PlayoffWins and PlayoffLosses on each team.
                        TeamList.Item(mTeam(0).TeamID).PlayoffWins = TeamList.Item(mTeam(0).TeamID).PlayoffWins + 1
                        TeamList.Item(mTeam(1).TeamID).PlayoffLosses = TeamList.Item(mTeam(1).TeamID).PlayoffLosses + 1
                    Else
                        TeamList.Item(mTeam(1).TeamID).PlayoffWins = TeamList.Item(mTeam(1).TeamID).PlayoffWins + 1
                        TeamList.Item(mTeam(0).TeamID).PlayoffLosses = TeamList.Item(mTeam(0).TeamID).PlayoffLosses + 1
                    End If
                    ' Four wins by either side triggers SavePlayoffRounds with the home and
                    ' visitor IDs. This check uses 4 for every ID range, while the title checks
                    ' further down use 2 or 3 for the higher ranges.
                    If TeamList.Item(mTeam(0).TeamID).PlayoffWins = 4 Or TeamList.Item(mTeam(1).TeamID).PlayoffWins = 4 Then
                        Call SavePlayoffRounds(mTeam(0).TeamID, mTeam(1).TeamID)
                    End If

                    'This is the section that determines what kind of playoffs and what round it is
                    If mTeam(0).TeamID <= 32 Then

                        ' Rounds come from date windows that depend on the home ID range. For IDs
                        ' up to 32: round 1 through day 310, round 2 through 324, round 3 through
                        ' 338, and round 4 after that. For 33 to 64: round 1 through 306, round 2
                        ' through 308, and round 3 after. Above 64: round 1 through 339 and round
                        ' 2 after.
                        If League.GameDate <= 44 * 7 + 2 Then
                            iPlayoffRound = 1
                        ElseIf League.GameDate > 44 * 7 + 2 And League.GameDate <= 46 * 7 + 2 Then
                            iPlayoffRound = 2
                        ElseIf League.GameDate > 46 * 7 + 2 And League.GameDate <= 48 * 7 + 2 Then
                            iPlayoffRound = 3
                        ElseIf League.GameDate > 48 * 7 + 2 Then
                            iPlayoffRound = 4
                        End If

                    ElseIf mTeam(0).TeamID <= 64 Then

                        If League.GameDate <= 43 * 7 + 5 Then
                            iPlayoffRound = 1
                        ElseIf League.GameDate <= 44 * 7 Then
                            iPlayoffRound = 2
                        ElseIf League.GameDate > 44 * 7 Then
                            iPlayoffRound = 3
                        End If
                    Else
                        If League.GameDate <= 48 * 7 + 3 Then
                            iPlayoffRound = 1
                        ElseIf League.GameDate > 48 * 7 + 3 Then
                            iPlayoffRound = 2
                        End If
                    End If

                    ' New code for offseason DHP, trying to implement it more fairly thronghout the codebase
                    ' to make use of the PlayoffSeed variable without changing too many things
                    iHomeID = mTeam(0).TeamID
                    ' otherTeam is the visitor. Both sides are checked because either may be the
                    ' one that reached the clinching win total.
                    Dim otherTeam = mTeam(1).TeamID

                    ' For home IDs up to League.NumTeams the deciding round comes from the playoff
                    ' format string: round 2 for "7-7", 3 for "7-7-7" and 4 for "7-7-7-7". Any
                    ' other string awards no title here.
                    If iHomeID <= League.NumTeams Then
                        If League.GetPlayoffType() = "7-7" Then
                            'only second round is important
                            If iPlayoffRound = 2 Then
                                ' The side with 4 playoff wins in the deciding round is champion.
                                ' Its title count rises, its fan percentage doubles with a cap of
                                ' 100 (45 becomes 90, while 60 would reach 120 and is held at
                                ' 100), its coach gains a title in slot 1, 2 or 3 by ID range, and
                                ' every current player and the GM are credited.
                                If TeamList.Item(iHomeID).PlayoffWins = 4 Then
                                    'is champion
                                    TeamList.Item(iHomeID).TeamChampionships = TeamList.Item(iHomeID).TeamChampionships + 1
                                    TeamList.Item(iHomeID).TeamFansPct = TeamList.Item(iHomeID).TeamFansPct * 2
                                    If TeamList.Item(iHomeID).TeamFansPct > 100 Then TeamList.Item(iHomeID).TeamFansPct = 100
                                    If iHomeID <= 32 Then
                                        NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).GetTitles(1) + 1, 1)
                                    ElseIf iHomeID <= 64 Then
                                        NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).GetTitles(2) + 1, 2)
                                    Else
                                        NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).GetTitles(3) + 1, 3)
                                    End If

                                    'and champion's players too
                                    For i = 1 To TeamList.Item(iHomeID).NumPlayers
                                        ' GetCurrentPlayers is read from 1 to NumPlayers, so
                                        ' everyone on the roster at the moment the series ends
                                        ' gets TitlesWon.
                                        PlayerList.Item(TeamList.Item(iHomeID).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(iHomeID).GetCurrentPlayers(i)).TitlesWon + 1
                                    Next i
                                    ' UpdateDB is then called with the champion as the first
                                    ' argument and the opponent as the second.
                                    NonPlayerList.Item(TeamList.Item(iHomeID).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(iHomeID).GMID).GMTitles + 1

                                    'oops, do the same for the runner-up and re-init next round seeds
                                    UpdateDB(iHomeID, otherTeam)

                                ElseIf TeamList.Item(otherTeam).PlayoffWins = 4 Then
                                    ' The same steps apply when the visitor holds 4 wins. The
                                    ' UpdateDB arguments are swapped so the champion is still
                                    ' passed first.
                                    TeamList.Item(otherTeam).TeamChampionships = TeamList.Item(otherTeam).TeamChampionships + 1
                                    TeamList.Item(otherTeam).TeamFansPct = TeamList.Item(otherTeam).TeamFansPct * 2
                                    If TeamList.Item(otherTeam).TeamFansPct > 100 Then TeamList.Item(otherTeam).TeamFansPct = 100
                                    If otherTeam <= 32 Then
                                        NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).GetTitles(1) + 1, 1)
                                    ElseIf otherTeam <= 64 Then
                                        NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).GetTitles(2) + 1, 2)
                                    Else
                                        NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).GetTitles(3) + 1, 3)
                                    End If
                                    Dim numotherTeamPlayers = TeamList.Item(otherTeam).NumPlayers
                                    For i = 1 To numotherTeamPlayers
                                        PlayerList.Item(TeamList.Item(otherTeam).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(otherTeam).GetCurrentPlayers(i)).TitlesWon + 1
                                    Next i
                                    NonPlayerList.Item(TeamList.Item(otherTeam).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(otherTeam).GMID).GMTitles + 1

                                    UpdateDB(otherTeam, iHomeID) 'swap so if 16 wins it's the loser that is updated like 'division winner'
                                End If
                            End If
                        ElseIf League.GetPlayoffType() = "7-7-7" Then
                            'only third round is important
                            If iPlayoffRound = 3 Then
                                ' Same championship steps as the "7-7" branch, applied when the
                                ' deciding series is in round 3.
                                If TeamList.Item(iHomeID).PlayoffWins = 4 Then
                                    'is champion
                                    TeamList.Item(iHomeID).TeamChampionships = TeamList.Item(iHomeID).TeamChampionships + 1
                                    TeamList.Item(iHomeID).TeamFansPct = TeamList.Item(iHomeID).TeamFansPct * 2
                                    If TeamList.Item(iHomeID).TeamFansPct > 100 Then TeamList.Item(iHomeID).TeamFansPct = 100
                                    If iHomeID <= 32 Then
                                        NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).GetTitles(1) + 1, 1)
                                    ElseIf iHomeID <= 64 Then
                                        NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).GetTitles(2) + 1, 2)
                                    Else
                                        NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).GetTitles(3) + 1, 3)
                                    End If

                                    Dim numPlayersOnChampTeam = TeamList.Item(iHomeID).NumPlayers
                                    For i = 1 To numPlayersOnChampTeam
                                        PlayerList.Item(TeamList.Item(iHomeID).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(iHomeID).GetCurrentPlayers(i)).TitlesWon + 1
                                    Next i
                                    NonPlayerList.Item(TeamList.Item(iHomeID).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(iHomeID).GMID).GMTitles + 1

                                    UpdateDB(iHomeID, otherTeam)

                                ElseIf TeamList.Item(otherTeam).PlayoffWins = 4 Then
                                    ' Visitor-as-champion case for the three-round format, again
                                    ' passing the champion first to UpdateDB.
                                    TeamList.Item(otherTeam).TeamChampionships = TeamList.Item(otherTeam).TeamChampionships + 1
                                    TeamList.Item(otherTeam).TeamFansPct = TeamList.Item(otherTeam).TeamFansPct * 2
                                    If TeamList.Item(otherTeam).TeamFansPct > 100 Then TeamList.Item(otherTeam).TeamFansPct = 100
                                    If otherTeam <= 32 Then
                                        NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).GetTitles(1) + 1, 1)
                                    ElseIf otherTeam <= 64 Then
                                        NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).GetTitles(2) + 1, 2)
                                    Else
                                        NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).GetTitles(3) + 1, 3)
                                    End If
                                    Dim numPlayersOnSecondTeam = TeamList.Item(otherTeam).NumPlayers
                                    For i = 1 To numPlayersOnSecondTeam
                                        PlayerList.Item(TeamList.Item(otherTeam).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(otherTeam).GetCurrentPlayers(i)).TitlesWon + 1
                                    Next i
                                    NonPlayerList.Item(TeamList.Item(otherTeam).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(otherTeam).GMID).GMTitles + 1

                                    UpdateDB(otherTeam, iHomeID)

                                End If
                            End If
                        ElseIf League.GetPlayoffType() = "7-7-7-7" Then
                            'fourth roudn only
                            If iPlayoffRound = 4 Then
                                ' Same championship steps, applied when the deciding series is in
                                ' round 4 of the four-round format.
                                If TeamList.Item(iHomeID).PlayoffWins = 4 Then
                                    'is champion
                                    TeamList.Item(iHomeID).TeamChampionships = TeamList.Item(iHomeID).TeamChampionships + 1
                                    TeamList.Item(iHomeID).TeamFansPct = TeamList.Item(iHomeID).TeamFansPct * 2
                                    If TeamList.Item(iHomeID).TeamFansPct > 100 Then TeamList.Item(iHomeID).TeamFansPct = 100
                                    If iHomeID <= 32 Then
                                        NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).GetTitles(1) + 1, 1)
                                    ElseIf iHomeID <= 64 Then
                                        NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).GetTitles(2) + 1, 2)
                                    Else
                                        NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).GetTitles(3) + 1, 3)
                                    End If

                                    Dim numPlayersOnChampTeam = TeamList.Item(iHomeID).NumPlayers
                                    For i = 1 To numPlayersOnChampTeam
                                        PlayerList.Item(TeamList.Item(iHomeID).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(iHomeID).GetCurrentPlayers(i)).TitlesWon + 1
                                    Next i
                                    NonPlayerList.Item(TeamList.Item(iHomeID).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(iHomeID).GMID).GMTitles + 1

                                    UpdateDB(iHomeID, otherTeam)

                                ElseIf TeamList.Item(otherTeam).PlayoffWins = 4 Then
                                    ' Visitor-as-champion case for the four-round format, with the
                                    ' champion passed first.
                                    TeamList.Item(otherTeam).TeamChampionships = TeamList.Item(otherTeam).TeamChampionships + 1
                                    TeamList.Item(otherTeam).TeamFansPct = TeamList.Item(otherTeam).TeamFansPct * 2
                                    If TeamList.Item(otherTeam).TeamFansPct > 100 Then TeamList.Item(otherTeam).TeamFansPct = 100
                                    If otherTeam <= 32 Then
                                        NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).GetTitles(1) + 1, 1)
                                    ElseIf otherTeam <= 64 Then
                                        NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).GetTitles(2) + 1, 2)
                                    Else
                                        NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).GetTitles(3) + 1, 3)
                                    End If

                                    Dim numPlayersOnSecondTeam = TeamList.Item(otherTeam).NumPlayers
                                    For i = 1 To numPlayersOnSecondTeam
                                        PlayerList.Item(TeamList.Item(otherTeam).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(otherTeam).GetCurrentPlayers(i)).TitlesWon + 1
                                    Next i
                                    NonPlayerList.Item(TeamList.Item(otherTeam).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(otherTeam).GMID).GMTitles + 1

                                    UpdateDB(otherTeam, iHomeID)

                                End If
                            End If
                        End If

                    ElseIf iHomeID <= 64 Then
                        ' Home IDs above NumTeams and up to 64 decide the title in round 3 with 2
                        ' wins. No fan change is made, and the coach title goes to slot 2.
                        If iPlayoffRound = 3 Then
                            If TeamList.Item(iHomeID).PlayoffWins = 2 Then
                                'is champion
                                TeamList.Item(iHomeID).TeamChampionships = TeamList.Item(iHomeID).TeamChampionships + 1
                                NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).GetTitles(2) + 1, 2)

                                'and champion's players too
                                'OOPS, no fans for UCL yet
                                For i = 1 To TeamList.Item(iHomeID).NumPlayers
                                    PlayerList.Item(TeamList.Item(iHomeID).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(iHomeID).GetCurrentPlayers(i)).TitlesWon + 1
                                Next i
                                NonPlayerList.Item(TeamList.Item(iHomeID).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(iHomeID).GMID).GMTitles + 1

                                'oops, do the same for the runner-up and re-init next round seeds
                                UpdateDB(iHomeID, otherTeam)

                            ElseIf TeamList.Item(otherTeam).PlayoffWins = 2 Then
                                ' Visitor-as-champion case for this range: 2 wins in round 3,
                                ' coach slot 2, and UpdateDB with the visitor first.
                                TeamList.Item(otherTeam).TeamChampionships = TeamList.Item(otherTeam).TeamChampionships + 1
                                NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).GetTitles(2) + 1, 2)
                                For i = 1 To TeamList.Item(otherTeam).NumPlayers
                                    PlayerList.Item(TeamList.Item(otherTeam).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(otherTeam).GetCurrentPlayers(i)).TitlesWon + 1
                                Next i
                                NonPlayerList.Item(TeamList.Item(otherTeam).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(otherTeam).GMID).GMTitles + 1

                                UpdateDB(otherTeam, iHomeID) 'swap so correct team gets updated as 'division winners' which actually happen to be team1
                            End If
                        End If
                    Else
                        ' For IDs above 64, round 2 decides the title and three wins clinch it.
                        ' The coach title goes to slot 3.
                        If iPlayoffRound = 2 Then
                            ' Championship steps for this range leave TeamFansPct unchanged.
                            If TeamList.Item(iHomeID).PlayoffWins = 3 Then
                                'is champion
                                TeamList.Item(iHomeID).TeamChampionships = TeamList.Item(iHomeID).TeamChampionships + 1
                                NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(iHomeID).GetCoachID(1)).GetTitles(3) + 1, 3)

                                'and champion's players too
                                'OOPS, no fans for CIBA yet
                                For i = 1 To TeamList.Item(iHomeID).NumPlayers
                                    PlayerList.Item(TeamList.Item(iHomeID).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(iHomeID).GetCurrentPlayers(i)).TitlesWon + 1
                                Next i
                                NonPlayerList.Item(TeamList.Item(iHomeID).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(iHomeID).GMID).GMTitles + 1

                                ' oops, do the same for the runner-up and re-init next round seeds
                                UpdateDB(iHomeID, otherTeam)

                            ElseIf TeamList.Item(otherTeam).PlayoffWins = 3 Then
                                ' Visitor-as-champion case for IDs above 64: 3 wins in round 2,
                                ' coach slot 3, and UpdateDB with the visitor first.
                                TeamList.Item(otherTeam).TeamChampionships = TeamList.Item(otherTeam).TeamChampionships + 1
                                NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(otherTeam).GetCoachID(1)).GetTitles(3) + 1, 3)
                                For i = 1 To TeamList.Item(otherTeam).NumPlayers
                                    PlayerList.Item(TeamList.Item(otherTeam).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(otherTeam).GetCurrentPlayers(i)).TitlesWon + 1
                                Next i
                                NonPlayerList.Item(TeamList.Item(otherTeam).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(otherTeam).GMID).GMTitles + 1

                                UpdateDB(otherTeam, iHomeID) 'swap so correct team gets updated as 'division winners' which actually happen to be team1
                            End If
                        End If
                    End If
                ElseIf League.GameDate = 42 * 7 + 3 Then  'Playoff seeding
                    ' Day 297 (42 * 7 + 3) settles seeding games. With the home team at
                    ' PlayoffSeed 70, the winner of either side becomes seed 7. With the home team
                    ' at 90, the loser of either side is set to 0. Any other home seed changes
                    ' nothing.
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        If TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 70 Then
                            TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 7
                        ElseIf TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 90 Then
                            TeamList.Item(mTeam(1).TeamID).PlayoffSeed = 0
                        End If
                    Else
                        If TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 70 Then
                            TeamList.Item(mTeam(1).TeamID).PlayoffSeed = 7
                        ElseIf TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 90 Then
                            TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 0
                        End If
                    End If
                ElseIf League.GameDate = 42 * 7 + 4 Then
                    ' On day 298 the winner gets seed 8 and the loser 0, whatever their current
                    ' seeds.
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 8
                        TeamList.Item(mTeam(1).TeamID).PlayoffSeed = 0
                    Else
                        TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 0
                        TeamList.Item(mTeam(1).TeamID).PlayoffSeed = 8
                    End If
                End If
            End If

            ' The flag is set only after every update above, so the guard blocks a repeat of all
            ' of them for types 1 to 99.
            mWorking.EndGameCalled = True

            ' And binds tighter than Or, so this reads as type 1 to 4 or type 7 to 12. Types 5, 6
            ' and 13 to 99 get no game story.
            If GamePlayType > 0 And GamePlayType <= 4 Or (GamePlayType >= 7 And GamePlayType <= 12) Then
                'make game story
                MakeGameStory((League.GameDate), GamePlayedID)
            End If
        End If

    End Sub

End Class
