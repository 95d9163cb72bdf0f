''' <summary>
''' Builds the rosters for four summer teams (SummerTeamList entries 33 to 36) and picks the dunk
''' and three-point contest fields, writing one Awards row for every pick. Initialize fills the
''' private slot arrays with repeated greedy searches over PlayerList and CurrentStatsList, which
''' are read at the same index. It sets flags on each chosen player, then copies the arrays into the
''' summer teams, picks coaches and passes the teams to CRosterSummerSetup. Each search keeps the
''' best eligible player not already in the same array, so slots must be filled in ascending order
''' for the exclusion scans to see earlier picks. PlayerIDs are used directly as PlayerList indexes
''' throughout.
''' </summary>
Public Class CAllStarSetup

    ''' <summary>
    ''' Rookie roster as PlayerIDs in slots 1 to 12; element 0 is never used. Slots 1-5 are starters
    ''' matched to positions 1-5, slots 6-10 are reserves matched to the same positions, and slots
    ''' 11-12 are reserves of any position. Copied into summer team 35 at the end.
    ''' </summary>
    Private intRookieTeam(12) As Integer
    ''' <summary>
    ''' Sophomore roster with the same slot layout as the rookie array, copied into summer team 36.
    ''' </summary>
    Private intSophTeam(12) As Integer
    ''' <summary>
    ''' All-star roster drawn from teams whose ConferenceID is 1. It uses the same slot layout and
    ''' is copied into summer team 33.
    ''' </summary>
    Private intASTeam1(12) As Integer
    ''' <summary>
    ''' All-star roster drawn from teams whose ConferenceID is 2. It uses the same slot layout and
    ''' is copied into summer team 34.
    ''' </summary>
    Private intASTeam2(12) As Integer
    ''' <summary>
    ''' Three-point contest picks in slots 1 to 8. The exclusion scan checks all eight slots, so
    ''' slots not yet filled must hold 0 for it to work.
    ''' </summary>
    Private intShooter(8) As Integer
    ''' <summary>
    ''' Dunk contest picks in slots 1 to 4. Like the shooter array, all four slots are scanned when
    ''' excluding earlier picks.
    ''' </summary>
    Private intDunk(4) As Integer

    ''' <summary>
    ''' Runs the selections in a fixed order: rookie and sophomore rosters, dunk contest,
    ''' three-point contest, the two all-star rosters, then the roster copy, the coaches and the
    ''' summer setup. In small leagues a GoTo skips the youth rosters, so everything from the Dunk
    ''' label onward runs on every call.
    ''' </summary>
    Public Sub Initialize()

        Dim i As Integer
        Dim j As Integer
        Dim Value As Integer
        Dim ValueT As Integer
        Dim TempValue As Double
        Dim BestValue As Double
        Dim lp As Integer
        Dim ID As Integer
        Dim Temp As Integer
        Dim y As Integer
        Dim Check As Boolean
        Dim tGSPosition As Integer
        Dim tcapped As Boolean
        Dim tobj As Dictionary(Of String, Object)
        Dim tlist As List(Of Dictionary(Of String, Object))
        Dim CSum1 As CRosterSummerSetup
        Dim tNumShooters As Integer

        Dim sqlQuery As String

        ' CSum1 is used only at the very end, to run CRosterSummerSetup.Initialize on each summer
        ' team once its roster, depth chart and coach are set.
        CSum1 = New CRosterSummerSetup
        tcapped = False
        tlist = New List(Of Dictionary(Of String, Object))
        ' Each pick below replaces this list with a new one before adding its five parameters, so
        ' no values from an earlier insert are carried into the next row.
        Dim parameters As List(Of ElectricUI.Au.DataAccess.insertParameterSQLite) = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)


        'Reset the teams
        For j = 1 To 12
            ' Zeroes slots 1 to 12 of all four summer teams before any selection starts. The copy
            ' loop near the end writes every one of these slots again from the arrays.
            SummerTeamList.Item(33).SetCurrentPlayers(0, j)
            SummerTeamList.Item(34).SetCurrentPlayers(0, j)
            SummerTeamList.Item(35).SetCurrentPlayers(0, j)
            SummerTeamList.Item(36).SetCurrentPlayers(0, j)
        Next

        ' Leagues with fewer than 20 teams skip the rookie and sophomore rosters and also the
        ' clearing of all six arrays below. A new instance starts with every element at 0, but a
        ' reused instance keeps the IDs from its previous call in the arrays.
        If League.NumTeams < 20 Then GoTo Dunk

        'Initialize the players
        For i = 1 To 12
            ' Clearing comes first because every later exclusion scan compares candidates against
            ' earlier slots, and the contest scans compare against all eight or all four slots.
            intRookieTeam(i) = 0
            intSophTeam(i) = 0
            intASTeam1(i) = 0
            intASTeam2(i) = 0
        Next

        For i = 1 To 8
            intShooter(i) = 0
        Next

        For i = 1 To 4
            intDunk(i) = 0
        Next

        'Find the best rookie starting lineup
        For i = 1 To 5
            ' An ID of 0 means nobody qualified yet and triggers the fallback below. A starting
            ' Value of -1 lets a player whose score is exactly 0 still be chosen.
            ID = 0
            Value = -1

            ' Indexes run from 1 to Count, so PlayerList and CurrentStatsList are addressed
            ' one-based, with entry j of each describing the same player.
            For j = 1 To PlayerList.Count
                ' The first pass takes only rookies (GetExperience(1) = 0) whose listed Position
                ' equals the slot, who are on a team numbered 1 to NumTeams and who are not
                ' injured. No duplicate check is needed here because each starter slot demands a
                ' different Position, so one player can match only one slot.
                If PlayerList.Item(j).GetExperience(1) = 0 And PlayerList.Item(j).Position = i And PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams And PlayerList.Item(j).TimeInjured = 0 Then
                    ' The score is the per-game sum of points, assists, rebounds, blocks and
                    ' steals minus turnovers, scaled by 82 and stored as an Integer. Example: 20 +
                    ' 5 + 7 + 1 + 1.5 - 3 = 31.5 per game, times 82 gives 2583. The constant scale
                    ' leaves the ranking the same as the raw sum.
                    ValueT = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                    ' The comparison is strict, so on equal scores the player earliest in
                    ' PlayerList keeps the slot.
                    If ValueT > Value Then
                        Value = ValueT
                        ID = PlayerList.Item(j).PlayerID
                    End If
                End If
            Next

            'If we didn't find anyone selected, then choose the best free agent
            If ID = 0 Then
                ' The fallback drops the team test, so healthy rookies with TeamID 0 or above
                ' NumTeams qualify. It also widens the position test to include depth flags. Value
                ' is still -1 here, because ID stays 0 only if nobody scored above -1.
                For j = 1 To PlayerList.Count
                    If PlayerList.Item(j).GetExperience(1) = 0 And PlayerList.Item(j).TimeInjured = 0 Then
                        Check = False

                        ' A player qualifies if his Position equals the slot, or if he carries the
                        ' depth flag tied to it: DepthPG for slot 1, DepthSG for 2, DepthSF for 3,
                        ' DepthPF for 4 and DepthC for 5.
                        If PlayerList.Item(j).Position = i Then
                            Check = True
                        Else
                            Check = False

                            If i = 1 Then
                                If PlayerList.Item(j).DepthPG = True Then Check = True
                            ElseIf i = 2 Then
                                If PlayerList.Item(j).DepthSG = True Then Check = True
                            ElseIf i = 3 Then
                                If PlayerList.Item(j).DepthSF = True Then Check = True
                            ElseIf i = 4 Then
                                If PlayerList.Item(j).DepthPF = True Then Check = True
                            ElseIf i = 5 Then
                                If PlayerList.Item(j).DepthC = True Then Check = True
                            End If
                        End If

                        ' Depth flags let one player qualify for several slots, so the fallback
                        ' must skip anyone already stored in slots 1 to i-1.
                        For y = 1 To i - 1
                            If PlayerList.Item(j).PlayerID = intRookieTeam(y) Then Check = False
                        Next

                        If Check = True Then
                            ValueT = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                            If ValueT > Value Then
                                Value = ValueT
                                ID = PlayerList.Item(j).PlayerID
                            End If
                        End If
                    End If
                Next
            End If

            ' ID is a PlayerID but is used straight away as a PlayerList index, which relies on
            ' each player's ID equalling his position in the list.
            intRookieTeam(i) = ID
            ' Both flags are written so a player picked as a starter is marked only as a starter.
            ' A reserve pick later sets the opposite pair.
            PlayerList.Item(ID).RookieStarter = True
            PlayerList.Item(ID).RookieReserve = False

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            ' The Awards row stores GetUniqueID rather than PlayerID, together with the name as
            ' first and last joined by one space, the season, a fixed award label and the player's
            ' current TeamID.
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "Rookie Game Starter"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            ' Every pick in this method uses the same parameterised insert; only the AwardName
            ' text tells apart starters, reserves, the roster each belongs to, and contest
            ' entries.
            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            ' The insert runs once per pick inside the loop, so a completed rookie roster writes
            ' twelve rows, five as starters and seven as reserves.
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next

        'Find the best rookie bench
        For i = 6 To 10
            ID = 0
            Value = -1

            For j = 1 To PlayerList.Count
                ' Slot i maps to Position i - 5, so slot 6 looks for position 1 and slot 10 for
                ' position 5. The team, injury and rookie tests match the starter pass.
                If PlayerList.Item(j).GetExperience(1) = 0 And PlayerList.Item(j).Position = i - 5 And PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams And PlayerList.Item(j).TimeInjured = 0 Then
                    Check = True

                    ' Unlike the starter pass, this pass needs an exclusion scan, because the
                    ' starter at the same position is also eligible. Example: slot 8 checks slots
                    ' 1 to 7, which covers all five starters and reserves 6 and 7.
                    For y = 1 To i - 1
                        If PlayerList.Item(j).PlayerID = intRookieTeam(y) Then Check = False
                    Next

                    If Check = True Then
                        ValueT = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                        If ValueT > Value Then
                            Value = ValueT
                            ID = PlayerList.Item(j).PlayerID
                        End If
                    End If
                End If
            Next

            'If we didn't find anyone selected, then choose the best free agent
            If ID = 0 Then
                ' Same relaxed fallback as for starters: healthy rookies on any team, matched by
                ' position or the depth flag for position i - 5.
                For j = 1 To PlayerList.Count
                    If PlayerList.Item(j).GetExperience(1) = 0 And PlayerList.Item(j).TimeInjured = 0 Then
                        Check = False

                        If PlayerList.Item(j).Position = i - 5 Then
                            Check = True
                        Else
                            Check = False

                            If i - 5 = 1 Then
                                If PlayerList.Item(j).DepthPG = True Then Check = True
                            ElseIf i - 5 = 2 Then
                                If PlayerList.Item(j).DepthSG = True Then Check = True
                            ElseIf i - 5 = 3 Then
                                If PlayerList.Item(j).DepthSF = True Then Check = True
                            ElseIf i - 5 = 4 Then
                                If PlayerList.Item(j).DepthPF = True Then Check = True
                            ElseIf i - 5 = 5 Then
                                If PlayerList.Item(j).DepthC = True Then Check = True
                            End If
                        End If

                        ' The duplicate scan again covers every filled slot from 1 to i-1, since
                        ' one player can meet both the position test and a depth flag.
                        For y = 1 To i - 1
                            If PlayerList.Item(j).PlayerID = intRookieTeam(y) Then Check = False
                        Next

                        If Check = True Then
                            ValueT = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                            If ValueT > Value Then
                                Value = ValueT
                                ID = PlayerList.Item(j).PlayerID
                            End If
                        End If
                    End If
                Next
            End If

            ' Reserves are marked with RookieReserve set and RookieStarter cleared, the reverse of
            ' the starter block.
            intRookieTeam(i) = ID
            PlayerList.Item(ID).RookieStarter = False
            PlayerList.Item(ID).RookieReserve = True

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "Rookie Game Reserve"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next

        'Find the best rookie bench
        For i = 11 To 12
            ' Slots 11 and 12 are open to any position. The only limits are rookie status, a team
            ' numbered 1 to NumTeams, no injury, and not already being on the roster.
            ID = 0
            Value = -1

            For j = 1 To PlayerList.Count
                If PlayerList.Item(j).GetExperience(1) = 0 And PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams And PlayerList.Item(j).TimeInjured = 0 Then
                    Check = True

                    ' For slot 11 the scan covers slots 1 to 10, and for slot 12 it covers 1 to
                    ' 11, so the two extra reserves are always different players from the first
                    ' ten.
                    For y = 1 To i - 1
                        If PlayerList.Item(j).PlayerID = intRookieTeam(y) Then Check = False
                    Next

                    If Check = True Then
                        ValueT = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                        If ValueT > Value Then
                            Value = ValueT
                            ID = PlayerList.Item(j).PlayerID
                        End If
                    End If
                End If
            Next

            'If we didn't find anyone selected, then choose the best free agent
            If ID = 0 Then
                For j = 1 To PlayerList.Count
                    If PlayerList.Item(j).GetExperience(1) = 0 And PlayerList.Item(j).TimeInjured = 0 Then
                        Check = False

                        ' Because i is 11 or 12 here, the i > 10 test is always true. Every
                        ' healthy rookie not already picked passes, and the depth-flag branches
                        ' below are never reached for these slots.
                        If PlayerList.Item(j).Position = i Or i > 10 Then
                            Check = True
                        Else
                            Check = False

                            If i = 1 Then
                                If PlayerList.Item(j).DepthPG = True Then Check = True
                            ElseIf i = 2 Then
                                If PlayerList.Item(j).DepthSG = True Then Check = True
                            ElseIf i = 3 Then
                                If PlayerList.Item(j).DepthSF = True Then Check = True
                            ElseIf i = 4 Then
                                If PlayerList.Item(j).DepthPF = True Then Check = True
                            ElseIf i = 5 Then
                                If PlayerList.Item(j).DepthC = True Then Check = True
                            End If
                        End If

                        ' With the position test always passing, this scan is the only thing that
                        ' keeps an earlier pick out of slots 11 and 12.
                        For y = 1 To i - 1
                            If PlayerList.Item(j).PlayerID = intRookieTeam(y) Then Check = False
                        Next

                        If Check = True Then
                            ValueT = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                            If ValueT > Value Then
                                Value = ValueT
                                ID = PlayerList.Item(j).PlayerID
                            End If
                        End If
                    End If
                Next
            End If

            ' The last two rookie picks are stored and flagged as reserves like slots 6 to 10.
            intRookieTeam(i) = ID
            PlayerList.Item(ID).RookieStarter = False
            PlayerList.Item(ID).RookieReserve = True

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "Rookie Game Reserve"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next

        'Find the best sophomore starting lineup
        For i = 1 To 5
            ' The sophomore starter search mirrors the rookie one, but it selects players whose
            ' GetExperience(1) is 1 and checks duplicates against intSophTeam.
            ID = 0
            Value = -1

            For j = 1 To PlayerList.Count
                ' The first pass requires sophomore status, a Position equal to the slot, a team
                ' numbered 1 to NumTeams, and no injury.
                If PlayerList.Item(j).GetExperience(1) = 1 And PlayerList.Item(j).Position = i And PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams And PlayerList.Item(j).TimeInjured = 0 Then
                    ValueT = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                    If ValueT > Value Then
                        Value = ValueT
                        ID = PlayerList.Item(j).PlayerID
                    End If
                End If
            Next

            'If we didn't find anyone selected, then choose the best free agent
            If ID = 0 Then
                ' The fallback ignores the team and accepts the slot's position or its matching
                ' depth flag, with the same -1 floor on the score.
                For j = 1 To PlayerList.Count
                    If PlayerList.Item(j).GetExperience(1) = 1 And PlayerList.Item(j).TimeInjured = 0 Then
                        Check = False

                        If PlayerList.Item(j).Position = i Then
                            Check = True
                        Else
                            Check = False

                            If i = 1 Then
                                If PlayerList.Item(j).DepthPG = True Then Check = True
                            ElseIf i = 2 Then
                                If PlayerList.Item(j).DepthSG = True Then Check = True
                            ElseIf i = 3 Then
                                If PlayerList.Item(j).DepthSF = True Then Check = True
                            ElseIf i = 4 Then
                                If PlayerList.Item(j).DepthPF = True Then Check = True
                            ElseIf i = 5 Then
                                If PlayerList.Item(j).DepthC = True Then Check = True
                            End If
                        End If

                        For y = 1 To i - 1
                            ' Exclusion is checked against the sophomore array only. A player
                            ' could appear on two rosters only if his GetExperience(1) value
                            ' matched both tests, which 0 and 1 cannot.
                            If PlayerList.Item(j).PlayerID = intSophTeam(y) Then Check = False
                        Next

                        If Check = True Then
                            ValueT = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                            If ValueT > Value Then
                                Value = ValueT
                                ID = PlayerList.Item(j).PlayerID
                            End If
                        End If
                    End If
                Next
            End If

            ' A sophomore pick is stored and marked with SophStarter, which keeps these flags
            ' separate from the rookie ones.
            intSophTeam(i) = ID
            PlayerList.Item(ID).SophStarter = True
            PlayerList.Item(ID).SophReserve = False

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "Sophomore Game Starter"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next

        'Find the best sophomore bench
        For i = 6 To 10
            ID = 0
            Value = -1

            For j = 1 To PlayerList.Count
                ' Reserve slot i again maps to Position i - 5 among sophomores on league teams.
                If PlayerList.Item(j).GetExperience(1) = 1 And PlayerList.Item(j).Position = i - 5 And PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams And PlayerList.Item(j).TimeInjured = 0 Then
                    Check = True

                    For y = 1 To i - 1
                        ' The scan covers the five starters and any reserves already placed, so
                        ' the starter at the same position cannot be picked twice.
                        If PlayerList.Item(j).PlayerID = intSophTeam(y) Then Check = False
                    Next

                    If Check = True Then
                        ValueT = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                        If ValueT > Value Then
                            Value = ValueT
                            ID = PlayerList.Item(j).PlayerID
                        End If
                    End If
                End If
            Next

            'If we didn't find anyone selected, then choose the best free agent
            If ID = 0 Then
                ' The sophomore reserve fallback drops the team test and adds the depth flag for
                ' position i - 5.
                For j = 1 To PlayerList.Count
                    If PlayerList.Item(j).GetExperience(1) = 1 And PlayerList.Item(j).TimeInjured = 0 Then
                        Check = False

                        If PlayerList.Item(j).Position = i - 5 Then
                            Check = True
                        Else
                            Check = False

                            If i - 5 = 1 Then
                                If PlayerList.Item(j).DepthPG = True Then Check = True
                            ElseIf i - 5 = 2 Then
                                If PlayerList.Item(j).DepthSG = True Then Check = True
                            ElseIf i - 5 = 3 Then
                                If PlayerList.Item(j).DepthSF = True Then Check = True
                            ElseIf i - 5 = 4 Then
                                If PlayerList.Item(j).DepthPF = True Then Check = True
                            ElseIf i - 5 = 5 Then
                                If PlayerList.Item(j).DepthC = True Then Check = True
                            End If
                        End If

                        For y = 1 To i - 1
                            If PlayerList.Item(j).PlayerID = intSophTeam(y) Then Check = False
                        Next

                        If Check = True Then
                            ValueT = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                            If ValueT > Value Then
                                Value = ValueT
                                ID = PlayerList.Item(j).PlayerID
                            End If
                        End If
                    End If
                Next
            End If

            ' The pick is marked as a sophomore reserve, and the award label below records it as
            ' such.
            intSophTeam(i) = ID
            PlayerList.Item(ID).SophStarter = False
            PlayerList.Item(ID).SophReserve = True

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "Sophomore Game Reserve"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next

        'Find the best sophomore bench
        For i = 11 To 12
            ID = 0
            Value = -1

            For j = 1 To PlayerList.Count
                ' Slots 11 and 12 take any sophomore on a league team who is healthy and not yet
                ' chosen.
                If PlayerList.Item(j).GetExperience(1) = 1 And PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams And PlayerList.Item(j).TimeInjured = 0 Then
                    Check = True

                    For y = 1 To i - 1
                        If PlayerList.Item(j).PlayerID = intSophTeam(y) Then Check = False
                    Next

                    If Check = True Then
                        ValueT = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                        If ValueT > Value Then
                            Value = ValueT
                            ID = PlayerList.Item(j).PlayerID
                        End If
                    End If
                End If
            Next

            'If we didn't find anyone selected, then choose the best free agent
            If ID = 0 Then
                For j = 1 To PlayerList.Count
                    If PlayerList.Item(j).GetExperience(1) = 1 And PlayerList.Item(j).TimeInjured = 0 Then
                        Check = False

                        ' As in the rookie block, i > 10 always holds here, so only the
                        ' experience, injury and duplicate tests limit the fallback.
                        If PlayerList.Item(j).Position = i Or i > 10 Then
                            Check = True
                        Else
                            Check = False

                            If i = 1 Then
                                If PlayerList.Item(j).DepthPG = True Then Check = True
                            ElseIf i = 2 Then
                                If PlayerList.Item(j).DepthSG = True Then Check = True
                            ElseIf i = 3 Then
                                If PlayerList.Item(j).DepthSF = True Then Check = True
                            ElseIf i = 4 Then
                                If PlayerList.Item(j).DepthPF = True Then Check = True
                            ElseIf i = 5 Then
                                If PlayerList.Item(j).DepthC = True Then Check = True
                            End If
                        End If

                        For y = 1 To i - 1
                            If PlayerList.Item(j).PlayerID = intSophTeam(y) Then Check = False
                        Next

                        If Check = True Then
                            ValueT = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                            If ValueT > Value Then
                                Value = ValueT
                                ID = PlayerList.Item(j).PlayerID
                            End If
                        End If
                    End If
                Next
            End If

            ' The final sophomore picks are stored in slots 11 and 12 as reserves.
            intSophTeam(i) = ID
            PlayerList.Item(ID).SophStarter = False
            PlayerList.Item(ID).SophReserve = True

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "Sophomore Game Reserve"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next

