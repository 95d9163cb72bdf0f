' Places the five players of each side into sixteen numbered location slots for the current
' possession and play stage. Each slot of mWorking.OffenseLocation and DefenseLocation holds a
' lineup index from 1 to 5, and 0 means the slot is empty. SetPlaces first clears the layout,
' saving the previous offense layout in OffenseTemp from stage 2 on, then fills offense slots by
' mPossession.OffenseSet: weighted random picks from location ratings for sets up to 6,
' called-player or fixed layouts for sets 7 to 9, and a PlayLocation script for set 99. A fallback
' then seats any unplaced attacker, BallPosition is recomputed from the ball handler's slot, and
' defenders are assigned man-to-man from DefendedBy or from a zone table keyed on BallPosition.
' MoveLoop runs last unless FastForward is set.
Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground
    Private Sub SetPlaces()
        ' j, k1 and k2 serve in turn as lineup indexes (1 to 5), slot numbers (1 to 16) and retry
        ' counters, depending on the block. Inside a For loop over slots, assigning 16 to the
        ' counter makes Next step it to 17, so the loop ends after the current match.
        Dim k2, k3, k1, k8, k4, j, Num1, RedoPlayer As Integer, GoAhead As Boolean
        ' OffenseTemp mirrors the offense layout from before this call, slot by slot, holding
        ' lineup indexes with 0 for empty. Only indexes 1 to 16 are used, and entries are zeroed
        ' as players are re-placed so their old slots can count as free.
        Dim Temp(16) As Integer, OffenseTemp(16) As Integer
        Dim RedoTotal As Integer, Redo1 As Double, Redo2 As Double, Redo3 As Double, Redo4 As Double
        Dim Swap As Integer, PassPlayer As Integer
        ' Per-player percentage shares for the four location kinds, indexed by lineup index 1 to
        ' 5. They are filled only in the OffenseSet up to 6 branch.
        Dim fPaint(5) As Integer, fMidrange(5) As Integer, fCorner(5) As Integer, fATB(5) As Integer
        k1 = 1
        ' Resets every slot before placement, except that sets 7 to 9 at stage 2 keep the whole
        ' current layout, offense and defense alike.
        Do Until (k1 > 16)
            Temp(k1) = mWorking.DefenseLocation(k1)
            If (mPossession.OffenseSet > 6 And mPossession.OffenseSet <= 9) And mPossession.PlayStage = 2 Then
                mWorking.OffenseLocation(k1) = mWorking.OffenseLocation(k1)
                mWorking.DefenseLocation(k1) = mWorking.DefenseLocation(k1)
                mWorking.DefenseLocation2(k1) = mWorking.DefenseLocation2(k1)
            Else
                ' From stage 2 on, the old offense layout is copied into OffenseTemp before
                ' clearing, so later blocks can move players relative to where they stood. Below
                ' stage 2 OffenseTemp stays all zero, so any lookup in it finds nobody.
                If mPossession.PlayStage >= 2 Then
                    OffenseTemp(k1) = mWorking.OffenseLocation(k1)
                    mWorking.OffenseLocation(k1) = 0
                    mWorking.DefenseLocation(k1) = 0
                    mWorking.DefenseLocation2(k1) = 0
                Else
                    mWorking.OffenseLocation(k1) = 0
                    mWorking.DefenseLocation(k1) = 0
                    mWorking.DefenseLocation2(k1) = 0
                End If
            End If
            k1 = k1 + 1
        Loop
        With mPossession
            'Check played called
            If .OffenseSet <= 6 Then
                ' With set -22 at stage 2, play falls back to set 1 unless the ball handler held
                ' slot 1, 2 or 3 in the saved layout. At stage 4 it always falls back. The Redo
                ' factors are chosen after this, so a fallback also swaps the 0.85 scaling for 1.
                If .OffenseSet = -22 And .PlayStage = 2 Then
                    If Not (OffenseTemp(1) = mWorking.PlayerWithBall Or OffenseTemp(2) = mWorking.PlayerWithBall Or OffenseTemp(3) = mWorking.PlayerWithBall) Then .OffenseSet = 1
                ElseIf .OffenseSet = -22 And .PlayStage = 4 Then
                    .OffenseSet = 1
                End If
                If .OffenseSet = -22 Then
                    ' Redo1 to Redo4 scale the paint, midrange, corner and ATB ratings in that
                    ' order. Set 2, for example, halves the paint weight. Set -22 scales all four
                    ' by 0.85, and since the shares are renormalized to 100 below, a uniform
                    ' factor changes them only through Int rounding.
                    Redo1 = 0.85 : Redo2 = 0.85 : Redo3 = 0.85 : Redo4 = 0.85
                ElseIf .OffenseSet = 1 Then
                    Redo1 = 1 : Redo2 = 1 : Redo3 = 1 : Redo4 = 1
                ElseIf .OffenseSet = 2 Then
                    Redo1 = 0.5 : Redo2 = 1 : Redo3 = 1 : Redo4 = 1
                ElseIf .OffenseSet = 3 Then
                    Redo1 = 0.75 : Redo2 = 0.9 : Redo3 = 1.1 : Redo4 = 1
                ElseIf .OffenseSet = 4 Then
                    Redo1 = 1.1 : Redo2 = 0.9 : Redo3 = 0.75 : Redo4 = 0.9
                ElseIf .OffenseSet = 5 Then
                    Redo1 = 1 : Redo2 = 1 : Redo3 = 1 : Redo4 = 1
                ElseIf .OffenseSet = 6 Then
                    Redo1 = 0.5 : Redo2 = 0.75 : Redo3 = 1 : Redo4 = 1
                Else
                    Redo1 = 1 : Redo2 = 1 : Redo3 = 1 : Redo4 = 1
                End If
                ' Turns each player's four scaled ratings into shares that sum to exactly 100.
                ' Example with set 2 and ratings 40/30/20/10: the scaled values are 20/30/20/10
                ' and the total is 80. Paint becomes Int(25) = 25, corner Int(25) = 25 and ATB
                ' Int(12.5) = 12. Midrange takes the remainder, 100 - 25 - 12 - 25 = 38.
                j = 1
                Do Until j > 5
                    fPaint(j) = Int(mInGame(mWorking.Possession, j).Rating_LocPaint * Redo1)
                    fMidrange(j) = Int(mInGame(mWorking.Possession, j).Rating_LocMidrange * Redo2)
                    fCorner(j) = Int(mInGame(mWorking.Possession, j).Rating_LocCorner * Redo3)
                    fATB(j) = Int(mInGame(mWorking.Possession, j).Rating_LocATB * Redo4)
                    RedoTotal = fPaint(j) + fMidrange(j) + fCorner(j) + fATB(j)
                    ' Midrange is computed last as the remainder so that the truncation losses of
                    ' the other three land in it and the sum stays 100. The division needs
                    ' RedoTotal above zero, meaning at least one scaled rating must be positive.
                    fPaint(j) = Int(fPaint(j) / RedoTotal * 100)
                    fCorner(j) = Int(fCorner(j) / RedoTotal * 100)
                    fATB(j) = Int(fATB(j) / RedoTotal * 100)
                    fMidrange(j) = 100 - fPaint(j) - fATB(j) - fCorner(j)
                    j = j + 1
                Loop

                ' At stage 1 the ball handler is put on slot 1 before anyone else, so every later
                ' placement treats slot 1 as taken.
                If .PlayStage = 1 Then '------------------------------
                    '        PRE-PLAY
                    '--------------------------------------
                    mWorking.OffenseLocation(1) = mWorking.PlayerWithBall
                    j = 1
                    Do Until j > 5
                        ' Num1 is checked against cumulative shares. With shares of 25/38/25/12, a
                        ' roll up to 25 picks paint, 26 to 63 midrange, 64 to 88 corner and
                        ' anything higher ATB.
                        If j <> mWorking.PlayerWithBall Then
                            Num1 = RandomRange(1, 100)
                            GoAhead = False
                            If Num1 <= fPaint(j) Then
                                k2 = 0
                                ' A paint pick takes the first empty slot in the order 12, 13, 15,
                                ' 8, 9. k2 walks that list one step per pass.
                                Do While GoAhead = False
                                    k2 = k2 + 1
                                    If k2 = 1 Then
                                        If mWorking.OffenseLocation(12) = 0 Then
                                            mWorking.OffenseLocation(12) = j
                                            GoAhead = True
                                        End If
                                    ElseIf k2 = 2 Then
                                        If mWorking.OffenseLocation(13) = 0 Then
                                            mWorking.OffenseLocation(13) = j
                                            GoAhead = True
                                        End If
                                    ElseIf k2 = 3 Then
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = j
                                            GoAhead = True
                                        End If
                                    ElseIf k2 = 4 Then
                                        If mWorking.OffenseLocation(8) = 0 Then
                                            mWorking.OffenseLocation(8) = j
                                            GoAhead = True
                                        End If
                                    ElseIf k2 = 5 Then
                                        If mWorking.OffenseLocation(9) = 0 Then
                                            mWorking.OffenseLocation(9) = j
                                            GoAhead = True
                                        End If
                                    End If
                                Loop
                            ElseIf Num1 <= fPaint(j) + fMidrange(j) Then
                                Do While GoAhead = False
                                    ' A midrange pick draws from RandomRange(6, 12), with a draw
                                    ' of 12 remapped to slot 14, and redraws until the chosen slot
                                    ' is empty.
                                    k2 = RandomRange(6, 12)
                                    If k2 = 12 Then k2 = 14
                                    ' Under set -22, draws of 6, 7 and 14 are redirected to 8 or
                                    ' 9: 6 goes to 8, 7 goes to 9, and 14 goes to either one with
                                    ' 50/50 odds. A -22 midrange player therefore never lands on
                                    ' 6, 7 or 14 here.
                                    If .OffenseSet = -22 And (k2 = 6 Or k2 = 7 Or k2 = 14) Then
                                        If k2 = 6 Then
                                            k2 = 8
                                        ElseIf k2 = 7 Then
                                            k2 = 9
                                        ElseIf k2 = 14 Then
                                            If RandomRange(1, 100) <= 50 Then
                                                k2 = 8
                                            Else
                                                k2 = 9
                                            End If
                                        End If
                                    End If
                                    If mWorking.OffenseLocation(k2) = 0 Then
                                        mWorking.OffenseLocation(k2) = j
                                        GoAhead = True
                                    End If
                                Loop
                            ElseIf Num1 <= fPaint(j) + fMidrange(j) + fCorner(j) Then
                                ' A corner pick takes the first empty slot in the order 4, 5, 2,
                                ' 3, 1. Slot 1 already holds the handler at this stage, so it is
                                ' never reached as a free slot.
                                k2 = 0
                                Do While GoAhead = False
                                    k2 = k2 + 1
                                    If k2 = 1 Then
                                        If mWorking.OffenseLocation(4) = 0 Then
                                            mWorking.OffenseLocation(4) = j
                                            GoAhead = True
                                        End If
                                    ElseIf k2 = 2 Then
                                        If mWorking.OffenseLocation(5) = 0 Then
                                            mWorking.OffenseLocation(5) = j
                                            GoAhead = True
                                        End If
                                    ElseIf k2 = 3 Then
                                        If mWorking.OffenseLocation(2) = 0 Then
                                            mWorking.OffenseLocation(2) = j
                                            GoAhead = True
                                        End If
                                    ElseIf k2 = 4 Then
                                        If mWorking.OffenseLocation(3) = 0 Then
                                            mWorking.OffenseLocation(3) = j
                                            GoAhead = True
                                        End If
                                    ElseIf k2 = 5 Then
                                        If mWorking.OffenseLocation(1) = 0 Then
                                            mWorking.OffenseLocation(1) = j
                                            GoAhead = True
                                        End If
                                    End If
                                Loop
                            Else
                                ' An ATB pick is weighted: rolls up to 25 go to slot 1, up to 60
                                ' to slot 2, up to 95 to slot 3, and the rest to 4 or 5. Because
                                ' slot 1 is the handler's, those rolls simply redraw. k3 counts
                                ' tries, and from the tenth try on the rare branch widens to slots
                                ' 4 to 11 so a full 2/3 area can still resolve.
                                k2 = 0
                                k3 = 0
                                Do While GoAhead = False
                                    k3 = k3 + 1
                                    k2 = RandomRange(1, 100)
                                    If k2 <= 25 Then
                                        k2 = 1
                                    ElseIf k2 <= 60 Then
                                        k2 = 2
                                    ElseIf k2 <= 95 Then
                                        k2 = 3
                                    Else
                                        If k3 < 10 Then
                                            k2 = RandomRange(4, 5)
                                        Else
                                            k2 = RandomRange(4, 11)
                                        End If
                                    End If
                                    If mWorking.OffenseLocation(k2) = 0 Then
                                        mWorking.OffenseLocation(k2) = j
                                        GoAhead = True
                                    End If
                                Loop
                            End If
                        End If
                        j = j + 1
                    Loop
                ' Set -22 after stage 1: the handler is pinned to BallPosition. Stage 2 adds a
                ' pass target and stage 3 shifts players off the saved layout. Any other stage
                ' places only the handler here and leaves the rest to the fallback further down.
                ElseIf .OffenseSet = -22 Then '---------------------------------------------------------------
                    '     PLAYERS IN STACK
                    '-------------------------------------------------------------------
                    mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                    For k1 = 1 To 16
                        ' The handler is wiped from the saved layout so the loops below cannot
                        ' seat them a second time.
                        If OffenseTemp(k1) = mWorking.PlayerWithBall Then OffenseTemp(k1) = 0
                    Next
                    If .PlayStage = 2 Then
                        ' PassPlayer is lineup 5 or 4, never the handler. If the handler is 4 the
                        ' target is 5 and vice versa; otherwise 5 is chosen 70% of the time.
                        If mWorking.PlayerWithBall = 4 Then
                            PassPlayer = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            PassPlayer = 4
                        Else
                            If RandomRange(1, 100) <= 70 Then
                                PassPlayer = 5
                            Else
                                PassPlayer = 4
                            End If
                        End If

                        ' PassPlayer goes to slot 14, 6 or 7 for BallPosition 1, 2 or 3. In the
                        ' saved layout, whoever occupied that target slot is moved to PassPlayer's
                        ' old slot. Example: player 3 at 14 and player 5 at 9 become
                        ' OffenseTemp(9) = 3 with slot 14 cleared, so player 3 is later seated at
                        ' 9.
                        If mWorking.BallPosition = 1 Then
                            mWorking.OffenseLocation(14) = PassPlayer
                            For k1 = 1 To 16
                                If OffenseTemp(k1) = PassPlayer Then
                                    If OffenseTemp(14) > 0 Then
                                        RedoPlayer = OffenseTemp(14)
                                        OffenseTemp(k1) = RedoPlayer
                                        OffenseTemp(14) = 0
                                    Else
                                        OffenseTemp(k1) = 0
                                    End If
                                End If
                            Next
                        ElseIf mWorking.BallPosition = 2 Then
                            mWorking.OffenseLocation(6) = PassPlayer
                            For k1 = 1 To 16
                                If OffenseTemp(k1) = PassPlayer Then
                                    If OffenseTemp(6) > 0 Then
                                        RedoPlayer = OffenseTemp(6)
                                        OffenseTemp(k1) = RedoPlayer
                                        OffenseTemp(6) = 0
                                    Else
                                        OffenseTemp(k1) = 0
                                    End If
                                End If
                            Next
                        ElseIf mWorking.BallPosition = 3 Then
                            mWorking.OffenseLocation(7) = PassPlayer
                            For k1 = 1 To 16
                                If OffenseTemp(k1) = PassPlayer Then
                                    If OffenseTemp(7) > 0 Then
                                        RedoPlayer = OffenseTemp(7)
                                        OffenseTemp(k1) = RedoPlayer
                                        OffenseTemp(7) = 0
                                    Else
                                        OffenseTemp(k1) = 0
                                    End If
                                End If
                            Next
                        End If

                        ' The three players who are neither handler nor PassPlayer are re-seated
                        ' from their first saved slot. A player with no saved slot gets nothing
                        ' here and is seated by the fallback.
                        k1 = 1
                        Do Until (k1 > 5)
                            If Not (k1 = mWorking.PlayerWithBall) And Not (k1 = PassPlayer) Then

                                For k2 = 1 To 16
                                    If OffenseTemp(k2) = k1 Then

                                        ' With BallPosition 1, a player saved at 10 moves to 8 and
                                        ' one at 11 moves to 9, provided the destination is empty
                                        ' in the saved layout. With BallPosition 2 the shift is 10
                                        ' to 11, and with 3 it is 11 to 10. A moved player's saved
                                        ' entries are zeroed; otherwise the player keeps the saved
                                        ' slot.
                                        If mWorking.BallPosition = 1 Then
                                            If k2 = 10 Then
                                                If OffenseTemp(8) = 0 Then
                                                    mWorking.OffenseLocation(8) = k1
                                                    For k3 = 1 To 16
                                                        If OffenseTemp(k3) = k1 Then OffenseTemp(k3) = 0
                                                    Next
                                                    ' Setting k2 to 16 ends the slot scan, so only the
                                                    ' player's first saved slot is used.
                                                    k2 = 16
                                                Else
                                                    mWorking.OffenseLocation(k2) = k1
                                                    k2 = 16
                                                End If
                                            ElseIf k2 = 11 Then
                                                If OffenseTemp(9) = 0 Then
                                                    mWorking.OffenseLocation(9) = k1
                                                    For k3 = 1 To 16
                                                        If OffenseTemp(k3) = k1 Then OffenseTemp(k3) = 0
                                                    Next
                                                    k2 = 16
                                                Else
                                                    mWorking.OffenseLocation(k2) = k1
                                                    k2 = 16
                                                End If
                                            Else
                                                mWorking.OffenseLocation(k2) = k1
                                                k2 = 16
                                            End If
                                        ElseIf mWorking.BallPosition = 2 Then
                                            If k2 = 10 Then
                                                If OffenseTemp(11) = 0 Then
                                                    mWorking.OffenseLocation(11) = k1
                                                    For k3 = 1 To 16
                                                        If OffenseTemp(k3) = k1 Then OffenseTemp(k3) = 0
                                                    Next
                                                    k2 = 16
                                                Else
                                                    mWorking.OffenseLocation(k2) = k1
                                                    k2 = 16
                                                End If
                                            Else
                                                mWorking.OffenseLocation(k2) = k1
                                                k2 = 16
                                            End If
                                        ElseIf mWorking.BallPosition = 3 Then
                                            If k2 = 11 Then
                                                If OffenseTemp(10) = 0 Then
                                                    mWorking.OffenseLocation(10) = k1
                                                    For k3 = 1 To 16
                                                        If OffenseTemp(k3) = k1 Then OffenseTemp(k3) = 0
                                                    Next
                                                    k2 = 16
                                                Else
                                                    mWorking.OffenseLocation(k2) = k1
                                                    k2 = 16
                                                End If
                                            Else
                                                mWorking.OffenseLocation(k2) = k1
                                                k2 = 16
                                            End If
                                        End If
                                    End If
                                Next k2

                            End If
                            k1 = k1 + 1
                        Loop
                    ' Stage 3 of set -22 either swaps defensive matchups or shifts wing players;
                    ' the comment below refers to HC spots.
                    ElseIf .PlayStage = 3 Then
                        'LOCATION FOR OTHER LOCATIONS (Logic is for when somebody has the ball and we are checking HC spots)
                        If mTeam(mWorking.Defenders).M2MStrat = 2 And mPossession.DefenseSet = 1 Then
                            Swap = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            For k1 = 1 To 5
                                If Not k1 = mWorking.PlayerWithBall Then
                                    For k2 = 1 To 16
                                        If OffenseTemp(k2) = k1 Then
                                            If k2 = 6 Or k2 = 7 Or k2 = 14 Then
                                                mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy = mInGame(mWorking.Possession, k1).DefendedBy
                                                mInGame(mWorking.Possession, k1).DefendedBy = Swap
                                                ' k1 = 5 and k2 = 16 end both For loops once a
                                                ' single swap is made.
                                                k2 = 16 : k1 = 5
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                            ' The set becomes 1 whether or not a swap happened, which also makes
                            ' the man-defense block below run for this call.
                            .OffenseSet = 1
                        Else
                            ' Without that strategy, non-handlers are re-seated from their saved
                            ' slot, and players at 6, 7 or 14 may drop lower.
                            k1 = 1
                            Do Until k1 > 5
                                If k1 <> mWorking.PlayerWithBall Then
                                    k2 = 1
                                    Do Until k2 > 16
                                        If OffenseTemp(k2) = k1 Then
                                            If k2 = 6 Or k2 = 7 Or k2 = 14 Then
                                                ' On a 70% roll the player moves to 16 if it is
                                                ' empty in both layouts and is not BallPosition,
                                                ' else to 15 under the same test. Failing that, a
                                                ' player from 6 goes to 12 and one from 7 goes to
                                                ' 13, each checked only against the saved layout and
                                                ' BallPosition. Otherwise the player stays put.
                                                If RandomRange(1, 100) <= 70 Then
                                                    If OffenseTemp(16) = 0 And mWorking.OffenseLocation(16) = 0 And mWorking.BallPosition <> 16 Then
                                                        mWorking.OffenseLocation(16) = k1
                                                        For k3 = 1 To 16
                                                            If OffenseTemp(k3) = k1 Then OffenseTemp(k3) = 0
                                                        Next
                                                        k2 = 16
                                                    ElseIf OffenseTemp(15) = 0 And mWorking.OffenseLocation(15) = 0 And mWorking.BallPosition <> 15 Then
                                                        mWorking.OffenseLocation(15) = k1
                                                        For k3 = 1 To 16
                                                            If OffenseTemp(k3) = k1 Then OffenseTemp(k3) = 0
                                                        Next
                                                        k2 = 16
                                                    ElseIf k2 = 6 And OffenseTemp(12) = 0 And mWorking.BallPosition <> 12 Then
                                                        mWorking.OffenseLocation(12) = k1
                                                        For k3 = 1 To 16
                                                            If OffenseTemp(k3) = k1 Then OffenseTemp(k3) = 0
                                                        Next
                                                        k2 = 16
                                                    ElseIf k2 = 7 And OffenseTemp(13) = 0 And mWorking.BallPosition <> 13 Then
                                                        mWorking.OffenseLocation(13) = k1
                                                        For k3 = 1 To 16
                                                            If OffenseTemp(k3) = k1 Then OffenseTemp(k3) = 0
                                                        Next
                                                        k2 = 16
                                                    Else
                                                        mWorking.OffenseLocation(k2) = k1
                                                        k2 = 16
                                                    End If
                                                Else
                                                    mWorking.OffenseLocation(k2) = k1
                                                    k2 = 16
                                                End If
                                            Else
                                                mWorking.OffenseLocation(k2) = k1
                                                k2 = 16
                                            End If
                                        End If
                                        ' After k2 = 16 this increment pushes k2 to 17, which ends
                                        ' the Do loop.
                                        k2 = k2 + 1
                                    Loop
                                Else
                                    ' A handler seated at slot 1 moves off it: 65% of the time to
                                    ' 10, falling back to 11, and otherwise in the reverse order.
                                    ' Players are processed 1 to 5, so a lower-numbered teammate
                                    ' already placed on 10 or 11 blocks it. If both are taken the
                                    ' handler stays on 1.
                                    If RandomRange(1, 100) <= 65 Then
                                        If mWorking.OffenseLocation(1) = mWorking.PlayerWithBall Then
                                            If OffenseTemp(10) = 0 And mWorking.OffenseLocation(10) = 0 Then
                                                mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                                OffenseTemp(1) = 0
                                                mWorking.OffenseLocation(1) = 0
                                            ElseIf OffenseTemp(11) = 0 And mWorking.OffenseLocation(11) = 0 Then
                                                mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                                OffenseTemp(1) = 0
                                                mWorking.OffenseLocation(1) = 0
                                            End If
                                        End If
                                    Else
                                        If mWorking.OffenseLocation(1) = mWorking.PlayerWithBall Then
                                            If OffenseTemp(11) = 0 And mWorking.OffenseLocation(11) = 0 Then
                                                mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                                OffenseTemp(1) = 0
                                                mWorking.OffenseLocation(1) = 0
                                            ElseIf OffenseTemp(10) = 0 And mWorking.OffenseLocation(10) = 0 Then
                                                mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                                OffenseTemp(1) = 0
                                                mWorking.OffenseLocation(1) = 0
                                            End If
                                        End If
                                    End If
                                End If
                                k1 = k1 + 1
                            Loop
                        End If
                    End If
                Else '--------------------------------------------------------------------------------
                    '       Remainder of play
                    '-------------------------------------------------------------------------------------
                    mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                    ' For the rest of the play, each non-handler rerolls a location kind and is
                    ' then re-seated relative to their first saved slot. Here a slot counts as
                    ' free only when it is empty in both the new layout and OffenseTemp. Any
                    ' player who moves is zeroed out of OffenseTemp, which frees their old slot
                    ' for players processed later.
                    For k1 = 1 To 16
                        If OffenseTemp(k1) = mWorking.PlayerWithBall Then OffenseTemp(k1) = 0
                    Next
                    j = 1
                    Do Until j > 5
                        If j <> mWorking.PlayerWithBall Then
                            Num1 = RandomRange(1, 100)
                            GoAhead = False
                            ' A paint roll keeps a player already saved at 8 or 9. Their
                            ' OffenseTemp entry is not cleared, so nobody else can take that slot.
                            If Num1 <= fPaint(j) Then
                                k1 = 1
                                Do Until k1 > 16
                                    If OffenseTemp(k1) = j Then
                                        If k1 = 8 Or k1 = 9 Then
                                            mWorking.OffenseLocation(k1) = j
                                        ElseIf k1 = 12 Or k1 = 13 Or k1 = 15 Then
                                            ' From 12, 13 or 15, a fresh roll moves the player to
                                            ' 16 when it is at or below one and a half times the
                                            ' paint share and 16 is empty. Example: with fPaint of
                                            ' 30 the threshold is Int(45) = 45, so a roll of 40
                                            ' moves the player and 46 keeps them.
                                            Num1 = RandomRange(1, 100)
                                            If Num1 <= Int(fPaint(j) * 1.5) And mWorking.OffenseLocation(16) = 0 Then
                                                mWorking.OffenseLocation(16) = j
                                            Else
                                                mWorking.OffenseLocation(k1) = j
                                            End If
                                        ElseIf k1 = 16 Then
                                            ' From 16, a 50/50 roll tries 12 (low roll) or 13
                                            ' (high roll). If the chosen slot is taken in either
                                            ' layout the player stays on 16; the other slot is not
                                            ' tried.
                                            Num1 = RandomRange(1, 100)
                                            If Num1 <= 50 And mWorking.OffenseLocation(12) = 0 And OffenseTemp(12) = 0 Then
                                                mWorking.OffenseLocation(12) = j
                                            ElseIf Num1 > 50 And mWorking.OffenseLocation(13) = 0 And OffenseTemp(13) = 0 Then
                                                mWorking.OffenseLocation(13) = j
                                            Else
                                                mWorking.OffenseLocation(k1) = j
                                            End If
                                        Else
                                            ' From any other saved slot, a paint roll seats the
                                            ' player on the first slot that is empty in both
                                            ' layouts, in the order 12, 13, 15, 8, 9.
                                            k2 = 0
                                            Do While GoAhead = False
                                                k2 = k2 + 1
                                                If k2 = 1 Then
                                                    If mWorking.OffenseLocation(12) = 0 And OffenseTemp(12) = 0 Then
                                                        mWorking.OffenseLocation(12) = j
                                                        For k3 = 1 To 16
                                                            If OffenseTemp(k3) = j Then OffenseTemp(k3) = 0
                                                        Next
                                                        GoAhead = True
                                                    End If
                                                ElseIf k2 = 2 Then
                                                    If mWorking.OffenseLocation(13) = 0 And OffenseTemp(13) = 0 Then
                                                        mWorking.OffenseLocation(13) = j
                                                        For k3 = 1 To 16
                                                            If OffenseTemp(k3) = j Then OffenseTemp(k3) = 0
                                                        Next
                                                        GoAhead = True
                                                    End If
                                                ElseIf k2 = 3 Then
                                                    If mWorking.OffenseLocation(15) = 0 And OffenseTemp(15) = 0 Then
                                                        mWorking.OffenseLocation(15) = j
                                                        For k3 = 1 To 16
                                                            If OffenseTemp(k3) = j Then OffenseTemp(k3) = 0
                                                        Next
                                                        GoAhead = True
                                                    End If
                                                ElseIf k2 = 4 Then
                                                    If mWorking.OffenseLocation(8) = 0 And OffenseTemp(8) = 0 Then
                                                        mWorking.OffenseLocation(8) = j
                                                        For k3 = 1 To 16
                                                            If OffenseTemp(k3) = j Then OffenseTemp(k3) = 0
                                                        Next
                                                        GoAhead = True
                                                    End If
                                                ElseIf k2 = 5 Then
                                                    If mWorking.OffenseLocation(9) = 0 And OffenseTemp(9) = 0 Then
                                                        mWorking.OffenseLocation(9) = j
                                                        For k3 = 1 To 16
                                                            If OffenseTemp(k3) = j Then OffenseTemp(k3) = 0
                                                        Next
                                                        GoAhead = True
                                                    End If
                                                End If
                                            Loop
                                        End If
                                        k1 = 16
                                    End If
                                    k1 = k1 + 1
                                Loop
                            ElseIf Num1 <= fPaint(j) + fMidrange(j) Then
                                k1 = 1
                                Do Until k1 > 16
                                    If OffenseTemp(k1) = j Then
                                        ' And binds tighter than Or in VB, so this test reads as 6
                                        ' to 11, or 14. Players already in that range keep their
                                        ' slot, and GoTo skips the redraw.
                                        If k1 >= 6 And k1 <= 11 Or k1 = 14 Then
                                            mWorking.OffenseLocation(k1) = j
                                            GoTo SkipStack
                                        End If
                                        ' Otherwise the player redraws from 6 to 11 and 14 until a
                                        ' slot is empty in both layouts.
                                        Do While GoAhead = False
                                            k2 = RandomRange(6, 12)
                                            If k2 = 12 Then k2 = 14
                                            If mWorking.OffenseLocation(k2) = 0 And OffenseTemp(k2) = 0 Then
                                                mWorking.OffenseLocation(k2) = j
                                                For k3 = 1 To 16
                                                    If OffenseTemp(k3) = j Then OffenseTemp(k3) = 0
                                                Next
                                                GoAhead = True
                                            End If
                                        Loop
