' Advances player ratings each time it runs. Each player whose two experience values sum to less
' than five, with a team ID up to 136, gets a development score Dev built from additive tiers.
' When Dev is positive, each slot 1 rating moves part of the way toward its slot 2 value, and then
' CalcCredits reprices the player. The terms that make up Dev depend on the player's team-ID band,
' and CurrentStatsList is read at the same index as PlayerList, so both lists must stay in the
' same order. Only when League.GameDate equals 273 does a second pass raise slot 2 values for
' boom-year first-year players and, unless outside rookies are used, grow and reprice every
' RookieList entry.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modProcesses
    Public Sub DevelopPlayers()
        Dim i, Dev, Cred As Integer
        Dim FTMod As Double
        Dim DevMod As Double
        Dim VetBon As Integer
        Dim oPlayer As clsPlayer

        For i = 1 To PlayerList.Count
            oPlayer = PlayerList.Item(i)

            ' Negative team IDs also pass this test, but they match none of the bands below, so
            ' they keep Dev at 0.
            If oPlayer.GetExperience(1) + oPlayer.GetExperience(2) < 5 And oPlayer.TeamID <= 136 Then

                ' Dev must be reset for every player, because a player outside all three bands
                ' keeps this 0, gets no growth, and still has credits recalculated below.
                Dev = 0

                ' And binds tighter than Or, so this reads (1 to 32) or (65 to 136). This band
                ' gets the largest base and the widest boom and bust swings.
                If oPlayer.TeamID > 0 And oPlayer.TeamID <= 32 _
                    Or oPlayer.TeamID >= 65 And oPlayer.TeamID <= 136 Then
                    Dev = 30

                    If oPlayer.BoomYear >= 1 Then
                        Dev = Dev + 40
                    ElseIf oPlayer.BustYear >= 1 Then
                        Dev = Dev - 30
                    End If

                    ' This reduces to 10 times the slot 1 experience value, so experience 2 adds
                    ' 20.
                    Dev = Dev + (10 * (oPlayer.GetExperience(1) - 1) + 10)

                    ' Minutes come from CurrentStatsList at index i rather than through the player
                    ' object. Zero minutes costs 20, and 24 or more adds 10.
                    If CurrentStatsList.Item(i).MPG >= 24 Then
                        Dev = Dev + 10
                    ElseIf CurrentStatsList.Item(i).MPG >= 20 Then
                        Dev = Dev + 8
                    ElseIf CurrentStatsList.Item(i).MPG >= 16 Then
                        Dev = Dev + 6
                    ElseIf CurrentStatsList.Item(i).MPG >= 12 Then
                        Dev = Dev + 4
                    ElseIf CurrentStatsList.Item(i).MPG >= 10 Then
                        Dev = Dev + 2
                    ElseIf CurrentStatsList.Item(i).MPG >= 8 Then
                        Dev = Dev + 0
                    ElseIf CurrentStatsList.Item(i).MPG >= 4 Then
                        Dev = Dev - 10
                    ElseIf CurrentStatsList.Item(i).MPG > 0 Then
                        Dev = Dev - 15
                    Else
                        Dev = Dev - 20
                    End If

                    If oPlayer.WorkEthic >= 80 Then
                        Dev = Dev + 5
                    ElseIf oPlayer.WorkEthic >= 60 Then
                        Dev = Dev + 3
                    ElseIf oPlayer.WorkEthic >= 40 Then
                        Dev = Dev + 0
                    ElseIf oPlayer.WorkEthic >= 20 Then
                        Dev = Dev - 3
                    Else
                        Dev = Dev - 5
                    End If

                    ' The coach is reached through the team's first coach ID, and that coach's
                    ' first player-development rating moves Dev between -5 and +5. The full lookup
                    ' is repeated in each condition, so it can run up to four times.
                    If NonPlayerList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).GetDevPlayer(1) >= 90 Then
                        Dev = Dev + 5
                    ElseIf NonPlayerList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).GetDevPlayer(1) >= 75 Then
                        Dev = Dev + 3
                    ElseIf NonPlayerList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).GetDevPlayer(1) >= 55 Then
                        Dev = Dev + 0
                    ElseIf NonPlayerList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).GetDevPlayer(1) >= 40 Then
                        Dev = Dev - 3
                    Else
                        Dev = Dev - 5
                    End If

                ElseIf oPlayer.TeamID >= 33 And oPlayer.TeamID <= 64 Then
                    ' This band uses a smaller base and smaller boom and bust swings, and it has
                    ' no experience or minutes terms.
                    Dev = 10

                    If oPlayer.BoomYear >= 1 Then
                        Dev = Dev + 15
                    ElseIf oPlayer.BustYear >= 1 Then
                        Dev = Dev - 15
                    End If

                    If oPlayer.WorkEthic >= 80 Then
                        Dev = Dev + 5
                    ElseIf oPlayer.WorkEthic >= 60 Then
                        Dev = Dev + 3
                    ElseIf oPlayer.WorkEthic >= 40 Then
                        Dev = Dev + 0
                    ElseIf oPlayer.WorkEthic >= 20 Then
                        Dev = Dev - 3
                    Else
                        Dev = Dev - 5
                    End If

                    If NonPlayerList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).GetDevPlayer(1) >= 90 Then
                        Dev = Dev + 5
                    ElseIf NonPlayerList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).GetDevPlayer(1) >= 75 Then
                        Dev = Dev + 3
                    ElseIf NonPlayerList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).GetDevPlayer(1) >= 55 Then
                        Dev = Dev + 0
                    ElseIf NonPlayerList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).GetDevPlayer(1) >= 40 Then
                        Dev = Dev - 3
                    Else
                        Dev = Dev - 5
                    End If

                ElseIf oPlayer.TeamID = 0 And oPlayer.RightsHeld > 0 And oPlayer.Age <= 27 Then
                    ' Players without a team qualify only while rights are held and age is at most
                    ' 27. No team is looked up, so there is no coach term, and a random shift is
                    ' added instead.
                    Dev = 10

                    If oPlayer.BoomYear >= 1 Then
                        Dev = Dev + 15
                    ElseIf oPlayer.BustYear >= 1 Then
                        Dev = Dev - 15
                    End If

                    If oPlayer.WorkEthic >= 80 Then
                        Dev = Dev + 5
                    ElseIf oPlayer.WorkEthic >= 60 Then
                        Dev = Dev + 3
                    ElseIf oPlayer.WorkEthic >= 40 Then
                        Dev = Dev + 0
                    ElseIf oPlayer.WorkEthic >= 20 Then
                        Dev = Dev - 3
                    Else
                        Dev = Dev - 5
                    End If

                    ' Int(Rnd() * 11) is 0 to 10, so this adds an integer from -5 to 5 to Dev.
                    Dev = Dev + CInt(Int(Rnd() * 11) - 5)


                End If

                ' A Dev of zero or less skips growth entirely. The cap at 100 means at most a
                ' third of each gap is closed per run.
                If Dev > 0 Then
                    If Dev > 100 Then Dev = 100 'Prevents overgrowth
                    ' Each rating closes Dev/300 of its gap: current 50, slot 2 of 80 and Dev 60
                    ' give Int(30 * 0.6 / 3) = 6, so the rating becomes 56. Int rounds down, so
                    ' small gaps can produce no change.
                    oPlayer.SetBballIQ(CInt(oPlayer.GetBballIQ(1) + Int((oPlayer.GetBballIQ(2) - oPlayer.GetBballIQ(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetBlock(CInt(oPlayer.GetBlock(1) + Int((oPlayer.GetBlock(2) - oPlayer.GetBlock(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetDefender(CInt(oPlayer.GetDefender(1) + Int((oPlayer.GetDefender(2) - oPlayer.GetDefender(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetDiscipline(CInt(oPlayer.GetDiscipline(1) + Int((oPlayer.GetDiscipline(2) - oPlayer.GetDiscipline(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetDrawFoul(CInt(oPlayer.GetDrawFoul(1) + Int((oPlayer.GetDrawFoul(2) - oPlayer.GetDrawFoul(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetDReb(CInt(oPlayer.GetDReb(1) + Int((oPlayer.GetDReb(2) - oPlayer.GetDReb(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetFG_COR(CInt(oPlayer.GetFG_COR(1) + Int((oPlayer.GetFG_COR(2) - oPlayer.GetFG_COR(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetFG_ATB(CInt(oPlayer.GetFG_ATB(1) + Int((oPlayer.GetFG_ATB(2) - oPlayer.GetFG_ATB(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetFG_RA(CInt(oPlayer.GetFG_RA(1) + Int((oPlayer.GetFG_RA(2) - oPlayer.GetFG_RA(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetFG_ITP(CInt(oPlayer.GetFG_ITP(1) + Int((oPlayer.GetFG_ITP(2) - oPlayer.GetFG_ITP(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetFG_MID(CInt(oPlayer.GetFG_MID(1) + Int((oPlayer.GetFG_MID(2) - oPlayer.GetFG_MID(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetFT(CInt(oPlayer.GetFT(1) + Int((oPlayer.GetFT(2) - oPlayer.GetFT(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetHandling(CInt(oPlayer.GetHandling(1) + Int((oPlayer.GetHandling(2) - oPlayer.GetHandling(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetOReb(CInt(oPlayer.GetOReb(1) + Int((oPlayer.GetOReb(2) - oPlayer.GetOReb(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetPassing(CInt(oPlayer.GetPassing(1) + Int((oPlayer.GetPassing(2) - oPlayer.GetPassing(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetScoring(CInt(oPlayer.GetScoring(1) + Int((oPlayer.GetScoring(2) - oPlayer.GetScoring(1)) * (Dev / 100) / 3)), 1)
                    oPlayer.SetSteal(CInt(oPlayer.GetSteal(1) + Int((oPlayer.GetSteal(2) - oPlayer.GetSteal(1)) * (Dev / 100) / 3)), 1)

                End If

                ' Credits are recomputed for every player that passed the outer test, even when
                ' growth was skipped.
                Cred = CalcCredits(i)
                oPlayer.Credits = Cred

            End If

            oPlayer = Nothing
        Next i

        'Add boost to very young players who had a "boom year"
        If League.GameDate = 273 Then
            ' This whole pass, including the rookie work nested below, runs only when
            ' League.GameDate equals exactly 273.
            For i = 1 To PlayerList.Count
                oPlayer = PlayerList.Item(i)

                ' Slot 2 is raised here, so this boost only feeds into slot 1 through later runs
                ' of the growth loop above.
                If oPlayer.GetExperience(1) = 0 And oPlayer.BoomYear >= 1 And oPlayer.TeamID > 0 And oPlayer.TeamID <= League.NumTeams Then
                    oPlayer.SetScoring(oPlayer.GetScoring(2) + 10, 2)

                    ' Positions 3 and below gain passing, and higher positions gain defensive
                    ' rebounding.
                    If oPlayer.Position <= 3 Then
                        oPlayer.SetPassing(oPlayer.GetPassing(2) + 5, 2)
                    Else
                        oPlayer.SetDReb(oPlayer.GetDReb(2) + 5, 2)
                    End If

                    ' Each slot 2 value is clamped to 100 after the raise.
                    If oPlayer.GetScoring(2) > 100 Then oPlayer.SetScoring(100, 2)
                    If oPlayer.GetPassing(2) > 100 Then oPlayer.SetPassing(100, 2)
                    If oPlayer.GetDReb(2) > 100 Then oPlayer.SetDReb(100, 2)

                End If

                oPlayer = Nothing
            Next i

            ' Rookies are developed and priced here only when outside rookies are turned off.
            If League.UseOutsideRookies = False Then
                For i = 1 To RookieList.Count
                    Dim DevRngMo As Integer
                    Dim Temp As Double

                    ' Int(Rnd() * 20 - 5) gives an integer from -5 to 14, which is used as a
                    ' percentage added to the growth fraction.
                    DevRngMo = CInt(Int(Rnd() * 20 - 5))

                    Dim oRookie As clsRookie = RookieList.Item(i)
                    ' Each rookie rating closes 0.1 + 0.05 * Experience + DevRngMo/100 of its gap.
                    ' For example, Experience 2 and DevRngMo 5 give 0.25, so 40 heading toward 80
                    ' becomes 50. One roll is shared by all seventeen ratings.
                    oRookie.SetFG_COR(CInt(oRookie.GetFG_COR(1) + Int((oRookie.GetFG_COR(2) - oRookie.GetFG_COR(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetFG_ATB(CInt(oRookie.GetFG_ATB(1) + Int((oRookie.GetFG_ATB(2) - oRookie.GetFG_ATB(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetFG_RA(CInt(oRookie.GetFG_RA(1) + Int((oRookie.GetFG_RA(2) - oRookie.GetFG_RA(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetFG_ITP(CInt(oRookie.GetFG_ITP(1) + Int((oRookie.GetFG_ITP(2) - oRookie.GetFG_ITP(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetFG_MID(CInt(oRookie.GetFG_MID(1) + Int((oRookie.GetFG_MID(2) - oRookie.GetFG_MID(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetFT(CInt(oRookie.GetFT(1) + Int((oRookie.GetFT(2) - oRookie.GetFT(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetScoring(CInt(oRookie.GetScoring(1) + Int((oRookie.GetScoring(2) - oRookie.GetScoring(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetPassing(CInt(oRookie.GetPassing(1) + Int((oRookie.GetPassing(2) - oRookie.GetPassing(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetHandling(CInt(oRookie.GetHandling(1) + Int((oRookie.GetHandling(2) - oRookie.GetHandling(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetOReb(CInt(oRookie.GetOReb(1) + Int((oRookie.GetOReb(2) - oRookie.GetOReb(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetDReb(CInt(oRookie.GetDReb(1) + Int((oRookie.GetDReb(2) - oRookie.GetDReb(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetBlock(CInt(oRookie.GetBlock(1) + Int((oRookie.GetBlock(2) - oRookie.GetBlock(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetSteal(CInt(oRookie.GetSteal(1) + Int((oRookie.GetSteal(2) - oRookie.GetSteal(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetDefender(CInt(oRookie.GetDefender(1) + Int((oRookie.GetDefender(2) - oRookie.GetDefender(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetDiscipline(CInt(oRookie.GetDiscipline(1) + Int((oRookie.GetDiscipline(2) - oRookie.GetDiscipline(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetDrawFoul(CInt(oRookie.GetDrawFoul(1) + Int((oRookie.GetDrawFoul(2) - oRookie.GetDrawFoul(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)
                    oRookie.SetBballIQ(CInt(oRookie.GetBballIQ(1) + Int((oRookie.GetBballIQ(2) - oRookie.GetBballIQ(1)) * (0.1 + 0.05 * oRookie.Experience + DevRngMo / 100))), 1)

                    'Generate & set CURRENT credits value.
                    'Assume 1/4 avg overall growth of peak attribute values.
                    Cred = 0
                    ' A new roll from -10 to 9 is used as a percentage adjustment to the final
                    ' credits below.
                    DevRngMo = CInt(Int(Rnd() * 20) - 10)

                    ' Temp scales the scoring slot 2 value, so a value of 60 gives 10.
                    Temp = (oRookie.GetScoring(2) - 20) / 4

                    ' FTMod becomes the drive-shot share of the four shot preferences as a whole
                    ' percent, so 20 out of a total of 80 gives 25. It is 0 when the drive-shot
                    ' preference is not positive.
                    If oRookie.GetPrefDriveShot(1) > 0 And oRookie.GetPrefDriveShot(1) + oRookie.GetPrefPostUp(1) + oRookie.GetPrefPullUp(1) + oRookie.GetPrefCS(1) > 0 Then
                        FTMod = oRookie.GetPrefDriveShot(1) / (oRookie.GetPrefDriveShot(1) + oRookie.GetPrefPostUp(1) + oRookie.GetPrefPullUp(1) + oRookie.GetPrefCS(1))
                        FTMod = Int(FTMod * 100)
                    Else
                        FTMod = 0
                    End If

                    ' DevMod weights each zone's slot 1 shooting by its location value. FTMod
                    ' shifts weight from above-the-break to the paint, where the RA and ITP values
                    ' are averaged.
                    DevMod = ((oRookie.GetFG_RA(1) + oRookie.GetFG_ITP(1)) / 200) * (oRookie.GetLocPaint(1) + FTMod) _
                        + (oRookie.GetFG_MID(1) / 100) * oRookie.GetLocMidrange(1) _
                        + (oRookie.GetFG_COR(1) / 100) * oRookie.GetLocCorner(1) _
                        + (oRookie.GetFG_ATB(1) / 100) * (oRookie.GetLocATB(1) - FTMod)

                    Dim ScDevPot As Double
                    Dim PaDevPot As Double
                    Dim ReDevPot As Double
                    Dim BkDevPot As Double
                    Dim StDevPot As Double

                    ' Each potential term maps slot 2 linearly so that 30 gives 0 and 100 gives
                    ' the full weight. For example, scoring 72 gives (42/70) * 30 = 18, and values
                    ' below 30 give negative terms.
                    ScDevPot = ((oRookie.GetScoring(2) - 30) / 70) * 30
                    PaDevPot = ((oRookie.GetPassing(2) - 30) / 70) * 11
                    ReDevPot = ((oRookie.GetOReb(2) - 30) / 70) * 4.5 + ((oRookie.GetDReb(2) - 30) / 70) * 11
                    BkDevPot = ((oRookie.GetBlock(2) - 30) / 70) * 3.5
                    StDevPot = ((oRookie.GetSteal(2) - 30) / 70) * 2.5

                    Dim HnDevPot As Double
                    Dim FTDevPot As Double
                    Dim DeDevPot As Double

                    ' Handling divides the passing term: handling 99 makes the divisor 4.5, so a
                    ' passing term of 11 gives about 2.44, which is subtracted.
                    HnDevPot = PaDevPot / ((oRookie.GetHandling(2) - 29) / 70 * 4.5)
                    ' This term grows as free-throw shooting gets worse. FT 70, scoring 70 and
                    ' DrawFoul 50 give 0.3 * (3 + 11) = 4.2.
                    FTDevPot = (((100 - oRookie.GetFT(1)) / 100) * ((oRookie.GetScoring(2) - 20) * 0.06 + oRookie.GetDrawFoul(1) * 0.22))
                    ' Higher DevMod shrinks this penalty, and when DevMod exceeds 1 the penalty
                    ' turns into a gain.
                    DeDevPot = (1 - DevMod) * Temp

                    ' A flat 150 is added for defender slot 2 values of 85 or more, after the
                    ' scaling by 82.
                    If oRookie.GetDefender(2) >= 85 Then
                        VetBon = 150
                    Else
                        VetBon = 0
                    End If

                    ' The positive terms minus the three penalties are multiplied by 82, floored,
                    ' and then VetBon is added. A net of 5.0 gives 410, or 560 with the bonus.
                    Cred = CInt(Int((ScDevPot + PaDevPot + ReDevPot + StDevPot + BkDevPot - HnDevPot - FTDevPot - DeDevPot) * 82) + VetBon)

                    ' The roll scales the result, so -10 turns 560 into 504.
                    Cred = CInt(Int(Cred * (1 + DevRngMo / 100)))

                    ' Credits are kept at 1 or more, so a negative estimate still ends up
                    ' positive.
                    If Cred <= 0 Then Cred = 1
                    oRookie.Credits = Cred
                    oRookie = Nothing
                Next i
            End If


        End If


        ' This runs on every call, after the player pass and any date-273 work.
        SetDisplayedRatings(False)

    End Sub

End Module
