' Runs the league's weekly update in one pass over shared global lists. It sets draft ranks late
' in the season, projects rookie per-game stats and a credit value, and moves each player's Rhythm
' streak from this week's score against his season averages. It then names a Player of the Week
' per team group, mailing human GMs, and re-ranks teams within their conference groups. The Rhythm
' pass has to read WeekScore and WeekG before the award pass sets them back to zero, so these
' steps must stay in this order.
Imports System.Data.SQLite
Imports ElectricUI.Au.DataAccess
Imports ElectricUI.Au.DataAccess.sql.SQLite
Imports ElectricUI.Au.Logging

Partial Module modProcesses
    Public Sub WeeklyActivity()
        Dim a1 As Integer
        Dim tpdat As Integer
        Dim d As Integer
        Dim f As Integer
        Dim i As Integer
        Dim j As Integer
        Dim num As Integer
        Dim studs As Integer
        Dim P_O_W As Integer

        Dim awd As New clsAward

        Dim variance As Integer
        Dim thisWeek As Integer
        Dim firstTeam As Integer
        Dim lastTeam As Integer
        Dim ratingValue As Integer
        Dim fEvent As Integer
        Dim awdname As String
        Dim pPoints As Double
        Dim pAssists As Double
        Dim pRebounds As Double
        Dim pBlocks As Double
        Dim pSteals As Double
        Dim pTOs As Double
        Dim pFTM As Double
        Dim pShot As Double
        Dim d1 As Double

        Dim pDefense As Integer

        Dim MyValue As Boolean
        Dim playerID As Integer

        Dim params As New List(Of insertParameterSQLite)
        Dim querystring As String
        Dim rankScores(136) As Double
        Dim d2, d3 As Double
        Dim indexValueInt As Integer
        Dim indexValue As Double
        Dim rankPlaces(136) As Integer
        Dim c1, c2 As Integer

        thisWeek = League.SeasonID

        ' Draft ranks are only set once GameDate reaches 185. sDraftOrder_Sim(a1) is read as the
        ' team holding slot a1 after SortByRecord_EndSim runs, so each team's DraftRank becomes
        ' its slot number.
        If League.GameDate >= 185 Then
            SortByRecord_EndSim()
            d = League.NumTeams
            For a1 = 1 To d
                TeamList(sDraftOrder_Sim(a1)).DraftRank = a1
            Next
        End If
        ' With outside rookies off, every rookie with Country 1 or above gets projected stats
        ' here. With them on, only rookies with Country above 1 do (see the Else branch), and the
        ' rest keep their current PPG, APG, RPG, BPG and SPG.
        If League.UseOutsideRookies = False Then
            num = RookieList.Count
            For i = 1 To num
                ' Country 1 rookies with experience are matched to a college by exact name.
                ' playerID holds the CollegeList index of the match, not a player.
                If RookieList(i).Experience > 0 And RookieList(i).Country = 1 Then
                    MyValue = False
                    studs = CollegeList.Count
                    For j = 1 To studs
                        If CollegeList(j).GetCollegeName = RookieList(i).GetCollege Then
                            MyValue = True
                            playerID = j
                            ' Setting the loop variable to the upper bound stops the search after
                            ' the first college whose name matches.
                            j = CollegeList.Count
                        End If
                    Next j
                    If MyValue = True Then
                        If CollegeList(playerID).Prestige >= 70 Then
                            ' Int(Rnd() * 20) - 5 gives a whole number from -5 to 14, so the
                            ' multiplier 1 + P_O_W / 100 runs from 0.95 to 1.14. Each stat maps a
                            ' rating of 20 to 0 and a rating of 90 to the full constant. For
                            ' example, GetScoring(1) = 55 gives 35 / 70 * 39 = 19.5 PPG before the
                            ' multiplier.
                            P_O_W = Int(Rnd() * 20) - 5
                            RookieList(i).PPG = (1 + P_O_W / 100) * ((RookieList(i).GetScoring(1) - 20) / 70 * 39)
                            RookieList(i).APG = (1 + P_O_W / 100) * ((RookieList(i).GetPassing(1) - 20) / 70 * 14.3)
                            RookieList(i).RPG = (1 + P_O_W / 100) * (((RookieList(i).GetDReb(1) - 20) / 70 * 14.3) + ((RookieList(i).GetOReb(1) - 20) / 70 * 5.85))
                            RookieList(i).BPG = (1 + P_O_W / 100) * ((RookieList(i).GetBlock(1) - 20) / 70 * 4.55)
                            RookieList(i).SPG = (1 + P_O_W / 100) * ((RookieList(i).GetSteal(1) - 20) / 70 * 3.25)
                        Else
                            P_O_W = Int(Rnd() * 20) - 5
                            RookieList(i).PPG = (1 + P_O_W / 100) * ((RookieList(i).GetScoring(1) - 20) / 70 * 39)
                            RookieList(i).APG = (1 + P_O_W / 100) * ((RookieList(i).GetPassing(1) - 20) / 70 * 14.3)
                            RookieList(i).RPG = (1 + P_O_W / 100) * (((RookieList(i).GetDReb(1) - 20) / 70 * 14.3) + ((RookieList(i).GetOReb(1) - 20) / 70 * 5.85))
                            RookieList(i).BPG = (1 + P_O_W / 100) * ((RookieList(i).GetBlock(1) - 20) / 70 * 4.55)
                            RookieList(i).SPG = (1 + P_O_W / 100) * ((RookieList(i).GetSteal(1) - 20) / 70 * 3.25)
                        End If
                    Else
                        P_O_W = Int(Rnd() * 20) - 5
                        RookieList(i).PPG = (1 + P_O_W / 100) * ((RookieList(i).GetScoring(1) - 20) / 70 * 39)
                        RookieList(i).APG = (1 + P_O_W / 100) * ((RookieList(i).GetPassing(1) - 20) / 70 * 14.3)
                        RookieList(i).RPG = (1 + P_O_W / 100) * (((RookieList(i).GetDReb(1) - 20) / 70 * 14.3) + ((RookieList(i).GetOReb(1) - 20) / 70 * 5.85))
                        RookieList(i).BPG = (1 + P_O_W / 100) * ((RookieList(i).GetBlock(1) - 20) / 70 * 4.55)
                        RookieList(i).SPG = (1 + P_O_W / 100) * ((RookieList(i).GetSteal(1) - 20) / 70 * 3.25)
                    End If
                ElseIf RookieList(i).Experience = 0 And RookieList(i).Country = 1 Then
                    P_O_W = Int(Rnd() * 20) - 5
                    ' Rookies with no experience average two estimates: one from the GetX(2)
                    ' rating, based at 30, and one from GetX(1), based at 20. For example,
                    ' GetScoring(2) = 65 and GetScoring(1) = 55 give (35/70*12 + 35/70*80) / 2 =
                    ' (6 + 40) / 2 = 23 PPG before the multiplier.
                    RookieList(i).PPG = (1 + P_O_W / 100) * ((((RookieList(i).GetScoring(2) - 30) / 70 * 12) + ((RookieList(i).GetScoring(1) - 20) / 70 * 80)) / 2)
                    RookieList(i).APG = (1 + P_O_W / 100) * ((((RookieList(i).GetPassing(2) - 30) / 70 * 5.5) + ((RookieList(i).GetPassing(1) - 20) / 70 * 33)) / 2)
                    RookieList(i).RPG = (1 + P_O_W / 100) * ((((RookieList(i).GetDReb(2) - 30) / 70 * 5.5) + ((RookieList(i).GetDReb(1) - 20) / 70 * 33) + ((RookieList(i).GetOReb(2) - 30) / 70 * 2.25) + ((RookieList(i).GetOReb(1) - 20) / 70 * 13.5)) / 2)
                    RookieList(i).BPG = (1 + P_O_W / 100) * ((((RookieList(i).GetBlock(2) - 30) / 70 * 1.75) + ((RookieList(i).GetBlock(1) - 20) / 70 * 10.5)) / 2)
                    RookieList(i).SPG = (1 + P_O_W / 100) * ((((RookieList(i).GetSteal(2) - 30) / 70 * 1.25) + ((RookieList(i).GetSteal(1) - 20) / 70 * 7.5)) / 2)
                ElseIf RookieList(i).Country > 1 Then
                    P_O_W = Int(Rnd() * 20) - 5
                    RookieList(i).PPG = (1 + P_O_W / 100) * ((RookieList(i).GetScoring(1) - 20) / 70 * 39)
                    RookieList(i).APG = (1 + P_O_W / 100) * ((RookieList(i).GetPassing(1) - 20) / 70 * 14.3)
                    RookieList(i).RPG = (1 + P_O_W / 100) * (((RookieList(i).GetDReb(1) - 20) / 70 * 14.3) + ((RookieList(i).GetOReb(1) - 20) / 70 * 5.85))
                    RookieList(i).BPG = (1 + P_O_W / 100) * ((RookieList(i).GetBlock(1) - 20) / 70 * 4.55)
                    RookieList(i).SPG = (1 + P_O_W / 100) * ((RookieList(i).GetSteal(1) - 20) / 70 * 3.25)
                End If
            Next i
        Else
            num = RookieList.Count
            For i = 1 To num
                ' When outside rookies are used, only rookies with Country above 1 are
                ' re-projected, with the same single-rating formula as above.
                If RookieList(i).Country > 1 Then
                    P_O_W = Int(Rnd() * 20) - 5
                    RookieList(i).PPG = (1 + P_O_W / 100) * ((RookieList(i).GetScoring(1) - 20) / 70 * 39)
                    RookieList(i).APG = (1 + P_O_W / 100) * ((RookieList(i).GetPassing(1) - 20) / 70 * 14.3)
                    RookieList(i).RPG = (1 + P_O_W / 100) * (((RookieList(i).GetDReb(1) - 20) / 70 * 14.3) + ((RookieList(i).GetOReb(1) - 20) / 70 * 5.85))
                    RookieList(i).BPG = (1 + P_O_W / 100) * ((RookieList(i).GetBlock(1) - 20) / 70 * 4.55)
                    RookieList(i).SPG = (1 + P_O_W / 100) * ((RookieList(i).GetSteal(1) - 20) / 70 * 3.25)
                End If
            Next i
        End If

        num = RookieList.Count
        For i = 1 To num
            With RookieList(i)
                ' The current Rank is copied to LastRank before anything else. This loop doesn't
                ' change Rank.
                .LastRank = .Rank
                'Calculate stat value
                ratingValue = 0
                ' variance is a whole number from -10 to 9. It scales the final rating by 0.90 to
                ' 1.09.
                variance = Int(Rnd() * 20) - 10
                d3 = (.GetScoring(2) - 20) / 4
                ' d2 is the drive-shot share of the four shot preferences as a truncated percent.
                ' For example, drive 30, post-up 10, pull-up 20 and catch-and-shoot 40 give 30 /
                ' 100, so d2 = 30. It is 0 when there is no drive preference, which also guards
                ' the division against a zero sum.
                If .GetPrefDriveShot(1) > 0 And (.GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1)) > 0 Then
                    d2 = .GetPrefDriveShot(1) / (.GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1))
                    d2 = Int(d2 * 100)
                Else
                    d2 = 0
                End If
                ' d1 blends field-goal percentages by shot location. The paint rate averages
                ' GetFG_RA and GetFG_ITP (hence / 200). The drive share d2 is added to the paint
                ' weight and taken from the above-the-break weight, so drive-heavy players are
                ' judged more on paint shooting.
                d1 = (((.GetFG_RA(1) + .GetFG_ITP(1)) / 200) * (.GetLocPaint(1) + d2)) + _
                    ((.GetFG_MID(1) / 100) * (.GetLocMidrange(1))) + _
                    ((.GetFG_COR(1) / 100) * (.GetLocCorner(1))) + _
                    ((.GetFG_ATB(1) / 100) * (.GetLocATB(1) - d2))
                ' Each positive projection maps a GetX(2) rating of 30 to 0 and 100 to the
                ' constant. For example, a scoring rating of 65 gives 35 / 70 * 30 = 15 points.
                pPoints = ((.GetScoring(2) - 30) / 70 * 30)
                pAssists = ((.GetPassing(2) - 30) / 70 * 11)
                pRebounds = ((.GetOReb(2) - 30) / 70 * 4.5) + ((.GetDReb(2) - 30) / 70 * 11)
                pBlocks = ((.GetBlock(2) - 30) / 70 * 3.5)
                pSteals = ((.GetSteal(2) - 30) / 70 * 2.5)
                ' Projected turnovers rise with projected assists and fall as the handling rating
                ' rises, because handling sets the divisor.
                pTOs = ((pAssists) / ((.GetHandling(2) - 29) / 70 * 4.5))
                ' The free-throw penalty is the missed share (100 - GetFT) applied to an estimate
                ' of free-throw volume, built from scoring and foul-drawing ratings.
                pFTM = ((100 - .GetFT(1)) / 100 * (((.GetScoring(2) - 20) * 0.06) + (.GetDrawFoul(1) * 0.22)))
                ' The shot penalty is the missed share of d1 weighted by d3, which grows with the
                ' scoring rating. High-volume scorers lose more for poor shooting.
                pShot = ((100 - d1) / 100) * (d3)
                ' A GetDefender(2) rating of 85 or more adds a flat 150 to the scaled total. Below
                ' 85 adds nothing.
                If .GetDefender(2) >= 85 Then
                    pDefense = 150
                Else
                    pDefense = 0
                End If
                ' The per-game net is scaled by 82 and the defense bonus added, then variance is
                ' applied. For example, a net of 10 gives 820 + 150 = 970, and variance +5 gives
                ' Int(970 * 1.05) = 1018.
                ratingValue = Int((pPoints + pAssists + pRebounds + pSteals + pBlocks - pTOs - pFTM - pShot) * 82) + pDefense
                ratingValue = Int(ratingValue * (1 + variance / 100))
                ' Credits are kept at 1 or above, so weak or unlucky rookies never get zero or a
                ' negative value.
                If ratingValue <= 0 Then
                    ratingValue = 1
                End If

                .Credits = ratingValue
            End With
        Next
        num = PlayerList.Count
        For i = 1 To num
            ' WeekScore and WeekG still hold this week's totals here. The award pass below sets
            ' them to zero, so this loop must run first.
            P_O_W = PlayerList(i).WeekScore
            studs = PlayerList(i).WeekG

            ' Players on teams NumTeams+1 through 64, and inactive players on league teams, are
            ' judged against DLeagueStatsList. Their PPG counts 1.5 times, and the bands are 65%
            ' and 135%. Everyone else is judged against CurrentStatsList with bands of 100% and
            ' 170%.
            If (PlayerList(i).TeamID > League.NumTeams And PlayerList(i).TeamID <= 64) Or (PlayerList(i).TeamID <= League.NumTeams And PlayerList(i).Inactive) Then
                ' A player needs a positive score and at least two games this week, or his Rhythm
                ' is left unchanged.
                If P_O_W > 0 And studs >= 2 Then
                    P_O_W = Int(P_O_W / studs)
                    tpdat = Int((DLeagueStatsList(PlayerList(i).PlayerID).PPG * 1.5) + DLeagueStatsList(PlayerList(i).PlayerID).APG + DLeagueStatsList(PlayerList(i).PlayerID).RPG + DLeagueStatsList(PlayerList(i).PlayerID).SPG + DLeagueStatsList(PlayerList(i).PlayerID).BPG)


                    ' Rhythm is a streak counter. A poor week deepens a negative streak or drops a
                    ' positive one to 0. A strong week does the mirror image. An ordinary week
                    ' moves it one step toward 0. Averages of 15 or below (13 in the other branch)
                    ' leave it unchanged.
                    If P_O_W < (tpdat * 0.65) And tpdat > 15 Then
                        If PlayerList(i).Rhythm < 0 Then
                            PlayerList(i).Rhythm = PlayerList(i).Rhythm - 1
                        ElseIf PlayerList(i).Rhythm > 0 Then
                            PlayerList(i).Rhythm = 0
                        Else
                            PlayerList(i).Rhythm = -1
                        End If
                    ElseIf P_O_W > (tpdat * 1.35) And tpdat > 15 Then
                        If PlayerList(i).Rhythm < 0 Then
                            PlayerList(i).Rhythm = 0
                        ElseIf PlayerList(i).Rhythm > 0 Then
                            PlayerList(i).Rhythm = PlayerList(i).Rhythm + 1
                        Else
                            PlayerList(i).Rhythm = 1
                        End If
                    Else
                        If tpdat > 15 Then
                            If PlayerList(i).Rhythm < 0 Then
                                PlayerList(i).Rhythm = PlayerList(i).Rhythm + 1
                            ElseIf PlayerList(i).Rhythm > 0 Then
                                PlayerList(i).Rhythm = PlayerList(i).Rhythm - 1
                            Else
                                PlayerList(i).Rhythm = 0
                            End If
                        End If
                    End If
                End If
            Else
                If P_O_W > 0 And studs >= 2 Then
                    P_O_W = Int(P_O_W / studs)
                    ' For example, WeekScore 60 over 3 games is 20 a game. Averages that sum to 25
                    ' make tpdat 25, and 20 < 25 counts as a poor week.
                    tpdat = Int((CurrentStatsList(PlayerList(i).PlayerID).PPG) + CurrentStatsList(PlayerList(i).PlayerID).APG + CurrentStatsList(PlayerList(i).PlayerID).RPG + CurrentStatsList(PlayerList(i).PlayerID).SPG + CurrentStatsList(PlayerList(i).PlayerID).BPG)
                    If P_O_W < (tpdat * 1) And tpdat > 13 Then
                        If PlayerList(i).Rhythm < 0 Then
                            PlayerList(i).Rhythm = PlayerList(i).Rhythm - 1
                        ElseIf PlayerList(i).Rhythm > 0 Then
                            PlayerList(i).Rhythm = 0
                        Else
                            PlayerList(i).Rhythm = -1
                        End If
                    ElseIf P_O_W > (tpdat * 1.7) And tpdat > 13 Then
                        If PlayerList(i).Rhythm < 0 Then
                            PlayerList(i).Rhythm = 0
                        ElseIf PlayerList(i).Rhythm > 0 Then
                            PlayerList(i).Rhythm = PlayerList(i).Rhythm + 1
                        Else
                            PlayerList(i).Rhythm = 1
                        End If
                    Else
                        If tpdat > 13 Then
                            If PlayerList(i).Rhythm < 0 Then
                                PlayerList(i).Rhythm = PlayerList(i).Rhythm + 1
                            ElseIf PlayerList(i).Rhythm > 0 Then
                                PlayerList(i).Rhythm = PlayerList(i).Rhythm - 1
                            Else
                                PlayerList(i).Rhythm = 0
                            End If
                        End If
                    End If
                End If
            End If


            ' Media events need interaction turned on. On a league team, Rhythm of -2 or lower has
            ' a 90% chance of media event 5, and 4 or higher has a 50% chance of event 4. Teams
            ' above NumTeams need 10 or higher. A triggered event sets Rhythm back to 0. TeamID 0
            ' or below never triggers one.
            If League.UseInteraction = True Then
                If PlayerList(i).TeamID > 0 And PlayerList(i).TeamID <= League.NumTeams Then
                    If PlayerList(i).Rhythm <= -2 Then
                        ' fEvent is uniform from 1 to 100, so "<= 90" fires 90 times in 100.
                        fEvent = Int(Rnd() * 100) + 1
                        If fEvent <= 90 Then
                            GenMedia(PlayerList(i).PlayerID, 5)
                            PlayerList(i).Rhythm = 0
                        End If
                    ElseIf PlayerList(i).Rhythm >= 4 Then
                        fEvent = Int(Rnd() * 100) + 1
                        If fEvent <= 50 Then
                            GenMedia(PlayerList(i).PlayerID, 4)
                            PlayerList(i).Rhythm = 0
                        End If
                    End If
                ElseIf PlayerList(i).TeamID > League.NumTeams Then
                    If PlayerList(i).Rhythm >= 10 Then
                        fEvent = Int(Rnd() * 100) + 1
                        If fEvent <= 50 Then
                            GenMedia(PlayerList(i).PlayerID, 4)
                            PlayerList(i).Rhythm = 0
                        End If
                    End If
                End If
            End If


        Next i
        ' With foreign leagues included, all 11 groups are scanned. Otherwise only the first two
        ' are.
        If League.IgnoreForeign = False Then
            f = 11
        Else : f = 2
        End If
        ' Group 1 is teams 1 to NumTeams and group 2 is teams 33 to 64. Groups 3 and up are blocks
        ' of 8: i = 3 gives 65 to 72, and i = 11 gives 129 to 136.
        For i = 1 To f
            If i = 1 Then
                firstTeam = 1
                lastTeam = League.NumTeams
            ElseIf i = 2 Then
                firstTeam = 33
                lastTeam = 64
            Else
                firstTeam = ((i - 3) * 8) + 65
                lastTeam = firstTeam + 7
            End If
            'Now, determine who Player of the Week for ea
            'ch conference would be
            num = 0
            j = 0
            ' The winner has the highest per-game score, with a strict "greater than", so a tie
            ' keeps the first player found. A player with score but no games is compared on his
            ' raw score. Each scanned player's weekly counters are reset here, whether or not he
            ' wins.
            For a1 = 1 To PlayerList.Count
                If PlayerList(a1).TeamID >= firstTeam And PlayerList(a1).TeamID <= lastTeam Then
                    P_O_W = PlayerList(a1).WeekScore
                    studs = PlayerList(a1).WeekG
                    If P_O_W > 0 And studs > 0 Then
                        P_O_W = Int(P_O_W / studs)
                    End If
                    If P_O_W > num Then
                        j = PlayerList(a1).PlayerID
                        num = P_O_W
                    End If
                    PlayerList(a1).WeekG = 0
                    PlayerList(a1).WeekScore = 0
                End If
            Next a1
            ' j holds a PlayerID, which is then used as a PlayerList index. This relies on each
            ' player's PlayerID matching his position in PlayerList. A value of 0 means nobody had
            ' a positive score, so no award is given.
            P_O_W = j
            If P_O_W > 0 Then
                ' Group 2 winners get an award and a story, but their PlayerOfWeek count is not
                ' raised.
                If i <> 2 Then
                    PlayerList(P_O_W).PlayerOfWeek = PlayerList(P_O_W).PlayerOfWeek + 1
                End If
                ' Each winner gets a fresh award object before it is filled and added to
                ' AwardList.
                awd = New clsAward
                ' Groups 1 and 2 are named from GetSaveName(i) and the rest from GetConfName(i).
                ' Month and Week are both set to the current GameDate.
                If i <= 2 Then
                    awdname = League.GetSaveName(i) & " Player of the Week"
                Else
                    awdname = League.GetConfName(i) & " Player of the Week"
                End If
                awd.SetAward(awdname)
                awd.Season = League.SeasonID
                awd.Month = League.GameDate
                awd.Week = League.GameDate
                awd.SetPlayerName(PlayerList(P_O_W).GetFirstName & " " & PlayerList(P_O_W).GetLastName)
                awd.SetTeamName(TeamList(PlayerList(P_O_W).TeamID).GetCityName & " " & TeamList(PlayerList(P_O_W).TeamID).GetTeamName)

                awd.PlayerID = P_O_W
                AwardList.Add(awd)
                MakeAwardStory(awdname, PlayerList(P_O_W).TeamID, P_O_W)
                ' Only human-owned teams with a human GM get an email. AndAlso keeps NonPlayerList
                ' from being read for other teams.
                If TeamList(PlayerList(P_O_W).TeamID).HumanOwned AndAlso NonPlayerList(TeamList(PlayerList(P_O_W).TeamID).GMID).IsHuman Then
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@From", .value = "League Commissioner"})
                    params.Add(New insertParameterSQLite With {.name = "@Subject", .value = awdname})
                    params.Add(New insertParameterSQLite With {.name = "@Message", .value = "Congratulations to your organization and to <a playerID=" & PlayerList(P_O_W).PlayerID & " class='player-link'>" & PlayerList(P_O_W).GetFirstName & " " & PlayerList(P_O_W).GetLastName & "</a> for being named Player of the Week."})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                    params.Add(New insertParameterSQLite With {.name = "@UserID", .value = NonPlayerList(TeamList(PlayerList(P_O_W).TeamID).GMID).NonPlayerID})
                    params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = NonPlayerList(TeamList(PlayerList(P_O_W).TeamID).GMID).TeamID})
                    params.Add(New insertParameterSQLite With {.name = "@Type", .value = "potwnotify"})
                    ' The email is written to the GM's own owner database through named
                    ' parameters, so the player's name and the award name go in as values, not SQL
                    ' text.
                    querystring = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB(NonPlayerList(TeamList(PlayerList(P_O_W).TeamID).GMID).NonPlayerID).preparedInsert(querystring, params, Nothing)
                End If
            End If
        Next i

        ' Conference standings are only recomputed while GameDate is below 299. Here the groups
        ' are 1..NumTeams, 33..64 and, with foreign leagues included, 65..136.
        If League.GameDate < 299 Then
            If League.IgnoreForeign = False Then
                f = 3
            Else : f = 2
            End If
            'Adjust team's conference standing
            For j = 1 To f
                If j = 1 Then
                    firstTeam = 1
                    lastTeam = League.NumTeams
                ElseIf j = 2 Then
                    firstTeam = 33
                    lastTeam = 64
                Else
                    firstTeam = 65
                    lastTeam = 136
                End If
                For i = firstTeam To lastTeam
                    'this is the new formula
                    TeamList(i).RankLast = TeamList(i).RankCurrent

                    rankScores(i) = 0
                    With TeamStatsList(i)
                        'OffRtg = (Pts / (FGA - ORB + TO + 0.4 * FTA))
                        d2 = .TeamPoints / (.TeamFGA - .TeamOffRebounds + .TeamTurnovers + (0.4 * .TeamFTA))
                        d2 = d2 * 100.0
                        d3 = .OpponentPoints / (.OpponentFGA - .OpponentOffRebounds + .OpponentTurnovers + (0.4 * .OpponentFTA))
                        d3 = d3 * 100.0
                    End With

                    ' A team's score is its wins plus twice its rating margin. For example, 20
                    ' wins with offense 110 and defense 105 scores 20 + 5 * 2 = 30.
                    rankScores(i) = TeamList(i).Wins + ((d2 - d3) * 2)
                    'Prepare stat based sorting system
                    rankPlaces(i) = TeamList(i).TeamID
                Next i

                'Sort largest to smallest
                'this for loop pushes the smallest to the last element of the array
                For c1 = firstTeam To lastTeam
                    ' Bubble sort, largest first. Scores and team IDs are swapped together so that
                    ' each ID stays with its score. Equal scores never swap, so ties keep
                    ' team-number order.
                    For c2 = firstTeam To lastTeam - 1
                        If rankScores(c2) < rankScores(c2 + 1) Then
                            indexValue = rankScores(c2)
                            rankScores(c2) = rankScores(c2 + 1)
                            rankScores(c2 + 1) = indexValue
                            indexValueInt = rankPlaces(c2)
                            rankPlaces(c2) = rankPlaces(c2 + 1)
                            rankPlaces(c2 + 1) = indexValueInt
                        End If
                    Next
                Next
                'Now, ranks of teams are found
                indexValueInt = 0
                ' Ranks count from 1 at the top of each group. The sorted IDs index TeamList
                ' directly, so each team's TeamID must match its position in TeamList.
                For i = firstTeam To lastTeam
                    indexValueInt = indexValueInt + 1
                    TeamList(rankPlaces(i)).RankCurrent = indexValueInt
                Next i
            Next j
        End If
    End Sub

End Module
