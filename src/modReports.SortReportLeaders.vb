' Builds a top-ten leader board for one statistic in one league. For each player index it takes
' the stats record for the chosen league, filters it, and passes the player's ID and the statistic
' as a fixed-width string to a sorted list. The record comes from the current-season list filtered
' by team ID range, or from the D-League list unfiltered. Some statistics also need a minimum
' volume or playing time before the player is added. After sorting, the list is read from its last
' entry backward into slots 1 to 10 of the caller's array. The stats lists are read by the same
' index as PlayerList, so they must line up entry for entry.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modReports
    ''' <summary>
    ''' sPlayerList must allow index 10, and slot 0 is never written. An sType matching none of the
    ''' branches adds nothing, so the array comes back fully cleared. Any iLeague other than NBA or
    ''' DLeague falls to the final branch.
    ''' </summary>
    Public Sub SortReportLeaders(ByRef sType As String, ByRef sPlayerList() As String, ByRef iLeague As Integer)

        Dim i As Integer
        Dim j As Integer
        ' A new list is made on every call, so leaders from an earlier call cannot carry over.
        Dim SortedPlayers As New clsSortedList

        ' Every element, including slot 0 and any slot past 10, is set to Nothing. Slots left
        ' unfilled when fewer than ten players qualify therefore stay Nothing.
        Array.Clear(sPlayerList, 0, sPlayerList.Length)

        SortedPlayers.Clear()

        ' NBA leaders come from CurrentStatsList, restricted to team IDs of 64 or less, which also
        ' takes in 0 and negative IDs.
        If iLeague = eLeagues.NBA Then
            j = 1
            ' PlayerList and the stats list are both read from index 1 to Count. A stats list
            ' shorter than PlayerList would fail on the Item call.
            For i = 1 To PlayerList.Count

                ' VB's And evaluates both operands, so PlayerList.Item(i) is read even when G is
                ' 0. Requiring G > 0 keeps players with no games off every board.
                If CurrentStatsList.Item(i).G > 0 And PlayerList.Item(i).TeamID <= 64 Then
                    With CurrentStatsList.Item(i)
                        If sType = "Games" Then
                            ' Zero padding gives each value a fixed width, so text order matches
                            ' numeric order: 98 becomes "0098" and 120 becomes "0120". A value
                            ' wider than its mask gets extra digits, so 12345 points becomes
                            ' "12345", and the widths hold order only up to 99, 999 or 9999.
                            SortedPlayers.Add(.PlayerID, VB.Format(.G, "00"))
                        ElseIf sType = "Points" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.Points, "0000"))
                        ElseIf sType = "Assists" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.Assists, "0000"))
                        ElseIf sType = "Rebounds" Then
                            ' Total rebounds is the sum of offensive and defensive rebounds, e.g.
                            ' 40 + 110 gives "0150".
                            SortedPlayers.Add(.PlayerID, VB.Format(.ORebs + .DRebs, "0000"))
                        ElseIf sType = "Blocks" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.Blocks, "000"))
                        ElseIf sType = "Steals" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.Steals, "000"))
                        ElseIf sType = "FGM" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.FGM, "000"))
                        ElseIf sType = "3PM" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.FG3PM, "000"))
                        ElseIf sType = "FTM" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.FTM, "000"))
                        ElseIf sType = "Turnovers" Then
                            ' Turnover totals only count players averaging more than 10 minutes,
                            ' so 9.8 MPG is left out while 10.1 is included.
                            If .MPG > 10 Then
                                SortedPlayers.Add(.PlayerID, VB.Format(.Turnovers, "000"))
                            End If
                        ElseIf sType = "DD" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.DoubleDoubles, "00"))
                        ElseIf sType = "TD" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.TripleDoubles, "00"))
                        ElseIf sType = "MPG" Then
                            ' "00.0" pads to two whole digits and rounds to one decimal, e.g. 7.26
                            ' becomes "07.3". An average of 100 or more gets a third digit.
                            SortedPlayers.Add(.PlayerID, VB.Format(.MPG, "00.0"))
                        ElseIf sType = "PPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.PPG, "00.0"))
                        ElseIf sType = "APG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.APG, "00.0"))
                        ElseIf sType = "RPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.RPG, "00.0"))
                        ElseIf sType = "BPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.BPG, "00.0"))
                        ElseIf sType = "SPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.SPG, "00.0"))
                        ElseIf sType = "FG%" Then
                            ' Players with team ID 1 to 32 must beat a threshold based on their
                            ' team's games played. The team is looked up in TeamList by its ID as
                            ' text, e.g. 7 becomes "7". Other IDs up to 64 use the player's own
                            ' game count.
                            If PlayerList.Item(i).TeamID > 0 And PlayerList.Item(i).TeamID <= 32 Then
                                ' FG% needs more than four made field goals per game: with 20 team
                                ' games, 80 makes is not enough and 81 qualifies.
                                If .FGM > (4 * TeamList.Item(CStr(PlayerList.Item(i).TeamID)).GamesPlayed) Then
                                    SortedPlayers.Add(.PlayerID, VB.Format(.FGPct, "0.000"))
                                End If
                            Else
                                If .FGM > (4 * .G) Then
                                    SortedPlayers.Add(.PlayerID, VB.Format(.FGPct, "0.000"))
                                End If
                            End If
                        ElseIf sType = "3P%" Then
                            If PlayerList.Item(i).TeamID > 0 And PlayerList.Item(i).TeamID <= 32 Then
                                ' 3P% needs more made threes than games, e.g. 21 makes over 20
                                ' games.
                                If .FG3PM > TeamList.Item(CStr(PlayerList.Item(i).TeamID)).GamesPlayed Then
                                    SortedPlayers.Add(.PlayerID, VB.Format(.FG3PPct, "0.000"))
                                End If
                            Else
                                If .FG3PM > .G Then
                                    SortedPlayers.Add(.PlayerID, VB.Format(.FG3PPct, "0.000"))
                                End If
                            End If
                        ElseIf sType = "FT%" Then
                            If PlayerList.Item(i).TeamID > 0 And PlayerList.Item(i).TeamID <= 32 Then
                                ' FT% needs more than two made free throws per game, e.g. 41 makes
                                ' over 20 games.
                                If .FTM > (2 * TeamList.Item(CStr(PlayerList.Item(i).TeamID)).GamesPlayed) Then
                                    SortedPlayers.Add(.PlayerID, VB.Format(.FTPct, "0.000"))
                                End If
                            Else
                                If .FTM > (2 * .G) Then
                                    SortedPlayers.Add(.PlayerID, VB.Format(.FTPct, "0.000"))
                                End If
                            End If
                        ElseIf sType = "TOPG" Then
                            ' Turnovers per game uses the same floor of more than 10 minutes per
                            ' game as the turnover total.
                            If .MPG > 10 Then
                                SortedPlayers.Add(.PlayerID, VB.Format(.TOPG, "00.0"))
                            End If

                        End If

                    End With

                    j = j + 1
                End If
            Next i
        ElseIf iLeague = eLeagues.DLeague Then
            ' D-League leaders come from DLeagueStatsList with no team ID filter. Every percentage
            ' threshold here uses the player's own games.
            j = 1
            For i = 1 To PlayerList.Count

                ' Unlike the other branches, this test reads only the D-League record, so a
                ' player's team does not affect eligibility.
                If DLeagueStatsList.Item(i).G > 0 Then
                    With DLeagueStatsList.Item(i)
                        If sType = "Games" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.G, "00"))
                        ElseIf sType = "Points" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.Points, "0000"))
                        ElseIf sType = "Assists" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.Assists, "0000"))
                        ElseIf sType = "Rebounds" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.ORebs + .DRebs, "0000"))
                        ElseIf sType = "Blocks" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.Blocks, "000"))
                        ElseIf sType = "Steals" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.Steals, "000"))
                        ElseIf sType = "FGM" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.FGM, "000"))
                        ElseIf sType = "3PM" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.FG3PM, "000"))
                        ElseIf sType = "FTM" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.FTM, "000"))
                        ElseIf sType = "Turnovers" Then
                            If .MPG > 10 Then
                                SortedPlayers.Add(.PlayerID, VB.Format(.Turnovers, "000"))
                            End If
                        ElseIf sType = "DD" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.DoubleDoubles, "00"))
                        ElseIf sType = "TD" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.TripleDoubles, "00"))
                        ElseIf sType = "MPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.MPG, "00.0"))
                        ElseIf sType = "PPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.PPG, "00.0"))
                        ElseIf sType = "APG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.APG, "00.0"))
                        ElseIf sType = "RPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.RPG, "00.0"))
                        ElseIf sType = "BPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.BPG, "00.0"))
                        ElseIf sType = "SPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.SPG, "00.0"))
                        ElseIf sType = "FG%" Then
                            ' With 10 games played, at least 41 made field goals are needed to
                            ' appear.
                            If .FGM > (4 * .G) Then
                                SortedPlayers.Add(.PlayerID, VB.Format(.FGPct, "0.000"))
                            End If
                        ElseIf sType = "3P%" Then
                            If .FG3PM > .G Then
                                SortedPlayers.Add(.PlayerID, VB.Format(.FG3PPct, "0.000"))
                            End If
                        ElseIf sType = "FT%" Then
                            If .FTM > (2 * .G) Then
                                SortedPlayers.Add(.PlayerID, VB.Format(.FTPct, "0.000"))
                            End If
                        ElseIf sType = "TOPG" Then
                            If .MPG > 10 Then
                                SortedPlayers.Add(.PlayerID, VB.Format(.TOPG, "00.0"))
                            End If

                        End If

                    End With

                    j = j + 1
                End If
            Next i
        Else
            ' Any league value that is neither NBA nor DLeague lands here. It reads the
            ' current-season stats of players whose team ID is 65 to 136.
            j = 1
            For i = 1 To PlayerList.Count


                ' Team ID 64 is excluded and 136 is included.
                If CurrentStatsList.Item(i).G > 0 And PlayerList.Item(i).TeamID > 64 And PlayerList.Item(i).TeamID <= 136 Then

                    With CurrentStatsList.Item(i)

                        If sType = "Games" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.G, "00"))
                        ElseIf sType = "Points" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.Points, "0000"))
                        ElseIf sType = "Assists" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.Assists, "0000"))
                        ElseIf sType = "Rebounds" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.ORebs + .DRebs, "0000"))
                        ElseIf sType = "Blocks" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.Blocks, "000"))
                        ElseIf sType = "Steals" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.Steals, "000"))
                        ElseIf sType = "FGM" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.FGM, "000"))
                        ElseIf sType = "3PM" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.FG3PM, "000"))
                        ElseIf sType = "FTM" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.FTM, "000"))
                        ElseIf sType = "Turnovers" Then
                            If .MPG > 10 Then
                                SortedPlayers.Add(.PlayerID, VB.Format(.Turnovers, "000"))
                            End If
                        ElseIf sType = "DD" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.DoubleDoubles, "00"))
                        ElseIf sType = "TD" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.TripleDoubles, "00"))
                        ElseIf sType = "MPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.MPG, "00.0"))
                        ElseIf sType = "PPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.PPG, "00.0"))
                        ElseIf sType = "APG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.APG, "00.0"))
                        ElseIf sType = "RPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.RPG, "00.0"))
                        ElseIf sType = "BPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.BPG, "00.0"))
                        ElseIf sType = "SPG" Then
                            SortedPlayers.Add(.PlayerID, VB.Format(.SPG, "00.0"))
                        ElseIf sType = "FG%" Then
                            ' TeamID is above 64 in this branch, so the 1-to-32 test cannot pass.
                            ' The player's own G is always used as the threshold base.
                            If PlayerList.Item(i).TeamID > 0 And PlayerList.Item(i).TeamID <= 32 Then
                                If .FGM > (4 * TeamList.Item(CStr(PlayerList.Item(i).TeamID)).GamesPlayed) Then
                                    SortedPlayers.Add(.PlayerID, VB.Format(.FGPct, "0.000"))
                                End If
                            Else
                                If .FGM > (4 * .G) Then
                                    SortedPlayers.Add(.PlayerID, VB.Format(.FGPct, "0.000"))
                                End If
                            End If
                        ElseIf sType = "3P%" Then
                            If PlayerList.Item(i).TeamID > 0 And PlayerList.Item(i).TeamID <= 32 Then
                                ' This team-based test cannot be reached here, for the same reason
                                ' as the FG% test.
                                If .FG3PM > TeamList.Item(CStr(PlayerList.Item(i).TeamID)).GamesPlayed Then
                                    SortedPlayers.Add(.PlayerID, VB.Format(.FG3PPct, "0.000"))
                                End If
                            Else
                                If .FG3PM > .G Then
                                    SortedPlayers.Add(.PlayerID, VB.Format(.FG3PPct, "0.000"))
                                End If
                            End If
                        ElseIf sType = "FT%" Then
                            If PlayerList.Item(i).TeamID > 0 And PlayerList.Item(i).TeamID <= 32 Then
                                If .FTM > (2 * TeamList.Item(CStr(PlayerList.Item(i).TeamID)).GamesPlayed) Then
                                    SortedPlayers.Add(.PlayerID, VB.Format(.FTPct, "0.000"))
                                End If
                            Else
                                ' Example: 15 games played requires at least 31 made free throws.
                                If .FTM > (2 * .G) Then
                                    SortedPlayers.Add(.PlayerID, VB.Format(.FTPct, "0.000"))
                                End If
                            End If
                        ElseIf sType = "TOPG" Then
                            If .MPG > 10 Then
                                SortedPlayers.Add(.PlayerID, VB.Format(.TOPG, "00.0"))
                            End If

                        End If

                    End With

                    j = j + 1
                End If
            Next i
        End If

        ' Pending window messages are processed before the sort so the interface can respond
        ' during the scan.
        Application.DoEvents()

        ' The ranking depends on the fixed-width strings built above. A mask that changes width
        ' for one statistic would put its values out of numeric order.
        SortedPlayers.Sort()

        ' Reading starts at the last sorted entry and moves toward the first, so the entry at
        ' position Count fills slot 1.
        i = SortedPlayers.Count
        For j = 1 To 10
            ' With fewer than ten entries the loop stops early, e.g. four entries fill slots 1 to
            ' 4 and slots 5 to 10 stay Nothing.
            If i < 1 Then Exit For
            ' Slot j receives the text form of the entry at position i, so slot 2 holds the entry
            ' at Count - 1.
            sPlayerList(j) = CStr(SortedPlayers.Item(i))
            i = i - 1
        Next j
    End Sub
End Module
