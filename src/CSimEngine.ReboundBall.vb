' Resolves a rebound after a missed shot or free throw. Strong rebounders first drift from their
' court slots toward deeper slots. Each player then gets a weight from their rebounding rating,
' the slot they occupy and the ball's slot, and the coaches' crash settings boost one side. A
' weighted random draw picks the team and then the player, the ball moves to that player's slot,
' and a small random chance turns the play into a dead-ball team rebound. All state lives in the
' shared mWorking, mPossession, mInGame, mInGameStats and mCoach members, with index 0 for the
' home side and 1 for the away side, and every path leaves mPossession.PlayFlag set to say whether
' play continues or a putback shot is carried out.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite

Partial Public Class CSimEngine
    ''' <summary>
    ''' Result of the preceding shot as a string; when it is "Block" or "Block2" an offensive
    ''' rebound makes no shot-clock call at all, while a defensive rebound still resets the clock.
    ''' </summary>
    Private sShotResult As String
    ''' <summary>
    ''' Cleared on every live-ball rebound and set True only when an offensive rebound in slot 12,
    ''' 13, 15 or 16 queues an immediate shot.
    ''' </summary>
    Private bPutback As Boolean


    ''' <summary>
    ''' Coach settings indexed like the teams (0 home, 1 away); CrashOffReb and CrashDefReb boost
    ''' the rebound weights of whichever side has the larger setting, and they also serve as
    ''' out-of-ten odds for players crashing after an offensive rebound.
    ''' </summary>
    Dim mCoach() As typCoach

    ''' <summary>
    ''' Assumes mWorking.Possession and mWorking.Defenders hold opposite team indexes and that the
    ''' location arrays map court slots 1 to 16 to player slots 1 to 5, with 0 meaning an empty
    ''' court slot.
    ''' </summary>
    Private Sub ReboundBall()
        Dim iTemp As Integer, iTotal As Integer, iWhoGets As Integer
        Dim iHomeTotal As Integer, iAwayTotal As Integer, iRebInt As Integer
        ' Indexed 1 to 5 by player slot; index 0 is never used.
        Dim iHome(5) As Integer, iAway(5) As Integer
        Dim iHomeSum As Integer, iAwaySum As Integer
        Dim sReboundTeam As String, sRebType As String
        Dim lMin As Integer, sPlay As String
        Dim tDeadball As Boolean
        Dim sReason As String
        iHomeSum = 0
        iAwaySum = 0
        For iTemp = 1 To 5
            iHome(iTemp) = 0
            iAway(iTemp) = 0
        Next
        iTotal = 0
        iRebInt = 0
        ' Cleared before anything else, so every path out of this method leaves no scored basket
        ' and no pending assist.
        mWorking.BasketScored = False
        mWorking.PotentialAssistBy = 0
        sReboundTeam = ""
        sRebType = ""
        sReason = ""
        For iTemp = 1 To 5
            ' A defender drifts only when DReb reaches Position*5+60, so position 1 needs 65 and
            ' position 4 needs 80; higher Position values demand a higher rating.
            If mInGame(mWorking.Defenders, iTemp).Rating_DReb >= (mInGame(mWorking.Defenders, iTemp).Position * 5) + 60 Then
                ' Each move goes to a fixed deeper slot only if that slot is empty (1→14, 2→6,
                ' 3→7, 4→8, 5→9, 6→10, 7→11, 8→12, 9→13, 10 and 11→15). Because the scan keeps
                ' climbing after a move, the player is met again in the new slot and can move
                ' again: a defender starting in 2, with 6, 10 and 15 empty, ends up in 15.
                For iRebInt = 1 To 11
                    If mWorking.DefenseLocation(iRebInt) = iTemp Then
                        If iRebInt = 1 And mWorking.DefenseLocation(14) = 0 Then
                            mWorking.DefenseLocation(iRebInt) = 0
                            mWorking.DefenseLocation(14) = iTemp
                        ElseIf iRebInt = 2 And mWorking.DefenseLocation(6) = 0 Then
                            mWorking.DefenseLocation(iRebInt) = 0
                            mWorking.DefenseLocation(6) = iTemp
                        ElseIf iRebInt = 3 And mWorking.DefenseLocation(7) = 0 Then
                            mWorking.DefenseLocation(iRebInt) = 0
                            mWorking.DefenseLocation(7) = iTemp
                        ElseIf iRebInt = 4 And mWorking.DefenseLocation(8) = 0 Then
                            mWorking.DefenseLocation(iRebInt) = 0
                            mWorking.DefenseLocation(8) = iTemp
                        ElseIf iRebInt = 5 And mWorking.DefenseLocation(9) = 0 Then
                            mWorking.DefenseLocation(iRebInt) = 0
                            mWorking.DefenseLocation(9) = iTemp
                        ElseIf iRebInt = 6 And mWorking.DefenseLocation(10) = 0 Then
                            mWorking.DefenseLocation(iRebInt) = 0
                            mWorking.DefenseLocation(10) = iTemp
                        ElseIf iRebInt = 7 And mWorking.DefenseLocation(11) = 0 Then
                            mWorking.DefenseLocation(iRebInt) = 0
                            mWorking.DefenseLocation(11) = iTemp
                        ElseIf iRebInt = 8 And mWorking.DefenseLocation(12) = 0 Then
                            mWorking.DefenseLocation(iRebInt) = 0
                            mWorking.DefenseLocation(12) = iTemp
                        ElseIf iRebInt = 9 And mWorking.DefenseLocation(13) = 0 Then
                            mWorking.DefenseLocation(iRebInt) = 0
                            mWorking.DefenseLocation(13) = iTemp
                        ElseIf iRebInt = 10 And mWorking.DefenseLocation(15) = 0 Then
                            mWorking.DefenseLocation(iRebInt) = 0
                            mWorking.DefenseLocation(15) = iTemp
                        ElseIf iRebInt = 11 And mWorking.DefenseLocation(15) = 0 Then
                            mWorking.DefenseLocation(iRebInt) = 0
                            mWorking.DefenseLocation(15) = iTemp
                        End If
                    End If
                Next
            End If
            ' Offensive players drift by the same slot map, but the bar is a flat OReb of 90
            ' whatever their position.
            If mInGame(mWorking.Possession, iTemp).Rating_OReb >= 90 Then
                For iRebInt = 1 To 11
                    If mWorking.OffenseLocation(iRebInt) = iTemp Then
                        If iRebInt = 1 And mWorking.OffenseLocation(14) = 0 Then
                            mWorking.OffenseLocation(iRebInt) = 0
                            mWorking.OffenseLocation(14) = iTemp
                        ElseIf iRebInt = 2 And mWorking.OffenseLocation(6) = 0 Then
                            mWorking.OffenseLocation(iRebInt) = 0
                            mWorking.OffenseLocation(6) = iTemp
                        ElseIf iRebInt = 3 And mWorking.OffenseLocation(7) = 0 Then
                            mWorking.OffenseLocation(iRebInt) = 0
                            mWorking.OffenseLocation(7) = iTemp
                        ElseIf iRebInt = 4 And mWorking.OffenseLocation(8) = 0 Then
                            mWorking.OffenseLocation(iRebInt) = 0
                            mWorking.OffenseLocation(8) = iTemp
                        ElseIf iRebInt = 5 And mWorking.OffenseLocation(9) = 0 Then
                            mWorking.OffenseLocation(iRebInt) = 0
                            mWorking.OffenseLocation(9) = iTemp
                        ElseIf iRebInt = 6 And mWorking.OffenseLocation(10) = 0 Then
                            mWorking.OffenseLocation(iRebInt) = 0
                            mWorking.OffenseLocation(10) = iTemp
                        ElseIf iRebInt = 7 And mWorking.OffenseLocation(11) = 0 Then
                            mWorking.OffenseLocation(iRebInt) = 0
                            mWorking.OffenseLocation(11) = iTemp
                        ElseIf iRebInt = 8 And mWorking.OffenseLocation(12) = 0 Then
                            mWorking.OffenseLocation(iRebInt) = 0
                            mWorking.OffenseLocation(12) = iTemp
                        ElseIf iRebInt = 9 And mWorking.OffenseLocation(13) = 0 Then
                            mWorking.OffenseLocation(iRebInt) = 0
                            mWorking.OffenseLocation(13) = iTemp
                        ElseIf iRebInt = 10 And mWorking.OffenseLocation(15) = 0 Then
                            mWorking.OffenseLocation(iRebInt) = 0
                            mWorking.OffenseLocation(15) = iTemp
                        ElseIf iRebInt = 11 And mWorking.OffenseLocation(15) = 0 Then
                            mWorking.OffenseLocation(iRebInt) = 0
                            mWorking.OffenseLocation(15) = iTemp
                        End If
                    End If
                Next
            End If
        Next

        'Calculate Rebound Chance
        For iTemp = 1 To 5
            ' Possession 0 means the home side is shooting, so home weights come from the
            ' shooters' OReb and away weights from the defenders' DReb; the Possession 1 branch
            ' mirrors this with the arrays swapped.
            If mWorking.Possession = 0 Then
                ' Ball in slot 12, 13, 15 or 16. Weights are set in four bands of ball slot: this
                ' one, then 10/11/14, then 6 to 9, then 0 to 5.
                If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                    ' Finds the player's first occupied slot. Setting iRebInt to 16 makes Next
                    ' step past the bound, so only that slot counts, and a player found in no slot
                    ' keeps weight 0.
                    For iRebInt = 1 To 16
                        If mWorking.OffenseLocation(iRebInt) = iTemp Then
                            If iRebInt = 16 And mWorking.BallPosition = 16 Then
                                ' The full OReb goes only to a slot-16 player with the ball also
                                ' in 16. Elsewhere near the basket it is divided by 2.3, so OReb
                                ' 69 gives Int(69/2.3)=30.
                                iHome(iTemp) = Int(mInGame(mWorking.Possession, iTemp).Rating_OReb * 1)
                            ElseIf iRebInt = 12 Or iRebInt = 13 Or iRebInt > 14 Then
                                iHome(iTemp) = Int(mInGame(mWorking.Possession, iTemp).Rating_OReb / 2.3)
                            Else : iHome(iTemp) = 0
                            End If
                            ' Player slot 1 is cut to three quarters in this band only: a weight
                            ' of 30 becomes Int(22.5)=22.
                            If iTemp = 1 Then
                                iHome(iTemp) = Int(iHome(iTemp) * 0.75)
                            End If
                            iRebInt = 16
                        End If
                    Next
                    For iRebInt = 1 To 16
                        ' Defenders match on either DefenseLocation or DefenseLocation2, and the
                        ' first matching slot decides.
                        If mWorking.DefenseLocation(iRebInt) = iTemp Or mWorking.DefenseLocation2(iRebInt) = iTemp Then
                            If iRebInt = 16 And mWorking.BallPosition = 16 Then
                                iAway(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb * 1)
                            ElseIf iRebInt >= 10 Then
                                ' Any defender in slot 10 or deeper keeps the full DReb in this
                                ' band, while slots below 10 give nothing.
                                iAway(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb)
                            Else : iAway(iTemp) = 0
                            End If
                            If iTemp = 1 Then
                                iAway(iTemp) = Int(iAway(iTemp) * 0.75)
                            End If
                            iRebInt = 16
                        End If
                    Next
                ElseIf mWorking.BallPosition >= 10 Then
                    ' Ball in slot 10, 11 or 14, since the earlier test already took 12, 13, 15
                    ' and 16.
                    For iRebInt = 1 To 16
                        If mWorking.OffenseLocation(iRebInt) = iTemp Then
                            ' Offense counts only from slots 12, 13, 15 and 16, while every
                            ' defender in slot 6 or higher counts at full DReb.
                            If iRebInt >= 12 And iRebInt <> 14 Then
                                iHome(iTemp) = Int(mInGame(mWorking.Possession, iTemp).Rating_OReb / 2.3)
                            Else : iHome(iTemp) = 0
                            End If
                            iRebInt = 16
                        End If
                    Next
                    For iRebInt = 1 To 16
                        If mWorking.DefenseLocation(iRebInt) = iTemp Or mWorking.DefenseLocation2(iRebInt) = iTemp Then
                            If iRebInt >= 6 Then
                                iAway(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb)
                            Else : iAway(iTemp) = 0
                            End If
                            iRebInt = 16
                        End If
                    Next
                ElseIf mWorking.BallPosition > 5 Then
                    ' Ball in slots 6 to 9: any player in slot 6 or higher counts, offense at
                    ' OReb/2.3 and defense at full DReb.
                    For iRebInt = 1 To 16
                        If mWorking.OffenseLocation(iRebInt) = iTemp Then
                            If iRebInt > 5 Then
                                iHome(iTemp) = Int(mInGame(mWorking.Possession, iTemp).Rating_OReb / 2.3)
                            Else : iHome(iTemp) = 0
                            End If
                            iRebInt = 16
                        End If
                    Next
                    For iRebInt = 1 To 16
                        If mWorking.DefenseLocation(iRebInt) = iTemp Or mWorking.DefenseLocation2(iRebInt) = iTemp Then
                            If iRebInt > 5 Then
                                iAway(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb)
                            Else : iAway(iTemp) = 0
                            End If
                            iRebInt = 16
                        End If
                    Next
                Else
                    ' Ball in slots 0 to 5. Offense gets OReb/1.2 in slots 12 and 13 (OReb 60
                    ' gives 50), OReb/2.3 in 6 to 11 and 14, and nothing in 1 to 5, 15 or 16.
                    For iRebInt = 1 To 16
                        If mWorking.OffenseLocation(iRebInt) = iTemp Then
                            If (iRebInt > 5 And iRebInt < 12) Or iRebInt = 14 Then
                                iHome(iTemp) = Int(mInGame(mWorking.Possession, iTemp).Rating_OReb / 2.3)
                            ElseIf iRebInt = 12 Or iRebInt = 13 Then
                                iHome(iTemp) = Int(mInGame(mWorking.Possession, iTemp).Rating_OReb / 1.2)
                            Else : iHome(iTemp) = 0
                            End If
                            iRebInt = 16
                        End If
                    Next
                    For iRebInt = 1 To 16
                        If mWorking.DefenseLocation(iRebInt) = iTemp Or mWorking.DefenseLocation2(iRebInt) = iTemp Then
                            ' Defenders count in every slot here: full DReb in 6 to 11 and 14,
                            ' DReb/1.25 in 1 to 5 (80 gives 64), and DReb/1.1 in 12, 13, 15 and 16
                            ' (80 gives 72).
                            If iRebInt > 5 And iRebInt <> 12 And iRebInt <> 13 And iRebInt <> 15 And iRebInt <> 16 Then
                                iAway(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb)
                            ElseIf iRebInt <= 5 Then
                                iAway(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb / 1.25)
                            Else : iAway(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb / 1.1)
                            End If
                            iRebInt = 16
                        End If
                    Next
                End If
            ElseIf mWorking.Possession = 1 Then
                ' Same bands, factors and slot-1 cut as the Possession 0 branch, but away weights
                ' come from the shooting team's OReb and home weights from the defenders' DReb.
                If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                    For iRebInt = 1 To 16
                        If mWorking.OffenseLocation(iRebInt) = iTemp Then
                            If iRebInt = 16 And mWorking.BallPosition = 16 Then
                                iAway(iTemp) = Int(mInGame(mWorking.Possession, iTemp).Rating_OReb * 1)
                            ElseIf iRebInt = 12 Or iRebInt = 13 Or iRebInt > 14 Then
                                iAway(iTemp) = Int(mInGame(mWorking.Possession, iTemp).Rating_OReb / 2.3)
                            Else : iAway(iTemp) = 0
                            End If
                            If iTemp = 1 Then
                                iAway(iTemp) = Int(iAway(iTemp) * 0.75)
                            End If
                            iRebInt = 16
                        End If
                    Next
                    For iRebInt = 1 To 16
                        If mWorking.DefenseLocation(iRebInt) = iTemp Or mWorking.DefenseLocation2(iRebInt) = iTemp Then
                            If iRebInt = 16 And mWorking.BallPosition = 16 Then
                                iHome(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb * 1)
                            ElseIf iRebInt >= 10 Then
                                iHome(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb)
                            Else : iHome(iTemp) = 0
                            End If
                            If iTemp = 1 Then
                                iHome(iTemp) = Int(iHome(iTemp) * 0.75)
                            End If
                            iRebInt = 16
                        End If
                    Next
                ElseIf mWorking.BallPosition >= 10 Then
                    For iRebInt = 1 To 16
                        If mWorking.OffenseLocation(iRebInt) = iTemp Then
                            If iRebInt >= 12 And iRebInt <> 14 Then
                                iAway(iTemp) = Int(mInGame(mWorking.Possession, iTemp).Rating_OReb / 2.3)
                            Else : iAway(iTemp) = 0
                            End If
                            iRebInt = 16
                        End If
                    Next
                    For iRebInt = 1 To 16
                        If mWorking.DefenseLocation(iRebInt) = iTemp Or mWorking.DefenseLocation2(iRebInt) = iTemp Then
                            If iRebInt >= 6 Then
                                iHome(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb)
                            Else : iHome(iTemp) = 0
                            End If
                            iRebInt = 16
                        End If
                    Next
                ElseIf mWorking.BallPosition > 5 Then
                    For iRebInt = 1 To 16
                        If mWorking.OffenseLocation(iRebInt) = iTemp Then
                            If iRebInt > 5 Then
                                iAway(iTemp) = Int(mInGame(mWorking.Possession, iTemp).Rating_OReb / 2.3)
                            Else : iAway(iTemp) = 0
                            End If
                            iRebInt = 16
                        End If
                    Next
                    For iRebInt = 1 To 16
                        If mWorking.DefenseLocation(iRebInt) = iTemp Or mWorking.DefenseLocation2(iRebInt) = iTemp Then
                            If iRebInt > 5 Then
                                iHome(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb)
                            Else : iHome(iTemp) = 0
                            End If
                            iRebInt = 16
                        End If
                    Next
                Else
                    For iRebInt = 1 To 16
                        If mWorking.OffenseLocation(iRebInt) = iTemp Then
                            If (iRebInt > 5 And iRebInt < 12) Or iRebInt = 14 Then
                                iAway(iTemp) = Int(mInGame(mWorking.Possession, iTemp).Rating_OReb / 2.3)
                            ElseIf iRebInt = 12 Or iRebInt = 13 Then
                                iAway(iTemp) = Int(mInGame(mWorking.Possession, iTemp).Rating_OReb / 1.2)
                            Else : iAway(iTemp) = 0
                            End If
                            iRebInt = 16
                        End If
                    Next
                    For iRebInt = 1 To 16
                        If mWorking.DefenseLocation(iRebInt) = iTemp Or mWorking.DefenseLocation2(iRebInt) = iTemp Then
                            If iRebInt > 5 And iRebInt <> 12 And iRebInt <> 13 And iRebInt <> 15 And iRebInt <> 16 Then
                                iHome(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb)
                            ElseIf iRebInt <= 5 Then
                                iHome(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb / 1.25)
                            Else : iHome(iTemp) = Int(mInGame(mWorking.Defenders, iTemp).Rating_DReb / 1.1)
                            End If
                            iRebInt = 16
                        End If
                    Next
                End If
            End If
        Next

        'Apply team rating adjustment factors
        If mWorking.Possession = 0 Then
            ' Only the side with the larger crash setting is boosted, by 5% per point of
            ' difference. CrashDefReb 7 against CrashOffReb 3 lifts an away weight of 50 by
            ' Int(4*5/100*50)=10, to 60; equal settings change nothing.
            If mCoach(1).CrashDefReb > mCoach(0).CrashOffReb Then
                For iTemp = 1 To 5
                    iAway(iTemp) = iAway(iTemp) + Int((mCoach(1).CrashDefReb - mCoach(0).CrashOffReb) * 5 / 100 * iAway(iTemp))
                Next
            ElseIf mCoach(0).CrashOffReb > mCoach(1).CrashDefReb Then
                For iTemp = 1 To 5
                    iHome(iTemp) = iHome(iTemp) + Int((mCoach(0).CrashOffReb - mCoach(1).CrashDefReb) * 5 / 100 * iHome(iTemp))
                Next
            End If
        Else
            ' Away side shooting: the home CrashDefReb is set against the away CrashOffReb, using
            ' the same 5% per point rule.
            If mCoach(0).CrashDefReb > mCoach(1).CrashOffReb Then
                For iTemp = 1 To 5
                    iHome(iTemp) = iHome(iTemp) + Int((mCoach(0).CrashDefReb - mCoach(1).CrashOffReb) * 5 / 100 * iHome(iTemp))
                Next
            ElseIf mCoach(1).CrashOffReb > mCoach(0).CrashDefReb Then
                For iTemp = 1 To 5
                    iAway(iTemp) = iAway(iTemp) + Int((mCoach(1).CrashOffReb - mCoach(0).CrashDefReb) * 5 / 100 * iAway(iTemp))
                Next
            End If
        End If

        ' These sums feed both random draws; a player whose slot search failed adds 0.
        For iTemp = 1 To 5
            iHomeSum = iHomeSum + iHome(iTemp)
            iAwaySum = iAwaySum + iAway(iTemp)
        Next
        iTotal = iHomeSum + iAwaySum
        ' One roll decides the team. With a home sum of 120 and an away sum of 180, rolls 1 to 120
        ' go home and 121 to 300 go away. The rebound is offensive when the winning side is the
        ' one in possession.
        iRebInt = RandomRange(1, iTotal)
        If iRebInt <= iHomeSum Then
            sReboundTeam = "Home"
            If mWorking.Possession = 0 Then
                sRebType = "Offensive"
            Else : sRebType = "Defensive"
            End If
        ElseIf iRebInt > iHomeSum Then
            sReboundTeam = "Away"
            If mWorking.Possession = 1 Then
                sRebType = "Offensive"
            Else : sRebType = "Defensive"
            End If
        End If

        'Identify the rebounder
        If sReboundTeam = "Home" Then
            ' A second roll over the winning side's sum walks the cumulative weights. With weights
            ' 10, 20, 0, 30, 40 a roll of 25 gives player 2. The final Else takes everything past
            ' the first four, and a zero-weight player is never picked.
            iWhoGets = RandomRange(1, iHomeSum)
            If iWhoGets <= iHome(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf iWhoGets > iHome(1) And iWhoGets <= iHome(1) + iHome(2) Then
                mWorking.PlayerWithBall = 2
            ElseIf iWhoGets > iHome(1) + iHome(2) And iWhoGets <= iHome(1) + iHome(2) + iHome(3) Then
                mWorking.PlayerWithBall = 3
            ElseIf iWhoGets > iHome(1) + iHome(2) + iHome(3) And iWhoGets <= iHome(1) + iHome(2) + iHome(3) + iHome(4) Then
                mWorking.PlayerWithBall = 4
            Else : mWorking.PlayerWithBall = 5
            End If
        ElseIf sReboundTeam = "Away" Then
            ' Same cumulative walk over the away weights.
            iWhoGets = RandomRange(1, iAwaySum)
            If iWhoGets <= iAway(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf iWhoGets > iAway(1) And iWhoGets <= iAway(1) + iAway(2) Then
                mWorking.PlayerWithBall = 2
            ElseIf iWhoGets > iAway(1) + iAway(2) And iWhoGets <= iAway(1) + iAway(2) + iAway(3) Then
                mWorking.PlayerWithBall = 3
            ElseIf iWhoGets > iAway(1) + iAway(2) + iAway(3) And iWhoGets <= iAway(1) + iAway(2) + iAway(3) + iAway(4) Then
                mWorking.PlayerWithBall = 4
            Else : mWorking.PlayerWithBall = 5
            End If
        End If

        ' Moves the ball to the rebounder's slot, using the offense array for an offensive rebound
        ' and both defense arrays otherwise. The scan runs through all 16 slots, so the last match
        ' wins, and if nothing matches BallPosition keeps its old value.
        For iTemp = 1 To 16
            If sRebType = "Offensive" Then
                If mWorking.OffenseLocation(iTemp) = mWorking.PlayerWithBall Then
                    mWorking.BallPosition = iTemp
                End If
            Else
                If mWorking.DefenseLocation(iTemp) = mWorking.PlayerWithBall Or mWorking.DefenseLocation2(iTemp) = mWorking.PlayerWithBall Then
                    mWorking.BallPosition = iTemp
                End If
            End If
        Next

        'Check for possible team rebound
        tDeadball = False
        ' Team-rebound chance: 5% for a defensive rebound taken in slot 12, 13, 15 or 16, 2% for a
        ' defensive one anywhere else, 5% for an offensive one in those deep slots, and none for
        ' an offensive rebound elsewhere.
        If sRebType = "Defensive" And mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
            If RandomRange(1, 100) <= 5 Then
                tDeadball = True
                sReason = "TeamReb1"
            End If
        ElseIf sRebType = "Defensive" Then
            If RandomRange(1, 100) <= 2 Then
                tDeadball = True
                sReason = "TeamReb2"
            End If
        ElseIf sRebType = "Offensive" And mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
            If RandomRange(1, 100) <= 5 Then
                tDeadball = True
                sReason = "TeamReb3"
            End If
        End If


        ' Clock time is taken on every path, live or dead, before the outcome is applied.
        lMin = GetTimeOffClock(2, 3)
        TakeTimeOff(lMin)


        If tDeadball = False Then
            'Add potential ORebs/DRebs
            If mWorking.FoulOnPlay = False Or (mPossession.PlayResult = "FT Miss" And mWorking.FoulOnPlay = True) Then
                ' Rebound stats are credited only when there was no foul on the play, or when the
                ' play was a missed free throw with the foul flag set. Row 0 is the home team and
                ' row 1 the away team, indexed by the rebounder's slot.
                If sReboundTeam = "Home" And sRebType = "Defensive" Then
                    mInGameStats(0, mWorking.PlayerWithBall).DRebs = mInGameStats(0, mWorking.PlayerWithBall).DRebs + 1
                ElseIf sReboundTeam = "Home" And sRebType = "Offensive" Then
                    mInGameStats(0, mWorking.PlayerWithBall).ORebs = mInGameStats(0, mWorking.PlayerWithBall).ORebs + 1
                ElseIf sReboundTeam = "Away" And sRebType = "Defensive" Then
                    mInGameStats(1, mWorking.PlayerWithBall).DRebs = mInGameStats(1, mWorking.PlayerWithBall).DRebs + 1
                ElseIf sReboundTeam = "Away" And sRebType = "Offensive" Then
                    mInGameStats(1, mWorking.PlayerWithBall).ORebs = mInGameStats(1, mWorking.PlayerWithBall).ORebs + 1
                End If
            End If

            'Reset SC growth
            If sShotResult = "Block" Or sShotResult = "Block2" Then
                ' After a block, an offensive rebound makes no shot-clock call, while a defensive
                ' one calls ResetShotClock(True) as any defensive rebound does. An offensive
                ' rebound after any other shot calls ResetShotClock(False).
                If sRebType = "Defensive" Then
                    ResetShotClock(True)
                End If
            ElseIf sRebType = "Defensive" Then
                ResetShotClock(True)
            Else : ResetShotClock(False)
            End If

            'Turn off foul on play
            mWorking.FoulOnPlay = False

            'Reset putbacks
            bPutback = False


            'If Defensive Rebound
            If sRebType = "Defensive" Then
                'Reset possession and set the next play
                NewPossession()
                'Set play flag
                mPossession.PlayFlag = "ContinuePossession" 'Set new possession
                'Display Play by Play
                DisplayPBP("DefRebound")
                'Update player stats
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
            Else 'OFFENSIVE REBOUND
                'reset defense so man is on man 
                If mPossession.DefenseSet = 1 Then
                    ' With DefenseSet 1, each defender is re-placed in the slot of the offensive
                    ' player he guards, read from that player's DefendedBy. Slots with no
                    ' offensive player keep whatever defender value they had.
                    For iTemp = 1 To 16
                        If mWorking.OffenseLocation(iTemp) > 0 Then
                            mWorking.DefenseLocation(iTemp) = mInGame(mWorking.Possession, mWorking.OffenseLocation(iTemp)).DefendedBy
                        End If
                    Next
                    ' Emptying the second defense array means later slot lookups see only the
                    ' re-matched DefenseLocation entries.
                    For iTemp = 1 To 16
                        mWorking.DefenseLocation2(iTemp) = 0
                    Next
                    ' Crashing happens only when the ball sits in slot 10 or deeper.
                    If mWorking.BallPosition >= 10 Then
                        ' Walks slots 9 down to 2, so a player moved to slot+4 (6 to 13) or to 14
                        ' or 15 lands outside the range still to be scanned and moves at most
                        ' once. Each move needs a 1-to-10 roll at or below the coach's crash
                        ' setting, so a setting of 4 gives 40%.
                        For iTemp = 9 To 2 Step -1
                            'Check for crashing offense
                            If mWorking.OffenseLocation(iTemp) > 0 Then
                                ' Targets are tried in the order slot+4, then 15, then 14. Only
                                ' the first empty target gets a roll, and a failed roll leaves the
                                ' player where he is.
                                If mWorking.OffenseLocation(iTemp + 4) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Possession).CrashOffReb Then
                                        mWorking.OffenseLocation(iTemp + 4) = mWorking.OffenseLocation(iTemp)
                                        mWorking.OffenseLocation(iTemp) = 0
                                    End If
                                ElseIf mWorking.OffenseLocation(15) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Possession).CrashOffReb Then
                                        mWorking.OffenseLocation(15) = mWorking.OffenseLocation(iTemp)
                                        mWorking.OffenseLocation(iTemp) = 0
                                    End If
                                ElseIf mWorking.OffenseLocation(14) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Possession).CrashOffReb Then
                                        mWorking.OffenseLocation(14) = mWorking.OffenseLocation(iTemp)
                                        mWorking.OffenseLocation(iTemp) = 0
                                    End If
                                End If
                            End If
                            'Check for crahsing defense
                            If mWorking.DefenseLocation(iTemp) > 0 Then
                                ' Defenders crash by the same rules, using their own coach's
                                ' CrashDefReb.
                                If mWorking.DefenseLocation(iTemp + 4) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Defenders).CrashDefReb Then
                                        mWorking.DefenseLocation(iTemp + 4) = mWorking.DefenseLocation(iTemp)
                                        mWorking.DefenseLocation(iTemp) = 0
                                    End If
                                ElseIf mWorking.DefenseLocation(15) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Defenders).CrashDefReb Then
                                        mWorking.DefenseLocation(15) = mWorking.DefenseLocation(iTemp)
                                        mWorking.DefenseLocation(iTemp) = 0
                                    End If
                                ElseIf mWorking.DefenseLocation(14) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Defenders).CrashDefReb Then
                                        mWorking.DefenseLocation(14) = mWorking.DefenseLocation(iTemp)
                                        mWorking.DefenseLocation(iTemp) = 0
                                    End If
                                End If
                            End If
                        Next iTemp
                    End If
                End If

                ' Only an offensive rebound in slot 12, 13, 15 or 16 can become an immediate
                ' putback.
                If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition >= 15 Then
                    ' Putback odds rise with scoring. The roll must reach 25 - Int(Scoring*0.25),
                    ' so Scoring 60 needs 10 or more (91 in 100) and Scoring 100 or above always
                    ' passes.
                    If RandomRange(1, 100) >= 25 - Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring * 0.25) Then
                        ' A further PrefRA roll moves the rebounder into slot 16 if it is empty,
                        ' clearing his old slot through BallPosition first. The shot is queued
                        ' whether or not this move happens.
                        If RandomRange(1, 100) <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefRA And mWorking.OffenseLocation(16) = 0 Then
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0
                            mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
                            mWorking.BallPosition = 16
                        End If
                        mPossession.PlayerDecision = "Shot"
                        mPossession.PlayFlag = "CarryOutAction"
                        bPutback = True
                    Else
                        mPossession.PlayFlag = "ContinuePossession"
                    End If
                Else : mPossession.PlayFlag = "ContinuePossession"
                End If

                ' SecondChance is set on every live offensive rebound, putback or not.
                mPossession.SecondChance = True
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1 'Update pbp
                DisplayPBP("OffRebound")
            End If

        ElseIf tDeadball = True Then   'If there is a deadball, display the correct text and reset parameters
            ' An offensive team rebound keeps possession. There is no NewPossession and no
            ' shot-clock reset on this path, and the ball is put in slot 1, marked dead and not
            ' inbounds.
            If sReason = "TeamReb3" Then
                mWorking.FoulOnPlay = False
                mWorking.IsDeadball = True
                mWorking.BallPosition = 1
                DisplayPBP(sReason)
                mWorking.IsInbounds = False
                ' Dead balls are the only outcome here that calls CheckForSubs, and the call comes
                ' after the play-by-play text is written.
                CheckForSubs()
                'Set play flag
                mPossession.PlayFlag = "ContinuePossession" 'Set new possession
            Else
                'Reset shot clock
                ResetShotClock(True)
                'Turn off foul on play
                mWorking.FoulOnPlay = False
                ' A defensive team rebound hands the ball over. The shot clock is reset before
                ' NewPossession runs, and BallPosition is set to 0 after it, so 0 is the value
                ' left behind.
                mWorking.IsDeadball = True
                NewPossession()
                mWorking.BallPosition = 0
                DisplayPBP(sReason)
                mWorking.IsInbounds = False
                CheckForSubs()
                'Set play flag
                mPossession.PlayFlag = "ContinuePossession" 'Set new possession
            End If
        End If
    End Sub
End Class
