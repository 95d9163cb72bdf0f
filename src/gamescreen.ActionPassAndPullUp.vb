' Runs the decision and action steps of one half-court possession as a small state machine: each
' routine does its work and then writes the name of the next step into mPossession.PlayFlag, and
' the flag values DetermineAction, DetermineAction2 and CarryOutAction match routines defined
' here. The usual order is DetermineAction, then DetermineAction2 (decision, foul and shot-clock
' checks), then CarryOutAction, which dispatches to MakePass, Dribble, GoToPullUp, Drive or
' TakeShot. Court state is shared through mWorking: numbered slots in OffenseLocation and
' DefenseLocation, BallPosition and PlayerWithBall. Per-play choices live in mPossession. Unless
' FastForward is set, each step that moves the ball plays an animation by setting sMoveType before
' calling MoveLoop.
Option Strict Off
Option Explicit On
Imports System.Data.SQLite
Imports System.Math
Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Set during a shot-clock violation to the ball carrier's DefendedBy value. No routine in this
    ''' class reads it.
    ''' </summary>
    Dim intDefender As Integer

    ''' <summary>
    ''' Records whether the home or visitor popup is on screen, so that DetermineAction sends the
    ''' hide script only once per popup.
    ''' </summary>
    Dim ShowingHomePopup As Boolean
    Dim ShowingAwayPopup As Boolean

    ''' <summary>
    ''' Sets the flag for DetermineAction2 in every case. When BallPosition is 0, the ball is not at
    ''' a court slot, so SetPlaces and the popup hiding are skipped.
    ''' </summary>
    Private Sub DetermineAction()
        If mWorking.BallPosition > 0 Then
            SetPlaces()
            If ShowingHomePopup = True Then
                ShowingHomePopup = False
                g_webUI.executeJavaScript("vbHomePopupHide()")
            End If
            If ShowingAwayPopup = True Then
                ShowingAwayPopup = False
                g_webUI.executeJavaScript("vbVisitorPopupHide()")
            End If
        End If
        mPossession.PlayFlag = "DetermineAction2"
    End Sub

    ''' <summary>
    ''' Gets the ball carrier's choice and settles fouls and shot-clock expiry before any action
    ''' runs. Either it routes to CarryOutAction, or it ends the play and exits early.
    ''' </summary>
    Private Sub DetermineAction2()
        mPossession.PlayerDecision = GetPlayerDecision()
        If mPossession.PlayerDecision = "Pass" Then mWorking.FoulOnPlay = CheckForFoul(True)
        If mWorking.FoulOnPlay = True Then
            ' A foul makes the ball dead, and CheckForSubs is only called at such dead-ball
            ' moments in this file.
            mWorking.IsDeadball = True
            CheckForSubs()
            ' Defenders is the fouling team's index. Index 0 pairs with BonusAway and index 1 with
            ' BonusHome, and a team in the bonus gives two shots via ShootFreeThrow.
            If mWorking.Defenders = 0 And mWorking.BonusAway = True Then
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
            ElseIf mWorking.Defenders = 1 And mWorking.BonusHome = True Then
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
            Else
                ' A foul with no bonus is non-shooting: the offense keeps the ball and the shot
                ' clock is reset.
                mPossession.IsShootingFoul = False
                mPossession.FoulShotsLeft = 0
                mPossession.PlayFlag = "ContinuePossession"
                ResetShotClock(True)
            End If
            Exit Sub
        Else
            ' An expired clock (zero or below) ends the play unless the player is already
            ' shooting. A shot decision is let through to CarryOutAction.
            If mWorking.ShotClock <= 0 And mPossession.PlayerDecision <> "Shot" Then
                PlayGameSound("horn")
                sGamePBP = sGamePBP & "<br>The ref blows the whistle...a shot-clock violation has been called!"
                g_webUI.html("#pbptxt", sGamePBP & "", False)
                g_webUI.html("#labpbp", "<div class='ui large black label'> Shot Clock Violation</div>", False)
                intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                ' PlayerDecision is overwritten to Dribble before TurnoverBall runs, so the
                ' shot-clock turnover is processed with that decision in place.
                mPossession.PlayerDecision = "Dribble"
                TurnoverBall()
                NewPossession()
                mWorking.BasketScored = False
                mWorking.IsDeadball = True
                mWorking.IsInbounds = False
                mWorking.IsTimeout = False
                ' BallPosition 0 makes the next DetermineAction skip SetPlaces. IsNewPossession
                ' and NewPlayStarted mark the turnover as the start of a fresh play.
                mWorking.BallPosition = 0
                mPossession.PlayFlag = "ContinuePossession"
                mWorking.IsNewPossession = True
                mPossession.NewPlayStarted = True
                CheckForSubs()
                Exit Sub
            End If
        End If
        mPossession.PlayFlag = "CarryOutAction"
    End Sub

    ''' <summary>
    ''' Maps PlayerDecision to its routine. Dribble/Dunk, and any string that matches no branch,
    ''' falls through to Drive.
    ''' </summary>
    Private Sub CarryOutAction()
        If mPossession.PlayerDecision = "Pass" Then
            MakePass()
        ElseIf mPossession.PlayerDecision = "Drive" Then
            Drive()
        ElseIf mPossession.PlayerDecision = "Dribble" Then
            Dribble()
        ElseIf mPossession.PlayerDecision = "Shot" Then
            TakeShot()
        ElseIf mPossession.PlayerDecision = "Dribble/Shot" Then
            GoToPullUp()
        ElseIf mPossession.PlayerDecision = "Dribble/Dunk" Then
            Drive()
        Else
            Drive()
        End If

    End Sub
    ''' <summary>
    ''' Resolves a pass in this order: it runs clock time off, moves the ball to PassTarget, then
    ''' checks for a steal, an offensive mistake, an optional defensive foul, and a small chance the
    ''' play is stopped. It ends with DetermineAction (pass completed) or
    ''' ContinuePossession/PassStealFastBreak/ShootFreeThrow.
    ''' </summary>
    Private Sub MakePass()
        Dim i As Integer
        Dim j As Integer
        mWorking.FoulOnPlay = False
        Dim bStolen As Boolean = False
        Dim bOB As Boolean = False

        'take time off
        Dim z2 As Integer = RandomRange(1, 100)

        If mPossession.OffensePace = 1 Then
            If z2 <= 5 Then
                TakeTimeOff(1)
            ElseIf z2 <= 20 Then
                TakeTimeOff(2)
            ElseIf z2 <= 45 Then
                TakeTimeOff(3)
            ElseIf z2 <= 80 Then
                TakeTimeOff(4)
            Else
                TakeTimeOff(5)
            End If
        ElseIf mPossession.OffensePace = 2 Then
            If z2 <= 10 Then
                TakeTimeOff(1)
            ElseIf z2 <= 25 Then
                TakeTimeOff(2)
            ElseIf z2 <= 50 Then
                TakeTimeOff(3)
            ElseIf z2 <= 85 Then
                TakeTimeOff(4)
            Else
                TakeTimeOff(5)
            End If
        ElseIf mPossession.OffensePace = 3 Then
            If z2 <= 15 Then
                TakeTimeOff(1)
            ElseIf z2 <= 40 Then
                TakeTimeOff(2)
            ElseIf z2 <= 65 Then
                TakeTimeOff(3)
            ElseIf z2 <= 90 Then
                TakeTimeOff(4)
            Else
                TakeTimeOff(5)
            End If
        ElseIf mPossession.OffensePace = 4 Then
            If z2 <= 20 Then
                TakeTimeOff(1)
            ElseIf z2 <= 50 Then
                TakeTimeOff(2)
            ElseIf z2 <= 80 Then
                TakeTimeOff(3)
            ElseIf z2 <= 95 Then
                TakeTimeOff(4)
            Else
                TakeTimeOff(5)
            End If
        Else
            ' This table leans toward short times: 1 on rolls 1-20, 2 on 21-60, 3 on 61-90, 4 on
            ' 91-97 and 5 on 98-100.
            If z2 <= 20 Then
                TakeTimeOff(1)
            ElseIf z2 <= 60 Then
                TakeTimeOff(2)
            ElseIf z2 <= 90 Then
                TakeTimeOff(3)
            ElseIf z2 <= 97 Then
                TakeTimeOff(4)
            Else
                TakeTimeOff(5)
            End If
        End If

        ' The passer is saved as a possible assister before the receiver takes the ball.
        mWorking.PotentialAssistBy = mWorking.PlayerWithBall
        mWorking.PlayerWithBall = mPossession.PassTarget
        ' Finds the receiver's slot. If the receiver is in no slot from 1 to 16, BallPosition
        ' keeps its old value. If the receiver appears twice, the highest slot wins.
        For i = 1 To 16 'get us into the right spot now
            If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then mWorking.BallPosition = i
        Next i

        ' The steal check runs only for an ordinary pass. Passes made off a drive or a double team
        ' cannot be stolen.
        If mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then
            bStolen = CheckForStolenPass()
        End If

        ' The mistake check only runs when the pass was not stolen, so at most one turnover type
        ' applies.
        If bStolen = False Then
            bOB = CheckForOffenseMistake()
        End If

        If bStolen = True Then
            TurnoverBall()
            NewPossession()
            mPossession.PlayResult = "PassStolen"
            ' A roll of 65 to 100 (36 of 100 values) sends the stealing team into a fast break.
            ' Otherwise the ball is taken off the court slots and the possession continues
            ' normally.
            If RandomRange(1, 100) >= 65 Then
                mPossession.PlayFlag = "PassStealFastBreak"
            Else
                mWorking.BallPosition = 0
                mPossession.PlayFlag = "ContinuePossession"
            End If
            If FastForward = False Then
                sMoveType = "Pass"
                MoveLoop()
            End If
            Exit Sub
        ElseIf bStolen = False And bOB = True Then
            ' The mistake path is a turnover without a fast break. The ball is reset to position
            ' 0, it is not an inbound, and substitutions may be made.
            TurnoverBall()
            NewPossession()
            mWorking.IsInbounds = False
            mWorking.BallPosition = 0
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            If FastForward = False Then
                sMoveType = "PassOB"
                MoveLoop()
            End If
            Exit Sub
        ElseIf mTeam(mWorking.Defenders).IntFoul = 1 And bStolen = False Then
            mWorking.FoulOnPlay = CheckForFoul(True)
            If mWorking.FoulOnPlay = True Then
                ' The catch counts as a touch for the receiver even though the foul ends the play.
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                mWorking.IsDeadball = True
                CheckForSubs()
                If mWorking.Defenders = 0 And mWorking.BonusAway = True Then
                    mPossession.IsShootingFoul = True
                    mPossession.FoulShotsLeft = 2
                    mPossession.PlayFlag = "ShootFreeThrow"
                ElseIf mWorking.Defenders = 1 And mWorking.BonusHome = True Then
                    mPossession.IsShootingFoul = True
                    mPossession.FoulShotsLeft = 2
                    mPossession.PlayFlag = "ShootFreeThrow"
                Else
                    mPossession.IsShootingFoul = False
                    mPossession.FoulShotsLeft = 0
                    mPossession.PlayFlag = "ContinuePossession"
                    ResetShotClock(True)
                End If
            ElseIf mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then
                ' DefenseSet 2 forces the roll to 100, so the stop can never happen then.
                ' Otherwise rolls 1 and 2 (2%) stop the play with a dead ball.
                j = RandomRange(1, 100)
                If mPossession.DefenseSet = 2 Then j = 100
                If j > 2 Then
                    ' PlayStage counts completed steps of the current play. A completed pass adds
                    ' one before control returns to DetermineAction.
                    mPossession.PlayStage = mPossession.PlayStage + 1
                    DisplayPBP("PassOK")
                    mPossession.PlayResult = "PassOK"
                    mPossession.PlayFlag = "DetermineAction"
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                    SetPlaces()
                Else
                    DisplayPBP("PassStop")
                    mWorking.IsDeadball = True
                    mWorking.IsInbounds = False
                    mWorking.IsTimeout = False
                    mWorking.IsNewPossession = True
                    mPossession.NewPlayStarted = True
                    CheckForSubs()
                    mPossession.PlayFlag = "ContinuePossession"
                    If FastForward = False Then
                        sMoveType = "PassOB"
                        MoveLoop()
                    End If
                End If
            ElseIf mPossession.PassedOffDrive = True Then
                For i = 1 To 16 'get us into the right spot now
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then mWorking.BallPosition = i
                Next i
                DisplayPBP("PassHelp") 'the player may not like this pass
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                If FastForward = False Then
                    sMoveType = "Pass"
                    MoveLoop()
                End If
                Exit Sub
            ElseIf mPossession.PassedOffDouble = True Then 'the player will like this pass
                For i = 1 To 16 'get us into the right spot now
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then mWorking.BallPosition = i
                Next i
                DisplayPBP("PassOK")
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
            End If

            If FastForward = False Then
                sMoveType = "Pass"
                MoveLoop()
            End If
            Exit Sub
        Else
            ' This branch runs when no steal or mistake occurred and IntFoul is not 1. It uses the
            ' same stop roll as above with a 3% threshold: rolls 1 to 3 stop the play.
            If mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then
                j = RandomRange(1, 100)
                If mPossession.DefenseSet = 2 Then j = 100
                If j > 3 Then
                    mPossession.PlayStage = mPossession.PlayStage + 1
                    DisplayPBP("PassOK")
                    mPossession.PlayResult = "PassOK"
                    mPossession.PlayFlag = "DetermineAction"
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                    SetPlaces()
                    ' A normal completed pass returns here right after SetPlaces, so this branch
                    ' plays no pass animation.
                    Exit Sub
                Else
                    DisplayPBP("PassStop")
                    mWorking.IsDeadball = True
                    mWorking.IsInbounds = False
                    mWorking.IsTimeout = False
                    mWorking.IsNewPossession = True
                    mPossession.NewPlayStarted = True
                    CheckForSubs()
                    mPossession.PlayFlag = "ContinuePossession"
                    If FastForward = False Then
                        sMoveType = "PassOB"
                        MoveLoop()
                    End If
                    Exit Sub
                End If
            ElseIf mPossession.PassedOffDrive = True Then
                For i = 1 To 16 'get us into the right spot now
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then mWorking.BallPosition = i
                Next i
                ' On this branch a pass out of a drive also advances PlayStage before the shared
                ' animation at the end.
                mPossession.PlayStage = mPossession.PlayStage + 1
                DisplayPBP("PassHelp") 'the player may not like this pass
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
            ElseIf mPossession.PassedOffDouble = True Then 'the player will like this pass
                For i = 1 To 16 'get us into the right spot now
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then mWorking.BallPosition = i
                Next i
                DisplayPBP("PassOK")
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
            End If
            If FastForward = False Then
                sMoveType = "Pass"
                MoveLoop()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs clock time off for a dribble and sends the possession back through ContinuePossession
    ''' with PlayStage advanced. The amount comes from GetTimeOffClock(1, 2), rounded to an integer
    ''' by CInt.
    ''' </summary>
    Private Sub Dribble()
        Dim i As Integer
        Dim j As Integer
        i = 1
        j = CInt(GetTimeOffClock(i, 2))
        TakeTimeOff(j)
        mPossession.PlayFlag = "ContinuePossession"
        mPossession.PlayStage = mPossession.PlayStage + 1
        If FastForward = False Then
            sMoveType = "HC"
            MoveLoop()
        End If

    End Sub

    ''' <summary>
    ''' Moves the ball carrier to a new slot for a pull-up jumper, moves the matching defender with
    ''' them when that slot is free, and then queues a shot. Setting PlayerDecision to Shot with
    ''' flag CarryOutAction makes the next CarryOutAction call TakeShot.
    ''' </summary>
    Private Sub GoToPullUp()
        Dim bDetermine As Boolean
        Dim i As Integer, j As Integer, sSide As String
        ' From slot 1 the side is random: rolls 1-30 go left and 31-100 go right. From any other
        ' slot, odd numbers go left and even numbers go right, for example slot 5 goes left and
        ' slot 4 goes right.
        If mWorking.BallPosition = 1 Then
            j = RandomRange(1, 100)
            If j <= 30 Then
                sSide = "L"
            Else
                sSide = "R"
            End If
        Else
            If mWorking.BallPosition Mod 2 = 1 Then
                sSide = "L"
            Else
                sSide = "R"
            End If
        End If
        ' j is the upper bound of the slot roll. Rolls 1-4 aim at fixed slots, and every roll from
        ' 5 to j takes the fallback. For example, ratings 40 + 35 give Int(7.5) + 5 = 12, so 8 of
        ' 12 rolls take the fallback. Higher ratings make staying put, or the corner, more likely.
        j = CInt(Int((mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner) / 10) + 5)
        Dim bGoCorner As Boolean
        ' The corner is the fallback only when the two ratings sum below 5. In that case j works
        ' out to 5, so i ranges from 1 to 5.
        If (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner) < 5 Then
            bGoCorner = True
        Else
            bGoCorner = False
        End If

        If sSide = "L" Then 'drive to left side of lane
            ' The old slot is emptied before the loop so a target can be chosen freely.
            ' BallPosition still names the old slot until a new one is taken, which is why the
            ' defense-clearing lines below clear where the player came from.
            mWorking.OffenseLocation(mWorking.BallPosition) = 0 'clear the one we are coming off of
            ' The loop redraws whenever the rolled target slot is already taken, and stops once a
            ' slot is claimed or the player is put back.
            Do Until bDetermine = True
                i = RandomRange(1, j)
                If i = 1 Then 'try to go to the FT line
                    If mWorking.OffenseLocation(7) = 0 Then
                        mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                        ' The defender follows only if the target defense slot is empty. Otherwise
                        ' the defender stays where they were and the old defense slot keeps them.
                        If mWorking.DefenseLocation(7) = 0 Then
                            mWorking.DefenseLocation(7) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0 'clear the one we came from
                        End If
                        mWorking.BallPosition = 7
                        bDetermine = True
                    End If
                ElseIf i = 2 Then
                    If mWorking.OffenseLocation(11) = 0 Then
                        mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(11) = 0 Then
                            mWorking.DefenseLocation(11) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 11
                        bDetermine = True
                    End If
                ElseIf i = 3 Then
                    If mWorking.OffenseLocation(14) = 0 Then
                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(14) = 0 Then
                            mWorking.DefenseLocation(14) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 14
                        bDetermine = True
                    End If
                ElseIf i = 4 Then
                    If mWorking.OffenseLocation(9) = 0 Then
                        mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(9) = 0 Then
                            mWorking.DefenseLocation(9) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 9
                        bDetermine = True
                    End If
                ElseIf bGoCorner = True Then
                    If mWorking.OffenseLocation(15) = 0 Then
                        mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(15) = 0 Then
                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 15
                        bDetermine = True
                    End If
                Else
                    If mWorking.BallPosition = 1 Then
                        If mWorking.OffenseLocation(3) = 0 Then
                            mWorking.OffenseLocation(3) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(3) = 0 Then
                                mWorking.DefenseLocation(3) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                            End If
                            mWorking.BallPosition = 3
                            bDetermine = True
                        Else
                            mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then
                                mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                            End If
                            bDetermine = True
                        End If

                    Else
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall 'just stay where you are - this happens when we end up on the last slot
                        If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then
                            mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        bDetermine = True
                    End If

                End If

            Loop
        Else  'right side here
            ' Mirrors the left-side search with slots 6, 10, 14, 8 and 15. Slot 14 and corner slot
            ' 15 are targets on both sides.
            mWorking.OffenseLocation(mWorking.BallPosition) = 0 'clear the one we are coming off of
            Do Until bDetermine = True
                i = RandomRange(1, j)
                If i = 1 Then 'try to start at the FT line
                    If mWorking.OffenseLocation(6) = 0 Then
                        mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(6) = 0 Then
                            mWorking.DefenseLocation(6) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 6
                        bDetermine = True
                    End If
                ElseIf i = 2 Then
                    If mWorking.OffenseLocation(10) = 0 Then
                        mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(10) = 0 Then
                            mWorking.DefenseLocation(10) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 10
                        bDetermine = True
                    End If
                ElseIf i = 3 Then
                    If mWorking.OffenseLocation(14) = 0 Then
                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(14) = 0 Then
                            mWorking.DefenseLocation(14) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 14
                        bDetermine = True
                    End If
                ElseIf i = 4 Then
                    If mWorking.OffenseLocation(8) = 0 Then
                        mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(8) = 0 Then
                            mWorking.DefenseLocation(8) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 8
                        bDetermine = True
                    End If
                ElseIf bGoCorner = True Then
                    If mWorking.OffenseLocation(15) = 0 Then
                        mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(15) = 0 Then
                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 15
                        bDetermine = True
                    End If
                Else
                    ' From slot 1, the right-side fallback is slot 2, and it falls back to slot 1
                    ' if 2 is taken.
                    If mWorking.BallPosition = 1 Then
                        If mWorking.OffenseLocation(2) = 0 Then
                            mWorking.OffenseLocation(2) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(2) = 0 Then
                                mWorking.DefenseLocation(2) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                            End If
                            mWorking.BallPosition = 2
                            bDetermine = True
                        Else
                            mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then
                                mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                            End If
                            bDetermine = True
                        End If

                    Else
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then
                            mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        bDetermine = True
                    End If

                End If
            Loop
        End If
        ' The relocation becomes a shot attempt in the next CarryOutAction. The HC animation shows
        ' the move to the new slot first.
        mPossession.PlayerDecision = "Shot"
        mPossession.PlayFlag = "CarryOutAction"
        If FastForward = False Then
            sMoveType = "HC"
            MoveLoop()
        End If

    End Sub

End Class