' Small leagues jump straight here, so the contest and all-star selection below runs for every
' league size.
Dunk:

        'Find the best dunk contest players
        For i = 1 To 4
            ' BestValue starts at -1, but the filter below already demands a positive DunkRate, so
            ' any qualifying player can win the first comparison.
            ID = 0
            BestValue = -1

            For j = 1 To PlayerList.Count
                ' A dunk entrant needs a positive DunkRate, GetExperience(1) of at most 4, no
                ' injury, a team numbered 1 to NumTeams, and a Position below 4, which means
                ' positions 1 to 3 only.
                If PlayerList.Item(j).DunkRate > 0 And PlayerList.Item(j).GetExperience(1) <= 4 And PlayerList.Item(j).TimeInjured = 0 And PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams And PlayerList.Item(j).Position < 4 Then
                    Check = True

                    ' All four slots are scanned, including slots still holding 0 from the reset,
                    ' so players picked earlier in this loop are excluded.
                    For y = 1 To 4
                        If PlayerList.Item(j).PlayerID = intDunk(y) Then Check = False
                    Next

                    If Check = True Then
                        ' The highest DunkRate wins each slot; ties go to the player earliest in
                        ' PlayerList. Four passes therefore give the top four rates in descending
                        ' order.
                        If PlayerList.Item(j).DunkRate > BestValue Then
                            ID = PlayerList.Item(j).PlayerID
                            BestValue = PlayerList.Item(j).DunkRate
                        End If
                    End If
                End If
            Next

            ' The pick is stored and DunkContestant is set before its Awards row is written.
            intDunk(i) = ID
            PlayerList.Item(ID).DunkContestant = True

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "Slam Dunk Contest Participant"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next

