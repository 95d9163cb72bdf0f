' Runs the training camp step for the whole league. First, for each player in PlayerList, it
' adjusts attitude towards the coach, weight and endurance, and may roll a camp injury. Then, for
' younger players with little experience, it moves current ratings toward their potential using a
' credit score built from experience, boom/bust years, work ethic, the coach's development rating
' and the team's camp allocations. Team settings are read from TeamList and coach data from
' NonPlayerList, and every change is written straight back onto the player objects while one HTML
' summary string collects the changes for the loaded user's team. After all players are done, each
' team's strategy and roster setup are refreshed, displayed ratings and guides are rebuilt, the
' date is advanced, and the summary is either shown on the current page or the UI navigates to the
' user's home page.
Imports System.Data.SQLite
Imports ElectricUI

Partial Module modProcesses
    ''' <summary>
    ''' bFromPage decides the ending: True writes the collected results into the #tcresultstext
    ''' element of the page already open, False discards them and navigates to the dashboard, office
    ''' or commissioner page.
    ''' </summary>
    Public Sub RunTC(ByVal bFromPage As Boolean)
        Dim i As Integer
        ' One CRosterSetup instance is reused for every team in the loop after the player pass,
        ' with Initialize(i, True) called once per team index.
        Dim tmpRoster As New CRosterSetup
        ' Credits is shared scratch space: each rating below restarts it from PredATTC + Plus so
        ' one drill's allocation never leaks into the next, and near the end it is overwritten
        ' with CalcCredits on a completely different scale for playing time.
        Dim Credits As Integer
        ' PredATTC holds the player's base credit (experience, boom/bust, work ethic, coach)
        ' before the scrimmage and drill modifiers are applied.
        Dim PredATTC As Integer
        ' HS, CY, EValue, PH, sIR, sInjMult and sMult are only scratch values for the endurance
        ' formula; each is recomputed inside whichever endurance branch runs, so nothing carries
        ' over from the previous player.
        Dim HS As Integer
        Dim CY As Double
        ' Plus is the team scrimmage modifier, computed once per player and added to PredATTC
        ' before every rating.
        Dim Plus As Integer
        Dim EValue As Double
        Dim PH As Double
        ' IV is the injury verdict for this player and IR the roll range; a larger IR makes a camp
        ' injury less likely.
        Dim IV As Boolean
        Dim IR As Integer
        Dim sInjMult As Double
        Dim sMult As Double
        ' sStaffMult scales IR by the team's TrainingStaff level, so a better staff widens the
        ' range and lowers the injury chance.
        Dim sStaffMult As Double
        Dim sIR As Double
        ' Marks the current player as belonging to the loaded user's team; every line appended to
        ' results is gated on this flag.
        Dim bTeamInjury As Boolean
        ' HTML fragments built with <b>, <br> and icon tags, shown only when bFromPage is True.
        Dim results As String = ""
        ' currValue and newerValue bracket each rating update so the size of the change can be
        ' reported with one or two arrows.
        Dim currValue As Integer
        Dim newerValue As Integer

        ' Called before any player is processed, so the loop reads the camp settings as they stand
        ' after this call.
        Call CorrectTCSettings()

        'Update training camp and finalize effects for TC
        For i = 1 To PlayerList.Count
            ' Reset per player so results lines are only written for players on the user's team.
            bTeamInjury = False
            With PlayerList.Item(i)
                ' In VB And binds tighter than Or, so this reads as TeamID 1 to 32, or TeamID 65
                ' to 136 while IgnoreForeign is False; only those players get attitude, weight,
                ' endurance and injury processing.
                If .TeamID > 0 And .TeamID <= 32 Or .TeamID > 64 And .TeamID <= 136 And League.IgnoreForeign = False Then
                    'Changes for Attitude Towards Coach/Team
                    If UserLoaded > 0 Then
                        ' NonPlayerList.Item(UserLoaded) is the loaded user's record; a matching
                        ' TeamID opens a bold heading with this player's position and name in the
                        ' results.
                        If .TeamID = NonPlayerList.Item(UserLoaded).TeamID Then
                            bTeamInjury = True
                            results = results & "<b>" & ConvertPosition(.Position) & " " & .GetFirstName() & " " & .GetLastName() & "</b><br>"
                        End If
                    End If
                    ' Players aged 32 or more, or with WorkEthic of 40 or less, react worse to
                    ' less free time: 15 or more gives +1 (only while AttitudeC is at most 99), 10
                    ' gives -1, 5 gives -3 and 0 gives -5. Any other TC_FreeTime value, such as 7,
                    ' leaves attitude unchanged.
                    If .Age >= 32 Or .WorkEthic <= 40 Then
                        If .TC_FreeTime >= 15 And .AttitudeC <= 99 Then
                            .AttitudeC = .AttitudeC + 1
                            If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Attitude Towards Coach" & "<br>"
                        ElseIf .TC_FreeTime = 10 Then
                            .AttitudeC = .AttitudeC - 1
                            If bTeamInjury Then results = results & "<i class='level down alternate red icon'></i> " & "Attitude Towards Coach" & "<br>"
                        ElseIf .TC_FreeTime = 5 Then
                            .AttitudeC = .AttitudeC - 3
                            If bTeamInjury Then results = results & "<i class='level down alternate red icon'></i><i class='level down alternate red icon'></i> " & "Attitude Towards Coach" & "<br>"
                        ElseIf .TC_FreeTime = 0 Then
                            .AttitudeC = .AttitudeC - 5
                            If bTeamInjury Then results = results & "<i class='level down alternate red icon'></i><i class='level down alternate red icon'></i> " & "Attitude Towards Coach" & "<br>"
                        End If
                    Else
                        ' All other players gain more and lose less: +2 at 15 or more, +1 at 10,
                        ' nothing at 5 and -1 at 0. A player at 99 can reach 101 here, which the
                        ' clamp below brings back to 100.
                        If .TC_FreeTime >= 15 And .AttitudeC <= 99 Then
                            .AttitudeC = .AttitudeC + 2
                            If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Attitude Towards Coach" & "<br>"
                        ElseIf .TC_FreeTime = 10 Then
                            .AttitudeC = .AttitudeC + 1
                            If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Attitude Towards Coach" & "<br>"
                        ElseIf .TC_FreeTime = 5 Then
                            .AttitudeC = .AttitudeC
                        ElseIf .TC_FreeTime = 0 Then
                            .AttitudeC = .AttitudeC - 1
                            If bTeamInjury Then results = results & "<i class='level down alternate red icon'></i> " & "Attitude Towards Coach" & "<br>"
                        End If
                    End If
                    ' Keeps AttitudeC within 0 to 100 after either branch, e.g. 2 minus 5 becomes
                    ' 0 instead of -3.
                    If .AttitudeC > 100 Then
                        .AttitudeC = 100
                    ElseIf .AttitudeC < 0 Then
                        .AttitudeC = 0
                    End If
                    'Changes for Weight
                    If .WorkEthic < 40 Then
                        ' Weight is set by three bands: WorkEthic below 40, WorkEthic 40 or more
                        ' at 275 lb or above, and WorkEthic 40 or more below 275. Heavy weight
                        ' training lowers weight and little or none raises it; the size of each
                        ' step depends on the band.
                        If .TC_WeightTrain >= 20 Then
                            .Weight = .Weight - RandomRange(3, 5)
                        ElseIf .TC_WeightTrain = 15 Then
                            .Weight = .Weight - RandomRange(1, 5)
                        ElseIf .TC_WeightTrain = 10 Then
                            .Weight = .Weight
                        ElseIf .TC_WeightTrain = 5 Then
                            .Weight = .Weight + RandomRange(1, 5)
                        ElseIf .TC_WeightTrain = 0 Then
                            .Weight = .Weight + RandomRange(1, 15)
                        End If
                    ' A heavier, harder-working player loses the most with 20 or more (5 to 10)
                    ' but can gain up to 20 with no weight training, and 5 or 10 leave weight
                    ' unchanged.
                    ElseIf .WorkEthic >= 40 And .Weight >= 275 Then
                        If .TC_WeightTrain >= 20 Then
                            .Weight = .Weight - RandomRange(5, 10)
                        ElseIf .TC_WeightTrain = 15 Then
                            .Weight = .Weight - RandomRange(1, 5)
                        ElseIf .TC_WeightTrain = 10 Then
                            .Weight = .Weight
                        ElseIf .TC_WeightTrain = 5 Then
                            .Weight = .Weight
                        ElseIf .TC_WeightTrain = 0 Then
                            .Weight = .Weight + RandomRange(1, 20)
                        End If
                    ' Lighter, harder-working players lose 3 to 7 or 3 to 5 and gain at most 10.
                    ' Weight is set before endurance because CY below reads the new weight.
                    ElseIf .WorkEthic >= 40 And .Weight < 275 Then
                        If .TC_WeightTrain >= 20 Then
                            .Weight = .Weight - RandomRange(3, 7)
                        ElseIf .TC_WeightTrain = 15 Then
                            .Weight = .Weight - RandomRange(3, 5)
                        ElseIf .TC_WeightTrain = 10 Then
                            .Weight = .Weight
                        ElseIf .TC_WeightTrain = 5 Then
                            .Weight = .Weight
                        ElseIf .TC_WeightTrain = 0 Then
                            .Weight = .Weight + RandomRange(1, 10)
                        End If
                    End If
                    ' Endurance is recomputed from scratch from age and weight for players with at
                    ' most one year of experience (GetExperience(1)). Worked example, Age 22 and
                    ' Weight 265: PH is about 1.854, EValue about 4.136, sIR about 1.350, sInjMult
                    ' about 5.987, sMult about 0.506 and CY 0, so Endurance = Int(100 - 5.990 *
                    ' 1.350 - 5.987 + 0.506) = Int(86.43) = 86.
                    If .GetExperience(1) <= 1 Then
                        PH = ((.Age - 18) / 18) * (.Age / 29) * 11
                        EValue = ((40 - .Age) / 18) * (26 / .Age) * 3.5
                        sIR = (PH / 11) + (EValue / 3.5)
                        sInjMult = ((EValue - 1) * (21 / .Age)) * 2
                        sMult = 3 * (PH / 11)
                        ' CY charges weight above 265 and credits weight below it, e.g. 295 lb
                        ' gives 30 / 265 * 10, about 1.13 endurance points lost.
                        CY = (.Weight - 265) / 265 * 10
                        .Endurance = Int(100 - (PH + EValue) * sIR - sInjMult + sMult - CY)
                    Else
                        ' HS is Age + experience unless that sum passes 28, in which case it falls
                        ' back to plain Age, e.g. Age 24 with 3 years gives 27 but Age 27 with 3
                        ' years gives 27, not 30.
                        If .Age + .GetExperience(1) > 28 Then
                            HS = .Age
                        Else
                            HS = .Age + .GetExperience(1)
                        End If
                        ' The veteran formula has the same shape as the first-year one but uses 12
                        ' and 1.5 as coefficients and HS in place of Age.
                        PH = ((HS - 18) / 18) * (HS / 29) * 12
                        EValue = ((40 - HS) / 18) * (26 / HS) * 1.5
                        sIR = (PH / 12) + (EValue / 1.5)
                        sInjMult = ((EValue - 1) * (21 / HS)) * 2
                        sMult = 3 * (PH / 12)
                        CY = (.Weight - 265) / 265 * 10
                        .Endurance = Int(100 - (PH + EValue) * sIR - sInjMult + sMult - CY)
                    End If
                    ' The team running allocation then shifts the computed endurance by +2, +1, 0
                    ' or -2. TeamList must hold an entry for every TeamID that passed the filter
                    ' above, including 65 to 136.
                    If TeamList.Item(.TeamID).TC_Team_Running >= 15 Then
                        .Endurance = .Endurance + 2
                        If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Endurance" & "<br>"
                    ElseIf TeamList.Item(.TeamID).TC_Team_Running = 10 Then
                        .Endurance = .Endurance + 1
                        If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Endurance" & "<br>"
                    ElseIf TeamList.Item(.TeamID).TC_Team_Running = 5 Then
                        .Endurance = .Endurance
                    ElseIf TeamList.Item(.TeamID).TC_Team_Running = 0 Then
                        .Endurance = .Endurance - 2
                        If bTeamInjury Then results = results & "<i class='level down alternate red icon'></i><i class='level down alternate red icon'></i> " & "Endurance" & "<br>"
                    End If
                    ' Endurance is only capped at 99 here; no lower limit is applied.
                    If .Endurance > 99 Then
                        .Endurance = 99
                    End If
                    'Changes for Summer Injuries
                    If League.AllowSummerInjuries = True Then
                        ' Base roll range by Durability tier: 80 and above 350, 60 to 79 250, 40
                        ' to 59 175, 20 to 39 125, below 20 75.
                        If .Durability >= 80 Then
                            IR = 350
                        ElseIf .Durability >= 60 And .Durability < 80 Then
                            IR = 250
                        ElseIf .Durability >= 40 And .Durability < 60 Then
                            IR = 175
                        ElseIf .Durability >= 20 And .Durability < 40 Then
                            IR = 125
                        Else
                            IR = 75
                        End If
                        ' TrainingStaff levels 1 to 5 map to multipliers 0.9 to 1.1 in steps of
                        ' 0.05.
                        If TeamList.Item(.TeamID).TrainingStaff = 1 Then
                            sStaffMult = 0.9
                        ElseIf TeamList.Item(.TeamID).TrainingStaff = 2 Then
                            sStaffMult = 0.95
                        ElseIf TeamList.Item(.TeamID).TrainingStaff = 3 Then
                            sStaffMult = 1.0
                        ElseIf TeamList.Item(.TeamID).TrainingStaff = 4 Then
                            sStaffMult = 1.05
                        ElseIf TeamList.Item(.TeamID).TrainingStaff = 5 Then
                            sStaffMult = 1.1
                        End If
                        ' Int truncates the scaled range, e.g. Durability 65 gives 250, and staff
                        ' level 5 gives Int(250 * 1.1) = 275.
                        IR = Int(IR * sStaffMult)
                        If League.InjuryFactor > 0 Then
                            ' InjuryFactor works as a percentage: 100 leaves IR unchanged, 200
                            ' halves it and so doubles the injury chance, 50 doubles it. A factor
                            ' of 0 or less skips the roll and never injures.
                            IR = Int(IR / (League.InjuryFactor / 100))
                            ' An injury needs a draw of 2 or less from RandomRange(1, IR), so with
                            ' IR = 275 only the two lowest values out of that range injure the
                            ' player.
                            If RandomRange(1, IR) <= 2 Then
                                IV = True
                            Else
                                IV = False
                            End If
                        Else
                            IV = False
                        End If
                        ' AssignTCInjury receives only the PlayerID and applies the injury itself.
                        If IV = True Then Call AssignTCInjury(.PlayerID)
                    End If
                End If
            End With
            ' Second pass on the same player, run for every entry in PlayerList whatever the
            ' TeamID filter above decided. Only players with fewer than 5 years' experience and
            ' younger than 28 develop here.
            With PlayerList.Item(i)
                If .GetExperience(1) < 5 And .Age < 28 Then
                    Credits = 0
                    ' Any TeamID from 1 to 499 qualifies for development, a wider range than the
                    ' one used for attitude and injury.
                    If .TeamID > 0 And .TeamID < 500 Then
                        Credits = 30
                        ' Boom years 1 or 2 add 40 credits; bust years are checked only when the
                        ' boom test fails, and cost 30.
                        If .BoomYear = 1 Or .BoomYear = 2 Then
                            Credits = Credits + 40
                        ElseIf .BustYear = 1 Or .BustYear = 2 Then
                            Credits = Credits - 30
                        End If
                        ' 10 * (experience - 1) + 10 simplifies to 10 per year of experience, e.g.
                        ' 2 years adds 20.
                        Credits = Credits + ((10 * (.GetExperience(1) - 1)) + 10)
                        ' Work ethic and then the development rating of the coach from
                        ' GetCoachID(1) each add between -5 and +5. Worked base: 30, no boom or
                        ' bust, 2 years (+20), WorkEthic 65 (+3), development 80 (+3) gives
                        ' PredATTC = 56.
                        If .WorkEthic >= 80 Then
                            Credits = Credits + 5
                        ElseIf .WorkEthic >= 60 Then
                            Credits = Credits + 3
                        ElseIf .WorkEthic >= 40 Then
                            Credits = Credits + 0
                        ElseIf .WorkEthic >= 20 Then
                            Credits = Credits - 3
                        Else
                            Credits = Credits - 5
                        End If
                        ' The coach is looked up through TeamList by the player's TeamID and then
                        ' in NonPlayerList, so both lists must hold those entries for every
                        ' developing player.
                        If NonPlayerList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).GetDevPlayer(1) >= 90 Then
                            Credits = Credits + 5
                        ElseIf NonPlayerList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).GetDevPlayer(1) >= 75 Then
                            Credits = Credits + 3
                        ElseIf NonPlayerList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).GetDevPlayer(1) >= 55 Then
                            Credits = Credits + 0
                        ElseIf NonPlayerList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).GetDevPlayer(1) >= 40 Then
                            Credits = Credits - 3
                        Else
                            Credits = Credits - 5
                        End If
                        PredATTC = Credits
                        ' Scrimmage allocation adds 1 for each 5-point step from 10 up to 25, 4 at
                        ' 30 or more, and costs 1 at 5 and 3 at 0. With 20, Plus is 2, so the
                        ' example base becomes 58.
                        If TeamList.Item(.TeamID).TC_Team_Scrimmage >= 30 Then
                            Plus = 4
                        ElseIf TeamList.Item(.TeamID).TC_Team_Scrimmage = 25 Then
                            Plus = 3
                        ElseIf TeamList.Item(.TeamID).TC_Team_Scrimmage = 20 Then
                            Plus = 2
                        ElseIf TeamList.Item(.TeamID).TC_Team_Scrimmage = 15 Then
                            Plus = 1
                        ElseIf TeamList.Item(.TeamID).TC_Team_Scrimmage = 10 Then
                            Plus = 0
                        ElseIf TeamList.Item(.TeamID).TC_Team_Scrimmage = 5 Then
                            Plus = -1
                        ElseIf TeamList.Item(.TeamID).TC_Team_Scrimmage = 0 Then
                            Plus = -3
                        End If
                        Credits = PredATTC + Plus
                        'FGI
                        Credits = Credits
                        ' Drill allocation adjustment used for every rating: 35 or more adds a
                        ' flat 10, 10 to 34 adds 2 per 5 points above 10, and below 10 subtracts
                        ' 20 minus twice the value, so 0 gives -20 and 5 gives -10. With TC_FGI 20
                        ' the example gets +4 and reaches 62.
                        If .TC_FGI >= 35 Then
                            Credits = Credits + 10
                        ElseIf .TC_FGI >= 10 Then
                            Credits = Credits + ((.TC_FGI - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + (.TC_FGI * 2))
                        End If
                        ' Only a positive credit moves a rating; it is capped at 100 so the gain
                        ' never passes the potential.
                        If Credits > 0 Then
                            If Credits > 100 Then Credits = 100
                            currValue = .GetFG_RA(1) + .GetFG_ITP(1)
                            ' Each rating moves toward its potential (slot 2) by Credits percent
                            ' of the gap, truncated. Example: current 50, potential 70, Credits 62
                            ' gives Int(20 * 0.62) = 12, so the new value is 62. If potential is
                            ' below current, the product is negative and Int rounds it down,
                            ' lowering the rating.
                            .SetFG_RA(Int(.GetFG_RA(1) + (Int((.GetFG_RA(2) - .GetFG_RA(1)) * (Credits / 100) / 1))), 1)
                            .SetFG_ITP(Int(.GetFG_ITP(1) + (Int((.GetFG_ITP(2) - .GetFG_ITP(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetFG_RA(1) + .GetFG_ITP(1)
                            ' Shooting pairs are reported as the change in their sum: exactly 1
                            ' earns one up arrow, more than 1 earns two.
                            If newerValue - currValue = 1 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Inside Shooting" & "<br>"
                            ElseIf newerValue - currValue > 1 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Inside Shooting" & "<br>"
                            End If
                        End If
                        'FGJ
                        Credits = PredATTC + Plus
                        Credits = Credits
                        If .TC_FGJ >= 35 Then
                            Credits = Credits + 10
                        ElseIf .TC_FGJ >= 10 Then
                            Credits = Credits + ((.TC_FGJ - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + (.TC_FGJ * 2))
                        End If
                        If Credits > 0 Then
                            If Credits > 100 Then Credits = 100
                            ' Mid-range shooting uses the same credit build with TC_FGJ as its
                            ' drill allocation.
                            currValue = .GetFG_MID(1)
                            .SetFG_MID(Int(.GetFG_MID(1) + (Int((.GetFG_MID(2) - .GetFG_MID(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetFG_MID(1)
                            If newerValue - currValue = 1 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Mid-Range Shooting" & "<br>"
                            ElseIf newerValue - currValue > 1 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Mid-Range Shooting" & "<br>"
                            End If
                        End If

                        'FG3
                        Credits = PredATTC + Plus
                        Credits = Credits

                        ' The three-point allocation drives both GetFG_COR and GetFG_ATB with the
                        ' same credit.
                        If .TC_3PT >= 35 Then
                            Credits = Credits + 10
                        ElseIf .TC_3PT >= 10 Then
                            Credits = Credits + ((.TC_3PT - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + (.TC_3PT * 2))
                        End If
                        If Credits > 0 Then
                            If Credits > 100 Then Credits = 100
                            currValue = .GetFG_COR(1) + .GetFG_ATB(1)
                            .SetFG_COR(Int(.GetFG_COR(1) + (Int((.GetFG_COR(2) - .GetFG_COR(1)) * (Credits / 100) / 1))), 1)
                            .SetFG_ATB(Int(.GetFG_ATB(1) + (Int((.GetFG_ATB(2) - .GetFG_ATB(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetFG_COR(1) + .GetFG_ATB(1)
                            If newerValue - currValue = 1 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Outside Shooting" & "<br>"
                            ElseIf newerValue - currValue > 1 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Outside Shooting" & "<br>"
                            End If
                        End If
                        'FT
                        Credits = PredATTC + Plus
                        Credits = Credits
                        ' Free throws use TC_FT and the same one-or-two-arrow reporting as the
                        ' shooting ratings.
                        If .TC_FT >= 35 Then
                            Credits = Credits + 10
                        ElseIf .TC_FT >= 10 Then
                            Credits = Credits + ((.TC_FT - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + (.TC_FT * 2))
                        End If
                        If Credits > 0 Then
                            If Credits > 100 Then Credits = 100
                            currValue = .GetFT(1)
                            .SetFT(Int(.GetFT(1) + (Int((.GetFT(2) - .GetFT(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetFT(1)
                            If newerValue - currValue = 1 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Free Throw Shooting" & "<br>"
                            ElseIf newerValue - currValue > 1 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Free Throw Shooting" & "<br>"
                            End If
                        End If
                        'AGI
                        Credits = PredATTC + Plus
                        Credits = Credits
                        ' Agility allocation feeds both shot blocking and stealing from one credit
                        ' value.
                        If .TC_Agility >= 35 Then
                            Credits = Credits + 10
                        ElseIf .TC_Agility >= 10 Then
                            Credits = Credits + ((.TC_Agility - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + (.TC_Agility * 2))
                        End If
                        If Credits > 0 Then
                            If Credits > 100 Then Credits = 100
                            currValue = .GetBlock(1)
                            .SetBlock(Int(.GetBlock(1) + (Int((.GetBlock(2) - .GetBlock(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetBlock(1)
                            ' Non-shooting ratings use a threshold of 3: a change of 3 or less is
                            ' shown with one arrow and more than 3 with two.
                            If newerValue - currValue <= 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Shot Blocking" & "<br>"
                            ElseIf newerValue - currValue > 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Shot Blocking" & "<br>"
                            End If
                            currValue = .GetSteal(1)
                            .SetSteal(Int(.GetSteal(1) + (Int((.GetSteal(2) - .GetSteal(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetSteal(1)
                            If newerValue - currValue <= 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Stealing" & "<br>"
                            ElseIf newerValue - currValue > 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Stealing" & "<br>"
                            End If
                        End If
                        'HDL
                        Credits = PredATTC + Plus
                        Credits = Credits
                        ' Handling, passing, rebounding, offense and defense read
                        ' position-specific team allocations through GetTC_Pos_*(.Position)
                        ' instead of a player field.
                        If TeamList.Item(.TeamID).GetTC_Pos_Hdl(.Position) >= 35 Then
                            Credits = Credits + 10
                        ElseIf TeamList.Item(.TeamID).GetTC_Pos_Hdl(.Position) >= 10 Then
                            Credits = Credits + ((TeamList.Item(.TeamID).GetTC_Pos_Hdl(.Position) - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + TeamList.Item(.TeamID).GetTC_Pos_Hdl(.Position) * 2)
                        End If
                        If Credits > 0 Then
                            If Credits > 100 Then Credits = 100
                            currValue = .GetHandling(1)
                            .SetHandling(Int(.GetHandling(1) + (Int((.GetHandling(2) - .GetHandling(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetHandling(1)
                            If newerValue - currValue <= 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Ball Handling" & "<br>"
                            ElseIf newerValue - currValue > 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Ball Handling" & "<br>"
                            End If
                        End If
                        'PAS
                        Credits = PredATTC + Plus
                        Credits = Credits
                        If TeamList.Item(.TeamID).GetTC_Pos_Pass(.Position) >= 35 Then
                            Credits = Credits + 10
                        ElseIf TeamList.Item(.TeamID).GetTC_Pos_Pass(.Position) >= 10 Then
                            Credits = Credits + ((TeamList.Item(.TeamID).GetTC_Pos_Pass(.Position) - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + TeamList.Item(.TeamID).GetTC_Pos_Pass(.Position) * 2)
                        End If
                        If Credits > 0 Then
                            If Credits > 100 Then Credits = 100
                            currValue = .GetPassing(1)
                            .SetPassing(Int(.GetPassing(1) + (Int((.GetPassing(2) - .GetPassing(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetPassing(1)
                            If newerValue - currValue <= 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Passing" & "<br>"
                            ElseIf newerValue - currValue > 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Passing" & "<br>"
                            End If
                        End If
                        'REB
                        Credits = PredATTC + Plus
                        Credits = Credits
                        ' The rebounding allocation drives both offensive and defensive rebounding
                        ' from the same credit.
                        If TeamList.Item(.TeamID).GetTC_Pos_Reb(.Position) >= 35 Then
                            Credits = Credits + 10
                        ElseIf TeamList.Item(.TeamID).GetTC_Pos_Reb(.Position) >= 10 Then
                            Credits = Credits + ((TeamList.Item(.TeamID).GetTC_Pos_Reb(.Position) - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + TeamList.Item(.TeamID).GetTC_Pos_Reb(.Position) * 2)
                        End If
                        If Credits > 0 Then
                            If Credits > 100 Then Credits = 100
                            currValue = .GetOReb(1)
                            .SetOReb(Int(.GetOReb(1) + (Int((.GetOReb(2) - .GetOReb(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetOReb(1)
                            If newerValue - currValue <= 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Offensive Rebounding" & "<br>"
                            ElseIf newerValue - currValue > 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Offensive Rebounding" & "<br>"
                            End If
                            currValue = .GetDReb(1)
                            .SetDReb(Int(.GetDReb(1) + (Int((.GetDReb(2) - .GetDReb(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetDReb(1)
                            If newerValue - currValue <= 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Defensive Rebounding" & "<br>"
                            ElseIf newerValue - currValue > 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Defensive Rebounding" & "<br>"
                            End If
                        End If
                        'OFF
                        Credits = PredATTC + Plus
                        Credits = Credits
                        If TeamList.Item(.TeamID).GetTC_Pos_Off(.Position) >= 35 Then
                            Credits = Credits + 10
                        ElseIf TeamList.Item(.TeamID).GetTC_Pos_Off(.Position) >= 10 Then
                            Credits = Credits + ((TeamList.Item(.TeamID).GetTC_Pos_Off(.Position) - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + TeamList.Item(.TeamID).GetTC_Pos_Off(.Position) * 2)
                        End If

                        ' Offense stacks the position allocation and the team offensive set
                        ' allocation on top of the base before halving, so two allocations are
                        ' needed to match the gain one drill gives elsewhere.
                        If TeamList.Item(.TeamID).TC_Team_OffSet >= 35 Then
                            Credits = Credits + 10
                        ElseIf TeamList.Item(.TeamID).TC_Team_OffSet >= 10 Then
                            Credits = Credits + ((TeamList.Item(.TeamID).TC_Team_OffSet - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + TeamList.Item(.TeamID).TC_Team_OffSet * 2)
                        End If

                        ' Halving applies to the whole total, base included. Example: base 58 plus
                        ' position 20 (+4) plus team set 35 (+10) gives 72, and Int(72 / 2) = 36.
                        Credits = Int(Credits / 2)

                        If Credits > 0 Then
                            If Credits > 100 Then Credits = 100
                            currValue = .GetScoring(1)
                            .SetScoring(Int(.GetScoring(1) + (Int((.GetScoring(2) - .GetScoring(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetScoring(1)
                            If newerValue - currValue <= 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Scoring" & "<br>"
                            ElseIf newerValue - currValue > 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Scoring" & "<br>"
                            End If
                        End If
                        'DEF
                        Credits = PredATTC + Plus
                        Credits = Credits
                        If TeamList.Item(.TeamID).GetTC_Pos_Def(.Position) >= 35 Then
                            Credits = Credits + 10
                        ElseIf TeamList.Item(.TeamID).GetTC_Pos_Def(.Position) >= 10 Then
                            Credits = Credits + ((TeamList.Item(.TeamID).GetTC_Pos_Def(.Position) - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + TeamList.Item(.TeamID).GetTC_Pos_Def(.Position) * 2)
                        End If
                        ' Defense mirrors offense, combining the position defense allocation with
                        ' TC_Team_DefSet before the same halving.
                        If TeamList.Item(.TeamID).TC_Team_DefSet >= 35 Then
                            Credits = Credits + 10
                        ElseIf TeamList.Item(.TeamID).TC_Team_DefSet >= 10 Then
                            Credits = Credits + ((TeamList.Item(.TeamID).TC_Team_DefSet - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + TeamList.Item(.TeamID).TC_Team_DefSet * 2)
                        End If
                        Credits = Int(Credits / 2)
                        If Credits > 0 Then
                            If Credits > 100 Then Credits = 100
                            currValue = .GetDefender(1)
                            .SetDefender(Int(.GetDefender(1) + (Int((.GetDefender(2) - .GetDefender(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetDefender(1)
                            If newerValue - currValue <= 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Defense" & "<br>"
                            ElseIf newerValue - currValue > 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Defense" & "<br>"
                            End If
                        End If
                        'IQ
                        Credits = PredATTC + Plus
                        Credits = Credits

                        ' Court intelligence depends only on the team film allocation added to the
                        ' base.
                        If TeamList.Item(.TeamID).TC_Team_Film >= 35 Then
                            Credits = Credits + 10
                        ElseIf TeamList.Item(.TeamID).TC_Team_Film >= 10 Then
                            Credits = Credits + ((TeamList.Item(.TeamID).TC_Team_Film - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + TeamList.Item(.TeamID).TC_Team_Film * 2)
                        End If
                        If Credits > 0 Then
                            If Credits > 100 Then Credits = 100
                            currValue = .GetBballIQ(1)
                            .SetBballIQ(Int(.GetBballIQ(1) + (Int((.GetBballIQ(2) - .GetBballIQ(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetBballIQ(1)
                            If newerValue - currValue <= 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Court Intelligence" & "<br>"
                            ElseIf newerValue - currValue > 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Court Intelligence" & "<br>"
                            End If
                        End If

                        'STR
                        Credits = PredATTC + Plus
                        Credits = Credits
                        ' The team strategy allocation drives both discipline and drawing fouls.
                        If TeamList.Item(.TeamID).TC_Team_Strategy >= 35 Then
                            Credits = Credits + 10
                        ElseIf TeamList.Item(.TeamID).TC_Team_Strategy >= 10 Then
                            Credits = Credits + ((TeamList.Item(.TeamID).TC_Team_Strategy - 10) / 5) * 2
                        Else
                            Credits = Credits + ((-20) + TeamList.Item(.TeamID).TC_Team_Strategy * 2)
                        End If
                        If Credits > 0 Then
                            If Credits > 100 Then Credits = 100
                            currValue = .GetDiscipline(1)
                            .SetDiscipline(Int(.GetDiscipline(1) + (Int((.GetDiscipline(2) - .GetDiscipline(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetDiscipline(1)
                            If newerValue - currValue <= 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Discipline" & "<br>"
                            ElseIf newerValue - currValue > 3 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Discipline" & "<br>"
                            End If
                            currValue = .GetDrawFoul(1)
                            .SetDrawFoul(Int(.GetDrawFoul(1) + (Int((.GetDrawFoul(2) - .GetDrawFoul(1)) * (Credits / 100) / 1))), 1)
                            newerValue = .GetDrawFoul(1)
                            ' Drawing fouls goes back to the shooting-style threshold of 1 for
                            ' choosing one or two arrows.
                            If newerValue - currValue = 1 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i> " & "Drawing Fouls" & "<br>"
                            ElseIf newerValue - currValue > 1 Then
                                If bTeamInjury Then results = results & "<i class='level up alternate green icon'></i><i class='level up alternate green icon'></i> " & "Drawing Fouls" & "<br>"
                            End If
                        End If

                        ' CalcCredits(i) returns a value on its own scale, compared here against
                        ' tiers of 630, 1250 and 1950.
                        Credits = CalcCredits(i)
                        If Credits >= 1950 And .PlayingTime < 71 Then
                            ' Rnd returns a value from 0 up to but not including 1, so these draws
                            ' give 71 to 90, 41 to 70 and 21 to 40 for the three tiers. Each tier
                            ' applies only when PlayingTime is below that tier's floor.
                            .PlayingTime = Int(Rnd() * 20 + 71)
                        ElseIf Credits >= 1250 And .PlayingTime < 41 Then
                            .PlayingTime = Int(Rnd() * 30 + 41)
                        ElseIf Credits >= 630 And .PlayingTime < 21 Then
                            .PlayingTime = Int(Rnd() * 20 + 21)
                        Else
                            ' The fallback draw gives 1 to 40.
                            .PlayingTime = Int(Rnd() * 40 + 1)
                        End If
                    End If
                End If
            End With

            ' Closes this player's block in the summary with a blank line; it is written only for
            ' the user's team.
            If bTeamInjury Then results = results & "<br>"
        Next
        ' Runs only after every player has been processed, so strategy and roster setup see the
        ' final camp ratings.
        For i = 1 To TeamList.Count
            ' Computer-controlled teams always get a new strategy, and human-owned teams get one
            ' too when League.AutoOffseason is set.
            If TeamList.Item(i).HumanOwned = False Or League.AutoOffseason Then
                SetTeamStrategy(i)
            End If
            ' Every team's roster is reinitialised, including human-owned teams whose strategy was
            ' left alone.
            Call tmpRoster.Initialize(i, True)
        Next i
        ' Displayed ratings, comments and the fantasy guide are rebuilt from the updated players;
        ' the European guide is skipped when foreign leagues are ignored.
        Call SetDisplayedRatings(False)
        Call InitializeComments()
        Call InitializeFantasyGuide()
        If League.IgnoreForeign = False Then Call InitializeEuroGuide()
        ' The date moves forward only after all rating and roster updates are in place.
        Call AdvanceDate(1)
        ' Clears navigation history so the UI cannot step back into the camp pages.
        EmptyBackStack = True
        ' Without a page to write into, users with a team go to the dashboard, users without one
        ' go to the office, and no loaded user goes to the commissioner office.
        If bFromPage = False Then
            If UserLoaded > 0 Then
                If NonPlayerList.Item(UserLoaded).TeamID > 0 Then
                    Call g_webUI.GoToPage("dashboard.html", True)
                Else
                    Call g_webUI.GoToPage("office.html", True)
                End If
            Else
                Call g_webUI.GoToPage("commishoffice.html", True)
            End If
        Else
            ' The whole results string is wrapped in one description div and replaces the contents
            ' of #tcresultstext.
            Call g_webUI.html("#tcresultstext", "<div class='description'>" & results & "</div>", False)
        End If
    End Sub
End Module
