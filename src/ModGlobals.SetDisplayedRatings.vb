Partial Module ModGlobals
    ''' <summary>
    ''' Rebuilds each player's displayed ratings. Slot 3 (primary) comes from slot 1 and, on set
    ''' game dates, from season stats. Slot 4 (primary 2) comes from slot 2 with random variation
    ''' for younger players. Slots 1 and 2 are only read here. Which players are rebuilt depends on
    ''' bInit, League.DynamicRatings and League.GameDate.
    ''' </summary>
    Public Sub SetDisplayedRatings(ByVal bInit As Boolean)

        ' Reassigned by position in every loop below, so for one player bPrimary2, PlayerList and
        ' CurrentStatsList all share the same index i.
        Dim p As clsPlayer

        Dim i As Integer
        ' Re-read from PlayerList.Count before each loop, so every loop covers the same range as
        ' long as the list does not change during the call; an empty list skips every loop and
        ' converts nobody.
        Dim lCount As Integer
        ' The draw from 1 to 1000 that picks which of the four swing bands sets the core factor
        ' for one player.
        Dim r1 As Integer
        ' Walks the two displayed slots, 3 then 4, in the final pass, so both get the same scaling
        ' and limits.
        Dim g As Integer

        'used for dynamic rating development
        Dim ppg As Double
        ' Per-game figures are copied out of CurrentStatsList once per player so each formula
        ' reads a plain Double. They are set only for players who pass a minutes test and are read
        ' only inside that test.
        Dim apg As Double
        Dim ORPG As Double
        Dim drpg As Double
        Dim SPG As Double
        Dim BPG As Double
        ' Divides APG in the handling formula, which is why each use is guarded by a test for a
        ' value above zero.
        Dim TOPG As Double

        ' Holds a stat mapped onto the 30-100 scale on dates 203, 273 and 9, and the slot 1 value
        ' on every other date.
        Dim minorig As Integer
        ' Multiplier applied to slot 2 when slot 4 is filled; 1 means no change. It is drawn once
        ' for the ten core ratings, then redrawn for the shooting group.
        Dim changepct As Double
        ' The slot 3 value read just before each overwrite, so the blend uses the old value and
        ' not the one being written.
        Dim rate As Integer
        ' Flags the players whose slots 3 and 4 were rebuilt in this call, indexed from 1 like
        ' PlayerList. Only flagged players reach the final conversion and clamp. Each flagged
        ' player had every rating rewritten above, so the conversion never compounds across calls.
        Dim bPrimary2(10000) As Boolean


        'init
        For i = 1 To 10000
            ' Clearing every flag first means a player counts as rebuilt only if a branch or the
            ' boost below marks him during this call.
            bPrimary2(i) = False
        Next 'i

        'Displayed ratings are set to actual ratings if bInit or if Not dynamic rating mode


        If bInit Or League.DynamicRatings = False Then

            ' With bInit or static ratings, every player in PlayerList is rebuilt, including those
            ' without a league team, and slot 3 is a straight copy of slot 1.
            lCount = PlayerList.Count 'Last Player
            ' PlayerList is read by position from 1 to Count, the same index that bPrimary2 uses.
            For i = 1 To lCount
                p = PlayerList.Item(i)


                ' The flag is set before any rating is written, so every player in this branch
                ' reaches the final conversion whatever his team.
                bPrimary2(i) = True
                ' Seventeen ratings are copied: the ten core ratings and the seven for shooting,
                ' free throws and foul drawing. These are the two groups that get separate
                ' variation factors below.
                p.SetBballIQ(p.GetBballIQ(1), 3)
                p.SetBlock(p.GetBlock(1), 3)
                p.SetDefender(p.GetDefender(1), 3)
                p.SetDiscipline(p.GetDiscipline(1), 3)
                p.SetDReb(p.GetDReb(1), 3)
                p.SetHandling(p.GetHandling(1), 3)
                p.SetOReb(p.GetOReb(1), 3)
                p.SetPassing(p.GetPassing(1), 3)
                p.SetScoring(p.GetScoring(1), 3)
                p.SetSteal(p.GetSteal(1), 3)
                p.SetDrawFoul(p.GetDrawFoul(1), 3)
                p.SetFG_RA(p.GetFG_RA(1), 3)
                p.SetFG_ITP(p.GetFG_ITP(1), 3)
                p.SetFG_MID(p.GetFG_MID(1), 3)
                p.SetFG_COR(p.GetFG_COR(1), 3)
                p.SetFG_ATB(p.GetFG_ATB(1), 3)
                p.SetFT(p.GetFT(1), 3)

                ' Players with 5 or more years of experience or aged 25 or over get no variation.
                ' With static ratings nobody does, so slot 4 equals slot 2 before the floor below.
                If p.GetExperience(1) >= 5 Or p.Age >= 25 Or League.DynamicRatings = False Then
                    ' Either condition alone is enough. For example, a 23-year-old with 6 years of
                    ' experience and a 26-year-old with none both get a factor of 1.
                    changepct = 1
                Else
                    ' Draws of 1-3, 4-50, 51-320 and 321-1000 pick swings of up to 20%, 10%, 5%
                    ' and 2% either way, so large swings are rare. One factor scales all ten core
                    ' ratings together, e.g. 1.05 turns 80 into 84.
                    r1 = RandomRange(1, 1000)
                    ' For example, a draw of 200 falls in the third band. An inner draw of -3 then
                    ' gives a factor of 0.97, so a slot 2 rating of 90 is passed to slot 4 as
                    ' 87.3.
                    If r1 <= 3 Then
                        ' An Integer divided with / gives a Double, so -20 to 20 gives factors
                        ' from 0.80 to 1.20 in steps of 0.01.
                        changepct = 1 + (RandomRange(-20, 20) / 100)
                    ElseIf r1 <= 50 Then
                        changepct = 1 + (RandomRange(-10, 10) / 100)
                    ElseIf r1 <= 320 Then
                        changepct = 1 + (RandomRange(-5, 5) / 100)
                    Else
                        changepct = 1 + (RandomRange(-2, 2) / 100)
                    End If
                End If
                ' Slot 4 is filled only after slot 3 is final, because the floor below compares
                ' against slot 3.
                p.SetBballIQ(p.GetBballIQ(2) * changepct, 4)
                p.SetBlock(p.GetBlock(2) * changepct, 4)
                p.SetDefender(p.GetDefender(2) * changepct, 4)
                p.SetDiscipline(p.GetDiscipline(2) * changepct, 4)
                p.SetDReb(p.GetDReb(2) * changepct, 4)
                p.SetHandling(p.GetHandling(2) * changepct, 4)
                p.SetOReb(p.GetOReb(2) * changepct, 4)
                p.SetPassing(p.GetPassing(2) * changepct, 4)
                p.SetScoring(p.GetScoring(2) * changepct, 4)
                p.SetSteal(p.GetSteal(2) * changepct, 4)
                ' Shooting, free throw and foul-drawing ratings get their own factor of up to 5%
                ' either way, independent of the core factor.
                If p.GetExperience(1) >= 5 Or p.Age >= 25 Or League.DynamicRatings = False Then
                    ' This factor is drawn separately, so a young player can get, for example,
                    ' 1.02 on core ratings and 0.96 on shooting in the same call.
                    changepct = 1
                Else
                    changepct = 1 + (RandomRange(-5, 5) / 100)
                End If
                p.SetDrawFoul(p.GetDrawFoul(2) * changepct, 4)
                p.SetFG_RA(p.GetFG_RA(2) * changepct, 4)
                p.SetFG_ITP(p.GetFG_ITP(2) * changepct, 4)
                p.SetFG_MID(p.GetFG_MID(2) * changepct, 4)
                p.SetFG_COR(p.GetFG_COR(2) * changepct, 4)
                p.SetFG_ATB(p.GetFG_ATB(2) * changepct, 4)
                p.SetFT(p.GetFT(2) * changepct, 4)

                'primary 2 to primary cap is not lower than primary
                If p.GetBballIQ(4) < p.GetBballIQ(3) Then p.SetBballIQ(p.GetBballIQ(3), 4)
                ' Each test lifts slot 4 to slot 3 wherever variation left it lower. For example,
                ' a slot 3 Block of 70 with a slot 4 Block of 66 leaves slot 4 at 70; values
                ' already above slot 3 are kept.
                If p.GetBlock(4) < p.GetBlock(3) Then p.SetBlock(p.GetBlock(3), 4)
                If p.GetDefender(4) < p.GetDefender(3) Then p.SetDefender(p.GetDefender(3), 4)
                If p.GetDiscipline(4) < p.GetDiscipline(3) Then p.SetDiscipline(p.GetDiscipline(3), 4)
                If p.GetDReb(4) < p.GetDReb(3) Then p.SetDReb(p.GetDReb(3), 4)
                If p.GetHandling(4) < p.GetHandling(3) Then p.SetHandling(p.GetHandling(3), 4)
                If p.GetOReb(4) < p.GetOReb(3) Then p.SetOReb(p.GetOReb(3), 4)
                If p.GetPassing(4) < p.GetPassing(3) Then p.SetPassing(p.GetPassing(3), 4)
                If p.GetScoring(4) < p.GetScoring(3) Then p.SetScoring(p.GetScoring(3), 4)
                If p.GetSteal(4) < p.GetSteal(3) Then p.SetSteal(p.GetSteal(3), 4)
                If p.GetDrawFoul(4) < p.GetDrawFoul(3) Then p.SetDrawFoul(p.GetDrawFoul(3), 4)
                If p.GetFG_RA(4) < p.GetFG_RA(3) Then p.SetFG_RA(p.GetFG_RA(3), 4)
                If p.GetFG_ITP(4) < p.GetFG_ITP(3) Then p.SetFG_ITP(p.GetFG_ITP(3), 4)
                If p.GetFG_MID(4) < p.GetFG_MID(3) Then p.SetFG_MID(p.GetFG_MID(3), 4)
                If p.GetFG_COR(4) < p.GetFG_COR(3) Then p.SetFG_COR(p.GetFG_COR(3), 4)
                If p.GetFG_ATB(4) < p.GetFG_ATB(3) Then p.SetFG_ATB(p.GetFG_ATB(3), 4)
                If p.GetFT(4) < p.GetFT(3) Then p.SetFT(p.GetFT(3), 4)
            Next i

        ElseIf League.GameDate = 203 Or League.GameDate = 273 Then

            ' On game dates 203 and 273, only players on a team in 1..NumTeams with enough minutes
            ' are rebuilt. Everyone else keeps the displayed ratings from an earlier call.
            lCount = PlayerList.Count 'Last Player
            ' No player outside this branch's tests is flagged, so an unflagged player's slots
            ' stay exactly as an earlier call wrote them, including any rating mode 1 conversion.
            For i = 1 To lCount
                p = PlayerList.Item(i)
                ' TeamList is indexed by TeamID just below, and this range test keeps that index
                ' within 1..NumTeams.
                If p.TeamID > 0 And p.TeamID <= League.NumTeams Then
                    ' CurrentStatsList is read at the same index as PlayerList, so the two lists
                    ' must stay aligned. A player needs at least 15 minutes per team game, e.g.
                    ' 600 minutes after 40 games.
                    If CurrentStatsList.Item(i).Minutes >= (TeamList.Item(p.TeamID).GamesPlayed * 15) Then
                        ' With GamesPlayed at 0 the threshold is 0 minutes, so every team player
                        ' passes and is rebuilt.
                        bPrimary2(i) = True
                        ' In rating mode 1, slot 3 still holds the 1-10 value that an earlier
                        ' call's final conversion wrote. x*7+30 puts it back near the 30-100 scale
                        ' before blending, e.g. 6 becomes 72.
                        If League.RatingMode = 1 Then
                            ' Only the seven ratings blended below are rescaled. Defender,
                            ' BballIQ, Discipline and the shooting group are overwritten from slot
                            ' 1 further down, so their old converted values are never read.
                            p.SetScoring(p.GetScoring(3) * 7 + 30, 3)
                            p.SetPassing(p.GetPassing(3) * 7 + 30, 3)
                            p.SetHandling(p.GetHandling(3) * 7 + 30, 3)
                            p.SetOReb(p.GetOReb(3) * 7 + 30, 3)
                            p.SetDReb(p.GetDReb(3) * 7 + 30, 3)
                            p.SetBlock(p.GetBlock(3) * 7 + 30, 3)
                            p.SetSteal(p.GetSteal(3) * 7 + 30, 3)
                        End If
                        With CurrentStatsList.Item(i)
                            ' These figures come from the same CurrentStatsList entry that the
                            ' minutes test just read.
                            ppg = .PPG
                            apg = .APG
                            ORPG = .ORPG
                            drpg = .dRPG
                            SPG = .SPG
                            BPG = .BPG
                            TOPG = .TOPG
                        End With
                        ' Each stat maps linearly onto 30-100 against a benchmark: 3.5 blocks per
                        ' game gives 100, 0 gives 30 and 1.75 gives 65. Values past the benchmark
                        ' exceed 100 until the final clamp. The stored rating is the truncated
                        ' mean of the current slot 3 value and the stat value, e.g. 60 and 65 give
                        ' 62.
                        rate = p.GetBlock(3)
                        minorig = Int(BPG / 3.5 * 70) + 30
                        p.SetBlock(Int((rate + minorig) / 2), 3)

                        rate = p.GetDReb(3)
                        ' For example, 7 defensive rebounds per game gives Int(44.55) + 30 = 74,
                        ' and blending with a current 70 stores Int(72) = 72.
                        minorig = Int(drpg / 11 * 70) + 30
                        ' Outside rating mode 1 each blended call moves slot 3 halfway toward the
                        ' stat value. A steady stat of 80 takes a 60 to 70, then 75, then 77.
                        p.SetDReb(Int((rate + minorig) / 2), 3)

                        ' This guards the division by TOPG. With no turnovers, handling keeps its
                        ' current slot 3 value.
                        If TOPG > 0 Then
                            rate = p.GetHandling(3)
                            ' Lower Position values add more. For example, position 1 with 6
                            ' assists and 2 turnovers gives 25 + 27.75, truncated to 52, plus 30
                            ' to make 82.
                            minorig = Int((6 - p.Position) * 5 + (apg / TOPG * 9.25)) + 30
                            p.SetHandling(Int((rate + minorig) / 2), 3)
                        End If

                        rate = p.GetOReb(3)
                        ' For example, 3 offensive rebounds per game gives Int(46.67) + 30 = 76.
                        minorig = Int(ORPG / 4.5 * 70) + 30
                        p.SetOReb(Int((rate + minorig) / 2), 3)

                        rate = p.GetPassing(3)
                        ' For example, 7 assists per game gives Int(44.55) + 30 = 74. This is the
                        ' same scale as defensive rebounds, since both divide by 11.
                        minorig = Int(apg / 11 * 70) + 30
                        p.SetPassing(Int((rate + minorig) / 2), 3)

                        rate = p.GetScoring(3)
                        ' 15 points per game maps to 65, and 30 or more maps to 100 or above.
                        minorig = Int(ppg / 30 * 70) + 30
                        p.SetScoring(Int((rate + minorig) / 2), 3)

                        rate = p.GetSteal(3)
                        ' For example, 1.6 steals per game gives Int(44.8) + 30 = 74.
                        minorig = Int(SPG / 2.5 * 70) + 30
                        p.SetSteal(Int((rate + minorig) / 2), 3)

                        ' Ratings without a stat counterpart are reset from slot 1.
                        p.SetDefender(p.GetDefender(1), 3)
                        p.SetBballIQ(p.GetBballIQ(1), 3)


                        ' Discipline and the shooting group have no stat formula here, so their
                        ' slot 3 values are slot 1 whatever the player's stats.
                        p.SetDiscipline(p.GetDiscipline(1), 3)
                        p.SetDrawFoul(p.GetDrawFoul(1), 3)
                        p.SetFG_RA(p.GetFG_RA(1), 3)
                        p.SetFG_ITP(p.GetFG_ITP(1), 3)
                        p.SetFG_MID(p.GetFG_MID(1), 3)
                        p.SetFG_COR(p.GetFG_COR(1), 3)
                        p.SetFG_ATB(p.GetFG_ATB(1), 3)
                        p.SetFT(p.GetFT(1), 3)


                        ' These are the same variation rules as the first branch, without the
                        ' static-ratings exemption, since this branch only runs with dynamic
                        ' ratings.
                        If p.GetExperience(1) >= 5 Or p.Age >= 25 Then
                            changepct = 1
                        Else
                            r1 = RandomRange(1, 1000)
                            If r1 <= 3 Then
                                changepct = 1 + (RandomRange(-20, 20) / 100)
                            ElseIf r1 <= 50 Then
                                changepct = 1 + (RandomRange(-10, 10) / 100)
                            ElseIf r1 <= 320 Then
                                changepct = 1 + (RandomRange(-5, 5) / 100)
                            Else
                                changepct = 1 + (RandomRange(-2, 2) / 100)
                            End If
                        End If
                        ' Slot 4 is built from slot 2 alone. The season stats that moved slot 3
                        ' reach slot 4 only through the floor below.
                        p.SetBballIQ(p.GetBballIQ(2) * changepct, 4)
                        p.SetBlock(p.GetBlock(2) * changepct, 4)
                        p.SetDefender(p.GetDefender(2) * changepct, 4)
                        p.SetDiscipline(p.GetDiscipline(2) * changepct, 4)
                        p.SetDReb(p.GetDReb(2) * changepct, 4)
                        p.SetHandling(p.GetHandling(2) * changepct, 4)
                        p.SetOReb(p.GetOReb(2) * changepct, 4)
                        p.SetPassing(p.GetPassing(2) * changepct, 4)
                        p.SetScoring(p.GetScoring(2) * changepct, 4)
                        p.SetSteal(p.GetSteal(2) * changepct, 4)
                        If p.GetExperience(1) >= 5 Or p.Age >= 25 Then
                            changepct = 1
                        Else
                            changepct = 1 + (RandomRange(-5, 5) / 100)
                        End If
                        p.SetDrawFoul(p.GetDrawFoul(2) * changepct, 4)
                        p.SetFG_RA(p.GetFG_RA(2) * changepct, 4)
                        p.SetFG_ITP(p.GetFG_ITP(2) * changepct, 4)
                        p.SetFG_MID(p.GetFG_MID(2) * changepct, 4)
                        p.SetFG_COR(p.GetFG_COR(2) * changepct, 4)
                        p.SetFG_ATB(p.GetFG_ATB(2) * changepct, 4)
                        p.SetFT(p.GetFT(2) * changepct, 4)

                        'primary 2 to primary cap is not lower than primary
                        If p.GetBballIQ(4) < p.GetBballIQ(3) Then p.SetBballIQ(p.GetBballIQ(3), 4)
                        If p.GetBlock(4) < p.GetBlock(3) Then p.SetBlock(p.GetBlock(3), 4)
                        If p.GetDefender(4) < p.GetDefender(3) Then p.SetDefender(p.GetDefender(3), 4)
                        If p.GetDiscipline(4) < p.GetDiscipline(3) Then p.SetDiscipline(p.GetDiscipline(3), 4)
                        If p.GetDReb(4) < p.GetDReb(3) Then p.SetDReb(p.GetDReb(3), 4)
                        If p.GetHandling(4) < p.GetHandling(3) Then p.SetHandling(p.GetHandling(3), 4)
                        If p.GetOReb(4) < p.GetOReb(3) Then p.SetOReb(p.GetOReb(3), 4)
                        If p.GetPassing(4) < p.GetPassing(3) Then p.SetPassing(p.GetPassing(3), 4)
                        ' Slot 3 may have risen with the stat blend, so this floor can lift slot 4
                        ' above slot 2 times the factor. For example, a slot 3 Scoring of 82
                        ' raises a slot 4 Scoring of 75 to 82.
                        If p.GetScoring(4) < p.GetScoring(3) Then p.SetScoring(p.GetScoring(3), 4)
                        If p.GetSteal(4) < p.GetSteal(3) Then p.SetSteal(p.GetSteal(3), 4)
                        If p.GetDrawFoul(4) < p.GetDrawFoul(3) Then p.SetDrawFoul(p.GetDrawFoul(3), 4)
                        If p.GetFG_RA(4) < p.GetFG_RA(3) Then p.SetFG_RA(p.GetFG_RA(3), 4)
                        If p.GetFG_ITP(4) < p.GetFG_ITP(3) Then p.SetFG_ITP(p.GetFG_ITP(3), 4)
                        If p.GetFG_MID(4) < p.GetFG_MID(3) Then p.SetFG_MID(p.GetFG_MID(3), 4)
                        If p.GetFG_COR(4) < p.GetFG_COR(3) Then p.SetFG_COR(p.GetFG_COR(3), 4)
                        If p.GetFG_ATB(4) < p.GetFG_ATB(3) Then p.SetFG_ATB(p.GetFG_ATB(3), 4)
                        If p.GetFT(4) < p.GetFT(3) Then p.SetFT(p.GetFT(3), 4)

                    End If
                End If
            Next i


        ElseIf League.GameDate = 9 Then

            ' On game date 9, every team player with experience above 0 is rebuilt. The 650-minute
            ' test only chooses between stat-based and slot 1 values.
            lCount = PlayerList.Count 'Last Player
            For i = 1 To lCount
                p = PlayerList.Item(i)

                ' A player with 0 experience in slot 1 is skipped here and keeps the displayed
                ' ratings an earlier call left.
                If p.TeamID > 0 And p.TeamID <= League.NumTeams And p.GetExperience(1) > 0 Then
                    bPrimary2(i) = True
                    ' Stat values replace slot 3 outright here, with no blend, so no rating mode 1
                    ' rescale is needed first.
                    If CurrentStatsList.Item(i).Minutes >= 650 Then
                        With CurrentStatsList.Item(i)
                            ppg = .PPG
                            apg = .APG
                            ORPG = .ORPG
                            drpg = .dRPG
                            SPG = .SPG
                            BPG = .BPG
                            TOPG = .TOPG
                        End With

                        ' For example, 0.83 blocks per game gives Int(16.6) + 30 = 46, which
                        ' becomes slot 3 as it is.
                        minorig = Int(BPG / 3.5 * 70) + 30
                        p.SetBlock(minorig, 3)
                        minorig = Int(drpg / 11 * 70) + 30
                        p.SetDReb(minorig, 3)

                        If TOPG > 0 Then
                            ' For example, position 3 with 3 assists and 1.5 turnovers gives 15 +
                            ' 18.5 = 33.5, truncated to 33, plus 30 to make 63.
                            minorig = Int((6 - p.Position) * 5 + (apg / TOPG * 9.25)) + 30
                            p.SetHandling(minorig, 3)
                        Else
                            ' Without turnovers, handling falls back to slot 1 here instead of
                            ' keeping slot 3.
                            p.SetHandling(p.GetHandling(1), 3)
                        End If
                        minorig = Int(ORPG / 4.5 * 70) + 30
                        p.SetOReb(minorig, 3)
                        minorig = Int(apg / 11 * 70) + 30
                        p.SetPassing(minorig, 3)
                        ' A player with 0 points per game still gets 30, the bottom of the stat
                        ' scale. Every stat formula here starts from that same 30.
                        minorig = Int(ppg / 30 * 70) + 30
                        p.SetScoring(minorig, 3)
                        minorig = Int(SPG / 2.5 * 70) + 30
                        p.SetSteal(minorig, 3)
                        ' Ratings without a stat formula take slot 1, the same set the 203 and 273
                        ' branch resets.
                        p.SetDefender(p.GetDefender(1), 3)
                        p.SetBballIQ(p.GetBballIQ(1), 3)
                        p.SetDiscipline(p.GetDiscipline(1), 3)
                        p.SetDrawFoul(p.GetDrawFoul(1), 3)
                        p.SetFG_RA(p.GetFG_RA(1), 3)
                        p.SetFG_ITP(p.GetFG_ITP(1), 3)
                        p.SetFG_MID(p.GetFG_MID(1), 3)
                        p.SetFG_COR(p.GetFG_COR(1), 3)
                        p.SetFG_ATB(p.GetFG_ATB(1), 3)
                        p.SetFT(p.GetFT(1), 3)

                    Else

                        ' Below 650 minutes, all of slot 3 is copied from slot 1.
                        p.SetBballIQ(p.GetBballIQ(1), 3)
                        p.SetBlock(p.GetBlock(1), 3)
                        p.SetDefender(p.GetDefender(1), 3)
                        p.SetDiscipline(p.GetDiscipline(1), 3)
                        p.SetDReb(p.GetDReb(1), 3)
                        p.SetHandling(p.GetHandling(1), 3)
                        p.SetOReb(p.GetOReb(1), 3)
                        p.SetPassing(p.GetPassing(1), 3)
                        p.SetScoring(p.GetScoring(1), 3)
                        p.SetSteal(p.GetSteal(1), 3)
                        p.SetDrawFoul(p.GetDrawFoul(1), 3)
                        p.SetFG_RA(p.GetFG_RA(1), 3)
                        p.SetFG_ITP(p.GetFG_ITP(1), 3)
                        p.SetFG_MID(p.GetFG_MID(1), 3)
                        p.SetFG_COR(p.GetFG_COR(1), 3)
                        p.SetFG_ATB(p.GetFG_ATB(1), 3)
                        p.SetFT(p.GetFT(1), 3)

                    End If


                    If p.GetExperience(1) >= 5 Or p.Age >= 25 Then
                        changepct = 1
                    Else
                        r1 = RandomRange(1, 1000)
                        If r1 <= 3 Then
                            changepct = 1 + (RandomRange(-20, 20) / 100)
                        ElseIf r1 <= 50 Then
                            changepct = 1 + (RandomRange(-10, 10) / 100)
                        ElseIf r1 <= 320 Then
                            changepct = 1 + (RandomRange(-5, 5) / 100)
                        Else
                            changepct = 1 + (RandomRange(-2, 2) / 100)
                        End If
                    End If
                    ' Slot 4 is drawn the same way whether or not the player reached 650 minutes;
                    ' only slot 3 differs between the two paths.
                    p.SetBballIQ(p.GetBballIQ(2) * changepct, 4)
                    p.SetBlock(p.GetBlock(2) * changepct, 4)
                    p.SetDefender(p.GetDefender(2) * changepct, 4)
                    p.SetDiscipline(p.GetDiscipline(2) * changepct, 4)
                    p.SetDReb(p.GetDReb(2) * changepct, 4)
                    p.SetHandling(p.GetHandling(2) * changepct, 4)
                    p.SetOReb(p.GetOReb(2) * changepct, 4)
                    p.SetPassing(p.GetPassing(2) * changepct, 4)
                    p.SetScoring(p.GetScoring(2) * changepct, 4)
                    p.SetSteal(p.GetSteal(2) * changepct, 4)
                    If p.GetExperience(1) >= 5 Or p.Age >= 25 Then
                        changepct = 1
                    Else
                        changepct = 1 + (RandomRange(-5, 5) / 100)
                    End If
                    p.SetDrawFoul(p.GetDrawFoul(2) * changepct, 4)
                    p.SetFG_RA(p.GetFG_RA(2) * changepct, 4)
                    p.SetFG_ITP(p.GetFG_ITP(2) * changepct, 4)
                    p.SetFG_MID(p.GetFG_MID(2) * changepct, 4)
                    p.SetFG_COR(p.GetFG_COR(2) * changepct, 4)
                    p.SetFG_ATB(p.GetFG_ATB(2) * changepct, 4)
                    p.SetFT(p.GetFT(2) * changepct, 4)

                    'primary 2 to primary cap is not lower than primary
                    If p.GetBballIQ(4) < p.GetBballIQ(3) Then p.SetBballIQ(p.GetBballIQ(3), 4)
                    ' Here the floor compares against stat-based slot 3 values for players with
                    ' 650 minutes or more, and against slot 1 values for the rest.
                    If p.GetBlock(4) < p.GetBlock(3) Then p.SetBlock(p.GetBlock(3), 4)
                    If p.GetDefender(4) < p.GetDefender(3) Then p.SetDefender(p.GetDefender(3), 4)
                    If p.GetDiscipline(4) < p.GetDiscipline(3) Then p.SetDiscipline(p.GetDiscipline(3), 4)
                    If p.GetDReb(4) < p.GetDReb(3) Then p.SetDReb(p.GetDReb(3), 4)
                    If p.GetHandling(4) < p.GetHandling(3) Then p.SetHandling(p.GetHandling(3), 4)
                    If p.GetOReb(4) < p.GetOReb(3) Then p.SetOReb(p.GetOReb(3), 4)
                    If p.GetPassing(4) < p.GetPassing(3) Then p.SetPassing(p.GetPassing(3), 4)
                    If p.GetScoring(4) < p.GetScoring(3) Then p.SetScoring(p.GetScoring(3), 4)
                    If p.GetSteal(4) < p.GetSteal(3) Then p.SetSteal(p.GetSteal(3), 4)
                    If p.GetDrawFoul(4) < p.GetDrawFoul(3) Then p.SetDrawFoul(p.GetDrawFoul(3), 4)
                    If p.GetFG_RA(4) < p.GetFG_RA(3) Then p.SetFG_RA(p.GetFG_RA(3), 4)
                    If p.GetFG_ITP(4) < p.GetFG_ITP(3) Then p.SetFG_ITP(p.GetFG_ITP(3), 4)
                    If p.GetFG_MID(4) < p.GetFG_MID(3) Then p.SetFG_MID(p.GetFG_MID(3), 4)
                    If p.GetFG_COR(4) < p.GetFG_COR(3) Then p.SetFG_COR(p.GetFG_COR(3), 4)
                    If p.GetFG_ATB(4) < p.GetFG_ATB(3) Then p.SetFG_ATB(p.GetFG_ATB(3), 4)
                    If p.GetFT(4) < p.GetFT(3) Then p.SetFT(p.GetFT(3), 4)



                End If
            Next i

        Else 'rookies and second year players for rookie ratings

            ' On all other dates, only team players with at most 3 years of experience are
            ' rebuilt.
            lCount = PlayerList.Count 'Last Player
            For i = 1 To lCount
                p = PlayerList.Item(i)

                ' Players with more than 3 years of experience keep whatever displayed ratings an
                ' earlier call left, including the stat-based ones from dates 9, 203 and 273.
                If p.TeamID > 0 And p.TeamID <= League.NumTeams And p.GetExperience(1) <= 3 Then
                    bPrimary2(i) = True

                    ' As in the 203 and 273 branch, only the seven ratings blended below need this
                    ' rescale, because the rest of slot 3 is rewritten from slot 1.
                    If League.RatingMode = 1 Then
                        p.SetScoring(p.GetScoring(3) * 7 + 30, 3)
                        p.SetPassing(p.GetPassing(3) * 7 + 30, 3)
                        p.SetHandling(p.GetHandling(3) * 7 + 30, 3)
                        p.SetOReb(p.GetOReb(3) * 7 + 30, 3)
                        p.SetDReb(p.GetDReb(3) * 7 + 30, 3)
                        p.SetBlock(p.GetBlock(3) * 7 + 30, 3)
                        p.SetSteal(p.GetSteal(3) * 7 + 30, 3)
                    End If

                    'RATINGS SEGMENT -----------------------------------------
                    rate = p.GetBlock(3)
                    ' The blend weights the current slot 3 value at 75% and slot 1 at 25%,
                    ' truncated, e.g. 60 and 80 give 65.
                    minorig = p.GetBlock(1)
                    p.SetBlock(Int(rate * 0.75 + minorig * 0.25), 3)

                    rate = p.GetDReb(3)
                    ' Outside rating mode 1, repeated calls with the same slot 1 value move slot 3
                    ' a quarter of the way each time. For example, a 60 pulled toward 80 becomes
                    ' 65, then 68.
                    minorig = p.GetDReb(1)
                    p.SetDReb(Int(rate * 0.75 + minorig * 0.25), 3)

                    rate = p.GetHandling(3)
                    minorig = p.GetHandling(1)
                    p.SetHandling(Int(rate * 0.75 + minorig * 0.25), 3)

                    rate = p.GetOReb(3)
                    minorig = p.GetOReb(1)
                    p.SetOReb(Int(rate * 0.75 + minorig * 0.25), 3)

                    rate = p.GetPassing(3)
                    minorig = p.GetPassing(1)
                    p.SetPassing(Int(rate * 0.75 + minorig * 0.25), 3)

                    rate = p.GetScoring(3)
                    minorig = p.GetScoring(1)
                    p.SetScoring(Int(rate * 0.75 + minorig * 0.25), 3)

                    rate = p.GetSteal(3)
                    minorig = p.GetSteal(1)
                    p.SetSteal(Int(rate * 0.75 + minorig * 0.25), 3)

                    ' These ten are copied straight from slot 1 on every call in this branch, so
                    ' they do not drift from call to call.
                    p.SetDefender(p.GetDefender(1), 3)
                    p.SetBballIQ(p.GetBballIQ(1), 3)
                    p.SetDiscipline(p.GetDiscipline(1), 3)
                    p.SetDrawFoul(p.GetDrawFoul(1), 3)
                    p.SetFG_RA(p.GetFG_RA(1), 3)
                    p.SetFG_ITP(p.GetFG_ITP(1), 3)
                    p.SetFG_MID(p.GetFG_MID(1), 3)
                    p.SetFG_COR(p.GetFG_COR(1), 3)
                    p.SetFG_ATB(p.GetFG_ATB(1), 3)
                    p.SetFT(p.GetFT(1), 3)

                    ' There is no age or experience exemption here, so every rebuilt player gets
                    ' random variation.
                    r1 = RandomRange(1, 1000)
                    If r1 <= 3 Then
                        changepct = 1 + (RandomRange(-20, 20) / 100)
                    ElseIf r1 <= 50 Then
                        changepct = 1 + (RandomRange(-10, 10) / 100)
                    ElseIf r1 <= 320 Then
                        changepct = 1 + (RandomRange(-5, 5) / 100)
                    Else
                        changepct = 1 + (RandomRange(-2, 2) / 100)
                    End If
                    p.SetBballIQ(p.GetBballIQ(2) * changepct, 4)
                    p.SetBlock(p.GetBlock(2) * changepct, 4)
                    p.SetDefender(p.GetDefender(2) * changepct, 4)
                    p.SetDiscipline(p.GetDiscipline(2) * changepct, 4)
                    p.SetDReb(p.GetDReb(2) * changepct, 4)
                    p.SetHandling(p.GetHandling(2) * changepct, 4)
                    p.SetOReb(p.GetOReb(2) * changepct, 4)
                    p.SetPassing(p.GetPassing(2) * changepct, 4)
                    p.SetScoring(p.GetScoring(2) * changepct, 4)
                    p.SetSteal(p.GetSteal(2) * changepct, 4)
                    ' The shooting factor is drawn for every rebuilt player here, with the same
                    ' range of up to 5% either way.
                    changepct = 1 + (RandomRange(-5, 5) / 100)
                    p.SetDrawFoul(p.GetDrawFoul(2) * changepct, 4)
                    p.SetFG_RA(p.GetFG_RA(2) * changepct, 4)
                    p.SetFG_ITP(p.GetFG_ITP(2) * changepct, 4)
                    p.SetFG_MID(p.GetFG_MID(2) * changepct, 4)
                    p.SetFG_COR(p.GetFG_COR(2) * changepct, 4)
                    p.SetFG_ATB(p.GetFG_ATB(2) * changepct, 4)
                    p.SetFT(p.GetFT(2) * changepct, 4)

                    'primary 2 to primary cap is not lower than primary
                    If p.GetBballIQ(4) < p.GetBballIQ(3) Then p.SetBballIQ(p.GetBballIQ(3), 4)
                    ' The floor compares against the slot 3 values blended toward slot 1 just
                    ' above.
                    If p.GetBlock(4) < p.GetBlock(3) Then p.SetBlock(p.GetBlock(3), 4)
                    If p.GetDefender(4) < p.GetDefender(3) Then p.SetDefender(p.GetDefender(3), 4)
                    If p.GetDiscipline(4) < p.GetDiscipline(3) Then p.SetDiscipline(p.GetDiscipline(3), 4)
                    If p.GetDReb(4) < p.GetDReb(3) Then p.SetDReb(p.GetDReb(3), 4)
                    If p.GetHandling(4) < p.GetHandling(3) Then p.SetHandling(p.GetHandling(3), 4)
                    If p.GetOReb(4) < p.GetOReb(3) Then p.SetOReb(p.GetOReb(3), 4)
                    If p.GetPassing(4) < p.GetPassing(3) Then p.SetPassing(p.GetPassing(3), 4)
                    If p.GetScoring(4) < p.GetScoring(3) Then p.SetScoring(p.GetScoring(3), 4)
                    If p.GetSteal(4) < p.GetSteal(3) Then p.SetSteal(p.GetSteal(3), 4)
                    If p.GetDrawFoul(4) < p.GetDrawFoul(3) Then p.SetDrawFoul(p.GetDrawFoul(3), 4)
                    If p.GetFG_RA(4) < p.GetFG_RA(3) Then p.SetFG_RA(p.GetFG_RA(3), 4)
                    If p.GetFG_ITP(4) < p.GetFG_ITP(3) Then p.SetFG_ITP(p.GetFG_ITP(3), 4)
                    If p.GetFG_MID(4) < p.GetFG_MID(3) Then p.SetFG_MID(p.GetFG_MID(3), 4)
                    If p.GetFG_COR(4) < p.GetFG_COR(3) Then p.SetFG_COR(p.GetFG_COR(3), 4)
                    If p.GetFG_ATB(4) < p.GetFG_ATB(3) Then p.SetFG_ATB(p.GetFG_ATB(3), 4)
                    If p.GetFT(4) < p.GetFT(3) Then p.SetFT(p.GetFT(3), 4)

                End If

            Next i

        End If

        ' This runs after every branch and before the final conversion, so boosted values still
        ' get scaled and clamped below; boosted players are flagged in bPrimary2. Teams 65 to 136
        ' get the ten core ratings from slots 1 and 2 times 1.25, e.g. 60 becomes 75. This
        ' replaces whatever the branch above wrote. Shooting, free throw and foul-drawing ratings
        ' are not boosted.
        If League.UseForeign Then
            lCount = PlayerList.Count 'Last Player
            For i = 1 To lCount
                ' This test runs on every player in PlayerList, flagged or not, so a player on one
                ' of these teams is boosted on any date and whether or not bInit is set.
                If PlayerList.Item(i).TeamID > (2 * 32) And PlayerList.Item(i).TeamID <= 136 Then
                    With PlayerList.Item(i)
                        ' An unflagged player's foul drawing and free throws may still hold values
                        ' converted by an earlier call. Copying them from slots 1 and 2 first
                        ' keeps the final rescale from applying twice. The shooting ratings skip
                        ' this copy because the final pass never changes them.
                        If Not bPrimary2(i) Then
                            .SetDrawFoul(.GetDrawFoul(1), 3)
                            .SetFT(.GetFT(1), 3)
                            .SetDrawFoul(.GetDrawFoul(2), 4)
                            .SetFT(.GetFT(2), 4)
                        End If
                        ' Flagging sends the boosted values through the final conversion and
                        ' clamp.
                        bPrimary2(i) = True
                        ' In rating mode 1, for example, a slot 1 Scoring of 80 becomes 100 here
                        ' and later converts to Int(80/7.3) = 10.
                        .SetScoring(.GetScoring(1) * 1.25, 3)
                        .SetPassing(.GetPassing(1) * 1.25, 3)
                        .SetHandling(.GetHandling(1) * 1.25, 3)
                        .SetOReb(.GetOReb(1) * 1.25, 3)
                        .SetDReb(.GetDReb(1) * 1.25, 3)
                        .SetBlock(.GetBlock(1) * 1.25, 3)
                        .SetSteal(.GetSteal(1) * 1.25, 3)
                        .SetDefender(.GetDefender(1) * 1.25, 3)
                        .SetDiscipline(.GetDiscipline(1) * 1.25, 3)
                        .SetBballIQ(.GetBballIQ(1) * 1.25, 3)

                        ' Slot 4 gets no random factor and no floor here. A slot 1 of 64 and a
                        ' slot 2 of 60 give 80 in slot 3 and 75 in slot 4.
                        .SetScoring(.GetScoring(2) * 1.25, 4)
                        .SetPassing(.GetPassing(2) * 1.25, 4)
                        .SetHandling(.GetHandling(2) * 1.25, 4)
                        .SetOReb(.GetOReb(2) * 1.25, 4)
                        .SetDReb(.GetDReb(2) * 1.25, 4)
                        .SetBlock(.GetBlock(2) * 1.25, 4)
                        .SetSteal(.GetSteal(2) * 1.25, 4)
                        .SetDefender(.GetDefender(2) * 1.25, 4)
                        .SetDiscipline(.GetDiscipline(2) * 1.25, 4)
                        .SetBballIQ(.GetBballIQ(2) * 1.25, 4)
                    End With

                End If

            Next i
        End If


        ' Only flagged players are converted. A player skipped by every branch and by the boost
        ' keeps the scale an earlier call left.
        lCount = PlayerList.Count 'Last Player
        For i = 1 To lCount
            If bPrimary2(i) Then
                p = PlayerList.Item(i)
                ' In rating mode 1, both slots go from about 30-100 to 1-10 as (v-20)/7.3
                ' truncated, so 100 gives 10 and 30 gives 1.
                If League.RatingMode = 1 Then
                    ' Every step in this pass never lowers a larger input below a smaller one. So
                    ' a slot 4 value at or above slot 3 before conversion is still at or above it
                    ' afterwards.
                    For g = 3 To 4
                        'convert from 30-100 to 1-10; primary 2 also allowed
                        p.SetScoring(Int((p.GetScoring(g) - 20) / 7.3), g)
                        p.SetPassing(Int((p.GetPassing(g) - 20) / 7.3), g)
                        p.SetHandling(Int((p.GetHandling(g) - 20) / 7.3), g)
                        p.SetOReb(Int((p.GetOReb(g) - 20) / 7.3), g)
                        p.SetDReb(Int((p.GetDReb(g) - 20) / 7.3), g)
                        p.SetBlock(Int((p.GetBlock(g) - 20) / 7.3), g)
                        p.SetSteal(Int((p.GetSteal(g) - 20) / 7.3), g)
                        ' Defender, Discipline and BballIQ are converted here as well. The rescale
                        ' before the blends covered only the seven blended ratings.
                        p.SetDefender(Int((p.GetDefender(g) - 20) / 7.3), g)
                        p.SetDiscipline(Int((p.GetDiscipline(g) - 20) / 7.3), g)
                        ' Foul drawing uses its own factor, e.g. 20 becomes 8.
                        p.SetDrawFoul(Int(p.GetDrawFoul(g) / 25 * 10), g)
                        p.SetBballIQ(Int((p.GetBballIQ(g) - 20) / 7.3), g)
                        p.SetFT(Int((p.GetFT(g) - 20) / 7.3), g)


                        'check limits
                        If p.GetScoring(g) > 10 Then
                            ' Each converted core rating is held to 1-10. For example, a boosted
                            ' 130 gives Int(110/7.3) = 15 and is cut to 10, and 25 gives 0 and is
                            ' raised to 1. Foul drawing and free throws are converted above but
                            ' are not among the clamped ratings.
                            p.SetScoring(10, g)
                        ElseIf p.GetScoring(g) < 1 Then
                            p.SetScoring(1, g)
                        End If
                        If p.GetPassing(g) > 10 Then
                            p.SetPassing(10, g)
                        ElseIf p.GetPassing(g) < 1 Then
                            p.SetPassing(1, g)
                        End If
                        If p.GetHandling(g) > 10 Then
                            p.SetHandling(10, g)
                        ElseIf p.GetHandling(g) < 1 Then
                            p.SetHandling(1, g)
                        End If
                        If p.GetOReb(g) > 10 Then
                            p.SetOReb(10, g)
                        ElseIf p.GetOReb(g) < 1 Then
                            p.SetOReb(1, g)
                        End If
                        If p.GetDReb(g) > 10 Then
                            p.SetDReb(10, g)
                        ElseIf p.GetDReb(g) < 1 Then
                            p.SetDReb(1, g)
                        End If
                        If p.GetBlock(g) > 10 Then
                            p.SetBlock(10, g)
                        ElseIf p.GetBlock(g) < 1 Then
                            p.SetBlock(1, g)
                        End If
                        If p.GetSteal(g) > 10 Then
                            p.SetSteal(10, g)
                        ElseIf p.GetSteal(g) < 1 Then
                            p.SetSteal(1, g)
                        End If
                        If p.GetDefender(g) > 10 Then
                            p.SetDefender(10, g)
                        ElseIf p.GetDefender(g) < 1 Then
                            p.SetDefender(1, g)
                        End If
                        If p.GetDiscipline(g) > 10 Then
                            p.SetDiscipline(10, g)
                        ElseIf p.GetDiscipline(g) < 1 Then
                            p.SetDiscipline(1, g)
                        End If
                        If p.GetBballIQ(g) > 10 Then
                            p.SetBballIQ(10, g)
                        ElseIf p.GetBballIQ(g) < 1 Then
                            p.SetBballIQ(1, g)
                        End If
                    Next g
                Else
                    For g = 3 To 4
                        ' Outside rating mode 1 only foul drawing is rescaled, e.g. 5.5 becomes
                        ' 22; the other ratings are only clamped to 10-100.
                        p.SetDrawFoul(Int(p.GetDrawFoul(g) / 2.5 * 10), g)
                        ' For example, a stat-driven Scoring of 107 is cut to 100. Free throws and
                        ' the five shooting ratings are neither rescaled nor clamped on this path.
                        If p.GetScoring(g) > 100 Then
                            p.SetScoring(100, g)
                        ElseIf p.GetScoring(g) < 10 Then
                            p.SetScoring(10, g)
                        End If
                        If p.GetPassing(g) > 100 Then
                            p.SetPassing(100, g)
                        ElseIf p.GetPassing(g) < 10 Then
                            p.SetPassing(10, g)
                        End If
                        If p.GetHandling(g) > 100 Then
                            p.SetHandling(100, g)
                        ElseIf p.GetHandling(g) < 10 Then
                            p.SetHandling(10, g)
                        End If
                        If p.GetOReb(g) > 100 Then
                            p.SetOReb(100, g)
                        ElseIf p.GetOReb(g) < 10 Then
                            p.SetOReb(10, g)
                        End If
                        If p.GetDReb(g) > 100 Then
                            p.SetDReb(100, g)
                        ElseIf p.GetDReb(g) < 10 Then
                            p.SetDReb(10, g)
                        End If
                        If p.GetBlock(g) > 100 Then
                            p.SetBlock(100, g)
                        ElseIf p.GetBlock(g) < 10 Then
                            p.SetBlock(10, g)
                        End If
                        If p.GetSteal(g) > 100 Then
                            p.SetSteal(100, g)
                        ElseIf p.GetSteal(g) < 10 Then
                            p.SetSteal(10, g)
                        End If
                        If p.GetDefender(g) > 100 Then
                            p.SetDefender(100, g)
                        ElseIf p.GetDefender(g) < 10 Then
                            p.SetDefender(10, g)
                        End If
                        If p.GetDiscipline(g) > 100 Then
                            p.SetDiscipline(100, g)
                        ElseIf p.GetDiscipline(g) < 10 Then
                            p.SetDiscipline(10, g)
                        End If
                        ' Foul drawing is clamped after its rescale. For example, 1.3 becomes
                        ' Int(5.2) = 5 and is raised to 10.
                        If p.GetDrawFoul(g) > 100 Then
                            p.SetDrawFoul(100, g)
                        ElseIf p.GetDrawFoul(g) < 10 Then
                            p.SetDrawFoul(10, g)
                        End If
                        If p.GetBballIQ(g) > 100 Then
                            p.SetBballIQ(100, g)
                        ElseIf p.GetBballIQ(g) < 10 Then
                            p.SetBballIQ(10, g)
                        End If
                    Next g

                End If

            End If
        Next i


    End Sub

End Module