Shooter:

        'Find the best 3-point players
        If League.NumTeams >= 20 Then
            ' The made-threes threshold depends on league size: at least 45 FG3PM in a league of
            ' 20 or more teams, otherwise at least 10.
            tNumShooters = 45
        Else
            tNumShooters = 10
        End If

        'Make sure we can actually have 8 players in the contest
        ID = 0

        For i = 1 To PlayerList.Count
            ' The count applies the same health and team tests as the selection, so it measures
            ' how many players could actually fill the eight slots.
            If CurrentStatsList.Item(i).FG3PM >= tNumShooters And PlayerList.Item(i).TimeInjured = 0 And PlayerList.Item(i).TeamID > 0 And PlayerList.Item(i).TeamID <= League.NumTeams Then ID = ID + 1
        Next

        'Obviously, we need to free the requirements up some...
        If ID < 8 Then tNumShooters = 1

        For i = 1 To 8
            ID = 0
            ' TempValue starts at 0 for each slot, so in the ability branch a player whose FG3PPct
            ' is 0 is never chosen.
            TempValue = 0

            For j = 1 To PlayerList.Count
                ' ThreeFactor is read for every player but does not change during the loop. When
                ' it is positive, all eight slots are filled by percentage; otherwise all are
                ' filled by a random roll.
                If League.ThreeFactor > 0 Then
                    'Choose based on three-point ability
                    If CurrentStatsList.Item(j).FG3PM >= tNumShooters And PlayerList.Item(j).TimeInjured = 0 And PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams Then
                        Check = True

                        ' All eight shooter slots are checked, including unfilled ones holding 0,
                        ' so no player can take two places in the contest.
                        For y = 1 To 8
                            If PlayerList.Item(j).PlayerID = intShooter(y) Then Check = False
                        Next

                        If Check = True Then
                            ' Strict comparison means equal percentages leave the slot with the
                            ' player earliest in PlayerList.
                            If CurrentStatsList.Item(j).FG3PPct > TempValue Then
                                ID = PlayerList.Item(j).PlayerID
                                TempValue = CurrentStatsList.Item(j).FG3PPct
                            End If
                        End If
                    End If
                Else
                    'Choose at random
                    If PlayerList.Item(j).TimeInjured = 0 And PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams Then
                        Check = True

                        For y = 1 To 8
                            If PlayerList.Item(j).PlayerID = intShooter(y) Then Check = False
                        Next

                        If Check = True Then
                            ' Each candidate gets a fresh roll, so the result varies between calls
                            ' even with unchanged stats.
                            Temp = ModGlobals.RandomRange(1, 50)

                            'Add in a little something for close to the basket
                            Temp = Temp + PlayerList.Item(j).GetLocATB(2) + PlayerList.Item(j).GetLocCorner(2)

                            ' Temp is an Integer compared against the Double TempValue, and the
                            ' winner's total becomes the bar the next candidate must beat.
                            If Temp > TempValue Then
                                ID = PlayerList.Item(j).PlayerID
                                TempValue = Temp
                            End If
                        End If
                    End If
                End If
            Next

            ' The shooter is stored and ThreeContestant is set, one Awards row per slot, eight in
            ' all.
            intShooter(i) = ID
            PlayerList.Item(ID).ThreeContestant = True

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "3-Point Contest Participant"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next


