' Copies college-era records into the game database and checks whether a team can afford a
' contract extension under the salary cap. ImportDDSCBStats opens a separate SQLite career file,
' finds each player whose TeamID is 500 by name and college, and copies that player's season stat
' rows and award rows into g_gameDB under the player's local unique ID. CheckExtension adds a
' team's committed salaries for one contract year to lSalaryDemand and compares the total with the
' league cap. lSalaryDemand has to hold the amount being tested before CheckExtension is called,
' because nothing in this file assigns it.
Partial Public Class CEndSeason
    ''' <summary>
    ''' Salary being tested in CheckExtension, added to the team's existing commitments for the
    ''' year; CheckExtension reads it as it stands and never sets it.
    ''' </summary>
    Private lSalaryDemand As Int32

    ''' <summary>
    ''' For each qualifying player, season rows are copied first, then award rows. The awards query
    ''' reuses the PlayerID taken from the season rows, so the two loops must stay in this order.
    ''' </summary>
    Private Sub ImportDDSCBStats()
        Dim iCount As Integer
        Dim strPlayerName As String
        Dim parameters As List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim insert As String
        Dim stats As List(Of Dictionary(Of String, Object))
        Dim playerID As Long
        ' Cleared first so that g_miscDB is left as Nothing when the career file is missing,
        ' instead of still pointing at an earlier connection.
        g_miscDB = Nothing
        ' The file name is appended straight onto the path GetDDSCBPath returns, so that path has
        ' to end with a separator for the file to be found.
        Dim sMiscDB As String = League.GetDDSCBPath() + "career.cbb"
        ' If there is no career file, the import does nothing and no error is raised.
        If fileExists(sMiscDB) Then
            g_miscDB = New ElectricUI.Au.DataAccess.SQLite(sMiscDB, True, False)
            ' PlayerList is walked with 1-based indexes, from 1 up to Count inclusive.
            For iCount = 1 To PlayerList.Count()
                ' Only players with TeamID exactly 500 are imported; everyone else is skipped.
                If PlayerList(iCount).TeamID = 500 Then
                    ' The source rows are matched by full name in "First Last" form with one
                    ' space, so the format has to match the PlayerName values stored in the career
                    ' file.
                    strPlayerName = PlayerList(iCount).GetFirstName() & " " & PlayerList(iCount).GetLastName()
                    ' Reset for each player, so a player with no season rows gets PlayerID = 0 in
                    ' the awards query and does not inherit the ID of the previous player.
                    playerID = 0
                    ' The name and the college are placed in the SQL as literals, and any single
                    ' quote is doubled so it stays inside the string; O'Neil becomes O''Neil. Rows
                    ' come back newest SeasonID first.
                    stats = g_miscDB.loadDataListSQL("SELECT  * FROM SeasonStats WHERE PlayerName = '" & Replace(strPlayerName, "'", "''") & "' AND Team = '" & Replace(PlayerList(iCount).GetCollege, "'", "''") & "' ORDER BY SeasonID Desc")
                    For Each stat In stats
                        ' Overwritten on every row, so after the loop it holds the PlayerID of the
                        ' last row read, which is the oldest season because of the descending
                        ' order.
                        playerID = stat("PlayerID")
                        ' A new parameter list is built for each row, so no values carry over from
                        ' the previous insert.
                        parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@SeasonID",
                                       .value = stat("SeasonID")
                        })
                        ' LeagueID and TeamID are written as 0 on every imported row, not copied
                        ' from the source.
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@LeagueID",
                                       .value = 0
                        })
                        ' The source PlayerID is replaced by the local player's unique ID, so the
                        ' copied rows attach to the player in this game.
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@PlayerID",
                                       .value = PlayerList(iCount).GetUniqueID()
                        })
                        ' The name is built again in the same "First Last" form used for matching.
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@PlayerName",
                                       .value = PlayerList(iCount).GetFirstName() & " " & PlayerList(iCount).GetLastName()
                        })
                        ' Team is copied from the source row, so it holds the college name that
                        ' matched the query.
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@Team",
                                       .value = stat("Team")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@TeamID",
                                       .value = 0
                        })
                        ' The remaining counting stats, percentages and per-game averages are
                        ' copied unchanged from the source row. Nothing is recalculated here.
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@G",
                                       .value = stat("G")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@GS",
                                       .value = stat("GS")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@Minutes",
                                       .value = stat("Minutes")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@FGA",
                                       .value = stat("FGA")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@FGM",
                                       .value = stat("FGM")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@FTA",
                                       .value = stat("FTA")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@FTM",
                                       .value = stat("FTM")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@FG3PA",
                                       .value = stat("FG3PA")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@FG3PM",
                                       .value = stat("FG3PM")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@Points",
                                       .value = stat("Points")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@Assists",
                                       .value = stat("Assists")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@ORebs",
                                       .value = stat("ORebs")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@DRebs",
                                       .value = stat("DRebs")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@Steals",
                                       .value = stat("Steals")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@Blocks",
                                       .value = stat("Blocks")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@Turnovers",
                                       .value = stat("Turnovers")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@DQ",
                                       .value = stat("DQ")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@DoubleDoubles",
                                       .value = stat("DoubleDoubles")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@TripleDoubles",
                                       .value = stat("TripleDoubles")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@FGPct",
                                       .value = stat("FGPct")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@FTPct",
                                       .value = stat("FTPct")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@FG3PPct",
                                       .value = stat("FG3PPct")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@MPG",
                                       .value = stat("MPG")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@PPG",
                                       .value = stat("PPG")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@APG",
                                       .value = stat("APG")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@ORPG",
                                       .value = stat("ORPG")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@DRPG",
                                       .value = stat("DRPG")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@RPG",
                                       .value = stat("RPG")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@SPG",
                                       .value = stat("SPG")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@BPG",
                                       .value = stat("BPG")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@TOPG",
                                       .value = stat("TOPG")
                        })

                        ' The column list and VALUES list pair each column with the parameter of
                        ' the same name, so the order of the Add calls above does not have to
                        ' match the column order.
                        insert = "INSERT INTO SeasonStats " _
                            & "(SeasonID, LeagueID, PlayerID, PlayerName, Team, TeamID, G, GS, Minutes, MPG, FGA, FGM, FGPct, FTA, FTM, FTPct, FG3PA, FG3PM, FG3PPct, Points, PPG, Assists, APG, ORebs, DRebs, ORPG, DRPG, RPG, Steals, SPG, Blocks, BPG, Turnovers, TOPG, DQ, DoubleDoubles, TripleDoubles) VALUES " _
                            & "(@SeasonID, @LeagueID, @PlayerID, @PlayerName, @Team, @TeamID, @G, @GS, @Minutes, @MPG, @FGA, @FGM, @FGPct, @FTA, @FTM, @FTPct, @FG3PA, @FG3PM, @FG3PPct, @Points, @PPG, @Assists, @APG, @ORebs, @DRebs, @ORPG, @DRPG, @RPG, @Steals, @SPG, @Blocks, @BPG, @Turnovers, @TOPG, @DQ, @DoubleDoubles, @TripleDoubles)"

                        ' Rows go into g_gameDB, not the career file they were read from.
                        g_gameDB.preparedInsert(insert, parameters, Nothing)
                    Next

                    ' Awards are looked up by the PlayerID kept from the last season row, placed
                    ' in the SQL as a number. With no season rows this becomes PlayerID = 0.
                    stats = g_miscDB.loadDataListSQL("SELECT  * FROM Awards WHERE PlayerID = " & playerID & " ORDER BY Season Desc")
                    For Each stat In stats
                        ' As with season rows, the local unique ID and name replace the source
                        ' values, and TeamID is written as 0.
                        parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@PlayerID",
                                       .value = PlayerList(iCount).GetUniqueID()
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@TeamID",
                                       .value = 0
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@PlayerName",
                                       .value = PlayerList(iCount).GetFirstName() & " " & PlayerList(iCount).GetLastName()
                        })
                        ' Season and AwardName are the only fields copied from the source award
                        ' row.
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@Season",
                                       .value = stat("Season")
                        })
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                                       .name = "@AwardName",
                                       .value = stat("AwardName")
                        })

                        insert = "INSERT INTO Awards " _
                            & "(PlayerID, TeamID, PlayerName, Season, AwardName) VALUES " _
                            & "(@PlayerID, @TeamID, @PlayerName, @Season, @AwardName)"

                        ' One insert per award row, with the same target database as the season
                        ' rows.
                        g_gameDB.preparedInsert(insert, parameters, Nothing)
                    Next

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the team can take on lSalaryDemand for contract year iYear without going
    ''' over League.SalaryCap, and always returns True when FinanceModel is 0.
    ''' </summary>
    Private Function CheckExtension(iTeam As Integer, iYear As Integer) As Boolean
        Dim iCount As Integer
        ' Int64 accumulator, so adding up a full roster's salaries does not overflow Int32. Adding
        ' the Int32 lSalaryDemand widens to Int64 as well.
        Dim lSalaryCommittment As Int64 = 0
        ' When FinanceModel is 0 the cap is not checked at all, and the roster and lSalaryDemand
        ' are not read.
        If (League.FinanceModel = 0) Then
            CheckExtension = True
        Else
            ' Roster slots are read with 1-based indexes up to NumPlayers. Each slot holds a key
            ' into PlayerList, and GetContractYear(iYear) gives that player's salary for the year.
            For iCount = 1 To TeamList.Item(iTeam).NumPlayers
                lSalaryCommittment = lSalaryCommittment + PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(iCount)).GetContractYear(iYear)
            Next

            ' Cut salary still owed for the year counts against the cap, the same as active
            ' contracts.
            lSalaryCommittment = lSalaryCommittment + TeamList.Item(iTeam).GetCutSalary(iYear)

            ' The check uses <=, so a total exactly at the cap passes. For example, 50,000,000
            ' committed plus 2,000,000 cut plus a 5,000,000 demand is 57,000,000, which passes
            ' against a 60,000,000 cap, while a 9,000,000 demand makes 61,000,000 and fails.
            If (lSalaryCommittment + lSalaryDemand <= League.SalaryCap) Then
                CheckExtension = True
            Else
                CheckExtension = False
            End If
        End If
    End Function

End Class
