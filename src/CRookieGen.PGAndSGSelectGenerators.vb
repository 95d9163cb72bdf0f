' Fills in the index-2 ratings of a generated point guard (PGSelectGenerator) or shooting guard
' (SGSelectGenerator) and picks a source player for its play style. Each method first scans the
' Players table for a source player of its position, aged 24 or more or with 4 or more years of
' pro experience, and passes that ID to SetSelectPlayStyle. It then rolls handling, draw-foul and
' discipline, and estimates turnovers, missed free throws and missed field goals from ratings
' already on oPlayer. From these and lCreditsAvail it derives a points budget. It splits that
' budget by random weights across offensive rebounding, defensive rebounding, blocks, steals and
' passing. Both methods share the class fields iSourceChosen, bSourceOK, lCreditsAvail and the
' d-prefixed temporaries, so lCreditsAvail and the player's scoring, shooting, location and
' preference ratings are read as they stand when the method is called.
Partial Public Class CRookieGen

    Public Sub PGSelectGenerator(oPlayer As clsPlayer)
        Dim temp(6) As Integer
        Dim iX As Integer
        Dim results As New List(Of Dictionary(Of String, Object))

        ' Both selection fields are class-level and shared with SGSelectGenerator, so they are
        ' reset before each scan.
        iSourceChosen = 0
        ' Rows arrive sorted by Credits, highest first. The first qualifying affordable row is
        ' therefore the most expensive one the budget allows. Each later qualifying row replaces
        ' it with some chance.
        results = g_playercreationDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc")
        bSourceOK = False
        For Each iRow In results
            'FIND BEST AVAILABLE PLAYER
            If lCreditsAvail >= iRow("Credits") Then
                If iRow("Position") = 1 And (iRow("Age") >= 24 Or iRow("ProExperience") >= 4) Then
                    If iSourceChosen = 0 Then
                        iSourceChosen = iRow("PlayerID")
                        bSourceOK = True
                    ElseIf RandomRange(1, 100) <= 25 Then
                        iSourceChosen = iRow("PlayerID")
                        bSourceOK = True
                    End If
                End If
            ElseIf lCreditsAvail <= 300 And iRow("Credits") <= 300 Then
                If iRow("Position") = 1 And (iRow("Age") >= 24 Or iRow("ProExperience") >= 4) Then
                    If iSourceChosen = 0 Then
                        iSourceChosen = iRow("PlayerID")
                        bSourceOK = True
                    ElseIf RandomRange(1, 100) <= 10 Then
                        iSourceChosen = iRow("PlayerID")
                        bSourceOK = True
                    End If
                End If
            End If
            ' Once a pick exists, the scan ends at the first row costing less than
            ' lCreditsAvail/1.2. Example: with 600 credits it stops at a row under 500. The test
            ' uses the current row's credits, which need not be the chosen row's.
            If bSourceOK And iRow("Credits") * 1.2 < lCreditsAvail Then
                Exit For
            End If
        Next
        ' If no row qualified, iSourceChosen is still 0 when passed here.
        SetSelectPlayStyle(oPlayer, iSourceChosen)

        With oPlayer
            'HANDLING
            Select Case RandomRange(1, 1000)
                Case Is <= 159
                    .SetHandling(RandomRange(66, 74), 2)
                Case Is <= 841
                    .SetHandling(RandomRange(73, 85), 2)
                Case Else
                    .SetHandling(RandomRange(84, 95), 2)
            End Select

            'DRAWS AND FOULS
            If .GetScoring(2) >= 80 Then
                .SetDrawFoul(RandomRange(9, 15), 2)
            ElseIf .GetScoring(2) >= 65 Then
                .SetDrawFoul(RandomRange(7, 15), 2)
            ElseIf .GetScoring(2) >= 40 Then
                .SetDrawFoul(RandomRange(5, 13), 2)
            Else
                .SetDrawFoul(RandomRange(2, 10), 2)
            End If

            'DISCIPLINE
            Select Case RandomRange(1, 100)
                Case Is <= 2
                    .SetDiscipline(RandomRange(80, 100), 2)
                Case Is <= 10
                    .SetDiscipline(RandomRange(70, 79), 2)
                Case Is <= 53
                    .SetDiscipline(RandomRange(60, 69), 2)
                Case Is <= 83
                    .SetDiscipline(RandomRange(50, 59), 2)
                Case Is <= 95
                    .SetDiscipline(RandomRange(40, 49), 2)
                Case Else
                    .SetDiscipline(RandomRange(30, 39), 2)
            End Select

            'SUPRISE - DATA POSITIONING
            dADJATT = (.GetScoring(2) - 20) / 4  'SHOT ATTEMPTS/GAME
            ' The drive share is the drive preference as a whole percent of the four shot
            ' preferences. For example, 20, 30, 30 and 20 give 20. The sum check keeps the
            ' division off zero.
            If .GetPrefDriveShot(1) > 0 And .GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1) > 0 Then
                dDrivePct = .GetPrefDriveShot(1) / (.GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1))
                dDrivePct = Int(dDrivePct * 100)
            Else
                dDrivePct = 0
            End If

            'GET ADJUSTED FG - FOR PICKING WHERE CREDITS WILL GO - IT'S A ROUGH ESTIMATOR
            dADJFG = (.GetFG_RA(2) + .GetFG_ITP(2)) / 200 * (.GetLocPaint(1) + dDrivePct) +
                            (.GetFG_MID(2) / 100) * .GetLocMidrange(1) +
                            (.GetFG_COR(2) / 100) * .GetLocCorner(1) +
                            (.GetFG_ATB(2) / 100) * (.GetLocATB(1) - dDrivePct)

            'GET TOS
            If .GetHandling(2) >= 30 Then
                dTOPG = 3 - ((.GetHandling(2) - 29) / 70 * 4.5)
            Else
                dTOPG = 3
            End If
            ' Handling of 76 or more gives a negative value, which becomes 0.1 rather than 0.
            If dTOPG < 0 Then dTOPG = 0.1

            'GET MISSED FT
            dFTMiss = ((100 - .GetFT(2)) / 100) * (((.GetScoring(2) - 20) * 0.06) + (.GetDrawFoul(2) * 0.22))

            'GET MISSED FG
            dFGMiss = (1 - (dADJFG / 100)) * dADJATT

            'TOTAL POINTS FOR PASSING, REBOUNDING, STEALS, BLOCKS
            dPointsAvail = (lCreditsAvail / 82) - (((.GetScoring(2) - 30) / 70) * 30) + (dTOPG + dFTMiss + dFGMiss)
            ' Defenders rated above 80 take 1.83 off the budget.
            If .GetDefender(2) > 80 Then
                dPointsAvail = dPointsAvail - 1.83
            End If

            ' temp(6) is used as an accumulator below, so the slots are zeroed first.
            For iX = 1 To 6
                temp(iX) = 0
            Next iX

            ' Five raw weights, each rolled with the same 15.9/68.2/15.9 banding, set the relative
            ' share of each stat.
            Select Case RandomRange(1, 1000)
                Case Is <= 159
                    temp(1) = RandomRange(19, 35) 'OREB
                Case Is <= 841
                    temp(1) = RandomRange(35, 81)
                Case Else
                    temp(1) = RandomRange(82, 135)
            End Select

            Select Case RandomRange(1, 1000)
                Case Is <= 159
                    temp(2) = RandomRange(216, 240) 'DREB
                Case Is <= 841
                    temp(2) = RandomRange(241, 345)
                Case Else
                    temp(2) = RandomRange(346, 428)
            End Select

            Select Case RandomRange(1, 1000)
                Case Is <= 159
                    temp(3) = RandomRange(0, 6) 'BLOCK
                Case Is <= 841
                    temp(3) = RandomRange(7, 41)
                Case Else
                    temp(3) = RandomRange(39, 100)
            End Select

            Select Case RandomRange(1, 1000)
                Case Is <= 159
                    temp(4) = RandomRange(61, 83) 'STEAL
                Case Is <= 841
                    temp(4) = RandomRange(84, 150)
                Case Else
                    temp(4) = RandomRange(151, 222)
            End Select

            Select Case RandomRange(1, 1000)
                Case Is <= 159
                    temp(5) = RandomRange(297, 433) 'PASSING
                Case Is <= 841
                    temp(5) = RandomRange(434, 586)
                Case Else
                    temp(5) = RandomRange(587, 661)
            End Select

            ' temp(6) becomes the total of the five weights.
            For iX = 1 To 5
                temp(6) = temp(6) + temp(iX)
            Next iX

            ' Each weight becomes an integer percent of the total. Truncation keeps the sum at 100
            ' or below. Example: 50, 300, 20, 100 and 500 (total 970) become 5, 30, 2, 10 and 51.
            For iX = 1 To 5
                temp(iX) = Int(temp(iX) / temp(6) * 100)
            Next iX

            ' Each rating is 30 + share × budget / divisor × 70, where the divisor is that stat's
            ' scale. Example: share 30, budget 10 and divisor 11 give 0.3*10/11*70+30 ≈ 49. A
            ' negative budget gives values below 30, which nothing here raises.
            .SetOReb(Int(temp(1) / 100 * dPointsAvail / 4.5 * 70 + 30), 2)
            .SetDReb(Int(temp(2) / 100 * dPointsAvail / 11 * 70 + 30), 2)
            .SetBlock(Int(temp(3) / 100 * dPointsAvail / 3.5 * 70 + 30), 2)
            .SetSteal(Int(temp(4) / 100 * dPointsAvail / 2.5 * 70 + 30), 2)
            .SetPassing(Int(temp(5) / 100 * dPointsAvail / 11 * 70 + 30), 2)

            'CHECK TO MAKE SURE SOME OF THESE STATS AREN'T TOO HIGH - THIS CAN HAPPEN WHEN CREDITS AREN'T SPENT FULLY ON 1 PLAYER
            If .GetOReb(2) > 60 Then .SetOReb(60, 2)
            If .GetDReb(2) > 65 Then .SetDReb(65, 2)
            If .GetBlock(2) > 40 Then .SetBlock(40, 2)
            If .GetSteal(2) > 100 Then .SetSteal(100, 2)
            If .GetPassing(2) > 100 Then .SetPassing(100, 2)

        End With

    End Sub

    ''' <summary>
    ''' Same flow as PGSelectGenerator for position 2, with its own handling, draw-foul and
    ''' discipline bands, stat weights and caps.
    ''' </summary>
    Public Sub SGSelectGenerator(oPlayer As clsPlayer)
        Dim temp(6) As Integer
        Dim iX As Integer
        Dim results As New List(Of Dictionary(Of String, Object))

        ' Resets the same shared fields that PGSelectGenerator uses.
        iSourceChosen = 0
        results = g_playercreationDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc")
        bSourceOK = False
        For Each iRow In results
            'FIND BEST AVAILABLE PLAYER
            If lCreditsAvail >= iRow("Credits") Then
                ' Only position-2 rows qualify. The age, experience and replacement-odds rules are
                ' the same as in the point-guard scan.
                If iRow("Position") = 2 And (iRow("Age") >= 24 Or iRow("ProExperience") >= 4) Then
                    If iSourceChosen = 0 Then
                        iSourceChosen = iRow("PlayerID")
                        bSourceOK = True
                    ElseIf RandomRange(1, 100) <= 25 Then
                        iSourceChosen = iRow("PlayerID")
                        bSourceOK = True
                    End If
                End If
            ElseIf lCreditsAvail <= 300 And iRow("Credits") <= 300 Then
                If iRow("Position") = 2 And (iRow("Age") >= 24 Or iRow("ProExperience") >= 4) Then
                    If iSourceChosen = 0 Then
                        iSourceChosen = iRow("PlayerID")
                        bSourceOK = True
                    ElseIf RandomRange(1, 100) <= 10 Then
                        iSourceChosen = iRow("PlayerID")
                        bSourceOK = True
                    End If
                End If
            End If
            ' The early stop works the same way: it fires at the first row under lCreditsAvail/1.2
            ' once a pick exists.
            If bSourceOK And iRow("Credits") * 1.2 < lCreditsAvail Then
                Exit For
            End If
        Next
        SetSelectPlayStyle(oPlayer, iSourceChosen)

        With oPlayer
            'HANDLING
            Select Case RandomRange(1, 1000)
                Case Is <= 159
                    ' The handling bands sit lower than the point guard's, between 58 and 75
                    ' overall.
                    .SetHandling(RandomRange(58, 64), 2)
                Case Is <= 841
                    .SetHandling(RandomRange(62, 71), 2)
                Case Else
                    .SetHandling(RandomRange(69, 75), 2)
            End Select

            'DRAWS AND FOULS
            If .GetScoring(2) >= 80 Then
                .SetDrawFoul(RandomRange(11, 15), 2)
            ElseIf .GetScoring(2) >= 65 Then
                .SetDrawFoul(RandomRange(7, 15), 2)
            ElseIf .GetScoring(2) >= 40 Then
                .SetDrawFoul(RandomRange(4, 14), 2)
            Else
                .SetDrawFoul(RandomRange(3, 11), 2)
            End If

            'DISCIPLINE
            Select Case RandomRange(1, 100)
                Case Is <= 5
                    .SetDiscipline(RandomRange(80, 100), 2)
                Case Is <= 15
                    .SetDiscipline(RandomRange(70, 79), 2)
                Case Is <= 50
                    .SetDiscipline(RandomRange(60, 69), 2)
                Case Is <= 90
                    .SetDiscipline(RandomRange(50, 59), 2)
                Case Is <= 95
                    .SetDiscipline(RandomRange(40, 49), 2)
                Case Else
                    .SetDiscipline(RandomRange(30, 39), 2)
            End Select

            'SUPRISE - DATA POSITIONING
            dADJATT = (.GetScoring(2) - 20) / 4  'SHOT ATTEMPTS/GAME
            ' The drive share is computed as for the point guard and feeds the same adjusted-FG
            ' estimate.
            If .GetPrefDriveShot(1) > 0 And .GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1) > 0 Then
                dDrivePct = .GetPrefDriveShot(1) / (.GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1))
                dDrivePct = Int(dDrivePct * 100)
            Else
                dDrivePct = 0
            End If

            'GET ADJUSTED FG - FOR PICKING WHERE CREDITS WILL GO - IT'S A ROUGH ESTIMATOR
            dADJFG = (.GetFG_RA(2) + .GetFG_ITP(2)) / 200 * (.GetLocPaint(1) + dDrivePct) +
                            (.GetFG_MID(2) / 100) * .GetLocMidrange(1) +
                            (.GetFG_COR(2) / 100) * .GetLocCorner(1) +
                            (.GetFG_ATB(2) / 100) * (.GetLocATB(1) - dDrivePct)

            'GET TOS
            If .GetHandling(2) >= 30 Then
                ' As with the point guard, handling of 76 or more drives this below zero and it is
                ' reset to 0.1.
                dTOPG = 3 - ((.GetHandling(2) - 29) / 70 * 4.5)
            Else
                dTOPG = 3
            End If
            If dTOPG < 0 Then dTOPG = 0.1

            'GET MISSED FT
            dFTMiss = ((100 - .GetFT(2)) / 100) * (((.GetScoring(2) - 20) * 0.06) + (.GetDrawFoul(2) * 0.22))

            'GET MISSED FG
            dFGMiss = (1 - (dADJFG / 100)) * dADJATT

            'TOTAL POINTS FOR PASSING, REBOUNDING, STEALS, BLOCKS
            dPointsAvail = (lCreditsAvail / 82) - (((.GetScoring(2) - 30) / 70) * 30) + (dTOPG + dFTMiss + dFGMiss)
            If .GetDefender(2) > 80 Then
                dPointsAvail = dPointsAvail - 1.83
            End If

            For iX = 1 To 6
                temp(iX) = 0
            Next iX

            ' The weights favour rebounding and blocks more, and passing less, than the point
            ' guard's. The passing middle band is 220–378 against 434–586.
            Select Case RandomRange(1, 1000)
                Case Is <= 159
                    temp(1) = RandomRange(24, 47) 'OREB
                Case Is <= 841
                    temp(1) = RandomRange(48, 114)
                Case Else
                    temp(1) = RandomRange(115, 208)
            End Select

            Select Case RandomRange(1, 1000)
                Case Is <= 159
                    temp(2) = RandomRange(269, 329) 'DREB
                Case Is <= 841
                    temp(2) = RandomRange(330, 472)
                Case Else
                    temp(2) = RandomRange(473, 564)
            End Select

            Select Case RandomRange(1, 1000)
                Case Is <= 159
                    temp(3) = RandomRange(0, 23) 'BLOCK
                Case Is <= 841
                    temp(3) = RandomRange(24, 79)
                Case Else
                    temp(3) = RandomRange(80, 119)
            End Select

            Select Case RandomRange(1, 1000)
                Case Is <= 159
                    temp(4) = RandomRange(60, 98) 'STEAL
                Case Is <= 841
                    temp(4) = RandomRange(99, 167)
                Case Else
                    temp(4) = RandomRange(168, 216)
            End Select

            Select Case RandomRange(1, 1000)
                Case Is <= 159
                    temp(5) = RandomRange(110, 219) 'PASSING
                Case Is <= 841
                    temp(5) = RandomRange(220, 378)
                Case Else
                    temp(5) = RandomRange(379, 443)
            End Select

            ' temp(6) totals the five weights, as in the point-guard method.
            For iX = 1 To 5
                temp(6) = temp(6) + temp(iX)
            Next iX

            ' Truncation to integer percents again keeps the five shares at 100 or below.
            For iX = 1 To 5
                temp(iX) = Int(temp(iX) / temp(6) * 100)
            Next iX

            ' The divisors match the point guard's, so stat differences come only from the weight
            ' shares.
            .SetOReb(Int(temp(1) / 100 * dPointsAvail / 4.5 * 70 + 30), 2)
            .SetDReb(Int(temp(2) / 100 * dPointsAvail / 11 * 70 + 30), 2)
            .SetBlock(Int(temp(3) / 100 * dPointsAvail / 3.5 * 70 + 30), 2)
            .SetSteal(Int(temp(4) / 100 * dPointsAvail / 2.5 * 70 + 30), 2)
            .SetPassing(Int(temp(5) / 100 * dPointsAvail / 11 * 70 + 30), 2)

            'CHECK TO MAKE SURE SOME OF THESE STATS AREN'T TOO HIGH - THIS CAN HAPPEN WHEN CREDITS AREN'T SPENT FULLY ON 1 PLAYER
            If .GetOReb(2) > 60 Then .SetOReb(60, 2)
            If .GetDReb(2) > 65 Then .SetDReb(65, 2)
            If .GetBlock(2) > 50 Then .SetBlock(50, 2)
            If .GetSteal(2) > 100 Then .SetSteal(100, 2)
            If .GetPassing(2) > 85 Then .SetPassing(85, 2)

        End With

    End Sub

End Class