AllStarContest:

        'Find the ECC starters in order for both teams
        For i = 1 To 5
            ' In the all-star blocks the names swap roles: ValueT holds the best score so far and
            ' Value holds the candidate's score.
            ID = 0
            ' Starting the best score at 0 means only players with a positive score can be picked,
            ' unlike the -1 floor used for the youth rosters.
            ValueT = 0

            For j = 1 To PlayerList.Count
                ' There is no experience test here, so rookies and sophomores already placed above
                ' can also be chosen. The all-star flags are separate properties from the rookie
                ' and sophomore ones.
                If PlayerList.Item(j).Position = i And PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams And PlayerList.Item(j).TimeInjured = 0 Then
                    ' The player's TeamID indexes TeamList to read the conference. Conference 1
                    ' players fill intASTeam1, which becomes summer team 33.
                    If TeamList.Item(PlayerList.Item(j).TeamID).ConferenceID = 1 Then
                        Value = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                        If Value > ValueT Then
                            ValueT = Value
                            ID = PlayerList.Item(j).PlayerID
                        End If
                    End If
                End If
            Next

            ' No duplicate scan is needed for starters because each slot demands a different
            ' Position.
            intASTeam1(i) = ID
            PlayerList.Item(ID).AllStarStarter = True
            PlayerList.Item(ID).AllStarReserve = False

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "All-Star Game Starter"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next

        'Find the ECC reserves in order for both teams
        For i = 1 To 5
            ' Conference 1 reserves for positions 1 to 5 go into slots 6 to 10. The score floor
            ' starts at 0 again for each position.
            ID = 0
            ValueT = 0

            For j = 1 To PlayerList.Count
                If PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams And PlayerList.Item(j).TimeInjured = 0 And PlayerList.Item(j).Position = i Then
                    If TeamList.Item(PlayerList.Item(j).TeamID).ConferenceID = 1 Then
                        Check = True

                        ' The scan runs to 4 + i, which covers the five starters and the reserves
                        ' placed so far. Example: i = 3 checks slots 1 to 7, that is, the starters
                        ' plus reserve slots 6 and 7.
                        For y = 1 To 4 + i
                            If PlayerList.Item(j).PlayerID = intASTeam1(y) Then Check = False
                        Next

                        If Check = True Then
                            Value = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                            If Value > ValueT Then
                                ValueT = Value
                                ID = PlayerList.Item(j).PlayerID
                            End If
                        End If
                    End If
                End If
            Next

            ' Reserve position i is stored at slot i + 5, matching the youth roster layout.
            intASTeam1(i + 5) = ID
            PlayerList.Item(ID).AllStarStarter = False
            PlayerList.Item(ID).AllStarReserve = True

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "All-Star Game Reserve"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next

        'Find the ECC reserves in order for both teams
        For i = 11 To 12
            ' Slots 11 and 12 take the best remaining conference 1 player of any position.
            ID = 0
            ValueT = 0

            For j = 1 To PlayerList.Count
                If PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams And PlayerList.Item(j).TimeInjured = 0 Then
                    If TeamList.Item(PlayerList.Item(j).TeamID).ConferenceID = 1 Then
                        Check = True

                        ' For slot 11 the scan covers slots 1 to 10, and for slot 12 it covers 1
                        ' to 11.
                        For y = 1 To i - 1
                            If PlayerList.Item(j).PlayerID = intASTeam1(y) Then Check = False
                        Next

                        If Check = True Then
                            Value = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                            If Value > ValueT Then
                                ValueT = Value
                                ID = PlayerList.Item(j).PlayerID
                            End If
                        End If
                    End If
                End If
            Next

            ' Unlike the reserves above, these picks are stored at slot i directly, because i is
            ' already 11 or 12.
            intASTeam1(i) = ID
            PlayerList.Item(ID).AllStarStarter = False
            PlayerList.Item(ID).AllStarReserve = True

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "All-Star Game Reserve"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next

        'Find the WCC starters in order for both teams
        For i = 1 To 5
            ' The conference 2 starter search is the same as the conference 1 search, but it fills
            ' intASTeam2, which becomes summer team 34.
            ID = 0
            ValueT = 0

            For j = 1 To PlayerList.Count
                If PlayerList.Item(j).Position = i And PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams And PlayerList.Item(j).TimeInjured = 0 Then
                    ' Only the ConferenceID test differs. Players on teams with any conference
                    ' value other than 1 or 2 never reach either all-star roster.
                    If TeamList.Item(PlayerList.Item(j).TeamID).ConferenceID = 2 Then
                        Value = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                        If Value > ValueT Then
                            ValueT = Value
                            ID = PlayerList.Item(j).PlayerID
                        End If
                    End If
                End If
            Next

            ' The pick is marked as an all-star starter; the award label is the same for both
            ' conferences.
            intASTeam2(i) = ID
            PlayerList.Item(ID).AllStarStarter = True
            PlayerList.Item(ID).AllStarReserve = False

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "All-Star Game Starter"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next

        'Find the WCC reserves in order for both teams
        For i = 1 To 5
            ID = 0
            ValueT = 0

            For j = 1 To PlayerList.Count
                If PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams And PlayerList.Item(j).TimeInjured = 0 And PlayerList.Item(j).Position = i Then
                    If TeamList.Item(PlayerList.Item(j).TeamID).ConferenceID = 2 Then
                        Check = True

                        ' As for conference 1, the scan covers starters and earlier reserves,
                        ' slots 1 to 4 + i, of intASTeam2.
                        For y = 1 To 4 + i
                            If PlayerList.Item(j).PlayerID = intASTeam2(y) Then Check = False
                        Next

                        If Check = True Then
                            Value = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                            If Value > ValueT Then
                                ValueT = Value
                                ID = PlayerList.Item(j).PlayerID
                            End If
                        End If
                    End If
                End If
            Next

            ' Conference 2 reserve position i is stored at slot i + 5.
            intASTeam2(i + 5) = ID
            PlayerList.Item(ID).AllStarStarter = False
            PlayerList.Item(ID).AllStarReserve = True

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "All-Star Game Reserve"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next

        'Find the WCC reserves in order for both teams
        For i = 11 To 12
            ID = 0
            ValueT = 0

            For j = 1 To PlayerList.Count
                If PlayerList.Item(j).TeamID > 0 And PlayerList.Item(j).TeamID <= League.NumTeams And PlayerList.Item(j).TimeInjured = 0 Then
                    If TeamList.Item(PlayerList.Item(j).TeamID).ConferenceID = 2 Then
                        Check = True

                        ' The final two conference 2 picks exclude every slot already filled, 1 to
                        ' i - 1.
                        For y = 1 To i - 1
                            If PlayerList.Item(j).PlayerID = intASTeam2(y) Then Check = False
                        Next

                        If Check = True Then
                            Value = (CurrentStatsList.Item(j).PPG + CurrentStatsList.Item(j).APG + CurrentStatsList.Item(j).RPG + CurrentStatsList.Item(j).BPG + CurrentStatsList.Item(j).SPG - CurrentStatsList.Item(j).TOPG) * 82

                            If Value > ValueT Then
                                ValueT = Value
                                ID = PlayerList.Item(j).PlayerID
                            End If
                        End If
                    End If
                End If
            Next

            ' The twelfth slot completes intASTeam2 before the arrays are copied into the summer
            ' teams.
            intASTeam2(i) = ID
            PlayerList.Item(ID).AllStarStarter = False
            PlayerList.Item(ID).AllStarReserve = True

            'Add this information to the database
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ID).GetUniqueID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(ID).GetFirstName & " " & PlayerList.Item(ID).GetLastName})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = "All-Star Game Reserve"})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ID).TeamID})

            sqlQuery = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
            g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
        Next

        'With all of the players saved, now we have to apply them to the teams.

        For i = 1 To 12
            ' Slot i of each summer team gets the same PlayerID as both current player and depth
            ' chart entry, so array order becomes depth order: starters 1-5, then reserves. Team
            ' 33 takes conference 1, team 34 conference 2, team 35 the rookies and team 36 the
            ' sophomores.
            SummerTeamList.Item(33).SetCurrentPlayers(intASTeam1(i), i)
            SummerTeamList.Item(34).SetCurrentPlayers(intASTeam2(i), i)
            SummerTeamList.Item(35).SetCurrentPlayers(intRookieTeam(i), i)
            SummerTeamList.Item(36).SetCurrentPlayers(intSophTeam(i), i)
            SummerTeamList.Item(33).SetDepthChart(intASTeam1(i), i)
            SummerTeamList.Item(34).SetDepthChart(intASTeam2(i), i)
            SummerTeamList.Item(35).SetDepthChart(intRookieTeam(i), i)
            SummerTeamList.Item(36).SetDepthChart(intSophTeam(i), i)
        Next

        ' The player count is set to 12 on all four teams, matching slots 1 to 12 written above.
        SummerTeamList.Item(33).NumPlayers = 12
        SummerTeamList.Item(34).NumPlayers = 12
        SummerTeamList.Item(35).NumPlayers = 12
        SummerTeamList.Item(36).NumPlayers = 12

        'Set the head coaches now
        For i = 1 To 2
            Dim tBestValue1 As Integer
            Dim tBestID1 As Integer
            Dim tBestValue2 As Integer
            Dim tBestID2 As Integer

            ' A Dim without an initialiser inside a loop keeps its value from the previous pass in
            ' Visual Basic. Zeroing here stops conference 1's best team from carrying over into
            ' the conference 2 search.
            tBestValue1 = 0
            tBestID1 = 0
            tBestValue2 = 0
            tBestID2 = 0

            ' The best team numbered 1 to NumTeams in conference i is the one with the most Wins.
            ' The comparison is strict and starts from 0, so a team needs at least one win, and
            ' ties go to the lower index.
            For j = 1 To League.NumTeams
                If TeamList.Item(j).ConferenceID = i Then
                    If TeamList.Item(j).Wins > tBestValue1 Then
                        tBestValue1 = TeamList.Item(j).Wins
                        tBestID1 = TeamList.Item(j).TeamID
                    End If
                End If
            Next

            ' TeamList entries 33 to 44 are searched separately under the same most-wins rule,
            ' giving a second best team per conference.
            For j = 33 To 44
                If TeamList.Item(j).ConferenceID = i Then
                    If TeamList.Item(j).Wins > tBestValue2 Then
                        tBestValue2 = TeamList.Item(j).Wins
                        tBestID2 = TeamList.Item(j).TeamID
                    End If
                End If
            Next

            'Now set the coaches
            SummerTeamList.Item(32 + i).SetCoachID(TeamList.Item(tBestID1).GetCoachID(1), 1)
            ' Summer team 32 + i gets slot 1 of the best league team's coach, and summer team 34 +
            ' i (35 for conference 1, 36 for conference 2) gets the coach of the best team from
            ' entries 33 to 44. Both tBestID values are TeamIDs used as TeamList indexes.
            SummerTeamList.Item(32 + i + 2).SetCoachID(TeamList.Item(tBestID2).GetCoachID(1), 1)
        Next

        ' The two all-star teams are passed to CRosterSummerSetup.Initialize with False on every
        ' call, after their rosters, depth charts and coaches are in place.
        CSum1.Initialize(33, False)
        CSum1.Initialize(34, False)

        ' The rookie and sophomore teams are set up only in leagues of 20 or more teams, the same
        ' condition under which their arrays were filled above.
        If League.NumTeams >= 20 Then
            CSum1.Initialize(35, False)
            CSum1.Initialize(36, False)
        End If

    End Sub

End Class
