' Runs the end-of-season update for teams and players, working on the shared TeamList, PlayerList,
' League and g_gameDB objects. UpdateTeams writes each team's final record to the PastStandings
' table, moves fan support for the first band of teams up or down by winning percentage, and
' clears RankCurrent and RankLast. WorsenPlayers goes through every player once and applies
' age-based decline: a random skill multiplier from age 31, durability cuts from age 33, and lower
' dunk and drive tendencies from age 30. Skills are kept in two index slots (1 and 2). Index 1 is
' aged first, and index 2 is overwritten from index 1 only for players with six or more years of
' experience.
Option Strict Off
Option Explicit On

Imports ElectricUI.Au.DataAccess
Imports QlmLicenseLib
Imports ElectricUI

Partial Public Class CEndSeason
    ''' <summary>
    ''' Handles TeamList in three fixed index bands (1 to NumTeams, 33 to 64, and 65 to 136). Each
    ''' band sends its own variant of the same ten-column insert, and only the first band changes
    ''' fan percentage.
    ''' </summary>
    Private Sub UpdateTeams()

        Dim i As Integer

        Dim TSQL As String
        Dim parameters As New List(Of insertParameterSQLite)

        For i = 1 To League.NumTeams    'new season, rankcurrent = 0, rank last = 0. allows AI to use  elite players. will SET elite in contract logic

            ' A new list is built for each team, so each insert gets exactly this team's ten
            ' values. Adding to the previous list would pile up duplicate parameter names.
            parameters = New List(Of insertParameterSQLite)
            parameters.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList.Item(i).GetCityName()})
            parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(i).TeamID})
            parameters.Add(New insertParameterSQLite With {.name = "@Wins", .value = TeamList.Item(i).Wins})
            parameters.Add(New insertParameterSQLite With {.name = "@Losses", .value = TeamList.Item(i).Losses})
            parameters.Add(New insertParameterSQLite With {.name = "@WinPct", .value = TeamList.Item(i).WinPct})
            parameters.Add(New insertParameterSQLite With {.name = "@ConferenceID", .value = TeamList.Item(i).ConferenceID})
            parameters.Add(New insertParameterSQLite With {.name = "@DivisionID", .value = TeamList.Item(i).DivisionID})
            parameters.Add(New insertParameterSQLite With {.name = "@ConferenceName", .value = League.GetConfName(TeamList.Item(i).ConferenceID)})
            parameters.Add(New insertParameterSQLite With {.name = "@DivisionName", .value = League.GetDivName(TeamList.Item(i).DivisionID)})
            TSQL = "INSERT INTO PastStandings (Season, Team, TeamID, Wins, Losses, WinPct, ConferenceID, DivisionID, ConferenceName, DivisionName) " + _
                                    "VALUES (@Season, @Team, @TeamID, @Wins, @Losses, @WinPct, @ConferenceID, @DivisionID, @ConferenceName, @DivisionName)"
            g_gameDB.preparedInsert(TSQL, parameters, Nothing)


            With TeamList.Item(i)
                ' WinPct is compared against 600, 500, 300 and 150, and the tiers leave a gap. A
                ' team at 650 gains RandomRange(2, 6). A team at 400 falls between 300 and 500 and
                ' does not change. Values of exactly 300 or 150 land in the small-loss tier.
                If .WinPct > 600 Then
                    .TeamFansPct += RandomRange(2, 6)
                ElseIf .WinPct >= 500 Then
                    .TeamFansPct += RandomRange(1, 3)
                ElseIf .WinPct <= 300 And .WinPct >= 150 Then
                    .TeamFansPct -= RandomRange(1, 3)
                ElseIf .WinPct < 150 Then
                    .TeamFansPct -= RandomRange(2, 6)
                End If
                ' The clamp runs after every adjustment, so fan percentage stays between 50 and
                ' 100. For example, 98 plus 5 gives 103 and is stored as 100, and 52 minus 4 gives
                ' 48 and is stored as 50.
                If .TeamFansPct > 100 Then
                    .TeamFansPct = 100
                ElseIf .TeamFansPct < 50 Then
                    .TeamFansPct = 50
                End If
                .RankCurrent = 0                     'these are for extensions-fas-new contract for new season
                .RankLast = 0
            End With
        Next i

        ' This band always runs over 33 to 64, whatever NumTeams is. Its rows get an empty
        ' ConferenceName, and fan percentage is not touched.
        For i = 33 To 64    'new season, rankcurrent = 0, rank last = 0. allows AI to use  elite players. will SET elite in contract logic

            parameters = New List(Of insertParameterSQLite)
            parameters.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
            parameters.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList.Item(i).GetCityName()})
            parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(i).TeamID})
            parameters.Add(New insertParameterSQLite With {.name = "@Wins", .value = TeamList.Item(i).Wins})
            parameters.Add(New insertParameterSQLite With {.name = "@Losses", .value = TeamList.Item(i).Losses})
            parameters.Add(New insertParameterSQLite With {.name = "@WinPct", .value = TeamList.Item(i).WinPct})
            parameters.Add(New insertParameterSQLite With {.name = "@ConferenceID", .value = TeamList.Item(i).ConferenceID})
            parameters.Add(New insertParameterSQLite With {.name = "@DivisionID", .value = TeamList.Item(i).DivisionID})
            parameters.Add(New insertParameterSQLite With {.name = "@ConferenceName", .value = ""})
            ' The division name is looked up with DivisionID shifted up by 8, so a team with
            ' DivisionID 2 gets the name stored under 10.
            parameters.Add(New insertParameterSQLite With {.name = "@DivisionName", .value = League.GetDivName(TeamList.Item(i).DivisionID + 8)})
            TSQL = "INSERT INTO PastStandings (Season, Team, TeamID, Wins, Losses, WinPct, ConferenceID, DivisionID, ConferenceName, DivisionName) " + _
                                    "VALUES (@Season, @Team, @TeamID, @Wins, @Losses, @WinPct, @ConferenceID, @DivisionID, @ConferenceName, @DivisionName)"
            g_gameDB.preparedInsert(TSQL, parameters, Nothing)


            TeamList.Item(i).RankCurrent = 0                                                        'these are for extensions-fas-new contract for new season
            TeamList.Item(i).RankLast = 0

        Next i

        ' When IgnoreForeign is True, teams 65 to 136 get no PastStandings row and keep their
        ' current RankCurrent and RankLast.
        If League.IgnoreForeign = False Then

            For i = 65 To 136

                parameters = New List(Of insertParameterSQLite)
                parameters.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                parameters.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList.Item(i).GetCityName()})
                parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(i).TeamID})
                parameters.Add(New insertParameterSQLite With {.name = "@Wins", .value = TeamList.Item(i).Wins})
                parameters.Add(New insertParameterSQLite With {.name = "@Losses", .value = TeamList.Item(i).Losses})
                parameters.Add(New insertParameterSQLite With {.name = "@WinPct", .value = TeamList.Item(i).WinPct})
                parameters.Add(New insertParameterSQLite With {.name = "@ConferenceID", .value = TeamList.Item(i).ConferenceID})
                ' In this band, both the ConferenceID and DivisionID columns take the team's
                ' ConferenceID. Only the conference name is looked up, and DivisionName is left
                ' empty.
                parameters.Add(New insertParameterSQLite With {.name = "@DivisionID", .value = TeamList.Item(i).ConferenceID})
                parameters.Add(New insertParameterSQLite With {.name = "@ConferenceName", .value = League.GetConfName(TeamList.Item(i).ConferenceID)})
                parameters.Add(New insertParameterSQLite With {.name = "@DivisionName", .value = ""})
                TSQL = "INSERT INTO PastStandings (Season, Team, TeamID, Wins, Losses, WinPct, ConferenceID, DivisionID, ConferenceName, DivisionName) " + _
                                        "VALUES (@Season, @Team, @TeamID, @Wins, @Losses, @WinPct, @ConferenceID, @DivisionID, @ConferenceName, @DivisionName)"
                g_gameDB.preparedInsert(TSQL, parameters, Nothing)

                TeamList.Item(i).RankCurrent = 0                                                        'these are for extensions-fas-new contract for new season
                TeamList.Item(i).RankLast = 0
            Next i

        End If

    End Sub

    ''' <summary>
    ''' Visits each player in PlayerList by 1-based index and makes up to four passes over that
    ''' player in a fixed order: aging from 31, dunk and drive changes from 30, and the copy of
    ''' index-1 skills into index 2 for experienced players.
    ''' </summary>
    Private Sub WorsenPlayers()                                         'aging worsens skills and durability            
        Dim intPlr As Integer
        Dim dblPercent As Double                                        'percent of original player skills

        Dim intPrefCS As Integer

        Dim i As Integer
        Dim intTemp As Integer                                          '1 in ? chance for incidents


        For intPlr = 1 To PlayerList.Count()                                                        'aging tendencies and diminishing skills
            ' The reset matters because the multiplier is only computed inside the age block.
            ' Players under 31 never use it.
            dblPercent = 0

            ' Players with 1950 or more Credits get a tier with 10% odds of no decline and milder
            ' losses before 34. All others start from at most 99. Within each tier, players aged
            ' 34 and over fall into the steeper formulas more often.
            If PlayerList.Item(intPlr).Age >= 31 Then
                If PlayerList.Item(intPlr).Credits >= 1950 Then   'eli,marg,avg decline normally, super stars stay higher longer
                    If PlayerList.Item(intPlr).Age < 34 Then
                        intTemp = RandomRange(1, 100)
                        If intTemp <= 10 Then                       'stay at 100%
                            dblPercent = 100
                        ElseIf intTemp <= 20 Then
                            dblPercent = 99
                        ElseIf intTemp <= 85 Then
                            ' Example: a star aged 32 whose roll lands here gets 100 - (32 - 30) =
                            ' 98.
                            dblPercent = 100 - ((PlayerList.Item(intPlr).Age) - 30)
                        Else
                            dblPercent = 100 - ((PlayerList.Item(intPlr).Age) - 29)
                        End If
                    Else
                        intTemp = RandomRange(1, 100)
                        If intTemp <= 10 Then                       'stay at 100%
                            dblPercent = 100
                        ElseIf intTemp <= 20 Then
                            dblPercent = 99
                        ElseIf intTemp <= 50 Then
                            dblPercent = 100 - ((PlayerList.Item(intPlr).Age) - 29)
                        ElseIf intTemp <= 80 Then
                            ' Example: a star aged 36 gets 100 - 8 - RandomRange(1, 2), which is
                            ' 91 or 90.
                            dblPercent = 100 - (PlayerList.Item(intPlr).Age - 28) - RandomRange(1, 2)
                        Else
                            dblPercent = 100 - (PlayerList.Item(intPlr).Age - 27) - RandomRange(1, 3)
                        End If
                    End If
                Else
                    If PlayerList.Item(intPlr).Age < 34 Then
                        intTemp = RandomRange(1, 100)
                        If intTemp <= 10 Then
                            dblPercent = 99
                        ElseIf intTemp <= 65 Then
                            dblPercent = 100 - (PlayerList.Item(intPlr).Age - 30)
                        Else
                            dblPercent = 100 - (PlayerList.Item(intPlr).Age - 29)
                        End If
                    Else
                        intTemp = RandomRange(1, 100)
                        If intTemp <= 35 Then
                            dblPercent = 100 - (PlayerList.Item(intPlr).Age - 29)
                        ElseIf intTemp <= 65 Then
                            dblPercent = 100 - (PlayerList.Item(intPlr).Age - 28) - RandomRange(1, 2)
                        Else
                            ' Example: a non-star aged 36 with a roll above 65 gets 100 - 9 -
                            ' RandomRange(1, 3), which is between 88 and 90.
                            dblPercent = 100 - (PlayerList.Item(intPlr).Age - 27) - RandomRange(1, 3)
                        End If
                    End If
                End If
                ' Converts the percentage to a multiplier, e.g. 98 becomes 0.98. A value of 100
                ' gives 1.0 and leaves skills unchanged.
                dblPercent = dblPercent / 100                       ' turn dblpercent into % multiplier of skill(s)
                With PlayerList.Item(intPlr)
                    ' One roll of 1 to 100 decides the durability loss. Only ages 33 and up lose
                    ' durability, so players aged 31 and 32 keep theirs.
                    intTemp = RandomRange(1, 100)
                    If .Age = 33 Then
                        If intTemp <= 25 Then                       'durability logic, loss depends on previous durability/years
                            .Durability = Int(.Durability * 0.95)
                        End If
                    ElseIf .Age = 34 Then                           'similar reasoning and codes, assume for this
                        If intTemp <= 30 Then
                            ' Int truncates the product. For example, durability 77 × 0.9 = 69.3,
                            ' which is stored as 69.
                            .Durability = Int(.Durability * 0.9)
                        ElseIf intTemp <= 50 Then
                            .Durability = Int(.Durability * 0.85)
                        End If
                    ElseIf .Age = 35 Then                           'similar reasoning and codes, assume for this
                        If intTemp <= 50 Then
                            .Durability = Int(.Durability * 0.9)
                        ElseIf intTemp <= 80 Then
                            .Durability = Int(.Durability * 0.85)
                        Else
                            .Durability = Int(.Durability * 0.8)
                        End If
                    ElseIf .Age > 35 Then                           'similar reasoning and codes, assume for this
                        If intTemp <= 75 Then
                            .Durability = Int(.Durability * 0.85)
                        Else
                            .Durability = Int(.Durability * 0.8)
                        End If

                    End If

                    ' Only the index-1 values of these eight skills are scaled here. Index 2
                    ' changes later only through the experience copy or the floor below.
                    .SetScoring(Int(.GetScoring(1) * dblPercent), 1)
                    .SetPassing(Int(.GetPassing(1) * dblPercent), 1)
                    .SetHandling(Int(.GetHandling(1) * dblPercent), 1)
                    .SetOReb(Int(.GetOReb(1) * dblPercent), 1)
                    .SetDReb(Int(.GetDReb(1) * dblPercent), 1)
                    .SetBlock(Int(.GetBlock(1) * dblPercent), 1)
                    .SetSteal(Int(.GetSteal(1) * dblPercent), 1)
                    .SetDefender(Int(.GetDefender(1) * dblPercent), 1)

                    ' Both index slots get a floor of 30 for ten skills. This includes Discipline
                    ' and BballIQ, which this method does not otherwise lower.
                    For i = 1 To 2
                        If .GetScoring(i) < 30 Then .SetScoring(30, i)
                        If .GetPassing(i) < 30 Then .SetPassing(30, i)
                        If .GetHandling(i) < 30 Then .SetHandling(30, i)
                        If .GetOReb(i) < 30 Then .SetOReb(30, i)
                        If .GetDReb(i) < 30 Then .SetDReb(30, i)
                        If .GetSteal(i) < 30 Then .SetSteal(30, i)
                        If .GetBlock(i) < 30 Then .SetBlock(30, i)
                        If .GetDefender(i) < 30 Then .SetDefender(30, i)
                        If .GetDiscipline(i) < 30 Then .SetDiscipline(30, i)
                        If .GetBballIQ(i) < 30 Then .SetBballIQ(30, i)
                    Next i

                End With
            End If
            ' This block runs for every player, outside the age-31 check. A 30-year-old therefore
            ' loses dunk and drive tendency without any skill decline.
            With PlayerList.Item(intPlr)                        'dunk 
                If .DunkRate > 0 Then
                    If .Age >= 30 And .Age <= 33 Then
                        .DunkRate = Int(.DunkRate * 0.955)
                    ElseIf .Age > 33 Then
                        .DunkRate = Int(.DunkRate * 0.895)
                    End If
                End If

                ' Skipped when both drive tendencies at index 2 are zero, since there would be
                ' nothing to shift.
                If (.GetPrefDriveKick(2) + .GetPrefDriveShot(2)) > 0 Then
                    If .Age >= 30 And .Age <= 33 Then

                        ' The combined drive share is saved before scaling, so the loss from
                        ' truncation and the 0.96 factor can be measured. Example: DriveKick 20
                        ' and DriveShot 15 become 19 and 14, a loss of 2.
                        intPrefCS = .GetPrefDriveKick(2) + .GetPrefDriveShot(2)
                        .SetPrefDriveKick(Int(.GetPrefDriveKick(2) * 0.96), 2)
                        ' Each scaled index-2 value is copied into index 1, so both slots match
                        ' whatever index 1 held before.
                        .SetPrefDriveKick(.GetPrefDriveKick(2), 1)
                        .SetPrefDriveShot(Int(.GetPrefDriveShot(2) * 0.96), 2)
                        .SetPrefDriveShot(.GetPrefDriveShot(2), 1)
                        intPrefCS = intPrefCS - .GetPrefDriveKick(2) - .GetPrefDriveShot(2)
                        ' Half the lost drive share, truncated, moves to PrefCS. A loss of 2 adds
                        ' 1, and a loss of 3 also adds 1.
                        .SetPrefCS(Int(.GetPrefCS(2) + Int(intPrefCS / 2)), 2)
                        .SetPrefCS(.GetPrefCS(2), 1)

                        ' PrefPass is set to whatever is left of 100 after the other five
                        ' tendencies. The six shares therefore sum to 100, and pass absorbs the
                        ' rest of the lost drive share.
                        .SetPrefPass((100 - (.GetPrefCS(2) + .GetPrefDriveKick(2) + .GetPrefDriveShot(2) + .GetPrefPostUp(2) + .GetPrefPullUp(2))), 2)
                        .SetPrefPass(.GetPrefPass(2), 1)

                    ElseIf .Age > 33 Then

                        intPrefCS = .GetPrefDriveKick(2) + .GetPrefDriveShot(2)
                        ' Same shift with a 0.91 factor. Example: DriveKick 20 and DriveShot 15
                        ' become 18 and 13, a loss of 4, and 2 of that goes to PrefCS.
                        .SetPrefDriveKick(Int(.GetPrefDriveKick(2) * 0.91), 2)
                        .SetPrefDriveKick(.GetPrefDriveKick(2), 1)
                        .SetPrefDriveShot(Int(.GetPrefDriveShot(2) * 0.91), 2)
                        .SetPrefDriveShot(.GetPrefDriveShot(2), 1)
                        intPrefCS = intPrefCS - .GetPrefDriveKick(2) - .GetPrefDriveShot(2)
                        .SetPrefCS(Int(.GetPrefCS(2) + Int(intPrefCS / 2)), 2)
                        .SetPrefCS(.GetPrefCS(2), 1)

                        .SetPrefPass((100 - (.GetPrefCS(2) + .GetPrefDriveKick(2) + .GetPrefDriveShot(2) + .GetPrefPostUp(2) + .GetPrefPullUp(2))), 2)
                        .SetPrefPass(.GetPrefPass(2), 1)

                    End If

                End If
            End With
            ' Experienced players get index 2 overwritten with the aged and floored index-1 values
            ' of eight skills. This must run after the decline above, or index 2 would keep
            ' pre-aging values. Discipline and BballIQ are not copied.
            If PlayerList.Item(intPlr).GetExperience(1) >= 6 Or PlayerList.Item(intPlr).GetExperience(2) >= 6 Then
                With PlayerList.Item(intPlr)
                    .SetScoring(Int(.GetScoring(1)), 2)
                    .SetPassing(Int(.GetPassing(1)), 2)
                    .SetHandling(Int(.GetHandling(1)), 2)
                    .SetOReb(Int(.GetOReb(1)), 2)
                    .SetDReb(Int(.GetDReb(1)), 2)
                    .SetBlock(Int(.GetBlock(1)), 2)
                    .SetSteal(Int(.GetSteal(1)), 2)
                    .SetDefender(Int(.GetDefender(1)), 2)
                End With
            End If

        Next intPlr

    End Sub

End Class
