' Copies each player's end-of-season numbers into the SeasonStats and PlayoffStats tables, writing
' up to three rows per player in one pass over PlayerList. For the team's league the written row
' is a difference: the CurrentStatsList totals minus whatever SeasonStats rows already exist for
' that player in this season (LeagueID 1 or 3 and above). A second SeasonStats row with LeagueID 2
' is filled straight from DLeagueStatsList, and a PlayoffStats row straight from PlayoffStatsList.
' The in-memory lists, TeamList, League and g_gameDB are shared state read here. For each player
' the SELECT runs before that player's inserts, so the new rows never count against themselves.
Imports ElectricUI.Au.DataAccess

Partial Public Class CEndSeason

    ''' <summary>
    ''' Writes the stat rows for every player; nothing is returned. All database writes go through
    ''' g_gameDB.preparedInsert with a freshly built parameter list per row.
    ''' </summary>
    Private Sub UpdateStats()
        Dim sql As String
        ' Loop index over PlayerList. The loop runs from 1 to Count inclusive, so PlayerList.Item
        ' is addressed with indexes 1 through Count.
        Dim i2 As Integer
        Dim Games As Integer
        Dim GamesStarted As Integer
        Dim Minutes As Integer
        Dim FGAttempted As Integer
        Dim FGMade As Integer
        Dim FTAttempted As Integer
        Dim FTMade As Integer
        ' Named parameters for the row being inserted. It is replaced by a new list before each
        ' insert, so no parameter from an earlier row or player is carried into the next one.
        Dim MinorStats As New List(Of insertParameterSQLite)
        Dim FG3PAttempted As Integer
        Dim FG3PMade As Integer
        Dim Points As Integer
        Dim Assists As Integer
        Dim ORebs As Integer
        Dim DRebs As Integer
        Dim Blocks As Integer
        Dim Steals As Integer
        Dim Turnovers As Integer
        Dim DoubleDoubles As Integer
        Dim TripleDoubles As Integer
        Dim DQ As Integer
        Dim resultList As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))

        ' One pass per player. Each iteration can produce a main-league SeasonStats row, a
        ' LeagueID 2 SeasonStats row and a PlayoffStats row, each under its own independent
        ' condition.
        For i2 = 1 To PlayerList.Count
            ' The accumulators must start at zero for each player. Otherwise the previous player's
            ' stored totals would also be subtracted from this player's current totals.
            Games = 0
            GamesStarted = 0
            Minutes = 0
            FGAttempted = 0
            FGMade = 0
            FTAttempted = 0
            FTMade = 0
            FG3PAttempted = 0
            FG3PMade = 0
            Points = 0
            Assists = 0
            ORebs = 0
            DRebs = 0
            Blocks = 0
            Steals = 0
            Turnovers = 0
            DQ = 0
            DoubleDoubles = 0
            TripleDoubles = 0

            ' Loads the SeasonStats rows already saved for this player and season. Single quotes
            ' in the unique ID are doubled so the ID stays inside its SQL string literal, and
            ' SeasonID is numeric so it is placed unquoted. The LeagueID filter leaves out
            ' LeagueID 2, whose row is written separately from DLeagueStatsList and must not be
            ' subtracted from the main totals.
            resultList = g_gameDB.loadDataListSQL("SELECT * FROM SeasonStats WHERE PlayerID = '" & Replace(PlayerList.Item(i2).GetUniqueID, "'", "''") & "' AND SeasonID = " & League.SeasonID & " AND (LeagueID = 1 OR LeagueID >= 3)")
            ' Sums every matching row column by column. With no stored rows, all accumulators stay
            ' 0, and the full CurrentStatsList totals are written below. Each column value arrives
            ' as an Object and is converted implicitly when added to the Integer.
            For Each item As Dictionary(Of String, Object) In resultList
                ' Every column read here must exist in the SELECT * result and hold a number, or
                ' the conversion in the addition fails.
                Games = Games + item("G")
                GamesStarted = GamesStarted + item("GS")
                Minutes = Minutes + item("Minutes")
                FGAttempted = FGAttempted + item("FGA")
                FGMade = FGMade + item("FGM")
                FTAttempted = FTAttempted + item("FTA")
                FTMade = FTMade + item("FTM")
                FG3PAttempted = FG3PAttempted + item("FG3PA")
                FG3PMade = FG3PMade + item("FG3PM")
                Points = Points + item("Points")
                Assists = Assists + item("Assists")
                ORebs = ORebs + item("ORebs")
                DRebs = DRebs + item("DRebs")
                Blocks = Blocks + item("Blocks")
                Steals = Steals + item("Steals")
                Turnovers = Turnovers + item("Turnovers")
                DQ = DQ + item("DQ")
                DoubleDoubles = DoubleDoubles + item("DoubleDoubles")
                TripleDoubles = TripleDoubles + item("TripleDoubles")
            Next

            ' Only players on teams 1–32 or 65–136 get a main-league row. For example, TeamID 40
            ' falls in neither range, so it gets no row here and can only appear through the
            ' LeagueID 2 block below. TeamID 0 or below is also skipped.
            If (PlayerList.Item(i2).TeamID > 0 And PlayerList.Item(i2).TeamID <= 32) Or (PlayerList.Item(i2).TeamID > 64 And PlayerList.Item(i2).TeamID <= 136) Then

                ' New parameter list for this player's main-league SeasonStats row.
                MinorStats = New List(Of insertParameterSQLite)
                MinorStats.Add(New insertParameterSQLite With {.name = "@SeasonID", .value = League.SeasonID})
                ' Inside this branch TeamID is either 1–32, which maps to LeagueID 1, or 65–136,
                ' which takes the Else.
                If PlayerList.Item(i2).TeamID <= 32 Then
                    MinorStats.Add(New insertParameterSQLite With {.name = "@LeagueID", .value = 1})
                Else
                    ' For teams 65–136 the LeagueID is GetEuroDivision's result for that team
                    ' minus 10. For example, a result of 13 would store LeagueID 3, which the
                    ' SELECT above includes in later subtractions.
                    MinorStats.Add(New insertParameterSQLite With {.name = "@LeagueID", .value = GetEuroDivision(PlayerList.Item(i2).TeamID) - 10})
                End If
                ' This is the same unique ID used in the SELECT's PlayerID filter. The stat lists,
                ' however, are indexed by the separate PlayerID property.
                MinorStats.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(i2).GetUniqueID})
                MinorStats.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(i2).GetFirstName & " " & PlayerList.Item(i2).GetLastName})
                ' TeamList is indexed directly by TeamID, so an entry must exist at every TeamID
                ' that passes the range check.
                MinorStats.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList.Item(PlayerList.Item(i2).TeamID).GetCityName})
                MinorStats.Add(New insertParameterSQLite With {.name = "@TeamID", .value = PlayerList.Item(i2).TeamID})

                ' Each counting stat is the current total minus what is already stored. For
                ' example, 60 games in CurrentStatsList with 25 games in stored rows writes G =
                ' 35. The same subtraction applies to every column down to TripleDoubles.
                MinorStats.Add(New insertParameterSQLite With {.name = "@G", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).G - Games})
                MinorStats.Add(New insertParameterSQLite With {.name = "@GS", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).GS - GamesStarted})
                MinorStats.Add(New insertParameterSQLite With {.name = "@Minutes", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).Minutes - Minutes})
                MinorStats.Add(New insertParameterSQLite With {.name = "@FGA", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FGA - FGAttempted})
                MinorStats.Add(New insertParameterSQLite With {.name = "@FGM", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FGM - FGMade})
                MinorStats.Add(New insertParameterSQLite With {.name = "@FTA", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FTA - FTAttempted})
                MinorStats.Add(New insertParameterSQLite With {.name = "@FTM", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FTM - FTMade})
                MinorStats.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PA - FG3PAttempted})
                MinorStats.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PM - FG3PMade})
                MinorStats.Add(New insertParameterSQLite With {.name = "@Points", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).Points - Points})
                MinorStats.Add(New insertParameterSQLite With {.name = "@Assists", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).Assists - Assists})
                MinorStats.Add(New insertParameterSQLite With {.name = "@ORebs", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).ORebs - ORebs})
                MinorStats.Add(New insertParameterSQLite With {.name = "@DRebs", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).DRebs - DRebs})
                MinorStats.Add(New insertParameterSQLite With {.name = "@Steals", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).Steals - Steals})
                MinorStats.Add(New insertParameterSQLite With {.name = "@Blocks", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).Blocks - Blocks})
                MinorStats.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).Turnovers - Turnovers})
                MinorStats.Add(New insertParameterSQLite With {.name = "@DQ", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).DQ - DQ})
                MinorStats.Add(New insertParameterSQLite With {.name = "@DoubleDoubles", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).DoubleDoubles - DoubleDoubles})
                MinorStats.Add(New insertParameterSQLite With {.name = "@TripleDoubles", .value = CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).TripleDoubles - TripleDoubles})

                ' Shooting percentages use the same differences, not the season totals. For
                ' example, 45 FGM of 100 FGA gives 45/100 = 0.45, because VB's / on Integers
                ' yields a Double. When the attempt difference is zero or negative, 0 is stored
                ' instead of dividing.
                If CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FGA - FGAttempted > 0 Then
                    ' The numerator and denominator both subtract the stored sums, so the stored
                    ' fraction covers only the new games.
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FGPct", .value = (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FGM - FGMade) / (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FGA - FGAttempted)})
                Else
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FGPct", .value = 0})
                End If
                ' Free-throw percentage follows the FG rule: made over attempted on the
                ' differences, or 0 when no new attempts remain.
                If CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FTA - FTAttempted > 0 Then
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FTPct", .value = (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FTM - FTMade) / (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FTA - FTAttempted)})
                Else
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FTPct", .value = 0})
                End If
                ' Three-point percentage follows the same rule, using the FG3PA and FG3PM
                ' differences.
                If CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PA - FG3PAttempted > 0 Then
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FG3PPct", .value = (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PM - FG3PMade) / (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PA - FG3PAttempted)})
                Else
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FG3PPct", .value = 0})
                End If
                ' All per-game averages share the games difference as their denominator. For
                ' example, 700 new points over 35 new games gives PPG = 20.0. With zero or fewer
                ' new games, every average is stored as 0.
                If CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).G - Games > 0 Then
                    ' Minutes per game: the minutes difference divided by the games difference.
                    MinorStats.Add(New insertParameterSQLite With {.name = "@MPG", .value = (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).Minutes - Minutes) / (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).G - Games)})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@PPG", .value = (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).Points - Points) / (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).G - Games)})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@APG", .value = (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).Assists - Assists) / (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).G - Games)})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@ORPG", .value = (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).ORebs - ORebs) / (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).G - Games)})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@DRPG", .value = (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).DRebs - DRebs) / (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).G - Games)})
                    ' Rebounds per game combines both kinds. For example, 70 offensive plus 210
                    ' defensive rebounds over 35 games gives RPG = 8.0.
                    MinorStats.Add(New insertParameterSQLite With {.name = "@RPG", .value = (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).ORebs - ORebs + CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).DRebs - DRebs) / (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).G - Games)})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@SPG", .value = (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).Steals - Steals) / (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).G - Games)})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@BPG", .value = (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).Blocks - Blocks) / (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).G - Games)})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@TOPG", .value = (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).Turnovers - Turnovers) / (CurrentStatsList.Item(PlayerList.Item(i2).PlayerID).G - Games)})
                Else
                    ' The zero branch adds the same nine average parameters as the division
                    ' branch, so every placeholder in the INSERT still has a value.
                    MinorStats.Add(New insertParameterSQLite With {.name = "@MPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@PPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@APG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@ORPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@DRPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@RPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@SPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@BPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@TOPG", .value = 0})
                End If

                ' The 37 columns here match one-for-one the 37 parameters added above: 6 identity,
                ' 19 counts, 3 percentages and 9 averages. Adding a column means adding its
                ' parameter in both branches of each guarded block.
                sql = "INSERT INTO SeasonStats (SeasonID, LeagueID, PlayerID, PlayerName, Team, TeamID, G, GS, Minutes, MPG, FGA, FGM, FGPct, FTA, FTM, FTPct, FG3PA, FG3PM, FG3PPct, Points, PPG, Assists, APG, ORebs, DRebs, ORPG, DRPG, RPG, Steals, SPG, Blocks, BPG, Turnovers, TOPG, DQ, DoubleDoubles, TripleDoubles) VALUES (@SeasonID, @LeagueID, @PlayerID, @PlayerName, @Team, @TeamID, @G, @GS, @Minutes, @MPG, @FGA, @FGM, @FGPct, @FTA, @FTM, @FTPct, @FG3PA, @FG3PM, @FG3PPct, @Points, @PPG, @Assists, @APG, @ORebs, @DRebs, @ORPG, @DRPG, @RPG, @Steals, @SPG, @Blocks, @BPG, @Turnovers, @TOPG, @DQ, @DoubleDoubles, @TripleDoubles)"
                ' The row is inserted immediately, before this player's LeagueID 2 and playoff
                ' rows.
                g_gameDB.preparedInsert(sql, MinorStats, Nothing)
            End If

            'handle the 'd-league' players
            If DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).G > 0 Then

                ' This block does not depend on the main-league range check. Any player whose
                ' LeagueID 2 stats show at least one game gets a row, whatever their TeamID.
                MinorStats = New List(Of insertParameterSQLite)

                ' Same season ID as the main-league row.
                MinorStats.Add(New insertParameterSQLite With {.name = "@SeasonID", .value = League.SeasonID})
                ' LeagueID is fixed at 2 here. That keeps this row out of the SELECT above in
                ' later runs.
                MinorStats.Add(New insertParameterSQLite With {.name = "@LeagueID", .value = 2})
                ' Same unique ID and name format as the main-league row, so rows for one player
                ' share a PlayerID across leagues.
                MinorStats.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(i2).GetUniqueID})
                MinorStats.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(i2).GetFirstName & " " & PlayerList.Item(i2).GetLastName})

                ' Picks the team credited for LeagueID 2 play. A team in 33–64 is used as is. A
                ' team in 1–32 is replaced by its AffilID team; for example, team 10 with AffilID
                ' 40 stores team 40's city and TeamID 40. Any other TeamID stores
                ' League.GetSaveName(2) with TeamID 0.
                If PlayerList.Item(i2).TeamID > 32 And PlayerList.Item(i2).TeamID <= 64 Then
                    MinorStats.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList.Item(PlayerList.Item(i2).TeamID).GetCityName})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@TeamID", .value = PlayerList.Item(i2).TeamID})
                ElseIf PlayerList.Item(i2).TeamID > 0 And PlayerList.Item(i2).TeamID <= 32 Then
                    ' The affiliate's ID is looked up again in TeamList, so AffilID must be a
                    ' valid TeamList index for every team 1–32 whose players reach this branch.
                    MinorStats.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList.Item(TeamList.Item(PlayerList.Item(i2).TeamID).AffilID).GetCityName})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(PlayerList.Item(i2).TeamID).AffilID})
                Else
                    ' Fallback for players with no team in 1–64, such as TeamID 0 or teams above
                    ' 64. The row is attributed to the name from League.GetSaveName(2) under
                    ' TeamID 0.
                    MinorStats.Add(New insertParameterSQLite With {.name = "@Team", .value = League.GetSaveName(2)})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
                End If

                ' The LeagueID 2 counts are written as they are, with no subtraction, because
                ' stored LeagueID 2 rows are never summed.
                MinorStats.Add(New insertParameterSQLite With {.name = "@G", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                MinorStats.Add(New insertParameterSQLite With {.name = "@GS", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).GS})
                MinorStats.Add(New insertParameterSQLite With {.name = "@Minutes", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).Minutes})
                MinorStats.Add(New insertParameterSQLite With {.name = "@FGA", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FGA})
                MinorStats.Add(New insertParameterSQLite With {.name = "@FGM", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FGM})
                MinorStats.Add(New insertParameterSQLite With {.name = "@FTA", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FTA})
                MinorStats.Add(New insertParameterSQLite With {.name = "@FTM", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FTM})
                MinorStats.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PA})
                MinorStats.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PM})
                MinorStats.Add(New insertParameterSQLite With {.name = "@Points", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).Points})
                MinorStats.Add(New insertParameterSQLite With {.name = "@Assists", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).Assists})
                MinorStats.Add(New insertParameterSQLite With {.name = "@ORebs", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).ORebs})
                MinorStats.Add(New insertParameterSQLite With {.name = "@DRebs", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).DRebs})
                MinorStats.Add(New insertParameterSQLite With {.name = "@Steals", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).Steals})
                MinorStats.Add(New insertParameterSQLite With {.name = "@Blocks", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).Blocks})
                MinorStats.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).Turnovers})
                MinorStats.Add(New insertParameterSQLite With {.name = "@DQ", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).DQ})
                MinorStats.Add(New insertParameterSQLite With {.name = "@DoubleDoubles", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).DoubleDoubles})
                MinorStats.Add(New insertParameterSQLite With {.name = "@TripleDoubles", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).TripleDoubles})

                ' Percentages use the raw LeagueID 2 totals, with 0 when there are no attempts, as
                ' in the main-league block.
                If DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FGA > 0 Then
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FGPct", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FGM / DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FGA})
                Else
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FGPct", .value = 0})
                End If
                If DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FTA > 0 Then
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FTPct", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FTM / DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FTA})
                Else
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FTPct", .value = 0})
                End If
                If DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PA > 0 Then
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FG3PPct", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PM / DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PA})
                Else
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FG3PPct", .value = 0})
                End If
                ' Per-game averages divide each LeagueID 2 total by its games count. For example,
                ' 300 minutes over 12 games gives MPG = 25.0.
                If DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).G > 0 Then
                    MinorStats.Add(New insertParameterSQLite With {.name = "@MPG", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).Minutes / DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@PPG", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).Points / DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@APG", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).Assists / DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@ORPG", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).ORebs / DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@DRPG", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).DRebs / DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                    ' Rebounds per game is offensive plus defensive rebounds over games.
                    MinorStats.Add(New insertParameterSQLite With {.name = "@RPG", .value = (DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).ORebs + DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).DRebs) / DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@SPG", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).Steals / DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@BPG", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).Blocks / DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@TOPG", .value = DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).Turnovers / DLeagueStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                Else
                    MinorStats.Add(New insertParameterSQLite With {.name = "@MPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@PPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@APG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@ORPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@DRPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@RPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@SPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@BPG", .value = 0})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@TOPG", .value = 0})
                End If

                ' Same 37-column INSERT into SeasonStats as the main-league row; only the LeagueID
                ' and values differ.
                sql = "INSERT INTO SeasonStats (SeasonID, LeagueID, PlayerID, PlayerName, Team, TeamID, G, GS, Minutes, MPG, FGA, FGM, FGPct, FTA, FTM, FTPct, FG3PA, FG3PM, FG3PPct, Points, PPG, Assists, APG, ORebs, DRebs, ORPG, DRPG, RPG, Steals, SPG, Blocks, BPG, Turnovers, TOPG, DQ, DoubleDoubles, TripleDoubles) VALUES (@SeasonID, @LeagueID, @PlayerID, @PlayerName, @Team, @TeamID, @G, @GS, @Minutes, @MPG, @FGA, @FGM, @FGPct, @FTA, @FTM, @FTPct, @FG3PA, @FG3PM, @FG3PPct, @Points, @PPG, @Assists, @APG, @ORebs, @DRebs, @ORPG, @DRPG, @RPG, @Steals, @SPG, @Blocks, @BPG, @Turnovers, @TOPG, @DQ, @DoubleDoubles, @TripleDoubles)"
                g_gameDB.preparedInsert(sql, MinorStats, Nothing)
            End If

            'handle the playoff stats
            If PlayerList.Item(i2).TeamID > 0 And PlayerList.Item(i2).TeamID < 1000 Then
                ' Playoff rows are written only for players on a team with TeamID from 1 to 999
                ' whose PlayoffSeed is above 0. Every player on such a team gets a row, even with
                ' zero playoff games.
                If TeamList.Item(PlayerList.Item(i2).TeamID).PlayoffSeed > 0 Then
                    ' New parameter list for the PlayoffStats row.
                    MinorStats = New List(Of insertParameterSQLite)

                    MinorStats.Add(New insertParameterSQLite With {.name = "@SeasonID", .value = League.SeasonID})
                    ' Playoff LeagueID mapping: 1–32 gives 1 and 33–64 gives 2. Anything from 65
                    ' to 999 goes through GetEuroDivision minus 10, a wider range than the 65–136
                    ' accepted by the main-league block.
                    If PlayerList.Item(i2).TeamID <= 32 Then
                        MinorStats.Add(New insertParameterSQLite With {.name = "@LeagueID", .value = 1})
                    ElseIf PlayerList.Item(i2).TeamID <= 64 Then
                        MinorStats.Add(New insertParameterSQLite With {.name = "@LeagueID", .value = 2})
                    Else
                        ' Same GetEuroDivision minus 10 rule as the main-league row, so a team's
                        ' playoff and season rows carry the same LeagueID.
                        MinorStats.Add(New insertParameterSQLite With {.name = "@LeagueID", .value = GetEuroDivision(PlayerList.Item(i2).TeamID) - 10})
                    End If

                    ' Team and TeamID are always the player's own team here; no affiliate
                    ' substitution is made for playoff rows.
                    MinorStats.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(i2).GetUniqueID})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(i2).GetFirstName & " " & PlayerList.Item(i2).GetLastName})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList.Item(PlayerList.Item(i2).TeamID).GetCityName})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@TeamID", .value = PlayerList.Item(i2).TeamID})

                    ' Playoff counts come straight from PlayoffStatsList, with no subtraction of
                    ' stored rows.
                    MinorStats.Add(New insertParameterSQLite With {.name = "@G", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@GS", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).GS})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@Minutes", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).Minutes})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FGA", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FGA})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FGM", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FGM})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FTA", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FTA})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FTM", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FTM})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PA})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PM})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@Points", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).Points})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@Assists", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).Assists})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@ORebs", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).ORebs})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@DRebs", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).DRebs})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@Steals", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).Steals})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@Blocks", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).Blocks})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).Turnovers})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@DQ", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).DQ})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@DoubleDoubles", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).DoubleDoubles})
                    MinorStats.Add(New insertParameterSQLite With {.name = "@TripleDoubles", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).TripleDoubles})

                    ' Playoff percentages follow the same made-over-attempted rule, with 0 when
                    ' there are no attempts.
                    If PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FGA > 0 Then
                        MinorStats.Add(New insertParameterSQLite With {.name = "@FGPct", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FGM / PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FGA})
                    Else
                        MinorStats.Add(New insertParameterSQLite With {.name = "@FGPct", .value = 0})
                    End If
                    If PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FTA > 0 Then
                        MinorStats.Add(New insertParameterSQLite With {.name = "@FTPct", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FTM / PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FTA})
                    Else
                        MinorStats.Add(New insertParameterSQLite With {.name = "@FTPct", .value = 0})
                    End If
                    If PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PA > 0 Then
                        MinorStats.Add(New insertParameterSQLite With {.name = "@FG3PPct", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PM / PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).FG3PA})
                    Else
                        MinorStats.Add(New insertParameterSQLite With {.name = "@FG3PPct", .value = 0})
                    End If
                    ' This games check matters here because the seeding test above does not
                    ' require any playoff games. A seeded team's player with G = 0 takes the Else
                    ' and gets all nine averages stored as 0.
                    If PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).G > 0 Then
                        ' Playoff per-game averages divide each playoff total by playoff games.
                        ' For example, 90 points over 4 games gives PPG = 22.5.
                        MinorStats.Add(New insertParameterSQLite With {.name = "@MPG", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).Minutes / PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@PPG", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).Points / PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@APG", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).Assists / PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@ORPG", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).ORebs / PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@DRPG", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).DRebs / PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                        ' Playoff rebounds per game is offensive plus defensive rebounds over
                        ' playoff games.
                        MinorStats.Add(New insertParameterSQLite With {.name = "@RPG", .value = (PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).ORebs + PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).DRebs) / PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@SPG", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).Steals / PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@BPG", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).Blocks / PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@TOPG", .value = PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).Turnovers / PlayoffStatsList.Item(PlayerList.Item(i2).PlayerID).G})
                    Else
                        ' The zeroed averages keep all nine per-game placeholders bound, so the
                        ' INSERT still gets every parameter.
                        MinorStats.Add(New insertParameterSQLite With {.name = "@MPG", .value = 0})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@PPG", .value = 0})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@APG", .value = 0})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@ORPG", .value = 0})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@DRPG", .value = 0})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@RPG", .value = 0})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@SPG", .value = 0})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@BPG", .value = 0})
                        MinorStats.Add(New insertParameterSQLite With {.name = "@TOPG", .value = 0})
                    End If

                    ' Same 37 columns and parameter names as the SeasonStats inserts, but written
                    ' to the PlayoffStats table.
                    sql = "INSERT INTO PlayoffStats (SeasonID, LeagueID, PlayerID, PlayerName, Team, TeamID, G, GS, Minutes, MPG, FGA, FGM, FGPct, FTA, FTM, FTPct, FG3PA, FG3PM, FG3PPct, Points, PPG, Assists, APG, ORebs, DRebs, ORPG, DRPG, RPG, Steals, SPG, Blocks, BPG, Turnovers, TOPG, DQ, DoubleDoubles, TripleDoubles) VALUES (@SeasonID, @LeagueID, @PlayerID, @PlayerName, @Team, @TeamID, @G, @GS, @Minutes, @MPG, @FGA, @FGM, @FGPct, @FTA, @FTM, @FTPct, @FG3PA, @FG3PM, @FG3PPct, @Points, @PPG, @Assists, @APG, @ORebs, @DRebs, @ORPG, @DRPG, @RPG, @Steals, @SPG, @Blocks, @BPG, @Turnovers, @TOPG, @DQ, @DoubleDoubles, @TripleDoubles)"
                    ' The playoff row is this player's last write; the loop then moves to the next
                    ' index.
                    g_gameDB.preparedInsert(sql, MinorStats, Nothing)
                End If
            End If
        Next
    End Sub
End Class
