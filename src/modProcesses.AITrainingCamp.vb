Partial Module modProcesses

#Region "Biweekly Processes"

    ''' <summary>
    ''' Sets training camp shares for every team and each of its current players. The team drills,
    ''' each position slot, and each player's drills are separate groups that each total 100. Every
    ''' share is assigned outright, so earlier camp values are replaced.
    ''' </summary>
    Public Sub AITrainingCamp()
        ' TeamCount walks team indices and PlayerCount walks roster positions. Both loop variables
        ' serve the main league pass and the later fixed-range pass, and each For resets them to
        ' its start value, so nothing carries over between the two passes.
        Dim TeamCount As Integer
        Dim PlayerCount As Integer

        Dim X As Integer
        ' CampAvgPT is a running sum with two roles: first the team-drill shares of one team,
        ' then, after a reset, the shares of one player. X is the position slot, 1 through 5, and
        ' it is passed as the second argument to every SetTC_Pos call.
        Dim CampAvgPT As Integer

        ' Teams are taken from index 1 through League.NumTeams inclusive; with NumTeams at 0 the
        ' body never runs and only the fixed range further down can change anything. Each team is
        ' finished completely (drills, slots and roster) before the next one starts.
        For TeamCount = 1 To League.NumTeams
            ' Resetting here for each team keeps one team's drill sum out of the next team's
            ' scrimmage share.
            CampAvgPT = 0
            ' Team drills follow the DefIntesity of the coach from GetCoachID(1), in bands of 9
            ' and up, 7 up to 9, 5 up to 7, and below 5. Running, set defence and set offence
            ' total 65 in the first three bands and 55 in the last. CampAvgPT tracks how much of
            ' the 100 is already used.
            If NonPlayerList(TeamList(TeamCount).GetCoachID(1)).DefIntesity >= 9 Then
                ' The coach's DefIntesity is read again in each ElseIf test, and only the first
                ' band that matches is applied. For example, a DefIntesity of 8 fails the 9 test
                ' and passes the 7 test, giving 10 + 25 + 30 = 65.
                TeamList(TeamCount).TC_Team_Running = 15
                TeamList(TeamCount).TC_Team_DefSet = 30
                TeamList(TeamCount).TC_Team_OffSet = 20
                CampAvgPT = CampAvgPT + 65
            ElseIf NonPlayerList(TeamList(TeamCount).GetCoachID(1)).DefIntesity >= 7 Then
                TeamList(TeamCount).TC_Team_Running = 10
                TeamList(TeamCount).TC_Team_DefSet = 25
                TeamList(TeamCount).TC_Team_OffSet = 30
                CampAvgPT = CampAvgPT + 65
            ElseIf NonPlayerList(TeamList(TeamCount).GetCoachID(1)).DefIntesity >= 5 Then
                TeamList(TeamCount).TC_Team_Running = 10
                TeamList(TeamCount).TC_Team_DefSet = 20
                TeamList(TeamCount).TC_Team_OffSet = 35
                CampAvgPT = CampAvgPT + 65
            Else
                ' Every DefIntesity under 5, including zero or negative values, lands here.
                ' Running drops to 5 and set defence to 15, which is why this band totals 55
                ' rather than 65.
                TeamList(TeamCount).TC_Team_Running = 5
                TeamList(TeamCount).TC_Team_DefSet = 15
                TeamList(TeamCount).TC_Team_OffSet = 35
                CampAvgPT = CampAvgPT + 55
            End If

            ' Strategy and film shares are the same under every coach, so the only coach-driven
            ' change to scrimmage comes from the band above.
            TeamList(TeamCount).TC_Team_Strategy = 10
            CampAvgPT = CampAvgPT + 10

            ' Film is the smallest fixed share; after it the running total is 80 in the top three
            ' bands and 70 in the lowest.
            TeamList(TeamCount).TC_Team_Film = 5
            CampAvgPT = CampAvgPT + 5

            ' Scrimmage takes the remainder so the team shares total 100. That is 100 - (65 + 10 +
            ' 5) = 20, or 30 in the lowest band.
            TeamList(TeamCount).TC_Team_Scrimmage = 100 - CampAvgPT

            ' Each of the five slots gets handling, passing, rebounding, defence and offence
            ' shares that sum to 100, e.g. 20 + 20 + 10 + 25 + 25 for slot 1. Only the DefIntesity
            ' 7-and-up cut matters here, not the four bands used for team drills.
            For X = 1 To 5
                ' The coach's DefIntesity does not change during this loop, so all five slots take
                ' the same branch, and the slot number alone picks the row of shares.
                If NonPlayerList(TeamList(TeamCount).GetCoachID(1)).DefIntesity >= 7 Then
                    If X = 1 Then
                        ' Each SetTC_Pos call takes the share first and the slot number second.
                        TeamList(TeamCount).SetTC_Pos_Hdl(20, X)
                        TeamList(TeamCount).SetTC_Pos_Pass(20, X)
                        TeamList(TeamCount).SetTC_Pos_Reb(10, X)
                        TeamList(TeamCount).SetTC_Pos_Def(25, X)
                        TeamList(TeamCount).SetTC_Pos_Off(25, X)
                    ElseIf X = 2 Then
                        TeamList(TeamCount).SetTC_Pos_Hdl(15, X)
                        TeamList(TeamCount).SetTC_Pos_Pass(15, X)
                        TeamList(TeamCount).SetTC_Pos_Reb(10, X)
                        TeamList(TeamCount).SetTC_Pos_Def(25, X)
                        ' Slot 2 under this cut leans to offence: 15 + 15 + 10 + 25 + 35 = 100.
                        TeamList(TeamCount).SetTC_Pos_Off(35, X)
                    ElseIf X = 3 Then
                        TeamList(TeamCount).SetTC_Pos_Hdl(15, X)
                        TeamList(TeamCount).SetTC_Pos_Pass(15, X)
                        TeamList(TeamCount).SetTC_Pos_Reb(20, X)
                        TeamList(TeamCount).SetTC_Pos_Def(20, X)
                        TeamList(TeamCount).SetTC_Pos_Off(30, X)
                    ElseIf X = 4 Then
                        TeamList(TeamCount).SetTC_Pos_Hdl(10, X)
                        TeamList(TeamCount).SetTC_Pos_Pass(10, X)
                        TeamList(TeamCount).SetTC_Pos_Reb(25, X)
                        TeamList(TeamCount).SetTC_Pos_Def(25, X)
                        TeamList(TeamCount).SetTC_Pos_Off(30, X)
                    Else
                        ' Else is reached only by slot 5, since X runs from 1 to 5. Rebounding
                        ' peaks here at 30: 10 + 10 + 30 + 25 + 25 = 100.
                        TeamList(TeamCount).SetTC_Pos_Hdl(10, X)
                        TeamList(TeamCount).SetTC_Pos_Pass(10, X)
                        TeamList(TeamCount).SetTC_Pos_Reb(30, X)
                        TeamList(TeamCount).SetTC_Pos_Def(25, X)
                        TeamList(TeamCount).SetTC_Pos_Off(25, X)
                    End If
                Else
                    ' Below DefIntesity 7, slots 4 and 5 get the same split.
                    If X = 1 Then
                        ' Compared with the 7-and-up split, slot 1 moves 5 from defence to
                        ' offence: 20 + 20 + 10 + 20 + 30 = 100.
                        TeamList(TeamCount).SetTC_Pos_Hdl(20, X)
                        TeamList(TeamCount).SetTC_Pos_Pass(20, X)
                        TeamList(TeamCount).SetTC_Pos_Reb(10, X)
                        TeamList(TeamCount).SetTC_Pos_Def(20, X)
                        TeamList(TeamCount).SetTC_Pos_Off(30, X)
                    ElseIf X = 2 Then
                        TeamList(TeamCount).SetTC_Pos_Hdl(20, X)
                        TeamList(TeamCount).SetTC_Pos_Pass(15, X)
                        TeamList(TeamCount).SetTC_Pos_Reb(10, X)
                        TeamList(TeamCount).SetTC_Pos_Def(20, X)
                        TeamList(TeamCount).SetTC_Pos_Off(35, X)
                    ElseIf X = 3 Then
                        ' Slot 3 under the lower cut gives 15 to defence and 25 to rebounding: 15
                        ' + 15 + 25 + 15 + 30 = 100.
                        TeamList(TeamCount).SetTC_Pos_Hdl(15, X)
                        TeamList(TeamCount).SetTC_Pos_Pass(15, X)
                        TeamList(TeamCount).SetTC_Pos_Reb(25, X)
                        TeamList(TeamCount).SetTC_Pos_Def(15, X)
                        TeamList(TeamCount).SetTC_Pos_Off(30, X)
                    ElseIf X = 4 Then
                        TeamList(TeamCount).SetTC_Pos_Hdl(10, X)
                        TeamList(TeamCount).SetTC_Pos_Pass(10, X)
                        TeamList(TeamCount).SetTC_Pos_Reb(25, X)
                        TeamList(TeamCount).SetTC_Pos_Def(20, X)
                        TeamList(TeamCount).SetTC_Pos_Off(35, X)
                    Else
                        TeamList(TeamCount).SetTC_Pos_Hdl(10, X)
                        TeamList(TeamCount).SetTC_Pos_Pass(10, X)
                        TeamList(TeamCount).SetTC_Pos_Reb(25, X)
                        TeamList(TeamCount).SetTC_Pos_Def(20, X)
                        TeamList(TeamCount).SetTC_Pos_Off(35, X)
                    End If
                End If
            Next X

            ' Each player's shares come from free time, weights, agility, three-point, jump-shot
            ' and free-throw rules. Their total runs from 50 to 120 before the balancing step at
            ' the end.
            For PlayerCount = 1 To TeamList(TeamCount).NumPlayers
                ' PlayerList is indexed by the ID that GetCurrentPlayers returns for this roster
                ' position, and every TC_ value written through CurPlayer is set on that player.
                ' With NumPlayers at 0 the team keeps its drill and slot shares and no player is
                ' touched.
                Dim CurPlayer As clsPlayer = PlayerList(TeamList(TeamCount).GetCurrentPlayers(PlayerCount))

                ' CampAvgPT is reused as this player's running total, so it must restart at 0 for
                ' every player.
                CampAvgPT = 0

                ' Age 32 and up, or work ethic of 40 or less, gets the most free time. This branch
                ' wins even when the next one would also match.
                If CurPlayer.Age >= 32 Or CurPlayer.WorkEthic <= 40 Then
                    ' A player who is 33 with 3000 credits gets 15 here, not 10, because this test
                    ' is checked first.
                    CurPlayer.TC_FreeTime = 15
                    CampAvgPT = CampAvgPT + 15
                ElseIf CurPlayer.Age >= 27 And CurPlayer.Age < 32 Or CurPlayer.Credits >= 2750 Then
                    CurPlayer.TC_FreeTime = 10
                    CampAvgPT = CampAvgPT + 10
                Else
                    ' Only a player under 27 with work ethic above 40 and credits below 2750
                    ' reaches the minimum of 5.
                    CurPlayer.TC_FreeTime = 5
                    CampAvgPT = CampAvgPT + 5
                End If

                ' Work ethic of 40 or less doubles weight training from 5 to 10.
                If CurPlayer.WorkEthic <= 40 Then
                    ' A low work ethic therefore raises both free time (15) and weights (10). That
                    ' adds 25 to the total, where a player under 27 with higher work ethic and
                    ' credits below 2750 adds 10.
                    CurPlayer.TC_WeightTrain = 10
                    CampAvgPT = CampAvgPT + 10
                Else
                    CurPlayer.TC_WeightTrain = 5
                    CampAvgPT = CampAvgPT + 5
                End If

                ' Agility starts at 25 under a coach with DefIntesity 7 or more, else at 20. The
                ' balancing step below may lower it.
                If NonPlayerList(TeamList(TeamCount).GetCoachID(1)).DefIntesity >= 7 Then
                    ' The same coach cut that picks the slot tables also sets this starting
                    ' agility, so a DefIntesity of 7 adds 5 more to every player's total than a 6
                    ' does.
                    CurPlayer.TC_Agility = 25
                    CampAvgPT = CampAvgPT + 25
                Else
                    CurPlayer.TC_Agility = 20
                    CampAvgPT = CampAvgPT + 20
                End If

                ' A larger corner plus ATB share earns more three-point drill: 5 or less gives 5,
                ' up to 15 gives 10, up to 25 gives 15, and above that 20.
                If CurPlayer.GetLocCorner(1) + CurPlayer.GetLocATB(1) <= 5 Then
                    ' The bands test the sum of the two values, so corner 8 and ATB 10 give 18.
                    ' That sum falls in the 15-to-25 band and yields 15.
                    CurPlayer.TC_3PT = 5
                    CampAvgPT = CampAvgPT + 5
                ElseIf CurPlayer.GetLocCorner(1) + CurPlayer.GetLocATB(1) > 5 And CurPlayer.GetLocCorner(1) + CurPlayer.GetLocATB(1) <= 15 Then
                    CurPlayer.TC_3PT = 10
                    CampAvgPT = CampAvgPT + 10
                ElseIf CurPlayer.GetLocCorner(1) + CurPlayer.GetLocATB(1) > 15 And CurPlayer.GetLocCorner(1) + CurPlayer.GetLocATB(1) <= 25 Then
                    CurPlayer.TC_3PT = 15
                    CampAvgPT = CampAvgPT + 15
                Else
                    ' Any sum above 25, however large, gets 20.
                    CurPlayer.TC_3PT = 20
                    CampAvgPT = CampAvgPT + 20
                End If

                ' Jump-shot drill rises with the midrange share in steps of 5, from 5 at a share
                ' of 5 or less up to 25 above 50.
                If CurPlayer.GetLocMidrange(1) <= 5 Then
                    ' A midrange value of 30 fails the first two tests and passes the 20-to-35
                    ' test, so TC_FGJ is 15.
                    CurPlayer.TC_FGJ = 5
                    CampAvgPT = CampAvgPT + 5
                ElseIf CurPlayer.GetLocMidrange(1) > 5 And CurPlayer.GetLocMidrange(1) <= 20 Then
                    CurPlayer.TC_FGJ = 10
                    CampAvgPT = CampAvgPT + 10
                ElseIf CurPlayer.GetLocMidrange(1) > 20 And CurPlayer.GetLocMidrange(1) <= 35 Then
                    CurPlayer.TC_FGJ = 15
                    CampAvgPT = CampAvgPT + 15
                ElseIf CurPlayer.GetLocMidrange(1) > 35 And CurPlayer.GetLocMidrange(1) <= 50 Then
                    CurPlayer.TC_FGJ = 20
                    CampAvgPT = CampAvgPT + 20
                Else
                    ' Above 50, with no upper limit, the share stays at 25.
                    CurPlayer.TC_FGJ = 25
                    CampAvgPT = CampAvgPT + 25
                End If

                ' Free-throw drill runs the other way: the better the shooter, the less practice.
                ' It goes from 10 at 90 or more up to 25 below 70.
                If CurPlayer.GetFT(1) >= 90 Then
                    ' A shooter at 85 passes the second test and gets 15. Anything below 70,
                    ' including 0, falls to Else and gets the maximum of 25.
                    CurPlayer.TC_FT = 10
                    CampAvgPT = CampAvgPT + 10
                ElseIf CurPlayer.GetFT(1) < 90 And CurPlayer.GetFT(1) >= 80 Then
                    CurPlayer.TC_FT = 15
                    CampAvgPT = CampAvgPT + 15
                ElseIf CurPlayer.GetFT(1) < 80 And CurPlayer.GetFT(1) >= 70 Then
                    CurPlayer.TC_FT = 20
                    CampAvgPT = CampAvgPT + 20
                Else
                    CurPlayer.TC_FT = 25
                    CampAvgPT = CampAvgPT + 25
                End If

                If CampAvgPT <= 40 Then
                    CurPlayer.TC_Agility = CurPlayer.TC_Agility + 10
                    CampAvgPT = CampAvgPT + 10
                End If

                ' Whatever the running total, the player's shares end at exactly 100. Up to 95,
                ' the remainder goes to TC_FGI, which is then at least 5. Above 95, TC_FGI is
                ' fixed at 5 and TC_Agility absorbs the cut. For example, a total of 110 with
                ' agility 25 gives 110 + 5 - 25 = 90, so agility becomes 10. The other four shares
                ' sum to at most 15 + 10 + 20 + 25 + 25 = 95, so agility never goes below 0.
                If CampAvgPT <= 95 Then
                    ' With a total of 70, TC_FGI becomes 30. At the lowest total of 50 it becomes
                    ' 50, so this share is the largest whenever the others are low.
                    CurPlayer.TC_FGI = 100 - CampAvgPT
                Else
                    ' This line removes the provisional agility and adds the fixed 5 for TC_FGI,
                    ' leaving the sum of everything but agility. With a total of 100 and agility
                    ' 20: 100 + 5 - 20 = 85, so agility ends at 15 and the shares are 80 + 5 + 15
                    ' = 100.
                    CampAvgPT = CampAvgPT + 5 - CurPlayer.TC_Agility
                    CurPlayer.TC_FGI = 5
                    ' This must come after the recomputation above, which still reads the
                    ' provisional agility; assigning agility first would feed the new value into
                    ' that sum.
                    CurPlayer.TC_Agility = 100 - CampAvgPT
                End If

                ' Clearing CurPlayer affects only this local reference; the shares already written
                ' stay on the player in PlayerList, and the next iteration's Dim assigns a new
                ' player anyway.
                CurPlayer = Nothing

            Next PlayerCount

        Next TeamCount

        ' Team indices 65 to 136 are a fixed range and run only when League.IgnoreForeign is
        ' False. The rules inside repeat the loop above step for step, so a change to one belongs
        ' in the other.
        If League.IgnoreForeign = False Then
            ' This range does not depend on League.NumTeams, so every index from 65 to 136 must
            ' exist in TeamList with a coach in NonPlayerList. If NumTeams reaches 65 or more,
            ' some teams are handled twice. Each pass assigns the same values from the same
            ' inputs, so the second pass leaves them unchanged.
            For TeamCount = 65 To 136
                ' CampAvgPT is reset for each team here too, as in the main loop.
                CampAvgPT = 0
                ' With DefIntesity 9 or more the team sum is 15 + 30 + 20 + 10 + 5 = 80, leaving
                ' 20 for scrimmage.
                If NonPlayerList(TeamList(TeamCount).GetCoachID(1)).DefIntesity >= 9 Then
                    TeamList(TeamCount).TC_Team_Running = 15
                    TeamList(TeamCount).TC_Team_DefSet = 30
                    TeamList(TeamCount).TC_Team_OffSet = 20
                    CampAvgPT = CampAvgPT + 65
                ElseIf NonPlayerList(TeamList(TeamCount).GetCoachID(1)).DefIntesity >= 7 Then
                    TeamList(TeamCount).TC_Team_Running = 10
                    TeamList(TeamCount).TC_Team_DefSet = 25
                    TeamList(TeamCount).TC_Team_OffSet = 30
                    CampAvgPT = CampAvgPT + 65
                ElseIf NonPlayerList(TeamList(TeamCount).GetCoachID(1)).DefIntesity >= 5 Then
                    TeamList(TeamCount).TC_Team_Running = 10
                    TeamList(TeamCount).TC_Team_DefSet = 20
                    TeamList(TeamCount).TC_Team_OffSet = 35
                    CampAvgPT = CampAvgPT + 65
                Else
                    TeamList(TeamCount).TC_Team_Running = 5
                    TeamList(TeamCount).TC_Team_DefSet = 15
                    TeamList(TeamCount).TC_Team_OffSet = 35
                    CampAvgPT = CampAvgPT + 55
                End If

                TeamList(TeamCount).TC_Team_Strategy = 10
                CampAvgPT = CampAvgPT + 10

                TeamList(TeamCount).TC_Team_Film = 5
                CampAvgPT = CampAvgPT + 5

                ' Under a coach below 5, the sum is 55 + 10 + 5 = 70, so scrimmage is 30.
                TeamList(TeamCount).TC_Team_Scrimmage = 100 - CampAvgPT

                For X = 1 To 5
                    ' A coach with DefIntesity 6 uses the lower table for every slot here, even
                    ' though the team drills above used the 5-and-up band.
                    If NonPlayerList(TeamList(TeamCount).GetCoachID(1)).DefIntesity >= 7 Then
                        If X = 1 Then
                            TeamList(TeamCount).SetTC_Pos_Hdl(20, X)
                            TeamList(TeamCount).SetTC_Pos_Pass(20, X)
                            TeamList(TeamCount).SetTC_Pos_Reb(10, X)
                            TeamList(TeamCount).SetTC_Pos_Def(25, X)
                            TeamList(TeamCount).SetTC_Pos_Off(25, X)
                        ElseIf X = 2 Then
                            TeamList(TeamCount).SetTC_Pos_Hdl(15, X)
                            TeamList(TeamCount).SetTC_Pos_Pass(15, X)
                            TeamList(TeamCount).SetTC_Pos_Reb(10, X)
                            TeamList(TeamCount).SetTC_Pos_Def(25, X)
                            TeamList(TeamCount).SetTC_Pos_Off(35, X)
                        ElseIf X = 3 Then
                            TeamList(TeamCount).SetTC_Pos_Hdl(15, X)
                            TeamList(TeamCount).SetTC_Pos_Pass(15, X)
                            TeamList(TeamCount).SetTC_Pos_Reb(20, X)
                            TeamList(TeamCount).SetTC_Pos_Def(20, X)
                            TeamList(TeamCount).SetTC_Pos_Off(30, X)
                        ElseIf X = 4 Then
                            TeamList(TeamCount).SetTC_Pos_Hdl(10, X)
                            TeamList(TeamCount).SetTC_Pos_Pass(10, X)
                            TeamList(TeamCount).SetTC_Pos_Reb(25, X)
                            TeamList(TeamCount).SetTC_Pos_Def(25, X)
                            TeamList(TeamCount).SetTC_Pos_Off(30, X)
                        Else
                            TeamList(TeamCount).SetTC_Pos_Hdl(10, X)
                            TeamList(TeamCount).SetTC_Pos_Pass(10, X)
                            TeamList(TeamCount).SetTC_Pos_Reb(30, X)
                            TeamList(TeamCount).SetTC_Pos_Def(25, X)
                            TeamList(TeamCount).SetTC_Pos_Off(25, X)
                        End If
                    Else
                        If X = 1 Then
                            TeamList(TeamCount).SetTC_Pos_Hdl(20, X)
                            TeamList(TeamCount).SetTC_Pos_Pass(20, X)
                            TeamList(TeamCount).SetTC_Pos_Reb(10, X)
                            TeamList(TeamCount).SetTC_Pos_Def(20, X)
                            TeamList(TeamCount).SetTC_Pos_Off(30, X)
                        ElseIf X = 2 Then
                            TeamList(TeamCount).SetTC_Pos_Hdl(20, X)
                            TeamList(TeamCount).SetTC_Pos_Pass(15, X)
                            TeamList(TeamCount).SetTC_Pos_Reb(10, X)
                            TeamList(TeamCount).SetTC_Pos_Def(20, X)
                            TeamList(TeamCount).SetTC_Pos_Off(35, X)
                        ElseIf X = 3 Then
                            TeamList(TeamCount).SetTC_Pos_Hdl(15, X)
                            TeamList(TeamCount).SetTC_Pos_Pass(15, X)
                            TeamList(TeamCount).SetTC_Pos_Reb(25, X)
                            TeamList(TeamCount).SetTC_Pos_Def(15, X)
                            TeamList(TeamCount).SetTC_Pos_Off(30, X)
                        ElseIf X = 4 Then
                            TeamList(TeamCount).SetTC_Pos_Hdl(10, X)
                            TeamList(TeamCount).SetTC_Pos_Pass(10, X)
                            TeamList(TeamCount).SetTC_Pos_Reb(25, X)
                            TeamList(TeamCount).SetTC_Pos_Def(20, X)
                            TeamList(TeamCount).SetTC_Pos_Off(35, X)
                        Else
                            TeamList(TeamCount).SetTC_Pos_Hdl(10, X)
                            TeamList(TeamCount).SetTC_Pos_Pass(10, X)
                            TeamList(TeamCount).SetTC_Pos_Reb(25, X)
                            TeamList(TeamCount).SetTC_Pos_Def(20, X)
                            TeamList(TeamCount).SetTC_Pos_Off(35, X)
                        End If
                    End If
                Next X

                For PlayerCount = 1 To TeamList(TeamCount).NumPlayers
                    ' y refers to the PlayerList entry for this roster position, just as CurPlayer
                    ' does in the main loop, and the fields and rules match it one for one.
                    Dim y As clsPlayer = PlayerList(TeamList(TeamCount).GetCurrentPlayers(PlayerCount))

                    CampAvgPT = 0

                    If y.Age >= 32 Or y.WorkEthic <= 40 Then
                        y.TC_FreeTime = 15
                        CampAvgPT = CampAvgPT + 15
                    ElseIf PlayerList(TeamList(TeamCount).GetCurrentPlayers(PlayerCount)).Age >= 27 And y.Age < 32 Or y.Credits >= 2750 Then
                        y.TC_FreeTime = 10
                        CampAvgPT = CampAvgPT + 10
                    Else
                        y.TC_FreeTime = 5
                        CampAvgPT = CampAvgPT + 5
                    End If

                    If y.WorkEthic <= 40 Then
                        y.TC_WeightTrain = 10
                        CampAvgPT = CampAvgPT + 10
                    Else
                        y.TC_WeightTrain = 5
                        CampAvgPT = CampAvgPT + 5
                    End If

                    If NonPlayerList(TeamList(TeamCount).GetCoachID(1)).DefIntesity >= 7 Then
                        y.TC_Agility = 25
                        CampAvgPT = CampAvgPT + 25
                    Else
                        y.TC_Agility = 20
                        CampAvgPT = CampAvgPT + 20
                    End If

                    ' Corner 3 plus ATB 2 gives 5, which stays in the lowest band and yields 5; a
                    ' sum of 6 moves up to 10.
                    If y.GetLocCorner(1) + y.GetLocATB(1) <= 5 Then
                        y.TC_3PT = 5
                        CampAvgPT = CampAvgPT + 5
                    ElseIf y.GetLocCorner(1) + y.GetLocATB(1) > 5 And y.GetLocCorner(1) + y.GetLocATB(1) <= 15 Then
                        y.TC_3PT = 10
                        CampAvgPT = CampAvgPT + 10
                    ElseIf y.GetLocCorner(1) + y.GetLocATB(1) > 15 And y.GetLocCorner(1) + y.GetLocATB(1) <= 25 Then
                        y.TC_3PT = 15
                        CampAvgPT = CampAvgPT + 15
                    Else
                        y.TC_3PT = 20
                        CampAvgPT = CampAvgPT + 20
                    End If

                    If y.GetLocMidrange(1) <= 5 Then
                        y.TC_FGJ = 5
                        CampAvgPT = CampAvgPT + 5
                    ElseIf y.GetLocMidrange(1) > 5 And y.GetLocMidrange(1) <= 20 Then
                        y.TC_FGJ = 10
                        CampAvgPT = CampAvgPT + 10
                    ElseIf y.GetLocMidrange(1) > 20 And y.GetLocMidrange(1) <= 35 Then
                        y.TC_FGJ = 15
                        CampAvgPT = CampAvgPT + 15
                    ElseIf y.GetLocMidrange(1) > 35 And y.GetLocMidrange(1) <= 50 Then
                        y.TC_FGJ = 20
                        CampAvgPT = CampAvgPT + 20
                    Else
                        y.TC_FGJ = 25
                        CampAvgPT = CampAvgPT + 25
                    End If

                    ' Boundary values belong to the higher band: exactly 90 gives 10, exactly 80
                    ' gives 15 and exactly 70 gives 20.
                    If y.GetFT(1) >= 90 Then
                        y.TC_FT = 10
                        CampAvgPT = CampAvgPT + 10
                    ElseIf y.GetFT(1) < 90 And y.GetFT(1) >= 80 Then
                        y.TC_FT = 15
                        CampAvgPT = CampAvgPT + 15
                    ElseIf y.GetFT(1) < 80 And y.GetFT(1) >= 70 Then
                        y.TC_FT = 20
                        CampAvgPT = CampAvgPT + 20
                    Else
                        y.TC_FT = 25
                        CampAvgPT = CampAvgPT + 25
                    End If

                    If CampAvgPT <= 40 Then
                        y.TC_Agility = y.TC_Agility + 10
                        CampAvgPT = CampAvgPT + 10
                    End If

                    If CampAvgPT <= 95 Then
                        y.TC_FGI = 100 - CampAvgPT
                    Else
                        ' At the largest total, 120 with agility 25, this gives 120 + 5 - 25 =
                        ' 100, so agility ends at 0 and TC_FGI at 5.
                        CampAvgPT = CampAvgPT + 5 - y.TC_Agility
                        y.TC_FGI = 5
                        y.TC_Agility = 100 - CampAvgPT
                    End If

                    ' As in the main loop, this clears only the local variable y; the shares stay
                    ' on the player.
                    y = Nothing

                Next PlayerCount
            Next TeamCount
        End If

    End Sub

#End Region

End Module
