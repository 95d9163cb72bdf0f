' Builds a rookie's attribute set in slot 2 of a clsPlayer for two positions, one per sub. Each
' sub first scans the Players table of g_playercreationDB for a source record of its position that
' fits the budget in lCreditsAvail, and passes the chosen ID to SetSelectPlayStyle. It then rolls
' handling, foul drawing and discipline from weighted tiers, and estimates a point budget,
' dPointsAvail, from scoring, shooting and turnover values. Last, it splits that budget across
' rebounding, blocking, stealing and passing using random weights. The subs share class fields
' such as iSourceChosen, bSourceOK, lCreditsAvail, dADJATT and dPointsAvail, so lCreditsAvail must
' be set before either call. The budget step reads scoring, shooting and shot-location values
' these subs never set, so those must already be on oPlayer.
Imports ElectricUI

Partial Public Class CRookieGen

    Public Sub SFSelectGenerator(ByVal oPlayer As clsPlayer)
        Dim i As Integer
        Dim ibin As Integer
        Dim iTemp(6) As Integer
        Dim oRecord As Dictionary(Of String, Object)
        Dim oRST As New List(Of Dictionary(Of String, Object))

        'first get someone we can use for a source
        iSourceChosen = 0
        ' Rows come sorted by Credits from highest to lowest, so the scan reaches the most
        ' expensive candidates first.
        oRST = g_playercreationDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc")
        bSourceOK = False
        For Each oRecord In oRST
            ' A record qualifies when it fits the budget and has Position 3 with Age of at least
            ' 24 or ProExperience of at least 4. The first qualifying record is always taken, and
            ' each later one replaces it with a 25 percent chance.
            If lCreditsAvail >= oRecord.Item("Credits") Then
                If oRecord.Item("Position") = 3 And (oRecord.Item("Age") >= 24 Or oRecord.Item("ProExperience") >= 4) Then
                    If iSourceChosen = 0 Then
                        iSourceChosen = oRecord.Item("PlayerID")
                        bSourceOK = True
                    Else
                        If RandomRange(1, 100) <= 25 Then
                            iSourceChosen = oRecord.Item("PlayerID")
                            bSourceOK = True
                        End If
                    End If
                End If
            ElseIf lCreditsAvail <= 300 And oRecord.Item("Credits") <= 300 Then
                If oRecord.Item("Position") = 3 And (oRecord.Item("Age") >= 24 Or oRecord.Item("ProExperience") >= 4) Then
                    If iSourceChosen = 0 Then
                        iSourceChosen = oRecord.Item("PlayerID")
                        bSourceOK = True
                    Else
                        If RandomRange(1, 100) <= 10 Then
                            iSourceChosen = oRecord.Item("PlayerID")
                            bSourceOK = True
                        End If
                    End If
                End If
            End If
            ' Stops once a source is held and the current record costs less than the budget
            ' divided by 1.2. Example: with lCreditsAvail 600, the loop ends at the first record
            ' under 500 after a pick exists. If nothing qualifies, iSourceChosen stays 0 and that
            ' 0 is what SetSelectPlayStyle receives.
            If bSourceOK And oRecord.Item("Credits") * 1.2 < lCreditsAvail Then Exit For
        Next

        SetSelectPlayStyle(oPlayer, iSourceChosen)

        'set player's attributes
        'OVERALL
        ibin = RandomRange(1, 1000)
        If ibin <= 159 Then
            oPlayer.SetHandling(RandomRange(48, 54), 2)
        ElseIf ibin <= 159 + 682 Then
            oPlayer.SetHandling(RandomRange(54, 63), 2)
        Else
            oPlayer.SetHandling(RandomRange(63, 72), 2)
        End If
        ' The foul-drawing range is picked from the scoring value already in slot 2, so scoring
        ' must be set before this sub runs.
        If oPlayer.GetScoring(2) >= 80 Then
            oPlayer.SetDrawFoul(RandomRange(11, 16), 2)
        ElseIf oPlayer.GetScoring(2) >= 65 Then
            oPlayer.SetDrawFoul(RandomRange(8, 17), 2)
        ElseIf oPlayer.GetScoring(2) >= 40 Then
            oPlayer.SetDrawFoul(RandomRange(5, 13), 2)
        Else
            oPlayer.SetDrawFoul(RandomRange(4, 12), 2)
        End If
        ' The cumulative cut points 2, 9, 39, 83 and 95 map the roll to discipline tiers from
        ' 80-100 down to 40-49. Any roll above 95 falls to 30-39.
        ibin = RandomRange(1, 100)
        If ibin <= 2 Then
            oPlayer.SetDiscipline(RandomRange(80, 100), 2)
        ElseIf ibin <= 2 + 7 Then
            oPlayer.SetDiscipline(RandomRange(70, 79), 2)
        ElseIf ibin <= 2 + 7 + 30 Then
            oPlayer.SetDiscipline(RandomRange(60, 69), 2)
        ElseIf ibin <= 2 + 7 + 30 + 44 Then
            oPlayer.SetDiscipline(RandomRange(50, 59), 2)
        ElseIf ibin <= 2 + 7 + 30 + 44 + 12 Then
            oPlayer.SetDiscipline(RandomRange(40, 49), 2)
        Else
            oPlayer.SetDiscipline(RandomRange(30, 39), 2)
        End If
        ' Attempt estimate grows with scoring. Example: scoring 60 gives (60-20)/4 = 10.
        dADJATT = (oPlayer.GetScoring(2) - 20) / 4
        ' The drive share is drive preference over the sum of the four shot preferences, cut down
        ' to a whole percent. Example: 20, 10, 30, 40 gives 20. The check keeps the division away
        ' from a zero total.
        If oPlayer.GetPrefDriveShot(1) > 0 And (oPlayer.GetPrefDriveShot(1) + oPlayer.GetPrefPostUp(1) + oPlayer.GetPrefPullUp(1) + oPlayer.GetPrefCS(1)) > 0 Then
            dDrivePct = (oPlayer.GetPrefDriveShot(1) / (oPlayer.GetPrefDriveShot(1) + oPlayer.GetPrefPostUp(1) + oPlayer.GetPrefPullUp(1) + oPlayer.GetPrefCS(1)))
            dDrivePct = Int(dDrivePct * 100)
        Else
            dDrivePct = 0
        End If
        ' Blends field-goal percentages by shot location. The paint share uses the average of the
        ' RA and ITP values and adds the drive share. That same share is taken out of the
        ' above-the-break share, so the location weights keep their total.
        dADJFG = ((oPlayer.GetFG_RA(2) + oPlayer.GetFG_ITP(2)) / 200 * (oPlayer.GetLocPaint(1) + dDrivePct)) + (oPlayer.GetFG_MID(2) / 100 * oPlayer.GetLocMidrange(1)) + (oPlayer.GetFG_COR(2) / 100 * oPlayer.GetLocCorner(1)) + (oPlayer.GetFG_ATB(2) / 100 * (oPlayer.GetLocATB(1) - dDrivePct))
        If oPlayer.GetHandling(2) >= 30 Then
            ' Turnovers fall linearly from 3 at handling 29. Example: handling 64 gives 3 -
            ' 35/70*4.5 = 0.75. Handling above about 75 goes negative.
            dTOPG = 3 - ((oPlayer.GetHandling(2) - 29) / 70 * 4.5)
        Else
            dTOPG = 3
        End If
        ' A negative turnover figure becomes 0.1, not 0, so it still adds a little to the budget.
        If dTOPG < 0 Then
            dTOPG = 0.1
        End If
        ' Expected free-throw misses: the miss rate times a free-throw volume driven by scoring
        ' and foul drawing.
        dFTMiss = ((100 - oPlayer.GetFT(2)) / 100 * ((oPlayer.GetScoring(2) - 20) * 0.06 + (oPlayer.GetDrawFoul(2)) * 0.22))
        dFGMiss = (1 - (dADJFG / 100)) * dADJATT
        ' The budget is credits per game over 82 games, minus a scoring cost, plus the miss and
        ' turnover penalties. Example: 820 credits and scoring 51 give 10 - 21/70*30 = 1 before
        ' penalties. A high scorer on a small budget can end up with a negative value.
        dPointsAvail = lCreditsAvail / 82 - ((oPlayer.GetScoring(2) - 30) / 70 * 30) + (dTOPG + dFTMiss + dFGMiss)
        If oPlayer.GetDefender(2) > 80 Then
            'player's heart is always on defense.  reduce Points Available a bit
            'points are effectively lower for this player
            dPointsAvail = dPointsAvail - 1.83
        End If
        'REBOUNDING AND DEFENSE
        For i = 1 To 6
            iTemp(i) = 0
        Next i
        ibin = RandomRange(1, 1000)
        If ibin <= 159 Then
            iTemp(1) = RandomRange(39, 64)
        ElseIf ibin <= 159 + 682 Then
            iTemp(1) = RandomRange(65, 165)
        Else
            iTemp(1) = RandomRange(166, 286)
        End If
        ibin = RandomRange(1, 1000)
        If ibin <= 159 Then
            iTemp(2) = RandomRange(319, 405)
        ElseIf ibin <= 159 + 682 Then
            iTemp(2) = RandomRange(406, 540)
        Else
            iTemp(2) = RandomRange(541, 631)
        End If
        ibin = RandomRange(1, 1000)
        If ibin <= 159 Then
            iTemp(3) = RandomRange(0, 23)
        ElseIf ibin <= 159 + 682 Then
            iTemp(3) = RandomRange(24, 97)
        Else
            iTemp(3) = RandomRange(98, 218)
        End If
        ibin = RandomRange(1, 1000)
        If ibin <= 159 Then
            iTemp(4) = RandomRange(40, 78)
        ElseIf ibin <= 159 + 682 Then
            iTemp(4) = RandomRange(79, 161)
        Else
            iTemp(4) = RandomRange(162, 220)
        End If
        ibin = RandomRange(1, 1000)
        If ibin <= 159 Then
            iTemp(5) = RandomRange(66, 138)
        ElseIf ibin <= 159 + 682 Then
            iTemp(5) = RandomRange(139, 253)
        Else
            iTemp(5) = RandomRange(254, 375)
        End If
        For i = 1 To 5
            iTemp(6) = iTemp(6) + iTemp(i)
        Next i
        ' Turns each weight into a whole percent of the total, so the five shares add up to 100 or
        ' a little less. The total is never 0, because the slot 1 and slot 2 weights have positive
        ' minimums.
        For i = 1 To 5
            iTemp(i) = CInt(Int((iTemp(i) / iTemp(6)) * 100))
        Next i
        ' Each rating is the attribute's share of the budget, divided by a scale factor, times 70,
        ' plus 30. Example: share 20 and dPointsAvail 9 give 20/100*9/4.5 = 0.4, then 0.4*70+30 =
        ' 58.
        oPlayer.SetOReb(CInt(Int((iTemp(1) / 100 * dPointsAvail / 4.5) * 70 + 30)), 2)
        oPlayer.SetDReb(CInt(Int((iTemp(2) / 100 * dPointsAvail / 11) * 70 + 30)), 2)
        oPlayer.SetBlock(CInt(Int((iTemp(3) / 100 * dPointsAvail / 3.5) * 70 + 30)), 2)
        oPlayer.SetSteal(CInt(Int((iTemp(4) / 100 * dPointsAvail / 2.5) * 70 + 30)), 2)
        oPlayer.SetPassing(CInt(Int((iTemp(5) / 100 * dPointsAvail / 11) * 70 + 30)), 2)
        ' These caps apply to this position only: 70 for offensive rebounds, 85 for defensive
        ' rebounds, 60 for blocks, 85 for steals and 85 for passing. Only upper limits are
        ' enforced here.
        If oPlayer.GetOReb(2) > 70 Then oPlayer.SetOReb(70, 2)
        If oPlayer.GetDReb(2) > 85 Then oPlayer.SetDReb(85, 2)
        If oPlayer.GetBlock(2) > 60 Then oPlayer.SetBlock(60, 2)
        If oPlayer.GetSteal(2) > 85 Then oPlayer.SetSteal(85, 2)
        If oPlayer.GetPassing(2) > 85 Then oPlayer.SetPassing(85, 2)

        Exit Sub

    End Sub
    ''' <summary>
    ''' Follows the same flow as SFSelectGenerator and uses the same shared fields. Only the source
    ''' position, the tier ranges and the final caps differ.
    ''' </summary>
    Public Sub PFSelectGenerator(ByVal oPlayer As clsPlayer)
        Dim i As Integer
        Dim ibin As Integer
        Dim iTemp(6) As Integer
        Dim oRecord As Dictionary(Of String, Object)
        Dim oRST As New List(Of Dictionary(Of String, Object))

        'first get someone we can use for a source
        iSourceChosen = 0
        oRST = g_playercreationDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc")
        bSourceOK = False
        For Each oRecord In oRST
            If lCreditsAvail >= oRecord.Item("Credits") Then
                ' Sources for this sub must have Position 4. All other qualifying rules and
                ' replacement chances match the sub above.
                If oRecord.Item("Position") = 4 And (oRecord.Item("Age") >= 24 Or oRecord.Item("ProExperience") >= 4) Then
                    If iSourceChosen = 0 Then
                        iSourceChosen = oRecord.Item("PlayerID")
                        bSourceOK = True
                    Else
                        If RandomRange(1, 100) <= 25 Then
                            iSourceChosen = oRecord.Item("PlayerID")
                            bSourceOK = True
                        End If
                    End If
                End If
            ElseIf lCreditsAvail <= 300 And oRecord.Item("Credits") <= 300 Then
                If oRecord.Item("Position") = 4 And (oRecord.Item("Age") >= 24 Or oRecord.Item("ProExperience") >= 4) Then
                    If iSourceChosen = 0 Then
                        iSourceChosen = oRecord.Item("PlayerID")
                        bSourceOK = True
                    Else
                        If RandomRange(1, 100) <= 10 Then
                            iSourceChosen = oRecord.Item("PlayerID")
                            bSourceOK = True
                        End If
                    End If
                End If
            End If
            If bSourceOK And oRecord.Item("Credits") * 1.2 < lCreditsAvail Then Exit For
        Next

        SetSelectPlayStyle(oPlayer, iSourceChosen)

        'set player's attributes
        'OVERALL
        ibin = RandomRange(1, 1000)
        ' The low handling tier here covers only 45 to 46, so about 16 percent of rolls land on
        ' just those two values.
        If ibin <= 159 Then
            oPlayer.SetHandling(RandomRange(45, 46), 2)
        ElseIf ibin <= 159 + 682 Then
            oPlayer.SetHandling(RandomRange(47, 57), 2)
        Else
            oPlayer.SetHandling(RandomRange(58, 70), 2)
        End If
        If oPlayer.GetScoring(2) >= 80 Then
            oPlayer.SetDrawFoul(RandomRange(12, 16), 2)
        ElseIf oPlayer.GetScoring(2) >= 65 Then
            oPlayer.SetDrawFoul(RandomRange(8, 15), 2)
        ElseIf oPlayer.GetScoring(2) >= 40 Then
            oPlayer.SetDrawFoul(RandomRange(5, 15), 2)
        Else
            oPlayer.SetDrawFoul(RandomRange(5, 13), 2)
        End If
        ibin = RandomRange(1, 100)
        If ibin <= 2 Then
            oPlayer.SetDiscipline(RandomRange(80, 100), 2)
        ElseIf ibin <= 2 + 6 Then
            oPlayer.SetDiscipline(RandomRange(70, 79), 2)
        ElseIf ibin <= 2 + 6 + 14 Then
            oPlayer.SetDiscipline(RandomRange(60, 69), 2)
        ElseIf ibin <= 2 + 6 + 14 + 54 Then
            oPlayer.SetDiscipline(RandomRange(50, 59), 2)
        ElseIf ibin <= 2 + 6 + 14 + 54 + 16 Then
            oPlayer.SetDiscipline(RandomRange(40, 49), 2)
        Else
            oPlayer.SetDiscipline(RandomRange(30, 39), 2)
        End If
        dADJATT = (oPlayer.GetScoring(2) - 20) / 4
        If oPlayer.GetPrefDriveShot(1) > 0 And (oPlayer.GetPrefDriveShot(1) + oPlayer.GetPrefPostUp(1) + oPlayer.GetPrefPullUp(1) + oPlayer.GetPrefCS(1)) > 0 Then
            dDrivePct = (oPlayer.GetPrefDriveShot(1) / (oPlayer.GetPrefDriveShot(1) + oPlayer.GetPrefPostUp(1) + oPlayer.GetPrefPullUp(1) + oPlayer.GetPrefCS(1)))
            dDrivePct = Int(dDrivePct * 100)
        Else
            dDrivePct = 0
        End If
        dADJFG = ((oPlayer.GetFG_RA(2) + oPlayer.GetFG_ITP(2)) / 200 * (oPlayer.GetLocPaint(1) + dDrivePct)) + (oPlayer.GetFG_MID(2) / 100 * oPlayer.GetLocMidrange(1)) + (oPlayer.GetFG_COR(2) / 100 * oPlayer.GetLocCorner(1)) + (oPlayer.GetFG_ATB(2) / 100 * (oPlayer.GetLocATB(1) - dDrivePct))
        If oPlayer.GetHandling(2) >= 30 Then
            dTOPG = 3 - ((oPlayer.GetHandling(2) - 29) / 70 * 4.5)
        Else
            dTOPG = 3
        End If
        If dTOPG < 0 Then
            dTOPG = 0.1
        End If
        dFTMiss = ((100 - oPlayer.GetFT(2)) / 100 * ((oPlayer.GetScoring(2) - 20) * 0.06 + (oPlayer.GetDrawFoul(2)) * 0.22))
        dFGMiss = (1 - (dADJFG / 100)) * dADJATT
        dPointsAvail = lCreditsAvail / 82 - ((oPlayer.GetScoring(2) - 30) / 70 * 30) + (dTOPG + dFTMiss + dFGMiss)
        If oPlayer.GetDefender(2) > 80 Then
            'player's heart is always on defense.  reduce Points Available a bit
            'points are effectively lower for this player
            dPointsAvail = dPointsAvail - 1.83
        End If
        'REBOUNDING AND DEFENSE
        For i = 1 To 6
            iTemp(i) = 0
        Next i
        ' Compared with the sub above, these ranges give more weight to offensive rebounds and
        ' blocks and less to steals and passing, which shifts the budget split.
        ibin = RandomRange(1, 1000)
        If ibin <= 159 Then
            iTemp(1) = RandomRange(61, 117)
        ElseIf ibin <= 159 + 682 Then
            iTemp(1) = RandomRange(131, 248)
        Else
            iTemp(1) = RandomRange(249, 310)
        End If
        ibin = RandomRange(1, 1000)
        If ibin <= 159 Then
            iTemp(2) = RandomRange(318, 418)
        ElseIf ibin <= 159 + 682 Then
            iTemp(2) = RandomRange(419, 554)
        Else
            iTemp(2) = RandomRange(555, 651)
        End If
        ibin = RandomRange(1, 1000)
        If ibin <= 159 Then
            iTemp(3) = RandomRange(21, 41)
        ElseIf ibin <= 159 + 682 Then
            iTemp(3) = RandomRange(42, 125)
        Else
            iTemp(3) = RandomRange(126, 228)
        End If
        ibin = RandomRange(1, 1000)
        If ibin <= 159 Then
            iTemp(4) = RandomRange(14, 53)
        ElseIf ibin <= 159 + 682 Then
            iTemp(4) = RandomRange(54, 106)
        Else
            iTemp(4) = RandomRange(107, 167)
        End If
        ibin = RandomRange(1, 1000)
        If ibin <= 159 Then
            iTemp(5) = RandomRange(65, 91)
        ElseIf ibin <= 159 + 682 Then
            iTemp(5) = RandomRange(92, 207)
        Else
            iTemp(5) = RandomRange(208, 306)
        End If
        For i = 1 To 5
            iTemp(6) = iTemp(6) + iTemp(i)
        Next i
        For i = 1 To 5
            iTemp(i) = CInt(Int((iTemp(i) / iTemp(6)) * 100))
        Next i
        oPlayer.SetOReb(CInt(Int((iTemp(1) / 100 * dPointsAvail / 4.5) * 70 + 30)), 2)
        oPlayer.SetDReb(CInt(Int((iTemp(2) / 100 * dPointsAvail / 11) * 70 + 30)), 2)
        oPlayer.SetBlock(CInt(Int((iTemp(3) / 100 * dPointsAvail / 3.5) * 70 + 30)), 2)
        oPlayer.SetSteal(CInt(Int((iTemp(4) / 100 * dPointsAvail / 2.5) * 70 + 30)), 2)
        oPlayer.SetPassing(CInt(Int((iTemp(5) / 100 * dPointsAvail / 11) * 70 + 30)), 2)
        ' Caps for this position: 100 for both rebound ratings, 80 for blocks and steals, and 60
        ' for passing.
        If oPlayer.GetOReb(2) > 100 Then oPlayer.SetOReb(100, 2)
        If oPlayer.GetDReb(2) > 100 Then oPlayer.SetDReb(100, 2)
        If oPlayer.GetBlock(2) > 80 Then oPlayer.SetBlock(80, 2)
        If oPlayer.GetSteal(2) > 80 Then oPlayer.SetSteal(80, 2)
        If oPlayer.GetPassing(2) > 60 Then oPlayer.SetPassing(60, 2)

    End Sub

End Class
