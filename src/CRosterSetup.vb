' Applies a prepared 15-slot depth chart to a team, then adjusts player settings based on it.
' UpdateTeam copies the intDepthChart array into the team's depth chart and sets each listed
' player's SubOut from their Credits, measured against a threshold that depends on the team
' number. For teams with at least ten players, it then checks slots 6 to 12 for cover at each of
' five positions. Where a position has no cover, players in those slots are flagged for it, and
' for the first position a covering player in slots 13 to 15 may be swapped into slots 6 to 12.
' Depth chart values are indices into the shared PlayerList.
Partial Public Class CRosterSetup

    ''' <summary>
    ''' Read at indices 1 to 15, each holding a PlayerList index for that slot; UpdateTeam treats a
    ''' value of 0 or less as an empty slot.
    ''' </summary>
    Private intDepthChart() As Integer

    ''' <summary>
    ''' The caller must fill intDepthChart first, because all 15 slots are written to the team
    ''' before the coverage checks read them back through GetDepthChart.
    ''' </summary>
    Private Sub UpdateTeam(ByRef intTeam As Integer)
        Dim intMinCredits As Integer
        Dim i As Integer
        Dim j As Integer
        Dim t As Integer
        Dim intCount As Integer
        Dim intBestPlayer As Integer
        Dim intBestRating As Integer

        ' Teams 1 to 32 get a threshold of 3000, teams 33 to 64 get 1500, and every higher team
        ' number gets 2000.
        If intTeam <= 32 Then
            intMinCredits = 3000
        ElseIf intTeam <= 64 Then
            intMinCredits = 1500
        Else
            intMinCredits = 2000
        End If

        For i = 1 To 15
            TeamList(intTeam).SetDepthChart(intDepthChart(i), i)

            ' Empty slots are skipped, so SubOut changes only for players actually on the chart.
            If intDepthChart(i) > 0 Then
                If PlayerList(intDepthChart(i)).Credits >= intMinCredits Then
                    PlayerList(intDepthChart(i)).SubOut = 55
                ElseIf PlayerList(intDepthChart(i)).Credits >= (intMinCredits * 0.85) Then
                    PlayerList(intDepthChart(i)).SubOut = 60
                ElseIf PlayerList(intDepthChart(i)).Credits >= (intMinCredits * 0.67) Then
                    PlayerList(intDepthChart(i)).SubOut = 65
                ElseIf PlayerList(intDepthChart(i)).Credits >= (intMinCredits * 0.5) Then
                    PlayerList(intDepthChart(i)).SubOut = 70
                ElseIf PlayerList(intDepthChart(i)).Credits >= (intMinCredits * 0.33) Then
                    PlayerList(intDepthChart(i)).SubOut = 75
                Else
                    PlayerList(intDepthChart(i)).SubOut = 85
                End If
            End If

        Next i

        ' Teams with fewer than ten players skip all the coverage work below.
        If TeamList(intTeam).NumPlayers >= 10 Then
            intCount = 0
            For i = 6 To 12
                ' A slot counts as covering this position when its player has Position 1 or is
                ' already flagged DepthPG; each later position repeats this count with its own
                ' Position value and flag.
                If TeamList(intTeam).GetDepthChart(i) > 0 AndAlso (PlayerList(TeamList(intTeam).GetDepthChart(i)).Position = 1 Or PlayerList(TeamList(intTeam).GetDepthChart(i)).DepthPG) Then
                    intCount = intCount + 1
                End If
            Next i

            If intCount < 1 Then
                ' This runs only when intCount is 0, so there are two passes. Each pass excludes
                ' players already flagged, so the second pass flags the next best. Ratings start
                ' at 0 and must be strictly exceeded, so when no candidate qualifies,
                ' intBestPlayer stays 0 and nothing is flagged.
                For i = 1 To (2 - intCount)
                    intBestRating = 0
                    intBestPlayer = 0
                    For j = 6 To 12

                        If TeamList(intTeam).GetDepthChart(j) > 0 AndAlso (Not (PlayerList(TeamList(intTeam).GetDepthChart(j)).Position = 1) And Not PlayerList(TeamList(intTeam).GetDepthChart(j)).DepthPG) Then
                            ' Only players with Position 3 or less, other than 1, qualify here,
                            ' ranked by GetHandling(1); on a tie, the earlier slot is kept.
                            If PlayerList(TeamList(intTeam).GetDepthChart(j)).GetHandling(1) > intBestRating And PlayerList(TeamList(intTeam).GetDepthChart(j)).Position <= 3 Then
                                intBestRating = PlayerList(TeamList(intTeam).GetDepthChart(j)).GetHandling(1)
                                ' PlayerID is then used directly as the PlayerList index when
                                ' setting the flag.
                                intBestPlayer = PlayerList(TeamList(intTeam).GetDepthChart(j)).PlayerID
                            End If
                        End If

                    Next j
                    If intBestPlayer > 0 Then PlayerList(intBestPlayer).DepthPG = True
                Next i

                If intCount < 1 Then
                    ' This looks for the first slot in 13 to 15 whose player covers the position
                    ' and is not Inactive; it only applies to team numbers up to 32.
                    For j = 13 To 15
                        If TeamList(intTeam).GetDepthChart(j) > 0 AndAlso ((PlayerList(TeamList(intTeam).GetDepthChart(j)).Position = 1 Or PlayerList(TeamList(intTeam).GetDepthChart(j)).DepthPG) And (PlayerList(TeamList(intTeam).GetDepthChart(j)).Inactive = False And intTeam <= 32)) Then
                            intBestPlayer = TeamList(intTeam).GetDepthChart(j)
                            ' intBestRating is reused here to hold the reserve's slot number for
                            ' the swap.
                            intBestRating = j

                            ' Scanning down from slot 12, the first slot whose player neither has
                            ' Position 1 nor is flagged DepthPG trades places with the reserve.
                            ' Players flagged in the passes above are therefore never moved out.
                            For t = 12 To 6 Step -1
                                If TeamList(intTeam).GetDepthChart(t) > 0 AndAlso (Not PlayerList(TeamList(intTeam).GetDepthChart(t)).Position = 1 And Not PlayerList(TeamList(intTeam).GetDepthChart(t)).DepthPG) Then
                                    TeamList(intTeam).SetDepthChart(TeamList(intTeam).GetDepthChart(t), intBestRating)
                                    TeamList(intTeam).SetDepthChart(intBestPlayer, t)
                                    ' Setting t to 6 makes the Step -1 loop end after this
                                    ' iteration, and setting j to 15 does the same for the outer
                                    ' loop, so at most one swap happens.
                                    t = 6
                                End If
                            Next t
                            j = 15
                        End If
                    Next j
                End If

            End If

            intCount = 0
            For i = 6 To 12
                If TeamList(intTeam).GetDepthChart(i) > 0 AndAlso (PlayerList(TeamList(intTeam).GetDepthChart(i)).Position = 2 Or PlayerList(TeamList(intTeam).GetDepthChart(i)).DepthSG) Then
                    intCount = intCount + 1
                End If
            Next i

            If intCount < 1 Then
                For i = 1 To (2 - intCount)
                    intBestRating = 0
                    intBestPlayer = 0
                    For j = 6 To 12

                        ' Candidates must have Position below 4 other than 2 and must not already
                        ' be flagged DepthSG; they are ranked by GetScoring(1).
                        If TeamList(intTeam).GetDepthChart(j) > 0 AndAlso (Not (PlayerList(TeamList(intTeam).GetDepthChart(j)).Position = 2) And PlayerList(TeamList(intTeam).GetDepthChart(j)).Position < 4 And Not PlayerList(TeamList(intTeam).GetDepthChart(j)).DepthSG) Then
                            If PlayerList(TeamList(intTeam).GetDepthChart(j)).GetScoring(1) > intBestRating Then
                                intBestRating = PlayerList(TeamList(intTeam).GetDepthChart(j)).GetScoring(1)
                                intBestPlayer = PlayerList(TeamList(intTeam).GetDepthChart(j)).PlayerID
                            End If
                        End If

                    Next j
                    If intBestPlayer > 0 Then PlayerList(intBestPlayer).DepthSG = True
                Next i
            End If

            intCount = 0
            For i = 6 To 12
                If TeamList(intTeam).GetDepthChart(i) > 0 AndAlso (PlayerList(TeamList(intTeam).GetDepthChart(i)).Position = 3 Or PlayerList(TeamList(intTeam).GetDepthChart(i)).DepthSF) Then
                    intCount = intCount + 1
                End If
            Next i

            If intCount < 1 Then
                For i = 1 To (2 - intCount)
                    intBestRating = 0
                    intBestPlayer = 0
                    For j = 6 To 12

                        ' Positions 1, 3 and 5 are excluded. A candidate needs GetLocMidrange,
                        ' GetLocCorner and GetLocATB summing to at least 60 (for example, 25 + 20
                        ' + 15 qualifies, while a sum of 59 does not) and a Weight of at most 235.
                        If TeamList(intTeam).GetDepthChart(j) > 0 AndAlso (Not (PlayerList(TeamList(intTeam).GetDepthChart(j)).Position = 3) And Not (PlayerList(TeamList(intTeam).GetDepthChart(j)).Position = 1) And Not (PlayerList(TeamList(intTeam).GetDepthChart(j)).Position = 5) And Not PlayerList(TeamList(intTeam).GetDepthChart(j)).DepthSF And (PlayerList(TeamList(intTeam).GetDepthChart(j)).GetLocMidrange(1) + PlayerList(TeamList(intTeam).GetDepthChart(j)).GetLocCorner(1) + PlayerList(TeamList(intTeam).GetDepthChart(j)).GetLocATB(1)) >= 60 And PlayerList(TeamList(intTeam).GetDepthChart(j)).Weight <= 235) Then
                            If PlayerList(TeamList(intTeam).GetDepthChart(j)).GetScoring(1) > intBestRating Then
                                intBestRating = PlayerList(TeamList(intTeam).GetDepthChart(j)).GetScoring(1)
                                intBestPlayer = PlayerList(TeamList(intTeam).GetDepthChart(j)).PlayerID
                            End If
                        End If

                    Next j
                    If intBestPlayer > 0 Then PlayerList(intBestPlayer).DepthSF = True
                Next i
            End If

            intCount = 0
            For i = 6 To 12
                If TeamList(intTeam).GetDepthChart(i) > 0 AndAlso (PlayerList(TeamList(intTeam).GetDepthChart(i)).Position = 4 Or PlayerList(TeamList(intTeam).GetDepthChart(i)).DepthPF) Then
                    intCount = intCount + 1
                End If
            Next i

            If intCount < 1 Then
                For i = 1 To (2 - intCount)
                    intBestRating = 0
                    intBestPlayer = 0
                    For j = 6 To 12

                        ' Candidates must have Position above 2 other than 4 and must not already
                        ' be flagged DepthPF; they are ranked by GetScoring(1).
                        If TeamList(intTeam).GetDepthChart(j) > 0 AndAlso (Not (PlayerList(TeamList(intTeam).GetDepthChart(j)).Position = 4) And PlayerList(TeamList(intTeam).GetDepthChart(j)).Position > 2 And Not PlayerList(TeamList(intTeam).GetDepthChart(j)).DepthPF) Then
                            If PlayerList(TeamList(intTeam).GetDepthChart(j)).GetScoring(1) > intBestRating Then
                                intBestRating = PlayerList(TeamList(intTeam).GetDepthChart(j)).GetScoring(1)
                                intBestPlayer = PlayerList(TeamList(intTeam).GetDepthChart(j)).PlayerID
                            End If
                        End If

                    Next j
                    If intBestPlayer > 0 Then PlayerList(intBestPlayer).DepthPF = True
                Next i
            End If

            intCount = 0
            For i = 6 To 12
                If TeamList(intTeam).GetDepthChart(i) > 0 AndAlso (PlayerList(TeamList(intTeam).GetDepthChart(i)).Position = 5 Or PlayerList(TeamList(intTeam).GetDepthChart(i)).DepthC) Then
                    intCount = intCount + 1
                End If
            Next i

            If intCount < 1 Then
                For i = 1 To (2 - intCount)
                    intBestRating = 0
                    intBestPlayer = 0
                    For j = 6 To 12

                        ' No slot in 6-12 holds a Position 5 player here. Players already flagged
                        ' DepthC are excluded, so the second pass picks the next best.
                        If TeamList(intTeam).GetDepthChart(j) > 0 AndAlso ((PlayerList(TeamList(intTeam).GetDepthChart(j)).Position = 4 Or PlayerList(TeamList(intTeam).GetDepthChart(j)).Height >= 81) And Not PlayerList(TeamList(intTeam).GetDepthChart(j)).DepthC) Then
                            ' As in the other passes, the strict comparison keeps the earlier slot
                            ' on equal GetScoring(1) values.
                            If PlayerList(TeamList(intTeam).GetDepthChart(j)).GetScoring(1) > intBestRating Then
                                intBestRating = PlayerList(TeamList(intTeam).GetDepthChart(j)).GetScoring(1)
                                intBestPlayer = PlayerList(TeamList(intTeam).GetDepthChart(j)).PlayerID
                            End If
                        End If

                    Next j
                    If intBestPlayer > 0 Then PlayerList(intBestPlayer).DepthC = True
                Next i
            End If
        End If

    End Sub

End Class
