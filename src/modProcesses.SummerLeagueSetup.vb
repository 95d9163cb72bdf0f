' Fills summer-league rosters with young free agents and clears those players' summer statistics.
' SignSummerLeague scans each team below 12 summer players, finds its least-filled position and
' adds the best eligible free agent for it, marking that player as owned by the team so no other
' team can take him. Without bFinal, each call gives each qualifying team at most one player; with
' bFinal it repeats passes and can fill every team. SetupSummerStats then zeroes a
' DLeagueStatsList entry for each player on a summer roster at the time it is called, so it only
' covers players signed before it runs.
Partial Module modProcesses

    Public Sub SignSummerLeague(ByRef bAll As Boolean, ByRef bFinal As Boolean, ByRef bLoaded As Boolean)

        '** This Sub signs summer league players to nba teams
        '** It signs for the computer teams, or for all teams
        '*********************************************************

        Dim i As Integer
        Dim j As Integer
        Dim Pos(5) As Integer
        Dim MinPos As Integer
        Dim MinCount As Integer
        Dim BestID(3) As Integer
        Dim BestCredits(3) As Integer
        Dim DoneIt As Boolean
        Dim SigCount As Integer

        ' One pass of the loop below visits every team once. When bFinal is False the pass ends
        ' the loop, so each qualifying team gains at most one player per call.
        DoneIt = False
        Do Until DoneIt
            SigCount = 0
            For i = 1 To League.NumTeams
                If SummerTeamList(i).NumPlayers < 12 Then
                    DoneIt = False
                    ' Teams run by a human GM are filled here only when bAll or bFinal is set.
                    If NonPlayerList(TeamList(i).GMID).IsHuman = False Or bAll = True Or bFinal = True Then

                        MinPos = 0
                        For j = 1 To 5
                            Pos(j) = 0
                        Next j

                        '** Count Players
                        For j = 1 To SummerTeamList(i).NumPlayers
                            ' Pos is indexed by the player's Position value, so positions are
                            ' expected to run from 1 to 5.
                            Pos(PlayerList(SummerTeamList(i).GetCurrentPlayers(j)).Position) = Pos(PlayerList(SummerTeamList(i).GetCurrentPlayers(j)).Position) + 1
                        Next j

                        ' Pos(5) is the starting minimum, and later positions replace it only when
                        ' strictly smaller. For example, Pos = 2,1,1,3,1 keeps MinPos at 5, while
                        ' Pos = 0,2,1,1,1 gives MinPos 1.
                        MinCount = Pos(5)
                        MinPos = 5

                        For j = 1 To 4
                            If Pos(j) < MinCount Then
                                MinPos = j
                                MinCount = Pos(j)
                            End If
                        Next j

                        BestID(1) = 0
                        BestCredits(1) = 0
                        BestID(2) = 0
                        BestCredits(2) = 0
                        BestID(3) = 0
                        BestCredits(3) = 0

                        ' SigCount is reset for every team it serves, so after the pass it holds
                        ' the candidate count of the last team served, not a total for the pass.
                        SigCount = 0
                        '** Find available players
                        For j = 1 To PlayerList.Count
                            '** First prioritize by team need
                            If PlayerList(j).TeamID = 0 And PlayerList(j).Age <= 27 And PlayerList(j).GetExperience(1) <= 3 And (PlayerList(j).Credits < 1420 Or PlayerList(j).GetExperience(1) = 0) And PlayerList(j).OwnedBy = 0 And PlayerList(j).Country = 1 And PlayerList(j).IsRFA = False And PlayerList(j).RightsHeld = 0 Then
                                SigCount = SigCount + 1
                                '** First Priority
                                If PlayerList(j).Position = MinPos Then
                                    ' Because BestCredits starts at 0 and the test is strict, a
                                    ' candidate with 0 Credits is never picked.
                                    If PlayerList(j).Credits > BestCredits(1) Then
                                        BestID(1) = PlayerList(j).PlayerID
                                        BestCredits(1) = PlayerList(j).Credits
                                    End If
                                    '** Second Priority
                                Else
                                    If (PlayerList(j).DepthPG = True And MinPos = 1) Or (PlayerList(j).DepthSG = True And MinPos = 2) Or (PlayerList(j).DepthSF = True And MinPos = 3) Or (PlayerList(j).DepthPF = True And MinPos = 4) Or (PlayerList(j).DepthC = True And MinPos = 5) Then
                                        If PlayerList(j).Credits > BestCredits(2) Then
                                            BestID(2) = PlayerList(j).PlayerID
                                            BestCredits(2) = PlayerList(j).Credits
                                        End If
                                        '** Third Priority
                                    Else
                                        If PlayerList(j).Credits > BestCredits(3) Then
                                            BestID(3) = PlayerList(j).PlayerID
                                            BestCredits(3) = PlayerList(j).Credits
                                        End If
                                    End If
                                End If
                            End If
                        Next j

                        '** Sign to team that needs
                        If BestID(1) > 0 Then
                            ' The count is raised first, so the new player goes into the slot just
                            ' after the old roster. Setting OwnedBy to the team index hides him
                            ' from every later team's search.
                            SummerTeamList(i).NumPlayers = SummerTeamList(i).NumPlayers + 1
                            SummerTeamList(i).SetCurrentPlayers(BestID(1), SummerTeamList(i).NumPlayers)
                            PlayerList(BestID(1)).OwnedBy = i
                        ElseIf BestID(2) > 0 Then
                            SummerTeamList(i).NumPlayers = SummerTeamList(i).NumPlayers + 1
                            SummerTeamList(i).SetCurrentPlayers(BestID(2), SummerTeamList(i).NumPlayers)
                            PlayerList(BestID(2)).OwnedBy = i
                        ElseIf BestID(3) > 0 Then
                            SummerTeamList(i).NumPlayers = SummerTeamList(i).NumPlayers + 1
                            SummerTeamList(i).SetCurrentPlayers(BestID(3), SummerTeamList(i).NumPlayers)
                            PlayerList(BestID(3)).OwnedBy = i
                        Else
                            ' When no tier found anyone, SigCount is set to 0. If this was the
                            ' last team served, that ends the final-mode loop.
                            SigCount = 0
                        End If

                    End If
                End If
            Next i
            If bFinal = False Then
                DoneIt = True
            Else
                ' In the final pass, loop again while the last scan still signed a player.
                ' If no team is under 12, SigCount stays 0 and the loop ends.
                If SigCount > 0 Then
                    DoneIt = False
                Else
                    DoneIt = True
                End If
            End If
        Loop

        ' Page navigation happens only when both bLoaded and bAll are set. It goes to the
        ' dashboard if the loaded user has a team, the office page if not, and the commissioner
        ' office when no user is loaded.
        If bLoaded = True And bAll = True Then

            EmptyBackStack = True

            If UserLoaded > 0 Then
                If NonPlayerList(UserLoaded).TeamID > 0 Then
                    g_webUI.GoToPage("dashboard.html", True)
                Else
                    g_webUI.GoToPage("office.html", True)
                End If
            Else
                g_webUI.GoToPage("commishoffice.html", True)
            End If


        End If

    End Sub

    Public Sub SetupSummerStats()

        '** This sub sets up the player summer stuff
        '*********************************************************

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        For i = 1 To League.NumTeams
            For j = 1 To SummerTeamList(i).NumPlayers
                ' Each stats entry is found by the same player index the roster stores, so it
                ' matches PlayerList.
                With DLeagueStatsList(SummerTeamList(i).GetCurrentPlayers(j))
                    .APG = 0
                    .Assists = 0
                    .Blocks = 0
                    .BPG = 0
                    .DoubleDoubles = 0
                    .DQ = 0
                    .DRebs = 0
                    .DrivesFaced = 0
                    .DrivesStopped = 0
                    .dRPG = 0
                    .Ejections = 0
                    .FG3PA = 0
                    .FG3PM = 0
                    .FG3PPct = 0
                    .FGA = 0
                    .FGM = 0
                    .FGPct = 0
                    .Fouls = 0
                    .FTA = 0
                    .FTM = 0
                    .FTPct = 0
                    .G = 0
                    .GS = 0
                    .Minutes = 0
                    .MPG = 0
                    .OffFloor = 0
                    .OnFloor = 0
                    .ORebs = 0
                    .ORPG = 0
                    .Points = 0
                    .PointsAllowed = 0
                    .PPG = 0
                    .RPG = 0
                    .SeasonID = 0
                    .ShotsFaced = 0
                    .SPG = 0
                    .Steals = 0
                    ' The stats entry's team is also reset to 0 along with its counters.
                    .SetTeam(0)
                    .Techs = 0
                    .TOForced = 0
                    .TOPG = 0
                    .Touches = 0
                    .TripleDoubles = 0
                    .Turnovers = 0
                    ' The 16 shot-location buckets hold separate attempt and made counts, and both
                    ' are cleared.
                    For k = 1 To 16
                        .SetFGLocA(0, k)
                        .SetFGLocM(0, k)
                    Next k
                End With
            Next j
        Next i

    End Sub

End Module
