' Builds randomized ratings for fictional players by position and then derives their depth flags,
' scaled ratings and credit value. DLPFGenerator and DLCGenerator write tendencies and shot
' locations into slot 1 and raw ratings into slot 2. Their rebound, block, steal and passing
' ratings come from the shared dPointsAvail field. SetInitialDLRatings reads those slot-2 values
' and must run after a generator: it scales them down into slot 1, floors most ratings at 30,
' mirrors tendencies into slot 2 and computes Credits. FictionalDLPlayer and FictionalDLPlayers
' only hand positions to CreateDL.
Partial Public Class CRookieGen

    ''' <summary>
    ''' Fills one player with forward-style ranges. Every Set call's second argument selects slot 1
    ''' for tendencies and locations, and slot 2 for ratings.
    ''' </summary>
    Public Sub DLPFGenerator(oPlayer As clsPlayer)
        Dim Chance As Integer
        Dim x As Integer
        ' Indices 1 to 5 hold the five shares and index 6 holds their total; index 0 is never
        ' used.
        Dim RebMix(0 To 6) As Integer


        With oPlayer
            '----------Tendencies/Locations----------
            If .Height <= 74 Then
                ' Players 74 inches or shorter never dunk; everyone else draws a 32 to 61 rate.
                .DunkRate = 0
            Else
                .DunkRate = RandomRange(32, 61)
            End If
            .RARate = RandomRange(20, 40)
            .SetPrefPostUp(RandomRange(12, 21), 1)
            .SetPrefPullUp(RandomRange(2, 3), 1)
            .SetPrefCS(RandomRange(10, 16), 1)
            .SetPrefDriveKick(RandomRange(0, 2), 1)
            .SetPrefDriveShot(RandomRange(3, 5), 1)
            ' Pass takes whatever is left, so the six preferences total 100. The other five draws
            ' sum to between 27 and 47, leaving pass between 53 and 73.
            .SetPrefPass(100 - .GetPrefPostUp(1) - .GetPrefPullUp(1) - .GetPrefCS(1) - .GetPrefDriveKick(1) - .GetPrefDriveShot(1), 1)
            .SetLocPaint(RandomRange(33, 55), 1)
            .SetLocCorner(RandomRange(3, 6), 1)
            .SetLocATB(RandomRange(17, 29), 1)
            ' Midrange is the remainder of 100, so the four locations total 100. Paint, corner and
            ' ATB sum to between 53 and 90, leaving midrange between 10 and 47.
            .SetLocMidrange(100 - .GetLocPaint(1) - .GetLocCorner(1) - .GetLocATB(1), 1)


            '----------Shooting----------
            .SetFG_RA(RandomRange(55, 65), 2)
            ' Shooting percentages go into slot 2; SetInitialDLRatings later multiplies them by
            ' adjustments(1) to produce slot 1.
            .SetFG_ITP(RandomRange(32, 42), 2)
            .SetFG_MID(RandomRange(28, 38), 2)
            .SetFG_COR(RandomRange(17, 27), 2)
            .SetFG_ATB(RandomRange(11, 21), 2)
            .SetFT(RandomRange(61, 71), 2)

            '----------Rebmix----------
            For x = 1 To 6
                ' RebMix(6) must start at zero because the next loop accumulates the total into
                ' it.
                RebMix(x) = 0
            Next
            RebMix(1) = RandomRange(10, 31)
            RebMix(2) = RandomRange(34, 61)
            RebMix(3) = RandomRange(1, 19)
            RebMix(4) = RandomRange(3, 13)
            RebMix(5) = RandomRange(3, 37)
            For x = 1 To 5 'Total them
                RebMix(6) = RebMix(6) + RebMix(x)
            Next
            For x = 1 To 5
                ' Turns each share into a whole percentage of the total. Int truncates, so the
                ' five can sum to less than 100. Draws 31, 61, 19, 13 and 37 total 161, and the
                ' first becomes Int(19.25) = 19.
                RebMix(x) = Int(RebMix(x) / RebMix(6) * 100)
            Next
            ' Rating = share% × dPointsAvail ÷ divisor × 70 + 30, so a zero share gives 30. The
            ' divisors 4.5, 11, 3.5, 2.5 and 11 match the lengths SetInitialDLRatings uses for the
            ' same ratings. If dPointsAvail were 10, a 20% share would give Int(0.2 × 10 / 4.5 ×
            ' 70 + 30) = 61. Results of 100 or more are cut to 99 in SetInitialDLRatings.
            .SetOReb(Int(RebMix(1) / 100 * dPointsAvail / 4.5 * 70 + 30), 2)
            .SetDReb(Int(RebMix(2) / 100 * dPointsAvail / 11 * 70 + 30), 2)
            .SetBlock(Int(RebMix(3) / 100 * dPointsAvail / 3.5 * 70 + 30), 2)
            .SetSteal(Int(RebMix(4) / 100 * dPointsAvail / 2.5 * 70 + 30), 2)
            .SetPassing(Int(RebMix(5) / 100 * dPointsAvail / 11 * 70 + 30), 2)

            ' Thresholds are cumulative, so the ten handling bands cover 5, 10, 5, 10, 20, 15, 15,
            ' 5, 5 and 10 percent of draws.
            Chance = RandomRange(1, 100)
            '----------Handling----------
            If Chance <= 5 Then
                .SetHandling(RandomRange(36, 38), 2)
            ElseIf Chance <= 15 Then
                .SetHandling(RandomRange(39, 40), 2)
            ElseIf Chance <= 20 Then
                .SetHandling(RandomRange(41, 42), 2)
            ElseIf Chance <= 30 Then
                .SetHandling(RandomRange(43, 44), 2)
            ElseIf Chance <= 50 Then
                .SetHandling(RandomRange(45, 46), 2)
            ElseIf Chance <= 65 Then
                .SetHandling(RandomRange(47, 48), 2)
            ElseIf Chance <= 80 Then
                .SetHandling(RandomRange(49, 50), 2)
            ElseIf Chance <= 85 Then
                .SetHandling(RandomRange(51, 53), 2)
            ElseIf Chance <= 90 Then
                .SetHandling(RandomRange(54, 57), 2)
            Else
                .SetHandling(RandomRange(58, 62), 2)
            End If

            '----------DrawFoul----------
            Chance = RandomRange(1, 100)
            ' The bands cover 25, 35, 31 and 9 percent of draws.
            If Chance <= 25 Then 'percentage
                .SetDrawFoul(RandomRange(5, 9), 2)
            ElseIf Chance <= 60 Then
                .SetDrawFoul(RandomRange(10, 14), 2)
            ElseIf Chance <= 91 Then
                .SetDrawFoul(RandomRange(15, 19), 2)
            Else
                .SetDrawFoul(RandomRange(20, 25), 2)
            End If

            '----------Discipline----------
            Chance = RandomRange(1, 100)
            ' Only 3 percent of players get the wide 30 to 99 range; the rest fall in 50 to 74.
            If Chance <= 3 Then 'percentage
                .SetDiscipline(RandomRange(30, 99), 2)
            Else
                .SetDiscipline(RandomRange(50, 74), 2)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Same pipeline as DLPFGenerator but with center-style ranges: heavier paint and post-up
    ''' shares, nearly no corner shots, and a lower discipline band.
    ''' </summary>
    Public Sub DLCGenerator(oPlayer As clsPlayer)
        Dim Chance As Integer
        Dim x As Integer
        Dim RebMix(0 To 6) As Integer

        With oPlayer
            '----------Tendencies/Locations----------
            Chance = RandomRange(1, 100)
            ' Chance is drawn before the height test, so short players still consume a random
            ' number. Otherwise the three dunk tiers cover 15, 50 and 35 percent.
            If .Height <= 74 Then
                .DunkRate = 0
            ElseIf Chance <= 15 Then
                .DunkRate = RandomRange(30, 40)
            ElseIf Chance <= 65 Then
                .DunkRate = RandomRange(41, 60)
            Else
                .DunkRate = RandomRange(60, 85)
            End If

            .RARate = RandomRange(20, 60)
            .SetPrefPostUp(RandomRange(23, 39), 1)
            .SetPrefPullUp(RandomRange(1, 2), 1)
            .SetPrefCS(RandomRange(5, 8), 1)
            .SetPrefDriveKick(RandomRange(0, 2), 1)
            .SetPrefDriveShot(RandomRange(1, 2), 1)
            ' The five drawn preferences sum to between 30 and 53, so pass falls between 47 and
            ' 70.
            .SetPrefPass(100 - .GetPrefPostUp(1) - .GetPrefPullUp(1) - .GetPrefCS(1) - .GetPrefDriveKick(1) - .GetPrefDriveShot(1), 1)
            .SetLocPaint(RandomRange(63, 85), 1)
            .SetLocCorner(RandomRange(0, 1), 1)
            .SetLocATB(RandomRange(4, 7), 1)
            ' Paint, corner and ATB sum to between 67 and 93, leaving midrange between 7 and 33.
            .SetLocMidrange(100 - .GetLocPaint(1) - .GetLocCorner(1) - .GetLocATB(1), 1)

            '----------Shooting----------
            .SetFG_RA(RandomRange(57, 67), 2)
            .SetFG_ITP(RandomRange(35, 45), 2)
            .SetFG_MID(RandomRange(30, 40), 2)
            .SetFG_COR(RandomRange(0, 10), 2)
            .SetFG_ATB(RandomRange(5, 15), 2)
            .SetFT(RandomRange(61, 71), 2)

            '----------Rebmix----------
            For x = 1 To 6
                RebMix(x) = 0
            Next
            RebMix(1) = RandomRange(14, 33)
            RebMix(2) = RandomRange(34, 66)
            RebMix(3) = RandomRange(4, 28)
            RebMix(4) = RandomRange(1, 11)
            RebMix(5) = RandomRange(2, 37)
            For x = 1 To 5 'Total them
                RebMix(6) = RebMix(6) + RebMix(x)
            Next
            For x = 1 To 5
                ' Same truncating normalization as in DLPFGenerator.
                RebMix(x) = Int(RebMix(x) / RebMix(6) * 100)
            Next
            .SetOReb(Int(RebMix(1) / 100 * dPointsAvail / 4.5 * 70 + 30), 2)
            .SetDReb(Int(RebMix(2) / 100 * dPointsAvail / 11 * 70 + 30), 2)
            .SetBlock(Int(RebMix(3) / 100 * dPointsAvail / 3.5 * 70 + 30), 2)
            .SetSteal(Int(RebMix(4) / 100 * dPointsAvail / 2.5 * 70 + 30), 2)
            .SetPassing(Int(RebMix(5) / 100 * dPointsAvail / 11 * 70 + 30), 2)

            ' The handling bands cover 5, 5, 15, 15, 15, 10, 10, 15, 5 and 5 percent of draws.
            Chance = RandomRange(1, 100)
            '----------Handling----------
            If Chance <= 5 Then
                .SetHandling(RandomRange(30, 35), 2)
            ElseIf Chance <= 10 Then
                .SetHandling(RandomRange(36, 37), 2)
            ElseIf Chance <= 25 Then
                .SetHandling(RandomRange(38, 39), 2)
            ElseIf Chance <= 40 Then
                .SetHandling(RandomRange(40, 42), 2)
            ElseIf Chance <= 55 Then
                .SetHandling(RandomRange(43, 45), 2)
            ElseIf Chance <= 65 Then
                .SetHandling(RandomRange(46, 48), 2)
            ElseIf Chance <= 75 Then
                .SetHandling(RandomRange(49, 52), 2)
            ElseIf Chance <= 90 Then
                .SetHandling(RandomRange(53, 56), 2)
            ElseIf Chance <= 95 Then
                .SetHandling(RandomRange(57, 59), 2)
            Else
                .SetHandling(RandomRange(60, 64), 2)
            End If

            '----------DrawFoul----------
            Chance = RandomRange(1, 100)
            ' The bands cover 15, 30, 40 and 15 percent, with a top band reaching 26.
            If Chance <= 15 Then 'percentage
                .SetDrawFoul(RandomRange(5, 9), 2)
            ElseIf Chance <= 45 Then
                .SetDrawFoul(RandomRange(10, 14), 2)
            ElseIf Chance <= 85 Then
                .SetDrawFoul(RandomRange(15, 19), 2)
            Else
                .SetDrawFoul(RandomRange(20, 26), 2)
            End If

            '----------Discipline----------
            Chance = RandomRange(1, 100)
            ' A 3 percent outlier band spans 30 to 99; the normal band is 45 to 64.
            If Chance <= 3 Then 'percentage
                .SetDiscipline(RandomRange(30, 99), 2)
            Else
                .SetDiscipline(RandomRange(45, 64), 2)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Expects a generator or other code to have filled slot-2 ratings and slot-1 tendencies and
    ''' locations already. Sets depth flags, writes scaled slot-1 ratings, and stores a Credits
    ''' total that is never below 1.
    ''' </summary>
    Friend Sub SetInitialDLRatings(oPlayer As clsPlayer)
        Dim Chance, Adjust, x As Integer
        Dim adjustments(2) As Double
        Dim Credits As Integer

        Dim FTShooting As Double
        Dim ShotsLength As Double
        Dim FGPointGuardScoringPerc As Double
        Dim AssistLength As Double
        Dim NoAssistLength As Double
        Dim PointScoringPerc As Double
        Dim TotalMinutes As Integer
        Dim MeasuredDRebLength As Double
        Dim MeasuredBlockLength As Double
        Dim MeasuredStealLength As Double
        Dim FGSShotTotal As Double
        Dim GoodFFPercLength As Double

        With oPlayer
            ' In VB And binds tighter than Or. Position 1 alone qualifies, or Position 2, 3 or 4
            ' when slot-2 handling reaches 50, 65 or 75.
            If .Position = 1 Or .Position = 2 And .GetHandling(2) >= 50 Or .Position = 3 And .GetHandling(2) >= 65 Or .Position = 4 And .GetHandling(2) >= 75 Then
                .DepthPG = True
            Else
                .DepthPG = False
            End If


            ' Position 2 always qualifies. Otherwise the player needs handling of at least 50,
            ' height from 72 to 80, corner plus ATB share of at least 5, and position below 4.
            If .Position = 2 Or .GetHandling(2) >= 50 And .Height > 71 And .Height < 81 And (.GetLocCorner(1) + .GetLocATB(1)) >= 5 And .Position < 4 Then
                .DepthSG = True
            Else
                .DepthSG = False
            End If

            ' Position 3 always qualifies. Otherwise the player needs height over 75, handling of
            ' at least 45 or a combined outside-paint share of at least 45, position 2 to 4, and
            ' weight of at most 235.
            If .Position = 3 Or .Height > 75 And (.GetHandling(2) >= 45 Or (.GetLocMidrange(1) + .GetLocCorner(1) + .GetLocATB(1)) >= 45) And .Position > 1 And .Position < 5 And .Weight <= 235 Then
                .DepthSF = True
            Else
                .DepthSF = False
            End If

            ' Position 4 always qualifies. Otherwise the player needs height over 78, weight from
            ' 205 to 240, and position above 2.
            If .Position = 4 Or .Height > 78 And .Weight >= 205 And .Weight <= 240 And .Position > 2 Then
                .DepthPF = True
            Else
                .DepthPF = False
            End If

            ' Position 5 always qualifies. Otherwise the player needs height over 81, weight of at
            ' least 220, and position above 3.
            If .Position = 5 Or .Height > 81 And .Weight >= 220 And .Position > 3 Then
                .DepthC = True
            Else
                .DepthC = False
            End If

            '----------Make Sure PlayerGen Sets Aren't 100+ Already----------

            If .GetPassing(2) >= 100 Then .SetPassing(99, 2)
            ' Together with the passing check above, these cap slot-2 ratings at 99, because the
            ' generators' formula can exceed 100 when dPointsAvail is large.
            If .GetOReb(2) >= 100 Then .SetOReb(99, 2)
            If .GetDReb(2) >= 100 Then .SetDReb(99, 2)
            If .GetBlock(2) >= 100 Then .SetBlock(99, 2)
            If .GetSteal(2) >= 100 Then .SetSteal(99, 2)
            If .GetHandling(2) >= 100 Then .SetHandling(99, 2)

            '----------Reduce to NBA Average----------

            Chance = RandomRange(1, 100)

            ' adjustments(1) multiplies percentage-like values directly, and adjustments(2) scales
            ' only the part above 30. Players with InNextDraft set draw from a milder table. Index
            ' 0 is unused.
            If .InNextDraft = False Then
                If Chance <= 5 Then
                    adjustments(1) = 0.99
                    adjustments(2) = 0.75
                ElseIf Chance <= 10 Then
                    adjustments(1) = 0.98
                    adjustments(2) = 0.7
                ElseIf Chance <= 20 Then
                    adjustments(1) = 0.97
                    adjustments(2) = 0.65
                ElseIf Chance <= 30 Then
                    adjustments(1) = 0.96
                    adjustments(2) = 0.6
                ElseIf Chance <= 40 Then
                    adjustments(1) = 0.95
                    adjustments(2) = 0.55
                ElseIf Chance <= 50 Then
                    adjustments(1) = 0.94
                    adjustments(2) = 0.45
                ElseIf Chance <= 60 Then
                    adjustments(1) = 0.93
                    adjustments(2) = 0.35
                ElseIf Chance <= 70 Then
                    adjustments(1) = 0.92
                    adjustments(2) = 0.25
                ElseIf Chance <= 85 Then
                    adjustments(1) = 0.91
                    adjustments(2) = 0.15
                Else
                    adjustments(1) = 0.9
                    adjustments(2) = 0.1
                End If
            Else
                If Chance <= 5 Then
                    adjustments(1) = 1
                    adjustments(2) = 0.85
                ElseIf Chance <= 10 Then
                    adjustments(1) = 0.99
                    adjustments(2) = 0.8
                ElseIf Chance <= 20 Then
                    adjustments(1) = 0.98
                    adjustments(2) = 0.75
                ElseIf Chance <= 30 Then
                    adjustments(1) = 0.97
                    adjustments(2) = 0.7
                ElseIf Chance <= 40 Then
                    adjustments(1) = 0.97
                    adjustments(2) = 0.65
                ElseIf Chance <= 50 Then
                    adjustments(1) = 0.96 'the first adjustment affects stats, the second stats expressed as 30+ stats
                    adjustments(2) = 0.6
                ElseIf Chance <= 60 Then
                    adjustments(1) = 0.96
                    adjustments(2) = 0.5
                ElseIf Chance <= 70 Then
                    adjustments(1) = 0.95
                    adjustments(2) = 0.4
                ElseIf Chance <= 85 Then
                    adjustments(1) = 0.95
                    adjustments(2) = 0.3
                Else
                    adjustments(1) = 0.95
                    adjustments(2) = 0.2
                End If
            End If
            ' Example: FG_RA 60 with adjustments(1) = 0.94 gives Int(56.4) = 56 in slot 1.
            .SetFG_RA(Int(.GetFG_RA(2) * adjustments(1)), 1)
            .SetFG_ITP(Int(.GetFG_ITP(2) * adjustments(1)), 1)
            .SetFG_MID(Int(.GetFG_MID(2) * adjustments(1)), 1)
            .SetFG_COR(Int(.GetFG_COR(2) * adjustments(1)), 1)
            .SetFG_ATB(Int(.GetFG_ATB(2) * adjustments(1)), 1)
            .SetFT(Int(.GetFT(2) * adjustments(1)), 1)
            ' A rating of 30 stays 30. With adjustments(2) = 0.45, OReb 70 becomes 30 + Int(18) =
            ' 48. A value below 30 goes lower still, because Int floors, and the loop below
            ' restores it to 30.
            .SetScoring(30 + Int((.GetScoring(2) - 30) * adjustments(2)), 1)
            .SetPassing(30 + Int((.GetPassing(2) - 30) * adjustments(2)), 1)
            ' Handling is scaled by adjustments(1) minus 0.2: 50 × 0.74 gives 37. The result is
            ' held at no less than 30.
            .SetHandling(Int(.GetHandling(2) * (adjustments(1) - 0.2)), 1)
            If .GetHandling(1) < 30 Then .SetHandling(30, 1)
            .SetOReb(30 + Int((.GetOReb(2) - 30) * adjustments(2)), 1)
            .SetDReb(30 + Int((.GetDReb(2) - 30) * adjustments(2)), 1)
            .SetBlock(30 + Int((.GetBlock(2) - 30) * adjustments(2)), 1)
            .SetSteal(30 + Int((.GetSteal(2) - 30) * adjustments(2)), 1)
            .SetDefender(30 + Int((.GetDefender(2) - 30) * adjustments(2)), 1)
            .SetDiscipline(30 + Int((.GetDiscipline(2) - 30) * adjustments(2)), 1)
            ' DrawFoul uses the same reduced multiplier but has no floor: 15 × 0.74 gives 11.
            .SetDrawFoul(Int(.GetDrawFoul(2) * (adjustments(1) - 0.2)), 1)
            .SetBballIQ(30 + Int((.GetBballIQ(2) - 30) * adjustments(2)), 1)

            ' The 30 floor applies in both slots, but only to these ten ratings; shooting
            ' percentages and DrawFoul are left as computed.
            For x = 1 To 2
                If .GetScoring(x) < 30 Then .SetScoring(30, x)
                If .GetPassing(x) < 30 Then .SetPassing(30, x)
                If .GetHandling(x) < 30 Then .SetHandling(30, x)
                If .GetOReb(x) < 30 Then .SetOReb(30, x)
                If .GetDReb(x) < 30 Then .SetDReb(30, x)
                If .GetSteal(x) < 30 Then .SetSteal(30, x)
                If .GetBlock(x) < 30 Then .SetBlock(30, x)
                If .GetDefender(x) < 30 Then .SetDefender(30, x)
                If .GetDiscipline(x) < 30 Then .SetDiscipline(30, x)
                If .GetBballIQ(x) < 30 Then .SetBballIQ(30, x)
            Next

            ' Copies the slot-1 preferences and locations into slot 2 so both slots hold the same
            ' tendencies.
            .SetPrefDriveKick(.GetPrefDriveKick(1), 2)
            .SetPrefDriveShot(.GetPrefDriveShot(1), 2)
            .SetPrefPass(.GetPrefPass(1), 2)
            .SetPrefCS(.GetPrefCS(1), 2)
            .SetPrefPullUp(.GetPrefPullUp(1), 2)
            .SetPrefPostUp(.GetPrefPostUp(1), 2)

            .SetLocATB(.GetLocATB(1), 2)
            .SetLocCorner(.GetLocCorner(1), 2)
            .SetLocMidrange(.GetLocMidrange(1), 2)
            .SetLocPaint(.GetLocPaint(1), 2)

            Credits = 0
            ' A random swing of −10 to +10 percent, applied to the final credit total.
            Adjust = ModGlobals.RandomRange(0, 20) - 10

            'start credit calc
            FGPointGuardScoringPerc = (.GetScoring(2) - 20) / 4

            'compute %of drives that are shots
            If .GetPrefDriveShot(1) > 0 And (.GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1)) > 0 Then
                ' The drive-shot share of scoring preferences, as a whole percentage. DriveShot 4,
                ' PostUp 15, PullUp 2 and CS 12 give Int(4/33 × 100) = 12. The following weighted
                ' shot average moves this many points of weight from ATB to paint.
                PointScoringPerc = .GetPrefDriveShot(1) / (.GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1))
                PointScoringPerc = Int(PointScoringPerc * 100)
            Else
                PointScoringPerc = 0
            End If

            'compute avg shot percentage oriented around locations, minus pointguard scoring perc
            GoodFFPercLength = (((.GetFG_RA(1) + .GetFG_ITP(1)) / 200) * (.GetLocPaint(1) + PointScoringPerc)) + ((.GetFG_MID(1) / 100) * .GetLocMidrange(1)) + ((.GetFG_COR(1) / 100) * .GetLocCorner(1)) + ((.GetFG_ATB(1) / 100) * (.GetLocATB(1) - PointScoringPerc))

            ' Each length maps a slot-2 rating from the 30 to 100 scale onto 0 to a per-stat
            ' maximum. For example, Scoring 65 gives 35/70 × 30 = 15.
            ShotsLength = (.GetScoring(2) - 30) / 70 * 30
            AssistLength = (.GetPassing(2) - 30) / 70 * 11
            MeasuredDRebLength = (.GetOReb(2) - 30) / 70 * 4.5 + (.GetDReb(2) - 30) / 70 * 11
            MeasuredBlockLength = (.GetBlock(2) - 30) / 70 * 3.5
            MeasuredStealLength = (.GetSteal(2) - 30) / 70 * 2.5
            ' Assist length is divided by a handling-based length. Passing 65 and handling 50 give
            ' 5.5 / 1.35 ≈ 4.07. The handling floor of 30 above keeps the divisor at 4.5/70 or
            ' more.
            NoAssistLength = AssistLength / ((.GetHandling(2) - 29) / 70 * 4.5)

            ' The missed free-throw fraction is multiplied by an estimated attempt count built
            ' from scoring and DrawFoul.
            FTShooting = (100 - .GetFT(1)) / 100 * ((.GetScoring(2) - 20) * 0.06 + .GetDrawFoul(1) * 0.22)

            ' The missed-field-goal fraction, from the location-weighted average, is multiplied by
            ' (Scoring − 20) / 4.
            FGSShotTotal = (1 - (GoodFFPercLength / 100)) * FGPointGuardScoringPerc

            ' Despite its name, TotalMinutes is a flat 150-credit bonus that only defenders rated
            ' 80 or more receive.
            If .GetDefender(2) >= 80 Then
                TotalMinutes = 150 'would have like 50 free throws
            Else
                TotalMinutes = 0
            End If

            ' Positive lengths minus penalty lengths, scaled by 82 and floored by Int, plus the
            ' defender bonus.
            Credits = Int((ShotsLength + AssistLength + MeasuredDRebLength + MeasuredStealLength + MeasuredBlockLength - NoAssistLength - FTShooting - FGSShotTotal) * 82) + TotalMinutes
            ' Example: 500 credits with Adjust −10 becomes Int(450) = 450.
            Credits = Int(Credits * (1 + Adjust / 100))
            ' Negative or zero totals are forced to 1.
            If Credits <= 0 Then
                Credits = 1
            End If

            .Credits = Credits

        End With
    End Sub


    ''' <summary>
    ''' Passes the position and the fixed arguments 10, 0, 1 and False to CreateDL, the same ones
    ''' FictionalDLPlayers uses.
    ''' </summary>
    Public Sub FictionalDLPlayer(iPosition As Integer)

        CreateDL(iPosition, 10, 0, 1, False) '2 others to 30% above average...

    End Sub

    ''' <summary>
    ''' Runs from iCount to 500, so it creates 501 − iCount players and none when iCount exceeds
    ''' 500.
    ''' </summary>
    Public Sub FictionalDLPlayers(iCount As Integer)
        Dim x As Integer
        Dim y As Integer
        ' Positions start at 5 and then cycle through 1 to 5. iCount 496 yields five players at
        ' positions 5, 1, 2, 3 and 4.
        y = 5
        For x = iCount To 500
            CreateDL(y, 10, 0, 1, False) '2 others to 30% above average...
            y = y + 1
            ' Wraps back to 1 after position 5.
            If y = 6 Then y = 1
        Next

    End Sub


End Class
