''' <summary>
''' Creates and re-rolls the league's people: general managers and four levels of coaches for teams
''' with empty seats, a pool of unattached staff, fresh traits and team placements for existing
''' players, and jersey numbers. Each new staff record is a clsNonPlayer built in a fixed order:
''' style traits, five first-slot ratings paid from a point budget that GetPoints draws by level,
''' second-slot ratings scaled up from the first, cleared history, then a salary written into
''' contract-year slots. New ids are NonPlayerList.Count + 1; the id goes onto the team before the
''' record is appended, and League.TotalOIDs grows by one for each record. TeamList, PlayerList,
''' NonPlayerList and League are shared state that every method here reads or changes.
''' FictionalizeNumbers checks numbers against TeamList rosters rather than against players' TeamID,
''' so the rosters must already hold the final squads when it runs.
''' </summary>
Public Class CFictional
#Region "Coaches & GMs"
    ''' <summary>
    ''' Fills every empty GM seat and every empty coach slot (levels 1 to 4) for TeamList items 33
    ''' through 64, using the DL point table (GetPoints with bDL = True). A slot is filled only when
    ''' it holds 0, so staff already seated stay as they are, and a second call adds nothing for a
    ''' team that is already full. Pay in this method is a tenth of a rating-weighted sum, held
    ''' between 50,000 and 1,000,000.
    ''' </summary>
    Public Sub FictionalDLCoaches(ByVal bInitCreate As Boolean)
        Dim lp As Integer
        Dim lp2 As Integer
        Dim lp3 As Integer
        Dim intPoints As Integer
        Dim tmpCoach As New clsNonPlayer
        Dim intTmpID As Integer
        Dim intRoll As Integer
        Dim intTotalPoints As Integer
        ' Shares are read from indexes 1 to 5, one per rating, matching the final step that
        ' applies them: 1 strategy, 2 offense evaluation, 3 defense evaluation, 4 player
        ' development, 5 potential evaluation. Each holds the percent of the leftover budget that
        ' its rating receives.
        Dim intPercents(5) As Integer
        Dim intEval As Integer
        Dim intCurrentPoint As Integer
        Dim intOffPercent As Integer
        Dim intContractYears As Integer
        Dim intOrigDemand As Integer
        Dim intCash As Integer

        ' Teams are addressed by their position in TeamList, so the list must hold at least 64
        ' items for this range.
        For lp = 33 To 64
            ' The contract length is drawn once per team, so that team's GM and every coach
            ' created for it in this pass share the same number of paid years.
            intContractYears = RandomRange(1, 4)
            ' This one-pass loop keeps lp2 at 1 while the GM is built, so GetPoints uses its
            ' level-1 range and the second-slot scaling below takes its first branch.
            For lp2 = 1 To 1
                ' A GMID of 0 marks an empty GM seat; only then is a record created.
                If TeamList.Item(lp).GMID = 0 Then
                    intEval = lp2
                    ' The budget covers all five first-slot ratings, including their 20-point
                    ' starting values, which is why 100 is subtracted before any extra points are
                    ' handed out.
                    intPoints = GetPoints(lp2, True)
                    intTotalPoints = intPoints
                    ' The record is appended at the end of this block, so it lands at position
                    ' Count + 1 in the 1-based NonPlayerList and its id matches that position.
                    intTmpID = (NonPlayerList.Count + 1)
                    ' The team gets the id before the record exists in the list; nothing between
                    ' here and the append reads NonPlayerList by this id.
                    TeamList.Item(lp).GMID = intTmpID
                    tmpCoach = New clsNonPlayer
                    With tmpCoach
                        ' Age is drawn from 35 to 65 for every generated staff member, GMs and
                        ' coaches alike.
                        .Age = RandomRange(35, 65)
                        .Attitude = 100
                        ' GMs carry CoachLevel 4, the same number as fourth-level coaches; IsGM
                        ' and IsCoach are what tell the two apart.
                        .CoachLevel = 4
                        .ContractYears = intContractYears
                        .Country = 1
                        ' Style traits are independent draws; none of them depends on ratings or
                        ' budget.
                        .CrashDefReb = RandomRange(2, 9)
                        .CrashOffReb = RandomRange(2, 9)
                        .DefIntesity = RandomRange(1, 10)
                        ' Destiny is drawn first because Personality below is banded by it.
                        .Destiny = ChooseDestiny()
                        .FireRating = 0
                        .FullCtD = RandomRange(1, 6)
                        .GMPlayoffs = 0
                        .GMTitles = 0
                        .GMWinSeasons = 0
                        .Greed = RandomRange(2, 9)
                        ' GMs are always gender 0, so their first names and photos come from the
                        ' gender-0 pools.
                        .Gender = 0
                        intRoll = RandomRange(1, 100)
                        .IsCoach = False
                        .IsGM = True
                        .IsHuman = False
                        .NonPlayerID = intTmpID
                        ' One 1-to-10 roll sets both OffPace here and ZoneD further down: 3 or
                        ' less gives OffPace 2 to 9 and ZoneD 1 to 5, anything higher gives
                        ' OffPace 5 to 10 and ZoneD 1 to 2. Nothing reassigns intRoll in between,
                        ' which is what keeps the two traits tied.
                        intRoll = RandomRange(1, 10)
                        If intRoll <= 3 Then
                            .OffPace = RandomRange(2, 9)
                        Else
                            .OffPace = RandomRange(5, 10)
                        End If
                        ' The Personality bands overlap at 2, 4, 6 and 8, so neighbouring Destiny
                        ' groups can produce the same Personality; any Destiny value not listed
                        ' falls to the 8-to-10 band.
                        If .Destiny = 10 Or .Destiny = 15 Then
                            .Personality = RandomRange(1, 2)
                        ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Then
                            .Personality = RandomRange(2, 4)
                        ElseIf .Destiny = 2 Or .Destiny = 6 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Then
                            .Personality = RandomRange(4, 7)
                        ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Then
                            .Personality = RandomRange(6, 8)
                        Else
                            .Personality = RandomRange(8, 10)
                        End If
                        .PlayerPref = RandomRange(2, 9)
                        .Rotation = RandomRange(2, 9)
                        ' The record names its team through TeamID while the team names it through
                        ' GMID; both sides must change together if either is edited later.
                        .TeamID = TeamList.Item(lp).TeamID
                        ' UniqueNPID is set from the id just assigned, so it follows the same
                        ' Count + 1 rule.
                        .UniqueNPID = .NonPlayerID
                        If intRoll <= 3 Then
                            .ZoneD = RandomRange(1, 5)
                        Else
                            .ZoneD = RandomRange(1, 2)
                        End If
                        ' Gender must be set before the name lookup because GetFirstName takes it
                        ' as an argument.
                        .SetFirstName(GetFirstName(True, "US", .Gender))
                        .SetLastName(GetLastName(True, "US"))
                        ' All five first-slot ratings start at 20; the 100 taken from the budget
                        ' just below pays for them.
                        .SetEvalDef(20, 1)
                        .SetDevPlayer(20, 1)
                        .SetEvalOff(20, 1)
                        .SetStrategy(20, 1)
                        .SetEvalPot(20, 1)
                        ' Example: a budget of 300 leaves 200 points to spread after the five base
                        ' ratings.
                        intPoints = intPoints - 100
                        ' The split roll: 1 to 5 gives each rating 20% of what is left and ends
                        ' the split; 6 to 30 gives one rating up to 40 points (6-10 defense, 11-15
                        ' development, 16-20 offense, 21-25 strategy, 26-30 potential); 31 to 100
                        ' gives each rating 10 points when at least 50 remain, otherwise 10% each
                        ' and keeps half.
                        intRoll = RandomRange(1, 100)
                        ' Example with 200 points: each rating gains Int(200 * 0.2) = 40 and
                        ' reaches 60; the budget becomes 0, so the percentage pass below adds
                        ' nothing.
                        If intRoll <= 5 Then
                            .SetEvalDef(.GetEvalDef(1) + Int(intPoints * 0.2), 1)
                            .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * 0.2), 1)
                            .SetEvalOff(.GetEvalOff(1) + Int(intPoints * 0.2), 1)
                            .SetStrategy(.GetStrategy(1) + Int(intPoints * 0.2), 1)
                            .SetEvalPot(.GetEvalPot(1) + Int(intPoints * 0.2), 1)
                            intPoints = 0
                        ElseIf intRoll <= 10 Then
                            ' With 40 or more points the chosen rating gains exactly 40 and the
                            ' rest carries on; with fewer, it takes the whole remainder and the
                            ' budget reaches 0.
                            If intPoints >= 40 Then
                                .SetEvalDef(.GetEvalDef(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetEvalDef(.GetEvalDef(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 15 Then
                            If intPoints >= 40 Then
                                .SetDevPlayer(.GetDevPlayer(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetDevPlayer(.GetDevPlayer(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 20 Then
                            If intPoints >= 40 Then
                                .SetEvalOff(.GetEvalOff(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetEvalOff(.GetEvalOff(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 25 Then
                            If intPoints >= 40 Then
                                .SetStrategy(.GetStrategy(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetStrategy(.GetStrategy(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 30 Then
                            If intPoints >= 40 Then
                                .SetEvalPot(.GetEvalPot(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetEvalPot(.GetEvalPot(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        Else
                            ' Example with 200 points: all five ratings rise to 30 and 150 points
                            ' carry into the percentage pass.
                            If intPoints >= 50 Then
                                .SetEvalDef(.GetEvalDef(1) + 10, 1)
                                .SetDevPlayer(.GetDevPlayer(1) + 10, 1)
                                .SetEvalOff(.GetEvalOff(1) + 10, 1)
                                .SetStrategy(.GetStrategy(1) + 10, 1)
                                .SetEvalPot(.GetEvalPot(1) + 10, 1)
                                intPoints = intPoints - 50
                            Else
                                ' With fewer than 50 points each rating gains a tenth of the
                                ' remainder and half carries on; for 45 points that is Int(4.5) =
                                ' 4 each and Int(22.5) = 22 carried, so the other 23 are dropped.
                                .SetEvalDef(.GetEvalDef(1) + Int(intPoints * 0.1), 1)
                                .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * 0.1), 1)
                                .SetEvalOff(.GetEvalOff(1) + Int(intPoints * 0.1), 1)
                                .SetStrategy(.GetStrategy(1) + Int(intPoints * 0.1), 1)
                                .SetEvalPot(.GetEvalPot(1) + Int(intPoints * 0.1), 1)
                                intPoints = Int(intPoints * 0.5)
                            End If
                        End If
                        ' Every branch above leaves the budget at 0 or more, so this pass always
                        ' runs; with a budget of 0 every share adds nothing.
                        If intPoints >= 0 Then
                            For lp3 = 1 To 5
                                ' intPercents is reused for every record in the loop, so the
                                ' shares are cleared each time.
                                intPercents(lp3) = 0
                            Next lp3
                            ' The strategy share is drawn first, from 15 to 45 percent. If that
                            ' share would lift strategy above 95, it is cut to the largest percent
                            ' that keeps it at 95: strategy 60 with 200 points and a roll of 45
                            ' gives Int((35 / 200) * 100) = 17, and 60 + Int(0.17 * 200) = 94.
                            intRoll = RandomRange(15, 45)
                            ' Ratings here are at most 80 (20 base plus at most 60 from the 20%
                            ' branch, given GetPoints' ranges), so with a budget of 0 this test
                            ' holds and the Else division is not reached.
                            If .GetStrategy(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(1) = intRoll
                            Else
                                intPercents(1) = Int(((95 - .GetStrategy(1)) / intPoints) * 100)
                            End If
                            ' A coin flip decides whether offense or defense is drawn next;
                            ' whichever goes first gets the wider range.
                            intRoll = RandomRange(1, 100)
                            If intRoll <= 50 Then
                                ' The upper bound 100 - share1 - 20 holds back 20 percent for
                                ' later shares, and the defense draw holds back 10 more, so every
                                ' later draw keeps an upper bound of at least 10. Example:
                                ' strategy 30 lets offense draw from 1 to 50.
                                intRoll = RandomRange(1, 100 - intPercents(1) - 20)
                                If .GetEvalOff(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(2) = intRoll
                                Else
                                    intPercents(2) = Int(((95 - .GetEvalOff(1)) / intPoints) * 100)
                                End If
                                ' Continuing the example, strategy 30 and offense 25 let defense
                                ' draw from 1 to 35; the 95 test works the same way as for
                                ' strategy.
                                intRoll = RandomRange(1, 100 - intPercents(1) - intPercents(2) - 10)
                                If .GetEvalDef(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(3) = intRoll
                                Else
                                    intPercents(3) = Int(((95 - .GetEvalDef(1)) / intPoints) * 100)
                                End If
                            Else
                                ' Same two draws as the other branch with defense first and
                                ' offense second, each held to 95 in the same way.
                                intRoll = RandomRange(1, 100 - intPercents(1) - 20)
                                If .GetEvalDef(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(3) = intRoll
                                Else
                                    intPercents(3) = Int(((95 - .GetEvalDef(1)) / intPoints) * 100)
                                End If
                                intRoll = RandomRange(1, 100 - intPercents(1) - intPercents(3) - 10)
                                If .GetEvalOff(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(2) = intRoll
                                Else
                                    intPercents(2) = Int(((95 - .GetEvalOff(1)) / intPoints) * 100)
                                End If
                            End If
                            ' Development may take up to everything still unassigned, which can
                            ' leave potential with 0.
                            intRoll = RandomRange(1, 100 - intPercents(1) - intPercents(2) - intPercents(3))
                            If .GetDevPlayer(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(4) = intRoll
                            Else
                                intPercents(4) = Int(((95 - .GetDevPlayer(1)) / intPoints) * 100)
                            End If
                            ' Potential gets exactly what remains, so before its own 95 test the
                            ' five shares add up to 100.
                            intRoll = 100 - intPercents(1) - intPercents(2) - intPercents(3) - intPercents(4)
                            If .GetEvalPot(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(5) = intRoll
                            Else
                                intPercents(5) = Int(((95 - .GetEvalPot(1)) / intPoints) * 100)
                            End If
                            ' Since potential takes the remainder, a shortfall from 100 can only
                            ' come from the potential cut. A fifth of it, rounded down, goes back
                            ' to each share, so up to 4 percent can stay unused: a shortfall of 12
                            ' adds Int(2.4) = 2 to each share and restores 10.
                            intRoll = 100 - intPercents(1) - intPercents(2) - intPercents(3) - intPercents(4) - intPercents(5)
                            If intRoll > 0 Then
                                intPercents(1) = intPercents(1) + Int(intRoll * 0.2)
                                intPercents(2) = intPercents(2) + Int(intRoll * 0.2)
                                intPercents(3) = intPercents(3) + Int(intRoll * 0.2)
                                intPercents(4) = intPercents(4) + Int(intRoll * 0.2)
                                intPercents(5) = intPercents(5) + Int(intRoll * 0.2)
                            End If
                            ' Shares turn into points with truncation. Example: 210 points with
                            ' strategy/offense/defense/development/potential shares of
                            ' 30/25/20/15/10 add 63, 52, 42, 31 and 21, taking ratings of 30 to
                            ' 93, 82, 72, 61 and 51.
                            .SetEvalDef(.GetEvalDef(1) + Int(intPoints * (intPercents(3) / 100)), 1)
                            .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * (intPercents(4) / 100)), 1)
                            .SetEvalOff(.GetEvalOff(1) + Int(intPoints * (intPercents(2) / 100)), 1)
                            .SetStrategy(.GetStrategy(1) + Int(intPoints * (intPercents(1) / 100)), 1)
                            .SetEvalPot(.GetEvalPot(1) + Int(intPoints * (intPercents(5) / 100)), 1)
                            ' The budget is marked as spent once the shares have been applied.
                            intPoints = 0
                        End If
                        ' The 95 tests work share by share, and the shortfall added back can lift
                        ' a rating further, so each first-slot rating is capped at 100 here.
                        If .GetEvalDef(1) > 100 Then
                            .SetEvalDef(100, 1)
                        End If
                        If .GetDevPlayer(1) > 100 Then
                            .SetDevPlayer(100, 1)
                        End If
                        If .GetEvalOff(1) > 100 Then
                            .SetEvalOff(100, 1)
                        End If
                        If .GetStrategy(1) > 100 Then
                            .SetStrategy(100, 1)
                        End If
                        If .GetEvalPot(1) > 100 Then
                            .SetEvalPot(100, 1)
                        End If
                        ' Second-slot values are the first-slot values raised by a percent rolled
                        ' separately for each rating: 0-10 for level 1, 5-15 for level 2, 0-15
                        ' otherwise. Example: 72 with a roll of 8 gives Int(72 * 1.08) = 77. For
                        ' GMs lp2 is 1, so the 0-10 range applies.
                        If lp2 = 1 Then
                            intRoll = RandomRange(0, 10)
                            .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                        ElseIf lp2 = 2 Then
                            intRoll = RandomRange(5, 15)
                            .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                        Else
                            intRoll = RandomRange(0, 15)
                            .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                        End If
                        ' Scaling can push a value past 100 (96 with a roll of 10 gives Int(105.6)
                        ' = 105), so the second slot is capped again.
                        If .GetEvalDef(2) > 100 Then
                            .SetEvalDef(100, 2)
                        End If
                        If .GetDevPlayer(2) > 100 Then
                            .SetDevPlayer(100, 2)
                        End If
                        If .GetEvalOff(2) > 100 Then
                            .SetEvalOff(100, 2)
                        End If
                        If .GetStrategy(2) > 100 Then
                            .SetStrategy(100, 2)
                        End If
                        If .GetEvalPot(2) > 100 Then
                            .SetEvalPot(100, 2)
                        End If
                        ' Career counters in slots 1 to 3 start at zero for a newly created
                        ' record.
                        For lp3 = 1 To 3
                            .SetExperience(0, lp3)
                            .SetLosses(0, lp3)
                            .SetPlayoffs(0, lp3)
                            .SetTitles(0, lp3)
                            .SetWins(0, lp3)
                        Next lp3
                        ' The five per-index tables are cleared over indexes 1 to 136, so a new
                        ' record starts with no stored values in any of them.
                        For lp3 = 1 To 136
                            .SetChancesLeft(0, lp3)
                            .SetCurrentDemand(0, lp3)
                            .SetMinimumAccepting(0, lp3)
                            .SetMinimumYears(0, lp3)
                            .SetYearsDemand(0, lp3)
                        Next lp3
                        ' Pay comes from first-slot ratings: strategy counts 75,000 per 100 points
                        ' and each other rating 400,000. The total is cut to a tenth and held
                        ' between 50,000 and 1,000,000. Example: 93, 82, 72, 51, 61 give 69,750 +
                        ' 1,064,000 = 1,133,750, then 113,375.
                        intCash = 0
                        ' CLng(...) / 100 is floating division, so the fraction of 100 is kept
                        ' before multiplying; each running total is stored back into the Integer
                        ' intCash.
                        intCash = intCash + (CLng(.GetStrategy(1)) / 100 * 75000)
                        intCash = intCash + (CLng(.GetEvalOff(1)) / 100 * 400000)
                        intCash = intCash + (CLng(.GetEvalDef(1)) / 100 * 400000)
                        intCash = intCash + (CLng(.GetEvalPot(1)) / 100 * 400000)
                        intCash = intCash + (CLng(.GetDevPlayer(1)) / 100 * 400000)
                        ' Int truncates the tenth before the bounds are checked.
                        intCash = Int(intCash * 0.1)
                        ' The upper bound is checked first; a total at or below 50,000 is raised
                        ' to 50,000.
                        If intCash >= 1000000 Then
                            intCash = 1000000
                        ElseIf intCash <= 50000 Then
                            intCash = 50000
                        End If
                        ' All seven contract-year slots are zeroed first, so only the first
                        ' ContractYears slots (1 to 4 from the team's draw) hold the salary.
                        For lp3 = 1 To 7
                            .SetContractYear(0, lp3)
                        Next lp3
                        ' The same yearly amount fills every paid slot; pay does not change from
                        ' year to year.
                        For lp3 = 1 To .ContractYears
                            .SetContractYear(intCash, lp3)
                        Next lp3
                        ' Gender-0 photo files are numbered from 1 up to CoachEnd_M, and clothing
                        ' styles from 1 up to ClothesEnd_M.
                        intRoll = RandomRange(1, CoachEnd_M)
                        .SetNonPlayerPhoto(CStr(intRoll) & ".png")
                        intRoll = RandomRange(1, ClothesEnd_M)
                        .CoachStyle = intRoll
                        .SetNPPassword("password")
                    End With
                    ' Appending puts the record at position intTmpID, matching the GMID already
                    ' stored on the team.
                    NonPlayerList.Add(tmpCoach)
                    ' League.TotalOIDs counts one for each record created, GM or coach.
                    League.TotalOIDs += 1
                End If
            Next lp2
            ' Coach slots 1 to 4 go through the same steps; lp2 is both the slot and the
            ' CoachLevel, and it picks the GetPoints range and the second-slot scaling range.
            For lp2 = 1 To 4
                ' A coach id of 0 for this level marks an empty slot.
                If TeamList.Item(lp).GetCoachID(lp2) = 0 Then
                    ' Higher levels get smaller DL budgets: level 1 draws 275-335 while level 4
                    ' draws 150-200.
                    intPoints = GetPoints(lp2, True)
                    intTotalPoints = intPoints
                    ' Same id rule as the GM: count plus one, stored on the team first and
                    ' appended at the end of the block.
                    intTmpID = (NonPlayerList.Count + 1)
                    ' The team's coach slot for this level receives the id, so each level maps to
                    ' exactly one record.
                    TeamList.Item(lp).SetCoachID(intTmpID, lp2)
                    tmpCoach = New clsNonPlayer
                    With tmpCoach
                        .Age = RandomRange(35, 65)
                        .Attitude = 100
                        ' CoachLevel follows the slot, so a level-3 slot gets a record with
                        ' CoachLevel 3.
                        .CoachLevel = lp2
                        .ContractYears = intContractYears
                        .Country = 1
                        .CrashDefReb = RandomRange(2, 9)
                        .CrashOffReb = RandomRange(2, 9)
                        .DefIntesity = RandomRange(1, 10)
                        .Destiny = ChooseDestiny()
                        .FireRating = 0
                        .FullCtD = RandomRange(1, 6)
                        .GMPlayoffs = 0
                        .GMTitles = 0
                        .GMWinSeasons = 0
                        .Greed = RandomRange(2, 9)
                        ' About 2 coaches in 100 at every level, level 1 included, are gender 1 in
                        ' this method; FictionalCoaches keeps its level-1 coaches at gender 0.
                        intRoll = RandomRange(1, 100)
                        If intRoll <= 2 Then
                            .Gender = 1
                        Else
                            .Gender = 0
                        End If
                        ' Coaches are marked IsCoach and not IsGM, which separates a level-4 coach
                        ' from a GM sharing CoachLevel 4.
                        .IsCoach = True
                        .IsGM = False
                        .IsHuman = False
                        .NonPlayerID = intTmpID
                        ' As for GMs, one 1-to-10 roll drives both OffPace and, further down,
                        ' ZoneD.
                        intRoll = RandomRange(1, 10)
                        If intRoll <= 3 Then
                            .OffPace = RandomRange(2, 9)
                        Else
                            .OffPace = RandomRange(5, 10)
                        End If
                        ' Personality is banded by Destiny exactly as for GMs.
                        If .Destiny = 10 Or .Destiny = 15 Then
                            .Personality = RandomRange(1, 2)
                        ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Then
                            .Personality = RandomRange(2, 4)
                        ElseIf .Destiny = 2 Or .Destiny = 6 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Then
                            .Personality = RandomRange(4, 7)
                        ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Then
                            .Personality = RandomRange(6, 8)
                        Else
                            .Personality = RandomRange(8, 10)
                        End If
                        .PlayerPref = RandomRange(2, 9)
                        .Rotation = RandomRange(2, 9)
                        .TeamID = TeamList.Item(lp).TeamID
                        .UniqueNPID = .NonPlayerID
                        ' intRoll still holds the 1-to-10 roll here, so ZoneD follows the same
                        ' low/high split as OffPace.
                        If intRoll <= 3 Then
                            .ZoneD = RandomRange(1, 5)
                        Else
                            .ZoneD = RandomRange(1, 2)
                        End If
                        ' The first-name lookup gets this record's gender, so gender-1 coaches
                        ' draw from a different name pool.
                        .SetFirstName(GetFirstName(True, "US", .Gender))
                        .SetLastName(GetLastName(True, "US"))
                        ' Base ratings of 20 each, paid for by the 100 subtracted below.
                        .SetEvalDef(20, 1)
                        .SetDevPlayer(20, 1)
                        .SetEvalOff(20, 1)
                        .SetStrategy(20, 1)
                        .SetEvalPot(20, 1)
                        ' Example for level 2: a budget of 250 leaves 150 points after the base.
                        intPoints = intPoints - 100
                        ' The split table is the same as for GMs; with 150 points, a roll of 12
                        ' gives development 40 and leaves 110.
                        intRoll = RandomRange(1, 100)
                        If intRoll <= 5 Then
                            .SetEvalDef(.GetEvalDef(1) + Int(intPoints * 0.2), 1)
                            .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * 0.2), 1)
                            .SetEvalOff(.GetEvalOff(1) + Int(intPoints * 0.2), 1)
                            .SetStrategy(.GetStrategy(1) + Int(intPoints * 0.2), 1)
                            .SetEvalPot(.GetEvalPot(1) + Int(intPoints * 0.2), 1)
                            intPoints = 0
                        ElseIf intRoll <= 10 Then
                            ' As above, a rating gains 40 and the rest carries forward; with fewer
                            ' than 40 points the whole remainder goes to this rating.
                            If intPoints >= 40 Then
                                .SetEvalDef(.GetEvalDef(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetEvalDef(.GetEvalDef(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 15 Then
                            If intPoints >= 40 Then
                                .SetDevPlayer(.GetDevPlayer(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetDevPlayer(.GetDevPlayer(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 20 Then
                            If intPoints >= 40 Then
                                .SetEvalOff(.GetEvalOff(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetEvalOff(.GetEvalOff(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 25 Then
                            If intPoints >= 40 Then
                                .SetStrategy(.GetStrategy(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetStrategy(.GetStrategy(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 30 Then
                            If intPoints >= 40 Then
                                .SetEvalPot(.GetEvalPot(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetEvalPot(.GetEvalPot(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        Else
                            ' Example: 150 points take every rating to 30 and carry 100 into the
                            ' percentage pass.
                            If intPoints >= 50 Then
                                .SetEvalDef(.GetEvalDef(1) + 10, 1)
                                .SetDevPlayer(.GetDevPlayer(1) + 10, 1)
                                .SetEvalOff(.GetEvalOff(1) + 10, 1)
                                .SetStrategy(.GetStrategy(1) + 10, 1)
                                .SetEvalPot(.GetEvalPot(1) + 10, 1)
                                intPoints = intPoints - 50
                            Else
                                .SetEvalDef(.GetEvalDef(1) + Int(intPoints * 0.1), 1)
                                .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * 0.1), 1)
                                .SetEvalOff(.GetEvalOff(1) + Int(intPoints * 0.1), 1)
                                .SetStrategy(.GetStrategy(1) + Int(intPoints * 0.1), 1)
                                .SetEvalPot(.GetEvalPot(1) + Int(intPoints * 0.1), 1)
                                intPoints = Int(intPoints * 0.5)
                            End If
                        End If
                        ' The percentage pass matches the GM block, with every share drawn through
                        ' RandomRange.
                        If intPoints >= 0 Then
                            For lp3 = 1 To 5
                                intPercents(lp3) = 0
                            Next lp3
                            ' Example with 100 points and strategy 30: a roll of 40 gives 30 + 40
                            ' = 70, under 95, so the share stays 40.
                            intRoll = RandomRange(15, 45)
                            If .GetStrategy(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(1) = intRoll
                            Else
                                intPercents(1) = Int(((95 - .GetStrategy(1)) / intPoints) * 100)
                            End If
                            intRoll = RandomRange(1, 100)
                            ' Offense or defense is drawn next at even odds; holding back 20 and
                            ' then 10 percent keeps every later range non-empty.
                            If intRoll <= 50 Then
                                intRoll = RandomRange(1, 100 - intPercents(1) - 20)
                                If .GetEvalOff(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(2) = intRoll
                                Else
                                    intPercents(2) = Int(((95 - .GetEvalOff(1)) / intPoints) * 100)
                                End If
                                intRoll = RandomRange(1, 100 - intPercents(1) - intPercents(2) - 10)
                                If .GetEvalDef(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(3) = intRoll
                                Else
                                    intPercents(3) = Int(((95 - .GetEvalDef(1)) / intPoints) * 100)
                                End If
                            Else
                                ' Defense first in this branch, then offense, each held to 95.
                                intRoll = RandomRange(1, 100 - intPercents(1) - 20)
                                If .GetEvalDef(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(3) = intRoll
                                Else
                                    intPercents(3) = Int(((95 - .GetEvalDef(1)) / intPoints) * 100)
                                End If
                                intRoll = RandomRange(1, 100 - intPercents(1) - intPercents(3) - 10)
                                If .GetEvalOff(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(2) = intRoll
                                Else
                                    intPercents(2) = Int(((95 - .GetEvalOff(1)) / intPoints) * 100)
                                End If
                            End If
                            ' Development's upper bound is whatever percent is left, so potential
                            ' may end up with nothing.
                            intRoll = RandomRange(1, 100 - intPercents(1) - intPercents(2) - intPercents(3))
                            If .GetDevPlayer(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(4) = intRoll
                            Else
                                intPercents(4) = Int(((95 - .GetDevPlayer(1)) / intPoints) * 100)
                            End If
                            ' Potential takes the remainder unless that would lift it above 95.
                            intRoll = 100 - intPercents(1) - intPercents(2) - intPercents(3) - intPercents(4)
                            If .GetEvalPot(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(5) = intRoll
                            Else
                                intPercents(5) = Int(((95 - .GetEvalPot(1)) / intPoints) * 100)
                            End If
                            ' Any shortfall from a cut potential share is spread back a fifth per
                            ' share, rounded down.
                            intRoll = 100 - intPercents(1) - intPercents(2) - intPercents(3) - intPercents(4) - intPercents(5)
                            If intRoll > 0 Then
                                intPercents(1) = intPercents(1) + Int(intRoll * 0.2)
                                intPercents(2) = intPercents(2) + Int(intRoll * 0.2)
                                intPercents(3) = intPercents(3) + Int(intRoll * 0.2)
                                intPercents(4) = intPercents(4) + Int(intRoll * 0.2)
                                intPercents(5) = intPercents(5) + Int(intRoll * 0.2)
                            End If
                            ' Shares are applied to the carried budget with truncation; the budget
                            ' is then marked spent.
                            .SetEvalDef(.GetEvalDef(1) + Int(intPoints * (intPercents(3) / 100)), 1)
                            .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * (intPercents(4) / 100)), 1)
                            .SetEvalOff(.GetEvalOff(1) + Int(intPoints * (intPercents(2) / 100)), 1)
                            .SetStrategy(.GetStrategy(1) + Int(intPoints * (intPercents(1) / 100)), 1)
                            .SetEvalPot(.GetEvalPot(1) + Int(intPoints * (intPercents(5) / 100)), 1)
                            intPoints = 0
                        End If
                        ' First-slot caps at 100 catch anything the spread-back shortfall pushed
                        ' over.
                        If .GetEvalDef(1) > 100 Then
                            .SetEvalDef(100, 1)
                        End If
                        If .GetDevPlayer(1) > 100 Then
                            .SetDevPlayer(100, 1)
                        End If
                        If .GetEvalOff(1) > 100 Then
                            .SetEvalOff(100, 1)
                        End If
                        If .GetStrategy(1) > 100 Then
                            .SetStrategy(100, 1)
                        End If
                        If .GetEvalPot(1) > 100 Then
                            .SetEvalPot(100, 1)
                        End If

                        ''Changed on 04Nov13
                        ''Changed potential effect for 2nd coaching level
                        ''Changed potential effect for logic positions across all coaching levels
                        If lp2 = 1 Then
                            ' For coaches lp2 runs from 1 to 4, so all three scaling ranges are
                            ' used: level 1 gets 0-10 percent, level 2 5-15, levels 3 and 4 0-15.
                            ' Example: level-2 defense 60 with a roll of 12 gives Int(60 * 1.12) =
                            ' 67.
                            intRoll = RandomRange(0, 10)
                            .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                        ElseIf lp2 = 2 Then
                            ' Level 2 always gets at least a 5 percent raise, so its second-slot
                            ' values are never below the first slot (before the cap).
                            intRoll = RandomRange(5, 15)
                            .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                        Else
                            ' Levels 3 and 4 share this 0-15 range; a roll of 0 leaves the second
                            ' slot equal to the first.
                            intRoll = RandomRange(0, 15)
                            .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                        End If
                        ' Second-slot caps at 100, needed because scaling can exceed it.
                        If .GetEvalDef(2) > 100 Then
                            .SetEvalDef(100, 2)
                        End If
                        If .GetDevPlayer(2) > 100 Then
                            .SetDevPlayer(100, 2)
                        End If
                        If .GetEvalOff(2) > 100 Then
                            .SetEvalOff(100, 2)
                        End If
                        If .GetStrategy(2) > 100 Then
                            .SetStrategy(100, 2)
                        End If
                        If .GetEvalPot(2) > 100 Then
                            .SetEvalPot(100, 2)
                        End If
                        ' History counters and the five per-index tables start empty, as for GMs.
                        For lp3 = 1 To 3
                            .SetExperience(0, lp3)
                            .SetLosses(0, lp3)
                            .SetPlayoffs(0, lp3)
                            .SetTitles(0, lp3)
                            .SetWins(0, lp3)
                        Next lp3
                        For lp3 = 1 To 136
                            .SetChancesLeft(0, lp3)
                            .SetCurrentDemand(0, lp3)
                            .SetMinimumAccepting(0, lp3)
                            .SetMinimumYears(0, lp3)
                            .SetYearsDemand(0, lp3)
                        Next lp3
                        ' Coaches here are paid with the same formula and bounds as the DL GMs;
                        ' the coach level does not change the amount.
                        intCash = 0
                        intCash = intCash + (CLng(.GetStrategy(1)) / 100 * 75000)
                        intCash = intCash + (CLng(.GetEvalOff(1)) / 100 * 400000)
                        intCash = intCash + (CLng(.GetEvalDef(1)) / 100 * 400000)
                        intCash = intCash + (CLng(.GetEvalPot(1)) / 100 * 400000)
                        intCash = intCash + (CLng(.GetDevPlayer(1)) / 100 * 400000)
                        intCash = Int(intCash * 0.1)
                        ' Example: ratings of 30 across the board give 22,500 + 480,000 = 502,500,
                        ' a tenth of which is 50,250, just above the 50,000 floor.
                        If intCash >= 1000000 Then
                            intCash = 1000000
                        ElseIf intCash <= 50000 Then
                            intCash = 50000
                        End If
                        For lp3 = 1 To 7
                            .SetContractYear(0, lp3)
                        Next lp3
                        ' The same yearly amount fills the first ContractYears slots; the other
                        ' slots stay 0 from the loop above.
                        For lp3 = 1 To .ContractYears
                            .SetContractYear(intCash, lp3)
                        Next lp3
                        ' Gender-1 photos and styles are numbered from 1000 up to 999 + CoachEnd_F
                        ' and 999 + ClothesEnd_F, so they never overlap the gender-0 numbers that
                        ' start at 1.
                        If .Gender = 0 Then
                            intRoll = RandomRange(1, CoachEnd_M)
                            .SetNonPlayerPhoto(CStr(intRoll) & ".png")
                            intRoll = RandomRange(1, ClothesEnd_M)
                            .CoachStyle = intRoll
                        Else
                            ' With CoachEnd_F at 1 this always yields 1000, the first gender-1
                            ' photo.
                            intRoll = RandomRange(1000, 999 + CoachEnd_F)
                            .SetNonPlayerPhoto(CStr(intRoll) & ".png")
                            intRoll = RandomRange(1000, 999 + ClothesEnd_F)
                            .CoachStyle = intRoll
                        End If
                        .SetNPPassword("password")
                    End With
                    ' Appended at position intTmpID to match the id stored on the team; TotalOIDs
                    ' counts the record.
                    NonPlayerList.Add(tmpCoach)
                    League.TotalOIDs += 1
                End If
            Next lp2
        Next lp
    End Sub
    ''' <summary>
    ''' Same creation logic as FictionalDLCoaches, but for TeamList items 1 to iNumTeams with the
    ''' larger non-DL budgets and different pay rules. It then adds 25 rounds of unattached staff,
    ''' one GM and four coaches per round, 125 records in all, each with TeamID 0 and no paid years.
    ''' </summary>
    Public Sub FictionalCoaches(ByVal bInitCreate As Boolean, ByVal iNumTeams As Integer)
        Dim lp As Integer
        Dim lp2 As Integer
        Dim lp3 As Integer
        Dim intPoints As Integer
        Dim tmpCoach As New clsNonPlayer
        Dim intTmpID As Integer
        Dim intRoll As Integer
        Dim intTotalPoints As Integer
        Dim intPercents(5) As Integer
        Dim intEval As Integer
        Dim intCurrentPoint As Integer
        Dim intOffPercent As Integer
        Dim intContractYears As Integer
        Dim intOrigDemand As Integer
        Dim intCash As Integer
        ' Teams 1 to iNumTeams are visited, so TeamList must hold at least that many items.
        For lp = 1 To iNumTeams
            ' As in the DL method, one contract length per team is shared by its new GM and
            ' coaches.
            intContractYears = RandomRange(1, 4)

            '###########################################
            '########  Begin GM Creator
            '###########################################

            For lp2 = 1 To 1
                ' Only an empty GM seat (GMID 0) gets a new record.
                If TeamList.Item(lp).GMID = 0 Then
                    intEval = lp2
                    ' Non-DL budgets run higher than DL ones: the GM's level-1 range is 325-400
                    ' instead of 275-335.
                    intPoints = GetPoints(lp2, False)
                    intTotalPoints = intPoints
                    ' Same id rule: count plus one, written to the team before the record is
                    ' appended.
                    intTmpID = (NonPlayerList.Count + 1)
                    TeamList.Item(lp).GMID = intTmpID
                    tmpCoach = New clsNonPlayer
                    With tmpCoach
                        .Age = RandomRange(35, 65)
                        .Attitude = 100
                        ' GMs again carry CoachLevel 4 and are told apart from coaches by IsGM.
                        .CoachLevel = 4
                        .ContractYears = intContractYears
                        .Country = 1
                        .CrashDefReb = RandomRange(2, 9)
                        .CrashOffReb = RandomRange(2, 9)
                        .DefIntesity = RandomRange(1, 10)
                        .Destiny = ChooseDestiny()
                        .FireRating = 0
                        .FullCtD = RandomRange(1, 6)
                        .GMPlayoffs = 0
                        .GMTitles = 0
                        .GMWinSeasons = 0
                        .Greed = RandomRange(2, 9)
                        ' GMs are gender 0 here too, so they use the gender-0 name and photo
                        ' pools.
                        .Gender = 0
                        intRoll = RandomRange(1, 100)
                        .IsCoach = False
                        .IsGM = True
                        .IsHuman = False
                        .NonPlayerID = intTmpID
                        ' The 1-to-10 roll that sets OffPace is also read for ZoneD further down.
                        intRoll = RandomRange(1, 10)
                        If intRoll <= 3 Then
                            .OffPace = RandomRange(2, 9)
                        Else
                            .OffPace = RandomRange(5, 10)
                        End If
                        If .Destiny = 10 Or .Destiny = 15 Then
                            .Personality = RandomRange(1, 2)
                        ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Then
                            .Personality = RandomRange(2, 4)
                        ElseIf .Destiny = 2 Or .Destiny = 6 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Then
                            .Personality = RandomRange(4, 7)
                        ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Then
                            .Personality = RandomRange(6, 8)
                        Else
                            .Personality = RandomRange(8, 10)
                        End If
                        .PlayerPref = RandomRange(2, 9)
                        .Rotation = RandomRange(2, 9)
                        .TeamID = TeamList.Item(lp).TeamID
                        .UniqueNPID = .NonPlayerID
                        If intRoll <= 3 Then
                            .ZoneD = RandomRange(1, 5)
                        Else
                            .ZoneD = RandomRange(1, 2)
                        End If
                        ' Names come from the US pools for every generated staff member.
                        .SetFirstName(GetFirstName(True, "US", .Gender))
                        .SetLastName(GetLastName(True, "US"))
                        .SetEvalDef(20, 1)
                        .SetDevPlayer(20, 1)
                        .SetEvalOff(20, 1)
                        .SetStrategy(20, 1)
                        .SetEvalPot(20, 1)
                        ' Example: a budget of 360 leaves 260 points after the five base ratings
                        ' of 20.
                        intPoints = intPoints - 100
                        ' The split table matches the DL method; with 260 points a roll of 40
                        ' gives every rating 10 and carries 210.
                        intRoll = RandomRange(1, 100)
                        If intRoll <= 5 Then
                            .SetEvalDef(.GetEvalDef(1) + Int(intPoints * 0.2), 1)
                            .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * 0.2), 1)
                            .SetEvalOff(.GetEvalOff(1) + Int(intPoints * 0.2), 1)
                            .SetStrategy(.GetStrategy(1) + Int(intPoints * 0.2), 1)
                            .SetEvalPot(.GetEvalPot(1) + Int(intPoints * 0.2), 1)
                            intPoints = 0
                        ElseIf intRoll <= 10 Then
                            If intPoints >= 40 Then
                                .SetEvalDef(.GetEvalDef(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetEvalDef(.GetEvalDef(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 15 Then
                            If intPoints >= 40 Then
                                .SetDevPlayer(.GetDevPlayer(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetDevPlayer(.GetDevPlayer(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 20 Then
                            If intPoints >= 40 Then
                                .SetEvalOff(.GetEvalOff(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetEvalOff(.GetEvalOff(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 25 Then
                            If intPoints >= 40 Then
                                .SetStrategy(.GetStrategy(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetStrategy(.GetStrategy(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 30 Then
                            If intPoints >= 40 Then
                                .SetEvalPot(.GetEvalPot(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetEvalPot(.GetEvalPot(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        Else
                            ' With non-DL budgets at least 75 points remain here, so this branch
                            ' always takes the 10-each path unless an earlier roll chose another
                            ' branch.
                            If intPoints >= 50 Then
                                .SetEvalDef(.GetEvalDef(1) + 10, 1)
                                .SetDevPlayer(.GetDevPlayer(1) + 10, 1)
                                .SetEvalOff(.GetEvalOff(1) + 10, 1)
                                .SetStrategy(.GetStrategy(1) + 10, 1)
                                .SetEvalPot(.GetEvalPot(1) + 10, 1)
                                intPoints = intPoints - 50
                            Else
                                .SetEvalDef(.GetEvalDef(1) + Int(intPoints * 0.1), 1)
                                .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * 0.1), 1)
                                .SetEvalOff(.GetEvalOff(1) + Int(intPoints * 0.1), 1)
                                .SetStrategy(.GetStrategy(1) + Int(intPoints * 0.1), 1)
                                .SetEvalPot(.GetEvalPot(1) + Int(intPoints * 0.1), 1)
                                intPoints = Int(intPoints * 0.5)
                            End If
                        End If
                        ' The budget is never negative at this point, so the percentage pass
                        ' always runs.
                        If intPoints >= 0 Then
                            For lp3 = 1 To 5
                                intPercents(lp3) = 0
                            Next lp3
                            ' Strategy draws 15 to 45 percent, cut back if it would push strategy
                            ' above 95.
                            intRoll = RandomRange(15, 45)
                            If .GetStrategy(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(1) = intRoll
                            Else
                                intPercents(1) = Int(((95 - .GetStrategy(1)) / intPoints) * 100)
                            End If
                            ' The coin flip again decides whether offense or defense gets the
                            ' wider range.
                            intRoll = RandomRange(1, 100)
                            If intRoll <= 50 Then
                                ' In this method the later shares come from Int(Rnd() * n) + 1;
                                ' Rnd returns a value from 0 up to but not including 1, so the
                                ' result is a whole number from 1 to n.
                                intRoll = Int(Rnd() * (100 - intPercents(1) - 20)) + 1
                                If .GetEvalOff(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(2) = intRoll
                                Else
                                    intPercents(2) = Int(((95 - .GetEvalOff(1)) / intPoints) * 100)
                                End If
                                ' The upper bound holds back 10 percent, leaving room for
                                ' development and potential.
                                intRoll = Int(Rnd() * (100 - intPercents(1) - intPercents(2) - 10)) + 1
                                If .GetEvalDef(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(3) = intRoll
                                Else
                                    intPercents(3) = Int(((95 - .GetEvalDef(1)) / intPoints) * 100)
                                End If
                            Else
                                ' Defense first here, its range holding back 20 percent for the
                                ' remaining shares.
                                intRoll = Int(Rnd() * (100 - intPercents(1) - 20)) + 1
                                If .GetEvalDef(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(3) = intRoll
                                Else
                                    intPercents(3) = Int(((95 - .GetEvalDef(1)) / intPoints) * 100)
                                End If
                                ' Offense second, holding back 10 percent.
                                intRoll = Int(Rnd() * (100 - intPercents(1) - intPercents(3) - 10)) + 1
                                If .GetEvalOff(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(2) = intRoll
                                Else
                                    intPercents(2) = Int(((95 - .GetEvalOff(1)) / intPoints) * 100)
                                End If
                            End If
                            ' Development draws from 1 up to everything still unassigned.
                            intRoll = Int(Rnd() * (100 - intPercents(1) - intPercents(2) - intPercents(3))) + 1
                            If .GetDevPlayer(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(4) = intRoll
                            Else
                                intPercents(4) = Int(((95 - .GetDevPlayer(1)) / intPoints) * 100)
                            End If
                            ' Potential receives the remainder, so the five shares total 100
                            ' before its own 95 test.
                            intRoll = 100 - intPercents(1) - intPercents(2) - intPercents(3) - intPercents(4)
                            If .GetEvalPot(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(5) = intRoll
                            Else
                                intPercents(5) = Int(((95 - .GetEvalPot(1)) / intPoints) * 100)
                            End If
                            ' Only a cut potential share leaves a shortfall; each share gets back
                            ' a fifth of it, rounded down.
                            intRoll = 100 - intPercents(1) - intPercents(2) - intPercents(3) - intPercents(4) - intPercents(5)
                            If intRoll > 0 Then
                                intPercents(1) = intPercents(1) + Int(intRoll * 0.2)
                                intPercents(2) = intPercents(2) + Int(intRoll * 0.2)
                                intPercents(3) = intPercents(3) + Int(intRoll * 0.2)
                                intPercents(4) = intPercents(4) + Int(intRoll * 0.2)
                                intPercents(5) = intPercents(5) + Int(intRoll * 0.2)
                            End If
                            ' Shares are applied with truncation, then the budget is cleared.
                            .SetEvalDef(.GetEvalDef(1) + Int(intPoints * (intPercents(3) / 100)), 1)
                            .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * (intPercents(4) / 100)), 1)
                            .SetEvalOff(.GetEvalOff(1) + Int(intPoints * (intPercents(2) / 100)), 1)
                            .SetStrategy(.GetStrategy(1) + Int(intPoints * (intPercents(1) / 100)), 1)
                            .SetEvalPot(.GetEvalPot(1) + Int(intPoints * (intPercents(5) / 100)), 1)
                            intPoints = 0
                        End If
                        ' First-slot ratings are capped at 100.
                        If .GetEvalDef(1) > 100 Then
                            .SetEvalDef(100, 1)
                        End If
                        If .GetDevPlayer(1) > 100 Then
                            .SetDevPlayer(100, 1)
                        End If
                        If .GetEvalOff(1) > 100 Then
                            .SetEvalOff(100, 1)
                        End If
                        If .GetStrategy(1) > 100 Then
                            .SetStrategy(100, 1)
                        End If
                        If .GetEvalPot(1) > 100 Then
                            .SetEvalPot(100, 1)
                        End If

                        ''Changed on 04Nov13
                        ''Changed potential effect for 2nd coaching level
                        ''Changed potential effect for logic positions across all coaching levels
                        If lp2 = 1 Then
                            ' lp2 is 1 in this GM loop, so the 0-10 percent raise applies to each
                            ' second-slot value.
                            intRoll = RandomRange(0, 10)
                            .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                        ElseIf lp2 = 2 Then
                            intRoll = RandomRange(5, 15)
                            .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                        Else
                            intRoll = RandomRange(0, 15)
                            .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                        End If
                        ' Second-slot values are capped at 100 after scaling.
                        If .GetEvalDef(2) > 100 Then
                            .SetEvalDef(100, 2)
                        End If
                        If .GetDevPlayer(2) > 100 Then
                            .SetDevPlayer(100, 2)
                        End If
                        If .GetEvalOff(2) > 100 Then
                            .SetEvalOff(100, 2)
                        End If
                        If .GetStrategy(2) > 100 Then
                            .SetStrategy(100, 2)
                        End If
                        If .GetEvalPot(2) > 100 Then
                            .SetEvalPot(100, 2)
                        End If
                        ' History counters and the five tables indexed 1 to 136 start empty.
                        For lp3 = 1 To 3
                            .SetExperience(0, lp3)
                            .SetLosses(0, lp3)
                            .SetPlayoffs(0, lp3)
                            .SetTitles(0, lp3)
                            .SetWins(0, lp3)
                        Next lp3
                        For lp3 = 1 To 136
                            .SetChancesLeft(0, lp3)
                            .SetCurrentDemand(0, lp3)
                            .SetMinimumAccepting(0, lp3)
                            .SetMinimumYears(0, lp3)
                            .SetYearsDemand(0, lp3)
                        Next lp3
                        ' Non-DL GM pay is neither scaled down nor bounded: strategy counts
                        ' 1,500,000 per 100 points and each other rating 800,000. Example: 93, 82,
                        ' 72, 51, 61 give 1,395,000 + 2,128,000 = 3,523,000 a year.
                        intCash = 0
                        ' Each term uses floating division before it is added to the Integer
                        ' intCash; the largest possible total, 4,700,000, fits in an Integer.
                        intCash = intCash + (CLng(.GetStrategy(1)) / 100 * 1500000)
                        intCash = intCash + (CLng(.GetEvalOff(1)) / 100 * 800000)
                        intCash = intCash + (CLng(.GetEvalDef(1)) / 100 * 800000)
                        intCash = intCash + (CLng(.GetEvalPot(1)) / 100 * 800000)
                        intCash = intCash + (CLng(.GetDevPlayer(1)) / 100 * 800000)
                        ' Slots beyond ContractYears stay 0, so a 2-year deal fills slots 1 and 2
                        ' only.
                        For lp3 = 1 To 7
                            .SetContractYear(0, lp3)
                        Next lp3
                        ' Every paid year holds the same amount.
                        For lp3 = 1 To .ContractYears
                            .SetContractYear(intCash, lp3)
                        Next lp3
                        ' GM photos and styles come from the gender-0 ranges starting at 1.
                        intRoll = RandomRange(1, CoachEnd_M)
                        .SetNonPlayerPhoto(CStr(intRoll) & ".png")
                        intRoll = RandomRange(1, ClothesEnd_M)
                        .CoachStyle = intRoll
                        .SetNPPassword("password")
                    End With
                    ' Appended at position intTmpID; TotalOIDs counts it.
                    NonPlayerList.Add(tmpCoach)
                    League.TotalOIDs += 1
                End If
            Next lp2

            '###########################################
            '########  Begin Coach Creator
            '###########################################

            For lp2 = 1 To 4
                ' Each empty coach level on the team gets its own record.
                If TeamList.Item(lp).GetCoachID(lp2) = 0 Then
                    ' Non-DL coach budgets by level: 325-400, 275-335, 225-285, then 175-225.
                    intPoints = GetPoints(lp2, False)
                    intTotalPoints = intPoints

                    ' The id is count plus one, written to the team's slot for this level before
                    ' the append.
                    intTmpID = (NonPlayerList.Count + 1)
                    TeamList.Item(lp).SetCoachID(intTmpID, lp2)
                    tmpCoach = New clsNonPlayer
                    With tmpCoach
                        .Age = RandomRange(35, 65)
                        .Attitude = 100
                        ' CoachLevel equals the slot number and later selects the pay scaling.
                        .CoachLevel = lp2
                        .ContractYears = intContractYears
                        .Country = 1
                        .CrashDefReb = RandomRange(2, 9)
                        .CrashOffReb = RandomRange(2, 9)
                        .DefIntesity = RandomRange(1, 10)
                        .Destiny = ChooseDestiny()
                        .FireRating = 0
                        .FullCtD = RandomRange(1, 6)
                        .GMPlayoffs = 0
                        .GMTitles = 0
                        .GMWinSeasons = 0
                        .Greed = RandomRange(2, 9)
                        ' The gender roll is made for every level but is read only for levels 2 to
                        ' 4.
                        intRoll = RandomRange(1, 100)
                        ' Level-1 coaches are always gender 0 here; other levels have about a 2 in
                        ' 100 chance of gender 1.
                        If lp2 = 1 Then
                            .Gender = 0
                        ElseIf intRoll <= 2 Then
                            .Gender = 1
                        Else
                            .Gender = 0
                        End If
                        .IsCoach = True
                        .IsGM = False
                        .IsHuman = False
                        .NonPlayerID = intTmpID
                        ' One roll drives both OffPace and ZoneD, as in the other blocks.
                        intRoll = RandomRange(1, 10)
                        If intRoll <= 3 Then
                            .OffPace = RandomRange(2, 9)
                        Else
                            .OffPace = RandomRange(5, 10)
                        End If
                        If .Destiny = 10 Or .Destiny = 15 Then
                            .Personality = RandomRange(1, 2)
                        ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Then
                            .Personality = RandomRange(2, 4)
                        ElseIf .Destiny = 2 Or .Destiny = 6 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Then
                            .Personality = RandomRange(4, 7)
                        ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Then
                            .Personality = RandomRange(6, 8)
                        Else
                            .Personality = RandomRange(8, 10)
                        End If
                        .PlayerPref = RandomRange(2, 9)
                        .Rotation = RandomRange(2, 9)
                        .TeamID = TeamList.Item(lp).TeamID
                        .UniqueNPID = .NonPlayerID
                        If intRoll <= 3 Then
                            .ZoneD = RandomRange(1, 5)
                        Else
                            .ZoneD = RandomRange(1, 2)
                        End If
                        ' The gender chosen above picks the first-name pool.
                        .SetFirstName(GetFirstName(True, "US", .Gender))
                        .SetLastName(GetLastName(True, "US"))
                        .SetEvalDef(20, 1)
                        .SetDevPlayer(20, 1)
                        .SetEvalOff(20, 1)
                        .SetStrategy(20, 1)
                        .SetEvalPot(20, 1)
                        ' Example for level 3: a budget of 250 leaves 150 points after the base
                        ' ratings.
                        intPoints = intPoints - 100
                        ' Same split table as the other blocks; a roll of 23 sends up to 40 points
                        ' to strategy.
                        intRoll = RandomRange(1, 100)
                        If intRoll <= 5 Then
                            .SetEvalDef(.GetEvalDef(1) + Int(intPoints * 0.2), 1)
                            .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * 0.2), 1)
                            .SetEvalOff(.GetEvalOff(1) + Int(intPoints * 0.2), 1)
                            .SetStrategy(.GetStrategy(1) + Int(intPoints * 0.2), 1)
                            .SetEvalPot(.GetEvalPot(1) + Int(intPoints * 0.2), 1)
                            intPoints = 0
                        ElseIf intRoll <= 10 Then
                            If intPoints >= 40 Then
                                .SetEvalDef(.GetEvalDef(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetEvalDef(.GetEvalDef(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 15 Then
                            If intPoints >= 40 Then
                                .SetDevPlayer(.GetDevPlayer(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetDevPlayer(.GetDevPlayer(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 20 Then
                            If intPoints >= 40 Then
                                .SetEvalOff(.GetEvalOff(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetEvalOff(.GetEvalOff(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 25 Then
                            If intPoints >= 40 Then
                                .SetStrategy(.GetStrategy(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetStrategy(.GetStrategy(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        ElseIf intRoll <= 30 Then
                            If intPoints >= 40 Then
                                .SetEvalPot(.GetEvalPot(1) + 40, 1)
                                intPoints = intPoints - 40
                            Else
                                .SetEvalPot(.GetEvalPot(1) + intPoints, 1)
                                intPoints = 0
                            End If
                        Else
                            If intPoints >= 50 Then
                                .SetEvalDef(.GetEvalDef(1) + 10, 1)
                                .SetDevPlayer(.GetDevPlayer(1) + 10, 1)
                                .SetEvalOff(.GetEvalOff(1) + 10, 1)
                                .SetStrategy(.GetStrategy(1) + 10, 1)
                                .SetEvalPot(.GetEvalPot(1) + 10, 1)
                                intPoints = intPoints - 50
                            Else
                                .SetEvalDef(.GetEvalDef(1) + Int(intPoints * 0.1), 1)
                                .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * 0.1), 1)
                                .SetEvalOff(.GetEvalOff(1) + Int(intPoints * 0.1), 1)
                                .SetStrategy(.GetStrategy(1) + Int(intPoints * 0.1), 1)
                                .SetEvalPot(.GetEvalPot(1) + Int(intPoints * 0.1), 1)
                                intPoints = Int(intPoints * 0.5)
                            End If
                        End If
                        ' The percentage pass follows the GM block, with later shares drawn
                        ' through Rnd.
                        If intPoints >= 0 Then
                            For lp3 = 1 To 5
                                intPercents(lp3) = 0
                            Next lp3
                            ' Strategy share from 15 to 45 percent, cut to keep strategy at 95 or
                            ' below.
                            intRoll = RandomRange(15, 45)
                            If .GetStrategy(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(1) = intRoll
                            Else
                                intPercents(1) = Int(((95 - .GetStrategy(1)) / intPoints) * 100)
                            End If
                            intRoll = RandomRange(1, 100)
                            If intRoll <= 50 Then
                                ' Offense first in this branch, holding back 20 percent for later
                                ' shares.
                                intRoll = Int(Rnd() * (100 - intPercents(1) - 20)) + 1
                                If .GetEvalOff(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(2) = intRoll
                                Else
                                    intPercents(2) = Int(((95 - .GetEvalOff(1)) / intPoints) * 100)
                                End If
                                intRoll = Int(Rnd() * (100 - intPercents(1) - intPercents(2) - 10)) + 1
                                If .GetEvalDef(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(3) = intRoll
                                Else
                                    intPercents(3) = Int(((95 - .GetEvalDef(1)) / intPoints) * 100)
                                End If
                            Else
                                ' Defense first in this branch, offense second.
                                intRoll = Int(Rnd() * (100 - intPercents(1) - 20)) + 1
                                If .GetEvalDef(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(3) = intRoll
                                Else
                                    intPercents(3) = Int(((95 - .GetEvalDef(1)) / intPoints) * 100)
                                End If
                                intRoll = Int(Rnd() * (100 - intPercents(1) - intPercents(3) - 10)) + 1
                                If .GetEvalOff(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                    intPercents(2) = intRoll
                                Else
                                    intPercents(2) = Int(((95 - .GetEvalOff(1)) / intPoints) * 100)
                                End If
                            End If
                            ' Development takes from whatever percent is left.
                            intRoll = Int(Rnd() * (100 - intPercents(1) - intPercents(2) - intPercents(3))) + 1
                            If .GetDevPlayer(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(4) = intRoll
                            Else
                                intPercents(4) = Int(((95 - .GetDevPlayer(1)) / intPoints) * 100)
                            End If
                            ' Potential takes the remainder unless that would pass 95.
                            intRoll = 100 - intPercents(1) - intPercents(2) - intPercents(3) - intPercents(4)
                            If .GetEvalPot(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(5) = intRoll
                            Else
                                intPercents(5) = Int(((95 - .GetEvalPot(1)) / intPoints) * 100)
                            End If
                            ' Any shortfall is spread back a fifth per share, rounded down.
                            intRoll = 100 - intPercents(1) - intPercents(2) - intPercents(3) - intPercents(4) - intPercents(5)
                            If intRoll > 0 Then
                                intPercents(1) = intPercents(1) + Int(intRoll * 0.2)
                                intPercents(2) = intPercents(2) + Int(intRoll * 0.2)
                                intPercents(3) = intPercents(3) + Int(intRoll * 0.2)
                                intPercents(4) = intPercents(4) + Int(intRoll * 0.2)
                                intPercents(5) = intPercents(5) + Int(intRoll * 0.2)
                            End If
                            ' Shares are applied to the carried budget with truncation, then the
                            ' budget is cleared.
                            .SetEvalDef(.GetEvalDef(1) + Int(intPoints * (intPercents(3) / 100)), 1)
                            .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * (intPercents(4) / 100)), 1)
                            .SetEvalOff(.GetEvalOff(1) + Int(intPoints * (intPercents(2) / 100)), 1)
                            .SetStrategy(.GetStrategy(1) + Int(intPoints * (intPercents(1) / 100)), 1)
                            .SetEvalPot(.GetEvalPot(1) + Int(intPoints * (intPercents(5) / 100)), 1)
                            intPoints = 0
                        End If
                        ' First-slot ratings are capped at 100.
                        If .GetEvalDef(1) > 100 Then
                            .SetEvalDef(100, 1)
                        End If
                        If .GetDevPlayer(1) > 100 Then
                            .SetDevPlayer(100, 1)
                        End If
                        If .GetEvalOff(1) > 100 Then
                            .SetEvalOff(100, 1)
                        End If
                        If .GetStrategy(1) > 100 Then
                            .SetStrategy(100, 1)
                        End If
                        If .GetEvalPot(1) > 100 Then
                            .SetEvalPot(100, 1)
                        End If

                        ''Changed on 04Nov13
                        ''Changed potential effect for 2nd coaching level
                        ''Changed potential effect for logic positions across all coaching levels
                        If lp2 = 1 Then
                            ' Level 1 raises each second-slot value by 0 to 10 percent.
                            intRoll = RandomRange(0, 10)
                            .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 10)
                            .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                        ElseIf lp2 = 2 Then
                            ' Level 2 raises each by 5 to 15 percent.
                            intRoll = RandomRange(5, 15)
                            .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(5, 15)
                            .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                        Else
                            ' Levels 3 and 4 raise each by 0 to 15 percent.
                            intRoll = RandomRange(0, 15)
                            .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                            intRoll = RandomRange(0, 15)
                            .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                        End If
                        ' Second-slot values are capped at 100.
                        If .GetEvalDef(2) > 100 Then
                            .SetEvalDef(100, 2)
                        End If
                        If .GetDevPlayer(2) > 100 Then
                            .SetDevPlayer(100, 2)
                        End If
                        If .GetEvalOff(2) > 100 Then
                            .SetEvalOff(100, 2)
                        End If
                        If .GetStrategy(2) > 100 Then
                            .SetStrategy(100, 2)
                        End If
                        If .GetEvalPot(2) > 100 Then
                            .SetEvalPot(100, 2)
                        End If
                        For lp3 = 1 To 3
                            .SetExperience(0, lp3)
                            .SetLosses(0, lp3)
                            .SetPlayoffs(0, lp3)
                            .SetTitles(0, lp3)
                            .SetWins(0, lp3)
                        Next lp3
                        For lp3 = 1 To 136
                            .SetChancesLeft(0, lp3)
                            .SetCurrentDemand(0, lp3)
                            .SetMinimumAccepting(0, lp3)
                            .SetMinimumYears(0, lp3)
                            .SetYearsDemand(0, lp3)
                        Next lp3
                        ' Coach pay starts from the same weighted sum as the non-DL GM formula.
                        intCash = 0
                        ' Strategy counts 1,500,000 per 100 points; the other four count 800,000
                        ' each.
                        intCash = intCash + (CLng(.GetStrategy(1)) / 100 * 1500000)
                        intCash = intCash + (CLng(.GetEvalOff(1)) / 100 * 800000)
                        intCash = intCash + (CLng(.GetEvalDef(1)) / 100 * 800000)
                        intCash = intCash + (CLng(.GetEvalPot(1)) / 100 * 800000)
                        intCash = intCash + (CLng(.GetDevPlayer(1)) / 100 * 800000)
                        If intCash < 100000 Then 'change intcash and starting offer to 100000 original 350000
                            intCash = 100000
                        End If
                        ' Level scaling with its own floors: level 1 keeps the full amount (floor
                        ' 500,000), level 2 half (floor 350,000), level 3 35 percent (floor
                        ' 175,000), level 4 a quarter (floor 75,000). Examples: 3,523,000 at level
                        ' 2 becomes 1,761,500 and at level 4 880,750; 200,000 at level 4 becomes
                        ' 50,000 and is raised to 75,000.
                        If .CoachLevel = 1 Then
                            intCash = intCash * 1
                            If intCash <= 500000 Then 'changes first coach salary to 500k
                                intCash = 500000
                            End If
                        ElseIf .CoachLevel = 2 Then
                            ' Int truncates the scaled amount to a whole number before it goes
                            ' back into the Integer intCash.
                            intCash = CDbl(Int(intCash * 0.50))
                            If intCash <= 350000 Then 'changes second coach salary to 350k
                                intCash = 350000
                            End If
                        ElseIf .CoachLevel = 3 Then
                            ' Level 3 takes 35 percent, truncated.
                            intCash = CDbl(Int(intCash * 0.35))
                            If intCash <= 175000 Then
                                intCash = 175000
                            End If
                        ElseIf .CoachLevel = 4 Then
                            ' Level 4 takes a quarter, truncated.
                            intCash = CDbl(Int(intCash * 0.25))
                            If intCash <= 75000 Then
                                intCash = 75000
                            End If
                        End If
                        ' All seven year slots are cleared before the paid years are written.
                        For lp3 = 1 To 7
                            .SetContractYear(0, lp3)
                        Next lp3
                        ' The first ContractYears slots, 1 to 4 from the team's draw, get the same
                        ' salary.
                        For lp3 = 1 To .ContractYears
                            .SetContractYear(intCash, lp3)
                        Next lp3
                        ' Gender 0 uses photo and style numbers from 1; gender 1 uses the numbers
                        ' from 1000.
                        If .Gender = 0 Then
                            intRoll = RandomRange(1, CoachEnd_M)
                            .SetNonPlayerPhoto(CStr(intRoll) & ".png")
                            intRoll = RandomRange(1, ClothesEnd_M)
                            .CoachStyle = intRoll
                        Else
                            intRoll = RandomRange(1000, 999 + CoachEnd_F)
                            .SetNonPlayerPhoto(CStr(intRoll) & ".png")
                            intRoll = RandomRange(1000, 999 + ClothesEnd_F)
                            .CoachStyle = intRoll
                        End If
                        .SetNPPassword("password")
                    End With
                    ' The record lands at position intTmpID, matching the id on the team.
                    NonPlayerList.Add(tmpCoach)
                    League.TotalOIDs += 1
                End If
            Next lp2
        Next lp

        '###########################################
        '########  Begin Free Agent GM & Coach Creator
        '###########################################

        For lp = 1 To 25
            ' lp2 stays 1 for the GM, as in the team blocks.
            For lp2 = 1 To 1
                ' Pool GMs use the non-DL level-1 budget of 325 to 400.
                intPoints = GetPoints(lp2, False)
                intTotalPoints = intPoints + 0 * (lp - 33)
                ' Ids continue from the current list count, so pool records follow every team
                ' record already created.
                intTmpID = (NonPlayerList.Count + 1)
                tmpCoach = New clsNonPlayer
                With tmpCoach
                    ' Pool records get the same age and style draws as team staff.
                    .Age = RandomRange(35, 65)
                    .Attitude = 100
                    .CoachLevel = 4
                    ' ContractYears 0 means no year is paid; all seven contract-year slots are
                    ' zeroed below and no salary is computed.
                    .ContractYears = 0
                    .Country = 1
                    .CrashDefReb = RandomRange(2, 9)
                    .CrashOffReb = RandomRange(2, 9)
                    .DefIntesity = RandomRange(1, 10)
                    .Destiny = ChooseDestiny()
                    .FireRating = 0
                    .FullCtD = RandomRange(1, 6)
                    .GMPlayoffs = 0
                    .GMTitles = 0
                    .GMWinSeasons = 0
                    .Greed = RandomRange(2, 9)
                    ' Pool GMs are gender 0.
                    .Gender = 0
                    intRoll = RandomRange(1, 100)
                    .IsCoach = False
                    .IsGM = True
                    .IsHuman = False
                    .NonPlayerID = intTmpID
                    intRoll = RandomRange(1, 10)
                    If intRoll <= 3 Then
                        .OffPace = RandomRange(2, 9)
                    Else
                        .OffPace = RandomRange(5, 10)
                    End If
                    If .Destiny = 10 Or .Destiny = 15 Then
                        .Personality = RandomRange(1, 2)
                    ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Then
                        .Personality = RandomRange(2, 4)
                    ElseIf .Destiny = 2 Or .Destiny = 6 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Then
                        .Personality = RandomRange(4, 7)
                    ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Then
                        .Personality = RandomRange(6, 8)
                    Else
                        .Personality = RandomRange(8, 10)
                    End If
                    .PlayerPref = RandomRange(2, 9)
                    .Rotation = RandomRange(2, 9)
                    ' TeamID 0 marks the record as unattached.
                    .TeamID = 0
                    .UniqueNPID = .NonPlayerID
                    If intRoll <= 3 Then
                        .ZoneD = RandomRange(1, 5)
                    Else
                        .ZoneD = RandomRange(1, 2)
                    End If
                    .SetFirstName(GetFirstName(True, "US", .Gender))
                    .SetLastName(GetLastName(True, "US"))
                    .SetEvalDef(20, 1)
                    .SetDevPlayer(20, 1)
                    .SetEvalOff(20, 1)
                    .SetStrategy(20, 1)
                    .SetEvalPot(20, 1)
                    ' The budget pays for the five base ratings of 20 first, as in every block.
                    intPoints = intPoints - 100
                    ' Same split table: 5 percent even spread, 25 percent single-rating boosts,
                    ' otherwise 10 each.
                    intRoll = RandomRange(1, 100)
                    If intRoll <= 5 Then
                        .SetEvalDef(.GetEvalDef(1) + Int(intPoints * 0.2), 1)
                        .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * 0.2), 1)
                        .SetEvalOff(.GetEvalOff(1) + Int(intPoints * 0.2), 1)
                        .SetStrategy(.GetStrategy(1) + Int(intPoints * 0.2), 1)
                        .SetEvalPot(.GetEvalPot(1) + Int(intPoints * 0.2), 1)
                        intPoints = 0
                    ElseIf intRoll <= 10 Then
                        If intPoints >= 40 Then
                            .SetEvalDef(.GetEvalDef(1) + 40, 1)
                            intPoints = intPoints - 40
                        Else
                            .SetEvalDef(.GetEvalDef(1) + intPoints, 1)
                            intPoints = 0
                        End If
                    ElseIf intRoll <= 15 Then
                        If intPoints >= 40 Then
                            .SetDevPlayer(.GetDevPlayer(1) + 40, 1)
                            intPoints = intPoints - 40
                        Else
                            .SetDevPlayer(.GetDevPlayer(1) + intPoints, 1)
                            intPoints = 0
                        End If
                    ElseIf intRoll <= 20 Then
                        If intPoints >= 40 Then
                            .SetEvalOff(.GetEvalOff(1) + 40, 1)
                            intPoints = intPoints - 40
                        Else
                            .SetEvalOff(.GetEvalOff(1) + intPoints, 1)
                            intPoints = 0
                        End If
                    ElseIf intRoll <= 25 Then
                        If intPoints >= 40 Then
                            .SetStrategy(.GetStrategy(1) + 40, 1)
                            intPoints = intPoints - 40
                        Else
                            .SetStrategy(.GetStrategy(1) + intPoints, 1)
                            intPoints = 0
                        End If
                    ElseIf intRoll <= 30 Then
                        If intPoints >= 40 Then
                            .SetEvalPot(.GetEvalPot(1) + 40, 1)
                            intPoints = intPoints - 40
                        Else
                            .SetEvalPot(.GetEvalPot(1) + intPoints, 1)
                            intPoints = 0
                        End If
                    Else
                        If intPoints >= 50 Then
                            .SetEvalDef(.GetEvalDef(1) + 10, 1)
                            .SetDevPlayer(.GetDevPlayer(1) + 10, 1)
                            .SetEvalOff(.GetEvalOff(1) + 10, 1)
                            .SetStrategy(.GetStrategy(1) + 10, 1)
                            .SetEvalPot(.GetEvalPot(1) + 10, 1)
                            intPoints = intPoints - 50
                        Else
                            .SetEvalDef(.GetEvalDef(1) + Int(intPoints * 0.1), 1)
                            .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * 0.1), 1)
                            .SetEvalOff(.GetEvalOff(1) + Int(intPoints * 0.1), 1)
                            .SetStrategy(.GetStrategy(1) + Int(intPoints * 0.1), 1)
                            .SetEvalPot(.GetEvalPot(1) + Int(intPoints * 0.1), 1)
                            intPoints = Int(intPoints * 0.5)
                        End If
                    End If
                    ' The percentage pass matches the team GM block, drawing later shares through
                    ' Rnd.
                    If intPoints >= 0 Then
                        For lp3 = 1 To 5
                            intPercents(lp3) = 0
                        Next lp3
                        intRoll = RandomRange(15, 45)
                        If .GetStrategy(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                            intPercents(1) = intRoll
                        Else
                            intPercents(1) = Int(((95 - .GetStrategy(1)) / intPoints) * 100)
                        End If
                        intRoll = RandomRange(1, 100)
                        If intRoll <= 50 Then
                            ' Int(Rnd() * n) + 1 gives 1 to n, with n holding back 20 percent
                            ' here.
                            intRoll = Int(Rnd() * (100 - intPercents(1) - 20)) + 1
                            If .GetEvalOff(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(2) = intRoll
                            Else
                                intPercents(2) = Int(((95 - .GetEvalOff(1)) / intPoints) * 100)
                            End If
                            intRoll = Int(Rnd() * (100 - intPercents(1) - intPercents(2) - 10)) + 1
                            If .GetEvalDef(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(3) = intRoll
                            Else
                                intPercents(3) = Int(((95 - .GetEvalDef(1)) / intPoints) * 100)
                            End If
                        Else
                            intRoll = Int(Rnd() * (100 - intPercents(1) - 20)) + 1
                            If .GetEvalDef(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(3) = intRoll
                            Else
                                intPercents(3) = Int(((95 - .GetEvalDef(1)) / intPoints) * 100)
                            End If
                            intRoll = Int(Rnd() * (100 - intPercents(1) - intPercents(3) - 10)) + 1
                            If .GetEvalOff(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(2) = intRoll
                            Else
                                intPercents(2) = Int(((95 - .GetEvalOff(1)) / intPoints) * 100)
                            End If
                        End If
                        intRoll = Int(Rnd() * (100 - intPercents(1) - intPercents(2) - intPercents(3))) + 1
                        If .GetDevPlayer(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                            intPercents(4) = intRoll
                        Else
                            intPercents(4) = Int(((95 - .GetDevPlayer(1)) / intPoints) * 100)
                        End If
                        ' Potential takes the remainder, so the shares total 100 unless potential
                        ' is cut.
                        intRoll = 100 - intPercents(1) - intPercents(2) - intPercents(3) - intPercents(4)
                        If .GetEvalPot(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                            intPercents(5) = intRoll
                        Else
                            intPercents(5) = Int(((95 - .GetEvalPot(1)) / intPoints) * 100)
                        End If
                        ' A cut potential share leaves a shortfall, spread back a fifth per share.
                        intRoll = 100 - intPercents(1) - intPercents(2) - intPercents(3) - intPercents(4) - intPercents(5)
                        If intRoll > 0 Then
                            intPercents(1) = intPercents(1) + Int(intRoll * 0.2)
                            intPercents(2) = intPercents(2) + Int(intRoll * 0.2)
                            intPercents(3) = intPercents(3) + Int(intRoll * 0.2)
                            intPercents(4) = intPercents(4) + Int(intRoll * 0.2)
                            intPercents(5) = intPercents(5) + Int(intRoll * 0.2)
                        End If
                        .SetEvalDef(.GetEvalDef(1) + Int(intPoints * (intPercents(3) / 100)), 1)
                        .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * (intPercents(4) / 100)), 1)
                        .SetEvalOff(.GetEvalOff(1) + Int(intPoints * (intPercents(2) / 100)), 1)
                        .SetStrategy(.GetStrategy(1) + Int(intPoints * (intPercents(1) / 100)), 1)
                        .SetEvalPot(.GetEvalPot(1) + Int(intPoints * (intPercents(5) / 100)), 1)
                        intPoints = 0
                    End If
                    ' First-slot ratings are capped at 100.
                    If .GetEvalDef(1) > 100 Then
                        .SetEvalDef(100, 1)
                    End If
                    If .GetDevPlayer(1) > 100 Then
                        .SetDevPlayer(100, 1)
                    End If
                    If .GetEvalOff(1) > 100 Then
                        .SetEvalOff(100, 1)
                    End If
                    If .GetStrategy(1) > 100 Then
                        .SetStrategy(100, 1)
                    End If
                    If .GetEvalPot(1) > 100 Then
                        .SetEvalPot(100, 1)
                    End If

                    ''Changed on 04Nov13
                    ''Changed potential effect for 2nd coaching level
                    ''Changed potential effect for logic positions across all coaching levels
                    If lp2 = 1 Then
                        ' lp2 is 1 here, so second-slot values rise by 0 to 10 percent.
                        intRoll = RandomRange(0, 10)
                        .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 10)
                        .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 10)
                        .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 10)
                        .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 10)
                        .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                    ElseIf lp2 = 2 Then
                        intRoll = RandomRange(5, 15)
                        .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(5, 15)
                        .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(5, 15)
                        .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(5, 15)
                        .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(5, 15)
                        .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                    Else
                        intRoll = RandomRange(0, 15)
                        .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 15)
                        .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 15)
                        .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 15)
                        .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 15)
                        .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                    End If
                    If .GetEvalDef(2) > 100 Then
                        .SetEvalDef(100, 2)
                    End If
                    If .GetDevPlayer(2) > 100 Then
                        .SetDevPlayer(100, 2)
                    End If
                    If .GetEvalOff(2) > 100 Then
                        .SetEvalOff(100, 2)
                    End If
                    If .GetStrategy(2) > 100 Then
                        .SetStrategy(100, 2)
                    End If
                    If .GetEvalPot(2) > 100 Then
                        .SetEvalPot(100, 2)
                    End If
                    ' History counters and the five tables start empty.
                    For lp3 = 1 To 3
                        .SetExperience(0, lp3)
                        .SetLosses(0, lp3)
                        .SetPlayoffs(0, lp3)
                        .SetTitles(0, lp3)
                        .SetWins(0, lp3)
                    Next lp3
                    For lp3 = 1 To 136
                        .SetChancesLeft(0, lp3)
                        .SetCurrentDemand(0, lp3)
                        .SetMinimumAccepting(0, lp3)
                        .SetMinimumYears(0, lp3)
                        .SetYearsDemand(0, lp3)
                    Next lp3
                    ' All contract-year slots are zeroed; with ContractYears 0 none are filled.
                    For lp3 = 1 To 7
                        .SetContractYear(0, lp3)
                    Next lp3
                    ' Gender-0 photo and style ranges, starting at 1.
                    intRoll = RandomRange(1, CoachEnd_M)
                    .SetNonPlayerPhoto(CStr(intRoll) & ".png")
                    intRoll = RandomRange(1, ClothesEnd_M)
                    .CoachStyle = intRoll
                    .SetNPPassword("password")
                End With
                ' Appended at position intTmpID; TotalOIDs counts each pool record.
                NonPlayerList.Add(tmpCoach)
                League.TotalOIDs += 1
            Next lp2
            ' Four pool coaches per round, one at each level.
            For lp2 = 1 To 4
                ' The pool coach's level sets its budget from the non-DL table.
                intPoints = GetPoints(lp2, False)
                intTotalPoints = intPoints + 0 * (lp - 33)
                intTmpID = (NonPlayerList.Count + 1)
                tmpCoach = New clsNonPlayer
                With tmpCoach
                    .Age = RandomRange(35, 65)
                    .Attitude = 100
                    ' CoachLevel follows lp2 from 1 to 4.
                    .CoachLevel = lp2
                    ' Pool coaches have no paid years.
                    .ContractYears = 0
                    .Country = 1
                    .CrashDefReb = RandomRange(2, 9)
                    .CrashOffReb = RandomRange(2, 9)
                    .DefIntesity = RandomRange(1, 10)
                    .Destiny = ChooseDestiny()
                    .FireRating = 0
                    .FullCtD = RandomRange(1, 6)
                    .GMPlayoffs = 0
                    .GMTitles = 0
                    .GMWinSeasons = 0
                    .Greed = RandomRange(2, 9)
                    ' Level-1 pool coaches are gender 0; other levels have about a 2 in 100 chance
                    ' of gender 1.
                    intRoll = RandomRange(1, 100)
                    If lp2 = 1 Then
                        .Gender = 0
                    ElseIf intRoll <= 2 Then
                        .Gender = 1
                    Else
                        .Gender = 0
                    End If
                    .IsCoach = True
                    .IsGM = False
                    .IsHuman = False
                    .NonPlayerID = intTmpID
                    intRoll = RandomRange(1, 10)
                    If intRoll <= 3 Then
                        .OffPace = RandomRange(2, 9)
                    Else
                        .OffPace = RandomRange(5, 10)
                    End If
                    If .Destiny = 10 Or .Destiny = 15 Then
                        .Personality = RandomRange(1, 2)
                    ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Then
                        .Personality = RandomRange(2, 4)
                    ElseIf .Destiny = 2 Or .Destiny = 6 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Then
                        .Personality = RandomRange(4, 7)
                    ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Then
                        .Personality = RandomRange(6, 8)
                    Else
                        .Personality = RandomRange(8, 10)
                    End If
                    .PlayerPref = RandomRange(2, 9)
                    .Rotation = RandomRange(2, 9)
                    ' Unattached, so no team points to this record.
                    .TeamID = 0
                    .UniqueNPID = .NonPlayerID
                    If intRoll <= 3 Then
                        .ZoneD = RandomRange(1, 5)
                    Else
                        .ZoneD = RandomRange(1, 2)
                    End If
                    .SetFirstName(GetFirstName(True, "US", .Gender))
                    .SetLastName(GetLastName(True, "US"))
                    .SetEvalDef(20, 1)
                    .SetDevPlayer(20, 1)
                    .SetEvalOff(20, 1)
                    .SetStrategy(20, 1)
                    .SetEvalPot(20, 1)
                    ' Example for level 4: a budget of 200 leaves 100 points after the base.
                    intPoints = intPoints - 100
                    intRoll = RandomRange(1, 100)
                    If intRoll <= 5 Then
                        .SetEvalDef(.GetEvalDef(1) + Int(intPoints * 0.2), 1)
                        .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * 0.2), 1)
                        .SetEvalOff(.GetEvalOff(1) + Int(intPoints * 0.2), 1)
                        .SetStrategy(.GetStrategy(1) + Int(intPoints * 0.2), 1)
                        .SetEvalPot(.GetEvalPot(1) + Int(intPoints * 0.2), 1)
                        intPoints = 0
                    ElseIf intRoll <= 10 Then
                        If intPoints >= 40 Then
                            .SetEvalDef(.GetEvalDef(1) + 40, 1)
                            intPoints = intPoints - 40
                        Else
                            .SetEvalDef(.GetEvalDef(1) + intPoints, 1)
                            intPoints = 0
                        End If
                    ElseIf intRoll <= 15 Then
                        If intPoints >= 40 Then
                            .SetDevPlayer(.GetDevPlayer(1) + 40, 1)
                            intPoints = intPoints - 40
                        Else
                            .SetDevPlayer(.GetDevPlayer(1) + intPoints, 1)
                            intPoints = 0
                        End If
                    ElseIf intRoll <= 20 Then
                        If intPoints >= 40 Then
                            .SetEvalOff(.GetEvalOff(1) + 40, 1)
                            intPoints = intPoints - 40
                        Else
                            .SetEvalOff(.GetEvalOff(1) + intPoints, 1)
                            intPoints = 0
                        End If
                    ElseIf intRoll <= 25 Then
                        If intPoints >= 40 Then
                            .SetStrategy(.GetStrategy(1) + 40, 1)
                            intPoints = intPoints - 40
                        Else
                            .SetStrategy(.GetStrategy(1) + intPoints, 1)
                            intPoints = 0
                        End If
                    ElseIf intRoll <= 30 Then
                        If intPoints >= 40 Then
                            .SetEvalPot(.GetEvalPot(1) + 40, 1)
                            intPoints = intPoints - 40
                        Else
                            .SetEvalPot(.GetEvalPot(1) + intPoints, 1)
                            intPoints = 0
                        End If
                    Else
                        If intPoints >= 50 Then
                            .SetEvalDef(.GetEvalDef(1) + 10, 1)
                            .SetDevPlayer(.GetDevPlayer(1) + 10, 1)
                            .SetEvalOff(.GetEvalOff(1) + 10, 1)
                            .SetStrategy(.GetStrategy(1) + 10, 1)
                            .SetEvalPot(.GetEvalPot(1) + 10, 1)
                            intPoints = intPoints - 50
                        Else
                            .SetEvalDef(.GetEvalDef(1) + Int(intPoints * 0.1), 1)
                            .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * 0.1), 1)
                            .SetEvalOff(.GetEvalOff(1) + Int(intPoints * 0.1), 1)
                            .SetStrategy(.GetStrategy(1) + Int(intPoints * 0.1), 1)
                            .SetEvalPot(.GetEvalPot(1) + Int(intPoints * 0.1), 1)
                            intPoints = Int(intPoints * 0.5)
                        End If
                    End If
                    ' The percentage pass follows the other non-DL blocks.
                    If intPoints >= 0 Then
                        For lp3 = 1 To 5
                            intPercents(lp3) = 0
                        Next lp3
                        intRoll = RandomRange(15, 45)
                        If .GetStrategy(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                            intPercents(1) = intRoll
                        Else
                            intPercents(1) = Int(((95 - .GetStrategy(1)) / intPoints) * 100)
                        End If
                        intRoll = RandomRange(1, 100)
                        If intRoll <= 50 Then
                            ' Offense share drawn from 1 up to 100 - share1 - 20.
                            intRoll = Int(Rnd() * (100 - intPercents(1) - 20)) + 1
                            If .GetEvalOff(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(2) = intRoll
                            Else
                                intPercents(2) = Int(((95 - .GetEvalOff(1)) / intPoints) * 100)
                            End If
                            intRoll = Int(Rnd() * (100 - intPercents(1) - intPercents(2) - 10)) + 1
                            If .GetEvalDef(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(3) = intRoll
                            Else
                                intPercents(3) = Int(((95 - .GetEvalDef(1)) / intPoints) * 100)
                            End If
                        Else
                            intRoll = Int(Rnd() * (100 - intPercents(1) - 20)) + 1
                            If .GetEvalDef(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(3) = intRoll
                            Else
                                intPercents(3) = Int(((95 - .GetEvalDef(1)) / intPoints) * 100)
                            End If
                            intRoll = Int(Rnd() * (100 - intPercents(1) - intPercents(3) - 10)) + 1
                            If .GetEvalOff(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                                intPercents(2) = intRoll
                            Else
                                intPercents(2) = Int(((95 - .GetEvalOff(1)) / intPoints) * 100)
                            End If
                        End If
                        ' Development draws from whatever percent remains.
                        intRoll = Int(Rnd() * (100 - intPercents(1) - intPercents(2) - intPercents(3))) + 1
                        If .GetDevPlayer(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                            intPercents(4) = intRoll
                        Else
                            intPercents(4) = Int(((95 - .GetDevPlayer(1)) / intPoints) * 100)
                        End If
                        intRoll = 100 - intPercents(1) - intPercents(2) - intPercents(3) - intPercents(4)
                        If .GetEvalPot(1) + Int((intRoll / 100) * intPoints) <= 95 Then
                            intPercents(5) = intRoll
                        Else
                            intPercents(5) = Int(((95 - .GetEvalPot(1)) / intPoints) * 100)
                        End If
                        intRoll = 100 - intPercents(1) - intPercents(2) - intPercents(3) - intPercents(4) - intPercents(5)
                        If intRoll > 0 Then
                            intPercents(1) = intPercents(1) + Int(intRoll * 0.2)
                            intPercents(2) = intPercents(2) + Int(intRoll * 0.2)
                            intPercents(3) = intPercents(3) + Int(intRoll * 0.2)
                            intPercents(4) = intPercents(4) + Int(intRoll * 0.2)
                            intPercents(5) = intPercents(5) + Int(intRoll * 0.2)
                        End If
                        .SetEvalDef(.GetEvalDef(1) + Int(intPoints * (intPercents(3) / 100)), 1)
                        .SetDevPlayer(.GetDevPlayer(1) + Int(intPoints * (intPercents(4) / 100)), 1)
                        .SetEvalOff(.GetEvalOff(1) + Int(intPoints * (intPercents(2) / 100)), 1)
                        .SetStrategy(.GetStrategy(1) + Int(intPoints * (intPercents(1) / 100)), 1)
                        .SetEvalPot(.GetEvalPot(1) + Int(intPoints * (intPercents(5) / 100)), 1)
                        intPoints = 0
                    End If
                    ' First-slot ratings are capped at 100.
                    If .GetEvalDef(1) > 100 Then
                        .SetEvalDef(100, 1)
                    End If
                    If .GetDevPlayer(1) > 100 Then
                        .SetDevPlayer(100, 1)
                    End If
                    If .GetEvalOff(1) > 100 Then
                        .SetEvalOff(100, 1)
                    End If
                    If .GetStrategy(1) > 100 Then
                        .SetStrategy(100, 1)
                    End If
                    If .GetEvalPot(1) > 100 Then
                        .SetEvalPot(100, 1)
                    End If

                    ''Changed on 04Nov13
                    ''Changed potential effect for 2nd coaching level
                    ''Changed potential effect for logic positions across all coaching levels
                    If lp2 = 1 Then
                        ' The scaling range depends on lp2: 0-10 percent for level 1, 5-15 for
                        ' level 2, 0-15 for levels 3 and 4.
                        intRoll = RandomRange(0, 10)
                        .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 10)
                        .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 10)
                        .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 10)
                        .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 10)
                        .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                    ElseIf lp2 = 2 Then
                        ' Level-2 pool coaches always get at least a 5 percent raise.
                        intRoll = RandomRange(5, 15)
                        .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(5, 15)
                        .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(5, 15)
                        .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(5, 15)
                        .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(5, 15)
                        .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                    Else
                        intRoll = RandomRange(0, 15)
                        .SetEvalDef(Int(.GetEvalDef(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 15)
                        .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 15)
                        .SetEvalOff(Int(.GetEvalOff(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 15)
                        .SetStrategy(Int(.GetStrategy(1) * (1 + (intRoll / 100))), 2)
                        intRoll = RandomRange(0, 15)
                        .SetEvalPot(Int(.GetEvalPot(1) * (1 + (intRoll / 100))), 2)
                    End If
                    If .GetEvalDef(2) > 100 Then
                        .SetEvalDef(100, 2)
                    End If
                    If .GetDevPlayer(2) > 100 Then
                        .SetDevPlayer(100, 2)
                    End If
                    If .GetEvalOff(2) > 100 Then
                        .SetEvalOff(100, 2)
                    End If
                    If .GetStrategy(2) > 100 Then
                        .SetStrategy(100, 2)
                    End If
                    If .GetEvalPot(2) > 100 Then
                        .SetEvalPot(100, 2)
                    End If
                    ' History counters and the five tables start empty.
                    For lp3 = 1 To 3
                        .SetExperience(0, lp3)
                        .SetLosses(0, lp3)
                        .SetPlayoffs(0, lp3)
                        .SetTitles(0, lp3)
                        .SetWins(0, lp3)
                    Next lp3
                    For lp3 = 1 To 136
                        .SetChancesLeft(0, lp3)
                        .SetCurrentDemand(0, lp3)
                        .SetMinimumAccepting(0, lp3)
                        .SetMinimumYears(0, lp3)
                        .SetYearsDemand(0, lp3)
                    Next lp3
                    ' No salary is written; all seven year slots stay 0.
                    For lp3 = 1 To 7
                        .SetContractYear(0, lp3)
                    Next lp3
                    ' Photo and style ranges follow gender: 1 up for gender 0, 1000 up for gender
                    ' 1.
                    If .Gender = 0 Then
                        intRoll = RandomRange(1, CoachEnd_M)
                        .SetNonPlayerPhoto(CStr(intRoll) & ".png")
                        intRoll = RandomRange(1, ClothesEnd_M)
                        .CoachStyle = intRoll
                    Else
                        intRoll = RandomRange(1000, 999 + CoachEnd_F)
                        .SetNonPlayerPhoto(CStr(intRoll) & ".png")
                        intRoll = RandomRange(1000, 999 + ClothesEnd_F)
                        .CoachStyle = intRoll
                    End If
                    .SetNPPassword("password")
                End With
                ' The record joins the list at position intTmpID.
                NonPlayerList.Add(tmpCoach)
                League.TotalOIDs += 1
            Next lp2
        Next lp
    End Sub
#End Region

#Region "Players"
    ''' <summary>
    ''' Re-rolls every player whose first name is not "rookie": age, country, personal traits, size,
    ''' name, college, photo and small rating shifts, then depth flags and rating bounds. Four
    ''' passes then re-deal players who are on a team (TeamID 1 to 499) to random teams by slot-1
    ''' scoring tier, best first, under per-team and per-position quotas, and release any player not
    ''' placed within 1000 tries. Last, every non-human staff record gets a new name, photo, style
    ''' and cleared record.
    ''' </summary>
    Public Sub FictionalPlayers()
        Dim lp As Integer
        Dim lp2 As Integer
        Dim lp3 As Integer
        Dim intRoll As Integer
        Dim strCountry As String
        Dim bFilled As Boolean = False
        ' intPlayers(position, team) counts players placed at each position on each team during
        ' this call, and intForTeam(team) counts how many of the two top scoring tiers each team
        ' got. Arrays run to 5 and 32, so positions must be 1 to 5 and League.NumTeams at most 32.
        Dim intPlayers(5, 32) As Integer
        ' intForTeam is shared by the first two passes, so players scoring 80 or more count toward
        ' the second pass's limit of 5.
        Dim intForTeam(32) As Integer
        Dim intTmpID As Integer
        Dim intLoops As Integer
        ' dtResults holds rows as name-to-value dictionaries from loadDataListSQL.
        Dim dtResults As New List(Of Dictionary(Of String, Object))
        Dim intMaxID As Integer
        Dim intCurrentID As Integer

        ' The counters start at zero, so quotas count only placements made in this call, not
        ' existing rosters.
        For lp = 1 To 32
            For lp2 = 1 To 5
                intPlayers(lp2, lp) = 0
            Next lp2
            intForTeam(lp) = 0
        Next lp

        ' PlayerList is read with 1-based positions from 1 to Count.
        For lp = 1 To PlayerList.Count
            Dim tmpPlayer As clsPlayer
            tmpPlayer = PlayerList.Item(lp)
            ' Players named "rookie" are skipped in every pass, so their data and team stay as
            ' they are.
            If tmpPlayer.GetFirstName <> "rookie" Then
                ' Age moves by a roll from -1 to 2 and is floored at 19.
                intRoll = RandomRange(-1, 2) 'checks age
                tmpPlayer.Age = tmpPlayer.Age + intRoll
                If tmpPlayer.Age <= 19 Then tmpPlayer.Age = 19
                ' Only players outside country 1 are re-rolled: three in four become country 1 and
                ' the rest get a country from 2 to 26. Country-1 players stay.
                If tmpPlayer.Country > 1 Then 'pulls from country db
                    intRoll = RandomRange(1, 100)
                    If intRoll <= 75 Then
                        tmpPlayer.Country = 1
                    Else
                        tmpPlayer.Country = RandomRange(2, 26)
                    End If
                End If
                ' Consistency uses five bands by roll: 1-2, 3-5, 6-18, 19-85 and 86-100, giving
                ' 1-20, 21-40, 41-60, 61-80 and 80-99.
                intRoll = RandomRange(1, 100)
                If intRoll <= 2 Then
                    tmpPlayer.Consistency = RandomRange(1, 20)
                ElseIf intRoll <= 5 Then
                    tmpPlayer.Consistency = RandomRange(21, 40)
                ElseIf intRoll <= 18 Then
                    tmpPlayer.Consistency = RandomRange(41, 60)
                ElseIf intRoll <= 85 Then
                    tmpPlayer.Consistency = RandomRange(61, 80)
                Else
                    tmpPlayer.Consistency = RandomRange(80, 99)
                End If
                ' Durability uses the same five value bands with roll cutoffs 1, 5, 20 and 70, so
                ' 30 percent of players land in 80-99.
                intRoll = RandomRange(1, 100)
                If intRoll <= 1 Then
                    tmpPlayer.Durability = RandomRange(1, 20)
                ElseIf intRoll <= 5 Then
                    tmpPlayer.Durability = RandomRange(21, 40)
                ElseIf intRoll <= 20 Then
                    tmpPlayer.Durability = RandomRange(41, 60)
                ElseIf intRoll <= 70 Then
                    tmpPlayer.Durability = RandomRange(61, 80)
                Else
                    tmpPlayer.Durability = RandomRange(80, 99)
                End If
                ' Greed, Loyalty and the later traits share the five value bands; only the roll
                ' cutoffs differ per trait.
                intRoll = RandomRange(1, 100)
                If intRoll <= 10 Then
                    tmpPlayer.Greed = RandomRange(1, 20)
                ElseIf intRoll <= 30 Then
                    tmpPlayer.Greed = RandomRange(21, 40)
                ElseIf intRoll <= 70 Then
                    tmpPlayer.Greed = RandomRange(41, 60)
                ElseIf intRoll <= 90 Then
                    tmpPlayer.Greed = RandomRange(61, 80)
                Else
                    tmpPlayer.Greed = RandomRange(80, 99)
                End If
                ' Height (in twelfths for display) and weight depend on position. Position 1 has a
                ' 1 in 100 short range of 65-68 and, for rolls of 95 or more, a tall range of
                ' 76-78. A position outside 1 to 5 leaves height and weight unchanged.
                If tmpPlayer.Position = 1 Then
                    intRoll = RandomRange(1, 100)
                    If intRoll = 1 Then
                        tmpPlayer.Height = RandomRange(65, 68)
                        ' Display height is whole twelves and the remainder joined by a dash: 70
                        ' gives Int(70 / 12) = 5 and 70 - 60 = 10, shown as "5-10".
                        tmpPlayer.SetDisplayHeight(CStr(Int(tmpPlayer.Height / 12)) & "-" & CStr(tmpPlayer.Height - Int(tmpPlayer.Height / 12) * 12))
                        tmpPlayer.Weight = RandomRange(145, 165)
                    ElseIf intRoll >= 95 Then
                        tmpPlayer.Height = RandomRange(76, 78)
                        tmpPlayer.SetDisplayHeight(CStr(Int(tmpPlayer.Height / 12)) & "-" & CStr(tmpPlayer.Height - Int(tmpPlayer.Height / 12) * 12))
                        tmpPlayer.Weight = RandomRange(175, 215)
                    Else
                        tmpPlayer.Height = RandomRange(71, 76)
                        tmpPlayer.SetDisplayHeight(CStr(Int(tmpPlayer.Height / 12)) & "-" & CStr(tmpPlayer.Height - Int(tmpPlayer.Height / 12) * 12))
                        tmpPlayer.Weight = RandomRange(155, 195)
                    End If
                ElseIf tmpPlayer.Position = 2 Then
                    ' Position 2 height 74-80, weight 185-225; the shown text is built the same
                    ' way.
                    tmpPlayer.Height = RandomRange(74, 80)
                    tmpPlayer.SetDisplayHeight(CStr(Int(tmpPlayer.Height / 12)) & "-" & CStr(tmpPlayer.Height - Int(tmpPlayer.Height / 12) * 12))
                    tmpPlayer.Weight = RandomRange(185, 225)
                ElseIf tmpPlayer.Position = 3 Then
                    tmpPlayer.Height = RandomRange(77, 82)
                    tmpPlayer.SetDisplayHeight(CStr(Int(tmpPlayer.Height / 12)) & "-" & CStr(tmpPlayer.Height - Int(tmpPlayer.Height / 12) * 12))
                    tmpPlayer.Weight = RandomRange(195, 235)
                ElseIf tmpPlayer.Position = 4 Then
                    tmpPlayer.Height = RandomRange(80, 83)
                    tmpPlayer.SetDisplayHeight(CStr(Int(tmpPlayer.Height / 12)) & "-" & CStr(tmpPlayer.Height - Int(tmpPlayer.Height / 12) * 12))
                    tmpPlayer.Weight = RandomRange(215, 255)
                ElseIf tmpPlayer.Position = 5 Then
                    ' Position 5: about 2 rolls in 10 give the taller, heavier range of 81-88 and
                    ' 265-305; otherwise 81-83 and 245-285.
                    intRoll = RandomRange(1, 10)
                    If intRoll <= 2 Then
                        tmpPlayer.Height = RandomRange(81, 88)
                        tmpPlayer.SetDisplayHeight(CStr(Int(tmpPlayer.Height / 12)) & "-" & CStr(tmpPlayer.Height - Int(tmpPlayer.Height / 12) * 12))
                        tmpPlayer.Weight = RandomRange(265, 305)
                    Else
                        tmpPlayer.Height = RandomRange(81, 83)
                        tmpPlayer.SetDisplayHeight(CStr(Int(tmpPlayer.Height / 12)) & "-" & CStr(tmpPlayer.Height - Int(tmpPlayer.Height / 12) * 12))
                        tmpPlayer.Weight = RandomRange(245, 285)
                    End If
                End If
                ' Loyalty bands by roll: 1-10, 11-30, 31-70, 71-90 and 91-100.
                intRoll = RandomRange(1, 100)
                If intRoll <= 10 Then
                    tmpPlayer.Loyalty = RandomRange(1, 20)
                ElseIf intRoll <= 30 Then
                    tmpPlayer.Loyalty = RandomRange(21, 40)
                ElseIf intRoll <= 70 Then
                    tmpPlayer.Loyalty = RandomRange(41, 60)
                ElseIf intRoll <= 90 Then
                    tmpPlayer.Loyalty = RandomRange(61, 80)
                Else
                    tmpPlayer.Loyalty = RandomRange(80, 99)
                End If
                ' PlayForWinner uses cutoffs 5, 20, 70 and 90.
                intRoll = RandomRange(1, 100)
                If intRoll <= 5 Then
                    tmpPlayer.PlayForWinner = RandomRange(1, 20)
                ElseIf intRoll <= 20 Then
                    tmpPlayer.PlayForWinner = RandomRange(21, 40)
                ElseIf intRoll <= 70 Then
                    tmpPlayer.PlayForWinner = RandomRange(41, 60)
                ElseIf intRoll <= 90 Then
                    tmpPlayer.PlayForWinner = RandomRange(61, 80)
                Else
                    tmpPlayer.PlayForWinner = RandomRange(80, 99)
                End If
                ' Personality for players uses the same cutoffs as PlayForWinner.
                intRoll = RandomRange(1, 100)
                If intRoll <= 5 Then
                    tmpPlayer.Personality = RandomRange(1, 20)
                ElseIf intRoll <= 20 Then
                    tmpPlayer.Personality = RandomRange(21, 40)
                ElseIf intRoll <= 70 Then
                    tmpPlayer.Personality = RandomRange(41, 60)
                ElseIf intRoll <= 90 Then
                    tmpPlayer.Personality = RandomRange(61, 80)
                Else
                    tmpPlayer.Personality = RandomRange(80, 99)
                End If
                ' WorkEthic has a smaller middle band (21-60 on the roll) and a larger 61-80 band.
                intRoll = RandomRange(1, 100)
                If intRoll <= 5 Then
                    tmpPlayer.WorkEthic = RandomRange(1, 20)
                ElseIf intRoll <= 20 Then
                    tmpPlayer.WorkEthic = RandomRange(21, 40)
                ElseIf intRoll <= 60 Then
                    tmpPlayer.WorkEthic = RandomRange(41, 60)
                ElseIf intRoll <= 90 Then
                    tmpPlayer.WorkEthic = RandomRange(61, 80)
                Else
                    tmpPlayer.WorkEthic = RandomRange(80, 99)
                End If
                ' Country 1 gets US names and a college; every other country uses its own name
                ' pools and its country name as the college.
                If tmpPlayer.Country = 1 Then
                    tmpPlayer.SetFirstName(GetFirstName(True, "US", 0))
                    tmpPlayer.SetLastName(GetLastName(True, "US"))
                    ' The college is chosen by counting rows in Colleges and reading the row whose
                    ' Id is a random number from 1 to that count. This relies on Ids running 1 to
                    ' the count.
                    dtResults = g_defaultDB.loadDataListSQL("SELECT count (*) as total FROM Colleges")
                    intMaxID = dtResults(0)("total")
                    ' An Id with no row returns no results, the loop below does nothing, and the
                    ' player keeps the previous college.
                    intCurrentID = RandomRange(1, intMaxID)
                    dtResults = g_defaultDB.loadDataListSQL("SELECT * FROM Colleges WHERE Id = " & intCurrentID)

                    ' At most one row matches an Id, so the college is set once at most.
                    For Each row In dtResults
                        tmpPlayer.SetCollege(row("SchoolName"))
                    Next row


                    ' Country-1 photos: a roll above 20 (about 80 percent) picks from the BlackEnd
                    ' set numbered from 1; otherwise the WhiteEnd set numbered from 1000. A set
                    ' whose count is 0 falls back to default.png.
                    If RandomRange(1, 100) > 20 Then
                        If BlackEnd > 0 Then
                            tmpPlayer.SetPhoto(CStr(RandomRange(1, BlackEnd)) & ".png")
                        Else
                            tmpPlayer.SetPhoto("default.png")
                        End If
                    Else
                        If WhiteEnd > 0 Then
                            tmpPlayer.SetPhoto(CStr(RandomRange(1000, 999 + WhiteEnd)) & ".png")
                        Else
                            tmpPlayer.SetPhoto("default.png")
                        End If
                    End If
                Else

                    ' For other countries the Countries row with this Id supplies the country
                    ' name; the code reads row 0, so a row must exist for every country number
                    ' from 2 to 26.
                    dtResults = g_defaultDB.loadDataListSQL("SELECT * FROM Countries WHERE Id = " & tmpPlayer.Country)
                    ' The country name is used three ways: as the college text, as the name-pool
                    ' key and to pick the photo set.
                    strCountry = dtResults(0)("Country")
                    tmpPlayer.SetCollege(strCountry)
                    tmpPlayer.SetFirstName(GetFirstName(False, strCountry, 0))
                    tmpPlayer.SetLastName(GetLastName(False, strCountry))
                    ' Nigeria, Argentina and Brazil use the BlackEnd set; China uses the AsianEnd
                    ' set numbered from 2000; every other country uses the WhiteEnd set numbered
                    ' from 1000.
                    If strCountry = "Nigeria" Or strCountry = "Argentina" Or strCountry = "Brazil" Then
                        If BlackEnd > 0 Then
                            tmpPlayer.SetPhoto(CStr(RandomRange(1, BlackEnd)) & ".png")
                        Else
                            tmpPlayer.SetPhoto("default.png")
                        End If
                    ElseIf strCountry = "China" Then
                        If AsianEnd > 0 Then
                            tmpPlayer.SetPhoto(CStr(RandomRange(2000, 1999 + AsianEnd)) & ".png")
                        Else
                            tmpPlayer.SetPhoto("default.png")
                        End If
                    Else
                        If WhiteEnd > 0 Then
                            tmpPlayer.SetPhoto(CStr(RandomRange(1000, 999 + WhiteEnd)) & ".png")
                        Else
                            tmpPlayer.SetPhoto("default.png")
                        End If
                    End If
                End If
                ' Each rating moves by one roll from -3 to 3 applied to both slots, so the gap
                ' between slot 1 and slot 2 stays the same until the 30 and 100 bounds below cut
                ' in.
                intRoll = RandomRange(-3, 3)
                tmpPlayer.SetBballIQ(tmpPlayer.GetBballIQ(1) + intRoll, 1)
                tmpPlayer.SetBballIQ(tmpPlayer.GetBballIQ(2) + intRoll, 2)
                intRoll = RandomRange(-3, 3)
                tmpPlayer.SetBlock(tmpPlayer.GetBlock(1) + intRoll, 1)
                tmpPlayer.SetBlock(tmpPlayer.GetBlock(2) + intRoll, 2)
                intRoll = RandomRange(-3, 3)
                tmpPlayer.SetDefender(tmpPlayer.GetDefender(1) + intRoll, 1)
                tmpPlayer.SetDefender(tmpPlayer.GetDefender(2) + intRoll, 2)
                intRoll = RandomRange(-3, 3)
                tmpPlayer.SetDiscipline(tmpPlayer.GetDiscipline(1) + intRoll, 1)
                tmpPlayer.SetDiscipline(tmpPlayer.GetDiscipline(2) + intRoll, 2)
                intRoll = RandomRange(-3, 3)
                tmpPlayer.SetDReb(tmpPlayer.GetDReb(1) + intRoll, 1)
                tmpPlayer.SetDReb(tmpPlayer.GetDReb(2) + intRoll, 2)
                intRoll = RandomRange(-3, 3)
                tmpPlayer.SetHandling(tmpPlayer.GetHandling(1) + intRoll, 1)
                tmpPlayer.SetHandling(tmpPlayer.GetHandling(2) + intRoll, 2)
                intRoll = RandomRange(-3, 3)
                tmpPlayer.SetOReb(tmpPlayer.GetOReb(1) + intRoll, 1)
                tmpPlayer.SetOReb(tmpPlayer.GetOReb(2) + intRoll, 2)
                intRoll = RandomRange(-3, 3)
                tmpPlayer.SetPassing(tmpPlayer.GetPassing(1) + intRoll, 1)
                tmpPlayer.SetPassing(tmpPlayer.GetPassing(2) + intRoll, 2)
                intRoll = RandomRange(-3, 3)
                tmpPlayer.SetScoring(tmpPlayer.GetScoring(1) + intRoll, 1)
                tmpPlayer.SetScoring(tmpPlayer.GetScoring(2) + intRoll, 2)
                intRoll = RandomRange(-3, 3)
                tmpPlayer.SetSteal(tmpPlayer.GetSteal(1) + intRoll, 1)
                tmpPlayer.SetSteal(tmpPlayer.GetSteal(2) + intRoll, 2)
                ' Shooting values move by -2 to 2 only when slot 1 is above 5, so values of 5 or
                ' less are never shifted.
                If tmpPlayer.GetFG_COR(1) > 5 Then
                    intRoll = RandomRange(-2, 2)
                    tmpPlayer.SetFG_COR(tmpPlayer.GetFG_COR(1) + intRoll, 1)
                    tmpPlayer.SetFG_COR(tmpPlayer.GetFG_COR(2) + intRoll, 2)
                End If
                If tmpPlayer.GetFG_ATB(1) > 5 Then
                    intRoll = RandomRange(-2, 2)
                    tmpPlayer.SetFG_ATB(tmpPlayer.GetFG_ATB(1) + intRoll, 1)
                    tmpPlayer.SetFG_ATB(tmpPlayer.GetFG_ATB(2) + intRoll, 2)
                End If
                If tmpPlayer.GetFG_MID(1) > 5 Then
                    intRoll = RandomRange(-2, 2)
                    tmpPlayer.SetFG_MID(tmpPlayer.GetFG_MID(1) + intRoll, 1)
                    tmpPlayer.SetFG_MID(tmpPlayer.GetFG_MID(2) + intRoll, 2)
                End If
                If tmpPlayer.GetFG_ITP(1) > 5 Then
                    intRoll = RandomRange(-2, 2)
                    tmpPlayer.SetFG_ITP(tmpPlayer.GetFG_ITP(1) + intRoll, 1)
                    tmpPlayer.SetFG_ITP(tmpPlayer.GetFG_ITP(2) + intRoll, 2)
                End If
                If tmpPlayer.GetFG_RA(1) > 5 Then
                    intRoll = RandomRange(-2, 2)
                    tmpPlayer.SetFG_RA(tmpPlayer.GetFG_RA(1) + intRoll, 1)
                    tmpPlayer.SetFG_RA(tmpPlayer.GetFG_RA(2) + intRoll, 2)
                End If
                ' Free throws move by -5 to 5, again only when slot 1 is above 5.
                If tmpPlayer.GetFT(1) > 5 Then
                    intRoll = RandomRange(-5, 5)
                    tmpPlayer.SetFT(tmpPlayer.GetFT(1) + intRoll, 1)
                    tmpPlayer.SetFT(tmpPlayer.GetFT(2) + intRoll, 2)
                End If
                ' In Visual Basic And binds tighter than Or, so this reads: position 1, or
                ' position 2 with slot-2 handling of at least 50, or position 3 with at least 65,
                ' or position 4 with at least 75. Position 5 never qualifies.
                If tmpPlayer.Position = 1 Or tmpPlayer.Position = 2 And tmpPlayer.GetHandling(2) >= 50 Or tmpPlayer.Position = 3 And tmpPlayer.GetHandling(2) >= 65 Or tmpPlayer.Position = 4 And tmpPlayer.GetHandling(2) >= 75 Then
                    tmpPlayer.DepthPG = True
                Else
                    tmpPlayer.DepthPG = False
                End If
                ' Position 2 always qualifies; any other position below 4 also qualifies with
                ' slot-2 handling of 50 or more, height from 72 to 80, and GetLocCorner plus
                ' GetLocATB of at least 5.
                If tmpPlayer.Position = 2 Or tmpPlayer.GetHandling(2) >= 50 And tmpPlayer.Height > 71 And tmpPlayer.Height < 81 And tmpPlayer.GetLocCorner(1) + tmpPlayer.GetLocATB(1) >= 5 And tmpPlayer.Position < 4 Then
                    tmpPlayer.DepthSG = True
                Else
                    tmpPlayer.DepthSG = False
                End If
                ' Position 3 always qualifies; positions 2 and 4 also qualify when height is above
                ' 75, weight is at most 235, and slot-2 handling is at least 45 or the three
                ' location values sum to at least 45.
                If tmpPlayer.Position = 3 Or tmpPlayer.Height > 75 And (tmpPlayer.GetHandling(2) >= 45 Or tmpPlayer.GetLocMidrange(1) + tmpPlayer.GetLocCorner(1) + tmpPlayer.GetLocATB(1) >= 45) And tmpPlayer.Position > 1 And tmpPlayer.Position < 5 And tmpPlayer.Weight <= 235 Then
                    tmpPlayer.DepthSF = True
                Else
                    tmpPlayer.DepthSF = False
                End If
                ' Position 4 always qualifies; positions 3 and 5 also qualify when height is above
                ' 79 and weight is from 205 to 240.
                If tmpPlayer.Position = 4 Or tmpPlayer.Height > 79 And tmpPlayer.Weight >= 205 And tmpPlayer.Weight <= 240 And tmpPlayer.Position > 2 Then 'changed second part from 85 to 79, changed second part from 220 to 240
                    tmpPlayer.DepthPF = True
                Else
                    tmpPlayer.DepthPF = False
                End If
                ' Position 5 always qualifies; position 4 also qualifies when height is above 81
                ' and weight is at least 220.
                If tmpPlayer.Position = 5 Or tmpPlayer.Height > 81 And tmpPlayer.Weight >= 220 And tmpPlayer.Position > 3 Then
                    tmpPlayer.DepthC = True
                Else
                    tmpPlayer.DepthC = False
                End If
                ' The ten core ratings in both slots are raised to at least 30 first; shooting
                ' values are not bounded here.
                For lp2 = 1 To 2
                    If tmpPlayer.GetScoring(lp2) < 30 Then tmpPlayer.SetScoring(30, lp2)
                    If tmpPlayer.GetPassing(lp2) < 30 Then tmpPlayer.SetPassing(30, lp2)
                    If tmpPlayer.GetHandling(lp2) < 30 Then tmpPlayer.SetHandling(30, lp2)
                    If tmpPlayer.GetOReb(lp2) < 30 Then tmpPlayer.SetOReb(30, lp2)
                    If tmpPlayer.GetDReb(lp2) < 30 Then tmpPlayer.SetDReb(30, lp2)
                    If tmpPlayer.GetSteal(lp2) < 30 Then tmpPlayer.SetSteal(30, lp2)
                    If tmpPlayer.GetBlock(lp2) < 30 Then tmpPlayer.SetBlock(30, lp2)
                    If tmpPlayer.GetDefender(lp2) < 30 Then tmpPlayer.SetDefender(30, lp2)
                    If tmpPlayer.GetDiscipline(lp2) < 30 Then tmpPlayer.SetDiscipline(30, lp2)
                    If tmpPlayer.GetBballIQ(lp2) < 30 Then tmpPlayer.SetBballIQ(30, lp2)
                Next lp2
                ' Then the same ten ratings are capped at 100; both steps run after the depth
                ' flags, so the flags see the shifted but unbounded handling.
                For lp2 = 1 To 2
                    If tmpPlayer.GetScoring(lp2) > 100 Then tmpPlayer.SetScoring(100, lp2)
                    If tmpPlayer.GetPassing(lp2) > 100 Then tmpPlayer.SetPassing(100, lp2)
                    If tmpPlayer.GetHandling(lp2) > 100 Then tmpPlayer.SetHandling(100, lp2)
                    If tmpPlayer.GetOReb(lp2) > 100 Then tmpPlayer.SetOReb(100, lp2)
                    If tmpPlayer.GetDReb(lp2) > 100 Then tmpPlayer.SetDReb(100, lp2)
                    If tmpPlayer.GetSteal(lp2) > 100 Then tmpPlayer.SetSteal(100, lp2)
                    If tmpPlayer.GetBlock(lp2) > 100 Then tmpPlayer.SetBlock(100, lp2)
                    If tmpPlayer.GetDefender(lp2) > 100 Then tmpPlayer.SetDefender(100, lp2)
                    If tmpPlayer.GetDiscipline(lp2) > 100 Then tmpPlayer.SetDiscipline(100, lp2)
                    If tmpPlayer.GetBballIQ(lp2) > 100 Then tmpPlayer.SetBballIQ(100, lp2)
                Next lp2
            End If
            ' The local reference is dropped at the end of each loop turn; the player object stays
            ' in PlayerList.
            tmpPlayer = Nothing
        Next lp
        ' First placement pass, for slot-1 scoring of 80 or more. Placing the highest tier first
        ' lets top scorers spread out before the quotas fill with weaker players.
        For lp = 1 To PlayerList.Count
            Dim tmpPlayer As clsPlayer = PlayerList.Item(lp)
            If tmpPlayer.GetFirstName <> "rookie" Then
                ' Only players already on a team, TeamID 1 to 499, are re-dealt; 0 and 500 and
                ' above keep their TeamID.
                If tmpPlayer.TeamID > 0 And tmpPlayer.TeamID < 500 Then
                    ' A tier is chosen from the slot-1 scoring shifted above, so a player near 80
                    ' can move between tiers from one call to the next.
                    If tmpPlayer.GetScoring(1) >= 80 Then
                        bFilled = False
                        lp2 = 1
                        intLoops = 0
                        If lp2 = 0 Then
                            tmpPlayer.TeamID = 0
                            tmpPlayer.Inactive = False
                            tmpPlayer.ContractValue = 0
                            tmpPlayer.ContractYears = 0
                            tmpPlayer.ContractYearsLeft = 0
                            For lp3 = 1 To 7
                                tmpPlayer.SetContractYear(0, lp3)
                            Next lp3
                            tmpPlayer.Exception = False
                            tmpPlayer.BirdYears = 0
                            tmpPlayer.CanBeExtended = False
                            tmpPlayer.RookieOptionAvailable = False
                        Else
                            ' Random teams are drawn until one fits, and the player is released
                            ' after 1000 tries.
                            Do Until bFilled = True
                                intLoops = intLoops + 1
                                ' The team is drawn from 1 to League.NumTeams, which must stay
                                ' within the 32 columns of the counter arrays.
                                intTmpID = RandomRange(1, League.NumTeams)
                                ' And binds before Or: a team fits if it has no player yet at this
                                ' position and fewer than 2 from this tier, or, after 400 tries,
                                ' no player at this position and fewer than 3 from this tier.
                                If intPlayers(tmpPlayer.Position, intTmpID) < 1 And intForTeam(intTmpID) < 2 Or intPlayers(tmpPlayer.Position, intTmpID) < 1 And intForTeam(intTmpID) < 3 And intLoops > 400 Then
                                    bFilled = True
                                    intForTeam(intTmpID) = intForTeam(intTmpID) + 1
                                    intPlayers(tmpPlayer.Position, intTmpID) = intPlayers(tmpPlayer.Position, intTmpID) + 1
                                End If
                                ' A fitting team becomes the player's TeamID; the counters were
                                ' already raised above.
                                If bFilled Then
                                    tmpPlayer.TeamID = intTmpID
                                ElseIf intLoops > 1000 Then
                                    ' Application.DoEvents lets the window handle pending messages
                                    ' before the player is released.
                                    Application.DoEvents()
                                    bFilled = True
                                    ' Release: TeamID 0, contract amount and years cleared, all
                                    ' seven year slots zeroed, and the contract flags reset.
                                    tmpPlayer.TeamID = 0
                                    tmpPlayer.Inactive = False
                                    tmpPlayer.ContractValue = 0
                                    tmpPlayer.ContractYears = 0
                                    tmpPlayer.ContractYearsLeft = 0
                                    For lp3 = 1 To 7
                                        tmpPlayer.SetContractYear(0, lp3)
                                    Next lp3
                                    tmpPlayer.Exception = False
                                    tmpPlayer.BirdYears = 0
                                    tmpPlayer.CanBeExtended = False
                                    tmpPlayer.RookieOptionAvailable = False
                                End If
                            Loop
                        End If
                    End If
                End If
            End If
            tmpPlayer = Nothing
        Next lp
        ' Second pass, for scoring from 60 to 79.
        For lp = 1 To PlayerList.Count
            Dim tmpPlayer As clsPlayer = PlayerList.Item(lp)
            If tmpPlayer.GetFirstName <> "rookie" Then
                If tmpPlayer.TeamID > 0 And tmpPlayer.TeamID < 500 Then
                    ' The lower bound of 60 keeps players already placed in the first pass from
                    ' being moved again.
                    If tmpPlayer.GetScoring(1) < 80 And tmpPlayer.GetScoring(1) >= 60 Then
                        bFilled = False
                        lp2 = 1
                        intLoops = 0
                        If lp2 = 0 Then
                            tmpPlayer.TeamID = 0
                            tmpPlayer.Inactive = False
                            tmpPlayer.ContractValue = 0
                            tmpPlayer.ContractYears = 0
                            tmpPlayer.ContractYearsLeft = 0
                            For lp3 = 1 To 7
                                tmpPlayer.SetContractYear(0, lp3)
                            Next lp3
                            tmpPlayer.Exception = False
                            tmpPlayer.BirdYears = 0
                            tmpPlayer.CanBeExtended = False
                            tmpPlayer.RookieOptionAvailable = False
                        Else
                            Do Until bFilled = True
                                intLoops = intLoops + 1
                                intTmpID = RandomRange(1, League.NumTeams)
                                ' A team fits with fewer than 2 counted at this position and fewer
                                ' than 5 from the top two tiers combined; this pass has no relaxed
                                ' rule, only the release after 1000 tries.
                                If intPlayers(tmpPlayer.Position, intTmpID) < 2 And intForTeam(intTmpID) < 5 Then
                                    bFilled = True
                                    intForTeam(intTmpID) = intForTeam(intTmpID) + 1
                                    intPlayers(tmpPlayer.Position, intTmpID) = intPlayers(tmpPlayer.Position, intTmpID) + 1
                                End If
                                If bFilled Then
                                    tmpPlayer.TeamID = intTmpID
                                ElseIf intLoops > 1000 Then
                                    Application.DoEvents()
                                    bFilled = True
                                    tmpPlayer.TeamID = 0
                                    tmpPlayer.Inactive = False
                                    tmpPlayer.ContractValue = 0
                                    tmpPlayer.ContractYears = 0
                                    tmpPlayer.ContractYearsLeft = 0
                                    For lp3 = 1 To 7
                                        tmpPlayer.SetContractYear(0, lp3)
                                    Next lp3
                                    tmpPlayer.Exception = False
                                    tmpPlayer.BirdYears = 0
                                    tmpPlayer.CanBeExtended = False
                                    tmpPlayer.RookieOptionAvailable = False
                                End If
                            Loop
                        End If
                    End If
                End If
            End If
            tmpPlayer = Nothing
        Next lp
        ' Third pass, for scoring from 40 to 59; intForTeam is no longer checked.
        For lp = 1 To PlayerList.Count
            Dim tmpPlayer As clsPlayer = PlayerList.Item(lp)
            If tmpPlayer.GetFirstName <> "rookie" Then
                If tmpPlayer.TeamID > 0 And tmpPlayer.TeamID < 500 Then
                    ' Tiers do not overlap, so each player is placed in one pass at most.
                    If tmpPlayer.GetScoring(1) < 60 And tmpPlayer.GetScoring(1) >= 40 Then
                        bFilled = False
                        lp2 = 1
                        intLoops = 0
                        If lp2 = 0 Then
                            tmpPlayer.TeamID = 0
                            tmpPlayer.Inactive = False
                            tmpPlayer.ContractValue = 0
                            tmpPlayer.ContractYears = 0
                            tmpPlayer.ContractYearsLeft = 0
                            For lp3 = 1 To 7
                                tmpPlayer.SetContractYear(0, lp3)
                            Next lp3
                            tmpPlayer.Exception = False
                            tmpPlayer.BirdYears = 0
                            tmpPlayer.CanBeExtended = False
                            tmpPlayer.RookieOptionAvailable = False
                        Else
                            Do Until bFilled = True
                                intLoops = intLoops + 1
                                intTmpID = RandomRange(1, League.NumTeams)
                                ' First choice: a team with fewer than 2 counted at this position.
                                If intPlayers(tmpPlayer.Position, intTmpID) < 2 Then
                                    bFilled = True
                                    intPlayers(tmpPlayer.Position, intTmpID) = intPlayers(tmpPlayer.Position, intTmpID) + 1
                                Else
                                    ' Otherwise positions 1 and 2 are pooled: a guard is still
                                    ' accepted while the two together hold fewer than 5 and each
                                    ' holds fewer than 3.
                                    If tmpPlayer.Position <= 2 Then
                                        If intPlayers(1, intTmpID) + intPlayers(2, intTmpID) < 5 And intPlayers(1, intTmpID) < 3 And intPlayers(2, intTmpID) < 3 Then
                                            bFilled = True
                                            intPlayers(tmpPlayer.Position, intTmpID) = intPlayers(tmpPlayer.Position, intTmpID) + 1
                                        End If
                                    Else
                                        ' Positions 3 and 4 are pooled the same way.
                                        If tmpPlayer.Position <= 4 Then
                                            If intPlayers(3, intTmpID) + intPlayers(4, intTmpID) < 5 And intPlayers(3, intTmpID) < 3 And intPlayers(4, intTmpID) < 3 Then
                                                bFilled = True
                                                intPlayers(tmpPlayer.Position, intTmpID) = intPlayers(tmpPlayer.Position, intTmpID) + 1
                                            End If
                                        Else
                                            ' Position 5 is accepted while fewer than 3 are
                                            ' counted.
                                            If intPlayers(5, intTmpID) < 3 Then
                                                bFilled = True
                                                intPlayers(tmpPlayer.Position, intTmpID) = intPlayers(tmpPlayer.Position, intTmpID) + 1
                                            End If
                                        End If
                                    End If
                                End If
                                If bFilled Then
                                    tmpPlayer.TeamID = intTmpID
                                ElseIf intLoops > 1000 Then
                                    Application.DoEvents()
                                    bFilled = True
                                    tmpPlayer.TeamID = 0
                                    tmpPlayer.Inactive = False
                                    tmpPlayer.ContractValue = 0
                                    tmpPlayer.ContractYears = 0
                                    tmpPlayer.ContractYearsLeft = 0
                                    For lp3 = 1 To 7
                                        tmpPlayer.SetContractYear(0, lp3)
                                    Next lp3
                                    tmpPlayer.Exception = False
                                    tmpPlayer.BirdYears = 0
                                    tmpPlayer.CanBeExtended = False
                                    tmpPlayer.RookieOptionAvailable = False
                                End If
                            Loop
                        End If
                    End If
                End If
            End If
            tmpPlayer = Nothing
        Next lp
        ' Last pass, for scoring below 40, with the same quotas as the third pass except for
        ' position 5.
        For lp = 1 To PlayerList.Count
            Dim tmpPlayer As clsPlayer = PlayerList.Item(lp)
            If tmpPlayer.GetFirstName <> "rookie" Then
                If tmpPlayer.TeamID > 0 And tmpPlayer.TeamID < 500 Then
                    ' Players scoring below 40 are placed last, so they take whatever room the
                    ' earlier tiers left.
                    If tmpPlayer.GetScoring(1) < 40 Then
                        bFilled = False
                        lp2 = 1
                        intLoops = 0
                        If lp2 = 0 Then
                            tmpPlayer.TeamID = 0
                            tmpPlayer.Inactive = False
                            tmpPlayer.ContractValue = 0
                            tmpPlayer.ContractYears = 0
                            tmpPlayer.ContractYearsLeft = 0
                            For lp3 = 1 To 7
                                tmpPlayer.SetContractYear(0, lp3)
                            Next lp3
                            tmpPlayer.Exception = False
                            tmpPlayer.BirdYears = 0
                            tmpPlayer.CanBeExtended = False
                            tmpPlayer.RookieOptionAvailable = False
                        Else
                            Do Until bFilled = True
                                intLoops = intLoops + 1
                                intTmpID = RandomRange(1, League.NumTeams)
                                If intPlayers(tmpPlayer.Position, intTmpID) < 2 Then
                                    bFilled = True
                                    intPlayers(tmpPlayer.Position, intTmpID) = intPlayers(tmpPlayer.Position, intTmpID) + 1
                                Else
                                    If tmpPlayer.Position <= 2 Then
                                        If intPlayers(1, intTmpID) + intPlayers(2, intTmpID) < 5 And intPlayers(1, intTmpID) < 3 And intPlayers(2, intTmpID) < 3 Then
                                            bFilled = True
                                            intPlayers(tmpPlayer.Position, intTmpID) = intPlayers(tmpPlayer.Position, intTmpID) + 1
                                        End If
                                    Else
                                        ' Only positions 3 and 4 get the pooled fallback here; a
                                        ' position-5 player is placed only while fewer than 2 are
                                        ' counted, and is otherwise released after 1000 tries.
                                        If tmpPlayer.Position <= 4 Then
                                            If intPlayers(3, intTmpID) + intPlayers(4, intTmpID) < 5 And intPlayers(3, intTmpID) < 3 And intPlayers(4, intTmpID) < 3 Then
                                                bFilled = True
                                                intPlayers(tmpPlayer.Position, intTmpID) = intPlayers(tmpPlayer.Position, intTmpID) + 1
                                            End If
                                        End If
                                    End If
                                End If
                                ' A fitting team becomes the player's TeamID; after 1000 failed
                                ' tries the player is released with a cleared contract.
                                If bFilled Then
                                    tmpPlayer.TeamID = intTmpID
                                ElseIf intLoops > 1000 Then
                                    Application.DoEvents()
                                    bFilled = True
                                    tmpPlayer.TeamID = 0
                                    tmpPlayer.Inactive = False
                                    tmpPlayer.ContractValue = 0
                                    tmpPlayer.ContractYears = 0
                                    tmpPlayer.ContractYearsLeft = 0
                                    For lp3 = 1 To 7
                                        tmpPlayer.SetContractYear(0, lp3)
                                    Next lp3
                                    tmpPlayer.Exception = False
                                    tmpPlayer.BirdYears = 0
                                    tmpPlayer.CanBeExtended = False
                                    tmpPlayer.RookieOptionAvailable = False
                                End If
                            Loop
                        End If
                    End If
                End If
            End If
            tmpPlayer = Nothing
        Next lp
        ' Every non-human staff record, attached or not, gets new US names, a new photo and a new
        ' style.
        For lp = 1 To NonPlayerList.Count
            ' Records marked IsHuman keep their names, photos and records.
            If Not NonPlayerList.Item(lp).IsHuman Then
                With NonPlayerList.Item(lp)
                    ' The record's own gender picks the first-name pool.
                    .SetFirstName(GetFirstName(True, "US", .Gender))
                    .SetLastName(GetLastName(True, "US"))
                    ' Photo and style numbers follow the gender ranges used at creation: from 1
                    ' for gender 0 and from 1000 for gender 1.
                    If .Gender = 0 Then
                        intRoll = RandomRange(1, CoachEnd_M)
                        .SetNonPlayerPhoto(CStr(intRoll) & ".png")
                        intRoll = RandomRange(1, ClothesEnd_M)
                        .CoachStyle = intRoll
                    Else
                        intRoll = RandomRange(1000, 999 + CoachEnd_F)
                        .SetNonPlayerPhoto(CStr(intRoll) & ".png")
                        intRoll = RandomRange(1000, 999 + ClothesEnd_F)
                        .CoachStyle = intRoll
                    End If
                    ' Wins, losses, playoffs and titles are cleared in slots 1 to 3; experience,
                    ' ratings and contracts are not touched here.
                    For lp2 = 1 To 3
                        .SetWins(0, lp2)
                        .SetLosses(0, lp2)
                        .SetPlayoffs(0, lp2)
                        .SetTitles(0, lp2)
                    Next 'Changed on 28Apr13
                    ' GM season, playoff and title totals are cleared too.
                    .GMWinSeasons = 0
                    .GMPlayoffs = 0
                    .GMTitles = 0

                End With
            End If
        Next lp
    End Sub
#End Region

#Region "Misc"
    ''' <summary>
    ''' Returns the rating budget for a level. DL budgets (bDL True) are 275-335, 225-285 and
    ''' 175-225 for levels 1 to 3 and 150-200 for any other level; non-DL budgets are 325-400,
    ''' 275-335, 225-285 and 175-225. Every budget is at least 150, so creators always have at least
    ''' 50 points after the 100 base points.
    ''' </summary>
    Private Function GetPoints(ByVal intLevel As Integer, ByVal bDL As Boolean) As Integer
        Dim intPoints As Integer

        'Adjusted DL to average 300 for 1 star and 250 for 2 stars.  Lowered 4 star average points to 175

        If bDL Then
            ' Level 0 is treated as level 1; negative and higher levels fall to the lowest band.
            If intLevel = 0 Then intLevel = 1
            ' Level 1 gets the largest DL range; each lower level drops by about 50.
            If intLevel = 1 Then
                intPoints = RandomRange(275, 335)
            ElseIf intLevel = 2 Then
                intPoints = RandomRange(225, 285)
            ElseIf intLevel = 3 Then
                intPoints = RandomRange(175, 225)
            Else
                intPoints = RandomRange(150, 200)
            End If
        Else
            ' Same level-0 rule on the non-DL side.
            If intLevel = 0 Then intLevel = 1
            If intLevel = 1 Then
                intPoints = RandomRange(325, 400)
            ElseIf intLevel = 2 Then
                intPoints = RandomRange(275, 335)
            ElseIf intLevel = 3 Then
                intPoints = RandomRange(225, 285)
            Else
                intPoints = RandomRange(175, 225)
            End If
        End If
        ' The result is returned through the function name.
        GetPoints = intPoints
    End Function
    Public Sub FictionalizeNumbers() 'Gives all team players random numbers
        Dim lp As Integer
        Dim lp2 As Integer
        Dim bFilled As Boolean
        Dim intTries As Integer
        Dim intNum As Integer
        ' Players are numbered in PlayerList order, so later players avoid the numbers already
        ' given to earlier teammates.
        For lp = 1 To PlayerList.Count
            Dim tmpPlayer As clsPlayer = PlayerList.Item(lp)
            ' Only players whose TeamID is from 1 to League.NumTeams get numbers; others keep
            ' theirs.
            If tmpPlayer.TeamID > 0 And tmpPlayer.TeamID <= League.NumTeams Then
                bFilled = False
                intTries = 0
                ' Numbers are drawn until one is free on the team; the range widens as tries pile
                ' up.
                Do Until bFilled
                    ' Tries 0 to 25 use a range per position: positions 1 and 2 give 1-25, 3 gives
                    ' 15-44, 4 gives 30-54 and 5 gives 40-54. Each is Int(width * Rnd()) + start,
                    ' which yields whole numbers from start to start + width - 1.
                    If intTries <= 25 Then
                        If tmpPlayer.Position = 1 Then
                            intNum = CInt(Int((25 * Rnd()) + 1))
                        ElseIf tmpPlayer.Position = 2 Then
                            intNum = CInt(Int((25 * Rnd()) + 1))
                        ElseIf tmpPlayer.Position = 3 Then
                            intNum = CInt(Int((30 * Rnd()) + 15))
                        ElseIf tmpPlayer.Position = 4 Then
                            intNum = CInt(Int((25 * Rnd()) + 30))
                        ElseIf tmpPlayer.Position = 5 Then
                            intNum = CInt(Int((15 * Rnd()) + 40))
                        End If
                    ElseIf intTries <= 40 Then
                        ' Tries 26 to 40 draw from 1 to 55 for every position.
                        intNum = CInt(Int((55 * Rnd()) + 1))
                    Else
                        ' After 40 tries, any number from 1 to 99.
                        intNum = CInt(Int((99 * Rnd()) + 1))
                    End If
                    ' A number is free when no player on the team's current roster wears it. The
                    ' roster comes from TeamList and its entries are PlayerList positions; this
                    ' player's previous number counts as taken if the player is on that roster.
                    bFilled = True
                    ' NumPlayers sets how many roster entries are checked for the player's team.
                    For lp2 = 1 To TeamList.Item(tmpPlayer.TeamID).NumPlayers
                        ' Earlier teammates already hold their new numbers here, so a clash with
                        ' them forces another draw.
                        If PlayerList.Item(TeamList.Item(tmpPlayer.TeamID).GetCurrentPlayers(lp2)).JerseyNum = intNum Then
                            bFilled = False
                        End If
                    Next lp2
                    ' The try count sets which range the next draw uses.
                    intTries = intTries + 1
                Loop
                ' The number is written only after the draw loop ends, so it was not yet on the
                ' player while its own team was being checked.
                tmpPlayer.JerseyNum = intNum
            End If
            tmpPlayer = Nothing

        Next lp
    End Sub
#End Region
End Class
