' Rolls a league save over to the next season, and does nothing at all in demo mode. Initialize
' works in a fixed order. It checks the DDSCB path to decide whether to load college files into a
' CRookieGen and records the outcome in bGetCollegeStats. It then advances teams, players and
' non-players by one year and writes ratings, champions and coach-history rows to the game
' database. Later steps read rows written earlier in the same run, such as the league-3 champion
' rows used for postseason labels. Finally it clears per-season tables and log files and calls the
' partial class's other season routines before resetting inactive counts.
Option Strict Off
Option Explicit On

Imports ElectricUI.Au.DataAccess

Partial Public Class CEndSeason
    ''' <summary>
    ''' Set once per run at the start of Initialize: True only when a DDSCB path is configured and
    ''' its files were handed to the rookie generator. It is a field rather than a local, so the
    ''' value outlasts this call.
    ''' </summary>
    Private bGetCollegeStats As Boolean
    'Process everything here
    Public Sub Initialize()

        'Get DDSCB files (for drafting correctly)
        Dim i, j, x As Integer
        ' Reused for every INSERT statement below; each one is built fresh just before its
        ' preparedInsert call.
        Dim sSQL As String
        ' Serves as the 1 to 20 roster slot counter and later holds the sum of a non-player's five
        ' current ratings for the CoachLevel bands.
        Dim y As Integer 'Just a temp variable

        ' Local generator used only to receive the DDSCB file list.
        Dim rookieGen As New CRookieGen

        Dim sFiles As String
        ' Holds one RandomRange(5, 44) draw, read as a percentage of the gap between a current and
        ' a potential rating.
        Dim rTemp As Integer

        ' Replaced with a new list before each insert so parameters from one row never carry into
        ' the next.
        Dim tempList As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)
        ' Receives query results as a list of rows, each a column-name to value dictionary.
        Dim tblTemp As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))

        ' The whole rollover sits inside this test, so in demo mode Initialize returns without
        ' changing anything.
        If Not g_IsDemo Then

            ' Any of "none", a single space or an empty string means no DDSCB path. Or does not
            ' short-circuit, so GetDDSCBPath is evaluated all three times.
            If League.GetDDSCBPath = "none" Or League.GetDDSCBPath = " " Or League.GetDDSCBPath = "" Then
                bGetCollegeStats = False
            Else
                ' The file list from GetDDSCBFiles is passed straight to the generator, and
                ' bGetCollegeStats becomes True only after that call returns.
                sFiles = GetDDSCBFiles()
                rookieGen.InitDDSCB(sFiles)
                bGetCollegeStats = True
            End If

            'Increment Years Owned
            For x = 1 To TeamList.Count
                ' Teams are visited by 1-based index from 1 to TeamList.Count, and every team's
                ' ownership count goes up by one.
                TeamList.Item(x).YearsOwned += 1

                'Save Players from last season
                For y = 1 To 20
                    ' All 20 last-year slots are zeroed first, then the next loop copies current
                    ' roster slots 1 to 20 into them in the same positions.
                    TeamList.Item(x).SetLastYearPlayers(0, y)
                Next
                For y = 1 To 20
                    TeamList.Item(x).SetLastYearPlayers(TeamList.Item(x).GetCurrentPlayers(y), y)
                Next
            Next

            Dim xp As Boolean

            'Get Player experience -- check in case league doesn't exist in EuroStats yet
            For j = 1 To PlayerList.Count
                ' Lets the window keep handling messages, since this loop may run two database
                ' queries for every player.
                System.Windows.Forms.Application.DoEvents()
                ' Every player ages a year, and players aged 32 or more with PlayingTime above 5
                ' lose 5 PlayingTime.
                With PlayerList.Item(j)
                    xp = False

                    .Age = .Age + 1
                    'reduce injuries for old guys
                    If .Age >= 32 And .PlayingTime > 5 Then .PlayingTime = .PlayingTime - 5

                    ' Clears all-star, rookie, sophomore and contest flags, contest scores,
                    ' OwnedBy and the TC_ values, so none of them carry into the new season.
                    .AllStarStarter = False
                    .AllStarReserve = False
                    .RookieStarter = False
                    .RookieReserve = False
                    .SophStarter = False
                    .SophReserve = False
                    .ThreeContestant = False
                    .DunkContestant = False
                    .ThreeScore1 = 0
                    .ThreeScore2 = 0
                    .DunkScore1 = 0
                    .DunkScore2 = 0
                    .OwnedBy = 0
                    .TC_3PT = 0
                    .TC_Agility = 0
                    .TC_FGD = 0
                    .TC_FGI = 0
                    .TC_FGJ = 0
                    .TC_FreeTime = 0
                    .TC_WeightTrain = 0
                    .TC_FT = 0

                    'Reset rhythm
                    .Rhythm = 0

                    ' A player on team 1 to 32 earns slot-1 experience outright. Anyone else earns
                    ' it only if a league-1 SeasonStats row for this season has his ID. The row's
                    ' PlayerName must also equal "First Last". For example, a free agent with
                    ' TeamID 0 who played league-1 games under the same name still gets +1.
                    If (.TeamID > 0 And .TeamID <= 32) Then
                        xp = True
                    Else
                        ' Single quotes in the unique ID are doubled so the ID can sit inside the
                        ' quoted SQL literal.
                        tblTemp = g_gameDB.loadDataListSQL("SELECT PlayerName FROM SeasonStats WHERE PlayerID = '" & Replace(.GetUniqueID, "'", "''") & "' AND SeasonID = " & League.SeasonID & " AND LeagueID = 1")
                        For Each row As Dictionary(Of String, Object) In tblTemp
                            If row("PlayerName") = .GetFirstName & " " & .GetLastName Then xp = True
                        Next
                    End If
                    If xp = True Then
                        ' Experience slot 1 is the domestic count; slot 2 below is the European
                        ' count.
                        .SetExperience(.GetExperience(1) + 1, 1)
                    End If

                    'Check for European experience
                    If (Not League.IgnoreForeign) Then
                        ' Only checked when foreign leagues are in use. Teams 65 to 136 count
                        ' outright; otherwise any SeasonStats row with LeagueID 3 or higher is
                        ' matched by ID and full name, as above.
                        xp = False
                        If (.TeamID > 64 And .TeamID <= 136) Then
                            xp = True
                        Else
                            tblTemp = g_gameDB.loadDataListSQL("SELECT PlayerName FROM SeasonStats WHERE PlayerID = '" & Replace(.GetUniqueID, "'", "''") & "' AND SeasonID = " & League.SeasonID & " AND LeagueID >= 3")
                            For Each row As Dictionary(Of String, Object) In tblTemp
                                If row("PlayerName") = .GetFirstName & " " & .GetLastName Then xp = True
                            Next
                        End If

                        If xp = True Then
                            .SetExperience(.GetExperience(2) + 1, 2)
                        End If
                    End If
                End With
            Next

            For i = 1 To PlayerList.Count
                ' Placeholder players whose first and last names are both "rookie" get no Ratings
                ' row.
                If Not (PlayerList.Item(i).GetFirstName = "rookie" And PlayerList.Item(i).GetLastName = "rookie") Then
                    tempList = New List(Of insertParameterSQLite)
                    ' Writes one Ratings row per real player for the ending season, with every
                    ' rating read at index 3.
                    tempList.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(i).GetUniqueID})
                    tempList.Add(New insertParameterSQLite With {.name = "@SeasonID", .value = League.SeasonID})
                    tempList.Add(New insertParameterSQLite With {.name = "@FGRA", .value = PlayerList.Item(i).GetFG_RA(3)})
                    tempList.Add(New insertParameterSQLite With {.name = "@FGITP", .value = PlayerList.Item(i).GetFG_ITP(3)})
                    tempList.Add(New insertParameterSQLite With {.name = "@FGMID", .value = PlayerList.Item(i).GetFG_MID(3)})
                    tempList.Add(New insertParameterSQLite With {.name = "@FGCOR", .value = PlayerList.Item(i).GetFG_COR(3)})
                    tempList.Add(New insertParameterSQLite With {.name = "@FGATB", .value = PlayerList.Item(i).GetFG_ATB(3)})
                    tempList.Add(New insertParameterSQLite With {.name = "@FT", .value = PlayerList.Item(i).GetFT(3)})
                    tempList.Add(New insertParameterSQLite With {.name = "@Scoring", .value = PlayerList.Item(i).GetScoring(3)})
                    tempList.Add(New insertParameterSQLite With {.name = "@Passing", .value = PlayerList.Item(i).GetPassing(3)})
                    tempList.Add(New insertParameterSQLite With {.name = "@Handling", .value = PlayerList.Item(i).GetHandling(3)})
                    tempList.Add(New insertParameterSQLite With {.name = "@OReb", .value = PlayerList.Item(i).GetOReb(3)})
                    tempList.Add(New insertParameterSQLite With {.name = "@DReb", .value = PlayerList.Item(i).GetDReb(3)})
                    tempList.Add(New insertParameterSQLite With {.name = "@Block", .value = PlayerList.Item(i).GetBlock(3)})
                    tempList.Add(New insertParameterSQLite With {.name = "@Steal", .value = PlayerList.Item(i).GetSteal(3)})
                    tempList.Add(New insertParameterSQLite With {.name = "@Defender", .value = PlayerList.Item(i).GetDefender(3)})

                    sSQL = "INSERT INTO Ratings (PlayerID, SeasonID, FGRA, FGITP, FGMID, FGCOR, FGATB, FT, Scoring, Passing, Handling, OReb, DReb, Block, Steal, Defender) VALUES" &
                        " (@PlayerID, @SeasonID, @FGRA, @FGITP, @FGMID, @FGCOR, @FGATB, @FT, @Scoring, @Passing, @Handling, @OReb, @DReb, @Block, @Steal, @Defender)"

                    g_gameDB.preparedInsert(sSQL, tempList)
                End If
            Next

            'Champs table
            If Not League.IgnoreForeign Then
                ' Two champion rows are written, both with LeagueID 3. One comes from schedule
                ' slot 296 with champion name 4, the other from slot 318 with champion name 3. The
                ' coach-history step below reads both rows back.
                tempList = New List(Of insertParameterSQLite)
                tempList.Add(New insertParameterSQLite With {.name = "@SeasonID", .value = League.SeasonID})             'Season
                tempList.Add(New insertParameterSQLite With {.name = "@LeagueID", .value = 3})                           'League ID
                ' The game at Item(Count - 1) decides each row. Home wins only on a strictly
                ' higher score, so a tie goes to the visitor. For example, home 3 and visitor 1
                ' gives the home team as champion with ChampWins 3 and LoserWins 1.
                If ScheduleList(296).Item(ScheduleList(296).Count - 1).HomeScore > ScheduleList(296).Item(ScheduleList(296).Count - 1).VisitorScore Then       'W/L
                    tempList.Add(New insertParameterSQLite With {.name = "@ChampID", .value = TeamList(ScheduleList(296).Item(ScheduleList(296).Count - 1).Home).TeamID}) 'Team ID
                    tempList.Add(New insertParameterSQLite With {.name = "@Champs", .value = TeamList(ScheduleList(296).Item(ScheduleList(296).Count - 1).Home).GetCityName & " (" & League.GetChampName(4) & ")"})
                    tempList.Add(New insertParameterSQLite With {.name = "@Loser", .value = TeamList(ScheduleList(296).Item(ScheduleList(296).Count - 1).Visitor).GetCityName})
                    tempList.Add(New insertParameterSQLite With {.name = "@ChampWins", .value = ScheduleList(296).Item(ScheduleList(296).Count - 1).HomeScore})
                    tempList.Add(New insertParameterSQLite With {.name = "@LoserWins", .value = ScheduleList(296).Item(ScheduleList(296).Count - 1).VisitorScore})
                Else
                    tempList.Add(New insertParameterSQLite With {.name = "@ChampID", .value = TeamList(ScheduleList(296).Item(ScheduleList(296).Count - 1).Visitor).TeamID})
                    tempList.Add(New insertParameterSQLite With {.name = "@Champs", .value = TeamList(ScheduleList(296).Item(ScheduleList(296).Count - 1).Visitor).GetCityName & " (" & League.GetChampName(4) & ")"})
                    tempList.Add(New insertParameterSQLite With {.name = "@Loser", .value = TeamList(ScheduleList(296).Item(ScheduleList(296).Count - 1).Home).GetCityName})
                    tempList.Add(New insertParameterSQLite With {.name = "@ChampWins", .value = ScheduleList(296).Item(ScheduleList(296).Count - 1).VisitorScore})
                    tempList.Add(New insertParameterSQLite With {.name = "@LoserWins", .value = ScheduleList(296).Item(ScheduleList(296).Count - 1).HomeScore})
                End If

                sSQL = "INSERT INTO Champions (SeasonID, LeagueID, ChampID, Champs, Loser, ChampWins, LoserWins) VALUES" &
                    " (@SeasonID, @LeagueID, @ChampID, @Champs, @Loser, @ChampWins, @LoserWins)"

                g_gameDB.preparedInsert(sSQL, tempList)

                ' Same layout as the row above, taken from schedule slot 318 and labelled with
                ' champion name 3.
                tempList = New List(Of insertParameterSQLite)
                tempList.Add(New insertParameterSQLite With {.name = "@SeasonID", .value = League.SeasonID})             'Season
                tempList.Add(New insertParameterSQLite With {.name = "@LeagueID", .value = 3})                           'League ID
                If ScheduleList(318).Item(ScheduleList(318).Count - 1).HomeScore > ScheduleList(318).Item(ScheduleList(318).Count - 1).VisitorScore Then       'W/L
                    tempList.Add(New insertParameterSQLite With {.name = "@ChampID", .value = TeamList(ScheduleList(318).Item(ScheduleList(318).Count - 1).Home).TeamID}) 'Team ID
                    tempList.Add(New insertParameterSQLite With {.name = "@Champs", .value = TeamList(ScheduleList(318).Item(ScheduleList(318).Count - 1).Home).GetCityName & " (" & League.GetChampName(3) & ")"})
                    tempList.Add(New insertParameterSQLite With {.name = "@Loser", .value = TeamList(ScheduleList(318).Item(ScheduleList(318).Count - 1).Visitor).GetCityName})
                    tempList.Add(New insertParameterSQLite With {.name = "@ChampWins", .value = ScheduleList(318).Item(ScheduleList(318).Count - 1).HomeScore})
                    tempList.Add(New insertParameterSQLite With {.name = "@LoserWins", .value = ScheduleList(318).Item(ScheduleList(318).Count - 1).VisitorScore})
                Else
                    tempList.Add(New insertParameterSQLite With {.name = "@ChampID", .value = TeamList(ScheduleList(318).Item(ScheduleList(318).Count - 1).Visitor).TeamID})
                    tempList.Add(New insertParameterSQLite With {.name = "@Champs", .value = TeamList(ScheduleList(318).Item(ScheduleList(318).Count - 1).Visitor).GetCityName & " (" & League.GetChampName(3) & ")"})
                    tempList.Add(New insertParameterSQLite With {.name = "@Loser", .value = TeamList(ScheduleList(318).Item(ScheduleList(318).Count - 1).Home).GetCityName})
                    tempList.Add(New insertParameterSQLite With {.name = "@ChampWins", .value = ScheduleList(318).Item(ScheduleList(318).Count - 1).VisitorScore})
                    tempList.Add(New insertParameterSQLite With {.name = "@LoserWins", .value = ScheduleList(318).Item(ScheduleList(318).Count - 1).HomeScore})
                End If

                sSQL = "INSERT INTO Champions (SeasonID, LeagueID, ChampID, Champs, Loser, ChampWins, LoserWins) VALUES" &
                    " (@SeasonID, @LeagueID, @ChampID, @Champs, @Loser, @ChampWins, @LoserWins)"

                g_gameDB.preparedInsert(sSQL, tempList)
            End If

            'Get year to year coaching experience
            'Save old coaching history
            Dim Postseason As String
            ' x2 and z2 walk the postseason schedule slots; jj keeps the last slot in which the
            ' coach's team appeared.
            Dim x2 As Integer
            Dim z2 As Integer
            Dim jj As Integer
            ' Conference index derived from the team's Euro division, used in the Euro postseason
            ' labels.
            Dim euroConf As Integer
            'Get non player data
            For j = 1 To NonPlayerList.Count
                ' Every non-player ages a year. Only those with a TeamID above 0 get history rows,
                ' experience or rating growth, but every non-player gets a CoachLevel.
                With NonPlayerList.Item(j)

                    .Age = .Age + 1
                    If .TeamID > 0 Then
                        ' A CoachHistory row is written only when the person fills one of the
                        ' team's four coach slots or is its GM.
                        If TeamList.Item(.TeamID).GetCoachID(1) = .NonPlayerID Or
                            TeamList.Item(.TeamID).GetCoachID(2) = .NonPlayerID Or
                            TeamList.Item(.TeamID).GetCoachID(3) = .NonPlayerID Or
                            TeamList.Item(.TeamID).GetCoachID(4) = .NonPlayerID Or
                            TeamList.Item(.TeamID).GMID = .NonPlayerID Then

                            'Save the line
                            tempList = New List(Of insertParameterSQLite)
                            tempList.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                            tempList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = NonPlayerList.Item(j).TeamID})
                            ' The label follows the first match in this order: HC and GM together,
                            ' HC, then assistant slots 2 to 4. The final "(GM)" branch is reached
                            ' only when no coach slot matches, which the outer test means must be
                            ' a GM match. A GM who also holds slot 2 is labelled "(1st Asst)".
                            If TeamList(.TeamID).GetCoachID(1) = .NonPlayerID And TeamList.Item(.TeamID).GMID = .NonPlayerID Then
                                tempList.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList(NonPlayerList.Item(j).TeamID).GetCityName & " (GM/HC)"})
                            ElseIf TeamList(.TeamID).GetCoachID(1) = .NonPlayerID Then
                                tempList.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList(NonPlayerList.Item(j).TeamID).GetCityName & " (HC)"})
                            ElseIf TeamList(.TeamID).GetCoachID(2) = .NonPlayerID Then
                                tempList.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList(NonPlayerList.Item(j).TeamID).GetCityName & " (1st Asst)"})
                            ElseIf TeamList(.TeamID).GetCoachID(3) = .NonPlayerID Then
                                tempList.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList(NonPlayerList.Item(j).TeamID).GetCityName & " (2nd Asst)"})
                            ElseIf TeamList(.TeamID).GetCoachID(4) = .NonPlayerID Then
                                tempList.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList(NonPlayerList.Item(j).TeamID).GetCityName & " (3rd Asst)"})
                            Else
                                tempList.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList(NonPlayerList.Item(j).TeamID).GetCityName & " (GM)"})
                            End If
                            tempList.Add(New insertParameterSQLite With {.name = "@CoachName", .value = NonPlayerList.Item(j).GetFirstName & " " & NonPlayerList.Item(j).GetLastName})
                            tempList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = NonPlayerList.Item(j).UniqueNPID})
                            ' Wins and losses are the team's season totals, not figures kept per
                            ' coach.
                            tempList.Add(New insertParameterSQLite With {.name = "@Wins", .value = TeamList(NonPlayerList.Item(j).TeamID).Wins})
                            tempList.Add(New insertParameterSQLite With {.name = "@Losses", .value = TeamList(NonPlayerList.Item(j).TeamID).Losses})

                            'get postseason course
                            Postseason = ""
                            ' Slots 299 to 352 are scanned in ascending order, so jj ends as the
                            ' highest slot holding a game with this team, or 0 if none does.
                            jj = 0
                            For z2 = 299 To 352
                                For x2 = 1 To ScheduleList(z2).Count
                                    If ScheduleList(z2).Item(x2).Home = .TeamID Or ScheduleList(z2).Item(x2).Visitor = .TeamID Then
                                        jj = z2
                                    End If
                                Next
                            Next
                            ' For teams 1 to 32, a label is set only when jj is above 299, and the
                            ' band boundaries shift with League.NumTeams. For example, with 16
                            ' teams and jj = 320 the label is Conf. Finals; with 20 teams the same
                            ' jj gives "2nd round".
                            If .TeamID <= 32 Then 'NBB playoffs
                                If jj > 299 Then
                                    If jj > 340 Then
                                        Postseason = League.GetSaveName(1) & " Finals"
                                    ElseIf jj > 326 Then
                                        If League.NumTeams > 16 Then
                                            Postseason = League.GetSaveName(1) & " Conf. Finals"
                                        Else
                                            Postseason = League.GetSaveName(1) & " Finals"
                                        End If
                                    ElseIf jj > 312 Then
                                        If League.NumTeams > 16 Then
                                            Postseason = "2nd round"
                                        ElseIf League.NumTeams = 16 Then
                                            Postseason = League.GetSaveName(1) & " Conf. Finals"
                                        Else
                                            Postseason = League.GetSaveName(1) & " Finals"
                                        End If
                                    Else
                                        If League.NumTeams > 12 Then
                                            Postseason = "1st round"
                                        Else
                                            Postseason = League.GetSaveName(1) & " Conf. Finals"
                                        End If
                                    End If
                                    ' Check whether I won the entire thing or not...
                                    tblTemp = g_gameDB.loadDataListSQL("SELECT ChampID FROM Champions WHERE LeagueID = 1 and SeasonID = " & League.SeasonID)
                                    ' Reads the first league-1 Champions row for this season, so
                                    ' such a row must already exist. A team whose ID matches has
                                    ' its round label replaced by Champions.
                                    If tblTemp(0)("ChampID") = .TeamID Then Postseason = League.GetSaveName(1) & " Champions"
                                End If
                            ' For teams 33 to 64, a label is set only when jj is above 305. Slot
                            ' 308 exactly means the conference championship, and 313 or higher
                            ' means the championship. Any other slot from 306 to 312, such as 310,
                            ' gives "1st round".
                            ElseIf .TeamID <= 64 Then 'NBA postseason
                                If jj > 305 Then
                                    If jj >= 313 Then
                                        Postseason = League.GetSaveName(2) & " Championship"
                                    ElseIf jj = 308 Then
                                        Postseason = League.GetSaveName(2) & " Conf. Championship"
                                    Else
                                        Postseason = "1st round"
                                    End If
                                    tblTemp = g_gameDB.loadDataListSQL("SELECT ChampID FROM Champions WHERE LeagueID = 2 and SeasonID = " & League.SeasonID)
                                    ' Only the first league-2 row for this season is compared, so
                                    ' that row must exist.
                                    If tblTemp(0)("ChampID") = .TeamID Then Postseason = League.GetSaveName(2) & " Champions"
                                End If
                            ' For teams 65 to 136, jj above 335 gives Semi-finals, and 342 or
                            ' higher gives Championship. Every league-3 row is checked, so the
                            ' winners of both rows inserted above become Champions.
                            ElseIf .TeamID <= 136 Then 'Euro postseason
                                euroConf = GetEuroDivision(.TeamID) - 10
                                If jj > 335 Then
                                    If jj >= 342 Then
                                        Postseason = League.GetConfName(euroConf) & " Championship"
                                    Else
                                        Postseason = League.GetConfName(euroConf) & " Semi-finals"
                                    End If
                                    tblTemp = g_gameDB.loadDataListSQL("SELECT ChampID FROM Champions WHERE LeagueID = 3 and SeasonID = " & League.SeasonID)
                                    For Each row As Dictionary(Of String, Object) In tblTemp
                                        If row("ChampID") = .TeamID Then Postseason = League.GetConfName(euroConf) & " Champions"
                                    Next
                                End If
                            End If
                            ' Postseason stays an empty string when the team reached no labelled
                            ' round or its ID is above 136.
                            tempList.Add(New insertParameterSQLite With {.name = "@Postseason", .value = Postseason})

                            sSQL = "INSERT INTO CoachHistory (Season, TeamID, Team, CoachName, CoachID, Wins, Losses, Postseason) VALUES (" &
                                    "@Season, @TeamID, @Team, @CoachName, @CoachID, @Wins, @Losses, @Postseason)"

                            g_gameDB.preparedInsert(sSQL, tempList)
                        End If
                        ' Head-coach experience goes to slot 1, 2 or 3 according to whether the
                        ' team ID is at most 32, 64 or 136. This runs for any non-player with a
                        ' team, whether or not a history row was written.
                        If TeamList.Item(.TeamID).GetCoachID(1) = .NonPlayerID Then
                            If .TeamID <= 32 Then
                                .SetExperience(.GetExperience(1) + 1, 1)
                            ElseIf .TeamID <= 64 Then
                                .SetExperience(.GetExperience(2) + 1, 2)
                            ElseIf .TeamID <= 136 Then
                                .SetExperience(.GetExperience(3) + 1, 3)
                            End If
                        End If
                        ' A GM season counts as winning when WinPct is above 500, and counts as a
                        ' playoff season when the team has a PlayoffSeed above 0.
                        If (TeamList.Item(.TeamID).GMID = .NonPlayerID) Then
                            .GMExperience = .GMExperience + 1
                            If TeamList.Item(.TeamID).WinPct > 500 Then
                                .GMWinSeasons = .GMWinSeasons + 1
                            End If
                            If TeamList.Item(.TeamID).PlayoffSeed > 0 Then
                                .GMPlayoffs = .GMPlayoffs + 1
                            End If
                        End If

                        ' Move current evaluations toward their potential
                        rTemp = RandomRange(5, 44)
                        ' Each current rating (index 1) moves toward its potential (index 2) by
                        ' rTemp percent of the gap, and Int rounds down. For current 60, potential
                        ' 80 and rTemp 25, the result is 60 + Int(20 * 0.25) = 65. For current 80,
                        ' potential 70 and rTemp 25, Int(-2.5) is -3, so the result is 77.
                        .SetEvalDef(.GetEvalDef(1) + Int((.GetEvalDef(2) - .GetEvalDef(1)) * (rTemp / 100)), 1)

                        rTemp = RandomRange(5, 44)
                        ' Same step for the offensive evaluation, with a fresh random percentage.
                        .SetEvalOff(.GetEvalOff(1) + Int((.GetEvalOff(2) - .GetEvalOff(1)) * (rTemp / 100)), 1)

                        rTemp = RandomRange(5, 44)
                        ' Same step for the potential evaluation, with a fresh random percentage.
                        .SetEvalPot(.GetEvalPot(1) + Int((.GetEvalPot(2) - .GetEvalPot(1)) * (rTemp / 100)), 1)

                        rTemp = RandomRange(5, 44)
                        ' Same step for player development, with a fresh random percentage.
                        .SetDevPlayer(.GetDevPlayer(1) + Int((.GetDevPlayer(2) - .GetDevPlayer(1)) * (rTemp / 100)), 1)

                        rTemp = RandomRange(5, 44)
                        ' Same step for strategy, with a fresh random percentage.
                        .SetStrategy(.GetStrategy(1) + Int((.GetStrategy(2) - .GetStrategy(1)) * (rTemp / 100)), 1)
                    End If

                    y = 0
                    ' Sums the five current ratings just updated, or left unchanged for
                    ' non-players without a team.
                    y = .GetEvalOff(1) + .GetEvalDef(1) + .GetEvalPot(1) + .GetDevPlayer(1) + .GetStrategy(1)


                    ' Level 1 needs experience slot 1 or slot 3 at 2 or more, or a sum of at least
                    ' 350; slot 2 experience is not considered. Below that, 300, 250 and anything
                    ' lower give levels 2, 3 and 4. For example, a sum of 310 with no experience
                    ' gives level 2.
                    If .GetExperience(1) >= 2 Or y >= 350 Or .GetExperience(3) >= 2 Then
                        .CoachLevel = 1
                    ElseIf y >= 300 Then
                        .CoachLevel = 2
                    ElseIf y >= 250 Then
                        .CoachLevel = 3
                    Else
                        .CoachLevel = 4
                    End If
                End With
            Next j

            ' Empties the per-season media, draft, rookie and preview tables in the game database.
            ' This comes after the coach-history step, which needed the Champions rows kept in the
            ' same database.
            g_gameDB.executeSQL("DELETE FROM MediaMag")

            g_gameDB.executeSQL("DELETE FROM MediaNews")

            g_gameDB.executeSQL("DELETE FROM MockDraft")

            g_gameDB.executeSQL("DELETE FROM FantasyGuide")

            g_gameDB.executeSQL("DELETE FROM Rookies")

            g_gameDB.executeSQL("DELETE FROM TopRookies")

            g_gameDB.executeSQL("DELETE FROM SeasonPrev")

            ' The commissioner database loses its emails and ratings.
            g_commishDB.executeSQL("DELETE FROM Emails")
            g_commishDB.executeSQL("DELETE FROM Ratings")

            ' Deletes every .bbg file in the save's logs folder, and only when fileExists reports
            ' a match for the wildcard path.
            If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName(0) & "/logs/*.bbg") Then
                Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName(0) & "/logs/*.bbg")
            End If


            For j = 1 To NonPlayerList.Count
                If NonPlayerList.Item(j).IsHuman Then
                    ' Each human's own database, looked up by NonPlayerID, has its emails, calls
                    ' and scouting records cleared.
                    g_ownerDB(NonPlayerList.Item(j).NonPlayerID).executeSQL("DELETE FROM Emails")
                    g_ownerDB(NonPlayerList.Item(j).NonPlayerID).executeSQL("DELETE FROM Calls")
                    g_ownerDB(NonPlayerList.Item(j).NonPlayerID).executeSQL("DELETE FROM Scouted")
                End If
            Next


            'CHECK FOR RECORDS
            CheckForRecords()

            'CLEAR THE DECKS
            UpdateStats()
            ' These calls run only after the ratings, champion and coach-history rows above have
            ' been written.
            UpdateTeams()
            WorsenPlayers()
            ' Transactions, awards and suggestions each start the new season as a fresh, empty
            ' list object.
            TransactionList = Nothing
            TransactionList = New clsTransactionList
            AwardList = Nothing
            AwardList = New clsAwardList
            SuggestionList = Nothing
            SuggestionList = New clsSuggestionList

            'UPDATE PLAYERS RETIREMENTS
            RetirePlayers()

            'UPDATE FIRED GM JOBS
            FireGMs()

            'GET ROOKIES
            GetRookies()

            'UPDATE CAP VALUE
            If League.UseInflation Then
                ' Runs only when inflation is turned on for the league.
                UpdateCap()
            End If

            'UPDATE EURO CUPS
            If Not League.IgnoreForeign Then
                ' Runs only when foreign leagues are in use, matching the guard on the Euro
                ' experience and champion steps.
                UpdateEuroCups()
            End If

            'RESET Players Locations
            For i = 1 To League.NumTeams
                ' Only teams 1 to League.NumTeams have their inactive count reset, not every entry
                ' in TeamList.
                TeamList.Item(i).NumInactive = 0
            Next

        End If

    End Sub

End Class
