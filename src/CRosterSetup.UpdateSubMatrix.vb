' Builds a team's substitution matrix from its depth chart. The matrix has rows 1 to 5, which
' match player Position values and the DepthPG, DepthSG, DepthSF, DepthPF and DepthC flags. Its
' columns are slots: 1 to 24 are game slots, 25 repeats the opening lineup and 26 holds one
' reserve per row. The matrix is cleared, then filled by a fixed series of passes over TeamList,
' PlayerList and InjuryList, and nearly every pass writes only into cells that are still zero, so
' earlier passes win. Unless a human GM or coach runs the team, the ball-handling rows are then
' re-sorted and the depth chart's starters are rewritten from slot 1, which changes the input of
' the next call.
Imports ElectricUI

Partial Public Class CRosterSetup

    '---------------------------------------------------------------------------------------
    ' Procedure : UpdateSubMatrix
    ' DateTime  : 6/26/2007 09:12
    ' Purpose   : Create the Substitution Matrix, for each team, based upon the current
    '             set of depth chart players.
    '---------------------------------------------------------------------------------------
    Public Sub UpdateSubMatrix(ByRef intTeam As Integer)

        ' I, J, J1 and K are reused with different meanings in different passes. In the
        ' bench-minutes pass, J is the minutes a player still has to place and J1 first holds his
        ' Credits. Elsewhere both are row or slot indexes.
        Dim I As Integer
        Dim J As Integer
        Dim J1 As Integer
        Dim K As Integer
        ' bAvailable guards the rule kept by most passes: a player may appear in only one of the
        ' five rows in any given slot.
        Dim bAvailable As Boolean
        Dim bHurt As Boolean
        ' Only indexes 1 to 3 hold the players and adjusted handling values being sorted. Index 4
        ' is the swap temporary, and index 0 is never used.
        Dim athleticism(4) As Integer
        Dim temppid(4) As Integer

        ' Resets every cell, including columns 25 and 26, to zero. Zero means "open" to every
        ' later pass, so nothing from a previous call survives.
        For I = 1 To 5
            For J = 1 To 26
                TeamList(intTeam).SetSubMatrix(0, I, J)
            Next J
        Next I


        ' bSixthMan is state shared outside this method, and this method only ever sets it to
        ' True. It becomes True when the player in depth slot 6 has a higher GetScoring(1) than
        ' the player in depth slot 2. Both slots must be filled for the comparison to happen.
        If Not bSixthMan Then
            If TeamList(intTeam).GetDepthChart(2) > 0 And TeamList(intTeam).GetDepthChart(6) > 0 Then
                If PlayerList(TeamList(intTeam).GetDepthChart(6)).GetScoring(1) > PlayerList(TeamList(intTeam).GetDepthChart(2)).GetScoring(1) Then
                    bSixthMan = True
                End If
            End If
        End If


        ' For team indexes above 64, each row gets the nonzero value 1000 in slots 6, 12, 18 and
        ' 24. Every later "= 0" fill pass therefore leaves those four cells alone.
        If intTeam > 64 Then
            For I = 1 To 5
                TeamList(intTeam).SetSubMatrix(1000, I, 6)
                TeamList(intTeam).SetSubMatrix(1000, I, 12)
                TeamList(intTeam).SetSubMatrix(1000, I, 18)
                TeamList(intTeam).SetSubMatrix(1000, I, 24)
            Next I
        End If


        ' Assign minutes to the starters
        If TeamList(intTeam).GetDepthChart(1) > 0 Then AssignTime(intTeam, TeamList(intTeam).GetDepthChart(1), 1)
        ' The depth-slot-2 starter is passed 20 instead of 2 when bSixthMan is set. The other
        ' starters are passed their depth index, so whatever AssignTime does for the second spot
        ' is selected by that value.
        If bSixthMan = False Then
            If TeamList(intTeam).GetDepthChart(2) > 0 Then AssignTime(intTeam, TeamList(intTeam).GetDepthChart(2), 2)
        Else
            If TeamList(intTeam).GetDepthChart(2) > 0 Then AssignTime(intTeam, TeamList(intTeam).GetDepthChart(2), 20)
        End If

        If TeamList(intTeam).GetDepthChart(3) > 0 Then AssignTime(intTeam, TeamList(intTeam).GetDepthChart(3), 3)
        If TeamList(intTeam).GetDepthChart(4) > 0 Then AssignTime(intTeam, TeamList(intTeam).GetDepthChart(4), 4)
        If TeamList(intTeam).GetDepthChart(5) > 0 Then AssignTime(intTeam, TeamList(intTeam).GetDepthChart(5), 5)

        ' Bench players in depth slots 6 to 12 are handled in depth order, so a lower slot number
        ' gets first claim on open cells. Each placement costs 2 of the minutes returned by
        ' MinToPlay.
        For I = 6 To 12
            If TeamList(intTeam).GetDepthChart(I) > 0 Then
                J1 = PlayerList(TeamList(intTeam).GetDepthChart(I)).Credits
                ' For example, if MinToPlay returns 10, the player can take at most five cells
                ' (10, 8, 6, 4, 2). An odd value such as 7 also gives four cells and leaves J at
                ' -1.
                J = MinToPlay(J1, intTeam, TeamList(intTeam).GetDepthChart(I))
                ' The player's own Position row is filled first, in the earliest open slots.
                ' Unlike the passes that follow, this loop does not check whether he already sits
                ' in another row of the same slot.
                For K = 1 To 24
                    If TeamList(intTeam).GetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K) = 0 Then
                        If J > 0 Then
                            TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K)
                            J -= 2
                        End If
                    End If
                Next K
                ' Could play other positions as well, if up-to-snuff.
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthPG Then
                    ' Secondary rows are tried only with minutes left over from his own row, in
                    ' the order PG, SG, SF, PF, C. Each placement first scans all five rows of
                    ' that slot so he is never doubled up.
                    For K = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(1, K) = 0 Then
                            If J > 0 Then
                                bAvailable = True
                                For J1 = 1 To 5
                                    If TeamList(intTeam).GetSubMatrix(J1, K) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                                Next J1
                                If bAvailable Then
                                    TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 1, K)
                                    J -= 2
                                End If
                            End If
                        End If
                    Next K
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthSG Then
                    For K = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(2, K) = 0 Then
                            If J > 0 Then
                                bAvailable = True
                                For J1 = 1 To 5
                                    If TeamList(intTeam).GetSubMatrix(J1, K) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                                Next J1
                                If bAvailable Then
                                    TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 2, K)
                                    J -= 2
                                End If
                            End If
                        End If
                    Next K
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthSF Then
                    For K = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(3, K) = 0 Then
                            If J > 0 Then
                                bAvailable = True
                                For J1 = 1 To 5
                                    If TeamList(intTeam).GetSubMatrix(J1, K) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                                Next J1
                                If bAvailable Then
                                    TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 3, K)
                                    J -= 2
                                End If
                            End If
                        End If
                    Next K
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthPF Then
                    For K = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(4, K) = 0 Then
                            If J > 0 Then
                                bAvailable = True
                                For J1 = 1 To 5
                                    If TeamList(intTeam).GetSubMatrix(J1, K) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then
                                        bAvailable = False
                                    End If
                                Next J1
                                If bAvailable Then
                                    TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 4, K)
                                    J -= 2
                                End If
                            End If
                        End If
                    Next K
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthC Then
                    For K = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(5, K) = 0 Then
                            If J > 0 Then
                                bAvailable = True
                                For J1 = 1 To 5
                                    If TeamList(intTeam).GetSubMatrix(J1, K) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                                Next J1
                                If bAvailable Then
                                    TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 5, K)
                                    J -= 2
                                End If
                            End If
                        End If
                    Next K
                End If
                ' Could play other positions as well, if up-to-snuff.
                If J > 0 Then
                    ' If minutes remain after his own and flagged rows are full, this pass frees a
                    ' cell in his own row. It does so by moving that row's current occupant into
                    ' another row the occupant is flagged for. At most one such swap is made per
                    ' slot.
                    For K = 1 To 24
                        If J > 0 Then
                            bAvailable = True
                            For J1 = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(J1, K) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next J1
                            If bAvailable Then
                                ' For example, say a shooting guard still has minutes and slot 9
                                ' of row 2 holds a player flagged DepthPG, while row 1 of slot 9
                                ' is empty. The occupant is copied to row 1, the bench player
                                ' takes row 2, and J drops by 2. The "Position <> n" test stops a
                                ' player from moving an occupant into his own row.
                                If (PlayerList(TeamList(intTeam).GetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K)).DepthPG And PlayerList(TeamList(intTeam).GetDepthChart(I)).Position <> 1) And TeamList(intTeam).GetSubMatrix(1, K) = 0 Then
                                    TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K), 1, K)
                                    TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K)
                                    J -= 2
                                ElseIf (PlayerList(TeamList(intTeam).GetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K)).DepthSG And PlayerList(TeamList(intTeam).GetDepthChart(I)).Position <> 2) And TeamList(intTeam).GetSubMatrix(2, K) = 0 Then
                                    TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K), 2, K)
                                    TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K)
                                    J -= 2
                                ElseIf (PlayerList(TeamList(intTeam).GetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K)).DepthSF And PlayerList(TeamList(intTeam).GetDepthChart(I)).Position <> 3) And TeamList(intTeam).GetSubMatrix(3, K) = 0 Then
                                    TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K), 3, K)
                                    TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K)
                                    J -= 2
                                ElseIf (PlayerList(TeamList(intTeam).GetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K)).DepthPF And PlayerList(TeamList(intTeam).GetDepthChart(I)).Position <> 4) And TeamList(intTeam).GetSubMatrix(4, K) = 0 Then
                                    TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K), 4, K)
                                    TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K)
                                    J -= 2
                                ElseIf (PlayerList(TeamList(intTeam).GetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K)).DepthC And PlayerList(TeamList(intTeam).GetDepthChart(I)).Position <> 5) And TeamList(intTeam).GetSubMatrix(5, K) = 0 Then
                                    TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K), 5, K)
                                    TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, K)
                                    J -= 2
                                End If
                            End If
                        End If
                    Next K
                End If
            End If
        Next I

        ' Backup starters.
        For I = 1 To 5
            ' Starters back themselves up only inside slots 1 to 4 and 21 to 24. First they fill
            ' their own Position row there, then any row they are flagged for. Middle slots stay
            ' open for the bench passes below.
            If TeamList(intTeam).GetDepthChart(I) > 0 Then
                For J = 1 To 24
                    ' (J <= 4 Or J >= 21) is the window test. With 24 slots this is the first four
                    ' and the last four.
                    If TeamList(intTeam).GetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, J) = 0 And (J <= 4 Or J >= 21) Then
                        bAvailable = True
                        For K = 1 To 5
                            If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                        Next K
                        If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, J)
                    End If
                Next J

                ' These flag passes place a starter in any still-empty window cell of a row he can
                ' play. They skip any slot where he already appears in one of the five rows.
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthPG Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(1, J) = 0 And (J <= 4 Or J >= 21) Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 1, J)
                        End If
                    Next J
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthSG Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(2, J) = 0 And (J <= 4 Or J >= 21) Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 2, J)
                        End If
                    Next J
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthSF Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(3, J) = 0 And (J <= 4 Or J >= 21) Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 3, J)
                        End If
                    Next J
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthPF Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(4, J) = 0 And (J <= 4 Or J >= 21) Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 4, J)
                        End If
                    Next J
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthC Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(5, J) = 0 And (J <= 4 Or J >= 21) Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 5, J)
                        End If
                    Next J
                End If
            End If
        Next I

        ' Bench players
        For I = 6 To 12
            ' Healthy bench players now fill every remaining open cell in each row they are
            ' flagged for, across all 24 slots and with no minutes limit. The first qualifying
            ' depth slot therefore absorbs most of the holes in a row.
            If TeamList(intTeam).GetDepthChart(I) > 0 Then
                ' A player counts as hurt only when his injury record's InjuryCode is above 2.
                ' Lesser codes still let him fill cells here.
                bHurt = False
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).InjuryID > 0 Then
                    If InjuryList(PlayerList(TeamList(intTeam).GetDepthChart(I)).InjuryID).InjuryCode > 2 Then
                        bHurt = True
                    End If
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthPG And bHurt = False Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(1, J) = 0 Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 1, J)
                        End If
                    Next J
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthSG And bHurt = False Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(2, J) = 0 Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 2, J)
                        End If
                    Next J
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthSF And bHurt = False Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(3, J) = 0 Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 3, J)
                        End If
                    Next J
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthPF And bHurt = False Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(4, J) = 0 Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 4, J)
                        End If
                    Next J
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthC And bHurt = False Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(5, J) = 0 Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 5, J)
                        End If
                    Next J
                End If
            End If
        Next I

        ' Starters fill any holes still left in their flagged rows, now outside the early and late
        ' window as well. Injuries are not checked for starters in this pass or the two that
        ' follow.
        For I = 1 To 5
            If TeamList(intTeam).GetDepthChart(I) > 0 Then
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthPG Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(1, J) = 0 Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 1, J)
                        End If
                    Next J
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthSG Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(2, J) = 0 Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 2, J)
                        End If
                    Next J
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthSF Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(3, J) = 0 Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 3, J)
                        End If
                    Next J
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthPF Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(4, J) = 0 Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 4, J)
                        End If
                    Next J
                End If
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthC Then
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(5, J) = 0 Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, 5, J)
                        End If
                    Next J
                End If
            End If
        Next I

        ' Here the row is the starter's depth index I, not his Position. The depth-slot-3 starter,
        ' for instance, fills open row-3 cells whatever position he plays.
        For I = 1 To 5
            If TeamList(intTeam).GetDepthChart(I) > 0 Then
                For J = 1 To 24
                    If TeamList(intTeam).GetSubMatrix(I, J) = 0 Then
                        bAvailable = True
                        For K = 1 To 5
                            If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                        Next K
                        If bAvailable Then
                            TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, I, J)
                        End If
                    End If
                Next J
            End If
        Next I

        ' This is the last-resort fill for the game slots. Any bench player may take any open cell
        ' in any row, regardless of position flags or injury, as long as he is not already in that
        ' slot.
        For I = 6 To 12
            If TeamList(intTeam).GetDepthChart(I) > 0 Then
                For J1 = 1 To 5
                    For J = 1 To 24
                        If TeamList(intTeam).GetSubMatrix(J1, J) = 0 Then
                            bAvailable = True
                            For K = 1 To 5
                                If TeamList(intTeam).GetSubMatrix(K, J) = PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID Then bAvailable = False
                            Next K
                            If bAvailable Then TeamList(intTeam).SetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).PlayerID, J1, J)
                        End If
                    Next J
                Next J1
            End If
        Next I
        ' Column 25 copies slot 1 for each row. With bSixthMan set, row 2 is replaced by the
        ' depth-slot-6 player. This matches the 2-versus-6 comparison made at the start.
        For I = 1 To 5
            ' Row 25 repeats the starters of row 1.
            TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetSubMatrix(I, 1), I, 25)
            If bSixthMan And I = 2 Then TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetDepthChart(6), I, 25)
        Next I
        ' Column 26 keeps one reserve per row. Depth slots are walked from 12 down to 1, so the
        ' deepest eligible bench player claims an empty row first, and starters only get rows no
        ' one below them took.
        For I = 12 To 1 Step -1
            If TeamList(intTeam).GetDepthChart(I) > 0 Then
                bHurt = False
                If PlayerList(TeamList(intTeam).GetDepthChart(I)).InjuryID > 0 Then
                    If InjuryList(PlayerList(TeamList(intTeam).GetDepthChart(I)).InjuryID).InjuryCode > 2 Then
                        bHurt = True
                    End If
                End If
                ' A player is also treated as unavailable for column 26 when he is Inactive and
                ' the team index is within League.NumTeams.
                If intTeam <= League.NumTeams And PlayerList(TeamList(intTeam).GetDepthChart(I)).Inactive Then bHurt = True  ' League not fully loaded, player is possibly undersigned, skip him.
                If Not bHurt Then
                    ' He first tries his own Position row. If that is taken, he tries the other
                    ' rows he is flagged for, from 1 to 5, and only if he has no injury at all
                    ' (InjuryID = 0).
                    If TeamList(intTeam).GetSubMatrix(PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, 26) = 0 Then
                        TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetDepthChart(I), PlayerList(TeamList(intTeam).GetDepthChart(I)).Position, 26)
                    Else
                        For J = 1 To 5 ' Need to make sure that player is not already used in spot 26.
                            If J = 1 And PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthPG And PlayerList(TeamList(intTeam).GetDepthChart(I)).InjuryID = 0 Then
                                ' Now, makes sure that the player is not already used in the bench.
                                If TeamList(intTeam).GetSubMatrix(J, 26) = 0 Then
                                    TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetDepthChart(I), J, 26)
                                    ' Setting the loop variable to 5 makes Next step it to 6,
                                    ' which ends the For loop after the first placement. Without
                                    ' it, one player could take several column-26 rows.
                                    J = 5
                                End If
                                ' End of making sure player is not already used.
                            ElseIf J = 2 And PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthSG And PlayerList(TeamList(intTeam).GetDepthChart(I)).InjuryID = 0 Then
                                ' Now, makes sure that the player is not already used in the bench.
                                If TeamList(intTeam).GetSubMatrix(J, 26) = 0 Then
                                    TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetDepthChart(I), J, 26)
                                    J = 5
                                End If
                                ' End of making sure the player is NOT already used.
                            ElseIf J = 3 And PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthSF And PlayerList(TeamList(intTeam).GetDepthChart(I)).InjuryID = 0 Then
                                ' Now, makes sure that the player is not already used in the bench.
                                If TeamList(intTeam).GetSubMatrix(J, 26) = 0 Then
                                    TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetDepthChart(I), J, 26)
                                    J = 5
                                End If
                                ' End of making sure the player is NOT already used.
                            ElseIf J = 4 And PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthPF And PlayerList(TeamList(intTeam).GetDepthChart(I)).InjuryID = 0 Then
                                ' Now, makes sure that the player is not already used in the bench.
                                If TeamList(intTeam).GetSubMatrix(J, 26) = 0 Then
                                    TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetDepthChart(I), J, 26)
                                    J = 5
                                End If
                                ' End of making sure the player is NOT already used.
                            ElseIf J = 5 And PlayerList(TeamList(intTeam).GetDepthChart(I)).DepthC And PlayerList(TeamList(intTeam).GetDepthChart(I)).InjuryID = 0 Then
                                ' Now, makes sure that the player is not already used in the bench.
                                If TeamList(intTeam).GetSubMatrix(J, 26) = 0 Then
                                    TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetDepthChart(I), J, 26)
                                    J = 5
                                End If
                                ' End of making sure the player is NOT already used.
                            End If
                        Next J
                    End If
                End If
            End If
        Next I


        ' Fill in all remaining holes.
        For J = 1 To 5
            ' Any row of column 26 still at zero is filled from the depth chart, again from slot
            ' 12 down to 1. Position flags are ignored here.
            If TeamList(intTeam).GetSubMatrix(J, 26) = 0 Then

                For I = 12 To 1 Step -1
                    If TeamList(intTeam).GetDepthChart(I) > 0 Then
                        bAvailable = True
                        For K = 1 To 5
                            ' A candidate is rejected if he already holds a column-26 row or has
                            ' any injury record at all. This is stricter than the "code above 2"
                            ' rule used earlier, so a lightly injured player is excluded here too.
                            If TeamList(intTeam).GetSubMatrix(K, 26) = TeamList(intTeam).GetDepthChart(I) Or PlayerList(TeamList(intTeam).GetDepthChart(I)).InjuryID > 0 Then bAvailable = False
                        Next K
                        If PlayerList(TeamList(intTeam).GetDepthChart(I)).InjuryID > 0 Then
                            If InjuryList(PlayerList(TeamList(intTeam).GetDepthChart(I)).InjuryID).InjuryCode > 2 Then
                                bAvailable = False
                            End If
                        End If
                        ' This filter uses League.TeamLoaded, while the column-26 pass above used
                        ' League.NumTeams. The two limits can therefore exclude inactive players
                        ' for different sets of teams.
                        If PlayerList(TeamList(intTeam).GetDepthChart(I)).Inactive And intTeam <= League.TeamLoaded Then bAvailable = False  ' Original 30 teams, players may be inactive.
                        If bAvailable Then
                            TeamList(intTeam).SetSubMatrix(TeamList(intTeam).GetDepthChart(I), J, 26)
                            I = 1
                        End If
                    End If
                Next I
            End If
        Next J

        ' bCOMGM becomes True when the team's GM is human outside LocalMode, or when the first
        ' coach is human in LocalMode. When it is True, the re-sort and depth-chart rewrite below
        ' are skipped.
        Dim bCOMGM As Boolean

        bCOMGM = False
        ' The nested single-line If evaluates both operands of And, so NonPlayerList is indexed
        ' only after GMID > 0 has been checked by the outer If.
        If TeamList(intTeam).GMID > 0 Then If Not League.LocalMode And NonPlayerList(TeamList(intTeam).GMID).IsHuman Then bCOMGM = True
        If TeamList(intTeam).GetCoachID(1) > 0 Then If League.LocalMode And NonPlayerList(TeamList(intTeam).GetCoachID(1)).IsHuman Then bCOMGM = True

        ' The re-sort runs over all 26 columns, so columns 25 and 26 can be reordered as well as
        ' the game slots.
        If Not bCOMGM Then
            ' Resort the matrix based on best playmakers.
            For I = 1 To 26
                ' if a position is defined and filled and the player is not a point guard and doesn't have a high handling rating, replace him if possible.
                If TeamList(intTeam).GetSubMatrix(1, I) > 0 Then
                    If PlayerList(TeamList(intTeam).GetSubMatrix(1, I)).Position > 1 Then
                        If PlayerList(TeamList(intTeam).GetSubMatrix(1, I)).GetHandling(1) < 60 Then
                            ' set the values of the spots 1 to 3 handling, and player ID on the handling, and then sort all three players so that they go in order.
                            If PlayerList(TeamList(intTeam).GetSubMatrix(1, I)).Position >= 3 Then
                                ' Players whose Position is 3 or higher are scored at their
                                ' handling minus 10, so guards are favoured. For example, an SF
                                ' with handling 55 scores 45, while an SG with handling 55 keeps
                                ' 55.
                                athleticism(1) = PlayerList(TeamList(intTeam).GetSubMatrix(1, I)).GetHandling(1) - 10
                            Else
                                athleticism(1) = PlayerList(TeamList(intTeam).GetSubMatrix(1, I)).GetHandling(1)
                            End If
                            temppid(1) = TeamList(intTeam).GetSubMatrix(1, I)
                            If TeamList(intTeam).GetSubMatrix(2, I) > 0 Then
                                If PlayerList(TeamList(intTeam).GetSubMatrix(2, I)).Position >= 3 Then
                                    athleticism(2) = PlayerList(TeamList(intTeam).GetSubMatrix(2, I)).GetHandling(1) - 10
                                Else
                                    athleticism(2) = PlayerList(TeamList(intTeam).GetSubMatrix(2, I)).GetHandling(1)
                                End If
                                temppid(2) = TeamList(intTeam).GetSubMatrix(2, I)
                            Else
                                ' An empty row 2 or 3 is scored 0 with player ID 0. The sort then
                                ' pushes that empty cell toward row 3 and can move it off row 2.
                                athleticism(2) = 0
                                temppid(2) = 0
                            End If
                            If TeamList(intTeam).GetSubMatrix(3, I) > 0 Then
                                If PlayerList(TeamList(intTeam).GetSubMatrix(3, I)).Position >= 3 Then
                                    athleticism(3) = PlayerList(TeamList(intTeam).GetSubMatrix(3, I)).GetHandling(1) - 10
                                Else
                                    athleticism(3) = PlayerList(TeamList(intTeam).GetSubMatrix(3, I)).GetHandling(1)
                                End If
                                temppid(3) = TeamList(intTeam).GetSubMatrix(3, I)
                            Else
                                athleticism(3) = 0
                                temppid(3) = 0
                            End If
                            ' This exchange sort orders rows 1 to 3 by descending score. The
                            ' strict "<" keeps tied players in their current rows. For example,
                            ' scores 45, 70 and 40 become 70, 45 and 40, so the row-2 player moves
                            ' to row 1.
                            For J = 1 To 3
                                For J1 = J + 1 To 3
                                    If athleticism(J) < athleticism(J1) Then
                                        athleticism(4) = athleticism(J)
                                        temppid(4) = temppid(J)
                                        athleticism(J) = athleticism(J1)
                                        temppid(J) = temppid(J1)
                                        athleticism(J1) = athleticism(4)
                                        temppid(J1) = temppid(4)
                                    End If
                                Next J1
                            Next J
                            ' The sorted IDs are written back to rows 1 to 3 of the same slot. The
                            ' rows keep their order, but they may now hold players of other
                            ' positions.
                            For J = 1 To 3
                                TeamList(intTeam).SetSubMatrix(temppid(J), J, I)
                            Next J
                        End If
                    End If
                End If
            Next I
            ' Sort the starters.
            If TeamList(intTeam).GetSubMatrix(1, 1) <> TeamList(intTeam).GetDepthChart(1) Then
                ' When re-sorting has changed slot 1's row-1 player, depth slots 1 to 5 are
                ' overwritten with slot 1's five rows. The next call then starts from this lineup.
                ' If row 1 is unchanged, a reorder of rows 2 and 3 is not copied back.
                TeamList(intTeam).SetDepthChart(TeamList(intTeam).GetSubMatrix(1, 1), 1)
                TeamList(intTeam).SetDepthChart(TeamList(intTeam).GetSubMatrix(2, 1), 2)
                TeamList(intTeam).SetDepthChart(TeamList(intTeam).GetSubMatrix(3, 1), 3)
                TeamList(intTeam).SetDepthChart(TeamList(intTeam).GetSubMatrix(4, 1), 4)
                TeamList(intTeam).SetDepthChart(TeamList(intTeam).GetSubMatrix(5, 1), 5)
            End If
        End If

    End Sub

End Class
