' Season-transition routines that work on the shared team, player, non-player and transaction
' lists. AIDLAssign sends young players from computer-run teams, and two-way players from every
' team, onto affiliate rosters. SummerCheckEnd fills empty summer rosters for human-owned teams.
' StartNewSeason zeroes player and team season statistics and folds the old record into career
' totals. OwnerChange randomly sells teams to newly generated owners. Each routine changes the
' collections in place, and AIDLAssign and OwnerChange also write rows through the SQLite insert
' wrappers. Wherever the whole TeamList is walked, indexes from NumTeams+1 to 32 are skipped and
' indexes above 32 are always included.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite
Imports ElectricUI.Au.DataAccess

Partial Module modProcesses


    '*******************************************************************************************
    '***                                      AIDLAssign                                    ****
    '***This sub assigns players with no more than one year of experience to their           ****
    '***affiliate in the AI DLeague.                                                          ****
    '*** Created: 4/5/20                                                                      ****
    '*******************************************************************************************
    Public Sub AIDLAssign()
        Dim i As Integer
        Dim n As Integer
        Dim Temp As Boolean
        ' One CRosterSetup instance is reused at the end to run Initialize on every roster after
        ' all players have moved.
        Dim CRosterSetup As New CRosterSetup
        Dim parameters As New List(Of insertParameterSQLite)
        Dim SQL As String
        Dim tName As String
        Dim CTrans As New clsTransaction


        For i = 1 To League.NumTeams
            With TeamList.Item(i)

                ' Temp becomes True only when the team has a GM (GMID > 0) who is human. Those
                ' teams skip the young-player sweep but still go through the two-way loop below.
                Temp = False
                If .GMID > 0 Then
                    If NonPlayerList.Item(.GMID).IsHuman = True Then Temp = True
                Else
                    Temp = False
                End If

                If Temp = False Then
                    ' Walks the depth chart from the last slot up to slot 11, so the deepest
                    ' reserves are sent first and slots 1 to 10 are never considered. With
                    ' NumPlayers = 15, the slots checked are 15, 14, 13, 12 and 11.
                    For n = .NumPlayers To 11 Step -1
                        ' A candidate needs no more than one year from GetExperience(1), must not
                        ' already be inactive and must have no injury. Under Option Strict Off
                        ' this is a plain And, so all three lookups run every time.
                        If PlayerList.Item(.GetDepthChart(n)).GetExperience(1) <= 1 And PlayerList.Item(.GetDepthChart(n)).Inactive = False And PlayerList.Item(.GetDepthChart(n)).InjuryID = 0 Then

                            ' Limits each team to two players sent down and keeps more than 12
                            ' active. Example: 15 players with 0 inactive gives 15 > 12, so the
                            ' player goes. After two assignments NumInactive = 2, and the Else
                            ' branch ends the scan.
                            If .NumInactive < 2 And .NumPlayers - .NumInactive > 12 Then

                                ' The affiliate is capped at 15 players. If it is full, this
                                ' candidate is skipped and the scan moves to the next slot.
                                If TeamList.Item(.AffilID).NumPlayers < 15 Then

                                    CTrans = New clsTransaction

                                    tName = ConvertPosition(PlayerList.Item(.GetDepthChart(n)).Position) & " " & PlayerList.Item(.GetDepthChart(n)).GetFirstName & " " & PlayerList.Item(.GetDepthChart(n)).GetLastName

                                    ' The in-memory transaction text embeds a player-link anchor
                                    ' carrying the PlayerID. The database row below stores plain
                                    ' text instead.
                                    sTransaction = .GetTeamName & " assign <a playerID=" & PlayerList.Item(.GetDepthChart(n)).PlayerID & " class='player-link'>" & tName & "</a> to " & TeamList.Item(.AffilID).GetCityName & " of the development league."
                                    tName = .GetTeamName & " assign " & tName & " to " & TeamList.Item(.AffilID).GetCityName & " of the development league."

                                    CTrans.GameDate = League.GameDate
                                    CTrans.TeamID = .TeamID
                                    CTrans.Season = League.SeasonID
                                    CTrans.SetAction(sTransaction)
                                    ' The transaction is kept in TransactionList with the current
                                    ' season. The same move is also written to the Transactions
                                    ' table.
                                    TransactionList.Add(CTrans)
                                    CTrans = Nothing

                                    ' A new parameter list is built for each insert, so values
                                    ' from an earlier player cannot carry into this row.
                                    parameters = New List(Of insertParameterSQLite)

                                    parameters.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(TeamList.Item(i).GetDepthChart(n)).GetUniqueID})
                                    parameters.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(TeamList.Item(i).GetDepthChart(n)).GetFirstName & " " & PlayerList.Item(TeamList.Item(i).GetDepthChart(n)).GetLastName})
                                    parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                    parameters.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                                    ' The stored text includes the game date formatted by
                                    ' ConvertDate, since the row has no link markup.
                                    parameters.Add(New insertParameterSQLite With {.name = "@Transaction", .value = "Assigned to " & TeamList.Item(TeamList.Item(i).AffilID).GetCityName & " of the development league (" & ConvertDate(League.GameDate) & ")"})
                                    parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(i).TeamID})

                                    SQL = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"

                                    g_gameDB.preparedInsert(SQL, parameters, Nothing)

                                    ' These counters drive the limit checks above. NumInactive
                                    ' feeds the two-player cap, and the affiliate's NumPlayers
                                    ' feeds the 15-player cap.
                                    .NumInactive = .NumInactive + 1

                                    ' The affiliate's count is raised before SetCurrentPlayers, so
                                    ' the player lands in the next free slot. Example: an
                                    ' affiliate holding 12 players puts him in slot 13.
                                    TeamList.Item(.AffilID).NumPlayers = TeamList.Item(.AffilID).NumPlayers + 1
                                    ' Setting Inactive stops the same player from being picked
                                    ' again, both by the candidate test above and by the two-way
                                    ' check below.
                                    PlayerList.Item(.GetDepthChart(n)).Inactive = True
                                    TeamList.Item(.AffilID).SetCurrentPlayers(.GetDepthChart(n), TeamList.Item(.AffilID).NumPlayers)

                                End If

                            Else


                                ' Setting n to 1 ends the For loop. The Step -1 makes n 0 at Next,
                                ' which is below the lower bound of 11. Once a team hits its
                                ' limit, no later slot could pass the check anyway.
                                n = 1

                            End If

                        End If
                    Next n

                End If

                ' Two-way players not already sent down go to the affiliate for every team,
                ' human-run ones included, while it holds fewer than 15 players.
                For n = 1 To 2

                    ' AndAlso tests that the two-way slot is filled (index > 0) before PlayerList
                    ' is looked up. No transaction or database row is written for these moves.
                    If .GetTwoWayPlayers(n) > 0 AndAlso Not PlayerList.Item(.GetTwoWayPlayers(n)).Inactive AndAlso TeamList.Item(.AffilID).NumPlayers < 15 Then

                        TeamList.Item(.AffilID).NumPlayers = TeamList.Item(.AffilID).NumPlayers + 1
                        TeamList.Item(.AffilID).SetCurrentPlayers(.GetTwoWayPlayers(n), TeamList.Item(.AffilID).NumPlayers)
                        PlayerList.Item(.GetTwoWayPlayers(n)).Inactive = True

                    End If

                Next n


            End With

        Next i

        ' Rosters are re-initialised only after every team's moves are done, so each affiliate is
        ' set up with its final intake.
        For i = 1 To League.NumTeams
            CRosterSetup.Initialize(i, False)
        Next i

        ' Indexes 33 to 64 are initialised as a fixed range, whatever the value of NumTeams.
        For i = 33 To 64
            CRosterSetup.Initialize(i, False)
        Next i
    End Sub
    ''' <summary>
    ''' Fills the summer roster of a human-owned team only when that roster is still empty.
    ''' Computer-run teams and human teams that already have summer players are left untouched.
    ''' </summary>
    Public Sub SummerCheckEnd()
        Dim n As Integer
        Dim i As Integer
        Dim Temp As Boolean
        Dim z As Integer
        Dim CRosterSetup As New CRosterSetup

        For n = 1 To League.NumTeams
            ' Temp = True means skip. It turns False only for a human-owned team whose summer
            ' roster has no players.
            Temp = True

            If TeamList.Item(n).HumanOwned = True Then
                If SummerTeamList.Item(n).NumPlayers = 0 Then
                    Temp = False
                End If
            End If

            If Temp = False Then
                ' The team's four coach IDs are copied into the summer team, keeping their slot
                ' numbers.
                For i = 1 To 4
                    SummerTeamList.Item(n).SetCoachID(TeamList.Item(n).GetCoachID(i), i)
                Next i


                ' Scans all 20 roster slots. Empty slots hold 0 and are ignored.
                For i = 1 To 20
                    z = TeamList.Item(n).GetCurrentPlayers(i)
                    If z > 0 Then
                        ' Eligible players are 27 or younger with at most three years' experience,
                        ' and either under 1420 credits or with no experience at all. Example: age
                        ' 25, two years, 1500 credits is excluded, while a first-year player with
                        ' 2000 credits is included.
                        If PlayerList.Item(z).Age <= 27 And PlayerList.Item(z).GetExperience(1) <= 3 And (PlayerList.Item(z).Credits < 1420 Or PlayerList.Item(z).GetExperience(1) = 0) Then

                            ' Qualifying players are appended in roster order, with no cap beyond
                            ' the 20 slots scanned.
                            SummerTeamList.Item(n).NumPlayers = SummerTeamList.Item(n).NumPlayers + 1
                            SummerTeamList.Item(n).SetCurrentPlayers(z, SummerTeamList.Item(n).NumPlayers)

                        End If
                    End If
                Next i

                ' Initialize is run for this team index only after the summer roster has been
                ' filled.
                CRosterSetup.Initialize(n, False)


            End If

        Next n
    End Sub
    ''' <summary>
    ''' Clears all season-level state. Anything that still needs last season's player or team
    ''' statistics must read them before this runs, because only wins and losses are kept, as career
    ''' totals.
    ''' </summary>
    Public Sub StartNewSeason()
        Dim z As Integer
        Dim Ctemp As clsStat
        Dim i As Integer
        Dim n As Integer
        Dim cTemp2 As clsStat

        ' The same index z is used for PlayerList and all three stat lists. Each stat list
        ' therefore needs at least PlayerList.Count entries, aligned by player index.
        For z = 1 To PlayerList.Count
            Ctemp = CurrentStatsList.Item(z)
            With Ctemp
                .APG = 0
                .Assists = 0
                .Blocks = 0
                .BPG = 0
                .DoubleDoubles = 0
                .DQ = 0
                .DRebs = 0
                .DrivesFaced = 0
                .DrivesStopped = 0
                .dRPG = 0
                .Ejections = 0
                .FG3PA = 0
                .FG3PM = 0
                .FG3PPct = 0
                .FGA = 0
                .FGM = 0
                .FGPct = 0
                .Fouls = 0
                .FTA = 0
                .FTM = 0
                .FTPct = 0
                .G = 0
                .GS = 0
                .Minutes = 0
                .MPG = 0
                .OffFloor = 0
                .OnFloor = 0
                .ORebs = 0
                .ORPG = 0
                .Points = 0
                .PointsAllowed = 0
                .PPG = 0
                .RPG = 0
                .SeasonID = 0
                .ShotsFaced = 0
                .SPG = 0
                .Steals = 0
                ' SetTeam(0) and SeasonID = 0 leave the record tied to no team or season until the
                ' new season assigns them.
                .SetTeam(0)
                .Techs = 0
                .TOForced = 0
                .TOPG = 0
                .Touches = 0
                .TripleDoubles = 0
                .Turnovers = 0

                ' Attempts and makes are cleared for all 16 shot-location slots.
                For i = 1 To 16
                    .SetFGLocA(0, i)
                    .SetFGLocM(0, i)
                Next i

            End With

            ' The development-league record is reset field for field in the same way as the
            ' current-season record.
            CTemp2 = DLeagueStatsList.Item(z)
            With CTemp2
                .APG = 0
                .Assists = 0
                .Blocks = 0
                .BPG = 0
                .DoubleDoubles = 0
                .DQ = 0
                .DRebs = 0
                .DrivesFaced = 0
                .DrivesStopped = 0
                .dRPG = 0
                .Ejections = 0
                .FG3PA = 0
                .FG3PM = 0
                .FG3PPct = 0
                .FGA = 0
                .FGM = 0
                .FGPct = 0
                .Fouls = 0
                .FTA = 0
                .FTM = 0
                .FTPct = 0
                .G = 0
                .GS = 0
                .Minutes = 0
                .MPG = 0
                .OffFloor = 0
                .OnFloor = 0
                .ORebs = 0
                .ORPG = 0
                .Points = 0
                .PointsAllowed = 0
                .PPG = 0
                .RPG = 0
                .SeasonID = 0
                .ShotsFaced = 0
                .SPG = 0
                .Steals = 0
                .SetTeam(0)
                .Techs = 0
                .TOForced = 0
                .TOPG = 0
                .Touches = 0
                .TripleDoubles = 0
                .Turnovers = 0

                For i = 1 To 16
                    .SetFGLocA(0, i)
                    .SetFGLocM(0, i)
                Next i

            End With

            ' The playoff record gets the same reset, so all three records start the season empty.
            Dim XTemp As clsStat = PlayoffStatsList.Item(z)

            With XTemp

                .APG = 0
                .Assists = 0
                .Blocks = 0
                .BPG = 0
                .DoubleDoubles = 0
                .DQ = 0
                .DRebs = 0
                .DrivesFaced = 0
                .DrivesStopped = 0
                .dRPG = 0
                .Ejections = 0
                .FG3PA = 0
                .FG3PM = 0
                .FG3PPct = 0
                .FGA = 0
                .FGM = 0
                .FGPct = 0
                .Fouls = 0
                .FTA = 0
                .FTM = 0
                .FTPct = 0
                .G = 0
                .GS = 0
                .Minutes = 0
                .MPG = 0
                .OffFloor = 0
                .OnFloor = 0
                .ORebs = 0
                .ORPG = 0
                .Points = 0
                .PointsAllowed = 0
                .PPG = 0
                .RPG = 0
                .SeasonID = 0
                .ShotsFaced = 0
                .SPG = 0
                .Steals = 0
                .SetTeam(0)
                .Techs = 0
                .TOForced = 0
                .TOPG = 0
                .Touches = 0
                .TripleDoubles = 0
                .Turnovers = 0

                For i = 1 To 16
                    .SetFGLocA(0, i)
                    .SetFGLocM(0, i)
                Next i

            End With

            ' The per-game stats list is dropped, and the month and week counters are zeroed for
            ' the new season.
            PlayerList.Item(z).clsGameStatsList = Nothing

            PlayerList.Item(z).MonthG = 0
            PlayerList.Item(z).MonthScore = 0
            PlayerList.Item(z).WeekG = 0
            PlayerList.Item(z).WeekScore = 0

        Next z


        ' The season's event flags are cleared so they read as not done, and LastHTML is set back
        ' to 0.
        League.ThreePointDone = False
        League.DunkDone = False
        League.RookieGameDone = False
        League.ASGDone = False
        League.LastHTML = 0

        For z = 1 To TeamList.Count
            ' Skips unused slots between NumTeams+1 and 32 but includes every index above 32.
            If z <= League.NumTeams Or z > 32 Then
                With TeamList.Item(z)

                    ' Career totals must be updated before Wins and Losses are zeroed. In the
                    ' reverse order, only 0 would be added.
                    .TeamWins = .TeamWins + .Wins
                    .TeamLosses = .TeamLosses + .Losses
                    .AvgAttend = 0
                    .ConfWins = 0
                    .ConfLosses = 0
                    .DivWins = 0
                    .DivLosses = 0
                    .GamesPlayed = 0
                    .Losses = 0
                    .PlayoffLosses = 0
                    .PlayoffWins = 0
                    .TotalAttend = 0
                    .WinPct = 0
                    .Wins = 0
                    .HomeWins = 0
                    .HomeLosses = 0
                    .AwayWins = 0
                    .AwayLosses = 0
                    .TC_Team_DefSet = 0
                    .TC_Team_Film = 0
                    .TC_Team_OffSet = 0
                    .TC_Team_Running = 0
                    .TC_Team_Scrimmage = 0
                    .TC_Team_Strategy = 0

                    ' Training-camp allocations are cleared for all five positions.
                    For i = 1 To 5
                        .SetTC_Pos_Def(0, i)
                        .SetTC_Pos_Hdl(0, i)
                        .SetTC_Pos_Off(0, i)
                        .SetTC_Pos_Pass(0, i)
                        .SetTC_Pos_Reb(0, i)
                    Next i

                End With


                With TeamStatsList.Item(z)

                    .OpponentAssists = 0
                    .OpponentBlocks = 0
                    .OpponentFG3PA = 0
                    .OpponentFG3PM = 0
                    .OpponentFGA = 0
                    .OpponentFGM = 0
                    .OpponentFTA = 0
                    .OpponentFTM = 0
                    .OpponentPoints = 0
                    .OpponentOffRebounds = 0
                    .OpponentDefRebounds = 0
                    .OpponentSteals = 0
                    .OpponentTurnovers = 0


                    .TeamAssists = 0
                    .TeamBlocks = 0
                    .TeamFG3PA = 0
                    .TeamFG3PM = 0
                    .TeamFGA = 0
                    .TeamFGM = 0
                    .TeamFTA = 0
                    .TeamFTM = 0
                    .TeamG = 0
                    .TeamPoints = 0
                    .TeamOffRebounds = 0
                    .TeamDefRebounds = 0
                    .TeamSteals = 0
                    .TeamTurnovers = 0

                    'Lineup combos
                    For i = 1 To 5
                        ' Clears 5 × 500 lineup-combination entries.
                        For n = 1 To 500
                            .SetLineupCombo(0, i, n)
                        Next n
                    Next i


                    'Lineup Stat total

                    For i = 1 To 22
                        ' Clears 22 × 500 lineup statistics.
                        For n = 1 To 500
                            .SetLineupStat(0, i, n)
                        Next n
                    Next i

                End With

            End If

        Next z

        ' The free-agent list is replaced by a new empty instance rather than cleared entry by
        ' entry.
        FAList = Nothing
        FAList = New clsFAList

    End Sub
    ''' <summary>
    ''' Each eligible team may be sold. A sale replaces the owner's name, photo and four traits, and
    ''' resets tenure and cash. A human GM is sent a welcome email, and a sale transaction is
    ''' logged.
    ''' </summary>
    Public Sub OwnerChange()
        Dim i As Integer
        Dim n As Integer
        Dim z As Integer
        Dim sTemp As String
        Dim fName As String
        Dim lName As String
        Dim Temp As Boolean
        Dim sAction As String
        Dim sMessage As String
        Dim CTrans As New clsTransaction
        Dim SQL As String
        Dim parameters As New List(Of insertParameterSQLite)

        For i = 1 To TeamList.Count
            If i <= League.NumTeams Or i > 32 Then

                ' The chance of a sale grows with tenure. With draws of 1 to 100, an owner of 5
                ' years sells on draws 1 to 5, and an owner of 100 or more years always sells.
                n = RandomRange(1, 100)

                If n <= TeamList.Item(i).YearsOwned Then

                    ' The outgoing owner's name is kept for the sale announcement built at the
                    ' end.
                    sTemp = TeamList.Item(i).GetOwnerName

                    fName = GetFirstName(True, "US", 0)
                    lName = GetLastName(True, "US")

                    TeamList.Item(i).SetOwnerName(fName & " " & lName)

                    Temp = False

                    ' Draws photo numbers from 1 to 40 until the formatted name matches the photo
                    ' of none of the teams 1 to NumTeams. Teams above 32 are not compared.
                    While Temp = False

                        Temp = True

                        z = RandomRange(1, 40)

                        For n = 1 To League.NumTeams
                            If "fac/" & Format(z, "000") & ".jpg" = TeamList.Item(n).GetOwnerPhoto Then
                                Temp = False
                            End If
                        Next n

                    End While

                    TeamList.Item(i).SetOwnerPhoto(Format(z, "000") & ".jpg")

                    n = RandomRange(1, 100)

                    ' Tiers come from one draw of 1 to 100: 1–10 gives 1, 11–30 gives 2, 31–70
                    ' gives 3, 71–90 gives 4 and 91–100 gives 5. That is a 10/20/40/20/10 spread,
                    ' so a draw of 75 gives tier 4.
                    If n <= 10 Then
                        TeamList.Item(i).OwnerSpend = 1
                    ElseIf n > 10 And n <= (10 + 20) Then
                        TeamList.Item(i).OwnerSpend = 2
                    ElseIf n > 30 And n <= (10 + 20 + 40) Then
                        TeamList.Item(i).OwnerSpend = 3
                    ElseIf n > 70 And n <= (10 + 20 + 40 + 20) Then
                        TeamList.Item(i).OwnerSpend = 4
                    Else
                        TeamList.Item(i).OwnerSpend = 5
                    End If

                    ' OwnerWin, OwnerPatience and OwnerStar each take a fresh draw under the same
                    ' tier scheme.
                    n = RandomRange(1, 100)

                    If n <= 10 Then
                        TeamList.Item(i).OwnerWin = 1
                    ElseIf n > 10 And n <= (10 + 20) Then
                        TeamList.Item(i).OwnerWin = 2
                    ElseIf n > 30 And n <= (10 + 20 + 40) Then
                        TeamList.Item(i).OwnerWin = 3
                    ElseIf n > 70 And n <= (10 + 20 + 40 + 20) Then
                        TeamList.Item(i).OwnerWin = 4
                    Else
                        TeamList.Item(i).OwnerWin = 5
                    End If

                    n = RandomRange(1, 100)

                    If n <= 10 Then
                        TeamList.Item(i).OwnerPatience = 1
                    ElseIf n > 10 And n <= (10 + 20) Then
                        TeamList.Item(i).OwnerPatience = 2
                    ElseIf n > 30 And n <= (10 + 20 + 40) Then
                        TeamList.Item(i).OwnerPatience = 3
                    ElseIf n > 70 And n <= (10 + 20 + 40 + 20) Then
                        TeamList.Item(i).OwnerPatience = 4
                    Else
                        TeamList.Item(i).OwnerPatience = 5
                    End If

                    n = RandomRange(1, 100)

                    If n <= 10 Then
                        TeamList.Item(i).OwnerStar = 1
                    ElseIf n > 10 And n <= (10 + 20) Then
                        TeamList.Item(i).OwnerStar = 2
                    ElseIf n > 30 And n <= (10 + 20 + 40) Then
                        TeamList.Item(i).OwnerStar = 3
                    ElseIf n > 70 And n <= (10 + 20 + 40 + 20) Then
                        TeamList.Item(i).OwnerStar = 4
                    Else
                        TeamList.Item(i).OwnerStar = 5
                    End If

                    ' A new owner starts with zero tenure and zero cash.
                    TeamList.Item(i).YearsOwned = 0
                    TeamList.Item(i).Cash = 0

                    If League.IgnoreForeign = False Then
                        ' Only teams above 32 get starting cash, and only while IgnoreForeign is
                        ' off. Cash is 150000 × Overall, scaled by spend tier. Example: Overall 60
                        ' gives 9,000,000, and tier 5 raises it to 24,750,000.
                        If i > 32 Then
                            TeamList.Item(i).Cash = Int((150000) * TeamList.Item(i).Overall)
                            If TeamList.Item(i).OwnerSpend = 5 Then
                                TeamList.Item(i).Cash = CInt(Int(TeamList.Item(i).Cash * 2.75))
                            ElseIf TeamList.Item(i).OwnerSpend = 4 Then
                                TeamList.Item(i).Cash = Int(TeamList.Item(i).Cash * 2)
                            ElseIf TeamList.Item(i).OwnerSpend = 3 Then
                                TeamList.Item(i).Cash = CInt(Int(TeamList.Item(i).Cash * 1.25))
                            ElseIf TeamList.Item(i).OwnerSpend = 2 Then
                                TeamList.Item(i).Cash = Int(TeamList.Item(i).Cash * 1)
                            ElseIf TeamList.Item(i).OwnerSpend = 1 Then
                                TeamList.Item(i).Cash = CInt(Int(TeamList.Item(i).Cash * 0.75))
                            End If
                        End If
                    End If

                    If TeamList.Item(i).GMID > 0 Then
                        ' The GM's FireRating is reset to 0 when ownership changes.
                        NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = 0

                        If NonPlayerList.Item(TeamList.Item(i).GMID).IsHuman = True Then

                            ' The sound plays only when email sounds are on and this GM is the
                            ' user currently loaded.
                            If EmailSoundPlay = True And UserLoaded = NonPlayerList.Item(TeamList.Item(i).GMID).NonPlayerID Then
                                PlayNonLoopSound("app\sound\email.wav")
                            End If

                            sMessage = "Hello, I just wanted to send you a quick email to introduce myself to you. I have just purchased the team and look forward to working with you. I will give you a call shortly to talk about my goals for this team."

                            parameters = New List(Of insertParameterSQLite)
                            parameters.Add(New insertParameterSQLite With {.name = "@From", .value = TeamList.Item(i).GetOwnerName})
                            parameters.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Welcome From Your New Owner"})
                            parameters.Add(New insertParameterSQLite With {.name = "@Message", .value = sMessage})
                            ' The email is stamped with day 365, not the current game date.
                            parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = 365})
                            parameters.Add(New insertParameterSQLite With {.name = "@UserID", .value = TeamList.Item(i).GMID})
                            parameters.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                            parameters.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                            parameters.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                            parameters.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                            parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(i).TeamID})
                            parameters.Add(New insertParameterSQLite With {.name = "@Type", .value = ""})

                            SQL = "INSERT INTO Emails ([From], Subject, Message, Day, " &
                                    "UserID, ActionNeeded, ActionTaken, Read, Player, " &
                                    "TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, " &
                                    "@ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                            ' The email goes into the database of that GM's own owner file,
                            ' selected by NonPlayerID.
                            g_ownerDB(NonPlayerList.Item(TeamList.Item(i).GMID).NonPlayerID).preparedInsert(SQL, parameters, Nothing)

                        End If

                    End If

                    sAction = sTemp & " has sold the " & TeamList.Item(i).GetCityName() & " " & TeamList.Item(i).GetTeamName & " To " & TeamList.Item(i).GetOwnerName

                    CTrans = New clsTransaction

                    CTrans.GameDate = League.GameDate
                    CTrans.TeamID = TeamList.Item(i).TeamID
                    ' The sale is logged against the following season, unlike the assignment
                    ' transactions, which use the current SeasonID.
                    CTrans.Season = League.SeasonID + 1
                    CTrans.SetAction(sAction)
                    TransactionList.Add(CTrans)

                End If

            End If
        Next i


    End Sub
End Module
