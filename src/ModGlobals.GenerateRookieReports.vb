' Builds a fresh set of draft scouting rows in each human owner's own SQLite database, one row for
' each player whose TeamID is 500. For a human owner who is a GM with a team, the team's four
' coach slots give three odds values. Those odds drive a first, coach-dependent grading pass: a
' current and a potential tier at index 2 and a boom/bust flag at index 3, all set on the player
' through PlayerList. A second pass then shifts the same values by random noise and by the
' player's BoomYear or BustYear and grades them again with fixed odds at index 1. Only the index-2
' grades are written to the owner's Scouted table; other human owners get zero-filled rows, and
' WorkoutPlayers and InitializeMock run once after every owner is done.
Imports ElectricUI.Au.DataAccess

Partial Module ModGlobals

    ''' <summary>
    ''' Holds one SQLite wrapper per owner, keyed by the owner's NonPlayerID. GenerateRookieReports
    ''' indexes it directly for every human owner, so a human owner with no entry makes the
    ''' Dictionary indexer throw KeyNotFoundException. By then, the Scouted tables of the owners
    ''' processed earlier in the loop have already been emptied and refilled.
    ''' </summary>
    Public g_ownerDB As Dictionary(Of Short, ElectricUI.Au.DataAccess.SQLite)
    ''' <summary>
    ''' Colleges looked up by the string from a player's GetCollege. Being in this list, and then
    ''' having Prestige of 70 or more, picks which odds table grades the player in both passes. A
    ''' college not found here sends the player on to the Country test instead.
    ''' </summary>
    Public CollegeList As clsCollegeList

    ''' <summary>
    ''' Makes one pass over every non-player and returns nothing; the results live in the owners'
    ''' Scouted tables and in the scouted values set on the players. The set calls run again for the
    ''' same players under each GM owner in turn, so the index 1, 2 and 3 values on a player end up
    ''' as the last qualifying owner left them. Each owner's own index-2 grades are kept only in the
    ''' row written to that owner's database.
    ''' </summary>
    Public Sub GenerateRookieReports()

        ' x walks NonPlayerList; y walks first the four coach slots and then PlayerList, and both
        ' lists are read from index 1 to Count. c is the player's Credits and curCR the value from
        ' CalcPOTCredits; both are shifted and then banded into tiers. r keeps the offset applied
        ' when a boom/bust read is missed, so it can be undone before the second pass. t holds the
        ' latest GetRand roll.
        Dim x As Integer
        Dim y As Integer
        Dim r As Integer
        Dim z As Integer
        Dim i As Integer
        Dim j As Integer
        Dim curCR As Integer
        Dim curPT As Integer
        Dim c As Integer
        Dim p As Integer
        Dim t As Integer

        ' maxTeamCred and maxTeamPot are the team's summed odds for current and potential grades.
        ' bestOdds is the chance of reading the boom/bust flag correctly and comes from the head
        ' coach slot alone. All three are rebuilt for each GM owner and compared with GetRand
        ' rolls, where a roll at or below the value counts as a success. Higher values therefore
        ' give more grades in the band's own tier.
        Dim maxTeamCred As Integer
        Dim maxTeamPot As Integer
        Dim bestOdds As Integer
        Dim s As String
        ' y7 holds the college string so that Contains can test membership before Item is used to
        ' read Prestige.
        Dim y7 As String

        ' params is replaced with a fresh list for each player before that player's insert, so
        ' parameters never carry over from the previous player's row.
        Dim params As New List(Of insertParameterSQLite)
        ' first loop: gather college scouts and remove current information

        For x = 1 To (NonPlayerList.Count)

            ' human teams, scouting department
            If NonPlayerList.Item(x).IsHuman Then
                ' The Scouted table of every human owner is emptied first, including owners who
                ' are not GMs, so each run rebuilds the table from the current pool instead of
                ' appending to it. Non-human entries fail the IsHuman test and are skipped, so
                ' their databases are not touched.
                g_ownerDB(NonPlayerList.Item(x).NonPlayerID).executeSQL("DELETE FROM Scouted", Nothing)

                ' owner-coach
                If NonPlayerList.Item(x).IsGM And NonPlayerList.Item(x).TeamID > 0 Then

                    ' determine odds
                    maxTeamCred = 0
                    ' Sums weighted coach evaluations over slots 1 to 4. Slot 1 adds 35% of
                    ' GetEvalOff(1) plus 15% of GetEvalDef(1) to the current odds and 50% of
                    ' GetEvalPot(1) to the potential odds. Slot 2 adds 21%, 9% and 30%, and slots
                    ' 3 and 4 each add 7%, 3% and 10%. Int truncates every product on its own
                    ' before adding. An empty slot adds a flat amount instead.
                    maxTeamPot = 0
                    For y = 1 To 4
                        ' A GetCoachID(y) of 0 or less counts as an empty slot. The team is read
                        ' through TeamList by the owner's TeamID, which the enclosing test has
                        ' already required to be above 0.
                        If TeamList.Item(NonPlayerList.Item(x).TeamID).GetCoachID(y) > 0 Then
                            If y = 1 Then
                                ' Example: a head coach with GetEvalOff(1) 83 and GetEvalDef(1) 60
                                ' adds Int(29.05) + Int(9) = 38 to maxTeamCred. With GetEvalPot(1)
                                ' 70, the same coach adds 35 to maxTeamPot and sets bestOdds to
                                ' 35.
                                maxTeamCred = maxTeamCred + Int(NonPlayerList.Item(TeamList.Item(NonPlayerList.Item(x).TeamID).GetCoachID(y)).GetEvalOff(1) * 0.35) + Int(NonPlayerList.Item(TeamList.Item(NonPlayerList.Item(x).TeamID).GetCoachID(y)).GetEvalDef(1) * 0.15)
                                maxTeamPot = maxTeamPot + Int(NonPlayerList.Item(TeamList.Item(NonPlayerList.Item(x).TeamID).GetCoachID(y)).GetEvalPot(1) * 0.5)
                                ' bestOdds depends only on slot 1 and is assigned in both branches
                                ' for that slot, so it always has this owner's value before the
                                ' player loop uses it.
                                bestOdds = Int(NonPlayerList.Item(TeamList.Item(NonPlayerList.Item(x).TeamID).GetCoachID(y)).GetEvalPot(1) * 0.5)
                            ElseIf y = 2 Then
                                ' The second slot keeps the 7:3 offense-to-defense split of slot 1
                                ' at lower weight. Example: evaluations of 70 and 50 add Int(14.7)
                                ' + Int(4.5) = 14 + 4 = 18 to maxTeamCred.
                                maxTeamCred = maxTeamCred + Int(NonPlayerList.Item(TeamList.Item(NonPlayerList.Item(x).TeamID).GetCoachID(y)).GetEvalOff(1) * 0.21) + Int(NonPlayerList.Item(TeamList.Item(NonPlayerList.Item(x).TeamID).GetCoachID(y)).GetEvalDef(1) * 0.09)
                                maxTeamPot = maxTeamPot + Int(NonPlayerList.Item(TeamList.Item(NonPlayerList.Item(x).TeamID).GetCoachID(y)).GetEvalPot(1) * 0.3)
                            Else
                                ' Slots 3 and 4 share this branch and add the same weights. With
                                ' every slot filled, offense weights sum to 70%, defense to 30%
                                ' and potential to 100%. So four coaches rated 100 everywhere give
                                ' maxTeamCred 35+15+21+9+7+3+7+3 = 100 and maxTeamPot 100.
                                maxTeamCred = maxTeamCred + Int(NonPlayerList.Item(TeamList.Item(NonPlayerList.Item(x).TeamID).GetCoachID(y)).GetEvalOff(1) * 0.07) + Int(NonPlayerList.Item(TeamList.Item(NonPlayerList.Item(x).TeamID).GetCoachID(y)).GetEvalDef(1) * 0.03)
                                maxTeamPot = maxTeamPot + Int(NonPlayerList.Item(TeamList.Item(NonPlayerList.Item(x).TeamID).GetCoachID(y)).GetEvalPot(1) * 0.1)
                            End If
                        Else
                            If y = 1 Then
                                ' Empty slots add fixed amounts instead of evaluations: 25 for
                                ' slot 1, 15 for slot 2 and 5 for each of slots 3 and 4. An empty
                                ' head coach slot also sets bestOdds to 25. A team with no coaches
                                ' at all therefore gets maxTeamCred 50 and maxTeamPot 50.
                                maxTeamCred = maxTeamCred + 25
                                maxTeamPot = maxTeamPot + 25
                                bestOdds = 25
                            ElseIf y = 2 Then
                                maxTeamCred = maxTeamCred + 15
                                maxTeamPot = maxTeamPot + 15
                            Else
                                maxTeamCred = maxTeamCred + 5
                                maxTeamPot = maxTeamPot + 5
                            End If
                        End If
                    Next y

                    ' Only players whose TeamID is exactly 500 get graded and a row. The loop
                    ' index y itself, not the player, is what is later passed to CalcPOTCredits.
                    For y = 1 To PlayerList.Count

                        If PlayerList(y).TeamID = 500 Then

                            ' Inside this With block, the members written with a leading dot, such
                            ' as .Credits, .BoomYear and .SetScoutedCredits, all act on
                            ' PlayerList.Item(y).
                            With PlayerList.Item(y)

                                ' Parameters for the three fixed columns are set here. OrigCurrent
                                ' and OrigPotential are appended only after both grading passes
                                ' and the consistency step, because they take the index-2 grades
                                ' as finally left on the player.
                                params = New List(Of insertParameterSQLite)
                                params.Add(New insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(y).PlayerID})
                                params.Add(New insertParameterSQLite() With {.name = "@Scouted", .value = False})
                                params.Add(New insertParameterSQLite() With {.name = "@MockRank", .value = 0})

                                ' c starts from the player's Credits and curCR from
                                ' CalcPOTCredits(y). Both are then moved and banded the same way,
                                ' c giving the current grade and curCR the potential grade. r
                                ' starts at 0, so a player whose flag is read correctly, or who
                                ' has no boom or bust value, gets no temporary offset.
                                curCR = CalcPOTCredits(y)
                                c = .Credits
                                r = 0
                                ' A roll at or below bestOdds reads the flag at index 3 correctly.
                                ' It becomes 1 when BoomYear is 1 or more, -1 when BustYear is 1
                                ' or more, and 0 otherwise, with BoomYear tested first. Example:
                                ' bestOdds 35 and a roll of 20 give the true flag.
                                t = GetRand()
                                If t <= bestOdds Then
                                    If .BoomYear >= 1 Then
                                        .SetScoutedPotential(1, 3)
                                    ElseIf .BustYear >= 1 Then
                                        .SetScoutedPotential(-1, 3)
                                    Else
                                        .SetScoutedPotential(0, 3)
                                    End If
                                Else
                                    ' On a missed read the flag is drawn without looking at the
                                    ' player: a roll of 5 or less gives 1, 6 to 10 gives -1, and
                                    ' anything higher gives 0.
                                    t = GetRand()
                                    If t <= 5 Then
                                        .SetScoutedPotential(1, 3)
                                    ElseIf t <= 10 Then
                                        .SetScoutedPotential(-1, 3)
                                    Else
                                        .SetScoutedPotential(0, 3)
                                    End If
                                    ' A missed read also hides the trend from the index-2 grades.
                                    ' A boom player has c and curCR lowered and a bust player
                                    ' raised: for year 1 by 200 on a roll at or below 80 and by
                                    ' 400 otherwise, and for year 2 always by 600. r records the
                                    ' shift with the opposite sign. Example: BoomYear 1, Credits
                                    ' 2000 and a roll of 50 give c 1800 and r 200, banding as tier
                                    ' 3 instead of 4.
                                    If .BoomYear = 1 Then
                                        t = GetRand()
                                        If t <= 80 Then
                                            c = c - 200
                                            curCR = curCR - 200
                                            r = 200
                                        Else
                                            c = c - 400
                                            curCR = curCR - 400
                                            r = 400
                                        End If
                                    ElseIf .BustYear = 1 Then
                                        t = GetRand()
                                        If t <= 80 Then
                                            c = c + 200
                                            curCR = curCR + 200
                                            r = -200
                                        Else
                                            c = c + 400
                                            curCR = curCR + 400
                                            r = -400
                                        End If
                                    ElseIf .BoomYear = 2 Then
                                        c = c - 600
                                        curCR = curCR - 600
                                        r = 600
                                    ElseIf .BustYear = 2 Then
                                        c = c + 600
                                        curCR = curCR + 600
                                        r = -600
                                    End If
                                End If

                                ' First pass, index 2. c and curCR are banded at 2340, 1950, 1250,
                                ' 630 and 1 into tiers 5, 4, 3, 2, 1 and 0. Potential has no tier
                                ' 0: everything under 630 grades 1 or 2. In each band a roll at or
                                ' below the team's odds plus a band bonus gives the band's own
                                ' tier, and a miss gives a neighbouring tier, usually one higher.
                                ' Contains is tested before Item, so a college missing from the
                                ' list never reaches the Prestige read.
                                y7 = .GetCollege
                                If CollegeList.Contains(y7) Then
                                    ' Colleges with Prestige of 70 or more give the largest
                                    ' bonuses. On current odds these are +25, +15, +5, 0 and 0
                                    ' from the 1950 band down. On potential odds they are +25,
                                    ' +25, +15, +5 and 0 from the top band down.
                                    If CollegeList.Item(.GetCollege).Prestige >= 70 Then
                                        '  set artificially high to make sure check =true for high prestige colleges.  I want level 5 scouts to do well at scouting these colleges
                                        ' current credits
                                        If c >= 2340 Then
                                            ' Credits of 2340 or more always grade 5 with no roll,
                                            ' because no higher tier exists for a miss to report.
                                            .SetScoutedCredits(5, 2)
                                        ElseIf c < 2340 And c >= 1950 Then
                                            t = GetRand()
                                            ' Example: with maxTeamCred 50 and c 2000, a roll up
                                            ' to 75 grades 4 and any higher roll grades 5.
                                            If t <= maxTeamCred + 25 Then
                                                .SetScoutedCredits(4, 2)
                                            Else
                                                .SetScoutedCredits(5, 2)
                                            End If
                                        ElseIf c < 1950 And c >= 1250 Then
                                            t = GetRand()
                                            If t <= maxTeamCred + 15 Then
                                                .SetScoutedCredits(3, 2)
                                            Else
                                                .SetScoutedCredits(4, 2)
                                            End If
                                        ElseIf c < 1250 And c >= 630 Then
                                            t = GetRand()
                                            If t <= maxTeamCred + 5 Then
                                                .SetScoutedCredits(2, 2)
                                            Else
                                                .SetScoutedCredits(3, 2)
                                            End If
                                        ElseIf c < 630 And c >= 1 Then
                                            t = GetRand()
                                            If t <= maxTeamCred Then
                                                .SetScoutedCredits(1, 2)
                                            Else
                                                .SetScoutedCredits(2, 2)
                                            End If
                                        ElseIf c < 1 Then
                                            ' c can be below 1 in this pass because a boom shift
                                            ' of up to 600 is subtracted before banding; the clamp
                                            ' to at least 1 comes only before the second pass.
                                            t = GetRand()
                                            If t <= maxTeamCred Then
                                                .SetScoutedCredits(0, 2)
                                            Else
                                                .SetScoutedCredits(1, 2)
                                            End If
                                        End If

                                        ' potential credits
                                        If curCR >= 2340 Then
                                            ' This top potential band is the one place in the
                                            ' first pass where a miss reports a lower tier, 4,
                                            ' rather than a higher one.
                                            t = GetRand()
                                            If t <= maxTeamPot + 25 Then
                                                .SetScoutedPotential(5, 2)
                                            Else
                                                .SetScoutedPotential(4, 2)
                                            End If
                                        ElseIf curCR < 2340 And curCR >= 1950 Then
                                            t = GetRand()
                                            If t <= maxTeamPot + 25 Then
                                                .SetScoutedPotential(4, 2)
                                            Else
                                                .SetScoutedPotential(5, 2)
                                            End If
                                        ElseIf curCR < 1950 And curCR >= 1250 Then
                                            t = GetRand()
                                            If t <= maxTeamPot + 15 Then
                                                .SetScoutedPotential(3, 2)
                                            Else
                                                .SetScoutedPotential(4, 2)
                                            End If
                                        ElseIf curCR < 1250 And curCR >= 630 Then
                                            t = GetRand()
                                            If t <= maxTeamPot + 5 Then
                                                .SetScoutedPotential(2, 2)
                                            Else
                                                .SetScoutedPotential(3, 2)
                                            End If
                                        ElseIf curCR < 630 Then
                                            ' curCR under 630, including zero and negative values
                                            ' after a boom shift, grades 1 on a success and 2 on a
                                            ' miss.
                                            t = GetRand()
                                            If t <= maxTeamPot Then
                                                .SetScoutedPotential(1, 2)
                                            Else
                                                .SetScoutedPotential(2, 2)
                                            End If
                                        End If

                                    Else

                                        ' Listed colleges with Prestige under 70 use smaller
                                        ' bonuses. On current odds these are +20, +10, 0, 0 and -5
                                        ' from the 1950 band down. On potential odds they are +20,
                                        ' +20, +10, 0 and -5. Example: with a negative bonus, a
                                        ' team with no coaches (odds 50) succeeds only on a roll
                                        ' up to 45.
                                        If c >= 2340 Then
                                            .SetScoutedCredits(5, 2)
                                        ElseIf c < 2340 And c >= 1950 Then
                                            t = GetRand()
                                            If t <= maxTeamCred + 20 Then
                                                .SetScoutedCredits(4, 2)
                                            Else
                                                .SetScoutedCredits(5, 2)
                                            End If
                                        ElseIf c < 1950 And c >= 1250 Then
                                            t = GetRand()
                                            If t <= maxTeamCred + 10 Then
                                                .SetScoutedCredits(3, 2)
                                            Else
                                                .SetScoutedCredits(4, 2)
                                            End If
                                        ElseIf c < 1250 And c >= 630 Then
                                            t = GetRand()
                                            If t <= maxTeamCred Then
                                                .SetScoutedCredits(2, 2)
                                            Else
                                                .SetScoutedCredits(3, 2)
                                            End If
                                        ElseIf c < 630 And c >= 1 Then
                                            ' In this band the current odds get no bonus, so a
                                            ' grade of 1 rather than 2 needs a roll at or below
                                            ' maxTeamCred itself.
                                            t = GetRand()
                                            If t <= maxTeamCred Then
                                                .SetScoutedCredits(1, 2)
                                            Else
                                                .SetScoutedCredits(2, 2)
                                            End If
                                        ElseIf c < 1 Then
                                            t = GetRand()
                                            If t <= maxTeamCred - 5 Then
                                                .SetScoutedCredits(0, 2)
                                            Else
                                                .SetScoutedCredits(1, 2)
                                            End If
                                        End If

                                        ' potential credits
                                        If curCR >= 2340 Then
                                            t = GetRand()
                                            ' As in the prestige table, a success in the top
                                            ' potential band keeps 5 and a miss lowers the grade
                                            ' to 4; here the bar is maxTeamPot plus 20.
                                            If t <= maxTeamPot + 20 Then
                                                .SetScoutedPotential(5, 2)
                                            Else
                                                .SetScoutedPotential(4, 2)
                                            End If
                                        ElseIf curCR < 2340 And curCR >= 1950 Then
                                            t = GetRand()
                                            If t <= maxTeamPot + 20 Then
                                                .SetScoutedPotential(4, 2)
                                            Else
                                                .SetScoutedPotential(5, 2)
                                            End If
                                        ElseIf curCR < 1950 And curCR >= 1250 Then
                                            t = GetRand()
                                            If t <= maxTeamPot + 10 Then
                                                .SetScoutedPotential(3, 2)
                                            Else
                                                .SetScoutedPotential(4, 2)
                                            End If
                                        ElseIf curCR < 1250 And curCR >= 630 Then
                                            t = GetRand()
                                            If t <= maxTeamPot Then
                                                .SetScoutedPotential(2, 2)
                                            Else
                                                .SetScoutedPotential(3, 2)
                                            End If
                                        ElseIf curCR < 630 Then
                                            t = GetRand()
                                            If t <= maxTeamPot - 5 Then
                                                .SetScoutedPotential(1, 2)
                                            Else
                                                .SetScoutedPotential(2, 2)
                                            End If
                                        End If
                                    End If

                                ' Players whose college is not in CollegeList but whose Country is
                                ' 1 get the same bonuses as the non-prestige table in this pass.
                                ' They do so again in the second pass, so for these players the
                                ' two branches give equal odds.
                                ElseIf .Country = 1 Then
                                    ' leftover is unknown if from the states or international
                                    ' the concept is these guys will be a bit learned and visit
                                    ' so do then general inputs
                                    ' their college is too unknown IMO to help scouts, so all risk and no reward here
                                    ' current credits
                                    If c >= 2340 Then
                                        .SetScoutedCredits(5, 2)
                                    ElseIf c < 2340 And c >= 1950 Then
                                        t = GetRand()
                                        If t <= maxTeamCred + 20 Then
                                            .SetScoutedCredits(4, 2)
                                        Else
                                            .SetScoutedCredits(5, 2)
                                        End If
                                    ElseIf c < 1950 And c >= 1250 Then
                                        t = GetRand()
                                        If t <= maxTeamCred + 10 Then
                                            .SetScoutedCredits(3, 2)
                                        Else
                                            .SetScoutedCredits(4, 2)
                                        End If
                                    ElseIf c < 1250 And c >= 630 Then
                                        t = GetRand()
                                        If t <= maxTeamCred Then
                                            .SetScoutedCredits(2, 2)
                                        Else
                                            .SetScoutedCredits(3, 2)
                                        End If
                                    ElseIf c < 630 And c >= 1 Then
                                        t = GetRand()
                                        If t <= maxTeamCred Then
                                            .SetScoutedCredits(1, 2)
                                        Else
                                            .SetScoutedCredits(2, 2)
                                        End If
                                    ElseIf c < 1 Then
                                        t = GetRand()
                                        If t <= maxTeamCred - 5 Then
                                            .SetScoutedCredits(0, 2)
                                        Else
                                            .SetScoutedCredits(1, 2)
                                        End If
                                    End If

                                    ' potential credits
                                    If curCR >= 2340 Then
                                        t = GetRand()
                                        If t <= maxTeamPot + 20 Then
                                            .SetScoutedPotential(5, 2)
                                        Else
                                            .SetScoutedPotential(4, 2)
                                        End If
                                    ElseIf curCR < 2340 And curCR >= 1950 Then
                                        t = GetRand()
                                        If t <= maxTeamPot + 20 Then
                                            .SetScoutedPotential(4, 2)
                                        Else
                                            .SetScoutedPotential(5, 2)
                                        End If
                                    ElseIf curCR < 1950 And curCR >= 1250 Then
                                        t = GetRand()
                                        If t <= maxTeamPot + 10 Then
                                            .SetScoutedPotential(3, 2)
                                        Else
                                            .SetScoutedPotential(4, 2)
                                        End If
                                    ElseIf curCR < 1250 And curCR >= 630 Then
                                        t = GetRand()
                                        If t <= maxTeamPot Then
                                            .SetScoutedPotential(2, 2)
                                        Else
                                            .SetScoutedPotential(3, 2)
                                        End If
                                    ElseIf curCR < 630 Then
                                        t = GetRand()
                                        If t <= maxTeamPot - 5 Then
                                            .SetScoutedPotential(1, 2)
                                        Else
                                            .SetScoutedPotential(2, 2)
                                        End If
                                    End If
                                Else ' international
                                    ' their college is too unknown IMO to help scouts, so all risk and no reward here
                                    ' current credits
                                    If c >= 2340 Then
                                        ' Any other Country gets the lowest odds. On current odds
                                        ' the bonuses are +10, 0, -5, -5 and -5 from the 1950 band
                                        ' down. On potential odds they are +20, +10, 0, 0 and -5
                                        ' from the top band down.
                                        .SetScoutedCredits(5, 2)
                                    ElseIf c < 2340 And c >= 1950 Then
                                        t = GetRand()
                                        If t <= maxTeamCred + 10 Then
                                            .SetScoutedCredits(4, 2)
                                        Else
                                            .SetScoutedCredits(5, 2)
                                        End If
                                    ElseIf c < 1950 And c >= 1250 Then
                                        t = GetRand()
                                        If t <= maxTeamCred Then
                                            .SetScoutedCredits(3, 2)
                                        Else
                                            .SetScoutedCredits(4, 2)
                                        End If
                                    ElseIf c < 1250 And c >= 630 Then
                                        t = GetRand()
                                        If t <= maxTeamCred - 5 Then
                                            .SetScoutedCredits(2, 2)
                                        Else
                                            .SetScoutedCredits(3, 2)
                                        End If
                                    ElseIf c < 630 And c >= 1 Then
                                        t = GetRand()
                                        If t <= maxTeamCred - 5 Then
                                            .SetScoutedCredits(1, 2)
                                        Else
                                            .SetScoutedCredits(2, 2)
                                        End If
                                    ElseIf c < 1 Then
                                        t = GetRand()
                                        If t <= maxTeamCred - 5 Then
                                            .SetScoutedCredits(0, 2)
                                        Else
                                            .SetScoutedCredits(1, 2)
                                        End If
                                    End If

                                    ' potential credits
                                    If curCR >= 2340 Then
                                        t = GetRand()
                                        If t <= maxTeamPot + 20 Then
                                            .SetScoutedPotential(5, 2)
                                        Else
                                            .SetScoutedPotential(4, 2)
                                        End If
                                    ElseIf curCR < 2340 And curCR >= 1950 Then
                                        t = GetRand()
                                        If t <= maxTeamPot + 10 Then
                                            .SetScoutedPotential(4, 2)
                                        Else
                                            ' For these players the three middle potential bands
                                            ' can miss in either direction: a second roll at or
                                            ' below 50 reports one tier higher, otherwise one tier
                                            ' lower. Example: curCR 1500 with maxTeamPot 50 grades
                                            ' 3 on a roll up to 50; otherwise it grades 4 or 2 on
                                            ' the second roll.
                                            t = GetRand()
                                            If t <= 50 Then
                                                .SetScoutedPotential(5, 2)
                                            Else
                                                .SetScoutedPotential(3, 2)
                                            End If
                                        End If
                                    ElseIf curCR < 1950 And curCR >= 1250 Then
                                        t = GetRand()
                                        If t <= maxTeamPot Then
                                            .SetScoutedPotential(3, 2)
                                        Else
                                            t = GetRand()
                                            If t <= 50 Then
                                                .SetScoutedPotential(4, 2)
                                            Else
                                                .SetScoutedPotential(2, 2)
                                            End If
                                        End If
                                    ElseIf curCR < 1250 And curCR >= 630 Then
                                        t = GetRand()
                                        If t <= maxTeamPot Then
                                            .SetScoutedPotential(2, 2)
                                        Else
                                            t = GetRand()
                                            If t <= 50 Then
                                                .SetScoutedPotential(3, 2)
                                            Else
                                                .SetScoutedPotential(1, 2)
                                            End If
                                        End If
                                    ElseIf curCR < 630 Then
                                        t = GetRand()
                                        If t <= maxTeamPot - 5 Then
                                            .SetScoutedPotential(1, 2)
                                        Else
                                            .SetScoutedPotential(2, 2)
                                        End If
                                    End If
                                End If


                                ' boom story property changes -- moved here so that even while guys are unscouted they still are at max or min credits, irrelevant of scout quality
                                c = c + r
                                ' Adding r back to both values cancels the shift made after a
                                ' missed boom/bust read. The second pass therefore starts from the
                                ' true Credits and CalcPOTCredits values. Example: c 1800 with r
                                ' 200 returns to 2000.
                                curCR = curCR + r

                                ' factor in imprecision at scouting
                                ' current credits -- also ensure college namesakes don't get too high inputs here, hurting teams that scout equal or slightly below
                                t = GetRand()
                                ' One roll moves both values together: a roll at or below 10 adds
                                ' 100, at or above 90 subtracts 100, and anything between changes
                                ' nothing. A player with either value at 100 or below skips this
                                ' step, so the subtraction cannot take a value under 1.
                                If c > 100 And curCR > 100 Then
                                    If t <= 10 Then
                                        c = c + 100
                                        curCR = curCR + 100
                                    ElseIf t >= 90 Then
                                        c = c - 100
                                        curCR = curCR - 100
                                    End If
                                End If

                                ' Here every boom or bust player is shifted, whatever the flag
                                ' roll gave. As in the first pass, boom players are lowered and
                                ' bust players raised. For year 1, a roll at or below 80 uses
                                ' RandomRange(150, 300) and a higher roll uses RandomRange(250,
                                ' 400). c and curCR take separate draws, so they can move by
                                ' different amounts.
                                If .BoomYear = 1 Then
                                    t = GetRand()
                                    If t <= 80 Then
                                        c = c - RandomRange(150, 300)
                                        curCR = curCR - RandomRange(150, 300)
                                    Else
                                        c = c - RandomRange(250, 400)
                                        curCR = curCR - RandomRange(250, 400)
                                    End If
                                ElseIf .BustYear = 1 Then
                                    t = GetRand()
                                    If t <= 80 Then
                                        c = c + RandomRange(150, 300)
                                        curCR = curCR + RandomRange(150, 300)
                                    Else
                                        c = c + RandomRange(250, 400)
                                        curCR = curCR + RandomRange(250, 400)
                                    End If
                                ' Year 2 scales instead of shifting: BoomYear 2 halves both values
                                ' through Int, and BustYear 2 doubles them. Example: c 2100 drops
                                ' to 1050 for a BoomYear 2 player, moving it from band 4 to band
                                ' 2. For a BustYear 2 player, 700 becomes 1400, moving from band 2
                                ' to band 3.
                                ElseIf .BoomYear = 2 Then
                                    c = Int(c * 0.5)
                                    curCR = Int(curCR * 0.5)
                                ElseIf .BustYear = 2 Then
                                    c = c * 2
                                    curCR = curCR * 2
                                End If

                                ' Clamping follows every shift and scaling, so a large boom
                                ' reduction or a halving leaves each value at 1 at the least going
                                ' into the second pass.
                                If c < 1 Then c = 1
                                If curCR < 1 Then curCR = 1

                                ' Second pass, index 1. It uses the same bands and the same
                                ' college and Country choice, but the odds are fixed numbers that
                                ' do not depend on the owner's coaches. This grade therefore
                                ' varies between owners only through the random rolls and shifts.
                                ' A roll at or below the table value gives the band's tier, and a
                                ' miss usually gives one tier higher.
                                y7 = .GetCollege
                                If CollegeList.Contains(y7) Then
                                    ' For Prestige of 70 or more, current uses 95, 85, 75 and 70
                                    ' from the 1950 band down, and 60 below 1. Potential uses 95,
                                    ' 85, 75 and 65. The top band always grades 5 for both.
                                    If CollegeList.Item(.GetCollege).Prestige >= 70 Then
                                        ' current credits
                                        If c >= 2340 Then
                                            .SetScoutedCredits(5, 1)
                                        ElseIf c < 2340 And c >= 1950 Then
                                            t = GetRand()
                                            If t <= 95 Then
                                                .SetScoutedCredits(4, 1)
                                            Else
                                                .SetScoutedCredits(5, 1)
                                            End If
                                        ElseIf c < 1950 And c >= 1250 Then
                                            t = GetRand()
                                            If t <= 85 Then
                                                .SetScoutedCredits(3, 1)
                                            Else
                                                .SetScoutedCredits(4, 1)
                                            End If
                                        ElseIf c < 1250 And c >= 630 Then
                                            t = GetRand()
                                            If t <= 75 Then
                                                .SetScoutedCredits(2, 1)
                                            Else
                                                .SetScoutedCredits(3, 1)
                                            End If
                                        ElseIf c < 630 And c >= 1 Then
                                            t = GetRand()
                                            If t <= 70 Then
                                                .SetScoutedCredits(1, 1)
                                            Else
                                                .SetScoutedCredits(2, 1)
                                            End If
                                        ElseIf c < 1 Then
                                            t = GetRand()
                                            If t <= 60 Then
                                                .SetScoutedCredits(0, 1)
                                            Else
                                                .SetScoutedCredits(1, 1)
                                            End If
                                        End If

                                        ' potential credits
                                        If curCR >= 2340 Then
                                            .SetScoutedPotential(5, 1)
                                        ElseIf curCR < 2340 And curCR >= 1950 Then
                                            t = GetRand()
                                            If t <= 95 Then
                                                .SetScoutedPotential(4, 1)
                                            Else
                                                .SetScoutedPotential(5, 1)
                                            End If
                                        ElseIf curCR < 1950 And curCR >= 1250 Then
                                            t = GetRand()
                                            If t <= 85 Then
                                                .SetScoutedPotential(3, 1)
                                            Else
                                                .SetScoutedPotential(4, 1)
                                            End If
                                        ElseIf curCR < 1250 And curCR >= 630 Then
                                            t = GetRand()
                                            If t <= 75 Then
                                                .SetScoutedPotential(2, 1)
                                            Else
                                                .SetScoutedPotential(3, 1)
                                            End If
                                        ElseIf curCR < 630 Then
                                            t = GetRand()
                                            If t <= 65 Then
                                                .SetScoutedPotential(1, 1)
                                            Else
                                                .SetScoutedPotential(2, 1)
                                            End If
                                        End If
                                    Else

                                        ' current credits
                                        If c >= 2340 Then
                                            ' Listed colleges under Prestige 70 use 90, 80, 70 and
                                            ' 65 for current (55 below 1) and 90, 80, 70 and 60
                                            ' for potential, each five lower than the prestige
                                            ' table.
                                            .SetScoutedCredits(5, 1)
                                        ElseIf c < 2340 And c >= 1950 Then
                                            t = GetRand()
                                            If t <= 90 Then
                                                .SetScoutedCredits(4, 1)
                                            Else
                                                .SetScoutedCredits(5, 1)
                                            End If
                                        ElseIf c < 1950 And c >= 1250 Then
                                            t = GetRand()
                                            If t <= 80 Then
                                                .SetScoutedCredits(3, 1)
                                            Else
                                                .SetScoutedCredits(4, 1)
                                            End If
                                        ElseIf c < 1250 And c >= 630 Then
                                            t = GetRand()
                                            If t <= 70 Then
                                                .SetScoutedCredits(2, 1)
                                            Else
                                                .SetScoutedCredits(3, 1)
                                            End If
                                        ElseIf c < 630 And c >= 1 Then
                                            t = GetRand()
                                            If t <= 65 Then
                                                .SetScoutedCredits(1, 1)
                                            Else
                                                .SetScoutedCredits(2, 1)
                                            End If
                                        ElseIf c < 1 Then
                                            t = GetRand()
                                            If t <= 55 Then
                                                .SetScoutedCredits(0, 1)
                                            Else
                                                .SetScoutedCredits(1, 1)
                                            End If
                                        End If

                                        ' potential credits
                                        If curCR >= 2340 Then
                                            .SetScoutedPotential(5, 1)
                                        ElseIf curCR < 2340 And curCR >= 1950 Then
                                            t = GetRand()
                                            If t <= 90 Then
                                                .SetScoutedPotential(4, 1)
                                            Else
                                                .SetScoutedPotential(5, 1)
                                            End If
                                        ElseIf curCR < 1950 And curCR >= 1250 Then
                                            t = GetRand()
                                            If t <= 80 Then
                                                .SetScoutedPotential(3, 1)
                                            Else
                                                .SetScoutedPotential(4, 1)
                                            End If
                                        ElseIf curCR < 1250 And curCR >= 630 Then
                                            t = GetRand()
                                            If t <= 70 Then
                                                .SetScoutedPotential(2, 1)
                                            Else
                                                .SetScoutedPotential(3, 1)
                                            End If
                                        ElseIf curCR < 630 Then
                                            t = GetRand()
                                            If t <= 60 Then
                                                .SetScoutedPotential(1, 1)
                                            Else
                                                .SetScoutedPotential(2, 1)
                                            End If
                                        End If
                                    End If

                                ' Country 1 players outside CollegeList use the non-prestige
                                ' numbers exactly, as they did in the first pass.
                                ElseIf .Country = 1 Then
                                    ' leftover is unknown if from the states or international
                                    ' the concept is these guys will be a bit learned and visit
                                    ' so do then general inputs
                                    ' current credits
                                    If c >= 2340 Then
                                        .SetScoutedCredits(5, 1)
                                    ElseIf c < 2340 And c >= 1950 Then
                                        t = GetRand()
                                        If t <= 90 Then
                                            .SetScoutedCredits(4, 1)
                                        Else
                                            .SetScoutedCredits(5, 1)
                                        End If
                                    ElseIf c < 1950 And c >= 1250 Then
                                        t = GetRand()
                                        If t <= 80 Then
                                            .SetScoutedCredits(3, 1)
                                        Else
                                            .SetScoutedCredits(4, 1)
                                        End If
                                    ElseIf c < 1250 And c >= 630 Then
                                        t = GetRand()
                                        If t <= 70 Then
                                            .SetScoutedCredits(2, 1)
                                        Else
                                            .SetScoutedCredits(3, 1)
                                        End If
                                    ElseIf c < 630 And c >= 1 Then
                                        t = GetRand()
                                        If t <= 65 Then
                                            .SetScoutedCredits(1, 1)
                                        Else
                                            .SetScoutedCredits(2, 1)
                                        End If
                                    ElseIf c < 1 Then
                                        t = GetRand()
                                        If t <= 55 Then
                                            .SetScoutedCredits(0, 1)
                                        Else
                                            .SetScoutedCredits(1, 1)
                                        End If
                                    End If

                                    ' potential credits
                                    If curCR >= 2340 Then
                                        .SetScoutedPotential(5, 1)
                                    ElseIf curCR < 2340 And curCR >= 1950 Then
                                        t = GetRand()
                                        If t <= 90 Then
                                            .SetScoutedPotential(4, 1)
                                        Else
                                            .SetScoutedPotential(5, 1)
                                        End If
                                    ElseIf curCR < 1950 And curCR >= 1250 Then
                                        t = GetRand()
                                        If t <= 80 Then
                                            .SetScoutedPotential(3, 1)
                                        Else
                                            .SetScoutedPotential(4, 1)
                                        End If
                                    ElseIf curCR < 1250 And curCR >= 630 Then
                                        t = GetRand()
                                        If t <= 70 Then
                                            .SetScoutedPotential(2, 1)
                                        Else
                                            .SetScoutedPotential(3, 1)
                                        End If
                                    ElseIf curCR < 630 Then
                                        t = GetRand()
                                        If t <= 60 Then
                                            .SetScoutedPotential(1, 1)
                                        Else
                                            .SetScoutedPotential(2, 1)
                                        End If
                                    End If
                                Else ' international
                                    ' current credits
                                    If c >= 2340 Then
                                        ' For international players the top band still grades 5.
                                        ' In the 1950 band a roll up to 80 gives 4, 81 to 90 gives
                                        ' 5, and higher gives 3. In the 1250 band, up to 70 gives
                                        ' 3, 71 to 85 gives 4, and higher gives 2. The 630 and 1
                                        ' bands use 60 and 55, and a miss there goes one tier up.
                                        .SetScoutedCredits(5, 1)
                                    ElseIf c < 2340 And c >= 1950 Then
                                        t = GetRand()
                                        If t <= 80 Then
                                            .SetScoutedCredits(4, 1)
                                        ElseIf t <= 90 Then
                                            .SetScoutedCredits(5, 1)
                                        Else
                                            .SetScoutedCredits(3, 1)
                                        End If
                                    ElseIf c < 1950 And c >= 1250 Then
                                        t = GetRand()
                                        If t <= 70 Then
                                            .SetScoutedCredits(3, 1)
                                        ElseIf t <= 85 Then
                                            .SetScoutedCredits(4, 1)
                                        Else
                                            .SetScoutedCredits(2, 1)
                                        End If
                                    ElseIf c < 1250 And c >= 630 Then
                                        t = GetRand()
                                        If t <= 60 Then
                                            .SetScoutedCredits(2, 1)
                                        Else
                                            .SetScoutedCredits(3, 1)
                                        End If
                                    ElseIf c < 630 And c >= 1 Then
                                        t = GetRand()
                                        If t <= 55 Then
                                            .SetScoutedCredits(1, 1)
                                        Else
                                            .SetScoutedCredits(2, 1)
                                        End If
                                    ElseIf c < 1 Then
                                        t = GetRand()
                                        If t <= 55 Then
                                            .SetScoutedCredits(0, 1)
                                        Else
                                            .SetScoutedCredits(1, 1)
                                        End If
                                    End If

                                    ' potential credits
                                    If curCR >= 2340 Then
                                        .SetScoutedPotential(5, 1)
                                    ElseIf curCR < 2340 And curCR >= 1950 Then
                                        t = GetRand()
                                        ' Potential for these players follows the current table:
                                        ' in this band a roll above 90 reports tier 3, below the
                                        ' band's own tier 4.
                                        If t <= 80 Then
                                            .SetScoutedPotential(4, 1)
                                        ElseIf t <= 90 Then
                                            .SetScoutedPotential(5, 1)
                                        Else
                                            .SetScoutedPotential(3, 1)
                                        End If
                                    ElseIf curCR < 1950 And curCR >= 1250 Then
                                        t = GetRand()
                                        If t <= 70 Then
                                            .SetScoutedPotential(3, 1)
                                        ElseIf t <= 85 Then
                                            .SetScoutedPotential(4, 1)
                                        Else
                                            .SetScoutedPotential(2, 1)
                                        End If
                                    ElseIf curCR < 1250 And curCR >= 630 Then
                                        t = GetRand()
                                        If t <= 60 Then
                                            .SetScoutedPotential(2, 1)
                                        Else
                                            .SetScoutedPotential(3, 1)
                                        End If
                                    ElseIf curCR < 630 Then
                                        t = GetRand()
                                        If t <= 55 Then
                                            .SetScoutedPotential(1, 1)
                                        Else
                                            .SetScoutedPotential(2, 1)
                                        End If
                                    End If
                                End If


                                ' reports should only ever show more hype than reality
                                For i = 1 To 2
                                    ' Runs after both passes for indices 1 and 2, and leaves
                                    ' current no higher than potential at each index. When current
                                    ' is higher, a roll at or below 50 lowers current to the
                                    ' potential grade; otherwise potential is raised to the
                                    ' current grade. Example: current 4 and potential 3 end as 3
                                    ' and 3 or as 4 and 4. The flag at index 3 is not touched.
                                    If .GetScoutedCredits(i) > .GetScoutedPotential(i) Then
                                        t = GetRand()
                                        If t <= 50 Then
                                            Call .SetScoutedCredits(.GetScoutedPotential(i), i)
                                        Else
                                            Call .SetScoutedPotential(.GetScoutedCredits(i), i)
                                        End If
                                    End If
                                Next i

                                ' The stored grades are the index-2 values after the consistency
                                ' step. The index-1 grades and the index-3 flag are not written to
                                ' the Scouted table.
                                params.Add(New insertParameterSQLite() With {.name = "@OrigCurrent", .value = PlayerList.Item(y).GetScoutedCredits(2)})
                                params.Add(New insertParameterSQLite() With {.name = "@OrigPotential", .value = PlayerList.Item(y).GetScoutedPotential(2)})
                                s = "INSERT INTO Scouted (PlayerID, Scouted, MockRank, OrigCurrent, OrigPotential) VALUES (@PlayerID, @Scouted, @MockRank, @OrigCurrent, @OrigPotential)"
                                ' Each row goes to the current owner's database through
                                ' preparedInsert. The SQL text is the same for every player and
                                ' only params changes; Scouted starts as False and MockRank as 0.
                                Call g_ownerDB(NonPlayerList.Item(x).NonPlayerID).preparedInsert(s, params, Nothing)

                            End With
                        End If

                    Next y

                Else ' all other human teams
                    ' Human owners who are not GMs, or whose TeamID is 0 or less, get one row for
                    ' each player whose TeamID is 500, with zeros for both stored grades. No rolls
                    ' are made and the players' scouted values are left as they were.
                    For y = 1 To PlayerList.Count
                        If PlayerList(y).TeamID = 500 Then
                            With PlayerList.Item(y)
                                params = New List(Of insertParameterSQLite)
                                params.Add(New insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(y).PlayerID})
                                params.Add(New insertParameterSQLite() With {.name = "@Scouted", .value = False})
                                params.Add(New insertParameterSQLite() With {.name = "@MockRank", .value = 0})
                                params.Add(New insertParameterSQLite() With {.name = "@OrigCurrent", .value = 0})
                                params.Add(New insertParameterSQLite() With {.name = "@OrigPotential", .value = 0})
                                s = "INSERT INTO Scouted (PlayerID, Scouted, MockRank, OrigCurrent, OrigPotential) VALUES (@PlayerID, @Scouted, @MockRank, @OrigCurrent, @OrigPotential)"
                                Call g_ownerDB(NonPlayerList.Item(x).NonPlayerID).preparedInsert(s, params, Nothing)
                            End With
                        End If
                    Next y

                End If
            End If
        Next x

        ' WorkoutPlayers and then InitializeMock run once, after every owner's Scouted table has
        ' been rebuilt, whether or not any non-player was human.
        Call WorkoutPlayers(False)
        Call InitializeMock()

    End Sub

End Module
