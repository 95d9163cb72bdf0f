' Rescores how strongly each FAList entry wants to sign with each team, then ranks those scores.
' UpdateFA first builds per-team summaries from rosters, owner ratings and GM and coach records.
' For each entry it then lowers the salary and years demands as League.GameDate advances and
' scores every team not marked at -100 or below. A score sums money, playing time, winning,
' loyalty, roster friends, playoff history and meeting pitches, and SetWillPlayFor stores it. When
' a human-owned team holds the top score, close computer teams that made offers get an automatic
' pitch bonus, and GetFAOrder later reads the stored scores to rank one team for one entry.
Imports RALROLIX.ModGlobals
Partial Module modProcesses

    Public Sub UpdateFA()
        Dim iStartPercent As Integer
        Dim i As Integer
        Dim j As Integer
        Dim iScore As Integer
        Dim iMoneyPart As Integer
        Dim iCurrentCredits As Integer
        Dim iSalaryException As Integer
        Dim iLowException As Integer
        Dim iTotalTeams As Integer
        Dim l As Integer
        Dim k As Integer
        Dim iMoneyScore As Integer
        Dim m As Integer
        Dim iLowestLevel As Integer
        Dim iTeamWins(136) As Integer
        Dim iTeamPlayoffs(136) As Integer
        Dim iScoreList(7) As Integer
        Dim iBestScore As Integer
        Dim iFOID As Integer
        Dim iTeamTitles(136) As Integer
        Dim iTeamMidExc(136) As Integer
        Dim iTeamLowExc(136) As Integer
        Dim bITSN(136) As Boolean
        Dim iTeamsWin(136) As Integer
        Dim bEmptyT As Boolean
        Dim iEmptyC As Integer
        Dim iEmptyTP As Integer


        ' Both exceptions are fractions of the cap rounded down to a multiple of 100,000. A
        ' 50,000,000 cap gives 5,600,000 here, and 1,825,000 becomes 1,800,000 on the next line.
        iSalaryException = CInt(Int(League.SalaryCap * 0.112 / 100000) * 100000)
        iLowException = CInt(Int(League.SalaryCap * 0.0365 / 100000) * 100000)
        ' With IgnoreForeign set, only indices 1 to NumTeams are used; otherwise all 136 TeamList
        ' slots are. The per-team arrays are sized 136 and read from index 1.
        If League.IgnoreForeign Then
            iTotalTeams = League.NumTeams
        Else
            iTotalTeams = 136
        End If


        'Setup winning stats
        For i = 1 To iTotalTeams
            iTeamWins(i) = 0
            iTeamPlayoffs(i) = 0
            iTeamTitles(i) = 0
            iTeamMidExc(i) = 0
            iTeamLowExc(i) = 0
            bITSN(i) = False

            ' Each rostered player adds to the team's winning value by credit tier. Potential
            ' credits (k) can only lift a player into the 10, 5 or 3 tiers, never 15 or 20. For
            ' example, 1700 credits with 2400 potential adds 10 through k >= 2340.
            For j = 1 To TeamList.Item(i).NumPlayers
                If TeamList.Item(i).GetCurrentPlayers(j) > 0 Then
                    iCurrentCredits = CalcCredits(TeamList.Item(i).GetCurrentPlayers(j))
                    k = CalcPOTCredits(TeamList.Item(i).GetCurrentPlayers(j))
                    If iCurrentCredits >= 2340 Then
                        iTeamWins(i) += 20
                    ElseIf iCurrentCredits >= 2140 Then
                        iTeamWins(i) += 15
                    ElseIf iCurrentCredits >= 1950 Or k >= 2340 Then
                        iTeamWins(i) += 10
                    ElseIf iCurrentCredits >= 1600 Or k >= 2140 Then
                        iTeamWins(i) += 5
                    ElseIf iCurrentCredits >= 1250 Or k >= 1950 Then
                        iTeamWins(i) += 3
                    End If

                    ' iTeamMidExc counts players at 1950 credits or more, and iTeamLowExc counts
                    ' those at 1600 or more, so it includes the mid ones. The automatic pitches
                    ' near the end read both counts.
                    If iCurrentCredits >= 1950 Then
                        iTeamMidExc(i) += 1
                        iTeamLowExc(i) += 1
                    ElseIf iCurrentCredits >= 1600 Then
                        iTeamLowExc(i) += 1
                    End If
                End If
            Next j

            ' The owner part is half of OwnerSpend plus half of OwnerWin, truncated: 7 and 8 give
            ' 3.5 + 4 = 7.
            iTeamPlayoffs(i) = CInt(Int(TeamList.Item(i).OwnerSpend / 2 + TeamList.Item(i).OwnerWin / 2))

            ' GM records count the same way for every team, but the head coach's playoffs and
            ' titles come from index 1 for teams up to NumTeams and from index 3 for the rest.
            ' Each adds playoffs/5 plus titles, truncated: 12 playoffs and 1 title add 3.
            If i <= League.NumTeams Then
                If TeamList.Item(i).GMID > 0 Then
                    iTeamPlayoffs(i) += CInt(Int(NonPlayerList.Item(TeamList.Item(i).GMID).GMPlayoffs / 5 + NonPlayerList.Item(TeamList.Item(i).GMID).GMTitles))
                End If

                If TeamList.Item(i).GetCoachID(1) > 0 Then
                    iTeamPlayoffs(i) += CInt(Int(NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).GetPlayoffs(1) / 5 + NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).GetTitles(1)))
                End If
            Else
                If TeamList.Item(i).GMID > 0 Then
                    iTeamPlayoffs(i) += CInt(Int(NonPlayerList.Item(TeamList.Item(i).GMID).GMPlayoffs / 5 + NonPlayerList.Item(TeamList.Item(i).GMID).GMTitles))
                End If

                If TeamList.Item(i).GetCoachID(1) > 0 Then
                    iTeamPlayoffs(i) += CInt(Int(NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).GetPlayoffs(3) / 5 + NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).GetTitles(3)))
                End If
            End If

            ' Caps keep the winning value in 0..30 and the playoff history value in 0..10, which
            ' bounds their share of every score below.
            If iTeamWins(i) > 30 Then iTeamWins(i) = 30
            If iTeamPlayoffs(i) > 10 Then iTeamPlayoffs(i) = 10
        Next i

        ' Demand tiers use the stored Credits property, while the playing-time and pitch
        ' comparisons below use the CalcCredits result held in iCurrentCredits.
        For i = 1 To FAList.Count
            iCurrentCredits = CalcCredits(FAList.Item(i).PlayerID)
            j = CalcPOTCredits(FAList.Item(i).PlayerID)
            ' On every call at or past its tier's date, the demand is multiplied again and floored
            ' to a multiple of 100,000, so cuts compound over repeated calls. At 0.97, 3,250,000
            ' becomes 3,152,500 and then 3,100,000. The top tier only rounds down. The lowest tier
            ' cuts 5% per call from date 35 to 41 and 7.5% from 42.
            If PlayerList.Item(FAList.Item(i).PlayerID).Credits >= 2140 Then
                If League.GameDate >= 42 Then FAList.Item(i).SalaryDemand = CInt(Int(FAList.Item(i).SalaryDemand * 1 / 100000) * 100000)
            ElseIf PlayerList.Item(FAList.Item(i).PlayerID).Credits >= 1950 Then
                If League.GameDate >= 40 Then FAList.Item(i).SalaryDemand = CInt(Int(FAList.Item(i).SalaryDemand * 0.99 / 100000) * 100000)
            ElseIf PlayerList.Item(FAList.Item(i).PlayerID).Credits >= 1770 Then
                If League.GameDate >= 39 Then FAList.Item(i).SalaryDemand = CInt(Int(FAList.Item(i).SalaryDemand * 0.98 / 100000) * 100000)
            ElseIf PlayerList.Item(FAList.Item(i).PlayerID).Credits >= 1600 Then
                If League.GameDate >= 37 Then FAList.Item(i).SalaryDemand = CInt(Int(FAList.Item(i).SalaryDemand * 0.97 / 100000) * 100000)
            ElseIf PlayerList.Item(FAList.Item(i).PlayerID).Credits >= 1420 Then
                If League.GameDate >= 36 Then FAList.Item(i).SalaryDemand = CInt(Int(FAList.Item(i).SalaryDemand * 0.96 / 100000) * 100000)
            Else
                If League.GameDate >= 35 And League.GameDate < 42 Then FAList.Item(i).SalaryDemand = CInt(Int(FAList.Item(i).SalaryDemand * 0.95 / 100000) * 100000)
                If League.GameDate >= 42 Then FAList.Item(i).SalaryDemand = CInt(Int(FAList.Item(i).SalaryDemand * 0.925 / 100000) * 100000)
            End If
            ' Multi-year demands shrink by one on set dates per tier and drop to 1 from date 44.
            ' Date 43 changes nothing.
            If FAList.Item(i).YearsDemand > 1 Then
                If PlayerList.Item(FAList.Item(i).PlayerID).Credits >= 1950 Then
                    If League.GameDate >= 44 Then FAList.Item(i).YearsDemand = 1
                ElseIf PlayerList.Item(FAList.Item(i).PlayerID).Credits >= 1600 Then
                    If League.GameDate = 42 Then
                        FAList.Item(i).YearsDemand -= 1
                    ElseIf League.GameDate >= 44 Then
                        FAList.Item(i).YearsDemand = 1
                    End If
                ElseIf PlayerList.Item(FAList.Item(i).PlayerID).Credits >= 1250 Then
                    If League.GameDate = 37 Then
                        FAList.Item(i).YearsDemand -= 1
                    ElseIf League.GameDate = 41 Then
                        FAList.Item(i).YearsDemand -= 1
                    ElseIf League.GameDate >= 44 Then
                        FAList.Item(i).YearsDemand = 1
                    End If
                Else
                    If League.GameDate = 34 Then
                        FAList.Item(i).YearsDemand -= 1
                    ElseIf League.GameDate = 38 Then
                        FAList.Item(i).YearsDemand -= 1
                    ElseIf League.GameDate = 42 Then
                        FAList.Item(i).YearsDemand -= 1
                    ElseIf League.GameDate >= 44 Then
                        FAList.Item(i).YearsDemand = 1
                    End If
                End If

                ' Before date 43 a multi-year demand cannot fall below 2. A demand of 3 in the
                ' lowest tier goes to 2 at date 34, then to 1 at date 38, and is raised back to 2
                ' here.
                If FAList.Item(i).YearsDemand = 1 And League.GameDate <= 42 Then FAList.Item(i).YearsDemand = 2
            End If

            ' The salary demand never ends below the league minimum for the player's experience,
            ' and the years demand never ends below 1. The score ratios below divide by both
            ' values.
            If FAList.Item(i).SalaryDemand < League.GetLeagueMin(PlayerList.Item(FAList.Item(i).PlayerID).GetExperience(1)) Then
                FAList.Item(i).SalaryDemand = League.GetLeagueMin(PlayerList.Item(FAList.Item(i).PlayerID).GetExperience(1))
            End If
            If FAList.Item(i).YearsDemand < 1 Then FAList.Item(i).YearsDemand = 1

            ' When the loop reaches NumTeams + 1 it jumps to 65, so indices between the league
            ' teams and 65 are not scored. The per-team values cleared here are recomputed for
            ' each entry.
            For j = 1 To iTotalTeams
                If j = League.NumTeams + 1 Then j = 65

                bITSN(j) = False
                iTeamsWin(j) = 0
                For l = 1 To 7
                    iScoreList(l) = 0
                Next l

                ' A team stored at -100 or below is left out of scoring, and its stored value is
                ' never overwritten at the end of the loop.
                If FAList.Item(i).GetWillPlayFor(j) > -100 Then
                    iScore = 0

                    ' iLowestLevel is experience capped at 10. It is only read for league teams
                    ' with no cap room or exceptions left.
                    If j <= League.NumTeams Then
                        If PlayerList.Item(FAList.Item(i).PlayerID).GetExperience(1) > 10 Then
                            iLowestLevel = 10
                        Else
                            iLowestLevel = PlayerList.Item(FAList.Item(i).PlayerID).GetExperience(1)
                        End If
                    End If

                    ' With an offer, money is offer/demand × 50 and years offered/demanded × 20,
                    ' each scaled by Greed%. The ratios are not capped, so overbidding scores
                    ' above 50. Offering 4,000,000 against a 5,000,000 demand at Greed 80 gives
                    ' 0.8 × 50 × 0.8 = 32.
                    If FAList.Item(i).GetSalaryOffer(j, 1) > 0 Then
                        iScore += CInt(Int(FAList.Item(i).GetSalaryOffer(j, 1) / FAList.Item(i).SalaryDemand * 50 * (PlayerList.Item(FAList.Item(i).PlayerID).Greed / 100)))
                        iScore += CInt(Int(FAList.Item(i).GetSalaryYears(j) / FAList.Item(i).YearsDemand * 20 * (PlayerList.Item(FAList.Item(i).PlayerID).Greed / 100)))
                    Else
                        If j <= League.NumTeams Then
                            ' With no offer, the previous team holding 3 or more BirdYears gets
                            ' full money and years credit: 40 + 12 at Greed 80.
                            If PlayerList.Item(FAList.Item(i).PlayerID).LastTeamID = j And PlayerList.Item(FAList.Item(i).PlayerID).BirdYears >= 3 Then
                                iScore += CInt(Int(50 * (PlayerList.Item(FAList.Item(i).PlayerID).Greed / 100)))
                                iScore += CInt(Int(15 * (PlayerList.Item(FAList.Item(i).PlayerID).Greed / 100)))
                            Else
                                ' Otherwise the team is scored on what it could pay. Cap room
                                ' above the demand earns the full 50, and room below it earns a
                                ' proportional share. With no room, the unused mid exception, then
                                ' the low exception, then the league minimum stands in for the
                                ' offer.
                                If TeamList.Item(j).CapStatus > 0 Then
                                    If TeamList.Item(j).CapStatus > FAList.Item(i).SalaryDemand Then
                                        iScore += CInt(Int(50 * (PlayerList.Item(FAList.Item(i).PlayerID).Greed / 100)))
                                    Else
                                        iScore += CInt(Int(TeamList.Item(j).CapStatus / FAList.Item(i).SalaryDemand * 50 * (PlayerList.Item(FAList.Item(i).PlayerID).Greed / 100)))
                                    End If
                                ElseIf Not TeamList.Item(j).UsedMidException Then
                                    iScore += CInt(Int(iSalaryException / FAList.Item(i).SalaryDemand * 50 * (PlayerList.Item(FAList.Item(i).PlayerID).Greed / 100)))
                                ElseIf Not TeamList.Item(j).UsedLowException Then
                                    iScore += CInt(Int(iLowException / FAList.Item(i).SalaryDemand * 50 * (PlayerList.Item(FAList.Item(i).PlayerID).Greed / 100)))
                                Else
                                    iScore += CInt(Int(League.GetLeagueMin(iLowestLevel) / FAList.Item(i).SalaryDemand * 50 * (PlayerList.Item(FAList.Item(i).PlayerID).Greed / 100)))
                                End If

                                ' Years credit is full 15 × Greed% up to a 5-year demand and
                                ' shrinks as 5/years beyond that. At 8 years and Greed 100 it is
                                ' 9.
                                If FAList.Item(i).YearsDemand > 5 Then
                                    iScore += CInt(Int(5 / FAList.Item(i).YearsDemand * 15 * (PlayerList.Item(FAList.Item(i).PlayerID).Greed / 100)))
                                Else
                                    iScore += CInt(Int(15 * (PlayerList.Item(FAList.Item(i).PlayerID).Greed / 100)))
                                End If
                            End If
                        Else
                            ' Teams past NumTeams without an offer score money only from positive
                            ' cap room, with no years part.
                            If TeamList.Item(j).CapStatus > 0 Then
                                iScore += CInt(Int(TeamList.Item(j).CapStatus / FAList.Item(i).SalaryDemand * 50 * (PlayerList.Item(FAList.Item(i).PlayerID).Greed / 100)))
                            Else
                                iScore += 0
                            End If
                        End If

                    End If
                    ' iScoreList keeps each component's share, each found as the running total
                    ' minus the earlier shares. Slots 1 to 7 are money, playing time, winning,
                    ' loyalty, friends, playoff history and meeting.
                    iScoreList(1) = iScore

                    ' A slot counts if it is empty or its holder has fewer credits than this free
                    ' agent. The starter slot at the player's position is worth 15, slot 6 is
                    ' worth 10 and slot 8 is worth 5. bITSN marks only the starter case and is
                    ' cleared for each free agent.
                    If TeamList.Item(j).GetDepthChart(PlayerList.Item(FAList.Item(i).PlayerID).Position) = 0 Then
                        iScore += CInt(Int(15 * (PlayerList.Item(FAList.Item(i).PlayerID).PlayingTime / 100)))
                        bITSN(j) = True
                    Else
                        iMoneyPart = CalcCredits(TeamList.Item(j).GetDepthChart(PlayerList.Item(FAList.Item(i).PlayerID).Position))
                        ' The holder is only displaced when this player's credits are strictly
                        ' higher; equal credits fall through to the next slot.
                        If iCurrentCredits > iMoneyPart Then
                            iScore += CInt(Int(15 * (PlayerList.Item(FAList.Item(i).PlayerID).PlayingTime / 100)))
                            bITSN(j) = True
                        ElseIf TeamList.Item(j).GetDepthChart(6) = 0 Then
                            iScore += CInt(Int(10 * (PlayerList.Item(FAList.Item(i).PlayerID).PlayingTime / 100)))
                        Else
                            iMoneyPart = CalcCredits(TeamList.Item(j).GetDepthChart(6))
                            If iCurrentCredits > iMoneyPart Then
                                iScore += CInt(Int(10 * (PlayerList.Item(FAList.Item(i).PlayerID).PlayingTime / 100)))
                            ElseIf TeamList.Item(j).GetDepthChart(8) = 0 Then
                                iScore += CInt(Int(5 * (PlayerList.Item(FAList.Item(i).PlayerID).PlayingTime / 100)))
                            Else
                                iMoneyPart = CalcCredits(TeamList.Item(j).GetDepthChart(8))
                                If iCurrentCredits > iMoneyPart Then
                                    iScore += CInt(Int(5 * (PlayerList.Item(FAList.Item(i).PlayerID).PlayingTime / 100)))
                                Else
                                    iScore += 0
                                End If
                            End If
                        End If
                    End If
                    iScoreList(2) = iScore - iScoreList(1)

                    ' The winning component adds the team's 0..30 value and 5 × WinPct/1000, both
                    ' scaled by PlayForWinner%. A WinPct of 600 adds 3 before scaling.
                    iScore += CInt(Int(iTeamWins(j) * (PlayerList.Item(FAList.Item(i).PlayerID).PlayForWinner / 100)))
                    iScore += CInt(Int((5 * TeamList.Item(j).WinPct / 1000) * (PlayerList.Item(FAList.Item(i).PlayerID).PlayForWinner / 100)))
                    ' Cap room left after the demand earns one point per million once it reaches
                    ' 5,000,000. A cap status of 12,000,000 against a 4,000,000 demand leaves
                    ' 8,000,000, worth 8 × PlayForWinner%.
                    If CInt(TeamList.Item(j).CapStatus - FAList.Item(i).SalaryDemand) >= 5000000 Then
                        iScore += CInt(Int(((TeamList.Item(j).CapStatus - FAList.Item(i).SalaryDemand) / 1000000) * (PlayerList.Item(FAList.Item(i).PlayerID).PlayForWinner / 100)))
                    End If
                    iScoreList(3) = iScore - iScoreList(1) - iScoreList(2)

                    ' Returning to the previous team adds up to 30 by Loyalty. A low attitude
                    ' instead sets the whole total to -100, and iScoreList(4) then absorbs that
                    ' drop so the shares still sum to iScore.
                    If PlayerList.Item(FAList.Item(i).PlayerID).LastTeamID = j Then
                        iScore += CInt(Int(30 * (PlayerList.Item(FAList.Item(i).PlayerID).Loyalty / 100)))
                        If PlayerList.Item(FAList.Item(i).PlayerID).AttitudeO < 30 Or
                            PlayerList.Item(FAList.Item(i).PlayerID).AttitudeC < 20 Or
                            PlayerList.Item(FAList.Item(i).PlayerID).AttitudeT < 20 Then
                            iScore = -100
                        End If
                    End If
                    iScoreList(4) = iScore - iScoreList(1) - iScoreList(2) - iScoreList(3)

                    ' Every rostered player whose Destiny CheckDestinyFriends accepts adds 2
                    ' points. Pitch 5 tests this component, and the automatic pitch test reads the
                    ' count.
                    For k = 1 To TeamList.Item(j).NumPlayers
                        If TeamList.Item(j).GetCurrentPlayers(k) > 0 Then
                            If CheckDestinyFriends(PlayerList.Item(FAList.Item(i).PlayerID).Destiny, PlayerList.Item(TeamList.Item(j).GetCurrentPlayers(k)).Destiny) Then
                                iScore += 2
                                ' iTeamsWin is cleared for each free agent, so it counts friend
                                ' matches for the current free agent only.
                                iTeamsWin(j) += 1
                            End If
                        End If
                    Next k
                    iScoreList(5) = iScore - iScoreList(1) - iScoreList(2) - iScoreList(3) - iScoreList(4)

                    iScore += iTeamPlayoffs(j)
                    iScoreList(6) = iScore - iScoreList(1) - iScoreList(2) - iScoreList(3) - iScoreList(4) - iScoreList(5)

                    ' A held meeting adds a RandomRange(1, 5) bonus, and the stored pitch number
                    ' then adds or subtracts a fixed amount.
                    If FAList.Item(i).GetHadMeeting(j) Then
                        iMoneyScore = RandomRange(1, 5)
                        iScore += iMoneyScore

                        If FAList.Item(i).GetPitchMade(j) > 0 Then
                            Select Case FAList.Item(i).GetPitchMade(j)
                                Case 1
                                    ' Pitch 1 gains 30 only if no rostered player has more credits
                                    ' than this player. Otherwise it costs 30.
                                    bEmptyT = True
                                    For k = 1 To TeamList.Item(j).NumPlayers
                                        If TeamList.Item(j).GetCurrentPlayers(k) > 0 Then
                                            iMoneyPart = CalcCredits(TeamList.Item(j).GetCurrentPlayers(k))
                                            If iCurrentCredits < iMoneyPart Then bEmptyT = False
                                        End If
                                    Next k
                                    If bEmptyT Then
                                        iScore += 30
                                    Else
                                        iScore -= 30
                                    End If
                                Case 2
                                    ' Pitch 2 counts roster players at 1950 credits or more, plus
                                    ' this player when he also reaches 1950. If he does not, the
                                    ' count is forced to 0, so the pitch can only succeed with 3
                                    ' or more including him.
                                    iEmptyC = 0
                                    For k = 1 To TeamList.Item(j).NumPlayers
                                        If TeamList.Item(j).GetCurrentPlayers(k) > 0 Then
                                            iMoneyPart = CalcCredits(TeamList.Item(j).GetCurrentPlayers(k))
                                            If iMoneyPart >= 1950 Then iEmptyC += 1
                                        End If
                                    Next k
                                    If iCurrentCredits >= 1950 Then
                                        iEmptyC += 1
                                    Else
                                        iEmptyC = 0
                                    End If
                                    If iEmptyC >= 3 Then
                                        iScore += 25
                                    Else
                                        iScore -= 25
                                    End If
                                Case 3
                                    iScore += 20
                                Case 4
                                    iScore += 5
                                Case 5
                                    ' Pitch 5 succeeds only when the friends component above is
                                    ' positive.
                                    If iScoreList(5) > 0 Then
                                        iScore += 15
                                    Else
                                        iScore -= 15
                                    End If
                                Case 6
                                    ' Pitch 6 uses the same counting rule as pitch 2, with a 1600
                                    ' credit threshold and a need for 2 or more.
                                    iEmptyC = 0
                                    For k = 1 To TeamList.Item(j).NumPlayers
                                        If TeamList.Item(j).GetCurrentPlayers(k) > 0 Then
                                            iMoneyPart = CalcCredits(TeamList.Item(j).GetCurrentPlayers(k))
                                            If iMoneyPart >= 1600 Then iEmptyC += 1
                                        End If
                                    Next k
                                    If iCurrentCredits >= 1600 Then
                                        iEmptyC += 1
                                    Else
                                        iEmptyC = 0
                                    End If
                                    If iEmptyC >= 2 Then
                                        iScore += 10
                                    Else
                                        iScore -= 10
                                    End If
                            End Select
                        End If
                        ' The meeting share includes both the random bonus and the pitch result.
                        iScoreList(7) = iScore - iScoreList(1) - iScoreList(2) - iScoreList(3) - iScoreList(4) - iScoreList(5) - iScoreList(6)
                    Else
                        iScoreList(7) = 0
                    End If

                End If

                ' Teams above index 32 get a quarter of the score, truncated (47 becomes 11), for
                ' a player whose Country is 1. Teams 1 to 32 are floored at 1 after date 33, so a
                ' negative total there ends as 1.
                If j > 32 Then
                    If PlayerList.Item(FAList.Item(i).PlayerID).Country = 1 Then iScore = CInt(Int(iScore / 4))
                Else
                    If iScore < 1 And League.GameDate > 33 Then iScore = 1
                End If

                If FAList.Item(i).GetWillPlayFor(j) > -100 Then FAList.Item(i).SetWillPlayFor(iScore, j) 'Normally just use this to set score
            Next j

            ' The best score starts at 0, so only a positive score can lead. A tie keeps the
            ' earlier team. bEmptyT is reused to record whether the leading team is HumanOwned.
            iBestScore = 0
            bEmptyT = False
            For j = 1 To iTotalTeams
                If FAList.Item(i).GetWillPlayFor(j) > iBestScore Then
                    iBestScore = FAList.Item(i).GetWillPlayFor(j)
                    If TeamList.Item(j).HumanOwned Then
                        bEmptyT = True
                    Else
                        bEmptyT = False
                    End If
                End If
            Next j

            ' When a human-owned team leads, each computer team with an offer within 25 points of
            ' it gets a pitch. The first condition that holds picks the pitch and bonus. The bonus
            ' goes straight into the stored score, and the stored pitch number feeds the meeting
            ' branch on later passes where GetHadMeeting is true. Scores are not compared again
            ' after the bonus.
            If bEmptyT Then
                For j = 1 To iTotalTeams
                    If Not TeamList.Item(j).HumanOwned And FAList.Item(i).GetSalaryOffer(j, 1) > 0 Then
                        If iBestScore - FAList.Item(i).GetWillPlayFor(j) < 25 Then
                            ' The mid and low counts come from the roster summary at the top, and
                            ' iTeamsWin and bITSN come from this entry's scoring pass.
                            If iTeamMidExc(j) >= 3 Then
                                FAList.Item(i).SetPitchMade(2, j)
                                FAList.Item(i).SetWillPlayFor(FAList.Item(i).GetWillPlayFor(j) + 25, j)
                            ElseIf iTeamsWin(j) >= 2 Then
                                FAList.Item(i).SetPitchMade(5, j)
                                FAList.Item(i).SetWillPlayFor(FAList.Item(i).GetWillPlayFor(j) + 15, j)
                            ElseIf iTeamLowExc(j) >= 2 Then
                                FAList.Item(i).SetPitchMade(6, j)
                                FAList.Item(i).SetWillPlayFor(FAList.Item(i).GetWillPlayFor(j) + 10, j)
                            ElseIf bITSN(j) Then
                                FAList.Item(i).SetPitchMade(4, j)
                                FAList.Item(i).SetWillPlayFor(FAList.Item(i).GetWillPlayFor(j) + 5, j)
                            End If
                        End If
                    End If
                Next j
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Returns iTeam's 1-based rank among all 136 teams by this entry's stored score, highest
    ''' first, or 1000 when the team is not ranked. Only positive scores are placed, because each
    ''' score must beat the zero-filled slots.
    ''' </summary>
    Private Function GetFAOrder(ByVal iSpot As Integer, ByVal iTeam As Integer) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim iList(136) As Integer
        Dim iScoreList(136) As Integer
        Dim iFinalSpot As Integer = 1000
        Dim oFADude As clsFA

        oFADude = FAList.Item(iSpot)

        For i = 1 To 136
            iList(i) = 0
            iScoreList(i) = 0
        Next i

        ' This is an insertion sort. A team goes before the first slot holding a lower score, and
        ' later slots shift down one place. Ties keep earlier teams first: scores of 40, 55 and 40
        ' for teams 3, 7 and 9 order them 7, 3, 9, so team 9 ranks 3.
        For i = 1 To 136
            For j = 1 To 136
                If oFADude.GetWillPlayFor(i) > iScoreList(j) Then
                    For k = 136 To j + 1 Step -1
                        iList(k) = iList(k - 1)
                        iScoreList(k) = iScoreList(k - 1)
                    Next k
                    iList(j) = i
                    iScoreList(j) = oFADude.GetWillPlayFor(i)

                    ' Setting j to 136 ends the inner loop after a single insertion, so each team
                    ' is placed at most once. Setting i to 136 in the lookup loop below ends it at
                    ' the first match in the same way.
                    j = 136
                End If
            Next j
        Next i

        oFADude = Nothing

        For i = 1 To 136
            If iList(i) = iTeam Then
                iFinalSpot = i
                i = 136
            End If
        Next i

        GetFAOrder = iFinalSpot
    End Function
End Module
