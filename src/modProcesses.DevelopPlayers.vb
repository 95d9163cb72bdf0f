Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modProcesses
    ''' <summary>
    ''' Yearly growth pass. It raises each young player's current ratings toward potential and
    ''' recalculates credits. On one game date it also boosts boom-year first-year players'
    ''' potential and, when outside rookies are off, grows and prices the rookie pool.
    ''' </summary>
    Public Sub DevelopPlayers()
        Dim i, Dev, Cred As Integer
        Dim FTMod As Double
        Dim DevMod As Double
        Dim VetBon As Integer
        Dim pkick As clsPlayer

        For i = 1 To PlayerList.Count
            pkick = PlayerList.Item(i)

            ' Only players with fewer than 5 combined years in both experience slots are handled.
            ' Those matching no branch below keep Dev at 0 and get no growth, but their credits
            ' are still recalculated.
            If pkick.GetExperience(1) + pkick.GetExperience(2) < 5 And pkick.TeamID <= 136 Then

                Dev = 0

                ' And binds tighter than Or, so this reads as teams 1 to 32 or teams 65 to 136.
                If pkick.TeamID > 0 And pkick.TeamID <= 32 _
                    Or pkick.TeamID >= 65 And pkick.TeamID <= 136 Then
                    Dev = 30

                    ' Boom is checked first, so a player flagged for both boom and bust gets only
                    ' the boom bonus.
                    If pkick.BoomYear >= 1 Then
                        Dev = Dev + 40
                    ElseIf pkick.BustYear >= 1 Then
                        Dev = Dev - 30
                    End If

                    ' This adds 10 per year in the first experience slot: 0 years adds 0, 2 years
                    ' adds 20.
                    Dev = Dev + (10 * (pkick.GetExperience(1) - 1) + 10)

                    ' CurrentStatsList is read at the same index as PlayerList, so both lists must
                    ' stay in the same order.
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

                    If pkick.WorkEthic >= 80 Then
                        Dev = Dev + 5
                    ElseIf pkick.WorkEthic >= 60 Then
                        Dev = Dev + 3
                    ElseIf pkick.WorkEthic >= 40 Then
                        Dev = Dev + 0
                    ElseIf pkick.WorkEthic >= 20 Then
                        Dev = Dev - 3
                    Else
                        Dev = Dev - 5
                    End If

                    ' Example: team 5, boom, 1 year, 22 MPG, work ethic 85, coach rating 80 gives
                    ' 30+40+10+8+5+3 = 96.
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

                ElseIf pkick.TeamID >= 33 And pkick.TeamID <= 64 Then
                    ' Teams 33 to 64 start lower, get smaller boom and bust swings, and have no
                    ' experience or minutes term.
                    Dev = 10

                    If pkick.BoomYear >= 1 Then
                        Dev = Dev + 15
                    ElseIf pkick.BustYear >= 1 Then
                        Dev = Dev - 15
                    End If

                    If pkick.WorkEthic >= 80 Then
                        Dev = Dev + 5
                    ElseIf pkick.WorkEthic >= 60 Then
                        Dev = Dev + 3
                    ElseIf pkick.WorkEthic >= 40 Then
                        Dev = Dev + 0
                    ElseIf pkick.WorkEthic >= 20 Then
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

                ElseIf pkick.TeamID = 0 And pkick.RightsHeld > 0 And pkick.Age <= 27 Then
                    Dev = 10

                    If pkick.BoomYear >= 1 Then
                        Dev = Dev + 15
                    ElseIf pkick.BustYear >= 1 Then
                        Dev = Dev - 15
                    End If

                    If pkick.WorkEthic >= 80 Then
                        Dev = Dev + 5
                    ElseIf pkick.WorkEthic >= 60 Then
                        Dev = Dev + 3
                    ElseIf pkick.WorkEthic >= 40 Then
                        Dev = Dev + 0
                    ElseIf pkick.WorkEthic >= 20 Then
                        Dev = Dev - 3
                    Else
                        Dev = Dev - 5
                    End If

                    ' Int(Rnd() * 11) is 0 to 10, so this adds an integer from -5 to 5 to Dev.
                    Dev = Dev + CInt(Int(Rnd() * 11) - 5)


                End If

                ' Zero or negative Dev leaves ratings unchanged; it never lowers them.
                If Dev > 0 Then
                    If Dev > 100 Then Dev = 100 'Prevents overgrowth
                    ' With Dev capped at 100, each rating moves at most a third of its gap to
                    ' potential. Example: current 50, potential 80, Dev 60 gives 50 + Int(30 * 0.6
                    ' / 3) = 56. A current value above potential moves down, since Int floors
                    ' negative values.
                    pkick.SetBballIQ(CInt(pkick.GetBballIQ(1) + Int((pkick.GetBballIQ(2) - pkick.GetBballIQ(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetBlock(CInt(pkick.GetBlock(1) + Int((pkick.GetBlock(2) - pkick.GetBlock(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetDefender(CInt(pkick.GetDefender(1) + Int((pkick.GetDefender(2) - pkick.GetDefender(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetDiscipline(CInt(pkick.GetDiscipline(1) + Int((pkick.GetDiscipline(2) - pkick.GetDiscipline(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetDrawFoul(CInt(pkick.GetDrawFoul(1) + Int((pkick.GetDrawFoul(2) - pkick.GetDrawFoul(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetDReb(CInt(pkick.GetDReb(1) + Int((pkick.GetDReb(2) - pkick.GetDReb(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetFG_COR(CInt(pkick.GetFG_COR(1) + Int((pkick.GetFG_COR(2) - pkick.GetFG_COR(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetFG_ATB(CInt(pkick.GetFG_ATB(1) + Int((pkick.GetFG_ATB(2) - pkick.GetFG_ATB(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetFG_RA(CInt(pkick.GetFG_RA(1) + Int((pkick.GetFG_RA(2) - pkick.GetFG_RA(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetFG_ITP(CInt(pkick.GetFG_ITP(1) + Int((pkick.GetFG_ITP(2) - pkick.GetFG_ITP(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetFG_MID(CInt(pkick.GetFG_MID(1) + Int((pkick.GetFG_MID(2) - pkick.GetFG_MID(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetFT(CInt(pkick.GetFT(1) + Int((pkick.GetFT(2) - pkick.GetFT(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetHandling(CInt(pkick.GetHandling(1) + Int((pkick.GetHandling(2) - pkick.GetHandling(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetOReb(CInt(pkick.GetOReb(1) + Int((pkick.GetOReb(2) - pkick.GetOReb(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetPassing(CInt(pkick.GetPassing(1) + Int((pkick.GetPassing(2) - pkick.GetPassing(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetScoring(CInt(pkick.GetScoring(1) + Int((pkick.GetScoring(2) - pkick.GetScoring(1)) * (Dev / 100) / 3)), 1)
                    pkick.SetSteal(CInt(pkick.GetSteal(1) + Int((pkick.GetSteal(2) - pkick.GetSteal(1)) * (Dev / 100) / 3)), 1)

                End If

                ' Credits are computed after growth, so they use the updated ratings.
                Cred = CalcCredits(i)
                pkick.Credits = Cred

            End If

            pkick = Nothing
        Next i

        'Add boost to very young players who had a "boom year"
        If League.GameDate = 273 Then
            For i = 1 To PlayerList.Count
                pkick = PlayerList.Item(i)

                ' Only first-year players on a team from 1 to NumTeams qualify. The boost goes to
                ' potential (slot 2), not current ratings.
                If pkick.GetExperience(1) = 0 And pkick.BoomYear >= 1 And pkick.TeamID > 0 And pkick.TeamID <= League.NumTeams Then
                    pkick.SetScoring(pkick.GetScoring(2) + 10, 2)

                    If pkick.Position <= 3 Then
                        pkick.SetPassing(pkick.GetPassing(2) + 5, 2)
                    Else
                        pkick.SetDReb(pkick.GetDReb(2) + 5, 2)
                    End If

                    ' All three potentials are clamped to 100 after the additions.
                    If pkick.GetScoring(2) > 100 Then pkick.SetScoring(100, 2)
                    If pkick.GetPassing(2) > 100 Then pkick.SetPassing(100, 2)
                    If pkick.GetDReb(2) > 100 Then pkick.SetDReb(100, 2)

                End If

                pkick = Nothing
            Next i

            If League.UseOutsideRookies = False Then
                For i = 1 To RookieList.Count
                    Dim DevRngMo As Integer
                    Dim Temp As Double

                    ' Rnd() * 20 - 5 floored gives -5 to 14. One draw is shared by every rating of
                    ' this rookie.
                    DevRngMo = CInt(Int(Rnd() * 20 - 5))

                    Dim pkick1 As clsRookie = RookieList.Item(i)
                    ' The growth fraction is 0.1 + 0.05 * Experience + DevRngMo / 100. Example:
                    ' Experience 2, DevRngMo 5 gives 0.25, so current 40 and potential 80 become
                    ' 50.
                    pkick1.SetFG_COR(CInt(pkick1.GetFG_COR(1) + Int((pkick1.GetFG_COR(2) - pkick1.GetFG_COR(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetFG_ATB(CInt(pkick1.GetFG_ATB(1) + Int((pkick1.GetFG_ATB(2) - pkick1.GetFG_ATB(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetFG_RA(CInt(pkick1.GetFG_RA(1) + Int((pkick1.GetFG_RA(2) - pkick1.GetFG_RA(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetFG_ITP(CInt(pkick1.GetFG_ITP(1) + Int((pkick1.GetFG_ITP(2) - pkick1.GetFG_ITP(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetFG_MID(CInt(pkick1.GetFG_MID(1) + Int((pkick1.GetFG_MID(2) - pkick1.GetFG_MID(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetFT(CInt(pkick1.GetFT(1) + Int((pkick1.GetFT(2) - pkick1.GetFT(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetScoring(CInt(pkick1.GetScoring(1) + Int((pkick1.GetScoring(2) - pkick1.GetScoring(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetPassing(CInt(pkick1.GetPassing(1) + Int((pkick1.GetPassing(2) - pkick1.GetPassing(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetHandling(CInt(pkick1.GetHandling(1) + Int((pkick1.GetHandling(2) - pkick1.GetHandling(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetOReb(CInt(pkick1.GetOReb(1) + Int((pkick1.GetOReb(2) - pkick1.GetOReb(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetDReb(CInt(pkick1.GetDReb(1) + Int((pkick1.GetDReb(2) - pkick1.GetDReb(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetBlock(CInt(pkick1.GetBlock(1) + Int((pkick1.GetBlock(2) - pkick1.GetBlock(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetSteal(CInt(pkick1.GetSteal(1) + Int((pkick1.GetSteal(2) - pkick1.GetSteal(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetDefender(CInt(pkick1.GetDefender(1) + Int((pkick1.GetDefender(2) - pkick1.GetDefender(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetDiscipline(CInt(pkick1.GetDiscipline(1) + Int((pkick1.GetDiscipline(2) - pkick1.GetDiscipline(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetDrawFoul(CInt(pkick1.GetDrawFoul(1) + Int((pkick1.GetDrawFoul(2) - pkick1.GetDrawFoul(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)
                    pkick1.SetBballIQ(CInt(pkick1.GetBballIQ(1) + Int((pkick1.GetBballIQ(2) - pkick1.GetBballIQ(1)) * (0.1 + 0.05 * pkick1.Experience + DevRngMo / 100))), 1)

                    'Generate & set CURRENT credits value.
                    'Assume 1/4 avg overall growth of peak attribute values.
                    Cred = 0
                    ' This is a new draw for credits, from -10 to 9. It later scales credits by up
                    ' to about 10 percent either way.
                    DevRngMo = CInt(Int(Rnd() * 20) - 10)

                    ' Example: scoring potential 80 gives 15.
                    Temp = (pkick1.GetScoring(2) - 20) / 4

                    ' This is the drive share of all shot preferences as a whole percent. It is
                    ' set only when the sum is positive, so the division never sees zero.
                    If pkick1.GetPrefDriveShot(1) > 0 And pkick1.GetPrefDriveShot(1) + pkick1.GetPrefPostUp(1) + pkick1.GetPrefPullUp(1) + pkick1.GetPrefCS(1) > 0 Then
                        FTMod = pkick1.GetPrefDriveShot(1) / (pkick1.GetPrefDriveShot(1) + pkick1.GetPrefPostUp(1) + pkick1.GetPrefPullUp(1) + pkick1.GetPrefCS(1))
                        FTMod = Int(FTMod * 100)
                    Else
                        FTMod = 0
                    End If

                    ' The paint term uses the average of FG_RA and FG_ITP. The drive share is
                    ' added to the paint weight and taken from the ATB weight.
                    DevMod = ((pkick1.GetFG_RA(1) + pkick1.GetFG_ITP(1)) / 200) * (pkick1.GetLocPaint(1) + FTMod) _
                        + (pkick1.GetFG_MID(1) / 100) * pkick1.GetLocMidrange(1) _
                        + (pkick1.GetFG_COR(1) / 100) * pkick1.GetLocCorner(1) _
                        + (pkick1.GetFG_ATB(1) / 100) * (pkick1.GetLocATB(1) - FTMod)

                    Dim ScDevPot As Double
                    Dim PaDevPot As Double
                    Dim ReDevPot As Double
                    Dim BkDevPot As Double
                    Dim StDevPot As Double

                    ' (potential - 30) / 70 maps 30 to 0 and 100 to 1 before weighting. Example:
                    ' scoring potential 65 gives 0.5 * 30 = 15.
                    ScDevPot = ((pkick1.GetScoring(2) - 30) / 70) * 30
                    PaDevPot = ((pkick1.GetPassing(2) - 30) / 70) * 11
                    ReDevPot = ((pkick1.GetOReb(2) - 30) / 70) * 4.5 + ((pkick1.GetDReb(2) - 30) / 70) * 11
                    BkDevPot = ((pkick1.GetBlock(2) - 30) / 70) * 3.5
                    StDevPot = ((pkick1.GetSteal(2) - 30) / 70) * 2.5

                    Dim HnDevPot As Double
                    Dim FTDevPot As Double
                    Dim DeDevPot As Double

                    ' Example: handling potential 99 gives a divisor of 4.5, so this is PaDevPot /
                    ' 4.5.
                    HnDevPot = PaDevPot / ((pkick1.GetHandling(2) - 29) / 70 * 4.5)
                    ' This is scaled by the missed free-throw share. Example: FT 70, scoring
                    ' potential 70, draw foul 50 gives 0.3 * (3 + 11) = 4.2.
                    FTDevPot = (((100 - pkick1.GetFT(1)) / 100) * ((pkick1.GetScoring(2) - 20) * 0.06 + pkick1.GetDrawFoul(1) * 0.22))
                    DeDevPot = (1 - DevMod) * Temp

                    If pkick1.GetDefender(2) >= 85 Then
                        VetBon = 150
                    Else
                        VetBon = 0
                    End If

                    ' The 150 defender bonus is added after the sum is multiplied by 82, so it is
                    ' not scaled.
                    Cred = CInt(Int((ScDevPot + PaDevPot + ReDevPot + StDevPot + BkDevPot - HnDevPot - FTDevPot - DeDevPot) * 82) + VetBon)

                    Cred = CInt(Int(Cred * (1 + DevRngMo / 100)))

                    ' Rookie credits are never below 1.
                    If Cred <= 0 Then Cred = 1
                    pkick1.Credits = Cred
                    pkick1 = Nothing
                Next i
            End If


        End If


        ' Called once, after every rating change in this routine.
        SetDisplayedRatings(False)

    End Sub

End Module
