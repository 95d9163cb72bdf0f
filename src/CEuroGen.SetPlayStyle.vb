' Derives a player's play-style preferences, shot-location shares and shooting percentages from
' one row of the Players table in the player creation database. SetPlayStyle loads the row by
' PlayerID and branches on minutes played. At 650 minutes or more it uses the row's own rates and
' adds a ±5% random spread to the percentages. Below 650 it blends each stat with a position
' baseline from GetBaseline, weighted by the fraction of 650 minutes played. Preferences and
' locations are written identically for show numbers 1 and 2, while FG and FT percentages are set
' only for show 2, and each share group ends with a remainder setter so the group sums to 100.
Partial Public Class CEuroGen
#Region "Player Attibute Functions"


    Friend Sub SetPlayStyle(oPlayer As clsPlayer, iSourceChosen As Integer)


        Dim iPos As Integer, dMinPercent As Double, dOtherMinPercent As Double, dShotAdj As Double
        Dim dAdjFGA As Double, iTotalFGA As Double, iTotalFTA As Double, iTemp As Double, dDriveShotPercent As Double
        Dim dPaintPercent As Double
        Dim RSstats As New List(Of Dictionary(Of String, Object))

        ' iSourceChosen is an Integer, so only its formatted number is joined into the SQL. The
        ' query must return a row, because only RSstats(0) is read and nothing checks for an empty
        ' list.
        RSstats = g_playercreationDB.loadDataListSQL("SELECT * FROM Players WHERE PlayerID = " & iSourceChosen)

        With oPlayer
            ' 650 minutes is the cutoff: at or above it the player's own numbers are trusted
            ' fully, and below it they are mixed with baselines.
            If RSstats(0).Item("Mins") >= 650 Then
                'if this is a show of a team last real game
                .DunkRate = RSstats(0).Item("DunkRate")

                ' Restricted-area attempts minus drive attempts, taken as a share of paint
                ' attempts. For example, RAFGA 5, DriveFGAPG 2 and ITPFGA 3 give 3 / 6 * 100 = 50;
                ' a non-positive sum yields 0 rather than a division.
                dAdjFGA = RSstats(0).Item("RAFGA") - RSstats(0).Item("DriveFGAPG")
                If dAdjFGA + RSstats(0).Item("ITPFGA") > 0 Then
                    .RARate = Int(dAdjFGA / (dAdjFGA + RSstats(0).Item("ITPFGA")) * 100)
                Else
                    .RARate = 0
                End If

                iTotalFGA = RSstats(0).Item("RAFGA") + RSstats(0).Item("ITPFGA") + RSstats(0).Item("MIDFGA") + RSstats(0).Item("CORFGA") + RSstats(0).Item("ATBFGA")
                ' The denominator for every preference below, despite its name: front-court
                ' touches scaled by 1.4 at position 1 down to 1.0 at position 5, plus four per
                ' assist. For example, 50 touches at position 3 and 5 APG give 60 + 20 = 80.
                iTotalFTA = RSstats(0).Item("FrontCtTchPG") * ((5 - RSstats(0).Item("Position")) * 0.1 + 1) + RSstats(0).Item("APG") * 4

                ' Nothing in the loop body depends on iShowNumber, so both shows receive the same
                ' values.
                For iShowNumber = 1 To 2
                    .SetPrefCS(Int(RSstats(0).Item("CSPG") / iTotalFTA * 100), iShowNumber)
                    .SetPrefPullUp(Int(RSstats(0).Item("PUJPG") / iTotalFTA * 100), iShowNumber)
                    .SetPrefDriveShot(Int(RSstats(0).Item("DriveFGAPG") / iTotalFTA * 100), iShowNumber)
                    ' Drives that did not end in a shot are counted as drive-and-kick.
                    .SetPrefDriveKick(Int((RSstats(0).Item("DrivePG") - RSstats(0).Item("DriveFGAPG")) / iTotalFTA * 100), iShowNumber)
                    ' Post-ups are the field goal attempts left after catch-and-shoot, pull-up and
                    ' drive shots.
                    .SetPrefPostUp(Int((iTotalFGA - RSstats(0).Item("CSPG") - RSstats(0).Item("PUJPG") - RSstats(0).Item("DriveFGAPG")) / iTotalFTA * 100), iShowNumber)
                    ' Pass takes whatever remains of 100 after the truncated shares above.
                    .SetPrefPass(100 - .GetPrefCS(iShowNumber) - .GetPrefDriveKick(iShowNumber) - .GetPrefDriveShot(iShowNumber) - .GetPrefPostUp(iShowNumber) - .GetPrefPullUp(iShowNumber), iShowNumber)

                    If RSstats(0).Item("MIDFGA") + RSstats(0).Item("CORFGA") + RSstats(0).Item("ATBFGA") > 0 Then
                        ' The midrange share of all jump-shot attempts, used below to move that
                        ' fraction of drive shots into the midrange location.
                        dDriveShotPercent = RSstats(0).Item("MIDFGA") / (RSstats(0).Item("MIDFGA") + RSstats(0).Item("CORFGA") + RSstats(0).Item("ATBFGA"))
                    Else
                        dDriveShotPercent = 0
                    End If

                    ' Paint excludes drive shots, since part of them is credited to midrange.
                    .SetLocPaint(Int((RSstats(0).Item("RAFGA") + RSstats(0).Item("ITPFGA") - RSstats(0).Item("DriveFGAPG")) / iTotalFGA * 100), iShowNumber)
                    .SetLocCorner(Int(RSstats(0).Item("CORFGA") / iTotalFGA * 100), iShowNumber)
                    .SetLocMidrange(Int((RSstats(0).Item("MIDFGA") + RSstats(0).Item("DriveFGAPG") * dDriveShotPercent) / iTotalFGA * 100), iShowNumber)
                    .SetLocATB(100 - .GetLocPaint(iShowNumber) - .GetLocCorner(iShowNumber) - .GetLocMidrange(iShowNumber), iShowNumber)
                Next iShowNumber

                ' Int truncates before the spread is applied, so 47.8 becomes 47 and the range
                ' becomes 44.65 to 49.35.
                .SetFG_RA(RandomRange(Int(RSstats(0).Item("RAFGPct")) * 0.95, Int(RSstats(0).Item("RAFGPct")) * 1.05), 2)
                .SetFG_ITP(RandomRange(Int(RSstats(0).Item("ITPFGPct")) * 0.95, Int(RSstats(0).Item("ITPFGPct")) * 1.05), 2)
                .SetFG_MID(RandomRange(Int(RSstats(0).Item("MIDFGPct")) * 0.95, Int(RSstats(0).Item("MIDFGPct")) * 1.05), 2)
                .SetFG_COR(RandomRange(Int(RSstats(0).Item("CORFGPct")) * 0.95, Int(RSstats(0).Item("CORFGPct")) * 1.05), 2)
                .SetFG_ATB(RandomRange(Int(RSstats(0).Item("ATBFGPct")) * 0.95, Int(RSstats(0).Item("ATBFGPct")) * 1.05), 2)
                .SetFT(RandomRange(Int(RSstats(0).Item("FTPct")) * 0.95, Int(RSstats(0).Item("FTPct")) * 1.05), 2)

            Else
                'this is a player not directly on the last level
                iPos = RSstats(0).Item("Position")

                ' For example, 325 minutes gives 0.5, so every blended stat is half the player's
                ' value and half the baseline.
                dMinPercent = RSstats(0).Item("Mins") / 650
                dOtherMinPercent = 1 - dMinPercent

                .DunkRate = Int(RSstats(0).Item("DunkRate") * dMinPercent + GetBaseline(iPos, "DunkRate") * dOtherMinPercent)
                dAdjFGA = RSstats(0).Item("RAFGA") - RSstats(0).Item("DriveFGAPG")
                If dAdjFGA + RSstats(0).Item("ITPFGA") > 0 Then
                    .RARate = Int(dAdjFGA / (dAdjFGA + RSstats(0).Item("ITPFGA")) * 100)
                Else
                    .RARate = 0
                End If


                iTotalFGA = (RSstats(0).Item("RAFGA") + RSstats(0).Item("ITPFGA") + RSstats(0).Item("MIDFGA") + RSstats(0).Item("CORFGA") + RSstats(0).Item("ATBFGA")) * dMinPercent + GetBaseline(iPos, "FGA") * dOtherMinPercent
                ' The same touches-plus-assists formula as the other branch, blended with the
                ' "FCT" baseline.
                iTotalFTA = (RSstats(0).Item("FrontCtTchPG") * ((5 - RSstats(0).Item("Position")) * 0.1 + 1) + RSstats(0).Item("APG") * 4) * dMinPercent + GetBaseline(iPos, "FCT") * dOtherMinPercent

                For iShowNumber = 1 To 2
                    iTemp = RSstats(0).Item("CSPG") * dMinPercent + GetBaseline(iPos, "CS") * dOtherMinPercent
                    ' Inside this loop, iTotalFGA is progressively reduced by catch-and-shoot,
                    ' pull-up and drive shots, so that what remains is the post-up volume.
                    iTotalFGA = iTotalFGA - iTemp
                    .SetPrefCS(Int(iTemp / iTotalFTA * 100), iShowNumber)
                    iTemp = RSstats(0).Item("PUJPG") * dMinPercent + GetBaseline(iPos, "PUJ") * dOtherMinPercent
                    iTotalFGA = iTotalFGA - iTemp
                    .SetPrefPullUp(Int(iTemp / iTotalFTA * 100), iShowNumber)
                    iTemp = RSstats(0).Item("DrivePG") * dMinPercent + GetBaseline(iPos, "Drive") * dOtherMinPercent
                    ' Drives are split at a fixed 60% shots and 40% kicks here, instead of using
                    ' DriveFGAPG.
                    iTotalFGA = iTotalFGA - (iTemp * 0.6)
                    .SetPrefDriveKick(Int((iTemp * 0.4) / iTotalFTA * 100), iShowNumber)
                    .SetPrefDriveShot(Int((iTemp * 0.6) / iTotalFTA * 100), iShowNumber)
                    .SetPrefPostUp(Int(iTotalFGA / iTotalFTA * 100), iShowNumber)
                    .SetPrefPass(100 - .GetPrefCS(iShowNumber) - .GetPrefDriveKick(iShowNumber) - .GetPrefDriveShot(iShowNumber) - .GetPrefPostUp(iShowNumber) - .GetPrefPullUp(iShowNumber), iShowNumber)
                    ' Restores the blended total FGA. The location shares need it as their
                    ' denominator, and the second pass of the loop needs it to start its
                    ' subtractions from the full total again.
                    iTotalFGA = (RSstats(0).Item("RAFGA") + RSstats(0).Item("ITPFGA") + RSstats(0).Item("MIDFGA") + RSstats(0).Item("CORFGA") + RSstats(0).Item("ATBFGA")) * dMinPercent + GetBaseline(iPos, "FGA") * dOtherMinPercent


                    iTemp = (RSstats(0).Item("ATBFGA") + RSstats(0).Item("DrivePG") * 0.6) * dMinPercent + GetBaseline(iPos, "LocATB") * dOtherMinPercent
                    'ATB FGA PLUS 60% of drives - aka jumpers off of drives
                    .SetLocATB(Int(iTemp / iTotalFGA * 100), iShowNumber)
                    iTemp = RSstats(0).Item("CORFGA") * dMinPercent + GetBaseline(iPos, "LocCOR") * dOtherMinPercent
                    .SetLocCorner(Int(iTemp / iTotalFGA * 100), iShowNumber)
                    iTemp = RSstats(0).Item("MIDFGA") * dMinPercent + GetBaseline(iPos, "LocMID") * dOtherMinPercent
                    .SetLocMidrange(Int(iTemp / iTotalFGA * 100), iShowNumber)
                    ' Paint absorbs the remainder of 100 in this branch, whereas the other branch
                    ' gives the remainder to above-the-break.
                    .SetLocPaint(100 - .GetLocATB(iShowNumber) - .GetLocCorner(iShowNumber) - .GetLocMidrange(iShowNumber), iShowNumber)
                Next iShowNumber

                ' Percentages are blended with the baselines and truncated, with no random spread
                ' in this branch.
                iTemp = RSstats(0).Item("RAFGPct") * dMinPercent + GetBaseline(iPos, "RA") * dOtherMinPercent
                .SetFG_RA(Int(iTemp), 2)
                iTemp = RSstats(0).Item("ITPFGPct") * dMinPercent + GetBaseline(iPos, "ITP") * dOtherMinPercent
                .SetFG_ITP(Int(iTemp), 2)
                iTemp = RSstats(0).Item("MIDFGPct") * dMinPercent + GetBaseline(iPos, "MID") * dOtherMinPercent
                .SetFG_MID(Int(iTemp), 2)
                iTemp = RSstats(0).Item("CORFGPct") * dMinPercent + GetBaseline(iPos, "COR") * dOtherMinPercent
                .SetFG_COR(Int(iTemp), 2)
                iTemp = RSstats(0).Item("ATBFGPct") * dMinPercent + GetBaseline(iPos, "ATB") * dOtherMinPercent
                .SetFG_ATB(Int(iTemp), 2)
                iTemp = RSstats(0).Item("FTPct") * dMinPercent + GetBaseline(iPos, "FT") * dOtherMinPercent
                .SetFT(Int(iTemp), 2)
            End If
        End With
    End Sub
#End Region
End Class
