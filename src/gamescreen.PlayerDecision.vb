' Decides what the player with the ball does next and which slot takes an inbound or outlet pass.
' GetPlayerDecision either follows a called play or weighs the handler's preference ratings by
' offensive set, ball position and defense. It then applies stage, pass-off, clock and late-score
' overrides, logs the play-by-play line and returns a plain action string. For shot outcomes it
' calls GetShotDesire, which leaves its verdict in mPossession.PlayerDecision for
' GetPlayerDecision to adopt. GetOutlet weights eligible ballhandlers by Passing plus Scoring. All
' three read and write the shared mWorking, mPossession, mInGame and mTeam state, and
' GetPlayerDecision clears one-shot possession flags after reading them.
Option Explicit On

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Read only when OffenseSet is 99, indexed by mPossession.PlayStage: 1 means Pass, 2 or 3
    ''' Dribble, 4 Drive, and any other value Shot.
    ''' </summary>
    Dim PlayerAction() As Integer
    ''' <summary>
    ''' Returns Pass, Shot, Drive, Dribble, Dribble/Shot or Dribble/Dunk. Tagged variants such as
    ''' PassHt or ShotDef are logged with their own play-by-play key and then reduced to Pass or
    ''' Shot before returning.
    ''' </summary>
    Function GetPlayerDecision() As String
        Dim sDecision As String

        Dim iRoll As Integer
        Dim nResult As Integer

        Dim TargetID As Integer

        ' Weights use slots 1 to 5 (catch-and-shoot, pull-up, post-up, drive, pass); slot 0 is
        ' never read.
        Dim sChoices(5) As Integer
        Dim iPercents(5) As Integer
        ' Gates the assist check at the end: 1 by default, 0 after a pass off a drive, a pass out
        ' of a double or a right pass, and 2 when the result is Dribble/Shot.
        Dim modPD As Integer = 1

        sDecision = ""
        iRoll = 0

        ' This first roll decides whether a called play breaks down, and it also picks the stage-1
        ' action in set 8.
        iRoll = RandomRange(1, 100)

        ' A called play can break down only after its first stage. A matched play carries on when
        ' the roll is at most Strategy - 5, for example Strategy 70 with a roll of 66 drops it.
        ' Other plays use Strategy itself. Set 99 is exempt here. A dropped play falls back to
        ' free play in set 1.
        If mPossession.SpecificPlay = True And mPossession.PlayStage > 1 Then
            If mPossession.MatchedPlay = True Then
                If iRoll > mCoach(mWorking.Possession).Strategy - 5 Then
                    mPossession.SpecificPlay = False
                    mPossession.OffenseSet = 1
                End If
            Else 'regular set
                If mPossession.OffenseSet < 99 Then
                    If iRoll > mCoach(mWorking.Possession).Strategy Then
                        mPossession.SpecificPlay = False
                        mPossession.OffenseSet = 1
                    End If
                End If
            End If
        End If

        ' Called plays follow fixed scripts by set and stage, so the preference weights below are
        ' skipped.
        If mPossession.SpecificPlay = True Then
            If mPossession.OffenseSet = 7 Then 'plays from a start
                If mPossession.PlayStage = 1 Then
                    sDecision = "Pass"
                Else
                    sDecision = "Shot"
                End If
            ElseIf mPossession.OffenseSet = 8 Then
                If mPossession.PlayStage = 1 Then
                    ' Set 8, stage 1 splits the roll 35/15/50 between Drive, Shot and Pass.
                    If iRoll <= 35 Then sDecision = "Drive"
                    If iRoll > 35 And iRoll <= 50 Then sDecision = "Shot"
                    If iRoll > 50 Then sDecision = "Pass"

                Else
                    sDecision = "Shot"
                End If
            ElseIf mPossession.OffenseSet = 9 Then
                If mPossession.PlayStage = 1 Then
                    sDecision = "Pass"
                Else
                    sDecision = "Shot"

                End If
            ElseIf mPossession.OffenseSet = 99 Then
                If PlayerAction(mPossession.PlayStage) = 1 Then
                    sDecision = "Pass"
                ElseIf PlayerAction(mPossession.PlayStage) = 2 Then
                    sDecision = "Dribble"
                ElseIf PlayerAction(mPossession.PlayStage) = 3 Then
                    sDecision = "Dribble"
                ElseIf PlayerAction(mPossession.PlayStage) = 4 Then
                    sDecision = "Drive"

                Else
                    sDecision = "Shot"
                End If


            End If
        Else
            ' Set -22 always opens with a dribble and skips all the weighting below.
            If mPossession.OffenseSet = -22 And mPossession.PlayStage = 1 Then
                sDecision = "Dribble"
            Else


                ' Base weights come straight from the handler's preferences. The drive weight is
                ' the sum of the drive-kick and drive-shot preferences.
                sChoices(1) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefCS
                sChoices(2) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPullUp
                sChoices(3) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPostUp
                sChoices(4) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveKick + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot
                sChoices(5) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPass
                ' Each set scales the weights, and Int truncates, so PrefCS 25 in set 1 becomes
                ' Int(22.5) = 22. Sets 4 and 6 rescale only the drive-kick part of the drive
                ' weight. Sets not listed keep the raw weights.
                If mPossession.OffenseSet = 1 Then

                    sChoices(1) = Int(sChoices(1) * 0.9)
                    sChoices(2) = Int(sChoices(2) * 0.9)
                    sChoices(3) = Int(sChoices(3) * 0.9)
                    sChoices(4) = Int(sChoices(4) * 0.9)
                    sChoices(5) = Int(sChoices(5) * 1)
                ElseIf mPossession.OffenseSet = 2 Then
                    sChoices(1) = Int(sChoices(1) * 1)
                    sChoices(2) = Int(sChoices(2) * 0.9)
                    sChoices(3) = Int(sChoices(3) * 0.5)
                    sChoices(4) = Int(sChoices(4) * 1.1)
                    sChoices(5) = Int(sChoices(5) * 1)
                ElseIf mPossession.OffenseSet = 3 Then
                    sChoices(1) = Int(sChoices(1) * 1.1)
                    sChoices(2) = Int(sChoices(2) * 1)
                    sChoices(3) = Int(sChoices(3) * 0.75)
                    sChoices(4) = Int(sChoices(4) * 0.9)
                    sChoices(5) = Int(sChoices(5) * 0.9)
                ElseIf mPossession.OffenseSet = 4 Then
                    sChoices(1) = Int(sChoices(1) * 0.75)
                    sChoices(2) = Int(sChoices(2) * 0.75)
                    sChoices(3) = Int(sChoices(3) * 1.1)
                    sChoices(4) = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveKick * 0.75 + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot)
                    sChoices(5) = Int(sChoices(5) * 1)
                ElseIf mPossession.OffenseSet = 5 Then
                    sChoices(1) = Int(sChoices(1) * 0.9)
                    sChoices(2) = Int(sChoices(2) * 1)
                    sChoices(3) = Int(sChoices(3) * 1)
                    sChoices(4) = Int(sChoices(4) * 0.9)
                    sChoices(5) = Int(sChoices(5) * 1.1)
                ElseIf mPossession.OffenseSet = 6 Then
                    sChoices(1) = Int(sChoices(1) * 1)
                    sChoices(2) = Int(sChoices(2) * 0.9)
                    sChoices(3) = Int(sChoices(3) * 0.5)
                    sChoices(4) = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveKick * 1.1 + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot)
                    sChoices(5) = Int(sChoices(5) * 0.75)
                End If

                'sets up
                If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Or mWorking.BallPosition = 16 Or mPossession.PlayStage = 1 Then
                    ' Catch-and-shoot is ruled out at positions 12, 13, 15 and 16, and on the
                    ' first stage of any play.
                    sChoices(1) = 0
                End If
                If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Or mWorking.BallPosition = 16 Then
                    ' Pull-ups are ruled out at the same four inside positions.
                    sChoices(2) = 0
                End If
                If mWorking.BallPosition >= 12 Then
                    ' At position 12 and above, a handler with Scoring under 50 keeps only 15% of
                    ' the post-up weight.
                    If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring < 50 Then sChoices(3) = Int(sChoices(3) * 0.15)
                End If
                If mWorking.BallPosition = 14 Or mWorking.BallPosition < 12 Then
                    ' Post-ups are possible only at position 12 or above, and never at 14.
                    sChoices(3) = 0
                End If
                If mWorking.BallPosition > 9 Then
                    ' Drives start only from position 9 or below.
                    sChoices(4) = 0
                End If
                ' Against man-to-man (DefenseSet 1), the defense's M2MStrat shifts the weights at
                ' position 5 or below. Strategy 3 halves catch-and-shoot and boosts the drive.
                ' Strategy 4 boosts both jump-shot types and halves post-up and drive.
                If mPossession.DefenseSet = 1 And mTeam(mWorking.Defenders).M2MStrat = 3 Then
                    If mWorking.BallPosition <= 5 Then
                        sChoices(1) = Int(sChoices(1) * 0.5)
                        sChoices(4) = Int(sChoices(4) * 1.5)
                    End If
                ElseIf mPossession.DefenseSet = 1 And mTeam(mWorking.Defenders).M2MStrat = 4 Then
                    If mWorking.BallPosition <= 5 Then
                        sChoices(1) = Int(sChoices(1) * 1.25)
                        sChoices(2) = Int(sChoices(2) * 1.25)
                        sChoices(3) = Int(sChoices(3) * 0.5)
                        sChoices(4) = Int(sChoices(4) * 0.5)
                    End If
                End If

                If mWorking.BallPosition = 1 Then
                    sChoices(2) += Int(sChoices(1) * 0.2)
                    sChoices(4) += Int(sChoices(1) * 0.5)
                    sChoices(1) = Int(sChoices(1) * 0.3)
                End If

                ' A fresh roll is matched against cumulative weights, and whatever lies above the
                ' first four becomes Pass. For example, weights 20, 10, 0 and 30 give Shot on
                ' 1-20, Dribble/Shot on 21-30, Drive on 31-60 and Pass on 61-100. The weights need
                ' not sum to 100, so if the first four reach 100 a pass is never picked here.
                iRoll = RandomRange(1, 100)

                If iRoll <= sChoices(1) Then
                    sDecision = "Shot"
                ElseIf iRoll <= sChoices(1) + sChoices(2) Then
                    sDecision = "Dribble/Shot"
                ElseIf iRoll <= sChoices(1) + sChoices(2) + sChoices(3) Then
                    nResult = RandomRange(1, 100)
                    ' The post-up branch becomes a dunk attempt when a second roll is strictly
                    ' under PrefRA; otherwise the post-up is treated as a plain shot.
                    If nResult < mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefRA Then
                        sDecision = "Dribble/Dunk"
                    Else
                        sDecision = "Shot"
                    End If
                ElseIf iRoll <= sChoices(1) + sChoices(2) + sChoices(3) + sChoices(4) Then
                    sDecision = "Drive"

                Else
                    sDecision = "Pass"
                End If

                'check for bad defender matchup
                TargetID = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy

                ' TargetID 0 means no defender is assigned, and the mismatch check is skipped.
                ' Outside, a defender more than 5 inches taller or at least 30 pounds heavier can
                ' turn the shot into a drive. Inside, a shooter more than 5 inches taller or at least
                ' 40 pounds heavier can turn it into a dunk, as in CSimEngine. In both cases the
                ' chance is 1.5 times the preference.
                If (sDecision = "Shot" Or sDecision = "Dribble/Shot") And TargetID > 0 Then
                    If mWorking.BallPosition <= 11 Or mWorking.BallPosition = 14 Then
                        If mInGame(mWorking.Defenders, TargetID).Height - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Height > 5 Or mInGame(mWorking.Defenders, TargetID).Weight - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight >= 30 Then
                            nResult = RandomRange(1, 100)
                            If nResult <= Int((mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveKick + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot) * 1.5) Then
                                sDecision = "Drive"
                            End If
                        End If
                    ElseIf mWorking.BallPosition >= 12 Then
                        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Height - mInGame(mWorking.Defenders, TargetID).Height > 5 Or mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight - mInGame(mWorking.Defenders, TargetID).Weight >= 40 Then
                            nResult = RandomRange(1, 100)
                            If nResult <= Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefRA * 1.5) Then
                                sDecision = "Dribble/Dunk"
                            End If
                        End If
                    End If
                End If

                ' On the first stage of any set except -22, the chosen action can be replaced by a
                ' pass. A shot at position 5 or below is replaced 85% of the time, and any other
                ' decision 40% of the time.
                If mPossession.OffenseSet <> -22 And mPossession.PlayStage = 1 Then
                    nResult = RandomRange(1, 100)
                    If sDecision = "Shot" And mWorking.BallPosition <= 5 Then
                        'bad to shot from corner or atb
                        If nResult <= 85 Then
                            sDecision = "Pass"
                        End If
                    Else
                        If nResult <= 40 Then
                            sDecision = "Pass"
                        End If
                    End If
                End If

                'went in as pass off drive
                If mPossession.PassedOffDrive = True Then
                    ' After a pass out of a drive, the receiver's action is chosen again from its
                    ' own shot preferences. This overrides the weighted pick above, and the assist
                    ' check is disabled.
                    modPD = 0

                    sChoices(1) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefCS
                    sChoices(2) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPullUp

                    iRoll = RandomRange(1, 100)

                    ' On the perimeter, the catch-and-shoot share of CS plus PullUp decides the
                    ' shot type. For example, CS 30 and PullUp 10 give Int(75), so a roll up to 75
                    ' is Shot. If LocATB + LocCorner is 5 or less, the receiver always dribbles
                    ' into a shot instead. If both preferences are 0, control goes to the Else
                    ' branch and, since position is at most 5, the decision is Pass.
                    If mWorking.BallPosition <= 5 And sChoices(1) + sChoices(2) > 0 Then
                        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner <= 5 Then
                            sDecision = "Dribble/Shot"
                        Else
                            If iRoll <= Int(sChoices(1) / (sChoices(1) + sChoices(2)) * 100) Then
                                sDecision = "Shot"
                            Else
                                sDecision = "Dribble/Shot"
                            End If

                        End If
                    Else

                        If mWorking.BallPosition > 5 Then
                            If sDecision <> "Dribble/Dunk" Then
                                ' Inside positions 12 and up (except 14) roll PrefRA for a dunk
                                ' again. Positions 6 to 11 and 14 take a plain shot. A dunk
                                ' already chosen is kept.
                                If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                                    nResult = RandomRange(1, 100)
                                    If nResult < mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefRA Then
                                        sDecision = "Dribble/Dunk"
                                    Else
                                        sDecision = "Shot"
                                    End If
                                Else
                                    sDecision = "Shot"
                                End If
                            End If
                        Else
                            sDecision = "Pass"
                        End If
                    End If
                    ' The flag is consumed so it affects only this one decision.
                    mPossession.PassedOffDrive = False

                End If

                ' A handler with zero LocATB + LocCorner never takes a perimeter shot at position
                ' 5 or below.
                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner = 0 And mWorking.BallPosition <= 5 Then
                    sDecision = "Pass"
                End If

                ' And binds tighter than Or, so this reads (Minutes = 0 And Seconds <= 3) Or
                ' ShotClock <= 3. Any earlier choice, including a pass or drive, is overridden.
                ' Within 1 second the result is a shot. Otherwise a weak perimeter shooter at
                ' position 5 or below dribbles into the shot.
                If mWorking.Minutes = 0 And mWorking.Seconds <= 3 Or mWorking.ShotClock <= 3 Then
                    If mWorking.Minutes = 0 And mWorking.Seconds <= 1 Or mWorking.ShotClock <= 1 Then
                        sDecision = "Shot"
                    Else
                        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner <= 5 And mWorking.BallPosition <= 5 Then
                            sDecision = "Dribble/Shot"
                        Else
                            sDecision = "Shot"
                        End If
                    End If
                End If

                If mPossession.PassedOffDouble Then
                    ' A pass out of a double-team disables the assist check, and the flag is
                    ' consumed.
                    modPD = 0
                    mPossession.PassedOffDouble = False
                End If

                If sDecision = "Shot" Or sDecision = "Dribble/Shot" Then
                    'shot decision
                    GetShotDesire()
                    If mPossession.PlayerDecision = "Shot" And sDecision = "Dribble/Shot" Then
                        mPossession.PlayerDecision = "Dribble/Shot"
                    End If
                    sDecision = mPossession.PlayerDecision
                    If sDecision = "Dribble/Shot" Then modPD = 2
                ElseIf mPossession.MadeRightPass Then
                    ' After a right pass, any non-dunk decision becomes Shot without consulting
                    ' GetShotDesire, and the flag is cleared.
                    modPD = 0
                    If sDecision <> "Dribble/Dunk" Then
                        mPossession.PlayerDecision = "Shot"
                        sDecision = mPossession.PlayerDecision
                    End If
                    mPossession.MadeRightPass = False
                End If
            End If
        End If

        ' Runs for called plays too: with man-to-man and nobody at position 16, the handler
        ' shoots.
        If mWorking.BallPosition = 16 And mWorking.DefenseLocation(16) = 0 And mPossession.DefenseSet = 1 Then
            sDecision = "Shot"
        End If

        ' Late-game logic covers the last two clock minutes (Minutes <= 1) of quarter 4 or later.
        ' When Possession is 0, ScoreHome is the offense's score. A leading offense with at least
        ' 5 on the shot clock and the ball short of 15 passes 75% of the time.
        If mWorking.Quarter >= 4 And mWorking.Minutes <= 1 Then
            If mWorking.Possession = 0 Then
                If mWorking.ScoreHome - mWorking.ScoreAway > 0 And mWorking.BallPosition < 15 And mWorking.ShotClock >= 5 Then
                    iRoll = RandomRange(1, 100)
                    If iRoll <= 75 Then
                        sDecision = "Pass"
                    End If
                ElseIf mWorking.ScoreAway - mWorking.ScoreHome > 0 Then
                    ' Trailing by 3 or more in the final 10 seconds, a capable perimeter shooter
                    ' at position 5 or below is made to shoot.
                    If mWorking.ScoreAway - mWorking.ScoreHome >= 3 And mWorking.Minutes = 0 And mWorking.Seconds <= 10 Then
                        If mWorking.BallPosition <= 5 Then
                            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner > 5 Then
                                sDecision = "Shot"
                            End If
                        End If
                    Else
                        ' Remaining possessions are estimated at one per 48 seconds plus one. For
                        ' example, 1:30 left gives Int(90 / 48) + 1 = 2. A deficit over 6 with the
                        ' shot clock at 18 or less then pushes a shot 75% of the time, but
                        ' perimeter shots only for players with LocATB + LocCorner over 5.
                        Dim bPoss As Integer = Int(((mWorking.Minutes * 60) + mWorking.Seconds) / 48) + 1
                        If mWorking.ShotClock <= 18 And mWorking.ScoreAway - mWorking.ScoreHome > bPoss * 3 Then
                            iRoll = RandomRange(1, 100)
                            If iRoll <= 75 Then
                                If mWorking.BallPosition > 5 Then
                                    sDecision = "Shot"
                                ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner > 5 Then
                                    sDecision = "Shot"
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' Mirror of the branch above for the other possession value, with ScoreAway as the
                ' offense's score.
                If mWorking.ScoreAway - mWorking.ScoreHome > 0 And mWorking.BallPosition < 15 And mWorking.ShotClock >= 5 Then
                    iRoll = RandomRange(1, 100)
                    If iRoll <= 75 Then
                        sDecision = "Pass"
                    End If
                ElseIf mWorking.ScoreHome - mWorking.ScoreAway > 0 Then
                    If mWorking.ScoreHome - mWorking.ScoreAway >= 3 And mWorking.Minutes = 0 And mWorking.Seconds <= 10 Then
                        If mWorking.BallPosition <= 5 Then
                            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner > 5 Then
                                sDecision = "Shot"
                            End If
                        End If
                    Else
                        Dim bPoss As Integer = Int(((mWorking.Minutes * 60) + mWorking.Seconds) / 48) + 1
                        If mWorking.ShotClock <= 18 And mWorking.ScoreHome - mWorking.ScoreAway > bPoss * 3 Then
                            iRoll = RandomRange(1, 100)
                            If iRoll <= 75 Then
                                If mWorking.BallPosition > 5 Then
                                    sDecision = "Shot"
                                ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner > 5 Then
                                    sDecision = "Shot"
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' The new-play marker is cleared once any decision has been made.
        mPossession.NewPlayStarted = False

        ' The assist check runs for modPD 1 or 2, but only when someone is recorded as a potential
        ' assister.
        If mWorking.PotentialAssistBy > 0 And modPD = 1 Then
            Call CheckAssistTakeaway(2)
        ElseIf mWorking.PotentialAssistBy > 0 And modPD = 2 Then
            Call CheckAssistTakeaway(2)
        End If

        ' Every pass variant asks GetPassOption for a receiver and stores it in PassTarget before
        ' logging, so the caller can read the target once Pass is returned.
        If sDecision = "Pass" Then
            iRoll = GetPassOption()
            mPossession.PassTarget = iRoll
            DisplayPBP("PassNormal")
        ElseIf sDecision = "PassDef" Then
            iRoll = GetPassOption()
            mPossession.PassTarget = iRoll
            DisplayPBP("PassDef")
            sDecision = "Pass"
        ElseIf sDecision = "PassHt" Then
            iRoll = GetPassOption()
            mPossession.PassTarget = iRoll
            DisplayPBP("PassHt")
            sDecision = "Pass"
        ElseIf sDecision = "PassWt" Then
            iRoll = GetPassOption()
            mPossession.PassTarget = iRoll
            DisplayPBP("PassWt")
            sDecision = "Pass"
        ElseIf sDecision = "PassDoubled" Then
            iRoll = GetPassOption()
            mPossession.PassTarget = iRoll

            DisplayPBP("PassDoubled")
            sDecision = "Pass"
        ElseIf sDecision = "Shot" Then
            DisplayPBP("ShotNormal")
        ElseIf sDecision = "ShotDef" Then
            DisplayPBP("ShotDef")
            sDecision = "Shot"
        ElseIf sDecision = "ShotHt" Then
            DisplayPBP("ShotHt")
            sDecision = "Shot"
        ElseIf sDecision = "ShotWt" Then
            DisplayPBP("ShotWt")
            sDecision = "Shot"
        ElseIf sDecision = "ShotOpen" Then
            DisplayPBP("ShotOpen")
            sDecision = "Shot"
        ElseIf sDecision = "Drive" Then
            DisplayPBP("DriveNormal")
        ElseIf sDecision = "Dribble" Then
            DisplayPBP("Dribble")
        ElseIf sDecision = "Dribble/Shot" Then
            DisplayPBP("Dribble/Shot")
        ElseIf sDecision = "Dribble/Dunk" Then
            DisplayPBP("Dribble/Dunk")

        End If

        Return sDecision
    End Function
    ''' <summary>
    ''' Returns True for a shot and also leaves a label in mPossession.PlayerDecision. Shot,
    ''' PassDef, PassHt, PassWt and PassDoubled come from the shoot branch, and Shot or Pass from
    ''' the pass branch. A roll of 1 to 85 is compared with a threshold iFG, and a roll at or under
    ''' the threshold means shoot, so any threshold of 85 or more always shoots at that step.
    ''' </summary>
    Function GetShotDesire() As Boolean
        '04242020
        Dim iShotVal As Integer

        Dim iRoll As Integer
        Dim iAdjMod_Height As Integer = 0
        Dim iAdjMod_Weight As Integer = 0
        Dim iAdjMod_Defense As Integer = 0
        Dim iFG As Integer
        Dim iTransMod As Integer
        Dim lReturn As Boolean
        Dim lPass As Boolean

        'alteration... after dribble defenseston is always 1... if already going to shoot odds improve
        iFG = 0
        iRoll = 0

        ' The top of 85, not 100, lets base thresholds of 110 to 120 guarantee the first lean
        ' toward shooting.
        iRoll = RandomRange(1, 85)
        lPass = True

        'multiply preference
        '07182019 overhaul
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPass >= 75 Then
            iFG = 110 - (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPass - 74) * 6
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPass >= 70 Then
            iFG = 110
        Else
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 60 Then
                iFG = 120 + (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Passing)
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 50 Then
                iFG = 120
            Else
                iFG = 115
            End If

        End If

        'defensive set
        If mPossession.DefenseSet <> 2 Then
            If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then
                iTransMod = iFG
            Else
                If mWorking.DefenseLocation2(mWorking.BallPosition) > 0 Then
                    iTransMod = Int(iFG * -0.25)
                End If
            End If
        Else
            ' Under DefenseSet 2 the threshold drops 10% inside (12 and up) and rises 30%
            ' elsewhere.
            If mWorking.BallPosition >= 12 Then
                iFG = Int(iFG * 0.9)
            Else
                iFG = Int(iFG * 1.3)
            End If
        End If

        ' Teams flagged ShootThrees shoot more at positions below 6, doubling the threshold once
        ' Minutes is 0. From 6 up they cut it to 10%, or to 0 in the last minute, which forces a
        ' pass lean.
        If mWorking.BallPosition < 6 Then
            If mTeam(mWorking.Possession).ShootThrees = 1 Then
                If mWorking.Minutes <= 0 Then
                    iFG *= 2
                Else
                    iFG = Int(iFG * 1.1)
                End If
            End If
        Else
            If mTeam(mWorking.Possession).ShootThrees = 1 Then
                If mWorking.Minutes <= 1 Then
                    iFG = 0
                Else
                    iFG = Int(iFG * 0.1)
                End If
            End If
        End If

        'add two for one modifier
        If mWorking.Minutes = 0 And mWorking.Seconds <= 45 And mWorking.Seconds >= 30 Then
            If mTeam(mWorking.Possession).TwoForOne = 1 Then
                iFG *= 2
            End If
        End If

        ' The shot clock is at or over the game clock here, so this is the final possession.
        ' Last-shot teams hold the ball until 5 seconds remain.
        If mWorking.Minutes = 0 And mWorking.Seconds <= 24 And mWorking.ShotClock >= mWorking.Seconds Then
            If mTeam(mWorking.Possession).LastShot = 1 Then
                If mWorking.Seconds > 5 Then
                    iFG = Int(iFG * 0.1)
                End If
            End If
        End If

        ' The first comparison sets the initial lean, and one of the two branches below refines
        ' it.
        If iRoll > iFG Then lPass = False

        ' In the last 2 seconds of the game or shot clock, the threshold rises by 50 before the
        ' modifiers, which makes any later flip to a pass unlikely.
        If mWorking.Minutes = 0 And mWorking.Seconds <= 2 Or mWorking.ShotClock <= 2 Then
            iFG += 50
            lReturn = True
        Else
            lReturn = lPass
        End If

        'decide at all first
        'defensive modifiers on speed/pressure

        If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 45 Then
            iAdjMod_Defense = 10
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 60 Then
            iAdjMod_Defense = 5
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 70 Then
            iAdjMod_Defense = 0
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 85 Then
            iAdjMod_Defense = -5
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 100 Then
            iAdjMod_Defense = -10
        End If
        'mods only

        If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Height - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Height >= 4 Then
                'positive mod... make more likely to shoot
                iAdjMod_Height = 3
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Height - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Height <= -4 Then
                'negative mod... make less likely
                iAdjMod_Height = -3
            End If

            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Weight >= 30 Then
                iAdjMod_Weight = 3
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Weight <= -30 Then
                iAdjMod_Weight = -3
            End If

        End If

        'do I pass
        'do I go
        If lPass = True Then
            ' While leaning toward a shot, the threshold is rescaled in turn by defense, height
            ' and weight, and then the open/double bonus is added. The first check the roll
            ' exceeds turns it into a tagged pass. For example, iFG 80, roll 78, defender 50 (+5%)
            ' gives 84; height -3% gives 81; a double at -20 gives 61, so the result is
            ' PassDoubled.
            mPossession.PlayerDecision = "Shot"
            iFG = Int(iFG * ((100 + iAdjMod_Defense) / 100))
            If iRoll > iFG Then
                lPass = False
                mPossession.PlayerDecision = "PassDef"
            End If
            If lPass = True Then
                iFG = Int(iFG * ((100 + iAdjMod_Height) / 100))
                If iRoll > iFG Then
                    lPass = False
                    mPossession.PlayerDecision = "PassHt"
                End If
            End If
            If lPass = True Then
                iFG = Int(iFG * ((100 + iAdjMod_Weight) / 100))
                If iRoll > iFG Then
                    lPass = False
                    mPossession.PlayerDecision = "PassWt"
                End If
            End If
            If lPass = True Then
                iFG = iFG + iTransMod
                If iRoll > iFG Then
                    lPass = False
                    mPossession.PlayerDecision = "PassDoubled"
                End If
            End If
            'shot failed
            'defense active... defense up/length height... defense
            If lPass = True Then
                '05032018
                lReturn = lPass
            Else

                lReturn = lPass

            End If

        Else
            'mods and determine shot type
            'defensive activity, pressure, defender height, defender speed
            iFG = Int(iFG * ((100 + iAdjMod_Defense) / 100))
            If iRoll <= iFG Then
                lPass = True
                mPossession.PlayerDecision = "ShotDef"

            End If
            If lPass = False Then
                iFG = Int(iFG * ((100 + iAdjMod_Height) / 100))
                If iRoll <= iFG Then
                    lPass = True
                    mPossession.PlayerDecision = "ShotHt"
                End If
            End If
            If lPass = False Then
                iFG = Int(iFG * ((100 + iAdjMod_Weight) / 100))
                If iRoll <= iFG Then
                    lPass = True
                    mPossession.PlayerDecision = "ShotWt"
                End If
            End If
            If lPass = False Then
                iFG = iFG + iTransMod
                If iRoll <= iFG Then
                    lPass = True
                    mPossession.PlayerDecision = "ShotOpen"
                End If
            End If

            If lPass = True Then
                lReturn = lPass
                mPossession.PlayerDecision = "Shot"
            Else
                lReturn = lPass
                mPossession.PlayerDecision = "Pass"
            End If

        End If

        Return lReturn

    End Function
    ''' <summary>
    ''' Returns the slot from 1 to 5 that receives the ball, weighted by Passing plus Scoring among
    ''' eligible players, with slot 1's weight doubled.
    ''' </summary>
    Function GetOutlet() As Integer

        Dim iReturn As Integer
        Dim iAdjMod(5) As Integer
        Dim iPercent(5) As Integer 'net percent
        Dim iTotal As Integer
        Dim iRoll As Integer
        Dim i As Integer
        Dim lLoopx As Boolean

        lLoopx = False
        iTotal = 0
        For i = 1 To 5
            iAdjMod(i) = 0
            iPercent(i) = 0
        Next i

        ' On an inbound, eligibility needs Passing and Handling of 50 or more and Position 4 or
        ' less.
        If mWorking.IsInbounds = True Then

            If mInGame(mWorking.Possession, 1).Rating_Passing >= 50 And mInGame(mWorking.Possession, 1).Rating_Handling >= 50 And mInGame(mWorking.Possession, 1).Position <= 4 Then
                lLoopx = True
                iAdjMod(1) = mInGame(mWorking.Possession, 1).Rating_Passing + mInGame(mWorking.Possession, 1).Rating_Scoring
                iAdjMod(1) *= 2
                iTotal += iAdjMod(1)
            End If
            If mInGame(mWorking.Possession, 2).Rating_Passing >= 50 And mInGame(mWorking.Possession, 2).Rating_Handling >= 50 And mInGame(mWorking.Possession, 2).Position <= 4 Then
                lLoopx = True
                iAdjMod(2) = mInGame(mWorking.Possession, 2).Rating_Passing + mInGame(mWorking.Possession, 2).Rating_Scoring
                iTotal += iAdjMod(2)
            End If
            If mInGame(mWorking.Possession, 3).Rating_Passing >= 50 And mInGame(mWorking.Possession, 3).Rating_Handling >= 50 And mInGame(mWorking.Possession, 3).Position <= 4 Then
                lLoopx = True
                iAdjMod(3) = mInGame(mWorking.Possession, 3).Rating_Passing + mInGame(mWorking.Possession, 3).Rating_Scoring
                iTotal += iAdjMod(3)
            End If
            If mInGame(mWorking.Possession, 4).Rating_Passing >= 50 And mInGame(mWorking.Possession, 4).Rating_Handling >= 50 And mInGame(mWorking.Possession, 4).Position <= 4 Then
                lLoopx = True
                iAdjMod(4) = mInGame(mWorking.Possession, 4).Rating_Passing + mInGame(mWorking.Possession, 4).Rating_Scoring
                iTotal += iAdjMod(4)
            End If
            If mInGame(mWorking.Possession, 5).Rating_Passing >= 50 And mInGame(mWorking.Possession, 5).Rating_Handling >= 50 And mInGame(mWorking.Possession, 5).Position <= 4 Then
                lLoopx = True
                iAdjMod(5) = mInGame(mWorking.Possession, 5).Rating_Passing + mInGame(mWorking.Possession, 5).Rating_Scoring
                iTotal += iAdjMod(5)
            End If

        Else

            'this checks for the possibilty to just push back over the time line
            If mInGame(mWorking.Possession, 1).Rating_Passing >= 50 And mInGame(mWorking.Possession, 1).Rating_Handling >= 60 And mInGame(mWorking.Possession, 1).Position <= 3 Then
                lLoopx = True
                iAdjMod(1) = mInGame(mWorking.Possession, 1).Rating_Passing + mInGame(mWorking.Possession, 1).Rating_Scoring
                iAdjMod(1) *= 2
                iTotal += iAdjMod(1)
            End If
            If mInGame(mWorking.Possession, 2).Rating_Passing >= 50 And mInGame(mWorking.Possession, 2).Rating_Handling >= 60 And mInGame(mWorking.Possession, 2).Position <= 3 Then
                lLoopx = True
                iAdjMod(2) = mInGame(mWorking.Possession, 2).Rating_Passing + mInGame(mWorking.Possession, 2).Rating_Scoring
                iTotal += iAdjMod(2)
            End If
            If mInGame(mWorking.Possession, 3).Rating_Passing >= 50 And mInGame(mWorking.Possession, 3).Rating_Handling >= 60 And mInGame(mWorking.Possession, 3).Position <= 3 Then
                lLoopx = True
                iAdjMod(3) = mInGame(mWorking.Possession, 3).Rating_Passing + mInGame(mWorking.Possession, 3).Rating_Scoring
                iTotal += iAdjMod(3)
            End If
            If mInGame(mWorking.Possession, 4).Rating_Passing >= 50 And mInGame(mWorking.Possession, 4).Rating_Handling >= 60 And mInGame(mWorking.Possession, 4).Position <= 3 Then
                lLoopx = True
                iAdjMod(4) = mInGame(mWorking.Possession, 4).Rating_Passing + mInGame(mWorking.Possession, 4).Rating_Scoring
                iTotal += iAdjMod(4)
            End If
            If mInGame(mWorking.Possession, 5).Rating_Passing >= 50 And mInGame(mWorking.Possession, 5).Rating_Handling >= 60 And mInGame(mWorking.Possession, 5).Position <= 3 Then
                lLoopx = True
                iAdjMod(5) = mInGame(mWorking.Possession, 5).Rating_Passing + mInGame(mWorking.Possession, 5).Rating_Scoring
                iTotal += iAdjMod(5)
            End If
        End If

        If iTotal > 0 Then
            For i = 1 To 5
                ' Shares are truncated to whole percents, for example weights 200 and 100 give 66
                ' and 33.
                iPercent(i) = Int(iAdjMod(i) / iTotal * 100)
            Next i
        End If

        ' With no eligible player, slot 1 receives the ball.
        If lLoopx = False Then

            'return 1 because this is the error, inbounder has to do something stupid
            iReturn = 1

        Else

            ' A roll of 1 to 99 walks the cumulative shares. With 66 and 33, a roll of 1-66 gives
            ' slot 1 and 67-99 gives slot 2. Any roll beyond the first four cumulative shares goes
            ' to slot 5.
            iRoll = RandomRange(1, 99)
            If iRoll <= iPercent(1) Then
                iReturn = 1
            ElseIf iRoll > iPercent(1) And iRoll <= iPercent(1) + iPercent(2) Then
                iReturn = 2
            ElseIf iRoll > iPercent(1) + iPercent(2) And iRoll <= iPercent(1) + iPercent(2) + iPercent(3) Then
                iReturn = 3
            ElseIf iRoll > iPercent(1) + iPercent(2) + iPercent(3) And iRoll <= iPercent(1) + iPercent(2) + iPercent(3) + iPercent(4) Then
                iReturn = 4
            Else
                iReturn = 5
            End If
        End If
        Return iReturn

    End Function

End Class
