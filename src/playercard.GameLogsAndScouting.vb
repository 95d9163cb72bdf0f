' Builds the HTML for a player card's game log and scouting tabs, and handles stepping between
' player cards. ShowPCGameLogs and ShowPCScouting both read the player at g_SelectedPID from
' PlayerList and return table head and body markup as a string. ShowPCScouting also pushes its
' scouting and relationship text straight into page elements through g_webUI, and it turns blended
' ratings into letter grades with ConvertScout. ShowLastPlayer and ShowNextPlayer move
' CardLocation through the shared CardOrder array and set g_SelectedPID from it, then call
' ShowPlayerCard before running the vbDisplayNewPlayerCard script.
Partial Public Class playercard
    Implements ElectricUI.IPageModal


    ''' <summary>
    ''' Returns one table row per entry in the selected player's clsGameStatsList. The string holds
    ''' only the header and body, so the caller supplies the surrounding table element.
    ''' </summary>
    Public Function ShowPCGameLogs()
        Dim sbData As New System.Text.StringBuilder
        Dim i As Integer, strStarter As String, strMinutes As String
        Dim strBoxLink As String

        ' The 22 header columns must stay in the same order as the 22 cells written by each of the
        ' three row formats below, ending with the box score icon column.
        sbData.Append(
            "<thead><tr><th>Team</th><th>Date</th><th>Opponent</th><th>Start</th><th>MIN</th><th>FGM</th><th>FGA</th><th>3PM</th><th>3PA" & "</th><th>FTM</th><th>FTA</th><th>ORB</th><th>DRB</th><th>REB</th><th>AST</th><th>PF</th><th>STL</th><th>TOV</th><th>BLK</th><th>PTS" & "</th><th>+/-</th><th><i class='file archive outline icon'></i></th></tr></thead>")


        sbData.Append("<tbody>")

        With PlayerList(g_SelectedPID)

            ' Positions run from 1 to Count, so Item is read one-based. An empty list gives an
            ' empty tbody.
            For i = 1 To .clsGameStatsList.Count

                If .clsGameStatsList.Item(i).Starter = True Then strStarter = "<i class='check icon'></i>" Else strStarter = " "

                ' A zero-minute game shows DNP in the MIN cell, but the rest of that row's stat
                ' cells are still written from the same entry.
                If .clsGameStatsList.Item(i).Minutes = 0 Then strMinutes = "DNP" Else strMinutes = CStr(.clsGameStatsList.Item(i).Minutes)

                ' The test is on League.GameDate, not the row's own date, so either every row gets
                ' a box score link or none does. The link carries the game's ID in a boxscoreID
                ' attribute.
                If League.GameDate > 14 Then strBoxLink = "<a boxscoreID = " & .clsGameStatsList.Item(i).GetGameID & " class='boxscore-link'><i class='file archive outline icon'></i></a>" Else strBoxLink = ""

                ' A player whose TeamID is 64 or less gets team names in the Team and Opponent
                ' cells. Any higher TeamID uses city names for both.
                If .TeamID <= 64 Then
                    ' Rows dated 244 are labelled ALL STAR GAME with a blank opponent cell, so
                    ' TeamList is not looked up for them.
                    If .clsGameStatsList.Item(i).GameDate = 244 Then
                        sbData.Append("<tr><td>ALL STAR GAME</td><td>" & ConvertDate(.clsGameStatsList.Item(i).GameDate) & "</td><td> </td><td>" & strStarter & "</td><td>" & strMinutes & "</td><td>" &
                            CStr(.clsGameStatsList.Item(i).FGM) & "</td><td>" & CStr(.clsGameStatsList.Item(i).FGA) & "</td><td>" & CStr(.clsGameStatsList.Item(i).FG3PM) & "</td><td>" & CStr(.clsGameStatsList.Item(i).FG3PA) & "</td><td>" &
                            CStr(.clsGameStatsList.Item(i).FTM) & "</td><td>" & CStr(.clsGameStatsList.Item(i).FTA) & "</td><td>" & CStr(.clsGameStatsList.Item(i).ORebs) & "</td><td>" & CStr(.clsGameStatsList.Item(i).DRebs) & "</td><td>" &
                            CStr(.clsGameStatsList.Item(i).ORebs + .clsGameStatsList.Item(i).DRebs) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Assists) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Fouls) & "</td><td>" &
                            CStr(.clsGameStatsList.Item(i).Steals) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Turnovers) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Blocks) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Points) & "</td><td>" & CStr(.clsGameStatsList.Item(i).PlusMinus) & "</td><td>" & strBoxLink & "</td></tr>")
                    Else
                        ' REB is not stored but summed from ORebs and DRebs, so 2 offensive and 5
                        ' defensive rebounds give 7.
                        sbData.Append("<tr><td>" & TeamList.Item(.clsGameStatsList.Item(i).TeamID).GetTeamName & "</td><td>" & ConvertDate(.clsGameStatsList.Item(i).GameDate) & "</td><td>" & TeamList.Item(.clsGameStatsList.Item(i).OpponentID).GetTeamName & "</td><td>" & strStarter & "</td><td>" & strMinutes & "</td><td>" &
                            CStr(.clsGameStatsList.Item(i).FGM) & "</td><td>" & CStr(.clsGameStatsList.Item(i).FGA) & "</td><td>" & CStr(.clsGameStatsList.Item(i).FG3PM) & "</td><td>" & CStr(.clsGameStatsList.Item(i).FG3PA) & "</td><td>" &
                            CStr(.clsGameStatsList.Item(i).FTM) & "</td><td>" & CStr(.clsGameStatsList.Item(i).FTA) & "</td><td>" & CStr(.clsGameStatsList.Item(i).ORebs) & "</td><td>" & CStr(.clsGameStatsList.Item(i).DRebs) & "</td><td>" &
                            CStr(.clsGameStatsList.Item(i).ORebs + .clsGameStatsList.Item(i).DRebs) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Assists) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Fouls) & "</td><td>" &
                            CStr(.clsGameStatsList.Item(i).Steals) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Turnovers) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Blocks) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Points) & "</td><td>" & CStr(.clsGameStatsList.Item(i).PlusMinus) & "</td><td>" & strBoxLink & "</td></tr>")
                    End If
                Else
                    ' This uses the same cell order as the rows above and differs only in the name
                    ' lookup. There is no all-star branch here.
                    sbData.Append("<tr><td>" & TeamList.Item(.clsGameStatsList.Item(i).TeamID).GetCityName & "</td><td>" & ConvertDate(.clsGameStatsList.Item(i).GameDate) & "</td><td>" & TeamList.Item(.clsGameStatsList.Item(i).OpponentID).GetCityName & "</td><td>" & strStarter & "</td><td>" & strMinutes & "</td><td>" &
                            CStr(.clsGameStatsList.Item(i).FGM) & "</td><td>" & CStr(.clsGameStatsList.Item(i).FGA) & "</td><td>" & CStr(.clsGameStatsList.Item(i).FG3PM) & "</td><td>" & CStr(.clsGameStatsList.Item(i).FG3PA) & "</td><td>" &
                            CStr(.clsGameStatsList.Item(i).FTM) & "</td><td>" & CStr(.clsGameStatsList.Item(i).FTA) & "</td><td>" & CStr(.clsGameStatsList.Item(i).ORebs) & "</td><td>" & CStr(.clsGameStatsList.Item(i).DRebs) & "</td><td>" &
                            CStr(.clsGameStatsList.Item(i).ORebs + .clsGameStatsList.Item(i).DRebs) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Assists) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Fouls) & "</td><td>" &
                            CStr(.clsGameStatsList.Item(i).Steals) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Turnovers) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Blocks) & "</td><td>" & CStr(.clsGameStatsList.Item(i).Points) & "</td><td>" & CStr(.clsGameStatsList.Item(i).PlusMinus) & "</td><td>" & strBoxLink & "</td></tr>")
                End If

            Next
        End With
        sbData.Append("</tbody>")

        Return sbData.ToString
    End Function

    ''' <summary>
    ''' Writes the coach evaluation and relationship text directly into #scoutingreport and
    ''' #relationshipreport as side effects, then returns the grade table for the caller to place.
    ''' </summary>
    Public Function ShowPCScouting()
        Dim sbData As New System.Text.StringBuilder

        Dim i As Integer, j As Integer, strCoach As String
        Dim aryLoad As New List(Of Dictionary(Of String, Object))
        ' strScout(0,0) is a scratch buffer reused for both text reports, and rows 1 to 4 hold
        ' each coach's eight grades. aryCount and aryMax keep lower and upper bounds per kind (1
        ' offense, 2 defense, 3 potential) and per coach, and aryFactor holds the current coach's
        ' three factors.
        Dim strScout(4, 8) As String, iPlayers As Integer, aryCount(3, 4) As Integer, aryMax(3, 4) As Integer, aryFactor(3) As Double

        'First Load the Evaluation
        strScout(0, 0) = "<div class='ui tiny orange inverted message'>This is a current opinion of each coach - the accuracy and consistency of the opinion will change based on the coach's ratings</div>"
        ' Reads the Players row whose RookieID matches the selected ID. Val and then CLng turn
        ' g_SelectedPID into a number for the SQL text.
        aryLoad = g_gameDB.loadDataListSQL("SELECT * FROM Players WHERE RookieID = " & CLng(Val(g_SelectedPID)))
        ' Only the first returned row is used. Strengths and Weaknesses are each appended only
        ' when non-empty, so a row with both empty leaves just the intro message.
        If aryLoad.Count > 0 Then
            If aryLoad(0).Item("Strengths") <> "" Then strScout(0, 0) &= aryLoad(0)("Strengths")
            If aryLoad(0).Item("Weaknesses") <> "" Then strScout(0, 0) &= "<br><br>" & aryLoad(0)("Weaknesses")
        Else
            strScout(0, 0) &= "No report at this time"
        End If
        strScout(0, 0) &= "<br><br>"
        ' The report is pushed to the page here, before strScout(0,0) is overwritten for the
        ' relationship text.
        g_webUI.html("#scoutingreport", strScout(0, 0), False)

        'Now pull the relationships
        strScout(0, 0) = "<div class='ui tiny orange inverted message'>These are the players on the roster this player has friendly relationships with</div>"
        With PlayerList(g_SelectedPID)
            ' A TeamID of 0 means there are no teammates to check, so the roster loop is skipped.
            If .TeamID > 0 Then
                Dim counter As Integer = 0
                iPlayers = TeamList.Item(.TeamID).NumPlayers
                For i = 1 To iPlayers
                    ' The selected player is skipped. Each other roster entry is tested with
                    ' CheckDestinyFriends on the two Destiny values, and counter tracks the
                    ' matches so the fallback line appears only when there are none.
                    If TeamList.Item(.TeamID).GetCurrentPlayers(i) = g_SelectedPID Then
                    Else
                        If CheckDestinyFriends(.Destiny, PlayerList(TeamList.Item(.TeamID).GetCurrentPlayers(i)).Destiny) = True Then
                            counter += 1
                            strScout(0, 0) &= PlayerList(TeamList.Item(.TeamID).GetCurrentPlayers(i)).GetFirstName & " " & PlayerList(TeamList.Item(.TeamID).GetCurrentPlayers(i)).GetLastName & "<br>"
                        End If
                    End If
                Next
                If counter = 0 Then strScout(0, 0) &= "This player is not friendly with anyone on the roster"
                strScout(0, 0) &= "<br><br>"
            Else
                strScout(0, 0) &= "No current teammates<br><br>"
            End If
        End With
        g_webUI.html("#relationshipreport", strScout(0, 0), False)


        'Now get the scouting report from all 4 coaches.
        For i = 1 To 4
            For j = 1 To 8
                strScout(i, j) = "-"
            Next
        Next

        sbData.Append(
            "<thead><tr><th style='font-size: 17px;'>Coach</th><th style='font-size: 17px; text-align: center;'>Scoring</th><th style='font-size: 17px; text-align: center;'>Passing</th><th style='font-size: 17px; text-align: center;'>Handling</th><th style='font-size: 17px; text-align: center;'>Off. Reb.</th><th style='font-size: 17px; text-align: center;'>Def. Reb.</th>" &
            "<th style='font-size: 17px; text-align: center;'>Defense</th><th style='font-size: 17px; text-align: center;'>Blocking</th><th style='font-size: 17px; text-align: center;'>Stealing</th></tr></thead>")
        sbData.Append("<tbody>")


        ' Rows come from the coaching staff of the loaded user's team (UserLoaded in
        ' NonPlayerList), not from the selected player's team. With no user loaded, or a user
        ' without a team, the tbody is empty.
        If UserLoaded > 0 Then
            If NonPlayerList(UserLoaded).TeamID > 0 Then
                For i = 1 To 4
                    'Get coaches name
                    strCoach = ""
                    If i = 1 Then strCoach = "Head Coach :"
                    If i = 2 Then strCoach = "1st Asst. Coach :"
                    If i = 3 Then strCoach = "2nd Asst. Coach :"
                    If i = 4 Then strCoach = "3rd Asst. Coach :"

                    'Check if the coach exists for the team
                    If TeamList(NonPlayerList(UserLoaded).TeamID).GetCoachID(i) > 0 Then
                        With NonPlayerList(TeamList(NonPlayerList(UserLoaded).TeamID).GetCoachID(i))
                            'Get coach's name here
                            strCoach &= " " & .GetFirstName & " " & .GetLastName


                            'Check ratings for each coach
                            'Offensive Eval
                            If .GetEvalOff(1) < 40 Then
                                aryCount(1, i) = 75
                                aryMax(1, i) = 125
                            ElseIf .GetEvalOff(1) < 55 Then
                                aryCount(1, i) = 80
                                aryMax(1, i) = 120
                            ElseIf .GetEvalOff(1) < 75 Then
                                aryCount(1, i) = 85
                                aryMax(1, i) = 115
                            ElseIf .GetEvalOff(1) < 90 Then
                                aryCount(1, i) = 90
                                aryMax(1, i) = 110
                            ElseIf .GetEvalOff(1) <= 100 Then
                                aryCount(1, i) = 95
                                aryMax(1, i) = 105
                            End If

                            'Defensive Eval
                            If .GetEvalDef(1) < 40 Then
                                aryCount(2, i) = 75
                                aryMax(2, i) = 125
                            ElseIf .GetEvalDef(1) < 55 Then
                                aryCount(2, i) = 80
                                aryMax(2, i) = 120
                            ElseIf .GetEvalDef(1) < 75 Then
                                aryCount(2, i) = 85
                                aryMax(2, i) = 115
                            ElseIf .GetEvalDef(1) < 90 Then
                                aryCount(2, i) = 90
                                aryMax(2, i) = 110
                            ElseIf .GetEvalDef(1) <= 100 Then
                                aryCount(2, i) = 95
                                aryMax(2, i) = 105
                            End If

                            'Potential Eval
                            If .GetEvalPot(1) < 40 Then
                                aryCount(3, i) = 75
                                aryMax(3, i) = 125
                            ElseIf .GetEvalPot(1) < 55 Then
                                aryCount(3, i) = 80
                                aryMax(3, i) = 120
                            ElseIf .GetEvalPot(1) < 75 Then
                                aryCount(3, i) = 85
                                aryMax(3, i) = 115
                            ElseIf .GetEvalPot(1) < 90 Then
                                aryCount(3, i) = 90
                                aryMax(3, i) = 110
                            ElseIf .GetEvalPot(1) <= 100 Then
                                aryCount(3, i) = 95
                                aryMax(3, i) = 105
                            End If
                        End With

                        'Now figure evaluation factor for that coach
                        aryFactor(1) = RandomRange(aryCount(1, i), aryMax(1, i)) / 100
                        aryFactor(2) = RandomRange(aryCount(2, i), aryMax(2, i)) / 100
                        aryFactor(3) = RandomRange(aryCount(3, i), aryMax(3, i)) / 100


                        'And add the ratings from the report in to the chart for display
                        With PlayerList(g_SelectedPID)
                            ' Each grade blends 80% of the index 1 rating scaled by the offense
                            ' factor with 20% of the index 2 rating scaled by the potential
                            ' factor. For example, 70 and 90 with factors 1.00 and 1.10 give 56 +
                            ' 19.8 = 75.8, which ConvertScout grades B+.
                            strScout(i, 1) = ConvertScout(((.GetScoring(1) * aryFactor(1) * 0.8) + (.GetScoring(2) * aryFactor(3) * 0.2)))
                            strScout(i, 2) = ConvertScout(((.GetPassing(1) * aryFactor(1) * 0.8) + (.GetPassing(2) * aryFactor(3) * 0.2)))
                            strScout(i, 3) = ConvertScout(((.GetHandling(1) * aryFactor(1) * 0.8) + (.GetHandling(2) * aryFactor(3) * 0.2)))
                            strScout(i, 4) = ConvertScout(((.GetOReb(1) * aryFactor(1) * 0.8) + (.GetOReb(2) * aryFactor(3) * 0.2)))
                            ' From defensive rebounding onward, the first term uses the defense
                            ' factor instead of the offense factor.
                            strScout(i, 5) = ConvertScout(((.GetDReb(1) * aryFactor(2) * 0.8) + (.GetDReb(2) * aryFactor(3) * 0.2)))
                            strScout(i, 6) = ConvertScout(((.GetDefender(1) * aryFactor(2) * 0.8) + (.GetDefender(2) * aryFactor(3) * 0.2)))
                            strScout(i, 7) = ConvertScout(((.GetBlock(1) * aryFactor(2) * 0.8) + (.GetBlock(2) * aryFactor(3) * 0.2)))
                            strScout(i, 8) = ConvertScout(((.GetSteal(1) * aryFactor(2) * 0.8) + (.GetSteal(2) * aryFactor(3) * 0.2)))
                        End With

                        sbData.Append(
                                "<tr><td style='font-size: 15px;'>" & strCoach & "</td><td style='font-size: 15px; text-align: center;'>" & strScout(i, 1) & "</td><td style='font-size: 15px; text-align: center;'>" & strScout(i, 2) & "</td><td style='font-size: 15px; text-align: center;'>" & strScout(i, 3) & "</td><td style='font-size: 15px; text-align: center;'>" & strScout(i, 4) & "</td><td style='font-size: 15px; text-align: center;'>" &
                                    strScout(i, 5) & "</td><td style='font-size: 15px; text-align: center;'>" & strScout(i, 6) & "</td><td style='font-size: 15px; text-align: center;'>" & strScout(i, 7) & "</td><td style='font-size: 15px; text-align: center;'>" & strScout(i, 8) & "</td></tr>")

                    End If
                Next i
            End If
        End If


        sbData.Append("</tbody>")
        Return sbData.ToString
    End Function

    ''' <summary>
    ''' iRating has no declared type, so it is an Object and the comparisons are late bound.
    ''' Thresholds are checked from the top down and the first one met wins, so 62.9 misses 63 and
    ''' gets C+, while anything under 36 is F.
    ''' </summary>
    Private Function ConvertScout(iRating) As String
        Dim strScoutRate As String = "-"

        If iRating >= 95 Then
            strScoutRate = "A+"
        ElseIf iRating >= 88 Then
            strScoutRate = "A"
        ElseIf iRating >= 81 Then
            strScoutRate = "A-"
        ElseIf iRating >= 75 Then
            strScoutRate = "B+"
        ElseIf iRating >= 69 Then
            strScoutRate = "B"
        ElseIf iRating >= 63 Then
            strScoutRate = "B-"
        ElseIf iRating >= 58 Then
            strScoutRate = "C+"
        ElseIf iRating >= 53 Then
            strScoutRate = "C"
        ElseIf iRating >= 48 Then
            strScoutRate = "C-"
        ElseIf iRating >= 44 Then
            strScoutRate = "D+"
        ElseIf iRating >= 40 Then
            strScoutRate = "D"
        ElseIf iRating >= 36 Then
            strScoutRate = "D-"
        Else
            strScoutRate = "F"
        End If
        Return strScoutRate
    End Function


    ''' <summary>
    ''' Steps back one card in CardOrder, wrapping from the first position to the last filled one,
    ''' then redraws the card and returns Nothing.
    ''' </summary>
    Public Function ShowLastPlayer()
        'FIRST CHECK IF THE '<' WAS PRESSED ON THE TOP LEFT OF THE PLAYER PAGE
        If CardLocation > 1 Then
            CardLocation -= 1
            g_SelectedPID = CardOrder(CardLocation)
            ShowPlayerCard()
            g_webUI.executeJavaScript("vbDisplayNewPlayerCard()")
        Else
            'IF WE ARE AT LOCATION 1, THEN FIND THE LAST INDEX POSITION IN THE CardOrder() ARRAY

            For i As Integer = 1 To 1800
                If CardOrder(i) = 0 Then
                    CardLocation = i - 1
                    i = 1800
                ElseIf i = 1800 Then
                    CardLocation = 1800
                End If
            Next

            g_SelectedPID = CardOrder(CardLocation)

            ShowPlayerCard()
            g_webUI.executeJavaScript("vbDisplayNewPlayerCard()")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Steps forward one card, wrapping to position 1 either after slot 1800 or when the next slot
    ''' holds 0. For example, at position 3 with CardOrder(4) = 0 it goes back to 1.
    ''' </summary>
    Public Function ShowNextPlayer()
        If CardLocation = 1800 Then
            CardLocation = 1
            g_SelectedPID = CardOrder(CardLocation)
            ShowPlayerCard()
            g_webUI.executeJavaScript("vbDisplayNewPlayerCard()")
        Else
            ' The 1800 case is handled first, so this read only looks ahead from positions below
            ' 1800.
            If CardOrder(CardLocation + 1) > 0 Then
                CardLocation += 1
            Else
                CardLocation = 1
            End If
            g_SelectedPID = CardOrder(CardLocation)
            ShowPlayerCard()
            g_webUI.executeJavaScript("vbDisplayNewPlayerCard()")
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Both button methods write to #dualbutton. This one puts in the retract button (id
    ''' btnretractstats, left caret), and ShowExpandButton puts back the expand button (id
    ''' btnexpandstats, right caret).
    ''' </summary>
    Public Function HideExpandButton()
        Dim sbDual As String = "<button type='button' class='ui icon inverted button' id='btnretractstats'>"
        sbDual &= "<i class='caret square left icon'></i>"
        sbDual &= "</button>"
        g_webUI.html("#dualbutton", sbDual, False)
        Return Nothing
    End Function

    ''' <summary>
    ''' This is the counterpart of HideExpandButton and returns Nothing in the same way.
    ''' </summary>
    Public Function ShowExpandButton()
        Dim sbDual As String = "<button type='button' class='ui icon inverted button' id='btnexpandstats'>"
        sbDual &= "<i class='caret square right icon'></i>"
        sbDual &= "</button>"
        g_webUI.html("#dualbutton", sbDual, False)
        Return Nothing
    End Function
End Class
