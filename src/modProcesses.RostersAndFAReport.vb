' Runs three roster and staff steps over the global TeamList, PlayerList, NonPlayerList and League
' data. FixRosters releases every rostered player whose first contract year is zero or less, then
' trims any roster above 15 by releasing the lowest-Credits player, one at a time. Each release
' moves the player's remaining salary into the team's cut-salary totals and clears him from the
' depth chart, roster and trade matrix, and RosterFix.Initialize runs after a team's roster
' changes. ExamineStaffBudget sets each team's TrainingStaff tier from the budget left after coach
' salaries, and CheckCoach decides whether a coach is eligible for a position on a team.
' MakeFAReport ranks unsigned players by Credits and writes an HTML scouting note for the top 15
' from the point of view of one team.
Partial Module modProcesses
    ''' <summary>
    ''' Works in two passes per team: first zero-cost contracts, then overflow beyond 15 players;
    ''' both passes release a player through the same sequence of steps.
    ''' </summary>
    Public Sub FixRosters()
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim iTemp As Integer
        Dim iTemp2 As Integer
        Dim iPos As Integer
        Dim pCount As Integer
        Dim p As Integer
        Dim iPW As Integer

        ' One setup object is reused for every team; Initialize is called with the team index
        ' after that team's roster has changed.
        Dim RosterFix As New CRosterSetup
        For i = 1 To League.NumTeams
            With TeamList.Item(i)
                pCount = 0

                ' Scans all 20 roster slots; when a player is released the slots shift left, so k
                ' is stepped back to re-read the same slot.
                For k = 1 To 20
                    p = .GetCurrentPlayers(k)
                    If p > 0 Then
                        ' A first-year contract value of zero or less marks the player for
                        ' release, even if later contract years still hold money.
                        If PlayerList.Item(p).GetContractYear(1) <= 0 Then
                            'Found a guy that has no cost...Jettison him
                            pCount = pCount + 1
                            iTemp = PlayerList.Item(p).PlayerID
                            'First scrub the depth chart
                            'Does the depth chart need updated to move everyone up?
                            For j = 1 To 15
                                ' Depth chart entries are blanked in place, not shifted, so the
                                ' chart can have gaps after a release.
                                If TeamList.Item(i).GetDepthChart(j) = iTemp Then
                                    TeamList.Item(i).SetDepthChart(0, j)
                                End If
                            Next j
                            'Now update the main roster
                            'Does the roster list need updated to move everyone up?
                            For j = 1 To 20
                                If .GetCurrentPlayers(j) = iTemp Then
                                    ' Shifting slots iPos+1..20 down by one keeps the roster
                                    ' packed from slot 1. For example, releasing slot 3 moves
                                    ' 4..20 into 3..19 and zeroes slot 20.
                                    iPos = j
                                    For iTemp2 = iPos To 19
                                        .SetCurrentPlayers(.GetCurrentPlayers(iTemp2 + 1), iTemp2)
                                    Next iTemp2
                                    .SetCurrentPlayers(0, 20)
                                    ' Forcing j to 20 ends the scan after the first match, because
                                    ' Next then takes j past the upper bound.
                                    j = 20
                                    ' With k lowered here, Next returns k to the same slot, which
                                    ' now holds the player that was shifted into it.
                                    k = k - 1
                                End If
                            Next j
                            .NumPlayers = .NumPlayers - 1
                            If PlayerList.Item(iTemp).Inactive Then
                                .NumInactive = .NumInactive - 1
                            End If

                            ' All seven contract years are added to TotalCutSalary and to the
                            ' matching per-year cut salary, then zeroed. For example, years of 0
                            ' and 2000000 add 2000000 to the total and to year 2.
                            For j = 1 To 7
                                .TotalCutSalary = .TotalCutSalary + PlayerList.Item(iTemp).GetContractYear(j)
                                .SetCutSalary(.GetCutSalary(j) + PlayerList.Item(iTemp).GetContractYear(j), j)
                                PlayerList.Item(iTemp).SetContractYear(0, j)
                            Next j
                            'cycle through the trade matrix
                            For j = 1 To 5
                                For iTemp2 = 1 To 26
                                    If .GetSubMatrix(j, iTemp2) = iTemp Then
                                        .SetSubMatrix(0, j, iTemp2)
                                    End If
                                Next iTemp2
                            Next j
                            ' PlayerList is indexed here by PlayerID, while the roster slots were
                            ' indexed by list position, so the two must match for the right player
                            ' to be updated.
                            With PlayerList.Item(iTemp)
                                .TeamID = 0
                                .ContractValue = 0
                                .ContractYears = 0
                                .ContractYearsLeft = 0
                                ' Only the affiliate's first 15 slots are checked; when the player
                                ' is found there, he is re-signed to the affiliate on a one-year,
                                ' 35000 contract instead of staying unsigned.
                                If TeamList.Item(i).TeamID <= 32 Then
                                    'Its a collegiate...We don't care what rosterspot you are in, we just want to get you out of here because it a housing problem.
                                    For j = 1 To 15
                                        If TeamList.Item(TeamList.Item(i).AffilID).GetCurrentPlayers(j) = iTemp Then
                                            .TeamID = TeamList.Item(i).AffilID
                                            .ContractValue = 35000
                                            .ContractYears = 1
                                            .ContractYearsLeft = 1
                                            .SetContractYear(35000, 1)
                                        End If
                                    Next j
                                End If
                                .Inactive = False
                                .Exception = False
                                .BirdYears = 0
                                ' LastTeamID stores the team's list index i, not its TeamID.
                                .LastTeamID = i
                            End With
                        End If
                    Else
                        'Found crap...move on
                    End If
                    ' This test is inside the slot loop, so once one player has been released,
                    ' Initialize runs again after each later slot of the same team.
                    If pCount > 0 Then
                        RosterFix.Initialize(i, False)
                    End If
                Next k
            End With


            ' Second pass: only teams still above 15 players after the first pass are trimmed.
            If TeamList.Item(i).NumPlayers > 15 Then
                ' Number of releases needed. For example, 18 players gives 3 passes of the p loop,
                ' each removing the current lowest-Credits player.
                Dim iCount As Integer = TeamList.Item(i).NumPlayers - 15
                For p = 1 To iCount
                    ' 10000 is the starting bar for the lowest Credits; only strictly lower values
                    ' replace it, so ties keep the earliest slot, and if no player is below 10000,
                    ' jp stays 0 and nothing is released this pass.
                    Dim pInt As Integer = 10000
                    Dim jp As Integer = 0
                    For k = 1 To 20
                        If TeamList.Item(i).GetCurrentPlayers(k) > 0 Then
                            If PlayerList.Item(TeamList.Item(i).GetCurrentPlayers(k)).Credits < pInt Then
                                pInt = PlayerList.Item(TeamList.Item(i).GetCurrentPlayers(k)).Credits
                                jp = PlayerList.Item(TeamList.Item(i).GetCurrentPlayers(k)).PlayerID
                            End If
                        End If
                    Next
                    ' Release steps below mirror the first pass, but without stepping back a slot
                    ' counter, because the search loop above already finished.
                    If jp > 0 Then
                        iTemp = PlayerList.Item(jp).PlayerID


                        'First scrub the depth chart
                        'Does the depth chart need updated to move everyone up?
                        For j = 1 To 15
                            If TeamList.Item(i).GetDepthChart(j) = iTemp Then
                                TeamList.Item(i).SetDepthChart(0, j)
                            End If
                        Next j

                        'Now update the main roster
                        'Does the roster list need updated to move everyone up?
                        For j = 1 To 20
                            If TeamList.Item(i).GetCurrentPlayers(j) = iTemp Then
                                iPos = j
                                For iPW = iPos To 19
                                    TeamList.Item(i).SetCurrentPlayers(TeamList.Item(i).GetCurrentPlayers(iPW + 1), iPW)
                                Next iPW
                                TeamList.Item(i).SetCurrentPlayers(0, 20)
                                j = 20
                            End If
                        Next j
                        TeamList.Item(i).NumPlayers = TeamList.Item(i).NumPlayers - 1
                        'Now update the cap matrix...YIKES
                        If PlayerList.Item(iTemp).Inactive Then
                            TeamList.Item(i).NumInactive = TeamList.Item(i).NumInactive - 1
                        End If

                        For j = 1 To 7
                            TeamList.Item(i).TotalCutSalary = TeamList.Item(i).TotalCutSalary + PlayerList.Item(iTemp).GetContractYear(j)
                            TeamList.Item(i).SetCutSalary(TeamList.Item(i).GetCutSalary(j) + PlayerList.Item(iTemp).GetContractYear(j), j)
                            PlayerList.Item(iTemp).SetContractYear(0, j)
                        Next j
                        'cycle through the trade matrix
                        For j = 1 To 5
                            ' Reusing k here is harmless because the k search loop restarts on the
                            ' next p.
                            For k = 1 To 26
                                If TeamList.Item(i).GetSubMatrix(j, k) = iTemp Then
                                    TeamList.Item(i).SetSubMatrix(0, j, k)
                                End If
                            Next k
                        Next j
                        With PlayerList.Item(iTemp)
                            .TeamID = 0
                            .ContractValue = 0
                            .ContractYears = 0
                            .ContractYearsLeft = 0
                            If TeamList.Item(i).TeamID <= 32 Then
                                'Its a collegiate...We don't care what rosterspot you are in, we just want to get you out of here because it a housing problem.
                                For j = 1 To 15
                                    If TeamList.Item(TeamList.Item(i).AffilID).GetCurrentPlayers(j) = iTemp Then
                                        .TeamID = TeamList.Item(i).AffilID
                                        .ContractValue = 35000
                                        .ContractYears = 1
                                        .ContractYearsLeft = 1
                                        .SetContractYear(35000, 1)
                                    End If
                                Next j
                            End If

                            .Inactive = False
                            .Exception = False
                            .BirdYears = 0
                            .LastTeamID = i
                        End With
                    End If
                Next p
                ' Called once per trimmed team, after all iCount releases.
                If iCount > 0 Then
                    RosterFix.Initialize(i, False)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Tier depends on how far the minimum staff bill from CalculateStaffBudget exceeds what the
    ''' team already spends on its four coaches.
    ''' </summary>
    Public Sub ExamineStaffBudget()
        Dim iRetCount As Long
        Dim MinimumStaffBill As Long
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        For i = 1 To League.NumTeams
            iRetCount = 0
            ' Vacant coach slots are still charged: 5% of the cap for slot 1 and 0.5% for each of
            ' slots 2 to 4. With a 100000000 cap and all slots empty, iRetCount is 5000000 +
            ' 3×500000 = 6500000.
            For j = 1 To 4
                If TeamList.Item(i).GetCoachID(j) > 0 Then
                    iRetCount = iRetCount + NonPlayerList.Item(TeamList.Item(i).GetCoachID(j)).GetContractYear(1)
                Else
                    If j = 1 Then
                        iRetCount = iRetCount + Int(League.SalaryCap * 0.05)
                    Else
                        iRetCount = iRetCount + Int(League.SalaryCap * 0.005)
                    End If
                End If
            Next j
            MinimumStaffBill = CalculateStaffBudget(TeamList.Item(i).TeamID)

            ' Tiers step down by half a percent of the cap. With a 100000000 cap, a bill of
            ' 9000000 and 6500000 already spent, the 2500000 gap meets 2.5% and gives tier 5; a
            ' gap under 1% gives tier 1.
            If MinimumStaffBill - iRetCount >= League.SalaryCap * 0.025 Then
                TeamList.Item(i).TrainingStaff = 5
            ElseIf MinimumStaffBill - iRetCount >= League.SalaryCap * 0.02 Then
                TeamList.Item(i).TrainingStaff = 4
            ElseIf MinimumStaffBill - iRetCount >= League.SalaryCap * 0.015 Then
                TeamList.Item(i).TrainingStaff = 3
            ElseIf MinimumStaffBill - iRetCount >= League.SalaryCap * 0.01 Then
                TeamList.Item(i).TrainingStaff = 2
            Else
                TeamList.Item(i).TrainingStaff = 1
            End If
        Next

        ' These fixed assignments run after the loop above and so overwrite its result for teams
        ' 33 to 64, and for 65 to 136 unless foreign leagues are ignored.
        For i = 33 To 64
            TeamList.Item(i).TrainingStaff = 3
        Next i

        If League.IgnoreForeign = False Then
            For i = 65 To 136
                TeamList.Item(i).TrainingStaff = 3
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Checks run in order and later rules can only set TF to False, so the only path back to True
    ''' is the level 1, position 2 case.
    ''' </summary>
    Private Function CheckCoach(iCoach As Integer, iPos As Integer, iTeam As Integer) As Boolean
        Dim TF As Boolean = True
        Dim pct As Double
        With NonPlayerList.Item(iCoach)
            ' A coach below the requested level is rejected unless the next rule re-allows him.
            If (.CoachLevel < iPos) Then TF = False
            If (.CoachLevel = 1) And (iPos = 2) Then
                If (.GetWins(1) > 0) Then
                    ' Losses are added only when there is at least one win, so the division never
                    ' has a zero denominator; with no wins the percentage is 0.
                    pct = .GetWins(1) / (.GetWins(1) + .GetLosses(1))
                Else
                    pct = 0
                End If
                ' For example, a 150-120 record gives a win percentage of about 0.556; with fewer
                ' than 400 wins this re-allows the level 1 coach for position 2.
                If (.GetWins(1) < 400) And (pct < 0.6) Then
                    TF = True
                End If
            End If
            ' Employed, non-coach and human-controlled staff are always rejected, whatever the
            ' level rule decided.
            If .TeamID > 0 Then TF = False
            If (.IsCoach = False) Then TF = False
            ' Teams 33 to 64 require a coach level above 2.
            If (iTeam > 32) And (iTeam <= 64) Then
                If (.CoachLevel <= 2) Then TF = False
            End If
            If (.IsHuman) Then TF = False
            ' Country 1 and countries above 1 form two groups; a coach may only go to a team in
            ' the same group.
            If (.Country = 1) And (TeamList.Item(iTeam).Country > 1) Then TF = False
            If (.Country > 1) And (TeamList.Item(iTeam).Country = 1) Then TF = False
        End With
        CheckCoach = TF
    End Function
    ''' <summary>
    ''' Returns concatenated HTML: for each of the top 15 free agents, a player link followed by
    ''' Money, Role, Talent and Misc lines judged against team iTeam.
    ''' </summary>
    Public Function MakeFAReport(iTeam As Integer) As String
        Dim msg As String = ""
        ' Slots are used from index 1, so the arrays hold up to 3000 free agents.
        Dim FA(3000) As Integer
        Dim FACred(3000) As Integer
        Dim FACount As Integer
        Dim i As Integer
        Dim k As Integer
        Dim iTemp As Integer
        Dim iTemp2 As Integer

        Dim iTCred As Integer
        Dim iPos As Integer
        Dim iCred As Integer
        Dim iPOTCred As Integer
        Dim iDemand As Long
        Dim iGreed As Integer
        Dim sMoney As String
        Dim iRole As Integer
        Dim sRole As String
        Dim iWW As Integer
        Dim sWin As String
        Dim Friends As String

        FACount = 0

        ' Team talent score: each current player adds points by the first threshold he meets. For
        ' example, 2200 Credits adds 15, and 1700 Credits with 2000 potential adds 5.
        Dim iWinScale As Integer = 0
        With TeamList.Item(iTeam)
            ' Only the first NumPlayers slots are read, which relies on the roster being packed
            ' from slot 1.
            For i = 1 To .NumPlayers
                If .GetCurrentPlayers(i) > 0 Then
                    iCred = CalcCredits(.GetCurrentPlayers(i))
                    iPOTCred = CalcPOTCredits(.GetCurrentPlayers(i))
                    If (iCred >= 2340) Then
                        iWinScale = iWinScale + 20
                    ElseIf (iCred >= 2140) Then
                        iWinScale = iWinScale + 15
                    ElseIf (iCred >= 1950) Or (iPOTCred >= 2340) Then
                        iWinScale = iWinScale + 10
                    ElseIf (iCred >= 1600) Or (iPOTCred >= 2140) Then
                        iWinScale = iWinScale + 5
                    ElseIf (iCred >= 1250) Or (iPOTCred >= 1950) Then
                        iWinScale = iWinScale + 3
                    End If
                End If
            Next i

        End With

        k = 0
        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                ' Free agents are players with no team whose first name is not the literal
                ' "rookie"; their stored Credits value is used as the ranking key.
                If (.TeamID = 0) And (.GetFirstName <> "rookie") Then
                    k = k + 1
                    FA(k) = .PlayerID
                    FACred(k) = .Credits
                End If
            End With
        Next i
        FACount = k

        ' Exchange pass that swaps whenever position i holds more Credits than position k, which
        ' leaves the list in descending order. For example, Credits 1, 2, 3 end as 3, 2, 1.
        For i = 1 To FACount
            For k = 1 To FACount - 1
                If FACred(i) > FACred(k) Then
                    iTemp = FA(i)
                    iTemp2 = FACred(i)
                    FA(i) = FA(k)
                    FACred(i) = FACred(k)
                    FA(k) = iTemp
                    FACred(k) = iTemp2
                End If
            Next k
        Next i
        Dim sTemp As String = ""
        ' Always reads 15 entries; if fewer than 15 free agents were found, the later FA entries
        ' are still 0.
        For i = 1 To 15
            With PlayerList.Item(FA(i))
                iDemand = .CurrentDemand
                ' Greed is scaled from 0 to 100 onto 0 to 50 and truncated. For example, Greed 85
                ' gives 42, the highest money tier (40 or more).
                iGreed = Int(50 * (.Greed / 100))

                ' Bird rights apply only when this team was his last team and he has at least
                ' three bird years, and then cap space is not considered.
                If (.LastTeamID = iTeam) And (.BirdYears >= 3) Then
                    If iGreed >= 40 Then
                        sMoney = "Money is going to be key For him and we've got his bird rights so we're in a good spot."
                    ElseIf iGreed >= 30 Then
                        sMoney = "Money isn't probably his top concern but we've got his bird rights so we have it covered."
                    Else
                        sMoney = "We have his bird rights so we can take care of whatever he wants financially."
                    End If
                Else
                    If (TeamList.Item(iTeam).CapStatus > 0) Then
                        ' Cap space must exceed his current demand strictly; equal space falls
                        ' into the not-enough branch.
                        If (TeamList.Item(iTeam).CapStatus > iDemand) Then
                            If iGreed >= 40 Then
                                sMoney = "Money is huge for him and we've got the cap space to meet his demands."
                            ElseIf iGreed >= 30 Then
                                sMoney = "He probably won't take a big discount on his demands but we've got it covered regardless."
                            Else
                                sMoney = "We've got plenty of cap space to sign him and word is he might take less than his demands."
                            End If
                        Else
                            If iGreed >= 40 Then
                                sMoney = "Money is a top priority to him and while we have cap space it's not enough for his demands."
                            ElseIf iGreed >= 30 Then
                                sMoney = "Money is pretty important to him and I think we're going to have to clear more cap space to get him."
                            Else
                                sMoney = "We don't have enough space to meet his demands but there's at least a chance he might take less."
                            End If
                        End If
                    Else
                        If iGreed >= 40 Then
                            sMoney = "He's not likely to budge on money so we better clear space if we want a shot at him."
                        ElseIf iGreed >= 30 Then
                            sMoney = "Money isn't a top priority but he's still going to want to get paid so we better try and clear cap space if we want him."
                        Else
                            sMoney = "We could take a shot with an exception if it's fairly close to his salary demand."
                        End If
                    End If
                End If

                ' PlayingTime is scaled onto 0 to 15 and truncated. For example, 70 gives 10, the
                ' middle tier.
                iRole = Int(15 * (.PlayingTime / 100))
                ' An empty starting slot at his position means a starting job can be offered
                ' outright.
                If (TeamList.Item(iTeam).GetDepthChart(.Position) = 0) Then
                    If iRole >= 13 Then
                        sRole = "Playing time is very important to him and we can offer him a starting job."
                    ElseIf iRole >= 10 Then
                        sRole = "He definitely is going to be looking for PT and we can offer him a starting gig."
                    Else
                        sRole = "Even though he doesn't have to be a starter we can offer him the chance to start."
                    End If
                Else
                    ' Compares his stored Credits with CalcCredits of the current starter; he is
                    ' offered a start only if strictly higher.
                    iTCred = CalcCredits(TeamList.Item(iTeam).GetDepthChart(.Position))
                    If FACred(i) > iTCred Then
                        If iRole >= 13 Then
                            sRole = "Playing time is very important to him and we can offer him a starting job."
                        ElseIf iRole >= 10 Then
                            sRole = "He definitely is going to be looking for PT and we can offer him a starting gig."
                        Else
                            sRole = "Even though he doesn't have to be a starter we can offer him the chance to start."
                        End If
                    Else
                        ' Depth slot 6 is used as the next benchmark. The messages change only
                        ' when he does not beat the slot 6 player, and only for role values below
                        ' 13.
                        If (TeamList.Item(iTeam).GetDepthChart(6) = 0) Then
                            If iRole >= 13 Then
                                sRole = "We know he wants to start but we've already got his position covered."
                            ElseIf iRole >= 10 Then
                                sRole = "We think he might be looking for a starting job but he would be more like 6th man here."
                            Else
                                sRole = "From what we've heard he doesn't have to start and that's good because we've got his spot covered."
                            End If
                        Else
                            iTCred = CalcCredits(TeamList.Item(iTeam).GetDepthChart(6))
                            If FACred(i) > iTCred Then
                                If iRole >= 13 Then
                                    sRole = "We know he wants to start but we've already got his position covered."
                                ElseIf iRole >= 10 Then
                                    sRole = "We think he might be looking for a starting job but he would be more like 6th man here."
                                Else
                                    sRole = "From what we've heard he doesn't have to start and that's good because we've got his spot covered."
                                End If
                            Else
                                If iRole >= 13 Then
                                    sRole = "We know he wants to start but we've already got his position covered."
                                ElseIf iRole >= 10 Then
                                    sRole = "We think he might be looking for a starting job and he's not going to like the PT we can offer."
                                Else
                                    sRole = "He would be a bench guy for us but that might actually be ok with him."
                                End If
                            End If
                        End If
                    End If
                End If
                iWW = .PlayForWinner

                ' Using / on two Integers gives a Double, so a zero PlayForWinner gives Infinity
                ' (first message), or NaN when iWinScale is also 0 (last message), instead of an
                ' error. For example, a score of 40 against 60 gives about 0.67, the first
                ' message, and against 100 gives 0.4, the second.
                If (iWinScale / iWW) > 0.5 Then
                    sWin = "We've defintely got the type of players he is looking to surround himself with."
                ElseIf (iWinScale / iWW) > 0.3 Then
                    sWin = "Our roster probably needs a little bit of a talent upgrade if we want to get him here"
                Else
                    sWin = "From what we've heard he's looking to play with better talent than what we have."
                End If
                Friends = ""
                ' Each teammate whose Destiny pairs with his through CheckDestinyFriends adds its
                ' own line, so several friends produce several lines.
                For k = 1 To TeamList.Item(iTeam).NumPlayers
                    If TeamList.Item(iTeam).GetCurrentPlayers(k) > 0 Then
                        If CheckDestinyFriends(.Destiny, PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(k)).Destiny) Then
                            Friends = Friends & "We know he's close with " & PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(k)).GetFirstName & " " & PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(k)).GetLastName & " so that's in our favor.<br>"
                        End If
                    End If
                Next
                If Friends = "" Then Friends = "None"
            End With

            ' Link text and attribute come from the FA entry for this rank; the four message
            ' variables were all set in the branches above, so each entry carries exactly one of
            ' each.
            sTemp = sTemp & "<a playerID=" & PlayerList.Item(FA(i)).PlayerID & " class='player-link'>" & PlayerList.Item(FA(i)).GetFirstName & " " & PlayerList.Item(FA(i)).GetLastName & " (" & ConvertPosition(PlayerList.Item(FA(i)).Position) & ")</a><br>Money : " & sMoney & "<br>Role : " & sRole & "<br>Talent : " & sWin & "<br>Misc : " & Friends & "<br><br>"
        Next i

        MakeFAReport = sTemp
    End Function
End Module
