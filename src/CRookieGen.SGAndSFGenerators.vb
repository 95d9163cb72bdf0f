' Generates shooting guard and small forward rookie ratings. Each Sub first picks a veteran of the
' matching position from the player-creation database within the credit budget lCreditsAvail, and
' passes that PlayerID to SetPlayStyle. It then rolls handling, draw-foul and discipline ratings.
' Next it estimates how much of the budget the rookie's scoring and shooting use up, as
' dPointsAvail. Whatever remains is split across rebounding, blocks, steals and passing by random
' weights. Both Subs share the scratch fields below and read the scoring, shooting, location and
' preference values already on the rookie after SetPlayStyle runs.
Partial Public Class CRookieGen

    'this class (and module) were added to do the rookie generation right before the FA/Draft

    Private dADJATT As Double
    ''' <summary>
    ''' These are scratch values shared by both generators, together with dADJATT above. Each Sub
    ''' writes every one of them before reading it, so nothing carries over from an earlier rookie.
    ''' </summary>
    Private dADJFG As Double
    Private dDrivePct As Double

    Private dFTMiss As Double
    Private dFGMiss As Double
    Private dTOPG As Double

    ''' <summary>
    ''' This holds the PlayerID of the source veteran. It is reset to 0 at the start of each Sub,
    ''' and if no record matches it is still 0 when it is handed to SetPlayStyle.
    ''' </summary>
    Private iSourceChosen As Integer

    ''' <summary>
    ''' This becomes True once any record has been chosen, and only then may the scan stop early.
    ''' </summary>
    Private bSourceOK As Boolean

    Public Sub SGGenerator(oRookie As clsRookie)

        'this Sub will generate the 2 and 3 with respect to TOs, dunks, DFouls, AST, OReb and DReb, STL and BLK

        Dim gather() As Integer
        ' Indices 1 to 5 hold raw weights for OReb, DReb, Block, Steal and Passing in that order,
        ' and index 6 holds their sum.
        ReDim gather(6)
        Dim rSource As List(Of Dictionary(Of String, Object))
        rSource = New List(Of Dictionary(Of String, Object))
        Dim rec As Dictionary(Of String, Object)
        Dim x, tmpLong As Integer

        iSourceChosen = 0
        ' Records arrive most expensive first, so the first eligible match is the dearest veteran
        ' within budget, and any later replacement is cheaper or equal.
        rSource = g_playercreationDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc")
        bSourceOK = False

        For Each rec In rSource
            If lCreditsAvail >= rec("Credits") Then 'only select players less or equal to this salary
                If rec("Position") = 2 And (rec("Age") >= 24 Or rec("ProExperience") >= 4) Then 'only select older players for vets
                    If iSourceChosen = 0 Then
                        iSourceChosen = rec("PlayerID")
                        bSourceOK = True
                    ElseIf RandomRange(1, 100) <= 25 Then 'chance to look deeper down the list
                        iSourceChosen = rec("PlayerID")
                        bSourceOK = True
                    End If
                End If
            ElseIf lCreditsAvail <= 300 And rec("Credits") <= 300 Then 'we don't want to go below 300 credits for min salary, in general

                ' This branch is reached only when the record costs more than lCreditsAvail, the
                ' budget is at most 300 and the record is at most 300. A small budget can
                ' therefore still borrow a veteran priced up to 300, but the replacement odds here
                ' fall to 10%.
                If rec("Position") = 2 And (rec("Age") >= 24 Or rec("ProExperience") >= 4) Then 'only select older players for vets
                    If iSourceChosen = 0 Then
                        iSourceChosen = rec("PlayerID")
                        bSourceOK = True
                    ElseIf RandomRange(1, 100) <= 10 Then 'chance to look deeper down the list
                        iSourceChosen = rec("PlayerID")
                        bSourceOK = True
                    End If

                End If
            End If
            ' Once a source exists, the scan stops at the first record priced below
            ' lCreditsAvail/1.2, matching or not. For example, with 1000 credits it stops at any
            ' record under about 833, since every later record is cheaper still.
            If bSourceOK = True And rec("Credits") * 1.2 < lCreditsAvail Then
                Exit For
            End If
        Next
        SetPlayStyle(oRookie, iSourceChosen)

        With oRookie
            ' The 1 to 1000 roll splits 159/682/159 into a middle band with two equal tails, and
            ' the bands overlap, so 69 to 71 can come from either of the upper two.
            tmpLong = RandomRange(1, 1000)

            If tmpLong <= 159 Then
                .SetHandling(RandomRange(58, 64), 2) 'ok
            ElseIf tmpLong <= 841 Then
                .SetHandling(RandomRange(62, 71), 2) 'ok
            Else
                .SetHandling(RandomRange(69, 75), 2)
            End If

            ' The draw-foul range rises with the scoring rating already on the rookie. The tests
            ' run highest first, so a rating of 80 takes only the first branch.
            If .GetScoring(2) >= 80 Then
                .SetDrawFoul(RandomRange(11, 15), 2) 'ok
            ElseIf .GetScoring(2) >= 65 Then
                .SetDrawFoul(RandomRange(7, 15), 2) 'ok
            ElseIf .GetScoring(2) >= 40 Then
                .SetDrawFoul(RandomRange(4, 14), 2) 'ok
            Else
                .SetDrawFoul(RandomRange(3, 11), 2) 'ok
            End If


            tmpLong = RandomRange(1, 100)

            ' Each constant is the upper bound of a cumulative 1 to 100 band, giving 5, 10, 35, 40
            ' and 5 percent, which leaves 5 percent for the lowest tier above 95.
            Const SG_ELITE_END As Integer = 5
            Const SG_GOOD_END As Integer = 15
            Const SG_DECENT_END As Integer = 50
            Const SG_MEDIOCRE_END As Integer = 90
            Const SG_WEAK_END As Integer = 95

            If tmpLong <= SG_ELITE_END Then
                .SetDiscipline(RandomRange(80, 100), 2) 'ok
            ElseIf tmpLong <= SG_GOOD_END Then
                .SetDiscipline(RandomRange(70, 79), 2) 'ok
            ElseIf tmpLong <= SG_DECENT_END Then
                .SetDiscipline(RandomRange(60, 69), 2) 'ok
            ElseIf tmpLong <= SG_MEDIOCRE_END Then
                .SetDiscipline(RandomRange(50, 59), 2) 'ok
            ElseIf tmpLong <= SG_WEAK_END Then
                .SetDiscipline(RandomRange(40, 49), 2) 'ok
            Else
                .SetDiscipline(RandomRange(30, 39), 2) 'ok
            End If
        End With


        'SHOOTING

        'Offensive ATTEMPTS
        dADJATT = oRookie.GetScoring(2) - 20
        ' These are estimated attempts: a scoring rating of 60 gives (60-20)/4 = 10, and a rating
        ' below 20 makes the value negative.
        dADJATT = dADJATT / 4

        'drive shot pct
        If oRookie.GetPrefDriveShot(1) > 0 And (oRookie.GetPrefDriveShot(1) + oRookie.GetPrefPostUp(1) + oRookie.GetPrefPullUp(1) + oRookie.GetPrefCS(1)) > 0 Then
            ' This is the drive share of the four shot preferences as a whole percent, so
            ' 30/(30+10+20+40) gives 30. The guard before it avoids dividing by a zero total.
            dDrivePct = oRookie.GetPrefDriveShot(1) / (oRookie.GetPrefDriveShot(1) + oRookie.GetPrefPostUp(1) + oRookie.GetPrefPullUp(1) + oRookie.GetPrefCS(1))
            dDrivePct = Int(dDrivePct * 100)
        Else
            dDrivePct = 0
        End If

        ' The shooting ratings are blended by location weight. The paint weight takes the mean of
        ' the RA and ITP ratings, and the drive share is moved from the above-the-break weight
        ' onto the paint weight.
        dADJFG = (oRookie.GetFG_RA(2) + oRookie.GetFG_ITP(2)) / 200 * (oRookie.GetLocPaint(1) + dDrivePct) + oRookie.GetFG_MID(2) / 100 * oRookie.GetLocMidrange(1) + oRookie.GetFG_COR(2) / 100 * oRookie.GetLocCorner(1) + oRookie.GetFG_ATB(2) / 100 * (oRookie.GetLocATB(1) - dDrivePct)

        'this part similar to CalcTOs except for using a rookie component
        'the Sub will set the TOPG

        If oRookie.GetHandling(2) >= 30 Then
            ' Turnovers fall by 4.5 across handling 29 to 99, so handling 64 gives 3 - 35/70*4.5 =
            ' 0.75. Handling under 30 stays at 3.
            dTOPG = 3 - ((oRookie.GetHandling(2) - 29) / 70 * 4.5)
        Else
            dTOPG = 3
        End If
        ' Any negative result, which comes from handling of 76 or more, is lifted to 0.1. Guard
        ' handling tops out at 75, which still gives about 0.04.
        If dTOPG < 0 Then dTOPG = 0.1

        'NOW BRING FTs DOWN to average

        dFTMiss = ((100 - oRookie.GetFT(2)) / 100) * ((oRookie.GetScoring(2) - 20) * 0.06 + oRookie.GetDrawFoul(2) * 0.22)

        'BRING DOWN FGM%
        dFGMiss = (1 - dADJFG / 100) * dADJATT

        ' The per-game budget is lCreditsAvail/82, less up to 30 for scoring above 30, plus the
        ' turnover and miss figures. dFTMiss is the miss rate times attempts, so FT 80, scoring 60
        ' and draw-foul 10 give 0.2*(2.4+2.2) = 0.92. dFGMiss is the miss share of dADJATT, so 55%
        ' of 10 gives 5.5. With 820 credits and 0.75 turnovers, that totals 10 - 12.86 + 7.17 =
        ' 4.31, and the result can be negative.
        dPointsAvail = lCreditsAvail / 82 - ((oRookie.GetScoring(2) - 30) / 70) * 30 + (dTOPG + dFTMiss + dFGMiss)

        ' Defenders rated above 80 leave 1.83 less for the ratings below.
        If oRookie.GetDefender(2) > 80 Then dPointsAvail = dPointsAvail - 1.83

        ' gather(6) must start at zero because it accumulates the sum below.
        For x = 1 To 6
            gather(x) = 0
        Next 'x

        ' Each of the five weights uses the same 159/682/159 band split, and its ranges set how
        ' much of the budget that rating tends to receive.
        tmpLong = RandomRange(1, 1000)
        If tmpLong <= 159 Then
            gather(1) = RandomRange(24, 47)
        ElseIf tmpLong <= 841 Then
            gather(1) = RandomRange(48, 114)
        Else
            gather(1) = RandomRange(115, 208)
        End If

        tmpLong = RandomRange(1, 1000)
        If tmpLong <= 159 Then
            gather(2) = RandomRange(269, 329)
        ElseIf tmpLong <= 841 Then
            gather(2) = RandomRange(330, 472)
        Else
            gather(2) = RandomRange(473, 564)
        End If

        tmpLong = RandomRange(1, 1000)
        If tmpLong <= 159 Then
            gather(3) = RandomRange(0, 23)
        ElseIf tmpLong <= 841 Then
            gather(3) = RandomRange(24, 79)
        Else
            gather(3) = RandomRange(80, 119)
        End If

        tmpLong = RandomRange(1, 1000)
        If tmpLong <= 159 Then
            gather(4) = RandomRange(60, 98)
        ElseIf tmpLong <= 841 Then
            gather(4) = RandomRange(99, 167)
        Else
            gather(4) = RandomRange(168, 216)
        End If

        tmpLong = RandomRange(1, 1000)
        If tmpLong <= 159 Then
            gather(5) = RandomRange(110, 219)
        ElseIf tmpLong <= 841 Then
            gather(5) = RandomRange(220, 378)
        Else
            gather(5) = RandomRange(379, 443)
        End If

        For x = 1 To 5
            gather(6) = gather(6) + gather(x)
        Next 'x

        For x = 1 To 5
            ' This turns the weights into truncated whole percentages of their total, so the
            ' shares can add up to less than 100. For example, 80, 400, 50, 130 and 300 (total
            ' 960) become 8, 41, 5, 13 and 31. The total is never zero, because the DReb weight is
            ' at least 269.
            gather(x) = Int(gather(x) / gather(6) * 100)
        Next 'x

        With oRookie
            ' Each rating is 30 plus 70 times its share of the budget divided by a per-rating
            ' scale, so share 8 with 4.31 gives 0.08*4.31/4.5*70 + 30 = 35.4, stored as 35. A
            ' negative budget pushes ratings below 30, and nothing raises them back.
            .SetOReb(Int(gather(1) / 100 * dPointsAvail / 4.5 * 70 + 30), 2)
            .SetDReb(Int(gather(2) / 100 * dPointsAvail / 11 * 70 + 30), 2)
            .SetBlock(Int(gather(3) / 100 * dPointsAvail / 3.5 * 70 + 30), 2)
            .SetSteal(Int(gather(4) / 100 * dPointsAvail / 2.5 * 70 + 30), 2)
            .SetPassing(Int(gather(5) / 100 * dPointsAvail / 11 * 70 + 30), 2)

            ' Only upper caps apply, after the Int conversion: 60, 65, 50, 100 and 85 for guards.
            If .GetOReb(2) > 60 Then .SetOReb(60, 2)
            If .GetDReb(2) > 65 Then .SetDReb(65, 2)
            If .GetBlock(2) > 50 Then .SetBlock(50, 2)
            If .GetSteal(2) > 100 Then .SetSteal(100, 2)
            If .GetPassing(2) > 85 Then .SetPassing(85, 2)
        End With


    End Sub

    ''' <summary>
    ''' This follows the same steps as SGGenerator, but it looks for position 3 veterans and uses
    ''' small-forward ranges, odds and caps.
    ''' </summary>
    Public Sub SFGenerator(oRookie As clsRookie)

        'this Sub will generate the 2 and 3 with respect to TOs, dunks, DFouls, AST, OReb and DReb, STL and BLK

        Dim gather() As Integer
        ReDim gather(6)
        Dim rSource As List(Of Dictionary(Of String, Object))
        rSource = New List(Of Dictionary(Of String, Object))
        Dim rec As Dictionary(Of String, Object)
        Dim x, tmpLong As Integer

        iSourceChosen = 0
        rSource = g_playercreationDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc")
        bSourceOK = False

        For Each rec In rSource
            If lCreditsAvail >= rec("Credits") Then
                ' The budget rules match the guard scan: the first eligible veteran is taken, and
                ' later ones replace it with a 25% chance.
                If rec("Position") = 3 And (rec("Age") >= 24 Or rec("ProExperience") >= 4) Then 'only select older players for vets
                    If iSourceChosen = 0 Then
                        iSourceChosen = rec("PlayerID")
                        bSourceOK = True
                    ElseIf RandomRange(1, 100) <= 25 Then 'chance to look deeper down the list
                        iSourceChosen = rec("PlayerID")
                        bSourceOK = True
                    End If
                End If
            ElseIf lCreditsAvail <= 300 And rec("Credits") <= 300 Then
                ' Budgets of 300 or less may reach records priced above the budget, up to 300,
                ' with 10% replacement odds.
                If rec("Position") = 3 And (rec("Age") >= 24 Or rec("ProExperience") >= 4) Then 'only select older players for vets
                    If iSourceChosen = 0 Then
                        iSourceChosen = rec("PlayerID")
                        bSourceOK = True
                    ElseIf RandomRange(1, 100) <= 10 Then 'chance to look deeper down the list
                        iSourceChosen = rec("PlayerID")
                        bSourceOK = True
                    End If
                End If
            End If
            ' This uses the same stop rule as the guard scan, so it stops below lCreditsAvail/1.2
            ' once a source exists.
            If bSourceOK = True And rec("Credits") * 1.2 < lCreditsAvail Then
                Exit For
            End If
        Next
        SetPlayStyle(oRookie, iSourceChosen)

        With oRookie
            ' Handling bands run lower than the guard's, from 48 to 72, so the turnover clamp is
            ' never reached; 72 gives 3 - 43/70*4.5 = 0.24.
            tmpLong = RandomRange(1, 1000)
            If tmpLong <= 159 Then
                .SetHandling(RandomRange(48, 54), 2) 'ok
            ElseIf tmpLong <= 841 Then
                .SetHandling(RandomRange(54, 63), 2) 'ok
            Else
                .SetHandling(RandomRange(63, 72), 2)
            End If

            ' Draw-foul ranges sit slightly higher than the guard's at every scoring tier.
            If .GetScoring(2) >= 80 Then
                .SetDrawFoul(RandomRange(11, 16), 2) 'ok
            ElseIf .GetScoring(2) >= 65 Then
                .SetDrawFoul(RandomRange(8, 17), 2) 'ok
            ElseIf .GetScoring(2) >= 40 Then
                .SetDrawFoul(RandomRange(5, 13), 2) 'ok
            Else
                .SetDrawFoul(RandomRange(4, 12), 2) 'ok
            End If

            tmpLong = RandomRange(1, 100)

            Const SF_ELITE_END As Integer = 2
            Const SF_GOOD_END As Integer = 9
            Const SF_DECENT_END As Integer = 39
            Const SF_MEDIOCRE_END As Integer = 83
            Const SF_WEAK_END As Integer = 95

            ' The cumulative bands give 2, 7, 30, 44 and 12 percent, plus 5 percent for the lowest
            ' tier, which skews discipline lower than for guards.
            If tmpLong <= SF_ELITE_END Then
                .SetDiscipline(RandomRange(80, 100), 2) 'ok
            ElseIf tmpLong <= SF_GOOD_END Then
                .SetDiscipline(RandomRange(70, 79), 2) 'ok
            ElseIf tmpLong <= SF_DECENT_END Then
                .SetDiscipline(RandomRange(60, 69), 2) 'ok
            ElseIf tmpLong <= SF_MEDIOCRE_END Then
                .SetDiscipline(RandomRange(50, 59), 2) 'ok
            ElseIf tmpLong <= SF_WEAK_END Then
                .SetDiscipline(RandomRange(40, 49), 2) 'ok
            Else
                .SetDiscipline(RandomRange(30, 39), 2) 'ok
            End If
        End With


        'SHOOTING

        'Offensive ATTEMPTS
        dADJATT = oRookie.GetScoring(2) - 20
        dADJATT = dADJATT / 4

        'drive shot pct
        If oRookie.GetPrefDriveShot(1) > 0 And (oRookie.GetPrefDriveShot(1) + oRookie.GetPrefPostUp(1) + oRookie.GetPrefPullUp(1) + oRookie.GetPrefCS(1)) > 0 Then
            dDrivePct = oRookie.GetPrefDriveShot(1) / (oRookie.GetPrefDriveShot(1) + oRookie.GetPrefPostUp(1) + oRookie.GetPrefPullUp(1) + oRookie.GetPrefCS(1))
            dDrivePct = Int(dDrivePct * 100)
        Else
            dDrivePct = 0
        End If

        dADJFG = (oRookie.GetFG_RA(2) + oRookie.GetFG_ITP(2)) / 200 * (oRookie.GetLocPaint(1) + dDrivePct) + oRookie.GetFG_MID(2) / 100 * oRookie.GetLocMidrange(1) + oRookie.GetFG_COR(2) / 100 * oRookie.GetLocCorner(1) + oRookie.GetFG_ATB(2) / 100 * (oRookie.GetLocATB(1) - dDrivePct)

        'this part similar to CalcTOs except for using a rookie component
        'the Sub will set the TOPG

        If oRookie.GetHandling(2) >= 30 Then
            dTOPG = 3 - ((oRookie.GetHandling(2) - 29) / 70 * 4.5)
        Else
            dTOPG = 3
        End If
        If dTOPG < 0 Then dTOPG = 0.1

        'NOW BRING FTs DOWN to average

        dFTMiss = ((100 - oRookie.GetFT(2)) / 100) * ((oRookie.GetScoring(2) - 20) * 0.06 + oRookie.GetDrawFoul(2) * 0.22)

        'BRING DOWN FGM%
        dFGMiss = (1 - dADJFG / 100) * dADJATT

        ' This uses the same budget formula as the guard, and only the weights and caps that
        ' follow differ.
        dPointsAvail = lCreditsAvail / 82 - ((oRookie.GetScoring(2) - 30) / 70) * 30 + (dTOPG + dFTMiss + dFGMiss)

        If oRookie.GetDefender(2) > 80 Then dPointsAvail = dPointsAvail - 1.83

        For x = 1 To 6
            gather(x) = 0
        Next 'x

        ' Small-forward ranges favour rebounding and blocks more, and passing less, than the
        ' guard's ranges.
        tmpLong = RandomRange(1, 1000)
        If tmpLong <= 159 Then
            gather(1) = RandomRange(39, 64)
        ElseIf tmpLong <= 841 Then
            gather(1) = RandomRange(65, 165)
        Else
            gather(1) = RandomRange(166, 286)
        End If

        tmpLong = RandomRange(1, 1000)
        If tmpLong <= 159 Then
            gather(2) = RandomRange(319, 405)
        ElseIf tmpLong <= 841 Then
            gather(2) = RandomRange(406, 540)
        Else
            gather(2) = RandomRange(541, 631)
        End If

        tmpLong = RandomRange(1, 1000)
        If tmpLong <= 159 Then
            gather(3) = RandomRange(0, 23)
        ElseIf tmpLong <= 841 Then
            gather(3) = RandomRange(24, 97)
        Else
            gather(3) = RandomRange(98, 218)
        End If

        tmpLong = RandomRange(1, 1000)
        If tmpLong <= 159 Then
            gather(4) = RandomRange(40, 78)
        ElseIf tmpLong <= 841 Then
            gather(4) = RandomRange(79, 161)
        Else
            gather(4) = RandomRange(162, 220)
        End If

        tmpLong = RandomRange(1, 1000)
        If tmpLong <= 159 Then
            gather(5) = RandomRange(66, 138)
        ElseIf tmpLong <= 841 Then
            gather(5) = RandomRange(139, 253)
        Else
            gather(5) = RandomRange(254, 375)
        End If

        For x = 1 To 5
            gather(6) = gather(6) + gather(x)
        Next 'x

        For x = 1 To 5
            ' The total is at least 319 from the DReb weight, so the division always has a
            ' divisor, and the shares are truncated as before.
            gather(x) = Int(gather(x) / gather(6) * 100)
        Next 'x

        With oRookie
            .SetOReb(Int(gather(1) / 100 * dPointsAvail / 4.5 * 70 + 30), 2)
            .SetDReb(Int(gather(2) / 100 * dPointsAvail / 11 * 70 + 30), 2)
            .SetBlock(Int(gather(3) / 100 * dPointsAvail / 3.5 * 70 + 30), 2)
            .SetSteal(Int(gather(4) / 100 * dPointsAvail / 2.5 * 70 + 30), 2)
            .SetPassing(Int(gather(5) / 100 * dPointsAvail / 11 * 70 + 30), 2)

            ' The caps here are 70, 85, 60, 85 and 85, so small forwards may rebound and block
            ' higher than guards but steal lower.
            If .GetOReb(2) > 70 Then .SetOReb(70, 2)
            If .GetDReb(2) > 85 Then .SetDReb(85, 2)
            If .GetBlock(2) > 60 Then .SetBlock(60, 2)
            If .GetSteal(2) > 85 Then .SetSteal(85, 2)
            If .GetPassing(2) > 85 Then .SetPassing(85, 2)
        End With


    End Sub

End Class
