' Generates a veteran center's secondary ratings from the credit budget held in lCreditsAvail. It
' first scans the Players table for a center template and passes the chosen id to
' SetSelectPlayStyle. It then rolls handling, foul drawing and discipline. The shooting, location
' and preference getters read later run only after that call, so they see whatever it applied. A
' points budget built from credits, scoring cost and expected misses is split over rebounding,
' blocks, steals and passing through the class-level fields dADJATT, dDrivePct, dTOPG, dFTMiss,
' dFGMiss and dPointsAvail.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite

Partial Public Class CRookieGen
	
	'*****************************************************************************************
	'SELECT PLAY STYLE COMPONENT GENERATION SUB-ROUTINES
	'
	''' <summary>
	''' Picks a veteran center template that fits the credit budget, then rolls handling, foul
	''' drawing and discipline and spreads the remaining points over rebounding, blocks, steals and
	''' passing.
	''' </summary>
	Public Sub CSelectGenerator(ByVal oPlayer As clsPlayer)

        Dim vRndNum As Integer
        Dim dTempArray(6) As Integer
        Dim i As Integer
        Dim oPlayerStats As List(Of Dictionary(Of String, Object))
        oPlayerStats = New List(Of Dictionary(Of String, Object))
        iSourceChosen = 0
        ' Rows come most expensive first, so the first qualifying row is the costliest template
        ' eligible under the budget.
        oPlayerStats = g_playercreationDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc")

        bSourceOK = False
        For Each rowPlayer In oPlayerStats
            If lCreditsAvail >= rowPlayer("Credits") Then
                If rowPlayer("Position") = 5 And (rowPlayer("Age") >= 24 Or rowPlayer("ProExperience") >= 4) Then
                    ' The first qualifying row is always taken. Each later qualifying row replaces
                    ' it with a 25% chance, which biases the pick toward cheaper templates.
                    If iSourceChosen = 0 Then
                        iSourceChosen = rowPlayer("PlayerID")
                        bSourceOK = True
                    ElseIf RandomRange(1, 100) <= 25 Then
                        iSourceChosen = rowPlayer("PlayerID")
                        bSourceOK = True
                    End If
                End If
            ElseIf lCreditsAvail <= 300 And rowPlayer("Credits") <= 300 Then
                If rowPlayer("Position") = 5 And (rowPlayer("Age") >= 24 Or rowPlayer("ProExperience") >= 4) Then
                    If iSourceChosen = 0 Then
                        iSourceChosen = rowPlayer("PlayerID")
                        bSourceOK = True
                    ElseIf RandomRange(1, 100) <= 10 Then
                        iSourceChosen = rowPlayer("PlayerID")
                        bSourceOK = True
                    End If
                End If
            End If
            ' Stops scanning once a source exists and this row costs less than the budget divided
            ' by 1.2. For example, with a budget of 600, a 450-credit row gives 540 < 600 and ends
            ' the loop.
            If bSourceOK = True And rowPlayer("Credits") * 1.2 < lCreditsAvail Then
                Exit For
            End If
        Next

        ' If no row qualified, iSourceChosen is still 0 when it is passed here.
        SetSelectPlayStyle(oPlayer, iSourceChosen)

        With oPlayer
            ' Cut points 159 and 841 on a 1–1000 roll give tiers of 15.9%, 68.2% and 15.9%. The
            ' same split is used for each component roll below.
            vRndNum = RandomRange(1, 1000)
            If vRndNum <= 159 Then      'MIN 36
                .SetHandling(RandomRange(36, 39), 2)
            ElseIf vRndNum <= 841 Then     'MID 39/40-47
                .SetHandling(RandomRange(39, 48), 2)
            Else                        'MAX 48
                .SetHandling(RandomRange(48, 58), 2)
            End If

            'SET DRAW FOULS
            If .GetScoring(2) >= 80 Then
                .SetDrawFoul(RandomRange(12, 19), 2)
            ElseIf .GetScoring(2) >= 65 Then
                .SetDrawFoul(RandomRange(8, 22), 2)
            ElseIf .GetScoring(2) >= 40 Then
                .SetDrawFoul(RandomRange(6, 25), 2)
            Else
                .SetDrawFoul(RandomRange(8, 17), 2)
            End If

            'SET DISCIPLINE
            vRndNum = RandomRange(1, 100)
            If vRndNum <= 2 Then        'A+/A
                .SetDiscipline(RandomRange(80, 100), 2)
            ElseIf vRndNum <= 5 Then       'A-/B+
                .SetDiscipline(RandomRange(70, 79), 2)
            ElseIf vRndNum <= 13 Then      'B/B-
                .SetDiscipline(RandomRange(60, 69), 2)
            ElseIf vRndNum <= 60 Then      'C+
                .SetDiscipline(RandomRange(50, 59), 2)
            ElseIf vRndNum <= 88 Then      'C
                .SetDiscipline(RandomRange(40, 49), 2)
            Else                        'C-
                .SetDiscipline(RandomRange(30, 39), 2)
            End If

            ' Expected shot attempts grow with scoring. For example, a scoring rating of 80 gives
            ' (80-20)/4 = 15.
            dADJATT = (.GetScoring(2) - 20) / 4      '20-120=24.9x24.9

            ' The drive share of all shot preferences, as a whole percent. For example, drive 20
            ' out of a total of 80 gives 25.
            If .GetPrefDriveShot(1) > 0 And (.GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1)) > 0 Then
                dDrivePct = CDbl(.GetPrefDriveShot(1)) / CDbl(.GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1))
                dDrivePct = Int(dDrivePct * 100)
            Else : dDrivePct = 0
            End If

            ' The drive percent is added to the paint weight, using the average of the rim and
            ' in-the-paint FG ratings. The same amount is taken from the above-the-break weight.
            dADJFG = (.GetFG_RA(2) + .GetFG_ITP(2)) / 200 * (.GetLocPaint(1) + dDrivePct) + .GetFG_MID(2) / 100 * .GetLocMidrange(1) + .GetFG_COR(2) / 100 * .GetLocCorner(1) + .GetFG_ATB(2) / 100 * (.GetLocATB(1) - dDrivePct)     'Average of Paint and ITP

            ' For example, handling 64 gives 3 - 35/70*4.5 = 0.75 turnovers. Handling 99 gives
            ' -1.5, which the next check raises to 0.1.
            If .GetHandling(2) >= 30 Then
                dTOPG = 3 - CDbl(.GetHandling(2) - 29) / 70 * 4.5
            Else
                dTOPG = 3
            End If
            If dTOPG < 0 Then dTOPG = 0.1

            dFTMiss = (100 - .GetFT(2)) / 100 * ((.GetScoring(2) - 20) * 0.06 + .GetDrawFoul(2) * 0.22)      'Averages 9.40
            dFGMiss = (1 - dADJFG / 100) * dADJATT      'Average 11.25 if FG = 50%
            ' Credits per game, minus a cost for scoring, plus turnovers and missed shots. More
            ' misses therefore leave more points for the mild components.
            dPointsAvail = lCreditsAvail / 82 - (.GetScoring(2) - 30) / 70 * 30 + (dTOPG + dFTMiss + dFGMiss)      'Average 15.7 points consideration

            'Defensive Adjustment
            If .GetDefender(2) > 80 Then dPointsAvail = dPointsAvail - 1.83

            'SET MILD COMPONENTS
            For i = 1 To 6
                ' Slot 6 accumulates the total, so it must start at zero. Slot 0 is unused.
                dTempArray(i) = 0
            Next

            vRndNum = RandomRange(1, 1000)        'OREB
            If vRndNum <= 159 Then    'MAX 160
                dTempArray(1) = RandomRange(85, 160)
            ElseIf vRndNum <= 841 Then 'MID 267
                dTempArray(1) = RandomRange(161, 267)
            Else                    'MIN 326
                dTempArray(1) = RandomRange(268, 326)
            End If

            vRndNum = RandomRange(1, 1000)        'DREB
            If vRndNum <= 159 Then    'MAX 423
                dTempArray(2) = RandomRange(343, 423)
            ElseIf vRndNum <= 841 Then 'MID 536
                dTempArray(2) = RandomRange(424, 536)
            Else                    'MIN 606
                dTempArray(2) = RandomRange(537, 606)
            End If

            vRndNum = RandomRange(1, 1000)          'BLK
            If vRndNum <= 159 Then      'MAX 72
                dTempArray(3) = RandomRange(26, 72)
            ElseIf vRndNum <= 841 Then   'MID 182
                dTempArray(3) = RandomRange(73, 182)
            Else                        'MAX 325
                dTempArray(3) = RandomRange(183, 325)
            End If

            vRndNum = RandomRange(1, 1000)          'STL
            If vRndNum <= 159 Then      'MAX 37
                dTempArray(4) = RandomRange(19, 37)
            ElseIf vRndNum <= 841 Then   'MID 86
                dTempArray(4) = RandomRange(38, 86)
            Else                        'MAX 136
                dTempArray(4) = RandomRange(87, 136)
            End If

            vRndNum = RandomRange(1, 1000)          'AST
            If vRndNum <= 159 Then      'MAX 60
                dTempArray(5) = RandomRange(21, 60)
            ElseIf vRndNum <= 841 Then   'MID 163
                dTempArray(5) = RandomRange(61, 163)
            Else                        'MAX 233
                dTempArray(5) = RandomRange(164, 233)
            End If

            For i = 1 To 5
                dTempArray(6) = dTempArray(6) + dTempArray(i)
            Next

            ' Converts each raw roll to a truncated whole-number share, so the shares sum to 100
            ' or less. For example, raw rolls of 200, 500, 100, 60 and 100 (total 960) become 20,
            ' 52, 10, 6 and 10.
            For i = 1 To 5
                dTempArray(i) = Int(dTempArray(i) / dTempArray(6) * 100)
            Next

            ' Each rating is 30 plus 70 times the share's points divided by that stat's divisor.
            ' For example, a 20% share of 15 points gives 0.2*15/4.5*70 + 30, which truncates to
            ' 76. A zero or negative budget yields 30 or less.
            .SetOReb(Int(dTempArray(1) / 100 * dPointsAvail / 4.5 * 70 + 30), 2)
            .SetDReb(Int(dTempArray(2) / 100 * dPointsAvail / 11 * 70 + 30), 2)
            .SetBlock(Int(dTempArray(3) / 100 * dPointsAvail / 3.5 * 70 + 30), 2)
            .SetSteal(Int(dTempArray(4) / 100 * dPointsAvail / 2.5 * 70 + 30), 2)
            .SetPassing(Int(dTempArray(5) / 100 * dPointsAvail / 11 * 70 + 30), 2)

            ' Caps the results. Rebounding and blocks stop at 100, steals at 75 and passing at 55.
            If .GetOReb(2) > 100 Then .SetOReb(100, 2)
            If .GetDReb(2) > 100 Then .SetDReb(100, 2)
            If .GetBlock(2) > 100 Then .SetBlock(100, 2)
            If .GetSteal(2) > 75 Then .SetSteal(75, 2)
            If .GetPassing(2) > 55 Then .SetPassing(55, 2)
        End With

    End Sub
	
End Class
