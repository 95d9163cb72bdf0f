' Estimates a draft prospect's ratings as one team's staff would see them, then turns those
' estimates into a credit value. The head coach, the three other coach slots and the GM each get a
' random percentage factor for offense, defense and potential. Better evaluation scores narrow the
' range of that factor. The ratings in slots 1 and 2 are scaled by these factors and combined with
' fixed weights into slots 3 and 4. The two CalcSCOUTCredits results are then adjusted for TeamID
' 500 players and blended by the head coach's DevPlayer score. Slots 3 and 4 are rescaled to 1–10
' only after that. The method reads TeamList, NonPlayerList and League, and writes directly into
' PlayerList(PID), including clamping slots 1 and 2.
Imports ElectricUI

Partial Public Class collegedraft
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Returns the blended credit value for player PID as judged by team iTeam, and leaves the
    ''' team's estimated ratings in the player's slots 3 and 4. An iTeam of zero or less means no
    ''' staff, so every factor range is the default 92–108. iTeam is only read here.
    ''' </summary>
    Private Function GetCredits(PID As Integer, ByRef iTeam As Integer) As Integer
        Dim credits As Integer
        Dim orig_scout, orig_personal, counter1, counter2, i As Integer
        ' Row 1 is offense, row 2 defense and row 3 potential. Columns 1–4 are the coach slots and
        ' column 5 is the GM. Index 0 in both dimensions is never used.
        Dim skillfactors(3, 5) As Integer
        Dim skillfactors_min(3, 5) As Integer
        Dim skillfactors_max(3, 5) As Integer
        ' Holds the five per-evaluator scaled values of the one skill being estimated. Index 0 is
        ' unused.
        Dim temparray(5) As Integer

        If iTeam > 0 Then
            ' For each coach slot, every evaluation score selects a band for the factor range. The
            ' lower the score, the wider the range: below 40 gives 90–110, then 92–108, 94–106,
            ' 96–104, and 98–102 for 90 to 100.
            For counter2 = 1 To 4
                If TeamList(iTeam).GetCoachID(counter2) > 0 Then
                    'Offense
                    If NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalOff(1) < 40 Then
                        ' Example: an offense evaluation of 60 fails the <40 and <55 tests and
                        ' passes <75, so this coach's offense factor falls between 94 and 106.
                        ' That estimate then lands within about 6% of the real value.
                        skillfactors_min(1, counter2) = 90
                        skillfactors_max(1, counter2) = 110
                    ElseIf NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalOff(1) < 55 Then
                        skillfactors_min(1, counter2) = 92
                        skillfactors_max(1, counter2) = 108
                    ElseIf NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalOff(1) < 75 Then
                        skillfactors_min(1, counter2) = 94
                        skillfactors_max(1, counter2) = 106
                    ElseIf NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalOff(1) < 90 Then
                        skillfactors_min(1, counter2) = 96
                        skillfactors_max(1, counter2) = 104
                    ElseIf NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalOff(1) <= 100 Then
                        skillfactors_min(1, counter2) = 98
                        skillfactors_max(1, counter2) = 102
                    End If
                    'Defense
                    If NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalDef(1) < 40 Then
                        skillfactors_min(2, counter2) = 90
                        skillfactors_max(2, counter2) = 110
                    ElseIf NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalDef(1) < 55 Then
                        skillfactors_min(2, counter2) = 92
                        skillfactors_max(2, counter2) = 108
                    ElseIf NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalDef(1) < 75 Then
                        skillfactors_min(2, counter2) = 94
                        skillfactors_max(2, counter2) = 106
                    ElseIf NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalDef(1) < 90 Then
                        skillfactors_min(2, counter2) = 96
                        skillfactors_max(2, counter2) = 104
                    ElseIf NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalDef(1) <= 100 Then
                        skillfactors_min(2, counter2) = 98
                        skillfactors_max(2, counter2) = 102
                    End If
                    'Potential
                    If NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalPot(1) < 40 Then
                        skillfactors_min(3, counter2) = 90
                        skillfactors_max(3, counter2) = 110
                    ElseIf NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalPot(1) < 55 Then
                        skillfactors_min(3, counter2) = 92
                        skillfactors_max(3, counter2) = 108
                    ElseIf NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalPot(1) < 75 Then
                        skillfactors_min(3, counter2) = 94
                        skillfactors_max(3, counter2) = 106
                    ElseIf NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalPot(1) < 90 Then
                        skillfactors_min(3, counter2) = 96
                        skillfactors_max(3, counter2) = 104
                    ElseIf NonPlayerList(TeamList(iTeam).GetCoachID(counter2)).GetEvalPot(1) <= 100 Then
                        skillfactors_min(3, counter2) = 98
                        skillfactors_max(3, counter2) = 102
                    End If
                Else
                    ' An empty coach slot counts as an average evaluator, with the same 92–108
                    ' range as the 40–54 band. Its column still carries its weight in the blend
                    ' below.
                    skillfactors_min(1, counter2) = 92
                    skillfactors_max(1, counter2) = 108
                    skillfactors_min(2, counter2) = 92
                    skillfactors_max(2, counter2) = 108
                    skillfactors_min(3, counter2) = 92
                    skillfactors_max(3, counter2) = 108
                End If
            Next counter2
            'GM
            If TeamList(iTeam).GMID > 0 Then
                'Offense
                If NonPlayerList(TeamList(iTeam).GMID).GetEvalOff(1) < 45 Then
                    ' The GM's first band ends at 45 rather than 40. A GM scoring 42 therefore
                    ' gets 90–110, while a coach scoring 42 gets 92–108.
                    skillfactors_min(1, 5) = 90
                    skillfactors_max(1, 5) = 110
                ElseIf NonPlayerList(TeamList(iTeam).GMID).GetEvalOff(1) < 55 Then
                    skillfactors_min(1, 5) = 92
                    skillfactors_max(1, 5) = 108
                ElseIf NonPlayerList(TeamList(iTeam).GMID).GetEvalOff(1) < 75 Then
                    skillfactors_min(1, 5) = 94
                    skillfactors_max(1, 5) = 106
                ElseIf NonPlayerList(TeamList(iTeam).GMID).GetEvalOff(1) < 90 Then
                    skillfactors_min(1, 5) = 96
                    skillfactors_max(1, 5) = 104
                ElseIf NonPlayerList(TeamList(iTeam).GMID).GetEvalOff(1) <= 100 Then
                    skillfactors_min(1, 5) = 98
                    skillfactors_max(1, 5) = 102
                End If
                'Defense
                If NonPlayerList(TeamList(iTeam).GMID).GetEvalDef(1) < 45 Then
                    skillfactors_min(2, 5) = 90
                    skillfactors_max(2, 5) = 110
                ElseIf NonPlayerList(TeamList(iTeam).GMID).GetEvalDef(1) < 55 Then
                    skillfactors_min(2, 5) = 92
                    skillfactors_max(2, 5) = 108
                ElseIf NonPlayerList(TeamList(iTeam).GMID).GetEvalDef(1) < 75 Then
                    skillfactors_min(2, 5) = 94
                    skillfactors_max(2, 5) = 106
                ElseIf NonPlayerList(TeamList(iTeam).GMID).GetEvalDef(1) < 90 Then
                    skillfactors_min(2, 5) = 96
                    skillfactors_max(2, 5) = 104
                ElseIf NonPlayerList(TeamList(iTeam).GMID).GetEvalDef(1) <= 100 Then
                    skillfactors_min(2, 5) = 98
                    skillfactors_max(2, 5) = 102
                End If
                'Potential
                If NonPlayerList(TeamList(iTeam).GMID).GetEvalPot(1) < 45 Then
                    skillfactors_min(3, 5) = 90
                    skillfactors_max(3, 5) = 110
                ElseIf NonPlayerList(TeamList(iTeam).GMID).GetEvalPot(1) < 55 Then
                    skillfactors_min(3, 5) = 92
                    skillfactors_max(3, 5) = 108
                ElseIf NonPlayerList(TeamList(iTeam).GMID).GetEvalPot(1) < 75 Then
                    skillfactors_min(3, 5) = 94
                    skillfactors_max(3, 5) = 106
                ElseIf NonPlayerList(TeamList(iTeam).GMID).GetEvalPot(1) < 90 Then
                    skillfactors_min(3, 5) = 96
                    skillfactors_max(3, 5) = 104
                ElseIf NonPlayerList(TeamList(iTeam).GMID).GetEvalPot(1) <= 100 Then
                    skillfactors_min(3, 5) = 98
                    skillfactors_max(3, 5) = 102
                End If
            Else
                skillfactors_min(1, 5) = 92
                skillfactors_max(1, 5) = 108
                skillfactors_min(2, 5) = 92
                skillfactors_max(2, 5) = 108
                skillfactors_min(3, 5) = 92
                skillfactors_max(3, 5) = 108
            End If
        Else
            ' Without a team, all five columns, GM included, use the default 92–108 range in every
            ' category.
            For counter2 = 1 To 5
                skillfactors_min(1, counter2) = 92
                skillfactors_max(1, counter2) = 108
                skillfactors_min(2, counter2) = 92
                skillfactors_max(2, counter2) = 108
                skillfactors_min(3, counter2) = 92
                skillfactors_max(3, counter2) = 108
            Next counter2
        End If
        ' Clamps slots 1 and 2 of all eight skills to 30–100. These writes change the stored
        ' player, not a copy, so the clamp persists after the method returns. It also bounds the
        ' input to the estimates below.
        With PlayerList(PID)
            For counter2 = 1 To 2
                If .GetScoring(counter2) > 100 Then
                    .SetScoring(100, counter2)
                ElseIf .GetScoring(counter2) < 30 Then
                    .SetScoring(30, counter2)
                End If
                If .GetPassing(counter2) > 100 Then
                    .SetPassing(100, counter2)
                ElseIf .GetPassing(counter2) < 30 Then
                    .SetPassing(30, counter2)
                End If
                If .GetHandling(counter2) > 100 Then
                    .SetHandling(100, counter2)
                ElseIf .GetHandling(counter2) < 30 Then
                    .SetHandling(30, counter2)
                End If
                If .GetOReb(counter2) > 100 Then
                    .SetOReb(100, counter2)
                ElseIf .GetOReb(counter2) < 30 Then
                    .SetOReb(30, counter2)
                End If
                If .GetDReb(counter2) > 100 Then
                    .SetDReb(100, counter2)
                ElseIf .GetDReb(counter2) < 30 Then
                    .SetDReb(30, counter2)
                End If
                If .GetBlock(counter2) > 100 Then
                    .SetBlock(100, counter2)
                ElseIf .GetBlock(counter2) < 30 Then
                    .SetBlock(30, counter2)
                End If
                If .GetSteal(counter2) > 100 Then
                    .SetSteal(100, counter2)
                ElseIf .GetSteal(counter2) < 30 Then
                    .SetSteal(30, counter2)
                End If
                If .GetDefender(counter2) > 100 Then
                    .SetDefender(100, counter2)
                ElseIf .GetDefender(counter2) < 30 Then
                    .SetDefender(30, counter2)
                End If
            Next counter2
        End With
        'if player has to say more than 5 years in college then skip this
        If PlayerList(PID).GetExperience(1) >= 5 Then
            ' The estimate is exact here: slot 1 is copied into slot 3 and slot 2 into slot 4,
            ' with no random factor.
            For counter1 = 3 To 4
                With PlayerList(PID)
                    .SetScoring(.GetScoring(counter1 - 2), counter1)
                    .SetPassing(.GetPassing(counter1 - 2), counter1)
                    .SetHandling(.GetHandling(counter1 - 2), counter1)
                    .SetOReb(.GetOReb(counter1 - 2), counter1)
                    .SetDReb(.GetDReb(counter1 - 2), counter1)
                    .SetBlock(.GetBlock(counter1 - 2), counter1)
                    .SetSteal(.GetSteal(counter1 - 2), counter1)
                    .SetDefender(.GetDefender(counter1 - 2), counter1)
                End With
            Next counter1
        Else
            ' Every entry is overwritten before it is read, so this reset only guarantees a known
            ' starting state.
            For counter1 = 1 To 5
                temparray(counter1) = 0
            Next counter1
            ' One factor is drawn per category per evaluator, 15 draws in all. Every skill in a
            ' category reuses it, so a coach who overrates scoring by 5% overrates passing and
            ' handling by the same 5%.
            For counter1 = 1 To 3
                For counter2 = 1 To 5
                    skillfactors(counter1, counter2) = RandomRange(skillfactors_min(counter1, counter2), skillfactors_max(counter1, counter2))
                Next counter2
            Next counter1
            ' Example: scoring 80 with offense factors 90, 100, 110, 105 and 95 gives 72, 80, 88,
            ' 84 and 76. Int truncates each product before weighting.
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetScoring(1) * (skillfactors(1, counter2) / 100))
            Next counter2
            ' The weights sum to 1.0: 0.35 for the head coach, 0.3 for the GM, 0.15 for coach slot
            ' 2 and 0.1 each for slots 3 and 4. Continuing the example, 25.2 + 12 + 8.8 + 8.4 +
            ' 22.8 = 77.2, stored as 77. Because the factors can exceed 100, slot 3 can exceed
            ' 100.
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetScoring(i, 3)
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetPassing(1) * (skillfactors(1, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetPassing(i, 3)
            ' Rebounding, blocking, stealing and the defender rating all use the defense row. Only
            ' scoring, passing and handling use the offense row.
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetOReb(1) * (skillfactors(2, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetOReb(i, 3)
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetDReb(1) * (skillfactors(2, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetDReb(i, 3)
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetBlock(1) * (skillfactors(2, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetBlock(i, 3)
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetSteal(1) * (skillfactors(2, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetSteal(i, 3)
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetDefender(1) * (skillfactors(2, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetDefender(i, 3)
            ' Handling is estimated last but still uses the offense row, like scoring and passing.
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetHandling(1) * (skillfactors(1, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetHandling(i, 3)
            ' Every slot 4 estimate starts from slot 2 and uses only the potential row. It keeps
            ' the same weights, so the offense and defense evaluations have no effect on slot 4.
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetScoring(2) * (skillfactors(3, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetScoring(i, 4)
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetPassing(2) * (skillfactors(3, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetPassing(i, 4)
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetOReb(2) * (skillfactors(3, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetOReb(i, 4)
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetDReb(2) * (skillfactors(3, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetDReb(i, 4)
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetBlock(2) * (skillfactors(3, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetBlock(i, 4)
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetSteal(2) * (skillfactors(3, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetSteal(i, 4)
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetDefender(2) * (skillfactors(3, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetDefender(i, 4)
            For counter2 = 1 To 5
                temparray(counter2) = Int(PlayerList(PID).GetHandling(2) * (skillfactors(3, counter2) / 100))
            Next counter2
            i = Int(temparray(1) * 0.35 + temparray(2) * 0.15 + temparray(3) * 0.1 + temparray(4) * 0.1 + temparray(5) * 0.3)
            PlayerList(PID).SetHandling(i, 4)
        End If

        ' Called with 3 and then 4, the slot numbers just filled. It must therefore run after the
        ' estimates above and before the 1–10 rescale at the end, which rewrites those slots.
        orig_scout = CalcSCOUTCredits(PID, 3)
        orig_personal = CalcSCOUTCredits(PID, 4)
        ' Only one branch applies, checked in this order: BoomYear 1, BustYear 1, BoomYear 2,
        ' BustYear 2. A BoomYear of 1 or a BustYear of 1 lowers both values the same way. A
        ' BoomYear of 2 halves them and a BustYear of 2 doubles them.
        If PlayerList(PID).TeamID = 500 Then         'If player is a veteran playing in the draft for no apparent reason
            If PlayerList(PID).BoomYear = 1 Then
                ' A roll of 80 or less takes the smaller 100–200 cut, otherwise the cut is
                ' 200–300. Each value draws its own amount, so the scout and personal cuts usually
                ' differ. Nothing stops a result from going below zero.
                If RandomRange(1, 100) <= 80 Then
                    orig_scout = orig_scout - RandomRange(100, 200)
                    orig_personal = orig_personal - RandomRange(100, 200)
                Else
                    orig_scout = orig_scout - RandomRange(200, 300)
                    orig_personal = orig_personal - RandomRange(200, 300)
                End If
            ElseIf PlayerList(PID).BustYear = 1 Then
                If RandomRange(1, 100) <= 80 Then
                    orig_scout = orig_scout - RandomRange(100, 200)
                    orig_personal = orig_personal - RandomRange(100, 200)
                Else
                    orig_scout = orig_scout - RandomRange(200, 300)
                    orig_personal = orig_personal - RandomRange(200, 300)
                End If
            ElseIf PlayerList(PID).BoomYear = 2 Then
                ' Int truncates, so an odd value loses half a point: 501 becomes 250.
                orig_scout = Int(orig_scout * 0.5)
                orig_personal = Int(orig_personal * 0.5)
            ElseIf PlayerList(PID).BustYear = 2 Then
                ' Doubling is exact. Example: 300 becomes 600.
                orig_scout = orig_scout * 2
                orig_personal = orig_personal * 2
            End If
        End If

        ' The head coach's DevPlayer sets how much weight the personal value gets over the scout
        ' value. At 55 or less the split is 50/50, at 85 or more it is 30/70, and otherwise 40/60.
        ' Without a team or a head coach the split is always 40/60.
        If iTeam > 0 AndAlso TeamList(iTeam).GetCoachID(1) > 0 Then
            ' Example: scout 400, personal 600 and a DevPlayer of 70 fall in the middle band. That
            ' gives Int(160 + 360) = 520 credits.
            If NonPlayerList(TeamList(iTeam).GetCoachID(1)).GetDevPlayer(1) <= 55 Then
                credits = Int(orig_scout * 0.5 + orig_personal * 0.5)
            ElseIf NonPlayerList(TeamList(iTeam).GetCoachID(1)).GetDevPlayer(1) >= 85 Then
                credits = Int(orig_scout * 0.3 + orig_personal * 0.7)
            Else
                credits = Int(orig_scout * 0.4 + orig_personal * 0.6)
            End If
        Else
            ' Falls back to 40/60 when there is no team or coach slot 1 is empty, matching the
            ' middle DevPlayer band.
            credits = Int(orig_scout * 0.4 + orig_personal * 0.6)
        End If

        ' In RatingMode 1, slots 3 and 4 move from the 30–100 scale to 1–10 using Int((v − 20) /
        ' 7.3). For example, 75 becomes Int(7.53) = 7 and 100 becomes 10. This runs after credits
        ' are computed, so it cannot affect the return value.
        If League.RatingMode = 1 Then
            For counter1 = 3 To 4
                PlayerList(PID).SetScoring(Int((PlayerList(PID).GetScoring(counter1) - 20) / 7.3), counter1)
                PlayerList(PID).SetPassing(Int((PlayerList(PID).GetPassing(counter1) - 20) / 7.3), counter1)
                PlayerList(PID).SetHandling(Int((PlayerList(PID).GetHandling(counter1) - 20) / 7.3), counter1)
                PlayerList(PID).SetOReb(Int((PlayerList(PID).GetOReb(counter1) - 20) / 7.3), counter1)
                PlayerList(PID).SetDReb(Int((PlayerList(PID).GetDReb(counter1) - 20) / 7.3), counter1)
                PlayerList(PID).SetBlock(Int((PlayerList(PID).GetBlock(counter1) - 20) / 7.3), counter1)
                PlayerList(PID).SetSteal(Int((PlayerList(PID).GetSteal(counter1) - 20) / 7.3), counter1)
                PlayerList(PID).SetDefender(Int((PlayerList(PID).GetDefender(counter1) - 20) / 7.3), counter1)
                ' Estimates above 100 can exceed 10 after conversion and need this cap. For
                ' example, 110 becomes Int(12.3) = 12 and is set to 10. The lower bound of 1
                ' covers values below about 27.3, which convert to 0 or less.
                If PlayerList(PID).GetScoring(counter1) > 10 Then
                    PlayerList(PID).SetScoring(10, counter1)
                ElseIf PlayerList(PID).GetScoring(counter1) < 1 Then
                    PlayerList(PID).SetScoring(1, counter1)
                End If
                If PlayerList(PID).GetPassing(counter1) > 10 Then
                    PlayerList(PID).SetPassing(10, counter1)
                ElseIf PlayerList(PID).GetPassing(counter1) < 1 Then
                    PlayerList(PID).SetPassing(1, counter1)
                End If
                If PlayerList(PID).GetHandling(counter1) > 10 Then
                    PlayerList(PID).SetHandling(10, counter1)
                ElseIf PlayerList(PID).GetHandling(counter1) < 1 Then
                    PlayerList(PID).SetHandling(1, counter1)
                End If
                If PlayerList(PID).GetOReb(counter1) > 10 Then
                    PlayerList(PID).SetOReb(10, counter1)
                ElseIf PlayerList(PID).GetOReb(counter1) < 1 Then
                    PlayerList(PID).SetOReb(1, counter1)
                End If
                If PlayerList(PID).GetDReb(counter1) > 10 Then
                    PlayerList(PID).SetDReb(10, counter1)
                ElseIf PlayerList(PID).GetDReb(counter1) < 1 Then
                    PlayerList(PID).SetDReb(1, counter1)
                End If
                If PlayerList(PID).GetBlock(counter1) > 10 Then
                    PlayerList(PID).SetBlock(10, counter1)
                ElseIf PlayerList(PID).GetBlock(counter1) < 1 Then
                    PlayerList(PID).SetBlock(1, counter1)
                End If
                If PlayerList(PID).GetSteal(counter1) > 10 Then
                    PlayerList(PID).SetSteal(10, counter1)
                ElseIf PlayerList(PID).GetSteal(counter1) < 1 Then
                    PlayerList(PID).SetSteal(1, counter1)
                End If
                If PlayerList(PID).GetDefender(counter1) > 10 Then
                    PlayerList(PID).SetDefender(10, counter1)
                ElseIf PlayerList(PID).GetDefender(counter1) < 1 Then
                    PlayerList(PID).SetDefender(1, counter1)
                End If
            Next counter1
        End If
        ' Returns the blended credits. Slots 1–4 of the player have already been updated as side
        ' effects.
        GetCredits = credits
    End Function
End Class