SkipStack:
                                        k1 = 16
                                    End If
                                    k1 = k1 + 1
                                Loop
                            ElseIf Num1 <= fPaint(j) + fMidrange(j) + fCorner(j) Then
                                k1 = 1
                                Do Until k1 > 16
                                    If OffenseTemp(k1) = j Then
                                        ' A corner roll keeps a player already saved at 4 or 5.
                                        ' Otherwise it draws 4 or 5 while either is still free.
                                        ' Once both are taken it draws from 1 to 3, and after nine
                                        ' failed tries from 6 to 11.
                                        If k1 >= 4 And k1 <= 5 Then
                                            mWorking.OffenseLocation(k1) = j
                                        Else
                                            k2 = 0
                                            Do While GoAhead = False
                                                k2 = k2 + 1
                                                If mWorking.OffenseLocation(4) = 0 And OffenseTemp(4) = 0 Or mWorking.OffenseLocation(5) = 0 And OffenseTemp(5) = 0 Then
                                                    k3 = RandomRange(4, 5)
                                                Else
                                                    If k2 < 10 Then
                                                        k3 = RandomRange(1, 3)
                                                    Else
                                                        k3 = RandomRange(6, 11)
                                                    End If
                                                End If
                                                If mWorking.OffenseLocation(k3) = 0 And OffenseTemp(k3) = 0 Then
                                                    mWorking.OffenseLocation(k3) = j
                                                    For k4 = 1 To 16
                                                        If OffenseTemp(k4) = j Then OffenseTemp(k4) = 0
                                                    Next
                                                    GoAhead = True
                                                End If
                                            Loop
                                        End If
                                        k1 = 16
                                    End If
                                    k1 = k1 + 1
                                Loop
                            Else
                                k1 = 1
                                Do Until k1 > 16
                                    If OffenseTemp(k1) = j Then
                                        ' An ATB roll keeps a player already saved at 2 or 3.
                                        ' Otherwise it draws from 1 to 3 while any of them is
                                        ' free. Once all are taken it draws 4 or 5, and after nine
                                        ' failed tries from 6 to 11.
                                        If k1 >= 2 And k1 <= 3 Then
                                            mWorking.OffenseLocation(k1) = j
                                        Else
                                            k2 = 0
                                            Do While GoAhead = False
                                                k2 = k2 + 1
                                                If mWorking.OffenseLocation(1) = 0 And OffenseTemp(1) = 0 Or mWorking.OffenseLocation(2) = 0 And OffenseTemp(2) = 0 Or mWorking.OffenseLocation(3) = 0 And OffenseTemp(3) = 0 Then
                                                    k3 = RandomRange(1, 3)
                                                Else
                                                    If k2 < 10 Then
                                                        k3 = RandomRange(4, 5)
                                                    Else
                                                        k3 = RandomRange(6, 11)
                                                    End If
                                                End If
                                                If mWorking.OffenseLocation(k3) = 0 And OffenseTemp(k3) = 0 Then
                                                    mWorking.OffenseLocation(k3) = j
                                                    For k4 = 1 To 16
                                                        If OffenseTemp(k4) = j Then OffenseTemp(k4) = 0
                                                    Next
                                                    GoAhead = True
                                                End If
                                            Loop
                                        End If
                                        k1 = 16
                                    End If
                                    k1 = k1 + 1
                                Loop
                            End If
                        End If
                        j = j + 1
                    Loop
                End If
            ' Set 7 at stage 2 keeps the layout preserved by the opening loop, so nothing is
            ' placed. At other stages, the lineup index whose PlayerID matches PlayerCalled(1)
            ' goes to slot 1.
            ElseIf .OffenseSet = 7 Then
                '--------------------------------------------------------------------------------
                '         POSSESSION ON 2 PICK
                '--------------------------------------------------------------------------------
                If mPossession.PlayStage <> 2 Then
                    For j = 1 To 5
                        If mInGame(mWorking.Possession, j).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                            mWorking.OffenseLocation(1) = j
                        End If
                    Next
                    ' The player matching PlayerCalled(2) rolls against the raw location ratings,
                    ' not the normalized shares, because the shares are only filled for sets up to
                    ' 6. Paint draws among 8, 9, 12, 13 and 15; paint plus midrange draws among 6,
                    ' 7, 10, 11 and 14; anything else draws from 2 to 5. Each draw repeats until
                    ' the slot is empty.
                    For j = 1 To 5
                        If mInGame(mWorking.Possession, j).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            Num1 = RandomRange(1, 100)
                            GoAhead = False
                            If Num1 <= mInGame(mWorking.Possession, j).Rating_LocPaint Then
                                Do Until GoAhead = True
                                    k2 = RandomRange(1, 5)
                                    If k2 = 1 Then
                                        k2 = 8
                                    ElseIf k2 = 2 Then
                                        k2 = 9
                                    ElseIf k2 = 3 Then
                                        k2 = 12
                                    ElseIf k2 = 4 Then
                                        k2 = 13
                                    ElseIf k2 = 5 Then
                                        k2 = 15
                                    End If
                                    If mWorking.OffenseLocation(k2) = 0 Then
                                        mWorking.OffenseLocation(k2) = j
                                        GoAhead = True
                                    End If
                                Loop
                            ElseIf Num1 <= mInGame(mWorking.Possession, j).Rating_LocPaint + mInGame(mWorking.Possession, j).Rating_LocMidrange Then
                                Do Until GoAhead = True
                                    k2 = RandomRange(1, 5)
                                    If k2 = 1 Then
                                        k2 = 6
                                    ElseIf k2 = 2 Then
                                        k2 = 7
                                    ElseIf k2 = 3 Then
                                        k2 = 10
                                    ElseIf k2 = 4 Then
                                        k2 = 11
                                    ElseIf k2 = 5 Then
                                        k2 = 14
                                    End If
                                    If mWorking.OffenseLocation(k2) = 0 Then
                                        mWorking.OffenseLocation(k2) = j
                                        GoAhead = True
                                    End If
                                Loop
                            Else
                                Do Until GoAhead = True
                                    k2 = RandomRange(2, 5)
                                    If mWorking.OffenseLocation(k2) = 0 Then
                                        mWorking.OffenseLocation(k2) = j
                                        GoAhead = True
                                    End If
                                Loop
                            End If
                        End If
                    Next j

                    ' Every other player rolls the same way against raw ratings, but over broader
                    ' ranges: RandomRange(8, 14) for paint, (2, 9) for midrange and (2, 5)
                    ' otherwise.
                    For j = 1 To 5
                        If Not mInGame(mWorking.Possession, j).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) And Not mInGame(mWorking.Possession, j).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            Num1 = RandomRange(1, 100)
                            GoAhead = False
                            If Num1 <= mInGame(mWorking.Possession, j).Rating_LocPaint Then
                                Do Until GoAhead = True
                                    k2 = RandomRange(8, 14)
                                    If mWorking.OffenseLocation(k2) = 0 Then
                                        mWorking.OffenseLocation(k2) = j
                                        GoAhead = True
                                    End If
                                Loop
                            ElseIf Num1 <= mInGame(mWorking.Possession, j).Rating_LocPaint + mInGame(mWorking.Possession, j).Rating_LocMidrange Then
                                Do Until GoAhead = True
                                    k2 = RandomRange(2, 9)
                                    If mWorking.OffenseLocation(k2) = 0 Then
                                        mWorking.OffenseLocation(k2) = j
                                        GoAhead = True
                                    End If
                                Loop
                            Else
                                Do Until GoAhead = True
                                    k2 = RandomRange(2, 5)
                                    If mWorking.OffenseLocation(k2) = 0 Then
                                        mWorking.OffenseLocation(k2) = j
                                        GoAhead = True
                                    End If
                                Loop
                            End If
                        End If
                    Next j
                End If
            ' Set 8 puts PlayerCalled(1) on slot 6 and PlayerCalled(2) on slot 10. BallPosition is
            ' set to 6 here, but the scan after the fallback overrides it with wherever
            ' PlayerWithBall actually stands.
            ElseIf .OffenseSet = 8 Then
                If mPossession.PlayStage <> 2 Then
                    For j = 1 To 5
                        If mInGame(mWorking.Possession, j).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                            mWorking.OffenseLocation(6) = j
                            mWorking.BallPosition = 6
                        End If
                        If mInGame(mWorking.Possession, j).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            mWorking.OffenseLocation(10) = j
                        End If
                    Next
                    ' Non-called players go to fixed slots by lineup index: 1 to 3, 2 to 5, 3 to
                    ' 7, 4 to 11 and 5 to 13. None of these slots is 6 or 10, so the called
                    ' players are never overwritten.
                    For j = 1 To 5
                        If Not mInGame(mWorking.Possession, j).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) And Not mInGame(mWorking.Possession, j).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            If j = 1 Then
                                mWorking.OffenseLocation(3) = 1
                            ElseIf j = 2 Then
                                mWorking.OffenseLocation(5) = 2
                            ElseIf j = 3 Then
                                mWorking.OffenseLocation(7) = 3
                            ElseIf j = 4 Then
                                mWorking.OffenseLocation(11) = 4
                            ElseIf j = 5 Then
                                mWorking.OffenseLocation(13) = 5
                            End If
                        End If
                    Next
                End If
            ' Set 9 puts PlayerCalled(1) on slot 1 and PlayerCalled(2) on 2 or 3. The fixed slots
            ' for the others (1 to 4, 2 to 5, 3 to 7, 4 to 14, 5 to 13) avoid slots 1 to 3.
            ElseIf .OffenseSet = 9 Then
                If mPossession.PlayStage <> 2 Then
                    For j = 1 To 5
                        If mInGame(mWorking.Possession, j).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                            mWorking.OffenseLocation(1) = j
                        End If
                        If mInGame(mWorking.Possession, j).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            k2 = RandomRange(2, 3)
                            mWorking.OffenseLocation(k2) = j
                        End If
                    Next
                    For j = 1 To 5
                        If Not mInGame(mWorking.Possession, j).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) And Not mInGame(mWorking.Possession, j).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            If j = 1 Then
                                mWorking.OffenseLocation(4) = 1
                            ElseIf j = 2 Then
                                mWorking.OffenseLocation(5) = 2
                            ElseIf j = 3 Then
                                mWorking.OffenseLocation(7) = 3
                            ElseIf j = 4 Then
                                mWorking.OffenseLocation(14) = 4
                            ElseIf j = 5 Then
                                mWorking.OffenseLocation(13) = 5
                            End If
                        End If
                    Next
                End If
            ElseIf mPossession.OffenseSet = 99 Then
                ' PlayerAction and PlayLocation are indexed by PlayStage. A value of -1 ends the
                ' script: the set drops to 0 and the saved layout is copied back as is, which is
                ' all empty when PlayStage is below 2. Otherwise lineup k1 is seated at
                ' PlayLocation(stage, k1).
                If PlayerAction(mPossession.PlayStage) = -1 Then
                    mPossession.OffenseSet = 0
                    For k1 = 1 To 16
                        mWorking.OffenseLocation(k1) = OffenseTemp(k1)
                    Next
                Else
                    For k1 = 1 To 5
                        mWorking.OffenseLocation(PlayLocation(mPossession.PlayStage, k1)) = k1
                    Next
                End If
            End If

            '---------------------------------------
            '              TEMP CHECK OFFENSE
            '---------------------------------------

            For j = 1 To 5
                ' Makes sure each lineup index 1 to 5 holds a slot. Anyone not yet seated, such as
                ' a player with no saved slot or those skipped by the stage-3 defender swap, gets
                ' a slot drawn from RandomRange(6, 15), redrawn until empty.
                GoAhead = False
                For k8 = 1 To 16
                    If mWorking.OffenseLocation(k8) = j Then
                        GoAhead = True
                        k8 = 16
                    End If
                Next k8
                If GoAhead = False Then
                    Do Until GoAhead = True
                        k3 = RandomRange(6, 15)
                        If mWorking.OffenseLocation(k3) = 0 Then
                            mWorking.OffenseLocation(k3) = j
                            GoAhead = True
                        End If
                    Loop
                End If
            Next j

            ' BallPosition becomes the highest-numbered slot holding PlayerWithBall. If the
            ' handler is in no slot, it keeps its previous value.
            For k1 = 1 To 16
                If mWorking.PlayerWithBall = mWorking.OffenseLocation(k1) Then
                    mWorking.BallPosition = k1
                End If
            Next

            '   DEFENSIVE SET
            If mPossession.DefenseSet = 1 Then
                ' Man defense is rewritten except for sets above 6 other than 99 at stage 2; for
                ' sets 7 to 9 that leaves the defense kept by the opening loop. Each occupied slot
                ' gets the DefendedBy of the attacker standing there.
                If mPossession.OffenseSet <= 6 Or (mPossession.OffenseSet > 6 And mPossession.PlayStage <> 2) Or mPossession.OffenseSet = 99 Then
                    For k1 = 1 To 16
                        If mWorking.OffenseLocation(k1) > 0 Then
                            mWorking.DefenseLocation(k1) = mInGame(mWorking.Possession, mWorking.OffenseLocation(k1)).DefendedBy
                        End If
                    Next k1
                    ' CheckForDoubleTeam is called only in this branch, after all the man
                    ' assignments have been written.
                    CheckForDoubleTeam()
                End If
            ElseIf mPossession.DefenseSet = 2 Then ' ZONE
                ' Zone clears both defense arrays and seats defenders 1 to 5 from a table keyed on
                ' BallPosition. Positions 1 to 5 each have their own layout; any other even
                ' position uses one layout and any other odd position another. For example,
                ' BallPosition 8 gives slots 14, 6, 15, 8 and 12.
                For k1 = 1 To 16
                    mWorking.DefenseLocation(k1) = 0
                    mWorking.DefenseLocation2(k1) = 0
                Next k1
                If mWorking.BallPosition = 1 Then
                    mWorking.DefenseLocation(11) = 1
                    mWorking.DefenseLocation(10) = 2
                    mWorking.DefenseLocation(13) = 3
                    mWorking.DefenseLocation(12) = 4
                    mWorking.DefenseLocation(15) = 5
                ElseIf mWorking.BallPosition = 2 Then
                    mWorking.DefenseLocation(10) = 1
                    mWorking.DefenseLocation(2) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(8) = 4
                    mWorking.DefenseLocation(12) = 5
                ElseIf mWorking.BallPosition = 3 Then
                    mWorking.DefenseLocation(3) = 1
                    mWorking.DefenseLocation(11) = 2
                    mWorking.DefenseLocation(9) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(13) = 5
                ElseIf mWorking.BallPosition = 4 Then
                    mWorking.DefenseLocation(10) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(4) = 4
                    mWorking.DefenseLocation(12) = 5
                ElseIf mWorking.BallPosition = 5 Then
                    mWorking.DefenseLocation(7) = 1
                    mWorking.DefenseLocation(11) = 2
                    mWorking.DefenseLocation(5) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(13) = 5
                ElseIf mWorking.BallPosition Mod 2 <> 1 Then
                    mWorking.DefenseLocation(14) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(8) = 4
                    mWorking.DefenseLocation(12) = 5
                Else
                    mWorking.DefenseLocation(7) = 1
                    mWorking.DefenseLocation(14) = 2
                    mWorking.DefenseLocation(9) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(13) = 5
                End If
            End If

            ' Any defender index 1 to 5 still absent is mirrored onto every slot held by the
            ' attacker with the same index. A zone always seats all five, so this only acts for
            ' man defense or other DefenseSet values.
            For k1 = 1 To 5
                GoAhead = False
                For k8 = 1 To 16
                    If mWorking.DefenseLocation(k8) = k1 Then
                        GoAhead = True
                        k8 = 16
                    End If
                Next k8
                If GoAhead = False Then
                    For k8 = 1 To 16
                        If mWorking.OffenseLocation(k8) = k1 Then
                            mWorking.DefenseLocation(k8) = k1
                        End If
                    Next k8
                End If
            Next k1

            ' Only when FastForward is False is sMoveType set to "HC" and MoveLoop called; a
            ' fast-forwarded call ends with the layout written but no MoveLoop.
            If FastForward = False Then
                sMoveType = "HC"
                MoveLoop()
            End If
        End With
    End Sub
End Class
