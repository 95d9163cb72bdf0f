Partial Public Class CRookieGen

    Private Sub SetPlayStyle(oRookie As clsRookie, iSourceChosen As Integer)
        'iSourceChosen is the player used as matching base.

        Dim dFocusMinutes As Double
        Dim dCompMinutes As Double
        Dim iPosition As Integer
        Dim dAttsStop As Double
        Dim dShootingZ As Double
        Dim dVariance As Double
        Dim dMidFGAPct As Double
        Dim dFGAPct As Double

        Dim playerCandidate As New List(Of Dictionary(Of String, Object))

        ' Everything below reads row 0, so the source PlayerID must exist. An empty result
        ' throws on the first read.
        playerCandidate = g_playercreationDB.loadDataListSQL("SELECT * FROM Players WHERE PlayerID = " & iSourceChosen)

        ' 650 minutes decides between copying the stats directly and blending them with the
        ' position baseline.
        With oRookie
            '650+
            If playerCandidate(0)("Mins") >= 650 Then

                .DunkRate = playerCandidate(0)("DunkRate")
                'TRADITIONALLY GATHERED STATS

                dFGAPct = playerCandidate(0)("RAFGA") - playerCandidate(0)("DriveFGAPG")

                ' Drive attempts can exceed rim attempts, so the non-drive rim count is
                ' floored at 0.
                If dFGAPct < 0 Then dFGAPct = 0
                If dFGAPct + playerCandidate(0)("ITPFGA") > 0 Then
                    ' Non-drive rim attempts as a share of paint attempts. For example, RAFGA
                    ' 5, DriveFGAPG 2 and ITPFGA 3 give 3 / 6 = 50.
                    .RARate = Int(dFGAPct / (dFGAPct + playerCandidate(0)("ITPFGA")) * 100)
                Else
                    .RARate = 0
                End If
                'Helper for illustration of adjusting possessions spent to shot clock
                dAttsStop = playerCandidate(0)("RAFGA") + playerCandidate(0)("ITPFGA") + playerCandidate(0)("MIDFGA") + playerCandidate(0)("CORFGA") + playerCandidate(0)("ATBFGA")

                'NOTE: using front court touches per minute, then extrapolating out to 48 minutes is slightly suspect. Also are subbing in players off bench.
                dShootingZ = playerCandidate(0)("FrontCtTchPG") * ((5 - playerCandidate(0)("Position")) * 0.1 + 1) + playerCandidate(0)("APG") * 4

                'Playstyle Area.
                'Preference tags:
                For iRelPriority As Integer = 1 To 2
                    'Shot Clock
                    .SetPrefCS(Int(playerCandidate(0)("CSPG") / dShootingZ * 100), iRelPriority)
                    'Pullup Jumpers
                    .SetPrefPullUp(Int(playerCandidate(0)("PUJPG") / dShootingZ * 100), iRelPriority)
                    'Drive - Shot. Playerstats doesn't have this one tracked. Fudged. Correct on import.
                    .SetPrefDriveShot(Int(playerCandidate(0)("DriveFGAPG") / dShootingZ * 100), iRelPriority)
                    'Drive - Kick
                    .SetPrefDriveKick(Int((playerCandidate(0)("DrivePG") - playerCandidate(0)("DriveFGAPG")) / dShootingZ * 100), iRelPriority)
                    'Post up
                    .SetPrefPostUp(Int((dAttsStop - playerCandidate(0)("CSPG") - playerCandidate(0)("PUJPG") - playerCandidate(0)("DriveFGAPG")) / dShootingZ * 100), iRelPriority)

                    ' These clamps must run before Pass is computed, because Pass is the
                    ' remainder of these shares. Drive-kick goes negative when drive attempts
                    ' exceed drives, and post-up goes negative when jumpers and drive shots
                    ' exceed all attempts.
                    If .GetPrefCS(iRelPriority) < 0 Then .SetPrefCS(0, iRelPriority)
                    If .GetPrefDriveKick(iRelPriority) < 0 Then .SetPrefDriveKick(0, iRelPriority)
                    If .GetPrefDriveShot(iRelPriority) < 0 Then .SetPrefDriveShot(0, iRelPriority)
                    If .GetPrefPostUp(iRelPriority) < 0 Then .SetPrefPostUp(0, iRelPriority)

                    If .GetPrefPullUp(iRelPriority) < 0 Then .SetPrefPullUp(0, iRelPriority)
                    ' Pass takes whatever is left of 100 and has no clamp, so it goes negative
                    ' when the other five shares add up to more than 100.
                    .SetPrefPass(100 - .GetPrefCS(iRelPriority) - .GetPrefDriveKick(iRelPriority) - .GetPrefDriveShot(iRelPriority) - .GetPrefPostUp(iRelPriority) - .GetPrefPullUp(iRelPriority), iRelPriority)

                    'Adjusting possession breakdown to fit possession spent, then going back and figuring out mid-range breakdown
                    If playerCandidate(0)("MIDFGA") + playerCandidate(0)("CORFGA") + playerCandidate(0)("ATBFGA") > 0 Then
                        ' Midrange share of jump attempts, used below to move that share of
                        ' drive attempts into midrange. For example, MID 2, COR 1 and ATB 5
                        ' give 0.25. The guard avoids dividing by zero for a player with no
                        ' jump attempts.
                        dMidFGAPct = playerCandidate(0)("MIDFGA") / (playerCandidate(0)("MIDFGA") + playerCandidate(0)("CORFGA") + playerCandidate(0)("ATBFGA"))
                    Else
                        dMidFGAPct = 0
                    End If

                    'Oddly, turns out LocATB is my catch-all. This should always alter only ATB as the swing capacity, not MID or CORNER from original settings.
                    .SetLocPaint(Int((playerCandidate(0)("RAFGA") + playerCandidate(0)("ITPFGA") - playerCandidate(0)("DriveFGAPG")) / dAttsStop * 100), iRelPriority)
                    'Corner
                    .SetLocCorner(Int((playerCandidate(0)("CORFGA")) / dAttsStop * 100), iRelPriority)
                    'Mid[Range]
                    .SetLocMidrange(Int((playerCandidate(0)("MIDFGA") + playerCandidate(0)("DriveFGAPG") * dMidFGAPct) / dAttsStop * 100), iRelPriority)

                    'garbage checking.
                    If .GetLocPaint(iRelPriority) < 0 Then .SetLocPaint(0, iRelPriority)
                    ' Clamped before ATB is computed, because ATB is the remainder of 100
                    ' after these shares.
                    If .GetLocCorner(iRelPriority) < 0 Then .SetLocCorner(0, iRelPriority)
                    If .GetLocMidrange(iRelPriority) < 0 Then .SetLocMidrange(0, iRelPriority)
                    'Three Point
                    .SetLocATB(100 - .GetLocPaint(iRelPriority) - .GetLocCorner(iRelPriority) - .GetLocMidrange(iRelPriority), iRelPriority)

                Next

                ' Spread of ±5% around the truncated percentage. For example, 60 gives a range
                ' of 57 to 63.
                .SetFG_RA(RandomRange(Int(playerCandidate(0)("RAFGPct")) * 0.95, Int(playerCandidate(0)("RAFGPct")) * 1.05), 2)
                .SetFG_ITP(RandomRange(Int(playerCandidate(0)("ITPFGPct")) * 0.95, Int(playerCandidate(0)("ITPFGPct")) * 1.05), 2)
                .SetFG_MID(RandomRange(Int(playerCandidate(0)("MIDFGPct")) * 0.95, Int(playerCandidate(0)("MIDFGPct")) * 1.05), 2)
                .SetFG_COR(RandomRange(Int(playerCandidate(0)("CORFGPct")) * 0.95, Int(playerCandidate(0)("CORFGPct")) * 1.05), 2)
                .SetFG_ATB(RandomRange(Int(playerCandidate(0)("ATBFGPct")) * 0.95, Int(playerCandidate(0)("ATBFGPct")) * 1.05), 2)

                .SetFT(RandomRange(Int(playerCandidate(0)("FTPct")) * 0.95, Int(playerCandidate(0)("FTPct")) * 1.05), 2)

                'EXTRAPOLATING A LOW NUMBER OF MINUTES STILL BAD FOR PLAYERS WITH UNBALANCED SKILLS OR FG ATTS PER POSSESSION
            Else
                'NOT USING MINUTES GUESTIMATE.
                'I need to start by establishing the ratio difference between tendencies, stats on player and baselines.

                iPosition = playerCandidate(0)("Position")
                ' Below 650 minutes this is the weight of the real stats, and the baseline
                ' gets the rest. For example, 325 minutes gives 0.5 real and 0.5 baseline, and
                ' 0 minutes gives the baseline only.
                dFocusMinutes = playerCandidate(0)("Mins") / 650
                dCompMinutes = (1 - dFocusMinutes)
                .DunkRate = Int(playerCandidate(0)("DunkRate") * dFocusMinutes + GetBaseline(iPosition, "DunkRate") * dCompMinutes)
                'TRADITIONALLY GATHERED STATS

                dFGAPct = playerCandidate(0)("RAFGA") - playerCandidate(0)("DriveFGAPG")
                If dFGAPct < 0 Then dFGAPct = 0
                If dFGAPct + playerCandidate(0)("ITPFGA") > 0 Then
                    .RARate = Int(dFGAPct / (dFGAPct + playerCandidate(0)("ITPFGA")) * 100)
                Else
                    .RARate = 0
                End If
                dAttsStop = (playerCandidate(0)("RAFGA") + playerCandidate(0)("ITPFGA") + playerCandidate(0)("MIDFGA") + playerCandidate(0)("CORFGA") + playerCandidate(0)("ATBFGA")) * dFocusMinutes + GetBaseline(iPosition, "FGA") * dCompMinutes
                ' Guards' touches count for more: position 1 scales them by 1.4 and position 5
                ' by 1.0. Each assist adds 4.
                dShootingZ = ((playerCandidate(0)("FrontCtTchPG") * ((5 - playerCandidate(0)("Position")) * 0.1 + 1) + playerCandidate(0)("APG") * 4) * dFocusMinutes + GetBaseline(iPosition, "FCT") * dCompMinutes)

                For iRelPriority As Integer = 1 To 2
                    dVariance = (playerCandidate(0)("CSPG") * dFocusMinutes + GetBaseline(iPosition, "CS") * dCompMinutes)
                    ' Post-up gets the attempts left after catch-and-shoot, pull-ups and drive
                    ' shots.
                    dAttsStop = dAttsStop - dVariance
                    'Shot Clock
                    .SetPrefCS(Int(dVariance / dShootingZ * 100), iRelPriority)

                    dVariance = (playerCandidate(0)("PUJPG") * dFocusMinutes + GetBaseline(iPosition, "PUJ") * dCompMinutes)
                    dAttsStop = dAttsStop - dVariance
                    'Pullup Jumpers
                    .SetPrefPullUp(Int(dVariance / dShootingZ * 100), iRelPriority)

                    dVariance = (playerCandidate(0)("DrivePG") * dFocusMinutes + GetBaseline(iPosition, "Drive") * dCompMinutes)
                    ' Drives split 60% shots and 40% kicks, and only the shot part uses up
                    ' attempts.
                    dAttsStop = dAttsStop - dVariance * 0.6
                    'Drive - Kick
                    .SetPrefDriveKick(Int(dVariance * 0.4 / dShootingZ * 100), iRelPriority)
                    'Drive - Shot. Playerstats doesn't have this one tracked. Fudged. Correct on import.
                    .SetPrefDriveShot(Int(dVariance * 0.6 / dShootingZ * 100), iRelPriority)
                    'Post up
                    .SetPrefPostUp(Int(dAttsStop / dShootingZ * 100), iRelPriority)

                    If .GetPrefCS(iRelPriority) < 0 Then .SetPrefCS(0, iRelPriority)
                    If .GetPrefDriveKick(iRelPriority) < 0 Then .SetPrefDriveKick(0, iRelPriority)
                    If .GetPrefDriveShot(iRelPriority) < 0 Then .SetPrefDriveShot(0, iRelPriority)
                    If .GetPrefPostUp(iRelPriority) < 0 Then .SetPrefPostUp(0, iRelPriority)

                    If .GetPrefPullUp(iRelPriority) < 0 Then .SetPrefPullUp(0, iRelPriority)
                    .SetPrefPass(100 - .GetPrefCS(iRelPriority) - .GetPrefDriveKick(iRelPriority) - .GetPrefDriveShot(iRelPriority) - .GetPrefPostUp(iRelPriority) - .GetPrefPullUp(iRelPriority), iRelPriority)

                    ' This reset also matters for the second priority pass: the preference
                    ' block above used dAttsStop up, and restoring it here makes priority 2
                    ' start from the same total as priority 1.
                    dAttsStop = (playerCandidate(0)("RAFGA") + playerCandidate(0)("ITPFGA") + playerCandidate(0)("MIDFGA") + playerCandidate(0)("CORFGA") + playerCandidate(0)("ATBFGA")) * dFocusMinutes + GetBaseline(iPosition, "FGA") * dCompMinutes

                    ' In this branch ATB takes 60% of drives and Paint is the remainder. The
                    ' 650+ branch does the reverse and makes ATB the remainder.
                    dVariance = (playerCandidate(0)("ATBFGA") + playerCandidate(0)("DrivePG") * 0.6) * dFocusMinutes + GetBaseline(iPosition, "LocATB") * dCompMinutes
                    .SetLocATB(Int(dVariance / dAttsStop * 100), iRelPriority)
                    dVariance = (playerCandidate(0)("CORFGA")) * dFocusMinutes + GetBaseline(iPosition, "LocCOR") * dCompMinutes
                    .SetLocCorner(Int(dVariance / dAttsStop * 100), iRelPriority)
                    'Mid[Range]
                    dVariance = (playerCandidate(0)("MIDFGA")) * dFocusMinutes + GetBaseline(iPosition, "LocMID") * dCompMinutes
                    .SetLocMidrange(Int(dVariance / dAttsStop * 100), iRelPriority)

                    If .GetLocATB(iRelPriority) < 0 Then .SetLocATB(0, iRelPriority)
                    If .GetLocCorner(iRelPriority) < 0 Then .SetLocCorner(0, iRelPriority)
                    If .GetLocMidrange(iRelPriority) < 0 Then .SetLocMidrange(0, iRelPriority)

                    ' Caps ATB so the three jump locations total at most 100, which keeps
                    ' Paint from going below zero.
                    If .GetLocATB(iRelPriority) + .GetLocCorner(iRelPriority) + .GetLocMidrange(iRelPriority) > 100 Then .SetLocATB(100 - .GetLocCorner(iRelPriority) - .GetLocMidrange(iRelPriority), iRelPriority)
                    'Paint
                    .SetLocPaint(100 - .GetLocATB(iRelPriority) - .GetLocCorner(iRelPriority) - .GetLocMidrange(iRelPriority), iRelPriority)

                Next

                ' Blended percentages are truncated with no random spread, unlike the 650+
                ' branch.
                dVariance = (playerCandidate(0)("RAFGPct") * dFocusMinutes + GetBaseline(iPosition, "RA") * dCompMinutes)
                .SetFG_RA(Int(dVariance), 2)
                dVariance = (playerCandidate(0)("ITPFGPct") * dFocusMinutes + GetBaseline(iPosition, "ITP") * dCompMinutes)
                .SetFG_ITP(Int(dVariance), 2)
                dVariance = (playerCandidate(0)("MIDFGPct") * dFocusMinutes + GetBaseline(iPosition, "MID") * dCompMinutes)
                .SetFG_MID(Int(dVariance), 2)
                dVariance = (playerCandidate(0)("CORFGPct") * dFocusMinutes + GetBaseline(iPosition, "COR") * dCompMinutes)
                .SetFG_COR(Int(dVariance), 2)
                dVariance = (playerCandidate(0)("ATBFGPct") * dFocusMinutes + GetBaseline(iPosition, "ATB") * dCompMinutes)
                .SetFG_ATB(Int(dVariance), 2)

                dVariance = (playerCandidate(0)("FTPct") * dFocusMinutes + GetBaseline(iPosition, "FT") * dCompMinutes)
                .SetFT(Int(dVariance), 2)
            End If

            'market share %-where they fall in the shot clock. Sub-line: > 7 attempts, informational note on potential.
            'areas of focus tells chart version players = level 30.
            'bonus for having best team of era area.

            'Areas of focus! Also weight if they got more one shot or the other.


            If Not (playerCandidate(0)("CORFGA") * playerCandidate(0)("GP") > 50) Then
                ' Runs after both branches and replaces their corner FG%. If total corner
                ' attempts are 50 or fewer, the weight is total / 50. For example, 2 per game
                ' over 10 games gives 0.4 real and 0.6 baseline. With no attempts, the
                ' baseline percentage is used.
                If playerCandidate(0)("CORFGA") > 0 Then
                    iPosition = playerCandidate(0)("Position")
                    dFocusMinutes = (playerCandidate(0)("CORFGA") * playerCandidate(0)("GP") / 50)
                    dCompMinutes = 1 - dFocusMinutes
                    dVariance = (playerCandidate(0)("CORFGPct") * dFocusMinutes + GetBaseline(iPosition, "COR") * dCompMinutes)
                    .SetFG_COR(Int(dVariance), 2)
                Else
                    .SetFG_COR(Int(GetBaseline(playerCandidate(0)("Position"), "COR")), 2)
                End If
            End If

            ' Same blend as the corner block, with a threshold of 120 total above-the-break
            ' attempts.
            If Not (playerCandidate(0)("ATBFGA") * playerCandidate(0)("GP") > 120) Then
                If playerCandidate(0)("ATBFGA") > 0 Then
                    iPosition = playerCandidate(0)("Position")
                    dFocusMinutes = (playerCandidate(0)("ATBFGA") * playerCandidate(0)("GP") / 120)
                    dCompMinutes = 1 - dFocusMinutes
                    dVariance = (playerCandidate(0)("ATBFGPct") * dFocusMinutes + GetBaseline(iPosition, "ATB") * dCompMinutes)
                    .SetFG_ATB(Int(dVariance), 2)
                Else
                    .SetFG_ATB(Int(GetBaseline(playerCandidate(0)("Position"), "ATB")), 2)
                End If
            End If


        End With
    End Sub

End Class
