' Generates ratings for a rookie power forward (position 4) in PFGenerator and a center (position
' 5) in CGenerator, using the same steps with different ranges. Each walks the Players table from
' most to fewest credits to choose a veteran source, copies its play style onto the rookie with
' SetPlayStyle, then rolls handling, draw-foul and discipline bands. It then derives a budget,
' dPointsAvail, from credits, scoring, turnovers and missed shots, and splits that budget into
' rebounding, block, steal and passing ratings. Both routines read lCreditsAvail and overwrite
' class-level fields such as iSourceChosen, bSourceOK and the d-prefixed intermediates, so
' lCreditsAvail must be set before either is called. Scoring, FG, FT, location, preference and
' defender values are read here but never set by these routines.
Partial Public Class CRookieGen
    Public Sub PFGenerator(oRookie As clsRookie)
        Dim iRoll As Integer
        ' Seven slots (0 to 6): slot 0 is unused, slots 1 to 5 hold the raw totals for the five
        ' derived stats, and slot 6 holds their sum.
        Dim vSplit As Integer() = New Integer(6) {}
        Dim s As Integer
        'getting player to source play style from
        Dim lstPlayerSource As New List(Of Dictionary(Of String, Object))
        ' Zero means no source has been picked yet; if no row qualifies it stays 0 and that is
        ' what SetPlayStyle receives.
        iSourceChosen = 0
        ' Descending credits order makes the first eligible row the most expensive affordable
        ' player; later eligible rows can only replace it by chance.
        lstPlayerSource = g_playercreationDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc")
        bSourceOK = False
        For Each Player In lstPlayerSource
            'this bullshit is an attempt to get some diversity
            If lCreditsAvail >= Player("Credits") Then
                ' Eligible means position 4 and either age 24 or more or ProExperience 4 or more.
                ' The first eligible row is taken outright, and each later one replaces it with a
                ' 25% chance.
                If Player("Position") = 4 And (Player("Age") >= 24 Or Player("ProExperience") >= 4) Then
                    If iSourceChosen = 0 Then ' no one chosen yet load and start
                        iSourceChosen = Player("PlayerID")
                        bSourceOK = True
                    Else
                        If RandomRange(1, 100) <= 25 Then 'odds of a change
                            iSourceChosen = Player("PlayerID")
                            bSourceOK = True
                        End If
                    End If
                End If
            ElseIf lCreditsAvail <= 300 And Player("Credits") <= 300 Then 'new starters slot
                ' This branch only runs when the row costs more than the budget, so a budget of
                ' 300 or less may still borrow from a slightly pricier player costing 300 or less,
                ' with a 10% replacement chance.
                If Player("Position") = 4 And (Player("Age") >= 24 Or Player("ProExperience") >= 4) Then
                    If iSourceChosen = 0 Then ' no one chosen yet load and start
                        iSourceChosen = Player("PlayerID")
                        bSourceOK = True
                    Else
                        If RandomRange(1, 100) <= 10 Then 'odds of a change
                            iSourceChosen = Player("PlayerID")
                            bSourceOK = True
                        End If
                    End If
                End If
            End If
            'once you find a player and credits are 20% greater end the search, else go to next lower player searching for 1 that matches
            If bSourceOK = True And (Player("Credits") * 1.2) < lCreditsAvail Then
                ' The search ends once a source exists and the current row's credits times 1.2 are
                ' below the budget, e.g. budget 1000: a row at 800 gives 960 and stops, a row at
                ' 850 gives 1020 and continues to cheaper rows.
                Exit For
            End If
        Next
        'now load the play style to the PF handling the slots
        SetPlayStyle(oRookie, iSourceChosen)
        'next pick handling rating
        Select Case RandomRange(1, 1000)
            ' Rolls 1 to 159 give 45 to 46, 160 to 841 give 47 to 57, and 842 to 1000 give 58 to
            ' 70, a 15.9/68.2/15.9 percent split.
            Case Is <= 159 'elite BH 16%
                oRookie.SetHandling(RandomRange(45, 46), ePlayStyle.Overall)
            Case Is <= 841 ' great BH 68%
                oRookie.SetHandling(RandomRange(47, 57), ePlayStyle.Overall)
            Case Else 'good BH 16%
                oRookie.SetHandling(RandomRange(58, 70), ePlayStyle.Overall)
        End Select
        'next pick draw foul rating related to the PF scoring on offense 1 to 20
        If oRookie.GetScoring(ePlayStyle.Overall) >= 80 Then
            ' The band is keyed on the scoring rating already on the rookie, e.g. scoring 70 falls
            ' in the 65 band and gets 8 to 15.
            oRookie.SetDrawFoul(RandomRange(12, 16), ePlayStyle.Overall)
        ElseIf oRookie.GetScoring(ePlayStyle.Overall) >= 65 Then
            oRookie.SetDrawFoul(RandomRange(8, 15), ePlayStyle.Overall)
        ElseIf oRookie.GetScoring(ePlayStyle.Overall) >= 40 Then
            oRookie.SetDrawFoul(RandomRange(5, 15), ePlayStyle.Overall)
        Else
            oRookie.SetDrawFoul(RandomRange(5, 13), ePlayStyle.Overall)
        End If
        'assign a discipline
        iRoll = RandomRange(1, 100)
        ' The six Ifs test disjoint ranges of one roll, so exactly one applies: 1 to 2 gives 80 to
        ' 100, 3 to 8 gives 70 to 79, 9 to 22 gives 60 to 69, 23 to 76 gives 50 to 59, 77 to 92
        ' gives 40 to 49, and 93 to 100 gives 30 to 39.
        If iRoll <= 2 Then oRookie.SetDiscipline(RandomRange(80, 100), ePlayStyle.Overall)
        If iRoll > 2 And iRoll <= 8 Then oRookie.SetDiscipline(RandomRange(70, 79), ePlayStyle.Overall)
        If iRoll > 8 And iRoll <= 22 Then oRookie.SetDiscipline(RandomRange(60, 69), ePlayStyle.Overall)
        If iRoll > 22 And iRoll <= 76 Then oRookie.SetDiscipline(RandomRange(50, 59), ePlayStyle.Overall)
        If iRoll > 76 And iRoll <= 92 Then oRookie.SetDiscipline(RandomRange(40, 49), ePlayStyle.Overall)
        If iRoll > 92 Then oRookie.SetDiscipline(RandomRange(30, 39), ePlayStyle.Overall)
        'starting stats pass 2 calcs
        dADJATT = (oRookie.GetScoring(ePlayStyle.Overall) - 20) / 4
        ' dADJATT above turns scoring into shot attempts (scoring 60 gives 10). The drive share is
        ' PrefDriveShot as a truncated whole percent of the four offense preferences, e.g. 20, 30,
        ' 25, 25 gives 20. Both checks keep the division away from a zero total.
        If oRookie.GetPrefDriveShot(ePlayStyle.OffensePlan) > 0 And (oRookie.GetPrefDriveShot(ePlayStyle.OffensePlan) + oRookie.GetPrefPostUp(ePlayStyle.OffensePlan) + oRookie.GetPrefPullUp(ePlayStyle.OffensePlan) + oRookie.GetPrefCS(ePlayStyle.OffensePlan)) > 0 Then
            dDrivePct = (CDbl(oRookie.GetPrefDriveShot(ePlayStyle.OffensePlan)) / (CDbl(oRookie.GetPrefDriveShot(ePlayStyle.OffensePlan) + oRookie.GetPrefPostUp(ePlayStyle.OffensePlan) + oRookie.GetPrefPullUp(ePlayStyle.OffensePlan) + oRookie.GetPrefCS(ePlayStyle.OffensePlan))))
            dDrivePct = Int(dDrivePct * 100)
        Else
            dDrivePct = 0
        End If
        ' This is a weighted FG percent. The rim and in-paint average applies to the paint share
        ' plus drives, and drives are taken back out of the above-the-break share. E.g. RA 60, ITP
        ' 40, paint 40, drive 20 gives 30; mid 40% of 20 gives 8; corner 38% of 10 gives 3.8; ATB
        ' 35% of 30 minus 20 gives 3.5; the total is 45.3.
        dADJFG = ((oRookie.GetFG_RA(ePlayStyle.Overall) + oRookie.GetFG_ITP(ePlayStyle.Overall)) / 200) * (oRookie.GetLocPaint(ePlayStyle.OffensePlan) + dDrivePct) + (oRookie.GetFG_MID(ePlayStyle.Overall) / 100) * oRookie.GetLocMidrange(ePlayStyle.OffensePlan) + (oRookie.GetFG_COR(ePlayStyle.Overall) / 100) * oRookie.GetLocCorner(ePlayStyle.OffensePlan) + (oRookie.GetFG_ATB(ePlayStyle.Overall) / 100) * (oRookie.GetLocATB(ePlayStyle.OffensePlan) - dDrivePct)
        ' Handling under 30 gives 3 turnovers; otherwise each point above 29 removes 4.5/70, e.g.
        ' 50 gives 1.65. PF handling tops out at 70, giving about 0.36, so the 0.1 floor below
        ' needs handling of 76 or more.
        If oRookie.GetHandling(ePlayStyle.Overall) >= 30 Then dTOPG = 3 - ((oRookie.GetHandling(ePlayStyle.Overall) - 29) / 70 * 4.5) Else dTOPG = 3
        If dTOPG < 0 Then dTOPG = 0.1
        ' The missed-FT fraction is multiplied by estimated FT attempts from scoring and draw
        ' foul, e.g. FT 75, scoring 60, draw foul 10 gives 0.25 times (2.4 plus 2.2) = 1.15.
        dFTMiss = ((100 - oRookie.GetFT(ePlayStyle.Overall)) / 100) * ((((oRookie.GetScoring(ePlayStyle.Overall)) - 20) * 0.06) + (oRookie.GetDrawFoul(ePlayStyle.Overall) * 0.22))
        ' The missed-FG fraction is multiplied by attempts, e.g. 45.3 and 10 give about 5.47.
        dFGMiss = (1 - (dADJFG / 100)) * dADJATT
        'pick offensive points
        dPointsAvail = ((lCreditsAvail / 82) - (((oRookie.GetScoring(ePlayStyle.Overall)) - 30) / 70 * 30)) + (dTOPG + dFTMiss + dFGMiss)
        ' The budget above is credits per 82 games, minus a scoring cost of (scoring minus 30)/70
        ' times 30, plus turnovers and misses. E.g. credits 820 and scoring 60 with the sample
        ' values give 10 minus 12.86 plus 8.27, about 5.41. It can go negative. Defenders rated
        ' over 80 pay 1.83 more.
        If oRookie.GetDefender(ePlayStyle.Overall) > 80 Then dPointsAvail = dPointsAvail - 1.83
        'pick other stats
        For s = 1 To 6 'initialize arrays
            vSplit(s) = 0
        Next
        ' Five independent rolls with the same 159/841 split pick raw totals for the slots in the
        ' order the setters below use them: offensive rebounds, defensive rebounds, blocks,
        ' steals, passing.
        Select Case RandomRange(1, 1000)
            Case Is <= 159 'elite totals 16%
                vSplit(1) = RandomRange(61, 117)
            Case Is <= 841 'great totals 68%
                vSplit(1) = RandomRange(131, 248)
            Case Else
                vSplit(1) = RandomRange(249, 310)
        End Select
        Select Case RandomRange(1, 1000)
            Case Is <= 159 'elite totals 16%
                vSplit(2) = RandomRange(318, 418)
            Case Is <= 841 'great totals 68%
                vSplit(2) = RandomRange(419, 554)
            Case Else
                vSplit(2) = RandomRange(555, 651)
        End Select
        Select Case RandomRange(1, 1000)
            Case Is <= 159 'elite totals 16%
                vSplit(3) = RandomRange(21, 41)
            Case Is <= 841 'great totals 68%
                vSplit(3) = RandomRange(42, 125)
            Case Else
                vSplit(3) = RandomRange(126, 228)
        End Select
        Select Case RandomRange(1, 1000)
            Case Is <= 159 'elite totals 16%
                vSplit(4) = RandomRange(14, 53)
            Case Is <= 841 'great totals 68%
                vSplit(4) = RandomRange(54, 106)
            Case Else
                vSplit(4) = RandomRange(107, 167)
        End Select
        Select Case RandomRange(1, 1000)
            Case Is <= 159 'elite totals 16%
                vSplit(5) = RandomRange(65, 91)
            Case Is <= 841 'great totals 68%
                vSplit(5) = RandomRange(92, 207)
            Case Else
                vSplit(5) = RandomRange(208, 306)
        End Select
        For s = 1 To 5
            vSplit(6) = vSplit(6) + vSplit(s)
        Next
        For s = 1 To 5 'get percentage thru team
            ' Int truncation means the shares can total slightly under 100, e.g. 200, 480, 80, 80,
            ' 150 out of 990 give 20, 48, 8, 8, 15.
            vSplit(s) = Int((vSplit(s) / vSplit(6)) * 100)
        Next
        ' Each rating is the stat's share of the budget over a per-stat divisor, scaled by 70,
        ' plus a base of 30, e.g. share 20 and budget 5.41 give 0.2 times 5.41 / 4.5 times 70 plus
        ' 30, about 46. A negative budget drives ratings below 30, and Int floors toward negative
        ' infinity.
        oRookie.SetOReb(Int(((vSplit(1) / 100) * dPointsAvail / 4.5 * 70) + 30), ePlayStyle.Overall)
        oRookie.SetDReb(Int(((vSplit(2) / 100) * dPointsAvail / 11 * 70) + 30), ePlayStyle.Overall)
        oRookie.SetBlock(Int(((vSplit(3) / 100) * dPointsAvail / 3.5 * 70) + 30), ePlayStyle.Overall)
        oRookie.SetSteal(Int(((vSplit(4) / 100) * dPointsAvail / 2.5 * 70) + 30), ePlayStyle.Overall)
        oRookie.SetPassing(Int(((vSplit(5) / 100) * dPointsAvail / 11 * 70) + 30), ePlayStyle.Overall)
        ' Only upper caps are applied, after setting: rebounds at 100, blocks and steals at 80,
        ' passing at 60; nothing raises low values.
        If oRookie.GetOReb(ePlayStyle.Overall) > 100 Then oRookie.SetOReb(100, ePlayStyle.Overall)
        If oRookie.GetDReb(ePlayStyle.Overall) > 100 Then oRookie.SetDReb(100, ePlayStyle.Overall)
        If oRookie.GetBlock(ePlayStyle.Overall) > 80 Then oRookie.SetBlock(80, ePlayStyle.Overall)
        If oRookie.GetSteal(ePlayStyle.Overall) > 80 Then oRookie.SetSteal(80, ePlayStyle.Overall)
        If oRookie.GetPassing(ePlayStyle.Overall) > 60 Then oRookie.SetPassing(60, ePlayStyle.Overall)
    End Sub
    ''' <summary>
    ''' Mirrors PFGenerator for centers, with its own handling, draw-foul, discipline and stat
    ''' ranges and its own caps.
    ''' </summary>
    Public Sub CGenerator(oRookie As clsRookie)
        Dim iRoll As Integer
        Dim vSplit As Integer() = New Integer(6) {}
        Dim s As Integer
        'getting player to source play style from
        Dim lstPlayerSource As New List(Of Dictionary(Of String, Object))
        iSourceChosen = 0
        lstPlayerSource = g_playercreationDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc")
        bSourceOK = False
        For Each Player In lstPlayerSource
            'this bullshit is an attempt to get some diversity
            If lCreditsAvail >= Player("Credits") Then
                ' Eligibility here requires position 5 with the same age or experience test; the
                ' 25% replacement odds match the PF search.
                If Player("Position") = 5 And (Player("Age") >= 24 Or Player("ProExperience") >= 4) Then
                    If iSourceChosen = 0 Then ' no one chosen yet load and start
                        iSourceChosen = Player("PlayerID")
                        bSourceOK = True
                    Else
                        If RandomRange(1, 100) <= 25 Then 'odds of a change
                            iSourceChosen = Player("PlayerID")
                            bSourceOK = True
                        End If
                    End If
                End If
            ElseIf lCreditsAvail <= 300 And Player("Credits") <= 300 Then 'new starters slot
                ' This mirrors the PF starters slot for centers: a row above the budget only
                ' qualifies when both are 300 or less, with 10% replacement odds.
                If Player("Position") = 5 And (Player("Age") >= 24 Or Player("ProExperience") >= 4) Then
                    If iSourceChosen = 0 Then ' no one chosen yet load and start
                        iSourceChosen = Player("PlayerID")
                        bSourceOK = True
                    Else
                        If RandomRange(1, 100) <= 10 Then 'odds of a change
                            iSourceChosen = Player("PlayerID")
                            bSourceOK = True
                        End If
                    End If
                End If
            End If
            'once you find a player and credits are 20% greater end the search, else go to next lower player searching for 1 that matches
            If bSourceOK = True And (Player("Credits") * 1.2) < lCreditsAvail Then
                ' This uses the same stop rule, where a chosen source plus a row whose credits
                ' times 1.2 fall below the budget ends the walk.
                Exit For
            End If
        Next
        'now load the play style to the C handling the slots
        SetPlayStyle(oRookie, iSourceChosen)
        'next pick handling rating
        Select Case RandomRange(1, 1000)
            Case Is <= 159 'elite BH 16%
                ' The center bands share their end values: 39 can come from either of the first
                ' two bands, and 48 from either of the last two.
                oRookie.SetHandling(RandomRange(36, 39), ePlayStyle.Overall)
            Case Is <= 841 ' great BH 68%
                oRookie.SetHandling(RandomRange(39, 48), ePlayStyle.Overall)
            Case Else 'good BH 16%
                oRookie.SetHandling(RandomRange(48, 58), ePlayStyle.Overall)
        End Select
        'next pick draw foul rating related to the C scoring on offense 1 to 20
        If oRookie.GetScoring(ePlayStyle.Overall) >= 80 Then
            ' Unlike the PF bands, the 40-to-64 scoring band spans 6 to 25 and reaches higher than
            ' the 80-plus band's 12 to 19.
            oRookie.SetDrawFoul(RandomRange(12, 19), ePlayStyle.Overall)
        ElseIf oRookie.GetScoring(ePlayStyle.Overall) >= 65 Then
            oRookie.SetDrawFoul(RandomRange(8, 22), ePlayStyle.Overall)
        ElseIf oRookie.GetScoring(ePlayStyle.Overall) >= 40 Then
            oRookie.SetDrawFoul(RandomRange(6, 25), ePlayStyle.Overall)
        Else
            oRookie.SetDrawFoul(RandomRange(8, 17), ePlayStyle.Overall)
        End If
        'assign a discipline
        iRoll = RandomRange(1, 100)
        ' Center rolls map 1 to 2, 3 to 5, 6 to 13, 14 to 60, 61 to 88 and 89 to 100 onto the same
        ' six discipline ranges as the PF version.
        If iRoll <= 2 Then oRookie.SetDiscipline(RandomRange(80, 100), ePlayStyle.Overall)
        If iRoll > 2 And iRoll <= 5 Then oRookie.SetDiscipline(RandomRange(70, 79), ePlayStyle.Overall)
        If iRoll > 5 And iRoll <= 13 Then oRookie.SetDiscipline(RandomRange(60, 69), ePlayStyle.Overall)
        If iRoll > 13 And iRoll <= 60 Then oRookie.SetDiscipline(RandomRange(50, 59), ePlayStyle.Overall)
        If iRoll > 60 And iRoll <= 88 Then oRookie.SetDiscipline(RandomRange(40, 49), ePlayStyle.Overall)
        If iRoll > 88 Then oRookie.SetDiscipline(RandomRange(30, 39), ePlayStyle.Overall)
        'starting stats pass 2 calcs
        dADJATT = (oRookie.GetScoring(ePlayStyle.Overall) - 20) / 4
        If oRookie.GetPrefDriveShot(ePlayStyle.OffensePlan) > 0 And (oRookie.GetPrefDriveShot(ePlayStyle.OffensePlan) + oRookie.GetPrefPostUp(ePlayStyle.OffensePlan) + oRookie.GetPrefPullUp(ePlayStyle.OffensePlan) + oRookie.GetPrefCS(ePlayStyle.OffensePlan)) > 0 Then
            dDrivePct = (CDbl(oRookie.GetPrefDriveShot(ePlayStyle.OffensePlan)) / (CDbl(oRookie.GetPrefDriveShot(ePlayStyle.OffensePlan) + oRookie.GetPrefPostUp(ePlayStyle.OffensePlan) + oRookie.GetPrefPullUp(ePlayStyle.OffensePlan) + oRookie.GetPrefCS(ePlayStyle.OffensePlan))))
            dDrivePct = Int(dDrivePct * 100)
        Else
            dDrivePct = 0
        End If
        dADJFG = ((oRookie.GetFG_RA(ePlayStyle.Overall) + oRookie.GetFG_ITP(ePlayStyle.Overall)) / 200) * (oRookie.GetLocPaint(ePlayStyle.OffensePlan) + dDrivePct) + (oRookie.GetFG_MID(ePlayStyle.Overall) / 100) * oRookie.GetLocMidrange(ePlayStyle.OffensePlan) + (oRookie.GetFG_COR(ePlayStyle.Overall) / 100) * oRookie.GetLocCorner(ePlayStyle.OffensePlan) + (oRookie.GetFG_ATB(ePlayStyle.Overall) / 100) * (oRookie.GetLocATB(ePlayStyle.OffensePlan) - dDrivePct)
        ' Center handling tops out at 58, giving at least about 1.14 turnovers here, so the 0.1
        ' floor is not reached from these bands.
        If oRookie.GetHandling(ePlayStyle.Overall) >= 30 Then dTOPG = 3 - ((oRookie.GetHandling(ePlayStyle.Overall) - 29) / 70 * 4.5) Else dTOPG = 3
        If dTOPG < 0 Then dTOPG = 0.1
        dFTMiss = ((100 - oRookie.GetFT(ePlayStyle.Overall)) / 100) * ((((oRookie.GetScoring(ePlayStyle.Overall)) - 20) * 0.06) + (oRookie.GetDrawFoul(ePlayStyle.Overall) * 0.22))
        dFGMiss = (1 - (dADJFG / 100)) * dADJATT
        'pick offensive points
        dPointsAvail = ((lCreditsAvail / 82) - (((oRookie.GetScoring(ePlayStyle.Overall)) - 30) / 70 * 30)) + (dTOPG + dFTMiss + dFGMiss)
        If oRookie.GetDefender(ePlayStyle.Overall) > 80 Then dPointsAvail = dPointsAvail - 1.83
        'pick other stats
        For s = 1 To 6 'initialize arrays
            vSplit(s) = 0
        Next
        ' Center raw totals favor rebounds and blocks, with smaller ranges for steals and passing
        ' than the PF rolls.
        Select Case RandomRange(1, 1000)
            Case Is <= 159 'elite totals 16%
                vSplit(1) = RandomRange(85, 160)
            Case Is <= 841 'great totals 68%
                vSplit(1) = RandomRange(161, 267)
            Case Else
                vSplit(1) = RandomRange(268, 326)
        End Select
        Select Case RandomRange(1, 1000)
            Case Is <= 159 'elite totals 16%
                vSplit(2) = RandomRange(343, 423)
            Case Is <= 841 'great totals 68%
                vSplit(2) = RandomRange(424, 536)
            Case Else
                vSplit(2) = RandomRange(537, 606)
        End Select
        Select Case RandomRange(1, 1000)
            Case Is <= 159 'elite totals 16%
                vSplit(3) = RandomRange(26, 72)
            Case Is <= 841 'great totals 68%
                vSplit(3) = RandomRange(73, 182)
            Case Else
                vSplit(3) = RandomRange(183, 325)
        End Select
        Select Case RandomRange(1, 1000)
            Case Is <= 159 'elite totals 16%
                vSplit(4) = RandomRange(19, 37)
            Case Is <= 841 'great totals 68%
                vSplit(4) = RandomRange(38, 86)
            Case Else
                vSplit(4) = RandomRange(87, 136)
        End Select
        Select Case RandomRange(1, 1000)
            Case Is <= 159 'elite totals 16%
                vSplit(5) = RandomRange(21, 60)
            Case Is <= 841 'great totals 68%
                vSplit(5) = RandomRange(61, 163)
            Case Else
                vSplit(5) = RandomRange(164, 233)
        End Select
        For s = 1 To 5
            vSplit(6) = vSplit(6) + vSplit(s)
        Next
        For s = 1 To 5 'get percentage thru team
            vSplit(s) = Int((vSplit(s) / vSplit(6)) * 100)
        Next
        oRookie.SetOReb(Int(((vSplit(1) / 100) * dPointsAvail / 4.5 * 70) + 30), ePlayStyle.Overall)
        oRookie.SetDReb(Int(((vSplit(2) / 100) * dPointsAvail / 11 * 70) + 30), ePlayStyle.Overall)
        oRookie.SetBlock(Int(((vSplit(3) / 100) * dPointsAvail / 3.5 * 70) + 30), ePlayStyle.Overall)
        oRookie.SetSteal(Int(((vSplit(4) / 100) * dPointsAvail / 2.5 * 70) + 30), ePlayStyle.Overall)
        oRookie.SetPassing(Int(((vSplit(5) / 100) * dPointsAvail / 11 * 70) + 30), ePlayStyle.Overall)
        ' Center caps differ: blocks may reach 100, while steals stop at 75 and passing at 55.
        If oRookie.GetOReb(ePlayStyle.Overall) > 100 Then oRookie.SetOReb(100, ePlayStyle.Overall)
        If oRookie.GetDReb(ePlayStyle.Overall) > 100 Then oRookie.SetDReb(100, ePlayStyle.Overall)
        If oRookie.GetBlock(ePlayStyle.Overall) > 100 Then oRookie.SetBlock(100, ePlayStyle.Overall)
        If oRookie.GetSteal(ePlayStyle.Overall) > 75 Then oRookie.SetSteal(75, ePlayStyle.Overall)
        If oRookie.GetPassing(ePlayStyle.Overall) > 55 Then oRookie.SetPassing(55, ePlayStyle.Overall)
    End Sub

End Class
