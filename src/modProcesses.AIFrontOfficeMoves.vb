' Fills every vacant general manager seat in three passes, each ordering a range of teams by wins
' so the teams with more wins choose first from the computer-controlled nonplayers. The first pass
' covers teams 1 to League.NumTeams and can take a GM away from a team numbered 33 to 64, which
' empties that seat. The second pass, over teams 33 to 64, runs afterwards and can refill such
' seats from unattached candidates whose Country is 0. The third pass, over teams 65 to 136, runs
' only when League.IgnoreForeign is False and uses candidates whose Country matches the team's.
' Each hire sets the nonplayer's TeamID and the team's GMID, adds a clsTransaction to
' TransactionList and inserts a matching row into the Transactions table through g_gameDB.
Imports ElectricUI.Au

Partial Module modProcesses
    ''' <summary>
    ''' Works only on shared state. TeamList is indexed by TeamID and NonPlayerList by NonPlayerID,
    ''' so the procedure relies on each ID matching the item's position in its list. League supplies
    ''' the team count, date and season, and every hire is dated League.GameDate but booked to
    ''' League.SeasonID + 1.
    ''' </summary>
    Sub AIFrontOfficeMoves()

        Dim tmpTrans As New clsTransaction
        ' These are parallel arrays: tmpSort holds win totals and tmpSortTeams holds the TeamID at
        ' the same index, so every swap must move both. A size of 136 gives indexes 0 to 136, and
        ' index 0 is never used. The three passes reuse the arrays, and each pass rewrites its own
        ' range before sorting it.
        Dim tmpSort(136) As Integer
        Dim tmpSortTeams(136) As Integer
        Dim i, counter As Integer
        ' highnpid carries the chosen nonplayer's ID from the search to the hire. highrating is
        ' the best score seen so far in the current search, and temp is the scratch value for
        ' swaps.
        Dim temp, highnpid, highrating As Integer
        ' Only the random fallback search sets this, to end its loop once it finds a suitable
        ' nonplayer.
        Dim moved As Boolean

        ' The list is replaced with a new one before each insert, so each database call gets only
        ' its own six parameters.
        Dim params As List(Of DataAccess.insertParameterSQLite) = New List(Of DataAccess.insertParameterSQLite)
        Dim sqlStatement As String


        ' Loads wins and TeamIDs for the first pass. The sort below reads positions 1 to NumTeams.
        For counter = 1 To League.NumTeams
            tmpSort(counter) = TeamList.Item(counter).Wins
            tmpSortTeams(counter) = TeamList.Item(counter).TeamID

        Next

        ' Bubble sort into descending wins. A swap happens only on a strict less-than, so teams
        ' with equal wins keep their original order. Example: teams 1, 2 and 3 with 5, 9 and 9
        ' wins end up ordered 2, 3, 1. The outer loop runs NumTeams times, one pass more than the
        ' worst case needs.
        For counter = 1 To League.NumTeams
            For i = 1 To League.NumTeams - 1
                If tmpSort(i) < tmpSort(i + 1) Then
                    temp = tmpSort(i)
                    tmpSort(i) = tmpSort(i + 1)
                    tmpSort(i + 1) = temp
                    temp = tmpSortTeams(i)
                    tmpSortTeams(i) = tmpSortTeams(i + 1)
                    tmpSortTeams(i + 1) = temp
                End If
            Next
        Next

        ' Walking the sorted order lets the teams with more wins claim the best-scored candidate
        ' first. A team whose GMID is already non-zero is skipped.
        For counter = 1 To League.NumTeams
            If TeamList.Item(tmpSortTeams(counter)).GMID = 0 Then
                highnpid = 0
                highrating = 0
                For i = 1 To NonPlayerList.Count()
                    With NonPlayerList.Item(i)
                        ' A candidate must be computer-controlled, already flagged IsGM, have a
                        ' GetChancesLeft value of zero or more for this team, and be either
                        ' unattached (TeamID 0) or currently at a team numbered 33 to 64.
                        If .IsHuman = False And .IsGM = True And .GetChancesLeft(tmpSortTeams(counter)) >= 0 And (.TeamID = 0 Or (.TeamID > 32 And .TeamID <= 64)) Then
                            ' The score is GetEvalDef, GetEvalOff and GetEvalPot at index 1, plus
                            ' 15 times GMPlayoffs, 30 times GMTitles and 5 times GMWinSeasons.
                            ' Example: 20 + 25 + 30 with 2, 1 and 3 gives 75 + 30 + 30 + 15 = 150.
                            ' The test is strictly greater and highrating starts at 0, so a
                            ' candidate scoring 0 or less is never chosen, and on a tie the
                            ' earlier list entry keeps the spot.
                            If .GetEvalDef(1) + .GetEvalOff(1) + .GetEvalPot(1) + (.GMPlayoffs * 15) + (.GMTitles * 30) + (.GMWinSeasons * 5) > highrating Then
                                highnpid = NonPlayerList.Item(i).NonPlayerID
                                highrating = .GetEvalDef(1) + .GetEvalOff(1) + .GetEvalPot(1) + (.GMPlayoffs * 15) + (.GMTitles * 30) + (.GMWinSeasons * 5)
                            End If
                        End If
                    End With
                Next
                ' A highnpid above 0 means the scan found someone. Otherwise the Else branch makes
                ' a hire from fallbacks.
                If highnpid > 0 Then
                    ' The chosen GM may belong to a team numbered 33 to 64. That team's GMID is
                    ' cleared, and the second pass, which runs later, can fill the seat. A GM
                    ' hired through the coach fallback below keeps coach slot 1, so that slot is
                    ' also cleared when it still holds the same person.
                    If NonPlayerList.Item(highnpid).TeamID > 0 Then
                        TeamList.Item(NonPlayerList.Item(highnpid).TeamID).GMID = 0
                        If TeamList.Item(NonPlayerList.Item(highnpid).TeamID).GetCoachID(1) = highnpid Then
                            TeamList.Item(NonPlayerList.Item(highnpid).TeamID).SetCoachID(0, 1)
                        End If
                    End If
                    ' Both sides of the link are written so NonPlayerList and TeamList agree: the
                    ' nonplayer points at the team, and the team points back through GMID.
                    NonPlayerList.Item(highnpid).TeamID = tmpSortTeams(counter)
                    TeamList.Item(tmpSortTeams(counter)).GMID = highnpid
                    ' sTransaction is not declared in this procedure, so it is shared with code
                    ' outside it and is overwritten on each hire. The text embeds an HTML anchor
                    ' with the nonplayer ID and the nonplayer-link class, so the displayed
                    ' transaction links to that person.
                    sTransaction = "The " & TeamList.Item(tmpSortTeams(counter)).GetCityName & " " & TeamList.Item(tmpSortTeams(counter)).GetTeamName & " have named <a nonplayerID=" & highnpid & " class='nonplayer-link'>" & NonPlayerList.Item(highnpid).GetFirstName & " " & NonPlayerList.Item(highnpid).GetLastName & "</a> as their general manager."
                    ' A new object is created for each hire so each TransactionList entry is a
                    ' separate instance. Adding one reused instance would make every entry the
                    ' same object.
                    tmpTrans = New clsTransaction
                    With tmpTrans
                        .GameDate = League.GameDate
                        .TeamID = TeamList.Item(tmpSortTeams(counter)).TeamID
                        ' The season is one past the current SeasonID, so the move belongs to the
                        ' coming season while the day stays League.GameDate.
                        .Season = League.SeasonID + 1
                        .SetAction(sTransaction)
                    End With
                    TransactionList.Add(tmpTrans)

                    params = New List(Of DataAccess.insertParameterSQLite)

                    ' PlayerID is always 0 in these rows. The nonplayer is identified only by the
                    ' name in @PlayerName and the team in @TeamID.
                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@PlayerID",
                        .value = 0
                    })

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@PlayerName",
                        .value = NonPlayerList.Item(highnpid).GetFirstName & " " & NonPlayerList.Item(highnpid).GetLastName
                    })

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@Day",
                        .value = League.GameDate
                    })

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@Season",
                        .value = League.SeasonID + 1
                    })

                    ' TeamIDs up to 64 are described as "the" plus the team name, and higher IDs
                    ' by city name only. Example: TeamID 12 gets "by the" and its team name, while
                    ' TeamID 70 gets "by" and its city.
                    If TeamList.Item(tmpSortTeams(counter)).TeamID <= 64 Then
                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@Transaction",
                            .value = "Hired as general manager by the " & TeamList.Item(tmpSortTeams(counter)).GetTeamName & " (" & ConvertDate(League.GameDate) & ")"
                        })
                    Else
                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@Transaction",
                            .value = "Hired as general manager by " & TeamList.Item(tmpSortTeams(counter)).GetCityName & " (" & ConvertDate(League.GameDate) & ")"
                        })
                    End If
                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@TeamID",
                        .value = TeamList.Item(tmpSortTeams(counter)).TeamID
                    })
                    ' Transaction is bracketed in the column list because TRANSACTION is an SQLite
                    ' keyword. Values are passed as named parameters, so names containing quotes
                    ' need no escaping.
                    sqlStatement = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"

                    g_gameDB.preparedInsert(sqlStatement, params, Nothing)
                Else
                    ' The fallbacks are tried in order: first the team's own coach in slot 1, then
                    ' the first unattached computer-controlled GM in list order, then a random
                    ' pick.
                    If TeamList.Item(tmpSortTeams(counter)).GetCoachID(1) > 0 Then
                        highnpid = TeamList.Item(tmpSortTeams(counter)).GetCoachID(1)
                    Else
                        For i = 1 To NonPlayerList.Count()
                            With NonPlayerList.Item(i)
                                ' This scan ignores GetChancesLeft and the score and takes the
                                ' first match in list order.
                                If .IsHuman = False And .IsGM = True And .TeamID = 0 Then
                                    highnpid = .NonPlayerID
                                    ' Setting i to the count makes Next step it past the bound, so
                                    ' the loop stops at the first match.
                                    i = NonPlayerList.Count()
                                End If
                            End With
                        Next
                        ' This branch is entered with highnpid at 0, so it is still 0 here only
                        ' when the scan found no one.
                        If highnpid = 0 Then
                            moved = False
                            ' Random list positions are drawn until one holds a
                            ' computer-controlled, unattached nonplayer with GetExperience(1) of 3
                            ' or less. IsGM is not required, and the loop ends only on such a
                            ' draw.
                            While moved = False
                                i = RandomRange(1, NonPlayerList.Count())
                                With NonPlayerList.Item(i)
                                    If .IsHuman = False And .TeamID = 0 And .GetExperience(1) <= 3 Then
                                        moved = True
                                        highnpid = .NonPlayerID
                                    End If
                                End With
                            End While
                        End If
                    End If
                    ' IsGM is set here because a promoted coach or a random pick may not already
                    ' be flagged as a GM. A promoted coach keeps coach slot 1, which is why the
                    ' first pass checks that slot before taking a GM from another team.
                    NonPlayerList.Item(highnpid).IsGM = True
                    NonPlayerList.Item(highnpid).TeamID = tmpSortTeams(counter)
                    TeamList.Item(tmpSortTeams(counter)).GMID = highnpid
                    ' From here the branch writes the same announcement, transaction entry and
                    ' database row as the scored-hire branch above.
                    sTransaction = "The " & TeamList.Item(tmpSortTeams(counter)).GetCityName & " " & TeamList.Item(tmpSortTeams(counter)).GetTeamName & " have named <a nonplayerID=" & highnpid & " class='nonplayer-link'>" & NonPlayerList.Item(highnpid).GetFirstName & " " & NonPlayerList.Item(highnpid).GetLastName & "</a> as their general manager."
                    tmpTrans = New clsTransaction
                    With tmpTrans
                        .GameDate = League.GameDate
                        .TeamID = TeamList.Item(tmpSortTeams(counter)).TeamID
                        .Season = League.SeasonID + 1
                        .SetAction(sTransaction)
                    End With
                    TransactionList.Add(tmpTrans)

                    params = New List(Of DataAccess.insertParameterSQLite)

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@PlayerID",
                        .value = 0
                    })

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@PlayerName",
                        .value = NonPlayerList.Item(highnpid).GetFirstName & " " & NonPlayerList.Item(highnpid).GetLastName
                    })

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@Day",
                        .value = League.GameDate
                    })

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@Season",
                        .value = League.SeasonID + 1
                    })

                    If TeamList.Item(tmpSortTeams(counter)).TeamID <= 64 Then
                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@Transaction",
                            .value = "Hired as general manager by the " & TeamList.Item(tmpSortTeams(counter)).GetTeamName & " (" & ConvertDate(League.GameDate) & ")"
                        })
                    Else
                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@Transaction",
                            .value = "Hired as general manager by " & TeamList.Item(tmpSortTeams(counter)).GetCityName & " (" & ConvertDate(League.GameDate) & ")"
                        })
                    End If
                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@TeamID",
                        .value = TeamList.Item(tmpSortTeams(counter)).TeamID
                    })
                    sqlStatement = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"

                    g_gameDB.preparedInsert(sqlStatement, params, Nothing)
                End If
            End If
        Next

        ' The second pass covers teams 33 to 64. It runs after the first pass, so seats the first
        ' pass emptied by taking their GM can be filled here. Only positions 33 to 64 of the
        ' arrays are overwritten.
        For counter = 33 To 64
            tmpSort(counter) = TeamList.Item(counter).Wins
            tmpSortTeams(counter) = TeamList.Item(counter).TeamID
        Next

        ' This is the same stable descending bubble sort, limited to positions 33 to 64. i stops
        ' at 63 because each step compares position i with i + 1.
        For counter = 33 To 64
            For i = 33 To 63
                If tmpSort(i) < tmpSort(i + 1) Then
                    temp = tmpSort(i)
                    tmpSort(i) = tmpSort(i + 1)
                    tmpSort(i + 1) = temp
                    temp = tmpSortTeams(i)
                    tmpSortTeams(i) = tmpSortTeams(i + 1)
                    tmpSortTeams(i + 1) = temp
                End If
            Next
        Next

        For counter = 33 To 64
            If TeamList.Item(tmpSortTeams(counter)).GMID = 0 Then
                highnpid = 0
                highrating = 0
                For i = 1 To NonPlayerList.Count()
                    With NonPlayerList.Item(i)
                        ' Only unattached candidates (TeamID 0) with Country 0 qualify here. This
                        ' pass therefore never takes a GM from another team and needs no seat
                        ' clearing before the hire.
                        If .IsHuman = False And .IsGM = True And .GetChancesLeft(tmpSortTeams(counter)) >= 0 And .TeamID = 0 And .Country = 0 Then
                            If .GetEvalDef(1) + .GetEvalOff(1) + .GetEvalPot(1) + (.GMPlayoffs * 15) + (.GMTitles * 30) + (.GMWinSeasons * 5) > highrating Then
                                highnpid = NonPlayerList.Item(i).NonPlayerID
                                highrating = .GetEvalDef(1) + .GetEvalOff(1) + .GetEvalPot(1) + (.GMPlayoffs * 15) + (.GMTitles * 30) + (.GMWinSeasons * 5)
                            End If
                        End If
                    End With
                Next
                ' The branch structure and scoring are the same as in the first pass. Only the
                ' eligibility filter above differs.
                If highnpid > 0 Then
                    NonPlayerList.Item(highnpid).TeamID = tmpSortTeams(counter)
                    TeamList.Item(tmpSortTeams(counter)).GMID = highnpid
                    sTransaction = "The " & TeamList.Item(tmpSortTeams(counter)).GetCityName & " " & TeamList.Item(tmpSortTeams(counter)).GetTeamName & " have named <a nonplayerID=" & highnpid & " class='nonplayer-link'>" & NonPlayerList.Item(highnpid).GetFirstName & " " & NonPlayerList.Item(highnpid).GetLastName & "</a> as their general manager."
                    tmpTrans = New clsTransaction
                    With tmpTrans
                        .GameDate = League.GameDate
                        .TeamID = TeamList.Item(tmpSortTeams(counter)).TeamID
                        .Season = League.SeasonID + 1
                        .SetAction(sTransaction)
                    End With
                    TransactionList.Add(tmpTrans)

                    params = New List(Of DataAccess.insertParameterSQLite)

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@PlayerID",
                        .value = 0
                    })

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@PlayerName",
                        .value = NonPlayerList.Item(highnpid).GetFirstName & " " & NonPlayerList.Item(highnpid).GetLastName
                    })

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@Day",
                        .value = League.GameDate
                    })

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@Season",
                        .value = League.SeasonID + 1
                    })

                    ' When TeamIDs match positions, every team in this pass has an ID from 33 to
                    ' 64, so the first branch is the one taken.
                    If TeamList.Item(tmpSortTeams(counter)).TeamID <= 64 Then
                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@Transaction",
                            .value = "Hired as general manager by the " & TeamList.Item(tmpSortTeams(counter)).GetTeamName & " (" & ConvertDate(League.GameDate) & ")"
                        })
                    Else
                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@Transaction",
                            .value = "Hired as general manager by " & TeamList.Item(tmpSortTeams(counter)).GetCityName & " (" & ConvertDate(League.GameDate) & ")"
                        })
                    End If
                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@TeamID",
                        .value = TeamList.Item(tmpSortTeams(counter)).TeamID
                    })
                    sqlStatement = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"

                    g_gameDB.preparedInsert(sqlStatement, params, Nothing)
                Else
                    ' The fallback chain matches the first pass. Neither the first-match scan nor
                    ' the random draw checks Country.
                    If TeamList.Item(tmpSortTeams(counter)).GetCoachID(1) > 0 Then
                        highnpid = TeamList.Item(tmpSortTeams(counter)).GetCoachID(1)
                    Else
                        For i = 1 To NonPlayerList.Count()
                            With NonPlayerList.Item(i)
                                If .IsHuman = False And .IsGM = True And .TeamID = 0 Then
                                    highnpid = .NonPlayerID
                                    i = NonPlayerList.Count()
                                End If
                            End With
                        Next
                        If highnpid = 0 Then
                            moved = False
                            While moved = False
                                i = RandomRange(1, NonPlayerList.Count())
                                With NonPlayerList.Item(i)
                                    If .IsHuman = False And .TeamID = 0 And .GetExperience(1) <= 3 Then
                                        moved = True
                                        highnpid = .NonPlayerID
                                    End If
                                End With
                            End While
                        End If
                    End If
                    ' A fallback hire is flagged IsGM here before it is linked both ways between
                    ' the nonplayer and the team.
                    NonPlayerList.Item(highnpid).IsGM = True
                    NonPlayerList.Item(highnpid).TeamID = tmpSortTeams(counter)
                    TeamList.Item(tmpSortTeams(counter)).GMID = highnpid
                    sTransaction = "The " & TeamList.Item(tmpSortTeams(counter)).GetCityName & " " & TeamList.Item(tmpSortTeams(counter)).GetTeamName & " have named <a nonplayerID=" & highnpid & " class='nonplayer-link'>" & NonPlayerList.Item(highnpid).GetFirstName & " " & NonPlayerList.Item(highnpid).GetLastName & "</a> as their general manager."
                    tmpTrans = New clsTransaction
                    With tmpTrans
                        .GameDate = League.GameDate
                        .TeamID = TeamList.Item(tmpSortTeams(counter)).TeamID
                        .Season = League.SeasonID + 1
                        .SetAction(sTransaction)
                    End With
                    TransactionList.Add(tmpTrans)

                    params = New List(Of DataAccess.insertParameterSQLite)

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@PlayerID",
                        .value = 0
                    })

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@PlayerName",
                        .value = NonPlayerList.Item(highnpid).GetFirstName & " " & NonPlayerList.Item(highnpid).GetLastName
                    })

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@Day",
                        .value = League.GameDate
                    })

                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@Season",
                        .value = League.SeasonID + 1
                    })

                    If TeamList.Item(tmpSortTeams(counter)).TeamID <= 64 Then
                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@Transaction",
                            .value = "Hired as general manager by the " & TeamList.Item(tmpSortTeams(counter)).GetTeamName & " (" & ConvertDate(League.GameDate) & ")"
                        })
                    Else
                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@Transaction",
                            .value = "Hired as general manager by " & TeamList.Item(tmpSortTeams(counter)).GetCityName & " (" & ConvertDate(League.GameDate) & ")"
                        })
                    End If
                    params.Add(New DataAccess.insertParameterSQLite With {
                        .name = "@TeamID",
                        .value = TeamList.Item(tmpSortTeams(counter)).TeamID
                    })
                    sqlStatement = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"

                    g_gameDB.preparedInsert(sqlStatement, params, Nothing)
                End If
            End If
        Next

        ' When League.IgnoreForeign is True, this whole pass over teams 65 to 136 is skipped.
        If League.IgnoreForeign = False Then
            For counter = 65 To 136
                tmpSort(counter) = TeamList.Item(counter).Wins
                tmpSortTeams(counter) = TeamList.Item(counter).TeamID
            Next

            ' Teams 65 to 136 are sorted together by wins, not grouped by Country. Equal wins keep
            ' their list order.
            For counter = 65 To 136
                For i = 65 To 135
                    If tmpSort(i) < tmpSort(i + 1) Then
                        temp = tmpSort(i)
                        tmpSort(i) = tmpSort(i + 1)
                        tmpSort(i + 1) = temp
                        temp = tmpSortTeams(i)
                        tmpSortTeams(i) = tmpSortTeams(i + 1)
                        tmpSortTeams(i + 1) = temp
                    End If
                Next
            Next

            For counter = 65 To 136
                If TeamList.Item(tmpSortTeams(counter)).GMID = 0 Then
                    highnpid = 0
                    highrating = 0
                    For i = 1 To NonPlayerList.Count()
                        With NonPlayerList.Item(i)
                            ' A candidate must be unattached and have the same Country value as
                            ' the team. The GetChancesLeft test and the score work as in the
                            ' earlier passes.
                            If .IsHuman = False And .IsGM = True And .GetChancesLeft(tmpSortTeams(counter)) >= 0 And .TeamID = 0 And .Country = TeamList.Item(tmpSortTeams(counter)).Country Then
                                If .GetEvalDef(1) + .GetEvalOff(1) + .GetEvalPot(1) + (.GMPlayoffs * 15) + (.GMTitles * 30) + (.GMWinSeasons * 5) > highrating Then
                                    highnpid = NonPlayerList.Item(i).NonPlayerID
                                    highrating = .GetEvalDef(1) + .GetEvalOff(1) + .GetEvalPot(1) + (.GMPlayoffs * 15) + (.GMTitles * 30) + (.GMWinSeasons * 5)
                                End If
                            End If
                        End With
                    Next
                    ' A scored candidate is always unattached here, so the hire links the
                    ' nonplayer and team directly without clearing any other seat.
                    If highnpid > 0 Then
                        NonPlayerList.Item(highnpid).TeamID = tmpSortTeams(counter)
                        TeamList.Item(tmpSortTeams(counter)).GMID = highnpid
                        sTransaction = "The " & TeamList.Item(tmpSortTeams(counter)).GetCityName & " " & TeamList.Item(tmpSortTeams(counter)).GetTeamName & " have named <a nonplayerID=" & highnpid & " class='nonplayer-link'>" & NonPlayerList.Item(highnpid).GetFirstName & " " & NonPlayerList.Item(highnpid).GetLastName & "</a> as their general manager."
                        tmpTrans = New clsTransaction
                        With tmpTrans
                            .GameDate = League.GameDate
                            .TeamID = TeamList.Item(tmpSortTeams(counter)).TeamID
                            .Season = League.SeasonID + 1
                            .SetAction(sTransaction)
                        End With
                        TransactionList.Add(tmpTrans)

                        params = New List(Of DataAccess.insertParameterSQLite)

                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@PlayerID",
                            .value = 0
                        })

                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@PlayerName",
                            .value = NonPlayerList.Item(highnpid).GetFirstName & " " & NonPlayerList.Item(highnpid).GetLastName
                        })

                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@Day",
                            .value = League.GameDate
                        })

                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@Season",
                            .value = League.SeasonID + 1
                        })

                        ' When TeamIDs match positions, every team here has an ID above 64, so the
                        ' row names the team by city only.
                        If TeamList.Item(tmpSortTeams(counter)).TeamID <= 64 Then
                            params.Add(New DataAccess.insertParameterSQLite With {
                                .name = "@Transaction",
                                .value = "Hired as general manager by the " & TeamList.Item(tmpSortTeams(counter)).GetTeamName & " (" & ConvertDate(League.GameDate) & ")"
                            })
                        Else
                            params.Add(New DataAccess.insertParameterSQLite With {
                                .name = "@Transaction",
                                .value = "Hired as general manager by " & TeamList.Item(tmpSortTeams(counter)).GetCityName & " (" & ConvertDate(League.GameDate) & ")"
                            })
                        End If
                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@TeamID",
                            .value = TeamList.Item(tmpSortTeams(counter)).TeamID
                        })
                        sqlStatement = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"

                        g_gameDB.preparedInsert(sqlStatement, params, Nothing)
                    Else
                        ' The fallback does not check Country. A team here can get its own coach,
                        ' the first unattached GM of any Country, or a random pick.
                        If TeamList.Item(tmpSortTeams(counter)).GetCoachID(1) > 0 Then
                            highnpid = TeamList.Item(tmpSortTeams(counter)).GetCoachID(1)
                        Else
                            For i = 1 To NonPlayerList.Count()
                                With NonPlayerList.Item(i)
                                    If .IsHuman = False And .IsGM = True And .TeamID = 0 Then
                                        highnpid = .NonPlayerID
                                        i = NonPlayerList.Count()
                                    End If
                                End With
                            Next
                            If highnpid = 0 Then
                                moved = False
                                While moved = False
                                    i = RandomRange(1, NonPlayerList.Count())
                                    With NonPlayerList.Item(i)
                                        If .IsHuman = False And .TeamID = 0 And .GetExperience(1) <= 3 Then
                                            moved = True
                                            highnpid = .NonPlayerID
                                        End If
                                    End With
                                End While
                            End If
                        End If
                        ' As in the other passes, the fallback hire is marked IsGM and linked both
                        ' ways before it is recorded.
                        NonPlayerList.Item(highnpid).IsGM = True
                        NonPlayerList.Item(highnpid).TeamID = tmpSortTeams(counter)
                        TeamList.Item(tmpSortTeams(counter)).GMID = highnpid
                        sTransaction = "The " & TeamList.Item(tmpSortTeams(counter)).GetCityName & " " & TeamList.Item(tmpSortTeams(counter)).GetTeamName & " have named <a nonplayerID=" & highnpid & " class='nonplayer-link'>" & NonPlayerList.Item(highnpid).GetFirstName & " " & NonPlayerList.Item(highnpid).GetLastName & "</a> as their general manager."
                        tmpTrans = New clsTransaction
                        With tmpTrans
                            .GameDate = League.GameDate
                            .TeamID = TeamList.Item(tmpSortTeams(counter)).TeamID
                            .Season = League.SeasonID + 1
                            .SetAction(sTransaction)
                        End With
                        ' The in-memory transaction entry and the database row are written
                        ' together, one pair per hire.
                        TransactionList.Add(tmpTrans)

                        params = New List(Of DataAccess.insertParameterSQLite)

                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@PlayerID",
                            .value = 0
                        })

                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@PlayerName",
                            .value = NonPlayerList.Item(highnpid).GetFirstName & " " & NonPlayerList.Item(highnpid).GetLastName
                        })

                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@Day",
                            .value = League.GameDate
                        })

                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@Season",
                            .value = League.SeasonID + 1
                        })

                        If TeamList.Item(tmpSortTeams(counter)).TeamID <= 64 Then
                            params.Add(New DataAccess.insertParameterSQLite With {
                                .name = "@Transaction",
                                .value = "Hired as general manager by the " & TeamList.Item(tmpSortTeams(counter)).GetTeamName & " (" & ConvertDate(League.GameDate) & ")"
                            })
                        Else
                            params.Add(New DataAccess.insertParameterSQLite With {
                                .name = "@Transaction",
                                .value = "Hired as general manager by " & TeamList.Item(tmpSortTeams(counter)).GetCityName & " (" & ConvertDate(League.GameDate) & ")"
                            })
                        End If
                        params.Add(New DataAccess.insertParameterSQLite With {
                            .name = "@TeamID",
                            .value = TeamList.Item(tmpSortTeams(counter)).TeamID
                        })
                        sqlStatement = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"

                        ' Each hire's row is inserted right away, so later hires in the same pass
                        ' see the updated TeamID and GMID values in memory.
                        g_gameDB.preparedInsert(sqlStatement, params, Nothing)
                    End If
                End If
            Next
        End If

    End Sub
End Module
