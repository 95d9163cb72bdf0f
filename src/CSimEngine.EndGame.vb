Imports ElectricUI.Au.DataAccess
Imports ElectricUI.Au.DataAccess.DB
Imports ElectricUI.Au

Partial Public Class CSimEngine
    ''' <summary>
    ''' Settles a game that has just finished. Any GameType outside 1 to 99 only copies the two
    ''' scores to the globals and returns. Otherwise it writes the optional HTML log, copies the
    ''' final on-court lines back into mPlayers and mStats, and picks the player of the game. It
    ''' then posts career totals, single-game highs, top-player lines, the day's schedule entry,
    ''' box-score rows and injuries. After that, GameType decides whether season or D-League stats,
    ''' coach and team records, or playoff stats, series, titles and play-in seeds are updated. Most
    ''' passes read mPlayers and mStats by side (0 home, 1 visitor) and roster slot 1 to 12.
    ''' </summary>
    Private Sub EndGame()
        Dim i As Integer
        Dim x As Integer
        ' idx and idy mostly mean side (0 home, 1 visitor) and roster slot (1 to 12). The
        ' attendance scan reuses idx as a schedule entry number. The title code near the end
        ' reuses both as the home and visitor team IDs, so their meaning depends on the block they
        ' appear in.
        Dim idx, idy As Integer
        Dim highpts As Integer
        Dim temppts As Integer
        Dim tempID As Integer
        Dim vHighPtsPlayer As Integer
        Dim vHighRebsPlayer As Integer
        Dim vHighAstsPlayer As Integer
        Dim hHighPtsPlayer As Integer
        Dim hHighRebsPlayer As Integer
        Dim hHighAstsPlayer As Integer
        Dim WeeksToTrade As Integer

        Dim g_SalaryAverage As Double

        ' selTm and selP hold the side and slot of the player of the game. curPts is the weighted
        ' score of the slot being tested, and maxPts is the best score so far. All four start at
        ' 0, which matters when no stat line scores above 0.
        Dim selP As Integer
        Dim selTm As Integer
        Dim curPts As Integer
        Dim maxPts As Integer

        ' dtsFound is the playoff round number. It is derived from the league date using bands
        ' that depend on the home team's tier, and the title checks compare it with the final
        ' round of each tier.
        Dim dtsFound As Integer

        Dim parameterList As New List(Of insertParameterSQLite)

        g_SalaryAverage = League.SalaryCap / SalaryFactor
        Dim PrintText As String

        Dim tempFilename As String
        ' tmpinterp walks the 20 period slots of the box score. tmpprev holds a season total from
        ' before this game's numbers are added, so each season milestone fires only in the game
        ' that crosses it.
        Dim tmpinterp As Integer
        Dim tmpprev As Integer

        Dim tmpGameStat As New clsGameStat

        ' msgTitle and msgDiv carry the heading and body of each milestone toast and are
        ' overwritten for every toast.
        Dim msgTitle As String
        Dim msgDiv As String

        ' The whole body runs at most once per game. Every counter below is incremented, not set,
        ' so running it twice would double the stats, records and game-log rows.
        If (mWorking.EndGameCalled = False) Then

            ' GameType 0 or 100 and above only copies the scores and exits. EndGameCalled is never
            ' set on that path, so repeat calls repeat it.
            If (GameType > 0 And GameType < 100) Then
                ' UpdateLineupStats runs before the copy from mInGame further down, and only on
                ' the 1 to 99 path; the early-exit path skips it along with everything else.
                UpdateLineupStats()

                ' The log is optional. Its file name joins ConvertLogDate's output, the visitor
                ' abbreviation and the home abbreviation with underscores, in that order, and ends
                ' in .html. The same two teams on the same date therefore always map to one name.
                If (League.MakeGameLogs = True) Then
                    'Start of output to file
                    tempFilename = ConvertLogDate(League.GameDate) & "_" & mTeam(1).TeamAbbrev & "_" & mTeam(0).TeamAbbrev & ".html"
                    ' The gamelogs folder sits under this save's folder and is created on first
                    ' use.
                    If IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\gamelogs") = False Then
                        ' Exists, CreateDirectory and FileOpen each build the same save-folder
                        ' path from the application directory and GetSaveName(0). A change to the
                        ' folder layout has to be made in all three places, or the log will be
                        ' written somewhere the check did not prepare.
                        IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\gamelogs")
                    End If
                    ' Output mode creates or truncates the file, so a second game between the same
                    ' teams on the same date overwrites the first log. File number 5 must not be
                    ' open elsewhere when this runs.
                    FileOpen(5, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\gamelogs\" & tempFilename, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)

                    ' The page is a bare html and body wrapper around the accumulated play-by-play
                    ' string, written with one PrintLine per tag.
                    PrintLine(5, "<html>")
                    PrintLine(5, "<body>")
                    ' The play-by-play text is written between the body tags as it is, with no
                    ' escaping.
                    PrintLine(5, sGamePBP)
                    PrintLine(5, "</body>")
                    PrintLine(5, "</html>")

                    ' Closing releases file number 5, which the next game's log opens again under
                    ' the same number.
                    FileClose(5)
                End If
                ' The global scores are set on both paths, including the early exit below.
                g_AwayScore = mWorking.ScoreAway
                g_HomeScore = mWorking.ScoreHome

                PSDoevents()

            Else
                g_AwayScore = mWorking.ScoreAway
                g_HomeScore = mWorking.ScoreHome
                g_iProgress = 1
                Exit Sub
            End If

            ' The ball is marked dead before the final stats are copied.
            mWorking.IsDeadball = True

            'this duplicates sub UpdateLineupStats?
            For idx = 0 To 1
                ' Each roster slot is matched by PlayerID against the five on-court slots. A match
                ' replaces both the roster copy and its stat line with the on-court versions, so
                ' the five players on the floor at the end carry their final numbers into every
                ' pass below. Bench players keep the stat line already held in mStats.
                For idy = 1 To 12
                    For x = 1 To 5
                        If (mPlayers(idx, idy).PlayerID = mInGame(idx, x).PlayerID) Then
                            ' Player and stat line are copied together so that mPlayers(side,
                            ' slot) and mStats(side, slot) keep describing the same person. Later
                            ' passes read the PlayerID from one array and the numbers from the
                            ' other.
                            mPlayers(idx, idy) = mInGame(idx, x)
                            mStats(idx, idy) = mInGameStats(idx, x)
                        End If
                    Next x
                Next idy
            Next idx


            ' Player of the game score is 2*points + offensive rebounds + defensive rebounds +
            ' assists + 2*steals + 2*blocks. For example, 20 pts, 8 reb, 5 ast, 2 stl and 1 blk
            ' give 40 + 8 + 5 + 4 + 2 = 59. The winning side is scanned first, so on equal scores
            ' the earlier slot on the winning team keeps the award.
            maxPts = 0
            'need someone to win POG on the losing team
            If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                ' A strict home win scans side 0 first with a plain comparison. The home team's
                ' best weighted score therefore becomes maxPts before any visitor is tried against
                ' the doubled bar.
                For idx = 0 To 0
                    For idy = 1 To 12
                        curPts = 0
                        curPts = mStats(idx, idy).Points * 2
                        curPts = curPts + mStats(idx, idy).ORebs
                        curPts = curPts + mStats(idx, idy).DRebs
                        curPts = curPts + mStats(idx, idy).Assists
                        curPts = curPts + (mStats(idx, idy).Steals * 2)
                        curPts = curPts + (mStats(idx, idy).Blocks * 2)

                        ' Because maxPts starts at 0 and the test is strict, a slot whose weighted
                        ' score is 0 is never picked. A later slot with the same score does not
                        ' replace an earlier one.
                        If (curPts > maxPts) Then
                            selTm = idx
                            selP = idy
                            maxPts = curPts
                        End If
                    Next idy
                Next idx
                For idx = 1 To 1
                    For idy = 1 To 12
                        curPts = 0
                        curPts = mStats(idx, idy).Points * 2
                        curPts = curPts + mStats(idx, idy).ORebs
                        curPts = curPts + mStats(idx, idy).DRebs
                        curPts = curPts + mStats(idx, idy).Assists
                        curPts = curPts + (mStats(idx, idy).Steals * 2)
                        curPts = curPts + (mStats(idx, idy).Blocks * 2)

                        ' A losing player takes the award only with a score above twice the
                        ' current best. If the winner's best is 59, a loser needs more than 118.
                        ' Once a loser is taken, maxPts holds that score, so later losers must
                        ' beat twice it.
                        If (curPts > maxPts * 2) Then
                            selTm = idx
                            selP = idy
                            maxPts = curPts
                        End If
                    Next idy
                Next idx
            Else
                ' The Else branch covers a visitor win and also level scores, so on a tie the
                ' visitors are treated as the winning side. Side 1 is scanned first, and the home
                ' side must beat twice its best.
                For idx = 1 To 1
                    For idy = 1 To 12
                        curPts = 0
                        curPts = mStats(idx, idy).Points * 2
                        curPts = curPts + mStats(idx, idy).ORebs
                        curPts = curPts + mStats(idx, idy).DRebs
                        curPts = curPts + mStats(idx, idy).Assists
                        curPts = curPts + (mStats(idx, idy).Steals * 2)
                        curPts = curPts + (mStats(idx, idy).Blocks * 2)

                        If (curPts > maxPts) Then
                            selTm = idx
                            selP = idy
                            maxPts = curPts
                        End If
                    Next idy
                Next idx
                For idx = 0 To 0
                    For idy = 1 To 12
                        curPts = 0
                        curPts = mStats(idx, idy).Points * 2
                        curPts = curPts + mStats(idx, idy).ORebs
                        curPts = curPts + mStats(idx, idy).DRebs
                        curPts = curPts + mStats(idx, idy).Assists
                        curPts = curPts + (mStats(idx, idy).Steals * 2)
                        curPts = curPts + (mStats(idx, idy).Blocks * 2)

                        ' This is the same doubled bar as in the home-win branch, applied to side
                        ' 0. With a visitor best of 40, a home player needs 81 or more to take the
                        ' award.
                        If (curPts > maxPts * 2) Then
                            selTm = idx
                            selP = idy
                            maxPts = curPts
                        End If
                    Next idy
                Next idx
            End If

            ' If every stat line scores 0, selTm and selP are never assigned and stay 0, so tempID
            ' comes from slot (0, 0). The same tempID feeds the award insert, POTG and
            ' PlayerOfGame below.
            tempID = mPlayers(selTm, selP).PlayerID


            'there aren't enough ballers to turn these competitions into a regular thing...
            If (GameType = 6) Then
                ' Only GameType 6 writes an award row. A new list replaces the one made at the
                ' top, so the insert receives exactly the parameters added below and nothing left
                ' over from earlier use.
                parameterList = New List(Of insertParameterSQLite)
                ' All values go in as bound parameters, not concatenated into the SQL text, so
                ' quotes in names need no escaping.
                parameterList.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(tempID).GetUniqueID})
                ' The row's PlayerID is the player's GetUniqueID, not tempID itself. PlayerName
                ' joins the first and last names with one space.
                parameterList.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(tempID).GetFirstName & " " & PlayerList.Item(tempID).GetLastName})
                parameterList.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                ' The award name follows the home team ID: 33 or 34 gives the All-Star name, and
                ' 35 or 36 gives the Rookie/Sophmore name. For any other home team ID no
                ' @AwardName entry is added, so the list holds four parameters instead of five.
                If (mTeam(0).TeamID = 33 Or mTeam(0).TeamID = 34) Then
                    parameterList.Add(New insertParameterSQLite With {.name = "@AwardName", .value = "All-Star Game MVP"})
                ElseIf (mTeam(0).TeamID = 35 Or mTeam(0).TeamID = 36) Then
                    parameterList.Add(New insertParameterSQLite With {.name = "@AwardName", .value = "Rookie/Sophmore Game MVP"})
                End If
                ' TeamID is read from the player's own PlayerList entry, not from mTeam, so it
                ' records the player's team rather than either side in this game.
                parameterList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = PlayerList.Item(tempID).TeamID})
                ' The column list and the VALUES list name the same five parameters in the same
                ' order; values are matched to them by name.
                PrintText = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
                g_gameDB.preparedInsert(PrintText, parameterList, Nothing)
            End If

            'Save box score data
            If (mWorking.Quarter <= 4) Then
                ' Only the slot for the period in which the game ended receives the final totals
                ' here. Quarters 1 to 4 map to Quarter * 4, so quarter 4 writes slot 16. Quarters
                ' 5 to 7 map to Quarter + 12, so quarter 6 writes slot 18, and any later quarter
                ' shares slot 20. The schedule copy below reads slots 4, 8, 12, 16 and 17 to 20
                ' from these same arrays.
                mWorking.HomeScore(mWorking.Quarter * 4) = mWorking.ScoreHome
                mWorking.VisitorScore(mWorking.Quarter * 4) = mWorking.ScoreAway
            ElseIf (mWorking.Quarter <= 7) Then
                mWorking.HomeScore((mWorking.Quarter - 4) + 16) = mWorking.ScoreHome
                mWorking.VisitorScore((mWorking.Quarter - 4) + 16) = mWorking.ScoreAway
            Else
                mWorking.HomeScore(20) = mWorking.ScoreHome
                mWorking.VisitorScore(20) = mWorking.ScoreAway
            End If

            ' Any GameType outside 1 to 99 has already returned, so this block runs for every type
            ' from 1 to 99. It handles career totals, highs, top lines, the schedule entry,
            ' box-score rows and injuries before the type-specific records further down.
            If GameType > 0 Then
                'updates career stats
                If (GameType = 1 Or GameType = 3) And HomeID <= 32 And VisitorID <= 32 Then
                    ' Career totals grow only for types 1 and 3, and only when both HomeID and
                    ' VisitorID are 32 or below. They are added here, before the season milestone
                    ' section, which is why the career checks there subtract this game's numbers
                    ' to get the previous total.
                    For idx = 0 To 1
                        For idy = 1 To 12
                            PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerPoints = PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerPoints + mStats(idx, idy).Points
                            PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerAssists = PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerAssists + mStats(idx, idy).Assists
                            ' Career rebounds receive the offensive plus defensive sum as one
                            ' figure; no separate career offensive or defensive totals are kept
                            ' here.
                            PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerRebounds = PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerRebounds + mStats(idx, idy).ORebs + mStats(idx, idy).DRebs
                            PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerSteals = PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerSteals + mStats(idx, idy).Steals
                            PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerBlocks = PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerBlocks + mStats(idx, idy).Blocks
                        Next idy
                    Next idx
                End If

                'updates highs in a given game
                If (GameType < 5 Or GameType >= 7) Then
                    ' Single-game highs are checked for every type except 5 and 6. Each category
                    ' is compared on its own, so one game can set a points high without touching
                    ' the others. The strict > keeps an existing high on a tie.
                    For idx = 0 To 1
                        For idy = 1 To 12
                            If mStats(idx, idy).Points > PlayerList.Item(mPlayers(idx, idy).PlayerID).HighPoints Then
                                PlayerList.Item(mPlayers(idx, idy).PlayerID).HighPoints = mStats(idx, idy).Points
                            End If
                            ' Rebound highs compare the combined count, so 4 offensive and 9
                            ' defensive rebounds are tested as 13.
                            If (mStats(idx, idy).ORebs + mStats(idx, idy).DRebs) > PlayerList.Item(mPlayers(idx, idy).PlayerID).HighRebounds Then
                                PlayerList.Item(mPlayers(idx, idy).PlayerID).HighRebounds = (mStats(idx, idy).ORebs + mStats(idx, idy).DRebs)
                            End If
                            If mStats(idx, idy).Assists > PlayerList.Item(mPlayers(idx, idy).PlayerID).HighAssists Then
                                PlayerList.Item(mPlayers(idx, idy).PlayerID).HighAssists = mStats(idx, idy).Assists
                            End If
                            If mStats(idx, idy).Steals > PlayerList.Item(mPlayers(idx, idy).PlayerID).HighSteals Then
                                PlayerList.Item(mPlayers(idx, idy).PlayerID).HighSteals = mStats(idx, idy).Steals
                            End If
                            If mStats(idx, idy).Blocks > PlayerList.Item(mPlayers(idx, idy).PlayerID).HighBlocks Then
                                PlayerList.Item(mPlayers(idx, idy).PlayerID).HighBlocks = mStats(idx, idy).Blocks
                            End If
                        Next idy
                    Next idx
                End If



                'Special code designed to select the home player with the best stat line with which to end the game
                highpts = 0
                ' In this block the six h and v variables hold first, second and third place by
                ' one composite score, not separate points, rebounds and assists leaders. The
                ' schedule block below resets them and reuses them for the category leaders.
                hHighPtsPlayer = 0
                hHighRebsPlayer = 0
                hHighAstsPlayer = 0
                vHighPtsPlayer = 0
                vHighRebsPlayer = 0
                vHighAstsPlayer = 0
                For idy = 1 To 12
                    ' The composite is points + assists + both rebounds + 3 * blocks + 3 * steals,
                    ' which weights defense more heavily than the player-of-the-game score. For
                    ' example, 20 pts, 5 ast, 8 reb, 1 blk and 2 stl give 20 + 5 + 8 + 3 + 6 = 42.
                    temppts = mStats(0, idy).Points + mStats(0, idy).Assists + mStats(0, idy).DRebs + mStats(0, idy).ORebs + (mStats(0, idy).Blocks * 3) + (mStats(0, idy).Steals * 3)
                    ' The test is strict, so a later slot with the same composite does not
                    ' displace the earlier one.
                    If temppts > highpts Then
                        highpts = temppts
                        hHighPtsPlayer = idy
                    End If
                Next idy
                ' The second pass skips the first pick and the third pass skips both, so the three
                ' slots are distinct. A team with fewer than two or three players scoring above 0
                ' leaves that index at 0.
                highpts = 0
                For idy = 1 To 12
                    temppts = mStats(0, idy).Points + mStats(0, idy).Assists + mStats(0, idy).DRebs + mStats(0, idy).ORebs + (mStats(0, idy).Blocks * 3) + (mStats(0, idy).Steals * 3)
                    If temppts > highpts Then
                        ' The exclusion sits inside the score test, so the first pick's composite
                        ' can never raise highpts here. Second place goes to the best of the
                        ' remaining slots.
                        If (idy <> hHighPtsPlayer) Then
                            highpts = temppts
                            hHighRebsPlayer = idy
                        End If
                    End If
                Next idy
                highpts = 0
                For idy = 1 To 12
                    temppts = mStats(0, idy).Points + mStats(0, idy).Assists + mStats(0, idy).DRebs + mStats(0, idy).ORebs + (mStats(0, idy).Blocks * 3) + (mStats(0, idy).Steals * 3)
                    If temppts > highpts Then
                        If (idy <> hHighPtsPlayer) And (idy <> hHighRebsPlayer) Then
                            highpts = temppts
                            hHighAstsPlayer = idy
                        End If
                    End If
                Next idy

                'VISITOR CODE
                highpts = 0
                ' Side 1 is ranked with the same composite and the same three exclusion passes.
                For idy = 1 To 12
                    temppts = mStats(1, idy).Points + mStats(1, idy).Assists + mStats(1, idy).DRebs + mStats(1, idy).ORebs + (mStats(1, idy).Blocks * 3) + (mStats(1, idy).Steals * 3)
                    If temppts > highpts Then
                        highpts = temppts
                        vHighPtsPlayer = idy
                    End If
                Next idy
                highpts = 0
                For idy = 1 To 12
                    temppts = mStats(1, idy).Points + mStats(1, idy).Assists + mStats(1, idy).DRebs + mStats(1, idy).ORebs + (mStats(1, idy).Blocks * 3) + (mStats(1, idy).Steals * 3)
                    If temppts > highpts Then
                        If (idy <> vHighPtsPlayer) Then
                            highpts = temppts
                            vHighRebsPlayer = idy
                        End If
                    End If
                Next idy
                highpts = 0
                For idy = 1 To 12
                    temppts = mStats(1, idy).Points + mStats(1, idy).Assists + mStats(1, idy).DRebs + mStats(1, idy).ORebs + (mStats(1, idy).Blocks * 3) + (mStats(1, idy).Steals * 3)
                    If temppts > highpts Then
                        If (idy <> vHighPtsPlayer) And (idy <> vHighRebsPlayer) Then
                            highpts = temppts
                            vHighAstsPlayer = idy
                        End If
                    End If
                Next idy

                'Stores Top Players
                g_TopPlayers(1) = mPlayers(1, vHighPtsPlayer).PlayerID
                ' Visitors fill g_TopPlayers and g_TopLines 1 to 3, and the home side fills 4 to
                ' 6, each line at the same index as its player. Each line starts with points, then
                ' adds assists and total rebounds only above 4, and blocks and steals only above
                ' 1, in that order. For example, 24 pts, 6 ast, 3 reb, 2 blk and 1 stl give "24
                ' Pts, 6 Ast, 2 Blk". A pick left at 0 reads roster slot 0 of that side.
                g_TopLines(1) = CStr(mStats(1, vHighPtsPlayer).Points) & " Pts"
                If mStats(1, vHighPtsPlayer).Assists > 4 Then
                    g_TopLines(1) = g_TopLines(1) & ", " & CStr(mStats(1, vHighPtsPlayer).Assists) & " Ast"
                End If
                If (mStats(1, vHighPtsPlayer).ORebs + mStats(1, vHighPtsPlayer).DRebs) > 4 Then
                    ' Rebounds print as the offensive plus defensive sum, so 3 and 7 print as 10
                    ' Reb.
                    g_TopLines(1) = g_TopLines(1) & ", " & CStr(mStats(1, vHighPtsPlayer).ORebs + mStats(1, vHighPtsPlayer).DRebs) & " Reb"
                End If
                If mStats(1, vHighPtsPlayer).Blocks > 1 Then
                    g_TopLines(1) = g_TopLines(1) & ", " & CStr(mStats(1, vHighPtsPlayer).Blocks) & " Blk"
                End If
                If mStats(1, vHighPtsPlayer).Steals > 1 Then
                    g_TopLines(1) = g_TopLines(1) & ", " & CStr(mStats(1, vHighPtsPlayer).Steals) & " Stl"
                End If
                ' Index 2 is the visitors' second-ranked player, built with the same thresholds
                ' and order as index 1.
                g_TopPlayers(2) = mPlayers(1, vHighRebsPlayer).PlayerID
                g_TopLines(2) = CStr(mStats(1, vHighRebsPlayer).Points) & " Pts"
                If mStats(1, vHighRebsPlayer).Assists > 4 Then
                    g_TopLines(2) = g_TopLines(2) & ", " & CStr(mStats(1, vHighRebsPlayer).Assists) & " Ast"
                End If
                If (mStats(1, vHighRebsPlayer).ORebs + mStats(1, vHighRebsPlayer).DRebs) > 4 Then
                    g_TopLines(2) = g_TopLines(2) & ", " & CStr(mStats(1, vHighRebsPlayer).ORebs + mStats(1, vHighRebsPlayer).DRebs) & " Reb"
                End If
                If mStats(1, vHighRebsPlayer).Blocks > 1 Then
                    g_TopLines(2) = g_TopLines(2) & ", " & CStr(mStats(1, vHighRebsPlayer).Blocks) & " Blk"
                End If
                If mStats(1, vHighRebsPlayer).Steals > 1 Then
                    g_TopLines(2) = g_TopLines(2) & ", " & CStr(mStats(1, vHighRebsPlayer).Steals) & " Stl"
                End If
                ' Index 3 is the visitors' third-ranked player, formatted the same way.
                g_TopPlayers(3) = mPlayers(1, vHighAstsPlayer).PlayerID
                g_TopLines(3) = CStr(mStats(1, vHighAstsPlayer).Points) & " Pts"
                If mStats(1, vHighAstsPlayer).Assists > 4 Then
                    g_TopLines(3) = g_TopLines(3) & ", " & CStr(mStats(1, vHighAstsPlayer).Assists) & " Ast"
                End If
                If (mStats(1, vHighAstsPlayer).ORebs + mStats(1, vHighAstsPlayer).DRebs) > 4 Then
                    g_TopLines(3) = g_TopLines(3) & ", " & CStr(mStats(1, vHighAstsPlayer).ORebs + mStats(1, vHighAstsPlayer).DRebs) & " Reb"
                End If
                If mStats(1, vHighAstsPlayer).Blocks > 1 Then
                    g_TopLines(3) = g_TopLines(3) & ", " & CStr(mStats(1, vHighAstsPlayer).Blocks) & " Blk"
                End If
                If mStats(1, vHighAstsPlayer).Steals > 1 Then
                    g_TopLines(3) = g_TopLines(3) & ", " & CStr(mStats(1, vHighAstsPlayer).Steals) & " Stl"
                End If
                ' Indexes 4 to 6 repeat the pattern for side 0 in rank order: first pick, second
                ' pick, third pick.
                g_TopPlayers(4) = mPlayers(0, hHighPtsPlayer).PlayerID
                g_TopLines(4) = CStr(mStats(0, hHighPtsPlayer).Points) & " Pts"
                If mStats(0, hHighPtsPlayer).Assists > 4 Then
                    g_TopLines(4) = g_TopLines(4) & ", " & CStr(mStats(0, hHighPtsPlayer).Assists) & " Ast"
                End If
                If (mStats(0, hHighPtsPlayer).ORebs + mStats(0, hHighPtsPlayer).DRebs) > 4 Then
                    g_TopLines(4) = g_TopLines(4) & ", " & CStr(mStats(0, hHighPtsPlayer).ORebs + mStats(0, hHighPtsPlayer).DRebs) & " Reb"
                End If
                If mStats(0, hHighPtsPlayer).Blocks > 1 Then
                    g_TopLines(4) = g_TopLines(4) & ", " & CStr(mStats(0, hHighPtsPlayer).Blocks) & " Blk"
                End If
                If mStats(0, hHighPtsPlayer).Steals > 1 Then
                    g_TopLines(4) = g_TopLines(4) & ", " & CStr(mStats(0, hHighPtsPlayer).Steals) & " Stl"
                End If
                g_TopPlayers(5) = mPlayers(0, hHighRebsPlayer).PlayerID
                g_TopLines(5) = CStr(mStats(0, hHighRebsPlayer).Points) & " Pts"
                If mStats(0, hHighRebsPlayer).Assists > 4 Then
                    g_TopLines(5) = g_TopLines(5) & ", " & CStr(mStats(0, hHighRebsPlayer).Assists) & " Ast"
                End If
                If (mStats(0, hHighRebsPlayer).ORebs + mStats(0, hHighRebsPlayer).DRebs) > 4 Then
                    g_TopLines(5) = g_TopLines(5) & ", " & CStr(mStats(0, hHighRebsPlayer).ORebs + mStats(0, hHighRebsPlayer).DRebs) & " Reb"
                End If
                If mStats(0, hHighRebsPlayer).Blocks > 1 Then
                    g_TopLines(5) = g_TopLines(5) & ", " & CStr(mStats(0, hHighRebsPlayer).Blocks) & " Blk"
                End If
                If mStats(0, hHighRebsPlayer).Steals > 1 Then
                    g_TopLines(5) = g_TopLines(5) & ", " & CStr(mStats(0, hHighRebsPlayer).Steals) & " Stl"
                End If
                g_TopPlayers(6) = mPlayers(0, hHighAstsPlayer).PlayerID
                g_TopLines(6) = CStr(mStats(0, hHighAstsPlayer).Points) & " Pts"
                If mStats(0, hHighAstsPlayer).Assists > 4 Then
                    g_TopLines(6) = g_TopLines(6) & ", " & CStr(mStats(0, hHighAstsPlayer).Assists) & " Ast"
                End If
                If (mStats(0, hHighAstsPlayer).ORebs + mStats(0, hHighAstsPlayer).DRebs) > 4 Then
                    g_TopLines(6) = g_TopLines(6) & ", " & CStr(mStats(0, hHighAstsPlayer).ORebs + mStats(0, hHighAstsPlayer).DRebs) & " Reb"
                End If
                If mStats(0, hHighAstsPlayer).Blocks > 1 Then
                    g_TopLines(6) = g_TopLines(6) & ", " & CStr(mStats(0, hHighAstsPlayer).Blocks) & " Blk"
                End If
                If mStats(0, hHighAstsPlayer).Steals > 1 Then
                    g_TopLines(6) = g_TopLines(6) & ", " & CStr(mStats(0, hHighAstsPlayer).Steals) & " Stl"
                End If


                'determine stadium attendance
                For idx = 1 To ScheduleList(League.GameDate).Count
                    ' VB's And binds tighter than Or, so this reads as (home and visitor both
                    ' match) Or (the entry's Home is above 500 and the game is a GameType 6 squad
                    ' game). In that second case the first entry with Home above 500 is taken,
                    ' whoever the visitor is.
                    If (ScheduleList(League.GameDate).Item(idx).Home = mTeam(0).TeamID) _
                    And (ScheduleList(League.GameDate).Item(idx).Visitor = mTeam(1).TeamID) _
                    Or (ScheduleList(League.GameDate).Item(idx).Home > 500 And GameType = 6) Then
                        'saves total score, individual player points and POG
                        ScheduleList(League.GameDate).Item(idx).HomeScore = mWorking.ScoreHome
                        ' The entry gets the same final totals that were copied to g_HomeScore and
                        ' g_AwayScore at the start: the home score from ScoreHome and the visitor
                        ' score from ScoreAway.
                        ScheduleList(League.GameDate).Item(idx).VisitorScore = mWorking.ScoreAway

                        'calcuates attendance
                        Dim g_FanInterest As Double
                        ' Game types 5 and 6 skip the formula and fill the arena.
                        If (GameType < 5 Or GameType >= 7) Then 'and below are regular season games
                            ' Before day 133, interest is CityFans plus a random offset of
                            ' RandomRange(0, 20) - 10. After that it is scaled by the home team's
                            ' record.
                            If (League.GameDate < 133) Then 'beginning of the season
                                ' Before date 133 neither team's record counts, because the home
                                ' WinPct bands and the visitor bonus are both inside the Else
                                ' branch below.
                                g_FanInterest = mTeam(0).CityFans
                                g_FanInterest = g_FanInterest + RandomRange(0, 20) - 10
                            Else
                                ' WinPct is per thousand, so 700 means a .700 record. There is no
                                ' band around 500: everything from 450 to 549 keeps CityFans
                                ' unchanged.
                                If (TeamList.Item(mTeam(0).TeamID).WinPct >= 700) Then
                                    ' Bands are tested from the top down and the first match wins.
                                    ' Above 450, each 50 points of WinPct adds 0.05 to the
                                    ' multiplier. For example, CityFans 60 with a home WinPct of
                                    ' 620 lands in the 600 band and gives 60 * 1.1 = 66.
                                    g_FanInterest = mTeam(0).CityFans * 1.2
                                ElseIf (TeamList.Item(mTeam(0).TeamID).WinPct >= 650) Then
                                    g_FanInterest = mTeam(0).CityFans * 1.15
                                ElseIf (TeamList.Item(mTeam(0).TeamID).WinPct >= 600) Then
                                    g_FanInterest = mTeam(0).CityFans * 1.1
                                ElseIf (TeamList.Item(mTeam(0).TeamID).WinPct >= 550) Then
                                    g_FanInterest = mTeam(0).CityFans * 1.05
                                ElseIf (TeamList.Item(mTeam(0).TeamID).WinPct >= 450) Then
                                    g_FanInterest = mTeam(0).CityFans
                                ElseIf (TeamList.Item(mTeam(0).TeamID).WinPct >= 400) Then
                                    ' Below 450 the multiplier falls by 0.1 for each 50 points of
                                    ' WinPct: 0.9 from 400, 0.8 from 350, 0.7 from 300, 0.6 from
                                    ' 250 and 0.5 from 200.
                                    g_FanInterest = mTeam(0).CityFans * 0.9
                                ElseIf (TeamList.Item(mTeam(0).TeamID).WinPct >= 350) Then
                                    g_FanInterest = mTeam(0).CityFans * 0.8
                                ElseIf (TeamList.Item(mTeam(0).TeamID).WinPct >= 300) Then
                                    g_FanInterest = mTeam(0).CityFans * 0.7
                                ElseIf (TeamList.Item(mTeam(0).TeamID).WinPct >= 250) Then
                                    g_FanInterest = mTeam(0).CityFans * 0.6
                                ElseIf (TeamList.Item(mTeam(0).TeamID).WinPct >= 200) Then
                                    g_FanInterest = mTeam(0).CityFans * 0.5
                                Else
                                    ' Anything under 200 gets 0.4, so CityFans 60 drops to 24
                                    ' before the visitor bonus.
                                    g_FanInterest = mTeam(0).CityFans * 0.4
                                End If

                                ' The visitor's record adds (WinPct / 1000 + 0.1) * 10 points. For
                                ' example, a 600 visitor adds (0.6 + 0.1) * 10 = 7. The range runs
                                ' from 1 for a winless visitor to 11 for an unbeaten one.
                                g_FanInterest = g_FanInterest + (((TeamList.Item(mTeam(1).TeamID).WinPct / 1000) + 0.1) * 10)
                            End If
                            ' Dates after 298 are the same days the playoff branch below treats as
                            ' playoff dates (299 and on).
                            If (League.GameDate > 298) Then
                                ' This bonus sits outside the date-133 split, but any date above
                                ' 298 is also past 133. It is therefore always added on top of the
                                ' record-based figure.
                                g_FanInterest = g_FanInterest + 10
                            End If


                            ' Promotion codes add fixed points: 1 adds 40, 2 adds 10, 3 adds 15, 4
                            ' adds 20, 5 adds 25, 6 adds 30, 7 adds 50. Any other code adds
                            ' nothing.
                            If ScheduleList(League.GameDate).Item(idx).Promotion = 1 Then
                                g_FanInterest = g_FanInterest + 40
                            ElseIf ScheduleList(League.GameDate).Item(idx).Promotion = 2 Then
                                g_FanInterest = g_FanInterest + 10
                            ElseIf ScheduleList(League.GameDate).Item(idx).Promotion = 3 Then
                                g_FanInterest = g_FanInterest + 15
                            ElseIf ScheduleList(League.GameDate).Item(idx).Promotion = 4 Then
                                g_FanInterest = g_FanInterest + 20
                            ElseIf ScheduleList(League.GameDate).Item(idx).Promotion = 5 Then
                                g_FanInterest = g_FanInterest + 25
                            ElseIf ScheduleList(League.GameDate).Item(idx).Promotion = 6 Then
                                g_FanInterest = g_FanInterest + 30
                            ElseIf ScheduleList(League.GameDate).Item(idx).Promotion = 7 Then
                                ' The codes are not ordered by size: 7 gives the largest bonus and
                                ' 1 the second largest.
                                g_FanInterest = g_FanInterest + 50
                            End If

                            ' Random jitter of RandomRange(0, 10) - 5 is applied after promotions,
                            ' then the value is capped at 100.
                            g_FanInterest = (g_FanInterest + RandomRange(0, 10)) - 5
                            ' Continuing the earlier figure, 66 plus 5 for a 400 visitor plus 10
                            ' for promotion code 2 gives 81. A jitter of +3 then makes 84, which
                            ' is under the cap.
                            If (g_FanInterest > 100) Then
                                g_FanInterest = 100
                            End If
                            ' Final interest is a base of 80% of CityFans plus that share of the
                            ' remaining gap. For example, CityFans 60 gives a base of Int(48) =
                            ' 48, and interest 75 gives 48 + 52 * 0.75 = 87. Only the top of the
                            ' interest was capped at 100; nothing limits the low end.
                            g_FanInterest = Int(mTeam(0).CityFans * 0.8) + Int((100 - Int(mTeam(0).CityFans * 0.8)) * (g_FanInterest / 100))
                        Else
                            g_FanInterest = 100
                        End If

                        'determine POG
                        highpts = 0
                        ' These six variables are reset and reused for the category leaders.
                        ' g_TopPlayers and g_TopLines were already filled from their earlier
                        ' values, so the top-line block has to stay above this point.
                        hHighPtsPlayer = 0
                        hHighRebsPlayer = 0
                        hHighAstsPlayer = 0
                        vHighPtsPlayer = 0
                        vHighRebsPlayer = 0
                        vHighAstsPlayer = 0
                        ' Leaders are picked by raw points, assists and total rebounds. A strict >
                        ' keeps the earlier slot on a tie, and if every value is 0 the index stays
                        ' 0.
                        For idy = 1 To 12
                            If (mStats(0, idy).Points > highpts) Then
                                highpts = mStats(0, idy).Points
                                hHighPtsPlayer = idy
                            End If
                        Next idy
                        highpts = 0
                        For idy = 1 To 12
                            If (mStats(0, idy).Assists > highpts) Then
                                highpts = mStats(0, idy).Assists
                                hHighAstsPlayer = idy
                            End If
                        Next idy
                        highpts = 0
                        For idy = 1 To 12
                            ' Rebound leaders are ranked by the offensive plus defensive sum, and
                            ' the value stored below uses the same sum.
                            If (mStats(0, idy).ORebs + mStats(0, idy).DRebs) > highpts Then
                                highpts = mStats(0, idy).ORebs + mStats(0, idy).DRebs
                                hHighRebsPlayer = idy
                            End If
                        Next idy

                        highpts = 0
                        For idy = 1 To 12
                            ' The visitor leaders are found with the same three passes on side 1,
                            ' each starting again from highpts 0.
                            If (mStats(1, idy).Points > highpts) Then
                                highpts = mStats(1, idy).Points
                                vHighPtsPlayer = idy
                            End If
                        Next idy
                        highpts = 0
                        For idy = 1 To 12
                            If (mStats(1, idy).Assists > highpts) Then
                                highpts = mStats(1, idy).Assists
                                vHighAstsPlayer = idy
                            End If
                        Next idy
                        highpts = 0
                        For idy = 1 To 12
                            If (mStats(1, idy).ORebs + mStats(1, idy).DRebs) > highpts Then
                                highpts = mStats(1, idy).ORebs + mStats(1, idy).DRebs
                                vHighRebsPlayer = idy
                            End If
                        Next idy

                        ' Attendance is capacity times interest percent, truncated. For example,
                        ' capacity 20000 at 87 gives 17400. Game types 5 and 6 use interest 100,
                        ' which means full capacity.
                        ScheduleList(League.GameDate).Item(idx).Attendance = CInt(Int(mTeam(0).Capacity * (g_FanInterest / 100)))
                        ' POTG takes tempID from the weighted selection near the top, not from the
                        ' leaders found just above. The points leader and the player of the game
                        ' can therefore be different people.
                        ScheduleList(League.GameDate).Item(idx).POTG = tempID
                        ' Visitor leaders are stored as the PlayerID from mPlayers and the value
                        ' from mStats at the same side and slot.
                        ScheduleList(League.GameDate).Item(idx).VisitorHighPointsPlayer = mPlayers(1, vHighPtsPlayer).PlayerID
                        ScheduleList(League.GameDate).Item(idx).VisitorHighPoints = mStats(1, vHighPtsPlayer).Points
                        ScheduleList(League.GameDate).Item(idx).VisitorHighReboundsPlayer = mPlayers(1, vHighRebsPlayer).PlayerID
                        ScheduleList(League.GameDate).Item(idx).VisitorHighRebounds = mStats(1, vHighRebsPlayer).ORebs + mStats(1, vHighRebsPlayer).DRebs
                        ScheduleList(League.GameDate).Item(idx).VisitorHighAssistsPlayer = mPlayers(1, vHighAstsPlayer).PlayerID
                        ScheduleList(League.GameDate).Item(idx).VisitorHighAssists = mStats(1, vHighAstsPlayer).Assists
                        ScheduleList(League.GameDate).Item(idx).HomeHighPointsPlayer = mPlayers(0, hHighPtsPlayer).PlayerID
                        ScheduleList(League.GameDate).Item(idx).HomeHighPoints = mStats(0, hHighPtsPlayer).Points
                        ScheduleList(League.GameDate).Item(idx).HomeHighReboundsPlayer = mStats(0, hHighRebsPlayer).PlayerID
                        ScheduleList(League.GameDate).Item(idx).HomeHighRebounds = mStats(0, hHighRebsPlayer).ORebs + mStats(0, hHighRebsPlayer).DRebs
                        ScheduleList(League.GameDate).Item(idx).HomeHighAssistsPlayer = mPlayers(0, hHighAstsPlayer).PlayerID
                        ScheduleList(League.GameDate).Item(idx).HomeHighAssists = mStats(0, hHighAstsPlayer).Assists

                        ' Quarter figures come from slots 4, 8, 12 and 16, the positions the
                        ' box-score step writes as Quarter * 4. Whatever those slots hold is
                        ' copied as it is; no earlier quarter is subtracted here.
                        ScheduleList(League.GameDate).Item(idx).VisitorQ1 = mWorking.VisitorScore(4)
                        ScheduleList(League.GameDate).Item(idx).VisitorQ2 = mWorking.VisitorScore(8)
                        ScheduleList(League.GameDate).Item(idx).VisitorQ3 = mWorking.VisitorScore(12)
                        ScheduleList(League.GameDate).Item(idx).VisitorQ4 = mWorking.VisitorScore(16)
                        ' Overtime is read only when slot 17 is non-zero. The value used is the
                        ' slot just before the first zero among 17 to 20. If all four are
                        ' non-zero, the slot 20 total is kept.
                        If (mWorking.VisitorScore(17) <> 0) Then
                            ' For example, with slot 17 at 110, slot 18 at 118 and slot 19 at 0,
                            ' the loop stops at 19 and stores slot 18, so VisitorQOT becomes 118.
                            ScheduleList(League.GameDate).Item(idx).VisitorQOT = mWorking.VisitorScore(20)
                            For tmpinterp = 17 To 20
                                If (mWorking.VisitorScore(tmpinterp) = 0) Then
                                    ScheduleList(League.GameDate).Item(idx).VisitorQOT = mWorking.VisitorScore(tmpinterp - 1)
                                    Exit For
                                End If
                            Next tmpinterp
                        End If
                        ' Home quarter figures read the same four slots from the HomeScore array.
                        ScheduleList(League.GameDate).Item(idx).HomeQ1 = mWorking.HomeScore(4)
                        ScheduleList(League.GameDate).Item(idx).HomeQ2 = mWorking.HomeScore(8)
                        ScheduleList(League.GameDate).Item(idx).HomeQ3 = mWorking.HomeScore(12)
                        ScheduleList(League.GameDate).Item(idx).HomeQ4 = mWorking.HomeScore(16)
                        If (mWorking.HomeScore(17) <> 0) Then
                            ScheduleList(League.GameDate).Item(idx).HomeQOT = mWorking.HomeScore(20)
                            For tmpinterp = 17 To 20
                                If (mWorking.VisitorScore(tmpinterp) = 0) Then
                                    ScheduleList(League.GameDate).Item(idx).HomeQOT = mWorking.HomeScore(tmpinterp - 1)
                                    Exit For
                                End If
                            Next tmpinterp
                        End If
                        ' All 20 period slots are copied into the schedule entry as well, not just
                        ' the quarter totals picked above.
                        For tmpinterp = 1 To 20
                            ' SetHomeInc and SetVisitorInc take the score first and the slot
                            ' number second, once for each of the 20 slots.
                            ScheduleList(League.GameDate).Item(idx).SetHomeInc(mWorking.HomeScore(tmpinterp), tmpinterp)
                            ScheduleList(League.GameDate).Item(idx).SetVisitorInc(mWorking.VisitorScore(tmpinterp), tmpinterp)
                        Next
                        ' LeadChanges and Ties come from the shared game state. Points in the
                        ' paint, second-chance points, fast-break points and biggest lead come
                        ' from each side's mTeam entry, 0 for home and 1 for visitor.
                        ScheduleList(League.GameDate).Item(idx).LeadChanges = mWorking.LeadChanges
                        ScheduleList(League.GameDate).Item(idx).Ties = mWorking.Ties
                        ScheduleList(League.GameDate).Item(idx).HomePointsInPaint = mTeam(0).PointsInPaint
                        ScheduleList(League.GameDate).Item(idx).HomeSecondChancePoints = mTeam(0).SecondChancePoints
                        ScheduleList(League.GameDate).Item(idx).HomeFastBreakPoints = mTeam(0).FastBreakPoints
                        ScheduleList(League.GameDate).Item(idx).HomeBiggestLead = mTeam(0).BiggestLead
                        ScheduleList(League.GameDate).Item(idx).VisitorPointsInPaint = mTeam(1).PointsInPaint
                        ScheduleList(League.GameDate).Item(idx).VisitorSecondChancePoints = mTeam(1).SecondChancePoints
                        ScheduleList(League.GameDate).Item(idx).VisitorFastBreakPoints = mTeam(1).FastBreakPoints
                        ScheduleList(League.GameDate).Item(idx).VisitorBiggestLead = mTeam(1).BiggestLead
                        ' Forcing idx to Count ends the loop after the first matching entry, so at
                        ' most one schedule entry is updated.
                        idx = ScheduleList(League.GameDate).Count
                    End If
                Next idx

                'Update player game stats
                For idx = 0 To 1
                    ' Every filled roster slot on both sides gets a box-score row, including
                    ' players who never checked in; their rows carry Minutes 0.
                    For idy = 1 To 12
                        If mPlayers(idx, idy).PlayerID > 0 Then
                            ' A new object is made for each player, so fields such as Starter and
                            ' Rookie, which are only ever set to True below, start fresh on every
                            ' row.
                            tmpGameStat = New clsGameStat

                            'these stats are being recorded in real-time
                            tmpGameStat.PlayerID = mPlayers(idx, idy).PlayerID
                            tmpGameStat.GameDate = League.GameDate
                            ' GameID ties the row to GamePlayedID, the same value passed to
                            ' MakeGameStory at the end of the routine.
                            tmpGameStat.SetGameID(GamePlayedID)
                            tmpGameStat.SetTeam(mTeam(idx).TeamName)
                            tmpGameStat.TeamID = mTeam(idx).TeamID
                            ' Opponent name and ID are those of the other side: home rows point at
                            ' mTeam(1), and visitor rows at mTeam(0).
                            If (idx = 0) Then
                                tmpGameStat.SetOpponent(mTeam(1).TeamName)
                                tmpGameStat.OpponentID = mTeam(1).TeamID
                            Else
                                tmpGameStat.SetOpponent(mTeam(0).TeamName)
                                tmpGameStat.OpponentID = mTeam(0).TeamID
                            End If
                            ' HomeID and VisitorID are the same on every row of this game,
                            ' whichever side the player is on.
                            tmpGameStat.HomeID = mTeam(0).TeamID
                            tmpGameStat.VisitorID = mTeam(1).TeamID

                            ' The box-score minute uses the same rounding as the season totals:
                            ' more than 60 s rounds to the nearest minute, 1 to 60 s gives 1, and
                            ' 0 s gives 0.
                            If (mStats(idx, idy).SecondsPlayed > 60) Then
                                ' For example, 1,830 s gives Int(30.5) = 30 with 30 s left over,
                                ' which meets the threshold and makes 31. 1,829 s leaves 29 s and
                                ' stays at 30. Exactly 60 s is not above 60, so it falls to the
                                ' next branch and gives 1.
                                tmpGameStat.Minutes = Int(mStats(idx, idy).SecondsPlayed / 60)
                                ' 1800 / 60 evaluates to 30, the number of left-over seconds
                                ' needed to round up.
                                If (((mStats(idx, idy).SecondsPlayed - (tmpGameStat.Minutes * 60)) >= (1800 / 60))) Then
                                    tmpGameStat.Minutes = tmpGameStat.Minutes + 1
                                End If
                            ElseIf (mStats(idx, idy).SecondsPlayed > 0) Then
                                tmpGameStat.Minutes = 1
                            Else
                                tmpGameStat.Minutes = 0
                            End If
                            tmpGameStat.FGA = mStats(idx, idy).FGA
                            tmpGameStat.FGM = mStats(idx, idy).FGM
                            tmpGameStat.FTA = mStats(idx, idy).FTA
                            tmpGameStat.FTM = mStats(idx, idy).FTM
                            ' Three-point attempts and makes come from the stat line's FGA3 and
                            ' FGM3 fields.
                            tmpGameStat.FG3PA = mStats(idx, idy).FGA3
                            tmpGameStat.FG3PM = mStats(idx, idy).FGM3
                            tmpGameStat.Points = mStats(idx, idy).Points
                            tmpGameStat.ORebs = mStats(idx, idy).ORebs
                            tmpGameStat.DRebs = mStats(idx, idy).DRebs
                            tmpGameStat.Assists = mStats(idx, idy).Assists
                            tmpGameStat.Steals = mStats(idx, idy).Steals
                            tmpGameStat.Blocks = mStats(idx, idy).Blocks
                            tmpGameStat.Turnovers = mStats(idx, idy).Turnovers
                            tmpGameStat.Fouls = mStats(idx, idy).Fouls
                            ' PlusMinus is taken from the OnFloor stat.
                            tmpGameStat.PlusMinus = mStats(idx, idy).OnFloor
                            tmpGameStat.Position = mPlayers(idx, idy).Position
                            ' Starter is set only when GamesStarted is exactly 1, and Rookie only
                            ' when Experience is 0.
                            If (mStats(idx, idy).GamesStarted = 1) Then
                                tmpGameStat.Starter = True
                            End If
                            If (mPlayers(idx, idy).Experience = 0) Then
                                tmpGameStat.Rookie = True
                            End If
                            tmpGameStat.StartingPosition = mStats(idx, idy).StartingPosition

                            ' One row is appended per call. Only the EndGameCalled guard keeps a
                            ' game from being logged twice.
                            PlayerList.Item(mPlayers(idx, idy).PlayerID).clsGameStatsList.Add(tmpGameStat)

                            ' Max endurance drops by Int(minutes / 10) + 1. For example, 34 min
                            ' takes off 4 and 9 min takes off 1.
                            If tmpGameStat.Minutes > 0 Then
                                PlayerList.Item(mPlayers(idx, idy).PlayerID).EnduranceMax = PlayerList.Item(mPlayers(idx, idy).PlayerID).EnduranceMax - ((Int(tmpGameStat.Minutes / 10) + 1))
                            End If

                        End If
                    Next idy
                Next idx


                'update injury status
                If (League.GameDate > 26) Or (League.GameDate <= 26 And League.AllowSummerInjuries = True) Then
                    ' Both injury calls receive copies of side and slot held in these two locals.
                    ' The loop counters idx and idy stay as they are even if the called routines
                    ' take their parameters by reference.
                    Dim iPassTm As Integer
                    Dim iPassPly As Integer
                    For idx = 0 To 1
                        For idy = 1 To 12
                            If mPlayers(idx, idy).PlayerID > 0 Then
                                ' A player at zero endurance rating, with InjuryID below 51 and
                                ' more than 60 s played, gets AssignInjury. Otherwise only a
                                ' player not currently injured (TimeInjured 0) can get a post-game
                                ' injury.
                                If (mPlayers(idx, idy).Rating_Endurance = 0) And (mPlayers(idx, idy).InjuryID < 51) And (mStats(idx, idy).SecondsPlayed > 60) Then
                                    'assign injury if necessary
                                    iPassTm = idx
                                    iPassPly = idy
                                    AssignInjury(iPassTm, iPassPly)
                                Else
                                    ' The nested Ifs mean PostGameInjury is evaluated only for a
                                    ' player whose TimeInjured is 0, and AssignPostGameInjury runs
                                    ' only when it returns True.
                                    If (PlayerList.Item(mPlayers(idx, idy).PlayerID).TimeInjured = 0) Then
                                        If (PostGameInjury(idx, idy) = True) Then
                                            iPassTm = idx
                                            iPassPly = idy
                                            AssignPostGameInjury(iPassTm, iPassPly)
                                        End If
                                    End If
                                End If
                            End If
                        Next idy
                    Next idx
                End If
            End If

            'updates GameLogs
            If (GameType = 1 Or GameType = 3 Or GameType = 5 Or GameType = 7 Or GameType = 8 Or GameType = 10 Or GameType = 11) Then
                ' Summer League games (type 5) enter this branch but skip the player-of-the-game
                ' count and the intangibles update. They still post stats and records below.
                If GameType <> 5 Then
                    ' The award count goes to tempID, the same player stored as POTG on the
                    ' schedule entry.
                    PlayerList.Item(tempID).PlayerOfGame = PlayerList.Item(tempID).PlayerOfGame + 1

                    Select Case League.SeasonID
                        Case Is <= 1998
                            WeeksToTrade = 16
                        Case Is = 1999
                            WeeksToTrade = 13
                        Case Else
                            WeeksToTrade = 19
                    End Select

                    If League.UseInteraction Then
                        ' Intangibles are updated only when the league's UseInteraction flag is
                        ' set.
                        UpdatePlayerIntangibles()
                    End If
                End If

                ' Only non-Summer games with HomeID up to 32 or above 64 go to CurrentStatsList.
                ' GameType 5 and home teams 33 to 64 take the Else branch into DLeagueStatsList.
                If GameType <> 5 And (HomeID <= 32 Or HomeID > 64) Then
                    ' Types 1, 3, 7, 8, 10 and 11 post here unless the home ID is between 33 and
                    ' 64. Those games, and all type 5 games, go to the D-League list in the Else
                    ' branch.
                    For idx = 0 To 1
                        For idy = 1 To 12
                            With CurrentStatsList.Item(mPlayers(idx, idy).PlayerID)
                                ' Declared inside the With, tmpperfdbl starts at 0 for each player
                                ' and counts that player's categories of 10 or more.
                                Dim tmpperfdbl As Integer = 0

                                ' GamesPlayedIn becomes 1 only when the player logged time, so G
                                ' counts appearances rather than roster spots.
                                If (mStats(idx, idy).SecondsPlayed > 0) Then
                                    ' Setting GamesPlayedIn to 1 on the stat line is what the G
                                    ' total below adds for a player who logged time.
                                    mStats(idx, idy).GamesPlayedIn = 1
                                    'Sum minutes from SecondsPlayed, with logic applied to check for <30 or >=30 seconds
                                    If (mStats(idx, idy).SecondsPlayed > 60) Then
                                        ' Season minutes use the same half-minute rounding as the
                                        ' box-score row. For example, 2,100 s adds 35, and 2,125 s
                                        ' also adds 35 because 25 s is under 30. 90 s adds 1 plus
                                        ' 1 for its 30 s remainder, giving 2.
                                        .Minutes = .Minutes + Int(mStats(idx, idy).SecondsPlayed / 60)
                                        If (((mStats(idx, idy).SecondsPlayed - (Int(mStats(idx, idy).SecondsPlayed / 60) * 60)) >= (1800 / 60))) Then
                                            .Minutes = .Minutes + 1
                                        End If
                                    Else
                                        .Minutes = .Minutes + 1
                                    End If

                                    ' Weekly and monthly game counts rise only for players who
                                    ' logged seconds, matching the G count.
                                    PlayerList.Item(mPlayers(idx, idy).PlayerID).WeekG = PlayerList.Item(mPlayers(idx, idy).PlayerID).WeekG + 1
                                    PlayerList.Item(mPlayers(idx, idy).PlayerID).MonthG = PlayerList.Item(mPlayers(idx, idy).PlayerID).MonthG + 1
                                End If
                                .G = .G + mStats(idx, idy).GamesPlayedIn
                                .GS = .GS + mStats(idx, idy).GamesStarted
                                .FGA = .FGA + mStats(idx, idy).FGA
                                .FGM = .FGM + mStats(idx, idy).FGM
                                ' Shooting percentages are recomputed from the running totals.
                                ' With zero attempts, the old value is left as it is.
                                If (.FGA > 0) Then .FGPct = .FGM / .FGA
                                .FTA = .FTA + mStats(idx, idy).FTA
                                .FTM = .FTM + mStats(idx, idy).FTM
                                If .FTA > 0 Then .FTPct = .FTM / .FTA
                                .FG3PA = .FG3PA + mStats(idx, idy).FGA3
                                .FG3PM = .FG3PM + mStats(idx, idy).FGM3
                                If (.FG3PA > 0) Then .FG3PPct = .FG3PM / .FG3PA

                                'Check for Milestone - Points
                                tmpprev = .Points
                                ' tmpprev, taken just above, holds the season total before this
                                ' game, so the 2,000 test fires only in the game that crosses it.
                                ' For example, 1,985 + 20 crosses it; 2,010 + 20 does not.
                                .Points = .Points + mStats(idx, idy).Points

                                ' The season total is already updated before this check, so
                                ' IgnoreMilestones suppresses only the toasts, never the numbers.
                                If Not League.IgnoreMilestones Then
                                    If tmpprev < 2000 And .Points >= 2000 Then
                                        msgTitle = "SEASON MILESTONE ACHIEVED"
                                        msgDiv = mPlayers(idx, idy).FirstName & " " & mPlayers(idx, idy).LastName & " (" & UCase(mTeam(idx).TeamAbbrev) & ") has scored 2,000 points this season!"
                                        ' Apostrophes and double quotes become HTML entities so a
                                        ' name cannot close the single-quoted string passed to
                                        ' milestoneToast.
                                        msgDiv = msgDiv.Replace("'", "&apos;")
                                        msgDiv = msgDiv.Replace("""", "&quot;")
                                        ' The title is fixed text, so only msgDiv, which carries
                                        ' player names and the team abbreviation, needs the quote
                                        ' replacements.
                                        g_webUI.executeJavaScript("milestoneToast('" & msgTitle & "', '" & msgDiv & "')")
                                    End If
                                    ' Each career step from 40,000 down to 5,000 is tested. A
                                    ' toast fires when the total including this game reaches the
                                    ' step but the total without this game was below it. For
                                    ' example, 9,980 + 30 crosses 10,000. Format(i, "0,000")
                                    ' prints that as 10,000.
                                    If PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerPoints >= 5000 Then
                                        ' Steps are walked from the highest down and each is
                                        ' tested on its own, so a game crosses at most one step
                                        ' unless it adds 5,000 or more points.
                                        For i = 40000 To 5000 Step -5000
                                            If PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerPoints >= i And (PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerPoints - mStats(idx, idy).Points) < i Then
                                                msgTitle = "CAREER MILESTONE ACHIEVED"
                                                msgDiv = mPlayers(idx, idy).FirstName & " " & mPlayers(idx, idy).LastName & " (" & UCase(mTeam(idx).TeamAbbrev) & ") has scored " & Format(i, "0,000") & " career points!"
                                                msgDiv = msgDiv.Replace("'", "&apos;")
                                                msgDiv = msgDiv.Replace("""", "&quot;")
                                                g_webUI.executeJavaScript("milestoneToast('" & msgTitle & "', '" & msgDiv & "')")
                                            End If
                                        Next i
                                    End If
                                End If

                                ' Season assists use the same before-and-after check against 750.
                                ' For example, 745 + 8 fires and 752 + 8 does not.
                                tmpprev = .Assists
                                .Assists = .Assists + mStats(idx, idy).Assists

                                If Not League.IgnoreMilestones Then
                                    If tmpprev < 750 And .Assists >= 750 Then
                                        msgTitle = "SEASON MILESTONE ACHIEVED"
                                        msgDiv = mPlayers(idx, idy).FirstName & " " & mPlayers(idx, idy).LastName & " (" & UCase(mTeam(idx).TeamAbbrev) & ") has made 750 assists this season!"
                                        msgDiv = msgDiv.Replace("'", "&apos;")
                                        msgDiv = msgDiv.Replace("""", "&quot;")
                                        g_webUI.executeJavaScript("milestoneToast('" & msgTitle & "', '" & msgDiv & "')")
                                    End If
                                    ' Career assist steps run every 2,000, from 16,000 down to
                                    ' 4,000.
                                    If PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerAssists >= 4000 Then
                                        For i = 16000 To 4000 Step -2000
                                            If PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerAssists >= i And (PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerAssists - mStats(idx, idy).Assists) < i Then
                                                msgTitle = "CAREER MILESTONE ACHIEVED"
                                                msgDiv = mPlayers(idx, idy).FirstName & " " & mPlayers(idx, idy).LastName & " (" & UCase(mTeam(idx).TeamAbbrev) & ") has made " & Format(i, "0,000") & " career assists!"
                                                msgDiv = msgDiv.Replace("'", "&apos;")
                                                msgDiv = msgDiv.Replace("""", "&quot;")
                                                g_webUI.executeJavaScript("milestoneToast('" & msgTitle & "', '" & msgDiv & "')")
                                            End If
                                        Next i
                                    End If
                                End If

                                ' The rebound milestone uses the combined offensive plus defensive
                                ' total, captured before either is added.
                                tmpprev = .ORebs + .DRebs
                                .ORebs = .ORebs + mStats(idx, idy).ORebs
                                .DRebs = .DRebs + mStats(idx, idy).DRebs

                                If Not League.IgnoreMilestones Then
                                    ' For example, 994 before the game and 9 in it give 1,003,
                                    ' which crosses the 1,000 mark.
                                    If tmpprev < 1000 And (.ORebs + .DRebs) >= 1000 Then
                                        msgTitle = "SEASON MILESTONE ACHIEVED"
                                        msgDiv = mPlayers(idx, idy).FirstName & " " & mPlayers(idx, idy).LastName & " (" & UCase(mTeam(idx).TeamAbbrev) & ") has made 1,000 rebounds this season!"
                                        msgDiv = msgDiv.Replace("'", "&apos;")
                                        msgDiv = msgDiv.Replace("""", "&quot;")
                                        g_webUI.executeJavaScript("milestoneToast('" & msgTitle & "', '" & msgDiv & "')")
                                    End If
                                    ' Career rebound steps run every 5,000, from 25,000 down to
                                    ' 5,000. This game's rebounds are subtracted to get the
                                    ' previous total.
                                    If PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerRebounds >= 5000 Then
                                        For i = 25000 To 5000 Step -5000
                                            If PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerRebounds >= i And (PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerRebounds - mStats(idx, idy).ORebs - mStats(idx, idy).DRebs) < i Then
                                                msgTitle = "CAREER MILESTONE ACHIEVED"
                                                msgDiv = mPlayers(idx, idy).FirstName & " " & mPlayers(idx, idy).LastName & " (" & UCase(mTeam(idx).TeamAbbrev) & ") has made " & Format(i, "0,000") & " career rebounds!"
                                                msgDiv = msgDiv.Replace("'", "&apos;")
                                                msgDiv = msgDiv.Replace("""", "&quot;")
                                                g_webUI.executeJavaScript("milestoneToast('" & msgTitle & "', '" & msgDiv & "')")
                                            End If
                                        Next i
                                    End If
                                End If

                                ' Season steals and blocks each use the same before-and-after test
                                ' against 200.
                                tmpprev = .Steals
                                .Steals = .Steals + mStats(idx, idy).Steals

                                If Not League.IgnoreMilestones Then
                                    If tmpprev < 200 And .Steals >= 200 Then
                                        msgTitle = "SEASON MILESTONE ACHIEVED"
                                        msgDiv = mPlayers(idx, idy).FirstName & " " & mPlayers(idx, idy).LastName & " (" & UCase(mTeam(idx).TeamAbbrev) & ") has made 150 steals this season!"
                                        msgDiv = msgDiv.Replace("'", "&apos;")
                                        msgDiv = msgDiv.Replace("""", "&quot;")
                                        g_webUI.executeJavaScript("milestoneToast('" & msgTitle & "', '" & msgDiv & "')")
                                    End If
                                    ' Career steal steps run every 500, from 3,500 down to 1,500.
                                    If PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerSteals >= 1500 Then
                                        For i = 3500 To 1500 Step -500
                                            If PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerSteals >= i And (PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerSteals - mStats(idx, idy).Steals) < i Then
                                                msgTitle = "CAREER MILESTONE ACHIEVED"
                                                msgDiv = mPlayers(idx, idy).FirstName & " " & mPlayers(idx, idy).LastName & " (" & UCase(mTeam(idx).TeamAbbrev) & ") has made " & Format(i, "0,000") & " career steals!"
                                                msgDiv = msgDiv.Replace("'", "&apos;")
                                                msgDiv = msgDiv.Replace("""", "&quot;")
                                                g_webUI.executeJavaScript("milestoneToast('" & msgTitle & "', '" & msgDiv & "')")
                                            End If
                                        Next i
                                    End If
                                End If

                                tmpprev = .Blocks
                                .Blocks = .Blocks + mStats(idx, idy).Blocks

                                If Not League.IgnoreMilestones Then
                                    If tmpprev < 200 And .Blocks >= 200 Then
                                        msgTitle = "SEASON MILESTONE ACHIEVED"
                                        msgDiv = mPlayers(idx, idy).FirstName & " " & mPlayers(idx, idy).LastName & " (" & UCase(mTeam(idx).TeamAbbrev) & ") has blocked 150 shots this season!"
                                        msgDiv = msgDiv.Replace("'", "&apos;")
                                        msgDiv = msgDiv.Replace("""", "&quot;")
                                        g_webUI.executeJavaScript("milestoneToast('" & msgTitle & "', '" & msgDiv & "')")
                                    End If
                                    ' Career block steps run every 500, from 4,000 down to 1,500.
                                    If PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerBlocks >= 1500 Then
                                        For i = 4000 To 1500 Step -500
                                            If PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerBlocks >= i And (PlayerList.Item(mPlayers(idx, idy).PlayerID).CareerBlocks - mStats(idx, idy).Blocks) < i Then
                                                msgTitle = "CAREER MILESTONE ACHIEVED"
                                                msgDiv = mPlayers(idx, idy).FirstName & " " & mPlayers(idx, idy).LastName & " (" & UCase(mTeam(idx).TeamAbbrev) & ") has made " & Format(i, "0,000") & " career blocks!"
                                                msgDiv = msgDiv.Replace("'", "&apos;")
                                                msgDiv = msgDiv.Replace("""", "&quot;")
                                                g_webUI.executeJavaScript("milestoneToast('" & msgTitle & "', '" & msgDiv & "')")
                                            End If
                                        Next i
                                    End If
                                End If

                                ' Turnovers and fouls are summed with no milestone checks.
                                .Turnovers = .Turnovers + mStats(idx, idy).Turnovers
                                .Fouls = .Fouls + mStats(idx, idy).Fouls

                                ' Averages are recomputed from season totals and skipped while G
                                ' is 0, which avoids dividing by zero.
                                If .G > 0 Then
                                    ' Averages are recomputed from the running totals each game
                                    ' rather than adjusted, so they follow the totals exactly. For
                                    ' example, 340 minutes and 112 points over 10 games give MPG
                                    ' 34 and PPG 11.2.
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
                                If (mStats(idx, idy).Fouls = 6) Then
                                    .DQ = .DQ + 1
                                End If

                                'Check for Milestone - Double Doubles
                                If (mStats(idx, idy).Points >= 10) Then
                                    tmpperfdbl = tmpperfdbl + 1
                                End If
                                ' Five categories count toward tmpperfdbl, each at 10 or more:
                                ' points, total rebounds, assists, steals and blocks. For example,
                                ' 22 pts, 11 reb and 9 ast make 2, which counts as a
                                ' double-double.
                                If (mStats(idx, idy).ORebs + mStats(idx, idy).DRebs >= 10) Then
                                    tmpperfdbl = tmpperfdbl + 1
                                End If
                                If (mStats(idx, idy).Assists >= 10) Then
                                    tmpperfdbl = tmpperfdbl + 1
                                End If
                                If (mStats(idx, idy).Steals >= 10) Then
                                    tmpperfdbl = tmpperfdbl + 1
                                End If
                                If (mStats(idx, idy).Blocks >= 10) Then
                                    tmpperfdbl = tmpperfdbl + 1
                                End If
                                If tmpperfdbl = 2 Then
                                    ' A double-double adds to both the season line and the
                                    ' player's running total in PlayerList.
                                    .DoubleDoubles = .DoubleDoubles + 1
                                    PlayerList.Item(mPlayers(idx, idy).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(idx, idy).PlayerID).DoubleDoubles + 1
                                ElseIf tmpperfdbl >= 3 Then
                                    ' Three or more categories count as both a triple-double and a
                                    ' double-double, so four or five categories are booked the
                                    ' same way as three.
                                    .DoubleDoubles = .DoubleDoubles + 1
                                    .TripleDoubles = .TripleDoubles + 1
                                    PlayerList.Item(mPlayers(idx, idy).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(idx, idy).PlayerID).DoubleDoubles + 1
                                    PlayerList.Item(mPlayers(idx, idy).PlayerID).TripleDoubles = PlayerList.Item(mPlayers(idx, idy).PlayerID).TripleDoubles + 1

                                    If Not League.IgnoreMilestones Then
                                        ' The toast quotes the season triple-double count after
                                        ' the increment above, so a player's first one reads 1.
                                        msgDiv = mPlayers(idx, idy).FirstName & " " & mPlayers(idx, idy).LastName & " (" & UCase(mTeam(idx).TeamAbbrev) & ") achieves Triple Double (" & .TripleDoubles & " this season)"
                                        msgDiv = msgDiv.Replace("'", "&apos;")
                                        msgDiv = msgDiv.Replace("""", "&quot;")
                                        ' minimilestoneToast is called with the message alone,
                                        ' with no title argument.
                                        g_webUI.executeJavaScript("minimilestoneToast('" & msgDiv & "')")
                                    End If
                                End If

                                ' Shot attempts and makes are added into 16 court-location
                                ' buckets, numbered 1 to 16.
                                For x = 1 To 16
                                    ' SetFGLocA and SetFGLocM take the new value first and the
                                    ' bucket number second. Each bucket adds this game's attempts
                                    ' or makes to the season figure.
                                    .SetFGLocA(.GetFGLocA(x) + mStats(idx, idy).FGLocA(x), x)
                                    .SetFGLocM(.GetFGLocM(x) + mStats(idx, idy).FGLocM(x), x)
                                Next x

                                'advanced statistics
                                .Touches = .Touches + mStats(idx, idy).Touches
                                ' OnFloor is summed into the season line here and is also written
                                ' to the box-score row as PlusMinus.
                                .OnFloor = .OnFloor + mStats(idx, idy).OnFloor
                                .OffFloor = .OffFloor + mStats(idx, idy).OffFloor
                                .DrivesFaced = .DrivesFaced + mStats(idx, idy).DrivesFaced
                                .DrivesStopped = .DrivesStopped + mStats(idx, idy).DrivesStopped
                                .ShotsFaced = .ShotsFaced + mStats(idx, idy).ShotsFaced
                                .PointsAllowed = .PointsAllowed + mStats(idx, idy).PointsAllowed
                                .TOForced = .TOForced + mStats(idx, idy).TOForced
                                .Charges = .Charges + mStats(idx, idy).Charges
                                .Techs = .Techs + mStats(idx, idy).Techs

                                ' Weekly and monthly scores use the same weights as the
                                ' player-of-the-game score: 2*points + assists + rebounds +
                                ' 2*steals + 2*blocks.
                                PlayerList.Item(mPlayers(idx, idy).PlayerID).WeekScore = PlayerList.Item(mPlayers(idx, idy).PlayerID).WeekScore + ((mStats(idx, idy).Points * 2) + mStats(idx, idy).Assists + mStats(idx, idy).ORebs + mStats(idx, idy).DRebs + (mStats(idx, idy).Steals * 2) + (mStats(idx, idy).Blocks * 2))
                                ' The monthly score adds exactly the same amount as the weekly
                                ' one. For example, 20 pts, 5 ast, 8 reb, 2 stl and 1 blk add 40 +
                                ' 5 + 8 + 4 + 2 = 59 to each.
                                PlayerList.Item(mPlayers(idx, idy).PlayerID).MonthScore = PlayerList.Item(mPlayers(idx, idy).PlayerID).MonthScore + ((mStats(idx, idy).Points * 2) + mStats(idx, idy).Assists + mStats(idx, idy).ORebs + mStats(idx, idy).DRebs + (mStats(idx, idy).Steals * 2) + (mStats(idx, idy).Blocks * 2))
                            End With
                        Next idy
                    Next idx

                Else 'D-League games
                    ' This branch takes every type 5 game and any other posting game whose home ID
                    ' is 33 to 64. It writes to DLeagueStatsList, with no milestone checks or
                    ' toasts.
                    For idx = 0 To 1
                        For idy = 1 To 12
                            ' Only this branch skips empty roster slots (PlayerID 0). The
                            ' main-league and playoff loops read all 12 slots.
                            If mPlayers(idx, idy).PlayerID > 0 Then

                                With DLeagueStatsList.Item(mPlayers(idx, idy).PlayerID)
                                    Dim tmpperfdbl As Integer = 0

                                    ' GamesPlayedIn, the minute rounding and the weekly and
                                    ' monthly game counts follow the main-league branch.
                                    If (mStats(idx, idy).SecondsPlayed > 0) Then
                                        mStats(idx, idy).GamesPlayedIn = 1
                                        'Sum minutes from SecondsPlayed, with logic applied to check for <30 or >=30 seconds
                                        If (mStats(idx, idy).SecondsPlayed > 60) Then
                                            .Minutes = .Minutes + Int(mStats(idx, idy).SecondsPlayed / 60)
                                            If (((mStats(idx, idy).SecondsPlayed - (Int(mStats(idx, idy).SecondsPlayed / 60) * 60)) >= (1800 / 60))) Then
                                                .Minutes = .Minutes + 1
                                            End If
                                        Else
                                            .Minutes = .Minutes + 1
                                        End If

                                        PlayerList.Item(mPlayers(idx, idy).PlayerID).WeekG = PlayerList.Item(mPlayers(idx, idy).PlayerID).WeekG + 1
                                        PlayerList.Item(mPlayers(idx, idy).PlayerID).MonthG = PlayerList.Item(mPlayers(idx, idy).PlayerID).MonthG + 1
                                    End If
                                    .G = .G + mStats(idx, idy).GamesPlayedIn
                                    .GS = .GS + mStats(idx, idy).GamesStarted
                                    .FGA = .FGA + mStats(idx, idy).FGA
                                    .FGM = .FGM + mStats(idx, idy).FGM
                                    If (.FGA > 0) Then .FGPct = .FGM / .FGA
                                    .FTA = .FTA + mStats(idx, idy).FTA
                                    .FTM = .FTM + mStats(idx, idy).FTM
                                    If .FTA > 0 Then .FTPct = .FTM / .FTA
                                    .FG3PA = .FG3PA + mStats(idx, idy).FGA3
                                    .FG3PM = .FG3PM + mStats(idx, idy).FGM3
                                    If (.FG3PA > 0) Then .FG3PPct = .FG3PM / .FG3PA

                                    ' Counting stats are added straight through, without the
                                    ' tmpprev captures the main branch uses for milestones.
                                    .Points = .Points + mStats(idx, idy).Points
                                    .Assists = .Assists + mStats(idx, idy).Assists
                                    .ORebs = .ORebs + mStats(idx, idy).ORebs
                                    .DRebs = .DRebs + mStats(idx, idy).DRebs
                                    .Steals = .Steals + mStats(idx, idy).Steals
                                    .Blocks = .Blocks + mStats(idx, idy).Blocks

                                    .Turnovers = .Turnovers + mStats(idx, idy).Turnovers
                                    .Fouls = .Fouls + mStats(idx, idy).Fouls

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

                                    If (mStats(idx, idy).Fouls = 6) Then
                                        .DQ = .DQ + 1
                                    End If

                                    'Check for Milestone - Double Doubles
                                    If (mStats(idx, idy).Points >= 10) Then
                                        tmpperfdbl = tmpperfdbl + 1
                                    End If
                                    If (mStats(idx, idy).ORebs + mStats(idx, idy).DRebs >= 10) Then
                                        tmpperfdbl = tmpperfdbl + 1
                                    End If
                                    If (mStats(idx, idy).Assists >= 10) Then
                                        tmpperfdbl = tmpperfdbl + 1
                                    End If
                                    If (mStats(idx, idy).Steals >= 10) Then
                                        tmpperfdbl = tmpperfdbl + 1
                                    End If
                                    If (mStats(idx, idy).Blocks >= 10) Then
                                        tmpperfdbl = tmpperfdbl + 1
                                    End If
                                    If tmpperfdbl = 2 Then
                                    ElseIf tmpperfdbl >= 3 Then
                                    End If

                                    For x = 1 To 16
                                        .SetFGLocA(.GetFGLocA(x) + mStats(idx, idy).FGLocA(x), x)
                                        .SetFGLocM(.GetFGLocM(x) + mStats(idx, idy).FGLocM(x), x)
                                    Next x

                                    'advanced statistics
                                    .Touches = .Touches + mStats(idx, idy).Touches
                                    .OnFloor = .OnFloor + mStats(idx, idy).OnFloor
                                    .OffFloor = .OffFloor + mStats(idx, idy).OffFloor
                                    .DrivesFaced = .DrivesFaced + mStats(idx, idy).DrivesFaced
                                    .DrivesStopped = .DrivesStopped + mStats(idx, idy).DrivesStopped
                                    .ShotsFaced = .ShotsFaced + mStats(idx, idy).ShotsFaced
                                    .PointsAllowed = .PointsAllowed + mStats(idx, idy).PointsAllowed
                                    .TOForced = .TOForced + mStats(idx, idy).TOForced
                                    .Charges = .Charges + mStats(idx, idy).Charges
                                    .Techs = .Techs + mStats(idx, idy).Techs

                                    ' In these games, weekly and monthly scores count only for
                                    ' players whose own team ID is above 32.
                                    If PlayerList.Item(mPlayers(idx, idy).PlayerID).TeamID > 32 Then
                                        PlayerList.Item(mPlayers(idx, idy).PlayerID).WeekScore = PlayerList.Item(mPlayers(idx, idy).PlayerID).WeekScore + ((mStats(idx, idy).Points * 2) + mStats(idx, idy).Assists + mStats(idx, idy).ORebs + mStats(idx, idy).DRebs + (mStats(idx, idy).Steals * 2) + (mStats(idx, idy).Blocks * 2))
                                        PlayerList.Item(mPlayers(idx, idy).PlayerID).MonthScore = PlayerList.Item(mPlayers(idx, idy).PlayerID).MonthScore + ((mStats(idx, idy).Points * 2) + mStats(idx, idy).Assists + mStats(idx, idy).ORebs + mStats(idx, idy).DRebs + (mStats(idx, idy).Steals * 2) + (mStats(idx, idy).Blocks * 2))
                                    End If
                                End With
                            End If
                        Next idy
                    Next idx
                End If


                'update coaches' records
                If GameType <> 5 Then
                    ' Coach records use a tier slot chosen from HomeID alone: 1 for 32 or below, 2
                    ' for 33 to 64, and 3 above. Both the home and the visiting coach are booked
                    ' in that slot.
                    If (HomeID <= 32) Then
                        If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                            ' SetWins and SetLosses take the new count first and the slot second,
                            ' and each team's coach is found through GetCoachID(1).
                            NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).SetWins(NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).GetWins(1) + 1, 1)
                            NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).SetLosses(NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).GetLosses(1) + 1, 1)
                        Else
                            NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).SetWins(NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).GetWins(1) + 1, 1)
                            NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).SetLosses(NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).GetLosses(1) + 1, 1)
                        End If
                    ElseIf (HomeID <= 64) Then
                        If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                            ' For example, a home ID of 40 books both coaches in slot 2, whatever
                            ' the visitor's ID.
                            NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).SetWins(NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).GetWins(2) + 1, 2)
                            NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).SetLosses(NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).GetLosses(2) + 1, 2)
                        Else
                            NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).SetWins(NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).GetWins(2) + 1, 2)
                            NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).SetLosses(NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).GetLosses(2) + 1, 2)
                        End If
                    Else
                        If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                            NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).SetWins(NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).GetWins(3) + 1, 3)
                            NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).SetLosses(NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).GetLosses(3) + 1, 3)
                        Else
                            NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).SetWins(NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).GetWins(3) + 1, 3)
                            NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).SetLosses(NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).GetLosses(3) + 1, 3)
                        End If
                    End If
                    ' CheckForRecords and UpdateTeamStats run before the wins and losses below are
                    ' added, so any standings they read still show the pre-game record.
                    CheckForRecords()

                    'update team stats
                    UpdateTeamStats()

                    ' Home wins only on a strictly higher score. A tie is booked as a visitor win
                    ' here, in the coach records above and in the conference records below.
                    If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                        ' Overall wins and losses and the home and away splits are booked
                        ' together, so a home win gives the visitor an away loss.
                        TeamList.Item(mTeam(0).TeamID).Wins = TeamList.Item(mTeam(0).TeamID).Wins + 1
                        TeamList.Item(mTeam(1).TeamID).Losses = TeamList.Item(mTeam(1).TeamID).Losses + 1
                        TeamList.Item(mTeam(0).TeamID).HomeWins = TeamList.Item(mTeam(0).TeamID).HomeWins + 1
                        TeamList.Item(mTeam(1).TeamID).AwayLosses = TeamList.Item(mTeam(1).TeamID).AwayLosses + 1

                        ' Head-to-head counts are keyed by the opponent's team ID, as in
                        ' SetvsTeamW(count, opponent).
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

                    ' WinPct is stored per thousand. For example, 30 wins and 20 losses give 600.
                    ' The denominator cannot be 0 because one of the two was just incremented.
                    ' This value feeds the attendance bands above in later games.
                    TeamList.Item(mTeam(0).TeamID).WinPct = (TeamList.Item(mTeam(0).TeamID).Wins / (TeamList.Item(mTeam(0).TeamID).Wins + TeamList.Item(mTeam(0).TeamID).Losses)) * 1000
                    TeamList.Item(mTeam(1).TeamID).WinPct = (TeamList.Item(mTeam(1).TeamID).Wins / (TeamList.Item(mTeam(1).TeamID).Wins + TeamList.Item(mTeam(1).TeamID).Losses)) * 1000
                    ' GamesPlayed rises by one for both teams, whoever won.
                    TeamList.Item(mTeam(0).TeamID).GamesPlayed = TeamList.Item(mTeam(0).TeamID).GamesPlayed + 1
                    TeamList.Item(mTeam(1).TeamID).GamesPlayed = TeamList.Item(mTeam(1).TeamID).GamesPlayed + 1

                    'set conference records
                    If (GameType < 5) Then
                        ' For types below 5, a conference result is booked only when both teams
                        ' share a ConferenceID. A division result is booked only inside that case,
                        ' when DivisionID also matches.
                        If TeamList.Item(mTeam(0).TeamID).ConferenceID = TeamList.Item(mTeam(1).TeamID).ConferenceID Then
                            If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                                TeamList.Item(mTeam(0).TeamID).ConfWins = TeamList.Item(mTeam(0).TeamID).ConfWins + 1
                                TeamList.Item(mTeam(1).TeamID).ConfLosses = TeamList.Item(mTeam(1).TeamID).ConfLosses + 1
                            Else
                                TeamList.Item(mTeam(1).TeamID).ConfWins = TeamList.Item(mTeam(1).TeamID).ConfWins + 1
                                TeamList.Item(mTeam(0).TeamID).ConfLosses = TeamList.Item(mTeam(0).TeamID).ConfLosses + 1
                            End If
                            If (TeamList.Item(mTeam(0).TeamID).DivisionID = TeamList.Item(mTeam(1).TeamID).DivisionID) Then
                                If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                                    TeamList.Item(mTeam(0).TeamID).DivWins = TeamList.Item(mTeam(0).TeamID).DivWins + 1
                                    TeamList.Item(mTeam(1).TeamID).DivLosses = TeamList.Item(mTeam(1).TeamID).DivLosses + 1
                                Else
                                    TeamList.Item(mTeam(1).TeamID).DivWins = TeamList.Item(mTeam(1).TeamID).DivWins + 1
                                    TeamList.Item(mTeam(0).TeamID).DivLosses = TeamList.Item(mTeam(0).TeamID).DivLosses + 1
                                End If
                            End If
                        End If
                    ElseIf (GameType = 7 Or GameType = 10) Then
                        ' Types 7 and 10 count as division results, and types 8 and 11 as
                        ' conference results, without comparing either team's IDs.
                        If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                            TeamList.Item(mTeam(0).TeamID).DivWins = TeamList.Item(mTeam(0).TeamID).DivWins + 1
                            TeamList.Item(mTeam(1).TeamID).DivLosses = TeamList.Item(mTeam(1).TeamID).DivLosses + 1
                        Else
                            TeamList.Item(mTeam(1).TeamID).DivWins = TeamList.Item(mTeam(1).TeamID).DivWins + 1
                            TeamList.Item(mTeam(0).TeamID).DivLosses = TeamList.Item(mTeam(0).TeamID).DivLosses + 1
                        End If
                    ElseIf (GameType = 8 Or GameType = 11) Then
                        If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                            TeamList.Item(mTeam(0).TeamID).ConfWins = TeamList.Item(mTeam(0).TeamID).ConfWins + 1
                            TeamList.Item(mTeam(1).TeamID).ConfLosses = TeamList.Item(mTeam(1).TeamID).ConfLosses + 1
                        Else
                            TeamList.Item(mTeam(1).TeamID).ConfWins = TeamList.Item(mTeam(1).TeamID).ConfWins + 1
                            TeamList.Item(mTeam(0).TeamID).ConfLosses = TeamList.Item(mTeam(0).TeamID).ConfLosses + 1
                        End If
                    End If

                Else 'Summer League Games
                    ' Summer League results go only to SummerTeamList; TeamList, coach records,
                    ' WinPct and GamesPlayed are left as they are.
                    If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                        SummerTeamList.Item(mTeam(0).TeamID).Wins = SummerTeamList.Item(mTeam(0).TeamID).Wins + 1
                        SummerTeamList.Item(mTeam(1).TeamID).Losses = SummerTeamList.Item(mTeam(1).TeamID).Losses + 1
                    Else
                        SummerTeamList.Item(mTeam(1).TeamID).Wins = SummerTeamList.Item(mTeam(1).TeamID).Wins + 1
                        SummerTeamList.Item(mTeam(0).TeamID).Losses = SummerTeamList.Item(mTeam(0).TeamID).Losses + 1
                    End If
                End If

                'Update game stat for playoff games in the games table
            ElseIf (GameType = 2 Or GameType = 4 Or GameType = 9 Or GameType = 12) Then
                'update player stats
                PlayerList.Item(tempID).PlayerOfGame = PlayerList.Item(tempID).PlayerOfGame + 1
                Select Case League.SeasonID
                    Case Is <= 1998
                        WeeksToTrade = 16
                    Case Is = 1999
                        WeeksToTrade = 13
                    Case Else
                        WeeksToTrade = 19
                End Select

                'update playoff player stats
                If League.GameDate >= 299 Then
                    ' Playoff types 2, 4, 9 and 12 add to PlayerOfGame for tempID first, whatever
                    ' the date. Stats and series results post only from date 299 on. Dates 297 and
                    ' 298 settle seeds below, and any other earlier date makes no further stat,
                    ' record or seed change in this branch.
                    For idx = 0 To 1
                        For idy = 1 To 12

                            ' Playoff stats go to PlayoffStatsList, and weekly or monthly counters
                            ' are not touched. Double-doubles still add to the player's running
                            ' totals.
                            With PlayoffStatsList.Item(mPlayers(idx, idy).PlayerID)
                                ' As in the regular-season branch, the counter restarts at 0 for
                                ' each player.
                                Dim tmpperfdbl As Integer = 0
                                ' Minutes use the same half-minute rounding, and WeekG and MonthG
                                ' are not touched on this path.
                                If (mStats(idx, idy).SecondsPlayed > 0) Then
                                    mStats(idx, idy).GamesPlayedIn = 1
                                    'Sum minutes from SecondsPlayed, with logic applied to check for <30 or >=30 seconds
                                    If (mStats(idx, idy).SecondsPlayed > 60) Then
                                        .Minutes = .Minutes + Int(mStats(idx, idy).SecondsPlayed / 60)
                                        If (((mStats(idx, idy).SecondsPlayed - (Int(mStats(idx, idy).SecondsPlayed / 60) * 60)) >= (1800 / 60))) Then
                                            .Minutes = .Minutes + 1
                                        End If
                                    Else
                                        .Minutes = .Minutes + 1
                                    End If
                                End If
                                .G = .G + mStats(idx, idy).GamesPlayedIn
                                .GS = .GS + mStats(idx, idy).GamesStarted
                                .FGA = .FGA + mStats(idx, idy).FGA
                                .FGM = .FGM + mStats(idx, idy).FGM
                                If (.FGA > 0) Then .FGPct = .FGM / .FGA
                                .FTA = .FTA + mStats(idx, idy).FTA
                                .FTM = .FTM + mStats(idx, idy).FTM
                                If .FTA > 0 Then .FTPct = .FTM / .FTA
                                .FG3PA = .FG3PA + mStats(idx, idy).FGA3
                                .FG3PM = .FG3PM + mStats(idx, idy).FGM3
                                If (.FG3PA > 0) Then .FG3PPct = .FG3PM / .FG3PA

                                .Points = .Points + mStats(idx, idy).Points
                                .Assists = .Assists + mStats(idx, idy).Assists
                                .ORebs = .ORebs + mStats(idx, idy).ORebs
                                .DRebs = .DRebs + mStats(idx, idy).DRebs
                                .Steals = .Steals + mStats(idx, idy).Steals
                                .Blocks = .Blocks + mStats(idx, idy).Blocks
                                .Turnovers = .Turnovers + mStats(idx, idy).Turnovers
                                .Fouls = .Fouls + mStats(idx, idy).Fouls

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

                                If (mStats(idx, idy).Fouls = 6) Then
                                    .DQ = .DQ + 1
                                End If

                                'Check for Milestone - Double Doubles
                                If (mStats(idx, idy).Points >= 10) Then
                                    tmpperfdbl = tmpperfdbl + 1
                                End If
                                If (mStats(idx, idy).ORebs + mStats(idx, idy).DRebs >= 10) Then
                                    tmpperfdbl = tmpperfdbl + 1
                                End If
                                If (mStats(idx, idy).Assists >= 10) Then
                                    tmpperfdbl = tmpperfdbl + 1
                                End If
                                If (mStats(idx, idy).Steals >= 10) Then
                                    tmpperfdbl = tmpperfdbl + 1
                                End If
                                If (mStats(idx, idy).Blocks >= 10) Then
                                    tmpperfdbl = tmpperfdbl + 1
                                End If
                                If tmpperfdbl = 2 Then
                                    .DoubleDoubles = .DoubleDoubles + 1
                                    PlayerList.Item(mPlayers(idx, idy).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(idx, idy).PlayerID).DoubleDoubles + 1
                                ElseIf tmpperfdbl >= 3 Then
                                    .DoubleDoubles = .DoubleDoubles + 1
                                    .TripleDoubles = .TripleDoubles + 1
                                    PlayerList.Item(mPlayers(idx, idy).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(idx, idy).PlayerID).DoubleDoubles + 1
                                    PlayerList.Item(mPlayers(idx, idy).PlayerID).TripleDoubles = PlayerList.Item(mPlayers(idx, idy).PlayerID).TripleDoubles + 1
                                End If

                                For x = 1 To 16
                                    .SetFGLocA(.GetFGLocA(x) + mStats(idx, idy).FGLocA(x), x)
                                    .SetFGLocM(.GetFGLocM(x) + mStats(idx, idy).FGLocM(x), x)
                                Next x

                                'advanced statistics
                                .Touches = .Touches + mStats(idx, idy).Touches
                                .OnFloor = .OnFloor + mStats(idx, idy).OnFloor
                                .OffFloor = .OffFloor + mStats(idx, idy).OffFloor
                                .DrivesFaced = .DrivesFaced + mStats(idx, idy).DrivesFaced
                                .DrivesStopped = .DrivesStopped + mStats(idx, idy).DrivesStopped
                                .ShotsFaced = .ShotsFaced + mStats(idx, idy).ShotsFaced
                                .PointsAllowed = .PointsAllowed + mStats(idx, idy).PointsAllowed
                                .TOForced = .TOForced + mStats(idx, idy).TOForced
                                .Charges = .Charges + mStats(idx, idy).Charges
                                .Techs = .Techs + mStats(idx, idy).Techs

                            End With
                        Next idy
                    Next idx

                    'updates team record
                    If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                        ' Each playoff result adds one to PlayoffWins or PlayoffLosses. The 4-win
                        ' test and the title checks below read these counts right after.
                        TeamList.Item(mTeam(0).TeamID).PlayoffWins = TeamList.Item(mTeam(0).TeamID).PlayoffWins + 1
                        TeamList.Item(mTeam(1).TeamID).PlayoffLosses = TeamList.Item(mTeam(1).TeamID).PlayoffLosses + 1
                    Else
                        TeamList.Item(mTeam(1).TeamID).PlayoffWins = TeamList.Item(mTeam(1).TeamID).PlayoffWins + 1
                        TeamList.Item(mTeam(0).TeamID).PlayoffLosses = TeamList.Item(mTeam(0).TeamID).PlayoffLosses + 1
                    End If
                    'test for series record 4-0, save the series results for display on news screen and playoff bracket
                    If (TeamList.Item(mTeam(0).TeamID).PlayoffWins = 4) Or (TeamList.Item(mTeam(1).TeamID).PlayoffWins = 4) Then
                        ' SavePlayoffRounds receives the home team ID first and the visitor ID
                        ' second, whichever side won.
                        SavePlayoffRounds(mTeam(0).TeamID, mTeam(1).TeamID)
                    End If

                    'increases championship count
                    If mTeam(0).TeamID <= 32 Then
                        ' dtsFound turns the date into a round number for each tier. For home IDs
                        ' up to 32, up to 310 is round 1, 311 to 324 round 2, 325 to 338 round 3,
                        ' and after 338 round 4. For example, date 330 gives 3.
                        If (League.GameDate <= 310) Then
                            dtsFound = 1
                        ElseIf (League.GameDate > 310) And (League.GameDate <= 324) Then
                            dtsFound = 2
                        ElseIf (League.GameDate > 324) And (League.GameDate <= 338) Then
                            dtsFound = 3
                        ElseIf (League.GameDate > 338) Then
                            dtsFound = 4
                        End If
                    ElseIf mTeam(0).TeamID <= 64 Then
                        ' For home IDs 33 to 64, up to 306 is round 1, 307 and 308 are round 2,
                        ' and later dates are round 3.
                        If (League.GameDate <= 306) Then
                            dtsFound = 1
                        ElseIf (League.GameDate <= 308) Then
                            dtsFound = 2
                        ElseIf (League.GameDate > 308) Then
                            dtsFound = 3
                        End If
                    Else
                        ' Higher home IDs have two rounds, split after date 339.
                        If (League.GameDate <= 339) Then
                            dtsFound = 1
                        ElseIf (League.GameDate > 339) Then
                            dtsFound = 2
                        End If
                    End If

                    ' From here idx and idy hold the home and visitor team IDs, not side and slot.
                    ' Teams up to League.NumTeams take their final round from the playoff format
                    ' string. The tier up to 64 uses round 3 and 2 wins, and the rest use round 2
                    ' and 3 wins.
                    idx = mTeam(0).TeamID
                    idy = mTeam(1).TeamID
                    ' A title is counted only in the final round of the league's playoff format:
                    ' round 2 for "7-7", 3 for "7-7-7" and 4 for "7-7-7-7". It goes to whichever
                    ' side has reached 4 wins, and the home side is checked first.
                    If idx <= League.NumTeams Then
                        If (League.GetPlayoffType = "7-7") Then
                            If dtsFound = 2 Then
                                If TeamList.Item(idx).PlayoffWins = 4 Then
                                    TeamList.Item(idx).TeamChampionships = TeamList.Item(idx).TeamChampionships + 1
                                    ' Fan percent doubles and is capped at 100. For example, 45
                                    ' becomes 90 and 60 becomes 100.
                                    TeamList.Item(idx).TeamFansPct = TeamList.Item(idx).TeamFansPct * 2
                                    If TeamList.Item(idx).TeamFansPct > 100 Then
                                        TeamList.Item(idx).TeamFansPct = 100
                                    End If
                                    ' The coach's title slot follows the team tier: slot 1 for
                                    ' teams 1 to 32, slot 2 for 33 to 64, slot 3 above 64.
                                    If idx <= 32 Then
                                        NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).GetTitles(1) + 1, 1)
                                    ElseIf (idx <= 64) Then
                                        NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).GetTitles(2) + 1, 2)
                                    Else
                                        NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).GetTitles(3) + 1, 3)
                                    End If
                                    ' Every player on the current roster is credited, whether or
                                    ' not they played in this game.
                                    For i = 1 To TeamList.Item(idx).NumPlayers
                                        PlayerList.Item(TeamList.Item(idx).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(idx).GetCurrentPlayers(i)).TitlesWon + 1
                                    Next i
                                    ' The team's GM is credited with one title as well.
                                    NonPlayerList.Item(TeamList.Item(idx).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(idx).GMID).GMTitles + 1
                                    ' UpdateDB takes the champion first and the opponent second.
                                    ' The mirrored branches swap the arguments to keep that order.
                                    UpdateDB(idx, idy)
                                ElseIf TeamList.Item(idy).PlayoffWins = 4 Then
                                    TeamList.Item(idy).TeamChampionships = TeamList.Item(idy).TeamChampionships + 1
                                    TeamList.Item(idy).TeamFansPct = TeamList.Item(idy).TeamFansPct * 2
                                    If TeamList.Item(idy).TeamFansPct > 100 Then
                                        TeamList.Item(idy).TeamFansPct = 100
                                    End If
                                    If idy <= 32 Then
                                        NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).GetTitles(1) + 1, 1)
                                    ElseIf (idy <= 64) Then
                                        NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).GetTitles(2) + 1, 2)
                                    Else
                                        NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).GetTitles(3) + 1, 3)
                                    End If
                                    For i = 1 To TeamList.Item(idy).NumPlayers
                                        PlayerList.Item(TeamList.Item(idy).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(idy).GetCurrentPlayers(i)).TitlesWon + 1
                                    Next i
                                    NonPlayerList.Item(TeamList.Item(idy).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(idy).GMID).GMTitles + 1
                                    UpdateDB(idy, idx)
                                End If
                            End If
                        ElseIf (League.GetPlayoffType = "7-7-7") Then
                            If dtsFound = 3 Then
                                If TeamList.Item(idx).PlayoffWins = 4 Then
                                    TeamList.Item(idx).TeamChampionships = TeamList.Item(idx).TeamChampionships + 1
                                    TeamList.Item(idx).TeamFansPct = TeamList.Item(idx).TeamFansPct * 2
                                    If TeamList.Item(idx).TeamFansPct > 100 Then
                                        TeamList.Item(idx).TeamFansPct = 100
                                    End If
                                    If idx <= 32 Then
                                        NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).GetTitles(1) + 1, 1)
                                    ElseIf (idx <= 64) Then
                                        NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).GetTitles(2) + 1, 2)
                                    Else
                                        NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).GetTitles(3) + 1, 3)
                                    End If
                                    ' The roster size is read once before the loop starts.
                                    Dim tnumplayers As Integer = TeamList.Item(idx).NumPlayers
                                    For i = 1 To tnumplayers
                                        PlayerList.Item(TeamList.Item(idx).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(idx).GetCurrentPlayers(i)).TitlesWon + 1
                                    Next i
                                    NonPlayerList.Item(TeamList.Item(idx).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(idx).GMID).GMTitles + 1
                                    UpdateDB(idx, idy)
                                ElseIf TeamList.Item(idy).PlayoffWins = 4 Then
                                    TeamList.Item(idy).TeamChampionships = TeamList.Item(idy).TeamChampionships + 1
                                    TeamList.Item(idy).TeamFansPct = TeamList.Item(idy).TeamFansPct * 2
                                    If TeamList.Item(idy).TeamFansPct > 100 Then
                                        TeamList.Item(idy).TeamFansPct = 100
                                    End If
                                    If idy <= 32 Then
                                        NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).GetTitles(1) + 1, 1)
                                    ElseIf (idy <= 64) Then
                                        NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).GetTitles(2) + 1, 2)
                                    Else
                                        NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).GetTitles(3) + 1, 3)
                                    End If
                                    Dim tnumplayers As Integer = TeamList.Item(idy).NumPlayers
                                    For i = 1 To tnumplayers
                                        PlayerList.Item(TeamList.Item(idy).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(idy).GetCurrentPlayers(i)).TitlesWon + 1
                                    Next i
                                    NonPlayerList.Item(TeamList.Item(idy).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(idy).GMID).GMTitles + 1
                                    UpdateDB(idy, idx)
                                End If
                            End If
                        ElseIf (League.GetPlayoffType = "7-7-7-7") Then
                            If dtsFound = 4 Then
                                If TeamList.Item(idx).PlayoffWins = 4 Then
                                    TeamList.Item(idx).TeamChampionships = TeamList.Item(idx).TeamChampionships + 1
                                    TeamList.Item(idx).TeamFansPct = TeamList.Item(idx).TeamFansPct * 2
                                    If TeamList.Item(idx).TeamFansPct > 100 Then
                                        TeamList.Item(idx).TeamFansPct = 100
                                    End If
                                    If idx <= 32 Then
                                        NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).GetTitles(1) + 1, 1)
                                    ElseIf (idx <= 64) Then
                                        NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).GetTitles(2) + 1, 2)
                                    Else
                                        NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).GetTitles(3) + 1, 3)
                                    End If
                                    Dim tnumplayers As Integer = TeamList.Item(idx).NumPlayers
                                    For i = 1 To tnumplayers
                                        PlayerList.Item(TeamList.Item(idx).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(idx).GetCurrentPlayers(i)).TitlesWon + 1
                                    Next i
                                    NonPlayerList.Item(TeamList.Item(idx).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(idx).GMID).GMTitles + 1
                                    UpdateDB(idx, idy)
                                ElseIf TeamList.Item(idy).PlayoffWins = 4 Then
                                    TeamList.Item(idy).TeamChampionships = TeamList.Item(idy).TeamChampionships + 1
                                    TeamList.Item(idy).TeamFansPct = TeamList.Item(idy).TeamFansPct * 2
                                    If TeamList.Item(idy).TeamFansPct > 100 Then
                                        TeamList.Item(idy).TeamFansPct = 100
                                    End If
                                    If idy <= 32 Then
                                        NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).GetTitles(1) + 1, 1)
                                    ElseIf (idy <= 64) Then
                                        NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).GetTitles(2) + 1, 2)
                                    Else
                                        NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).GetTitles(3) + 1, 3)
                                    End If

                                    Dim tnumplayers As Integer = TeamList.Item(idy).NumPlayers
                                    For i = 1 To tnumplayers
                                        PlayerList.Item(TeamList.Item(idy).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(idy).GetCurrentPlayers(i)).TitlesWon + 1
                                    Next i
                                    NonPlayerList.Item(TeamList.Item(idy).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(idy).GMID).GMTitles + 1
                                    UpdateDB(idy, idx)
                                End If
                            End If
                        End If
                    ElseIf (idx <= 64) Then
                        ' In this tier a title comes in round 3 on reaching 2 wins. Coach slot 2
                        ' is always used here, and fan percent is not changed.
                        If (dtsFound = 3) Then
                            If (TeamList.Item(idx).PlayoffWins = 2) Then
                                TeamList.Item(idx).TeamChampionships = TeamList.Item(idx).TeamChampionships + 1
                                NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).GetTitles(2) + 1, 2)
                                For i = 1 To TeamList.Item(idx).NumPlayers
                                    PlayerList.Item(TeamList.Item(idx).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(idx).GetCurrentPlayers(i)).TitlesWon + 1
                                Next i
                                NonPlayerList.Item(TeamList.Item(idx).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(idx).GMID).GMTitles + 1
                                UpdateDB(idx, idy)
                            ElseIf TeamList.Item(idy).PlayoffWins = 2 Then
                                TeamList.Item(idy).TeamChampionships = TeamList.Item(idy).TeamChampionships + 1
                                NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).GetTitles(2) + 1, 2)
                                For i = 1 To TeamList.Item(idy).NumPlayers
                                    PlayerList.Item(TeamList.Item(idy).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(idy).GetCurrentPlayers(i)).TitlesWon + 1
                                Next i
                                NonPlayerList.Item(TeamList.Item(idy).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(idy).GMID).GMTitles + 1
                                UpdateDB(idy, idx)
                            End If
                        End If
                    Else 'idx <= 96
                        ' The remaining tier wins a title in round 2 on reaching 3 wins, with
                        ' coach slot 3 credited and no fan percent change.
                        If (dtsFound = 2) Then
                            If (TeamList.Item(idx).PlayoffWins = 3) Then
                                TeamList.Item(idx).TeamChampionships = TeamList.Item(idx).TeamChampionships + 1
                                NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idx).GetCoachID(1)).GetTitles(3) + 1, 3)
                                For i = 1 To TeamList.Item(idx).NumPlayers
                                    PlayerList.Item(TeamList.Item(idx).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(idx).GetCurrentPlayers(i)).TitlesWon + 1
                                Next i
                                NonPlayerList.Item(TeamList.Item(idx).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(idx).GMID).GMTitles + 1
                                UpdateDB(idx, idy)
                            ElseIf TeamList.Item(idy).PlayoffWins = 3 Then
                                TeamList.Item(idy).TeamChampionships = TeamList.Item(idy).TeamChampionships + 1
                                NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).SetTitles(NonPlayerList.Item(TeamList.Item(idy).GetCoachID(1)).GetTitles(3) + 1, 3)
                                For i = 1 To TeamList.Item(idy).NumPlayers
                                    PlayerList.Item(TeamList.Item(idy).GetCurrentPlayers(i)).TitlesWon = PlayerList.Item(TeamList.Item(idy).GetCurrentPlayers(i)).TitlesWon + 1
                                Next i
                                NonPlayerList.Item(TeamList.Item(idy).GMID).GMTitles = NonPlayerList.Item(TeamList.Item(idy).GMID).GMTitles + 1
                                UpdateDB(idy, idx)
                            End If
                        End If
                    End If
                ElseIf League.GameDate = 297 Then
                    ' On date 297 the outcome matters only when the home team's seed is 70 or 90.
                    ' With 70, the winner takes seed 7 and the loser keeps its seed. With 90, the
                    ' loser's seed is set to 0 and the winner's is left alone. A level score
                    ' counts as a visitor win.
                    If (mWorking.ScoreHome > mWorking.ScoreAway) Then 'home team wins
                        If TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 70 Then 'won play-in, goes to east round
                            TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 7
                        ElseIf TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 90 Then
                            TeamList.Item(mTeam(1).TeamID).PlayoffSeed = 0
                        End If
                    Else 'Visitor team wins
                        If TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 70 Then 'won play-in
                            TeamList.Item(mTeam(1).TeamID).PlayoffSeed = 7
                        ElseIf TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 90 Then
                            TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 0
                        End If
                    End If
                ElseIf League.GameDate = 298 Then 'west play-in
                    ' On date 298 the winner gets seed 8 and the loser 0; a level score counts as
                    ' a visitor win.
                    If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                        TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 8
                        TeamList.Item(mTeam(1).TeamID).PlayoffSeed = 0
                    Else
                        TeamList.Item(mTeam(0).TeamID).PlayoffSeed = 0
                        TeamList.Item(mTeam(1).TeamID).PlayoffSeed = 8
                    End If
                End If

            End If

            ' This flag is set only after every update above has run. An error partway through
            ' leaves it False, and a later call would apply the earlier increments again.
            mWorking.EndGameCalled = True

            ' And binds tighter than Or, so this reads as types 1 to 4 or types 7 to 12. Summer
            ' League (5) and exhibition games (6) get no story.
            If GameType > 0 And GameType <= 4 Or GameType >= 7 And GameType <= 12 Then
                ' The parentheses around League.GameDate pass a copy, so even a ByRef parameter
                ' cannot change the league date.
                MakeGameStory((League.GameDate), GamePlayedID)
            End If

            ' Progress is set to 1 on the early-exit path too, so callers see it whichever path
            ' ran.
            g_iProgress = 1
        End If

    End Sub


End Class
