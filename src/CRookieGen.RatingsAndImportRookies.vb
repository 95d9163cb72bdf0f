' Turns draft records into playable rookies. ImportRookies reads every row of the Rookies table in
' the current save's draft database, fills a new clsRookie with current ratings in slot 1 and
' potentials in slot 2, and appends it to RookieList. SetInitialRatings works on a rookie whose
' slot 2 potentials and slot 1 preference and location values are set, as ImportRookies sets them.
' It sets the position depth flags, caps several potentials at 99, derives current ratings as a
' random fraction of potential, floors ratings at 30 and prices the player in credits from an
' estimated stat line. DevelopPlayer moves each current rating part of the way toward its
' potential, further for higher Experience.
Partial Public Class CRookieGen
    ''' <summary>
    ''' It overwrites every slot 1 rating and Credits from slot 2 values and fresh rolls, so calling
    ''' it again rerolls the current ratings from the same potentials.
    ''' </summary>
    Private Sub SetInitialRatings(oRookie As clsRookie)
        With oRookie
            ' In VB, And binds tighter than Or and neither short-circuits. A position 1 always
            ' qualifies; a 2, 3 or 4 qualifies only with a handling potential of at least 50, 65
            ' or 75.
            If (.Position = 1 Or (.Position = 2 And .GetHandling(2) >= 50) Or (.Position = 3 And .GetHandling(2) >= 65) Or (.Position = 4 And .GetHandling(2) >= 75)) Then
                .DepthPG = True
            Else
                .DepthPG = False
            End If

            ' Because And binds first, this reads as Position 2, or the handling, height (between
            ' 71 and 81 exclusive) and corner-plus-ATB location test together with Position below
            ' 4. A 3 at height 78 with handling 55 and locations 3 + 2 qualifies; a 4 never does.
            If (.Position = 2 Or (.GetHandling(2) >= 50 And .Height > 71 And .Height < 81 And (.GetLocCorner(1) + .GetLocATB(1) >= 5)) And .Position < 4) Then
                .DepthSG = True
            Else
                .DepthSG = False
            End If

            ' Players not listed at 3 qualify only at positions 2 to 4, taller than 75 and at most
            ' 235 in weight. They also need a handling potential of 45 or combined midrange,
            ' corner and ATB locations of 45.
            If (.Position = 3 Or ((.Height > 75 And (.GetHandling(2) >= 45 Or (.GetLocMidrange(1) + .GetLocCorner(1) + .GetLocATB(1) >= 45))) And .Position > 1 And .Position < 5 And .Weight <= 235)) Then
                .DepthSF = True
            Else
                .DepthSF = False
            End If

            ' Players not listed at 4 need position 3 or above, height over 78 and weight from 205
            ' to 240.
            If (.Position = 4 Or (.Height > 78 And .Weight >= 205 And .Weight <= 240 And .Position > 2)) Then
                .DepthPF = True
            Else
                .DepthPF = False
            End If

            ' Players not listed at 5 need position 4, height over 81 and weight of at least 220.
            If (.Position = 5 Or (.Height > 81 And .Weight >= 220 And .Position > 3)) Then
                .DepthC = True
            Else
                .DepthC = False
            End If

            ' These caps run before anything below reads the potentials, so the depth-free stat
            ' estimates never see these ratings at 100 or more.
            If (.GetScoring(2) >= 100) Then
                .SetScoring(99, 2)
            End If

            If (.GetPassing(2) >= 100) Then
                .SetPassing(99, 2)
            End If

            If (.GetOReb(2) >= 100) Then
                .SetOReb(99, 2)
            End If
            If (.GetDReb(2) >= 100) Then
                .SetDReb(99, 2)
            End If
            If (.GetBlock(2) >= 100) Then
                .SetBlock(99, 2)
            End If
            If (.GetSteal(2) >= 100) Then
                .SetSteal(99, 2)
            End If

            If (.GetHandling(2) >= 100) Then
                .SetHandling(99, 2)
            End If

            Dim iRange As Integer
            ' One roll picks a bracket, and lower rolls keep current ratings closer to potential.
            ' cPerc(1) scales shooting percentages, and less 0.2 it scales handling and draw foul.
            ' cPerc(2) scales only the part of a rating above 30.
            iRange = RandomRange(1, 100)

            Dim cPerc(2) As Double
            If (iRange <= 5) Then
                cPerc(1) = 1
                cPerc(2) = 0.85
            ElseIf (iRange <= 10) Then
                cPerc(1) = 0.99
                cPerc(2) = 0.8
            ElseIf (iRange <= 20) Then
                cPerc(1) = 0.98
                cPerc(2) = 0.75
            ElseIf (iRange <= 30) Then
                cPerc(1) = 0.97
                cPerc(2) = 0.7
            ElseIf (iRange <= 40) Then
                cPerc(1) = 0.97
                cPerc(2) = 0.65
            ElseIf (iRange <= 50) Then
                cPerc(1) = 0.96
                cPerc(2) = 0.6
            ElseIf (iRange <= 60) Then
                cPerc(1) = 0.96
                cPerc(2) = 0.5
            ElseIf (iRange <= 70) Then
                cPerc(1) = 0.95
                cPerc(2) = 0.4
            ElseIf (iRange <= 85) Then
                cPerc(1) = 0.95
                cPerc(2) = 0.3
            Else
                cPerc(1) = 0.95
                cPerc(2) = 0.2
            End If

            ' Shooting percentages keep most of their potential: with cPerc(1) 0.97, a FG_RA
            ' potential of 60 gives Int(58.2) = 58.
            .SetFG_RA(Int(.GetFG_RA(2) * cPerc(1)), 1)
            .SetFG_ITP(Int(.GetFG_ITP(2) * cPerc(1)), 1)
            .SetFG_MID(Int(.GetFG_MID(2) * cPerc(1)), 1)
            .SetFG_COR(Int(.GetFG_COR(2) * cPerc(1)), 1)
            .SetFG_ATB(Int(.GetFG_ATB(2) * cPerc(1)), 1)
            .SetFT(Int(.GetFT(2) * cPerc(1)), 1)

            ' Keeps the 30 baseline and shrinks only the excess. A roll of 25 gives cPerc(2) 0.7,
            ' so a scoring potential of 80 becomes 30 + Int(50 × 0.7) = 65.
            .SetScoring(30 + Int((.GetScoring(2) - 30) * (cPerc(2))), 1)
            .SetPassing(30 + Int((.GetPassing(2) - 30) * (cPerc(2))), 1)
            ' Handling scales its whole value by cPerc(1) − 0.2. A potential of 80 with 0.97 gives
            ' Int(61.6) = 61; a potential of 30 with 0.95 gives 22, which the next check lifts to
            ' 30.
            .SetHandling(Int((.GetHandling(2)) * (cPerc(1) - 0.2)), 1)
            If (.GetHandling(1) < 30) Then
                .SetHandling(30, 1)
            End If

            .SetOReb(30 + Int((.GetOReb(2) - 30) * (cPerc(2))), 1)
            .SetDReb(30 + Int((.GetDReb(2) - 30) * (cPerc(2))), 1)
            .SetBlock(30 + Int((.GetBlock(2) - 30) * (cPerc(2))), 1)
            .SetSteal(30 + Int((.GetSteal(2) - 30) * (cPerc(2))), 1)
            .SetDefender(30 + Int((.GetDefender(2) - 30) * (cPerc(2))), 1)
            .SetDiscipline(30 + Int((.GetDiscipline(2) - 30) * (cPerc(2))), 1)
            ' Draw foul uses the same whole-value factor as handling but is not among the ratings
            ' floored at 30 below.
            .SetDrawFoul(Int((.GetDrawFoul(2)) * (cPerc(1) - 0.2)), 1)
            .SetBballIQ(30 + Int((.GetBballIQ(2) - 30) * (cPerc(2))), 1)

            ' Floors the current (1) and potential (2) values of ten ratings at 30. This also
            ' keeps the turnover divisor further down positive, since handling potential becomes
            ' at least 30.
            For i As Integer = 1 To 2
                If (.GetScoring(i) < 30) Then
                    .SetScoring(30, i)
                End If
                If (.GetPassing(i) < 30) Then
                    .SetPassing(30, i)
                End If
                If (.GetHandling(i) < 30) Then
                    .SetHandling(30, i)
                End If
                If (.GetOReb(i) < 30) Then
                    .SetOReb(30, i)
                End If
                If (.GetDReb(i) < 30) Then
                    .SetDReb(30, i)
                End If
                If (.GetSteal(i) < 30) Then
                    .SetSteal(30, i)
                End If
                If (.GetBlock(i) < 30) Then
                    .SetBlock(30, i)
                End If
                If (.GetDefender(i) < 30) Then
                    .SetDefender(30, i)
                End If
                If (.GetDiscipline(i) < 30) Then
                    .SetDiscipline(30, i)
                End If
                If (.GetBballIQ(i) < 30) Then
                    .SetBballIQ(30, i)
                End If
            Next i

            ' Copies the slot 1 preference and location values into slot 2 so both slots agree.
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

            Dim credits As Integer = 0
            ' Shifts the roll down by 10 so the final credits can be lowered or raised by that
            ' many percent.
            Dim negativeRandom As Integer = RandomRange(0, 20) - 10

            Dim AdjTotalPPGAvg, AdjFGAPGAvg, fginCL, fgitp As Double
            ' A scoring potential of 80 gives (80 − 20) / 4 = 15, the points figure that the
            ' missed-shot penalty below is based on.
            AdjTotalPPGAvg = (.GetScoring(2) - 20) / 4
            ' fgitp is the drive-shot share of all shot preferences as a whole percent. DriveShot
            ' 20, PostUp 10, PullUp 30 and CS 40 give Int(0.2 × 100) = 20. A zero drive-shot value
            ' or a zero total gives 0 and avoids dividing by zero.
            If (.GetPrefDriveShot(1) > 0 And (.GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1)) > 0) Then
                fgitp = CDbl(.GetPrefDriveShot(1)) / CDbl((.GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1)))
                fgitp = Int(fgitp * 100)
            Else
                fgitp = 0
            End If

            ' Paint volume is LocPaint plus the drive-shot share, weighted by the mean of FG_RA
            ' and FG_ITP. For example, 60 and 40 with LocPaint 30 and fgitp 20 give 0.5 × 50 = 25.
            fginCL = ((.GetFG_RA(1) + .GetFG_ITP(1)) / 200) * (.GetLocPaint(1) + (fgitp))

            Dim fgAverage As Double
            ' Location values weight each zone's percentage, and the drive-shot share counted in
            ' the paint is taken back out of LocATB. The sum is a blended field-goal percentage
            ' when the locations total 100.
            fgAverage = (fginCL) + (.GetFG_MID(1) / 100) * .GetLocMidrange(1) + (.GetFG_COR(1) / 100) * .GetLocCorner(1) + (.GetFG_ATB(1) / 100) * (.GetLocATB(1) - fgitp)

            Dim totalPPG, totalAPG As Double
            ' Each per-game estimate maps a potential from 30 to 100 onto 0 up to a ceiling.
            ' Scoring 100 gives 30 points, passing 100 gives 11 assists, and a potential of 30
            ' gives 0.
            totalPPG = (((.GetScoring(2) - 30) / 70) * 30)
            totalAPG = (((.GetPassing(2) - 30) / 70) * 11)
            Dim totalRPG As Double = (((.GetOReb(2) - 30) / 70) * 4.5) + (((.GetDReb(2) - 30) / 70) * 11)
            Dim totalBPG As Double = ((.GetBlock(2) - 30) / 70) * 3.5
            Dim totalSPG As Double = ((.GetSteal(2) - 30) / 70) * 2.5
            ' Turnovers grow with assists and shrink with handling. A handling potential of 30
            ' makes the divisor 4.5 / 70, about 0.064, so low handling inflates turnovers sharply.
            Dim totalTOPG As Double = totalAPG / (((.GetHandling(2) - 29) / 70) * 4.5)
            Dim totalFTAttPG As Double
            ' The free-throw cost rises as the FT percentage falls and as scoring potential and
            ' the draw-foul rating rise.
            totalFTAttPG = ((100 - .GetFT(1)) / 100) * (((.GetScoring(2) - 20) * 0.06) + (.GetDrawFoul(1) * 0.22))


            ' This is the penalty for missed shots: a 45 percent blend on 15 adjusted points gives
            ' 0.55 × 15 = 8.25.
            AdjFGAPGAvg = (1 - (fgAverage / 100)) * AdjTotalPPGAvg

            Dim competitionMod As Integer
            ' A defender potential of 80 or more adds a flat 150 credits, before the random
            ' percentage is applied.
            If (.GetDefender(2) >= 80) Then
                competitionMod = 150
            Else
                competitionMod = 0
            End If
            ' The net per-game value is multiplied by 82 games. Int rounds negative values down,
            ' not toward zero.
            credits = Int((totalPPG + totalAPG + totalRPG + totalSPG + totalBPG - totalTOPG - totalFTAttPG - AdjFGAPGAvg) * 82) + competitionMod

            ' A negativeRandom of −10 scales 1000 credits to Int(900) = 900.
            credits = Int(credits * (1 + (negativeRandom / 100)))

            ' Credits never end at zero or below.
            If (credits <= 0) Then
                credits = 1
            End If

            .Credits = credits
        End With
    End Sub

    ''' <summary>
    ''' Each current rating moves toward its potential by the fraction 0.1 + 0.05 × Experience +
    ''' negativeRandom / 100. One roll is shared by every rating in the call, and nothing clamps the
    ''' result. A rating above its potential moves down because the gap is negative.
    ''' </summary>
    Public Sub DevelopPlayer(oRookie As clsRookie)

        Dim negativeRandom As Integer = RandomRange(0, 20) - 10
        With oRookie
            ' Shooting percentages use the same fraction, truncated with Int, so small gaps can
            ' produce no change at all.
            .SetFG_RA(.GetFG_RA(1) + Int((.GetFG_RA(2) - .GetFG_RA(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetFG_ITP(.GetFG_ITP(1) + Int((.GetFG_ITP(2) - .GetFG_ITP(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetFG_MID(.GetFG_MID(1) + Int((.GetFG_MID(2) - .GetFG_MID(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetFG_COR(.GetFG_COR(1) + Int((.GetFG_COR(2) - .GetFG_COR(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetFG_ATB(.GetFG_ATB(1) + Int((.GetFG_ATB(2) - .GetFG_ATB(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetFT(.GetFT(1) + Int((.GetFT(2) - .GetFT(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)

            ' With Experience 2 and negativeRandom −5 the fraction is 0.15, so scoring 50 with
            ' potential 70 becomes 50 + Int(20 × 0.15) = 53. With Experience 4 and negativeRandom
            ' 10 the fraction reaches 0.4.
            .SetScoring(.GetScoring(1) + Int((.GetScoring(2) - .GetScoring(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetPassing(.GetPassing(1) + Int((.GetPassing(2) - .GetPassing(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetHandling(.GetHandling(1) + Int((.GetHandling(2) - .GetHandling(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)

            .SetOReb(.GetOReb(1) + Int((.GetOReb(2) - .GetOReb(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetDReb(.GetDReb(1) + Int((.GetDReb(2) - .GetDReb(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetBlock(.GetBlock(1) + Int((.GetBlock(2) - .GetBlock(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetSteal(.GetSteal(1) + Int((.GetSteal(2) - .GetSteal(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetDefender(.GetDefender(1) + Int((.GetDefender(2) - .GetDefender(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetDiscipline(.GetDiscipline(1) + Int((.GetDiscipline(2) - .GetDiscipline(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetDrawFoul(.GetDrawFoul(1) + Int((.GetDrawFoul(2) - .GetDrawFoul(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)
            .SetBballIQ(.GetBballIQ(1) + Int((.GetBballIQ(2) - .GetBballIQ(1)) * (0.1 + (0.05 * .Experience) + (negativeRandom / 100))), 1)

        End With
    End Sub

    ''' <summary>
    ''' Reads every Rookies row from PBDraft.rkf in the save folder named by League.GetSaveName(0).
    ''' Columns are read by name, so a missing column raises from Dictionary.Item during the loop.
    ''' </summary>
    Private Sub ImportRookies()
        Dim oNewRookie As New clsRookie
        Dim dRookies As New List(Of Dictionary(Of String, Object))
        Dim loadDB As Object = New ElectricUI.Au.DataAccess.SQLite(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName(0) & "/PBDraft.rkf", True, False)
        dRookies = loadDB.loadDataListSQL("SELECT * FROM Rookies")

        For Each player As Dictionary(Of String, Object) In dRookies

            ' Each row gets a fresh object; reusing one instance would make every list entry the
            ' same rookie.
            oNewRookie = New clsRookie

            With oNewRookie
                .SetFirstName(player.Item("FirstName"))
                .SetLastName(player.Item("LastName"))
                .Destiny = ChooseDestiny()
                ' A roll above 20 picks a photo numbered 1 to BlackEnd; otherwise it picks one
                ' from 1000 to 999 + WhiteEnd. The two ranges stay apart while BlackEnd is below
                ' 1000, and a zero count falls back to default.png.
                If (ModGlobals.RandomRange(1, 100) > 20) Then
                    If BlackEnd > 0 Then
                        .SetPhoto(ModGlobals.RandomRange(1, BlackEnd) & ".png")
                    Else
                        .SetPhoto("default.png")
                    End If
                Else
                    If WhiteEnd > 0 Then
                        .SetPhoto(ModGlobals.RandomRange(1000, 999 + WhiteEnd) & ".png")
                    Else
                        .SetPhoto("default.png")
                    End If
                End If
                .Position = player.Item("Position")
                .Height = player.Item("Height")
                .SetDisplayHeight(player.Item("DisplayHeight"))
                .Weight = player.Item("Weight")
                .Rank = 0
                .LastRank = 0
                .Credits = 0
                .Country = 1
                .SetCollege(player.Item("College"))
                ' Experience is the years past 18, capped at 4, and it feeds DevelopPlayer's
                ' growth fraction: age 21 gives 3 and age 24 gives 4.
                .Experience = player.Item("Age") - 18
                If (.Experience > 4) Then
                    .Experience = 4
                End If
                .Age = player.Item("Age")
                .Consistency = player.Item("Consistency")
                .Greed = player.Item("Greed")
                .Loyalty = player.Item("Loyalty")
                .PlayForWinner = player.Item("PlayForWinner")
                .Personality = player.Item("Personality")
                .Durability = player.Item("Durability")
                .WorkEthic = player.Item("WorkEthic")
                .PlayingTime = player.Item("PlayingTime")
                .DunkRate = player.Item("DunkRate")
                .RARate = player.Item("RARate")

                ' Preference and location values go into both slots with the same value.
                .SetPrefDriveKick(player.Item("DriveKick"), 1)
                .SetPrefDriveKick(player.Item("DriveKick"), 2)
                .SetPrefDriveShot(player.Item("DriveShot"), 1)
                .SetPrefDriveShot(player.Item("DriveShot"), 2)
                .SetPrefPostUp(player.Item("PostUp"), 1)
                .SetPrefPostUp(player.Item("PostUp"), 2)
                .SetPrefPullUp(player.Item("PullUp"), 1)
                .SetPrefPullUp(player.Item("PullUp"), 2)
                .SetPrefCS(player.Item("CS"), 1)
                .SetPrefCS(player.Item("CS"), 2)
                .SetPrefPass(player.Item("Pass"), 1)
                .SetPrefPass(player.Item("Pass"), 2)

                .SetLocATB(player.Item("LocATB"), 1)
                .SetLocATB(player.Item("LocATB"), 2)
                .SetLocCorner(player.Item("LocCorner"), 1)
                .SetLocCorner(player.Item("LocCorner"), 2)
                .SetLocMidrange(player.Item("LocMidrange"), 1)
                .SetLocMidrange(player.Item("LocMidrange"), 2)
                .SetLocPaint(player.Item("LocPaint"), 1)
                .SetLocPaint(player.Item("LocPaint"), 2)

                ' Slot 1 takes the current rating columns; slot 2 below takes the _POT columns.
                .SetScoring(player.Item("Scoring"), 1)

                .SetPassing(player.Item("Passing"), 1)

                .SetHandling(player.Item("Handling"), 1)

                .SetOReb(player.Item("OReb"), 1)

                .SetDReb(player.Item("DReb"), 1)

                .SetBlock(player.Item("Block"), 1)

                .SetSteal(player.Item("Steal"), 1)

                .SetDrawFoul(player.Item("DrawFoul"), 1)

                .SetDefender(player.Item("Defender"), 1)

                .SetDiscipline(player.Item("Discipline"), 1)

                .SetBballIQ(player.Item("BBallIQ"), 1)

                .SetScoring(player.Item("Scoring_POT"), 2)

                .SetPassing(player.Item("Passing_POT"), 2)

                .SetHandling(player.Item("Handling_POT"), 2)

                .SetOReb(player.Item("OReb_POT"), 2)

                .SetDReb(player.Item("DReb_POT"), 2)

                .SetBlock(player.Item("Block_POT"), 2)

                .SetSteal(player.Item("Steal_POT"), 2)

                .SetDrawFoul(player.Item("DrawFoul_POT"), 2)

                .SetDefender(player.Item("Defender_POT"), 2)

                .SetDiscipline(player.Item("Discipline_POT"), 2)

                .SetBballIQ(player.Item("BBallIQ_POT"), 2)

                .SetFG_RA(player.Item("FG_RA"), 1)

                .SetFG_RA(player.Item("FG_RA_POT"), 2)

                .SetFG_ITP(player.Item("FG_ITP"), 1)

                .SetFG_ITP(player.Item("FG_ITP_POT"), 2)

                .SetFG_MID(player.Item("FG_MID"), 1)

                .SetFG_MID(player.Item("FG_MID_POT"), 2)

                .SetFG_COR(player.Item("FG_COR"), 1)

                .SetFG_COR(player.Item("FG_COR_POT"), 2)

                .SetFG_ATB(player.Item("FG_ATB"), 1)

                .SetFG_ATB(player.Item("FG_ATB_POT"), 2)

                .SetFT(player.Item("FT"), 1)

                .SetFT(player.Item("FT_POT"), 2)

                ' A null MPG marks a rookie with no stat line, and then all seven averages are
                ' zeroed. Only MPG is checked, so the other columns are read whenever MPG has a
                ' value.
                If (IsDBNull(player.Item("MPG"))) Then
                    .MPG = 0
                    .PPG = 0
                    .APG = 0
                    .RPG = 0
                    .BPG = 0
                    .SPG = 0
                    .TOPG = 0
                Else
                    .MPG = player.Item("MPG")
                    .PPG = player.Item("PPG")
                    .APG = player.Item("APG")
                    .RPG = player.Item("RPG")
                    .BPG = player.Item("BPG")
                    .SPG = player.Item("SPG")
                    .TOPG = player.Item("TOPG")
                End If
                ' The remaining averages always start at zero, whatever the row holds.
                .FPG = 0

                .FGAPG = 0

                .FGPercent = 0

                .FTPercent = 0

                .FG3Percent = 0

                .FG3APG = 0

                ' The ID is the list count before adding, plus one. IDs run 1, 2, 3 without gaps
                ' when RookieList starts empty and nothing is removed.
                oNewRookie.RookieID = RookieList.Count() + 1
                Call RookieList.Add(oNewRookie)

            End With

        Next

    End Sub
End Class
