' Regenerates the scouting reports each human general manager holds on players. True ratings are
' blurred through random evaluator errors, and the resulting grades and estimates are written into
' that manager's own Scouted table. For every team with a human GM it first builds error bands for
' five evaluators: four coach slots and one GM slot. For each Scouted row it then draws a random
' percentage per category and evaluator, scales the true ratings by them, and blends the five
' views with fixed weights. A final pass narrows the bands by evaluator skill, stores current,
' potential, inside and outside values too, then advances the date and navigates the UI.
Imports ElectricUI.Au.DataAccess

Partial Module modProcesses
#Region "Globals"
    Public Sub WorkoutPlayers(ByVal bFinal As Boolean)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        ' Drawn percentages indexed (category, evaluator): category 1 is offense, 2 defense and 3
        ' potential. Evaluators 1 to 4 are coach slots and 5 is the GM. Index 0 of each dimension
        ' is never used.
        Dim lTemp(3, 5) As Integer
        ' Lower and upper percentage bounds for each lTemp cell. They are declared once for the
        ' whole call, so a slot that no branch sets for a team keeps the bounds left by an earlier
        ' team, or 0 on the first team.
        Dim lLower(3, 5) As Integer
        Dim lUpper(3, 5) As Integer
        ' Perceived value of the rating being graded, one per evaluator, with slots 1 to 5
        ' matching the evaluator index in lTemp.
        Dim lAttr(5) As Integer
        Dim lCurrent As Integer
        Dim lPCT As Integer
        ' Running Double total of weighted skill contributions, later scaled by 82 into the
        ' Current estimate and then, after a reset, into the Potential estimate.
        Dim lTempCur As Double
        ' Fixed shift added to every blended skill for the player: -4 when BoomYear is 1 or 2, +4
        ' when BustYear is 1 or 2, otherwise 0.
        Dim lBoomBust As Integer
        ' Keeps the passing contribution so the handling step can subtract a share of it.
        Dim lTempPercent As Double
        ' Replaced with a new list for every Scouted row, so parameters never carry over between
        ' players.
        Dim iParamsList1 As New List(Of insertParameterSQLite)
        Dim sqlStatement As String
        Dim listOfPlayers As New List(Of Dictionary(Of String, Object))
        Dim fileP As Dictionary(Of String, Object)
        Dim PlayerID As Integer

        ' Only teams whose GM is human get reports, and each such GM has a separate database
        ' reached through g_ownerDB by the GM's NonPlayerID.
        For j = 1 To League.NumTeams
            'List all players with flag
            If TeamList.Item(j).GMID > 0 Then
                If NonPlayerList.Item(TeamList.Item(j).GMID).IsHuman Then
                    ' Evaluator slots 1 to 4 take the coaches of the team whose index is stored in
                    ' team j's TeamID, not of team j itself.
                    For i = 1 To 4
                        If TeamList.Item(j).TeamID > 0 Then
                            ' A coach's bands narrow as his eval rises. When bFinal is False this
                            ' test fails and the slot gets the default 80 to 120 band. VB's And
                            ' evaluates both sides, so GetCoachID is still called in a non-final
                            ' pass.
                            If TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i) > 0 And bFinal Then
                                'Offense Eval
                                If NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalOff(1) < 40 Then
                                    ' Band table shared by offense, defense and potential: below
                                    ' 40 gives 75-125, below 55 gives 80-120, below 75 gives
                                    ' 85-115, below 90 gives 90-110 and up to 100 gives 95-105.
                                    ' For example, an offense eval of 62 sets 85 and 115, so that
                                    ' coach sees 85% to 115% of each true offensive rating.
                                    lLower(1, i) = 75
                                    lUpper(1, i) = 125
                                ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalOff(1) < 55 Then
                                    lLower(1, i) = 80
                                    lUpper(1, i) = 120
                                ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalOff(1) < 75 Then
                                    lLower(1, i) = 85
                                    lUpper(1, i) = 115
                                ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalOff(1) < 90 Then
                                    lLower(1, i) = 90
                                    lUpper(1, i) = 110
                                ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalOff(1) <= 100 Then
                                    lLower(1, i) = 95
                                    lUpper(1, i) = 105
                                End If
                                'Defense Eval
                                If NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalDef(1) < 40 Then
                                    lLower(2, i) = 75
                                    lUpper(2, i) = 125
                                ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalDef(1) < 55 Then
                                    lLower(2, i) = 80
                                    lUpper(2, i) = 120
                                ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalDef(1) < 75 Then
                                    lLower(2, i) = 85
                                    lUpper(2, i) = 115
                                ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalDef(1) < 90 Then
                                    lLower(2, i) = 90
                                    lUpper(2, i) = 110
                                ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalDef(1) <= 100 Then
                                    lLower(2, i) = 95
                                    lUpper(2, i) = 105
                                End If
                                'Potential Eval
                                If NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalPot(1) < 40 Then
                                    lLower(3, i) = 75
                                    lUpper(3, i) = 125
                                ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalPot(1) < 55 Then
                                    lLower(3, i) = 80
                                    lUpper(3, i) = 120
                                ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalPot(1) < 75 Then
                                    lLower(3, i) = 85
                                    lUpper(3, i) = 115
                                ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalPot(1) < 90 Then
                                    lLower(3, i) = 90
                                    lUpper(3, i) = 110
                                ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GetCoachID(i)).GetEvalPot(1) <= 100 Then
                                    lLower(3, i) = 95
                                    lUpper(3, i) = 105
                                End If
                            Else
                                ' A vacant coach slot, or any non-final pass, falls back to the
                                ' middle 80 to 120 band.
                                lLower(1, i) = 80
                                lUpper(1, i) = 120
                                lLower(2, i) = 80
                                lUpper(2, i) = 120
                                lLower(3, i) = 80
                                lUpper(3, i) = 120
                            End If
                        Else
                            ' Without a TeamID every coach slot uses the default band.
                            lLower(1, i) = 80
                            lUpper(1, i) = 120
                            lLower(2, i) = 80
                            lUpper(2, i) = 120
                            lLower(3, i) = 80
                            lUpper(3, i) = 120
                        End If
                    Next i
                    If TeamList.Item(j).TeamID > 0 Then
                        ' Slot 5 is the GM of the TeamID team. It uses the same band steps as the
                        ' coaches, except the widest band applies below 45 rather than below 40.
                        If TeamList.Item(TeamList.Item(j).TeamID).GMID > 0 And bFinal Then
                            'Offense Eval
                            If NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalOff(1) < 45 Then
                                lLower(1, 5) = 75
                                lUpper(1, 5) = 125
                            ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalOff(1) < 55 Then
                                lLower(1, 5) = 80
                                lUpper(1, 5) = 120
                            ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalOff(1) < 75 Then
                                lLower(1, 5) = 85
                                lUpper(1, 5) = 115
                            ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalOff(1) < 90 Then
                                lLower(1, 5) = 90
                                lUpper(1, 5) = 110
                            ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalOff(1) <= 100 Then
                                lLower(1, 5) = 95
                                lUpper(1, 5) = 105
                            End If
                            'Defense Eval
                            If NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalDef(1) < 45 Then
                                lLower(2, 5) = 75
                                lUpper(2, 5) = 125
                            ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalDef(1) < 55 Then
                                lLower(2, 5) = 80
                                lUpper(2, 5) = 120
                            ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalDef(1) < 75 Then
                                lLower(2, 5) = 85
                                lUpper(2, 5) = 115
                            ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalDef(1) < 90 Then
                                lLower(2, 5) = 90
                                lUpper(2, 5) = 110
                            ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalDef(1) <= 100 Then
                                lLower(2, 5) = 95
                                lUpper(2, 5) = 105
                            End If
                            'Potential Eval
                            If NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalPot(1) < 45 Then
                                lLower(3, 5) = 75
                                lUpper(3, 5) = 125
                            ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalPot(1) < 55 Then
                                lLower(3, 5) = 80
                                lUpper(3, 5) = 120
                            ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalPot(1) < 75 Then
                                lLower(3, 5) = 85
                                lUpper(3, 5) = 115
                            ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalPot(1) < 90 Then
                                lLower(3, 5) = 90
                                lUpper(3, 5) = 110
                            ElseIf NonPlayerList.Item(TeamList.Item(TeamList.Item(j).TeamID).GMID).GetEvalPot(1) <= 100 Then
                                lLower(3, 5) = 95
                                lUpper(3, 5) = 105
                            End If
                        Else
                            ' No GM on that team, or a non-final pass: slot 5 gets the default 80
                            ' to 120 band, so every band in a non-final pass is 80 to 120.
                            lLower(1, 5) = 80
                            lUpper(1, 5) = 120
                            lLower(2, 5) = 80
                            lUpper(2, 5) = 120
                            lLower(3, 5) = 80
                            lUpper(3, 5) = 120
                        End If
                    Else
                        lLower(1, 5) = 80
                        lUpper(1, 5) = 120
                        lLower(2, 5) = 80
                        lUpper(2, 5) = 120
                        lLower(3, 5) = 80
                        lUpper(3, 5) = 120
                    End If
                    'Grab all players with flag
                    If bFinal Then
                        ' Final pass: only rows flagged Scouted in this GM's own database are
                        ' regraded.
                        listOfPlayers = g_ownerDB(NonPlayerList.Item(TeamList.Item(j).GMID).NonPlayerID).loadDataListSQL("SELECT * FROM Scouted WHERE Scouted = True")
                    Else
                        ' Non-final pass: every row in this GM's Scouted table gets fresh skill
                        ' grades.
                        listOfPlayers = g_ownerDB(NonPlayerList.Item(TeamList.Item(j).GMID).NonPlayerID).loadDataListSQL("SELECT * FROM Scouted")
                    End If

                    For Each fileP In listOfPlayers
                        ' A fresh parameter list for each row, because each row adds its own
                        ' complete set of named parameters.
                        iParamsList1 = New List(Of insertParameterSQLite)

                        ' The row's PlayerID indexes the shared PlayerList, whose true ratings
                        ' feed every GM's report.
                        PlayerID = fileP("PlayerID")
                        With PlayerList.Item(PlayerID)
                            '1 = Offense, 2 = Defence, 3 = Potential
                            For i = 1 To 5
                                ' Cleared for each player, though every loop below overwrites all
                                ' five slots before use.
                                lAttr(i) = 0
                            Next i
                            For i = 1 To 3
                                For k = 1 To 5
                                    ' Percentages are drawn anew for each player, so one evaluator
                                    ' misjudges different players by different amounts within its
                                    ' band.
                                    lTemp(i, k) = RandomRange(lLower(i, k), lUpper(i, k))
                                Next k
                            Next i
                            'Scoring Ability
                            lTempCur = 0
                            ' Boom is tested first, so a player with both a boom and a bust year
                            ' of 1 or 2 gets -4.
                            If .BoomYear = 1 Or .BoomYear = 2 Then lBoomBust = -4 Else If .BustYear = 1 Or .BustYear = 2 Then lBoomBust = 4 Else lBoomBust = 0
                            For i = 1 To 5
                                ' Each evaluator sees the true current scoring scaled by its
                                ' offense percentage and floored; for example, 60 at 110 gives 66.
                                lAttr(i) = Int(.GetScoring(1) * (lTemp(1, i) / 100))
                            Next i
                            ' Weighted blend of the five views. The weights sum to 1.0, with slot
                            ' 1 at 0.35 and the GM at 0.3. For example, views 66, 60, 60, 60 and
                            ' 54 give Int(23.1 + 9 + 6 + 6 + 16.2) = 60, which grades A with no
                            ' boom or bust shift.
                            lCurrent = Int(lAttr(1) * 0.35 + lAttr(2) * 0.15 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.3) + lBoomBust
                            ' Scoring uses lower cut-offs (60, 50, 35, 30) than the other skills.
                            If lCurrent >= 60 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Scoring", .value = "A"})
                            ElseIf lCurrent >= 50 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Scoring", .value = "B"})
                            ElseIf lCurrent >= 35 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Scoring", .value = "C"})
                            ElseIf lCurrent >= 30 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Scoring", .value = "D"})
                            Else
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Scoring", .value = "F"})
                            End If
                            ' Each skill's contribution maps a blend of 30 to 0 and 100 to the
                            ' skill's weight, here 30 for scoring. Blends below 30 contribute a
                            ' negative amount.
                            lTempCur = (lCurrent - 30) / 70 * 30
                            'Passing Ability
                            For i = 1 To 5
                                lAttr(i) = Int(.GetPassing(1) * (lTemp(1, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.35 + lAttr(2) * 0.15 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.3) + lBoomBust
                            ' Passing, handling, rebounding, blocking, stealing and defender all
                            ' grade A at 70, B at 60, C at 40 and D at 35, else F.
                            If lCurrent >= 70 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Passing", .value = "A"})
                            ElseIf lCurrent >= 60 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Passing", .value = "B"})
                            ElseIf lCurrent >= 40 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Passing", .value = "C"})
                            ElseIf lCurrent >= 35 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Passing", .value = "D"})
                            Else
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Passing", .value = "F"})
                            End If
                            lTempCur = lTempCur + (lCurrent - 30) / 70 * 11
                            ' The passing share is kept apart so the handling step can remove a
                            ' fraction of it.
                            lTempPercent = (lCurrent - 30) / 70 * 11
                            'Handling Ability
                            For i = 1 To 5
                                lAttr(i) = Int(.GetHandling(1) * (lTemp(1, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.35 + lAttr(2) * 0.15 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.3) + lBoomBust
                            If lCurrent >= 70 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Handling", .value = "A"})
                            ElseIf lCurrent >= 60 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Handling", .value = "B"})
                            ElseIf lCurrent >= 40 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Handling", .value = "C"})
                            ElseIf lCurrent >= 35 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Handling", .value = "D"})
                            Else
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Handling", .value = "F"})
                            End If
                            ' Handling adds nothing to the total. It removes the passing share
                            ' divided by (true handling - 29) / 70 * 4.5, so higher true handling
                            ' removes less. For example, share 11 with handling 100 subtracts 11 /
                            ' 4.564, about 2.41. The divisor uses the true rating, not the
                            ' evaluators' blend.
                            lTempCur = lTempCur - (lTempPercent / ((.GetHandling(1) - 29) / 70 * 4.5))
                            'Rebounding Ability
                            For i = 1 To 5
                                ' Each evaluator mixes offensive and defensive rebounding 35/65,
                                ' both scaled by its defense percentage. Each part is floored
                                ' before the mix and again after it.
                                lAttr(i) = Int(Int(.GetOReb(1) * (lTemp(2, i) / 100)) * 0.35 + Int(.GetDReb(1) * (lTemp(2, i) / 100)) * 0.65)
                            Next i
                            ' Same five-way blend and boom/bust shift as the other skills.
                            lCurrent = Int(lAttr(1) * 0.35 + lAttr(2) * 0.15 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.3) + lBoomBust
                            If lCurrent >= 70 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Rebounding", .value = "A"})
                            ElseIf lCurrent >= 60 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Rebounding", .value = "B"})
                            ElseIf lCurrent >= 40 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Rebounding", .value = "C"})
                            ElseIf lCurrent >= 35 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Rebounding", .value = "D"})
                            Else
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Rebounding", .value = "F"})
                            End If
                            ' Rebounding contributes twice, at 11 and at 4.5, for a total weight
                            ' of 15.5.
                            lTempCur = lTempCur + (lCurrent - 30) / 70 * 11
                            lTempCur = lTempCur + (lCurrent - 30) / 70 * 4.5
                            'Blocking Ability
                            For i = 1 To 5
                                lAttr(i) = Int(.GetBlock(1) * (lTemp(2, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.35 + lAttr(2) * 0.15 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.3) + lBoomBust
                            If lCurrent >= 70 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Blocking", .value = "A"})
                            ElseIf lCurrent >= 60 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Blocking", .value = "B"})
                            ElseIf lCurrent >= 40 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Blocking", .value = "C"})
                            ElseIf lCurrent >= 35 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Blocking", .value = "D"})
                            Else
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Blocking", .value = "F"})
                            End If
                            lTempCur = lTempCur + (lCurrent - 30) / 70 * 3.5
                            'Stealing Ability
                            For i = 1 To 5
                                lAttr(i) = Int(.GetSteal(1) * (lTemp(2, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.35 + lAttr(2) * 0.15 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.3) + lBoomBust
                            If lCurrent >= 70 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Stealing", .value = "A"})
                            ElseIf lCurrent >= 60 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Stealing", .value = "B"})
                            ElseIf lCurrent >= 40 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Stealing", .value = "C"})
                            ElseIf lCurrent >= 35 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Stealing", .value = "D"})
                            Else
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Stealing", .value = "F"})
                            End If
                            ' Weights so far are scoring 30, passing 11, rebounding 15.5, blocking
                            ' 3.5 and stealing 2.5. A player at 100 in every skill, seen exactly,
                            ' therefore totals about 60.09 after the handling subtraction.
                            lTempCur = lTempCur + (lCurrent - 30) / 70 * 2.5
                            'DefenderAbilities
                            For i = 1 To 5
                                lAttr(i) = Int(.GetDefender(1) * (lTemp(2, i) / 100))
                            Next i
                            ' The defender blend adds no weight to the total; besides its grade it
                            ' only decides the 150 bonus below.
                            lCurrent = Int(lAttr(1) * 0.35 + lAttr(2) * 0.15 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.3) + lBoomBust
                            If lCurrent >= 70 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Defender", .value = "A"})
                            ElseIf lCurrent >= 60 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Defender", .value = "B"})
                            ElseIf lCurrent >= 40 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Defender", .value = "C"})
                            ElseIf lCurrent >= 35 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Defender", .value = "D"})
                            Else
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Defender", .value = "F"})
                            End If
                            ' Scaling to the Current figure: the example total of 60.09 becomes
                            ' Int(4927.4) = 4927, and a defender blend of at least 85 lifts it to
                            ' 5077.
                            lTempCur = Int(lTempCur * 82)
                            If lCurrent >= 85 Then
                                lTempCur = Int(lTempCur + 150)
                            End If
                            ' Current is added to the list in every pass but is only written by
                            ' the final UPDATE.
                            iParamsList1.Add(New insertParameterSQLite With {.name = "@Current", .value = Int(lTempCur)})
                            ' Reset before the potential pass, which repeats the weighted sum
                            ' without producing letter grades.
                            lTempCur = 0
                            'Scoring Ability
                            For i = 1 To 5
                                ' The potential pass reads slot 2 ratings, scaled by the potential
                                ' percentages in lTemp row 3, and still applies the boom/bust
                                ' shift.
                                lAttr(i) = Int(.GetScoring(2) * (lTemp(3, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.35 + lAttr(2) * 0.15 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.3) + lBoomBust
                            lTempCur = (lCurrent - 30) / 70 * 30
                            'Passing Ability
                            For i = 1 To 5
                                lAttr(i) = Int(.GetPassing(2) * (lTemp(3, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.35 + lAttr(2) * 0.15 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.3) + lBoomBust
                            lTempCur = lTempCur + (lCurrent - 30) / 70 * 11
                            ' There is no evaluator blend for handling in this pass. The
                            ' subtraction that follows divides by the true slot 2 handling
                            ' directly.
                            lTempPercent = (lCurrent - 30) / 70 * 11
                            'Handling Ability
                            lTempCur = lTempCur - (lTempPercent / ((.GetHandling(2) - 29) / 70 * 4.5))
                            'Rebounding Ability
                            For i = 1 To 5
                                ' Slot 2 offensive and defensive rebounding are mixed the same
                                ' 35/65 way, scaled by the potential percentages.
                                lAttr(i) = Int(Int(.GetOReb(2) * (lTemp(3, i) / 100)) * 0.35 + Int(.GetDReb(2) * (lTemp(3, i) / 100)) * 0.65)
                            Next i
                            lCurrent = Int(lAttr(1) * 0.35 + lAttr(2) * 0.15 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.3) + lBoomBust
                            lTempCur = lTempCur + (lCurrent - 30) / 70 * 11
                            lTempCur = lTempCur + (lCurrent - 30) / 70 * 4.5
                            'Blocking Ability
                            For i = 1 To 5
                                lAttr(i) = Int(.GetBlock(2) * (lTemp(3, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.35 + lAttr(2) * 0.15 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.3) + lBoomBust
                            lTempCur = lTempCur + (lCurrent - 30) / 70 * 3.5
                            'Stealing Ability
                            For i = 1 To 5
                                lAttr(i) = Int(.GetSteal(2) * (lTemp(3, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.35 + lAttr(2) * 0.15 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.3) + lBoomBust
                            lTempCur = lTempCur + (lCurrent - 30) / 70 * 2.5
                            'DefenderAbilities
                            For i = 1 To 5
                                lAttr(i) = Int(.GetDefender(2) * (lTemp(3, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.35 + lAttr(2) * 0.15 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.3) + lBoomBust
                            ' Same 82 scaling and defender bonus as for Current.
                            lTempCur = Int(lTempCur * 82)
                            If lCurrent >= 85 Then
                                lTempCur = Int(lTempCur + 150)
                            End If
                            'Adjust for Boom Bust - 45%
                            If .BoomYear >= 1 Then
                                ' This boom test accepts any BoomYear of 1 or more, wider than the
                                ' 1-or-2 test used for lBoomBust. A roll at or below 45 pulls the
                                ' potential estimate down by a further 200 to 300.
                                lPCT = RandomRange(1, 100)
                                If lPCT <= 45 Then
                                    lPCT = RandomRange(200, 300)
                                    lTempCur = lTempCur - lPCT
                                End If
                            ' A bust year moves the estimate the other way, up by 200 to 300 on
                            ' the same 45 roll. Boom takes precedence when both are set.
                            ElseIf .BustYear >= 1 Then
                                lPCT = RandomRange(1, 100)
                                If lPCT <= 45 Then
                                    lPCT = RandomRange(200, 300)
                                    lTempCur = lTempCur + lPCT
                                End If
                            End If
                            ' Like Current, Potential is only written by the final UPDATE.
                            iParamsList1.Add(New insertParameterSQLite With {.name = "@Potential", .value = Int(lTempCur)})
                            'FieldGoal Ability
                            'Close Range
                            For i = 1 To 5
                                ' Field-goal values use only the offense percentages, a heavier
                                ' 0.5 / 0.2 / 0.1 / 0.1 / 0.1 weighting, and no boom/bust shift.
                                lAttr(i) = Int(.GetFG_RA(1) * (lTemp(1, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.5 + lAttr(2) * 0.2 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.1)
                            ' The blend is stored in slot 3 of the player's shared record, so each
                            ' human GM processed later overwrites the value an earlier GM's pass
                            ' left there.
                            .SetFG_RA(lCurrent, 3)
                            'InteriorPenalty
                            For i = 1 To 5
                                lAttr(i) = Int(.GetFG_ITP(1) * (lTemp(1, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.5 + lAttr(2) * 0.2 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.1)
                            .SetFG_ITP(lCurrent, 3)
                            'Midrange
                            For i = 1 To 5
                                lAttr(i) = Int(.GetFG_MID(1) * (lTemp(1, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.5 + lAttr(2) * 0.2 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.1)
                            .SetFG_MID(lCurrent, 3)
                            'Corner
                            For i = 1 To 5
                                lAttr(i) = Int(.GetFG_COR(1) * (lTemp(1, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.5 + lAttr(2) * 0.2 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.1)
                            .SetFG_COR(lCurrent, 3)
                            'Arc Three
                            For i = 1 To 5
                                lAttr(i) = Int(.GetFG_ATB(1) * (lTemp(1, i) / 100))
                            Next i
                            lCurrent = Int(lAttr(1) * 0.5 + lAttr(2) * 0.2 + lAttr(3) * 0.1 + lAttr(4) * 0.1 + lAttr(5) * 0.1)
                            ' All five field-goal values are set in slot 3 before the inside and
                            ' outside ratings are requested.
                            .SetFG_ATB(lCurrent, 3)
                            'Inside Rating
                            lCurrent = DisplayFGRating(.PlayerID, "I")
                            ' In rating mode 2 the display value is divided by 10 and floored
                            ' before grading; for example, 73 becomes 7 and grades B.
                            If League.RatingMode = 2 Then
                                lCurrent = Int(lCurrent / 10)
                            End If
                            ' Inside and outside share the cut-offs 9, 7, 4 and 2 for A through D,
                            ' else F.
                            If lCurrent >= 9 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Inside", .value = "A"})
                            ElseIf lCurrent >= 7 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Inside", .value = "B"})
                            ElseIf lCurrent >= 4 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Inside", .value = "C"})
                            ElseIf lCurrent >= 2 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Inside", .value = "D"})
                            Else
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Inside", .value = "F"})
                            End If
                            'Outside Rating
                            lCurrent = DisplayFGRating(.PlayerID, "O")
                            If League.RatingMode = 2 Then
                                lCurrent = Int(lCurrent / 10)
                            End If
                            If lCurrent >= 9 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Outside", .value = "A"})
                            ElseIf lCurrent >= 7 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Outside", .value = "B"})
                            ElseIf lCurrent >= 4 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Outside", .value = "C"})
                            ElseIf lCurrent >= 2 Then
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Outside", .value = "D"})
                            Else
                                iParamsList1.Add(New insertParameterSQLite With {.name = "@Outside", .value = "F"})
                            End If
                        End With 'PlayerList
                        ' PlayerID is added last and is the key of the UPDATE.
                        iParamsList1.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerID})
                        ' The list always carries Current, Potential, Inside and Outside; the
                        ' non-final statement simply does not reference them.
                        If bFinal Then
                            sqlStatement = "UPDATE Scouted SET Scoring = @Scoring, Passing = @Passing, Handling = @Handling, Rebounding = @Rebounding, Blocking = @Blocking, Stealing = @Stealing, Defender = @Defender, Current = @Current, Potential = @Potential, Inside = @Inside, Outside = @Outside WHERE PlayerID = @PlayerID"
                        Else
                            sqlStatement = "UPDATE Scouted SET Scoring = @Scoring, Passing = @Passing, Handling = @Handling, Rebounding = @Rebounding, Blocking = @Blocking, Stealing = @Stealing, Defender = @Defender  WHERE PlayerID = @PlayerID"
                        End If
                        ' Writes into the database of the same GM whose Scouted rows were loaded,
                        ' reached through the same NonPlayerID.
                        g_ownerDB(NonPlayerList.Item(TeamList.Item(j).GMID).NonPlayerID).preparedInsert(sqlStatement, iParamsList1, Nothing)
                    Next
                End If 'Human
            End If 'GM
        Next j
        ' These steps run only in the final pass, after every human GM's reports are written.
        If bFinal Then
            Call ExamineStaffBudget()
            Call AdvanceDate(1)
            EmptyBackStack = True
            ' A loaded user with a team goes to the dashboard and one without a team to the office
            ' page. With no user loaded (0 or less), the commissioner office page is shown.
            If UserLoaded > 0 Then
                If NonPlayerList.Item(UserLoaded).TeamID > 0 Then
                    Call g_webUI.GoToPage("dashboard.html", True)
                Else
                    Call g_webUI.GoToPage("office.html", True)
                End If
            Else
                Call g_webUI.GoToPage("commishoffice.html", True)
            End If
        End If
    End Sub

#End Region

End Module
