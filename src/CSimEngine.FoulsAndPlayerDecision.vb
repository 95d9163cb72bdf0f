' Simulates one ball-handler moment by deciding whether the ball handler commits an offensive
' foul, whether they get injured, and what action they take. All three methods read the same
' shared state: the game state in mWorking, the ratings in mInGame and the stat lines in
' mInGameStats, all indexed by mWorking.Possession and PlayerWithBall. Possession side 0 is scored
' as home, as ScoreHome is used for that side. CheckForOffFoul and CheckForInjury each write a
' DisplayPBP entry when their event happens. GetPlayerDecision reads and clears flags in
' mPossession, then returns a base action string such as "Pass", "Shot", "Drive", "Dribble",
' "Dribble/Shot" or "Dribble/Dunk" after logging it.
Partial Public Class CSimEngine
    ''' <summary>
    ''' Builds a foul score from a 1-90 roll, scales and shifts it by handler, referee and clock
    ''' factors, and calls a foul when it reaches 100 minus a quarter of the defender's rating.
    ''' </summary>
    Function CheckForOffFoul() As Boolean
        Dim Value As Boolean
        Dim RandomNumber As Integer
        Dim Num As Integer
        Dim Defender As Integer
        ' Cleared up front; both outcome branches below set it again.
        mWorking.FoulOnPlay = False
        RandomNumber = RandomRange(1, 90)
        ' The defender is whoever stands at the ball's spot, and zero means nobody does. In that
        ' case the score is set to -1000 below, which keeps it far under any threshold.
        Defender = mWorking.DefenseLocation(mWorking.BallPosition)
        If Defender > 0 Then
            ' Lower discipline scales the roll up. For a roll of 80, discipline 90 gives Int(68) =
            ' 68, while discipline 30 gives Int(84) = 84.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 85 Then
                RandomNumber = CInt(Int(RandomNumber * 0.85))
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 70 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 85 Then
                RandomNumber = CInt(Int(RandomNumber * 0.9))
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 60 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 70 Then
                RandomNumber = Int(RandomNumber * 1)
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 45 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 60 Then
                RandomNumber = CInt(Int(RandomNumber * 1.025))
            Else
                RandomNumber = CInt(Int(RandomNumber * 1.05))
            End If
            ' Positions 12, 13 and 15 or higher add another 10% on top of the discipline factor.
            If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition >= 15 Then
                RandomNumber = CInt(Int(RandomNumber * 1.1))
            End If
        Else
            RandomNumber = -1000
        End If


        ' Fatigue term, where Int is applied before the *5. Energy 60 gives 40*5 = 200, and 200/50
        ' = 4. The "/" result is rounded into an Integer, so energy 95 gives 0.5, which rounds to
        ' 0, and energy 85 gives 1.5, which rounds to 2.
        Num = Int(100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) * 5
        Num = Num / 50
        RandomNumber = RandomNumber + Num
        ' A referee FoulRate above 10 raises the score and one below 10 lowers it. FoulRate 30
        ' adds Int(7.0) = 7, while FoulRate 0 adds Int(-3.5) = -4, because Int floors.
        RandomNumber = RandomNumber + Int((mRef.FoulRate - 10) * 0.35)
        ' The offense's own favor value is added and the other side's favor value is subtracted.
        If mWorking.Possession = 0 Then
            RandomNumber = RandomNumber + mRef.HomeFavor - mRef.VisitorFavor
        Else
            RandomNumber = RandomNumber + mRef.VisitorFavor - mRef.HomeFavor
        End If
        ' A handler sitting at exactly 5 fouls keeps only 65% of the score, so a foul is less
        ' likely.
        If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls = 5 Then
            RandomNumber = Int(RandomNumber * 0.65)
        End If
        ' High scorers (85 or more) get a further 15% cut, applied after every additive term.
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 85 Then
            RandomNumber = Int(RandomNumber * 0.85)
        End If
        ' With under 5 seconds left in the period the score becomes 0, so no offensive foul is
        ' called unless the defender rating is 400 or more.
        If mWorking.Minutes = 0 And mWorking.Seconds < 5 Then
            RandomNumber = 0
        End If
        ' Example: a defender rating of 80 gives a threshold of 100 - 20 = 80. If Defender was 0,
        ' this reads the defense's slot 0.
        If RandomNumber >= 100 - mInGame(mWorking.Defenders, Defender).Rating_Defender / 4 Then
            Value = True
            mWorking.FoulOnPlay = True
            ' A called foul ends the play as a dead ball with a new possession. Inbound and
            ' timeout states are explicitly cleared.
            ResetShotClock(True)
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.IsNewPossession = True
            mPossession.NewPlayStarted = True
        Else
            Value = False
            mWorking.FoulOnPlay = False
        End If
        If Value = True Then
            ' In GameType 5 the handler's foul count is capped at 5; every other game type counts
            ' without limit.
            If GameType = 5 Then
                If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls < 5 Then
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls += 1
                End If
            Else
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls += 1
            End If
            ' Stored immediately before the OffFoul play-by-play entry, so it holds this play's
            ' defender when that entry is written.
            intDefender = Defender
            DisplayPBP("OffFoul")
        End If
        Return Value
    End Function
    ''' <summary>
    ''' Injury happens on a 1-in-N roll. N comes from the handler's durability band and is scaled by
    ''' the team's training staff and the league injury factor, so a larger N means a rarer injury.
    ''' </summary>
    Function CheckForInjury() As Boolean
        Dim Value As Boolean
        Dim RandomNumber As Integer
        Dim tempmod As Double
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 80 Then
            RandomNumber = 650
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 60 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 80 Then
            RandomNumber = 450
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 40 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 60 Then
            RandomNumber = 300
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 20 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 40 Then
            RandomNumber = 180
        Else
            RandomNumber = 80
        End If
        ' A training staff value of 1 to 5 maps to 0.9 to 1.1, so higher staff values raise N and
        ' make injuries rarer. Example: Durability 70 gives 450, and staff 5 makes that Int(495) =
        ' 495.
        If TeamList.Item(mTeam(mWorking.Possession).TeamID).TrainingStaff = 1 Then
            tempmod = 0.9
        ElseIf TeamList.Item(mTeam(mWorking.Possession).TeamID).TrainingStaff = 2 Then
            tempmod = 0.95
        ElseIf TeamList.Item(mTeam(mWorking.Possession).TeamID).TrainingStaff = 3 Then
            tempmod = 1
        ElseIf TeamList.Item(mTeam(mWorking.Possession).TeamID).TrainingStaff = 4 Then
            tempmod = 1.05
        ElseIf TeamList.Item(mTeam(mWorking.Possession).TeamID).TrainingStaff = 5 Then
            tempmod = 1.1
        End If
        RandomNumber = CInt(Int(RandomNumber * tempmod))
        ' An InjuryFactor of zero or below disables injuries entirely.
        If League.InjuryFactor > 0 Then
            ' InjuryFactor acts as a percent. Continuing the example, 100 keeps N at 495 (1 in
            ' 495), while 200 gives Int(495/2) = 247, which roughly doubles the chance.
            RandomNumber = Int(RandomNumber / (League.InjuryFactor / 100))
            If RandomRange(1, RandomNumber) = 1 Then
                Value = True
                DisplayPBP("Injury")
            Else
                Value = False
            End If
        Else
            Value = False
        End If
        Return Value
    End Function
    ''' <summary>
    ''' First follows a called set play, or else makes a weighted pick from the handler's preference
    ''' ratings. A chain of overrides then applies in order: mismatch, first stage, pass off a
    ''' drive, three-point locations, clock, shot desire, and late game. Each later override can
    ''' replace an earlier result. It finishes by running the assist check, logging the play-by-play
    ''' and normalizing the result.
    ''' </summary>
    Function GetPlayerDecision() As String
        Dim Value As String
        Dim RandomNumber As Integer
        Dim Num As Integer
        Dim DecisionList(5) As Integer
        Dim DecisionBreak(5) As Integer
        Dim DecisionValue As Integer
        Dim PassOption As Integer
        Dim Defender As Integer
        Value = ""
        RandomNumber = 0
        ' Selects the assist-takeaway call at the end. The default 1 calls CheckAssistTakeaway(2),
        ' 2 calls it with 1, and 0 skips the call.
        Dim count As Integer = 1
        ' This single roll serves both the play-abandon check and the set-8 choice; those two
        ' never use it in the same call.
        RandomNumber = RandomRange(1, 100)


        ' Past stage 1, a roll above the coach's Strategy abandons the play and falls back to set
        ' 1. For a matched play the cutoff is Strategy - 5: with Strategy 70, a matched play
        ' breaks on rolls 66-100 and an unmatched one on 71-100.
        If mPossession.SpecificPlay = True And mPossession.PlayStage > 1 Then
            If mPossession.MatchedPlay Then
                If RandomNumber > mCoach(mWorking.Possession).Strategy - 5 Then 'A bit more play set execution
                    mPossession.SpecificPlay = False
                    mPossession.OffenseSet = 1
                End If
            ElseIf RandomNumber > mCoach(mWorking.Possession).Strategy Then
                mPossession.SpecificPlay = False
                mPossession.OffenseSet = 1
            End If
        End If
        ' Sets 7 and 9 pass at stage 1 and shoot afterward. Other set numbers leave Value empty
        ' here.
        If mPossession.SpecificPlay Then
            If mPossession.OffenseSet = 7 Then
                If mPossession.PlayStage = 1 Then
                    Value = "Pass"
                Else
                    Value = "Shot"
                End If
            ElseIf mPossession.OffenseSet = 8 Then
                If mPossession.PlayStage = 1 Then
                    ' For set 8 at stage 1, rolls 1-35 drive, 36-50 shoot and 51-100 pass.
                    If RandomNumber <= 35 Then
                        Value = "Drive"
                    ElseIf RandomNumber <= 50 Then
                        Value = "Shot"
                    Else
                        Value = "Pass"
                    End If
                Else
                    Value = "Shot"
                End If
            ElseIf mPossession.OffenseSet = 9 Then
                If mPossession.PlayStage = 1 Then
                    Value = "Pass"
                Else
                    Value = "Shot"
                End If
            End If
        Else
            ' Set -22 always opens with a dribble at stage 1.
            If mPossession.OffenseSet = -22 And mPossession.PlayStage = 1 Then
                Value = "Dribble"
            Else
                ' The first four weights are compared cumulatively against a 1-100 roll, and any
                ' roll above their sum becomes Pass. Example: weights 20/15/10/25 give Shot on
                ' 1-20, Dribble/Shot on 21-35, the post branch on 36-45, Drive on 46-70 and Pass
                ' on 71-100.
                DecisionList(1) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefCS
                DecisionList(2) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPullUp
                DecisionList(3) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPostUp
                DecisionList(4) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveKick + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot
                DecisionList(5) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPass
                ' These multipliers depend on the offense set. Sets 4 and 6 rescale only the
                ' DriveKick part of the drive weight and keep DriveShot whole.
                If mPossession.OffenseSet = 1 Then
                    DecisionList(1) = CInt(Int(DecisionList(1) * 0.9))
                    DecisionList(2) = CInt(Int(DecisionList(2) * 0.9))
                    DecisionList(3) = CInt(Int(DecisionList(3) * 0.9))
                    DecisionList(4) = CInt(Int(DecisionList(4) * 0.9))
                    DecisionList(5) = Int(DecisionList(5) * 1)
                ElseIf mPossession.OffenseSet = 2 Then
                    DecisionList(1) = Int(DecisionList(1) * 1)
                    DecisionList(2) = CInt(Int(DecisionList(2) * 0.9))
                    DecisionList(3) = CInt(Int(DecisionList(3) * 0.5))
                    DecisionList(4) = CInt(Int(DecisionList(4) * 1.1))
                    DecisionList(5) = Int(DecisionList(5) * 1)
                ElseIf mPossession.OffenseSet = 3 Then
                    DecisionList(1) = CInt(Int(DecisionList(1) * 1.1))
                    DecisionList(2) = Int(DecisionList(2) * 1)
                    DecisionList(3) = CInt(Int(DecisionList(3) * 0.75))
                    DecisionList(4) = CInt(Int(DecisionList(4) * 0.9))
                    DecisionList(5) = CInt(Int(DecisionList(5) * 0.9))
                ElseIf mPossession.OffenseSet = 4 Then
                    DecisionList(1) = CInt(Int(DecisionList(1) * 0.75))
                    DecisionList(2) = CInt(Int(DecisionList(2) * 0.75))
                    DecisionList(3) = CInt(Int(DecisionList(3) * 1.1))
                    DecisionList(4) = CInt(Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveKick * 0.75 + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot))
                    DecisionList(5) = Int(DecisionList(5) * 1)
                ElseIf mPossession.OffenseSet = 5 Then
                    DecisionList(1) = CInt(Int(DecisionList(1) * 0.9))
                    DecisionList(2) = Int(DecisionList(2) * 1)
                    DecisionList(3) = Int(DecisionList(3) * 1)
                    DecisionList(4) = CInt(Int(DecisionList(4) * 0.9))
                    DecisionList(5) = CInt(Int(DecisionList(5) * 1.1))
                ElseIf mPossession.OffenseSet = 6 Then
                    DecisionList(1) = Int(DecisionList(1) * 1)
                    DecisionList(2) = CInt(Int(DecisionList(2) * 0.9))
                    DecisionList(3) = CInt(Int(DecisionList(3) * 0.5))
                    DecisionList(4) = CInt(Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveKick * 1.1 + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot))
                    DecisionList(5) = CInt(Int(DecisionList(5) * 0.75))
                End If
                ' Catch-and-shoot is removed at positions 12, 13, 15 and 16, and on any
                ' first-stage touch.
                If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Or mWorking.BallPosition = 16 Or mPossession.PlayStage = 1 Then
                    DecisionList(1) = 0
                End If
                If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Or mWorking.BallPosition = 16 Then
                    DecisionList(2) = 0
                End If
                ' Post-up is cut to 15% for weak scorers inside. With the next test, post-up
                ' survives only at 12, 13 and 15 or higher.
                If mWorking.BallPosition >= 12 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring < 50 Then
                    DecisionList(3) = CInt(Int(DecisionList(3) * 0.15))
                End If
                If mWorking.BallPosition = 14 Or mWorking.BallPosition < 12 Then
                    DecisionList(3) = 0
                End If
                ' Driving is only an option from positions 1-9.
                If mWorking.BallPosition > 9 Then
                    DecisionList(4) = 0
                End If
                ' Man-to-man adjustments apply only out at positions 1-5. Strategy 3 halves
                ' catch-and-shoot and boosts driving by 50%. Strategy 4 boosts both jump-shot
                ' types by 25% and halves post-up and driving.
                If mPossession.DefenseSet = 1 And mTeam(mWorking.Defenders).M2MStrat = 3 Then
                    If mWorking.BallPosition <= 5 Then
                        DecisionList(1) = CInt(Int(DecisionList(1) * 0.5))
                        DecisionList(4) = CInt(Int(DecisionList(4) * 1.5))
                    End If
                ElseIf mPossession.DefenseSet = 1 And mTeam(mWorking.Defenders).M2MStrat = 4 Then
                    If mWorking.BallPosition <= 5 Then
                        DecisionList(1) = CInt(Int(DecisionList(1) * 1.25))
                        DecisionList(2) = CInt(Int(DecisionList(2) * 1.25))
                        DecisionList(3) = CInt(Int(DecisionList(3) * 0.5))
                        DecisionList(4) = CInt(Int(DecisionList(4) * 0.5))
                    End If
                End If
                ' At position 1, part of the catch-and-shoot weight is moved to other actions. The
                ' additions read the old value first: CS 40 adds 8 to pull-up and 20 to drive, and
                ' CS is then left at 12.
                If mWorking.BallPosition = 1 Then
                    DecisionList(2) = CInt(DecisionList(2) + Int(DecisionList(1) * 0.2))
                    DecisionList(4) = CInt(DecisionList(4) + Int(DecisionList(1) * 0.5))
                    DecisionList(1) = CInt(Int(DecisionList(1) * 0.3))
                End If
                DecisionValue = RandomRange(1, 100)

                If DecisionValue <= DecisionList(1) Then
                    Value = "Shot"
                ElseIf DecisionValue <= DecisionList(1) + DecisionList(2) Then
                    Value = "Dribble/Shot"
                ElseIf DecisionValue <= DecisionList(1) + DecisionList(2) + DecisionList(3) Then
                    ' The post-up branch does a fresh roll, and a result below PrefRA turns into a
                    ' dunk attempt.
                    RandomNumber = RandomRange(1, 100)
                    If RandomNumber < mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefRA Then
                        Value = "Dribble/Dunk"
                    Else
                        Value = "Shot"
                    End If
                ElseIf DecisionValue <= DecisionList(1) + DecisionList(2) + DecisionList(3) + DecisionList(4) Then
                    Value = "Drive"
                Else
                    Value = "Pass"
                End If
                ' Size mismatches can override a jump shot. On the perimeter (11 or below, or 14),
                ' a defender more than 5 taller or at least 30 heavier makes a drive likely.
                ' Example: DriveKick 20 plus DriveShot 20 gives Int(60), so a roll of 60 or less
                ' means Drive.
                Defender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                If (Value = "Shot" Or Value = "Dribble/Shot") And Defender > 0 Then
                    If (mWorking.BallPosition <= 11 Or mWorking.BallPosition = 14) Then
                        If mInGame(mWorking.Defenders, Defender).Height - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Height > 5 Or mInGame(mWorking.Defenders, Defender).Weight - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight >= 30 Then
                            RandomNumber = RandomRange(1, 100)
                            If RandomNumber <= Int(((mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveKick + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot) * 1.5)) Then
                                Value = "Drive"
                            End If
                        End If
                    ElseIf mWorking.BallPosition >= 12 Then
                        ' Inside, a handler more than 5 taller or at least 40 heavier than the
                        ' defender can turn the shot into a dunk, with a chance of 1.5 times
                        ' PrefRA.
                        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Height - mInGame(mWorking.Defenders, Defender).Height > 5 Or mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight - mInGame(mWorking.Defenders, Defender).Weight >= 40 Then
                            RandomNumber = RandomRange(1, 100)
                            If RandomNumber <= Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefRA * 1.5) Then
                                Value = "Dribble/Dunk"
                            End If
                        End If
                    End If
                End If
                ' Not applies only to the set comparison, so this block runs on stage 1 of any set
                ' other than -22. An outside shot at 5 or below becomes a pass 85% of the time;
                ' any other result, including drives and inside shots, becomes a pass 40% of the
                ' time.
                If Not mPossession.OffenseSet = -22 And mPossession.PlayStage = 1 Then
                    RandomNumber = RandomRange(1, 100)
                    If Value = "Shot" And mWorking.BallPosition <= 5 Then
                        If RandomNumber <= 85 Then
                            Value = "Pass"
                        End If
                    ElseIf RandomNumber <= 40 Then
                        Value = "Pass"
                    End If
                End If
                ' A kick-out receiver from a drive gets re-decided here. The catch-and-shoot share
                ' picks Shot, so CS 30 and PullUp 10 give Int(75), and a roll of 75 or less means
                ' Shot. Weak three-point location ratings (total 5 or less) force a pull-up
                ' instead.
                If mPossession.PassedOffDrive = True Then
                    count = 0
                    DecisionList(1) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefCS
                    DecisionList(2) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPullUp
                    DecisionValue = RandomRange(1, 100)
                    If mWorking.BallPosition <= 5 And DecisionList(1) + DecisionList(2) > 0 Then
                        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner <= 5 Then
                            Value = "Dribble/Shot"
                        Else
                            If DecisionValue <= Int((DecisionList(1) / (DecisionList(1) + DecisionList(2))) * 100) Then
                                Value = "Shot"
                            Else
                                Value = "Dribble/Shot"
                            End If
                        End If
                    ElseIf mWorking.BallPosition > 5 Then
                        If Not Value = "Dribble/Dunk" Then
                            If mWorking.BallPosition >= 12 And Not mWorking.BallPosition = 14 Then
                                RandomNumber = RandomRange(1, 100)
                                If RandomNumber < mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefRA Then
                                    Value = "Dribble/Dunk"
                                Else
                                    Value = "Shot"
                                End If
                            Else
                                Value = "Shot"
                            End If
                        End If
                    Else
                        ' Reached at position 5 or below when both jump-shot preferences are zero.
                        Value = "Pass"
                    End If
                    ' The flag is consumed so that only the touch right after the drive is
                    ' affected.
                    mPossession.PassedOffDrive = False
                End If
                ' A handler with no three-point location rating always passes from positions 1-5,
                ' unless the clock rule below fires.
                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner = 0 And mWorking.BallPosition <= 5 Then
                    Value = "Pass"
                End If
                ' Clock pressure uses the game clock (only when Minutes is 0) or the shot clock.
                ' With 1 second or less the result is always Shot. With 3 seconds or less, weak
                ' location shooters at 5 or below pull up instead.
                If (mWorking.Minutes = 0 And mWorking.Seconds <= 3) Or mWorking.ShotClock <= 3 Then
                    If (mWorking.Minutes = 0 And mWorking.Seconds <= 1) Or mWorking.ShotClock <= 1 Then
                        Value = "Shot"
                    ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner <= 5 And mWorking.BallPosition <= 5 Then
                        Value = "Dribble/Shot"
                    Else
                        Value = "Shot"
                    End If
                End If
                ' After a pass out of a double team, the assist takeaway check is skipped for this
                ' touch.
                If mPossession.PassedOffDouble Then
                    count = 0
                    mPossession.PassedOffDouble = False
                End If
                If Value = "Shot" Or Value = "Dribble/Shot" Then
                    GetShotDesire()
                    If mPossession.PlayerDecision = "Shot" And Value = "Dribble/Shot" Then
                        mPossession.PlayerDecision = "Dribble/Shot"
                    End If
                    Value = mPossession.PlayerDecision
                    If Value = "Dribble/Shot" Then
                        count = 2
                    End If
                Else
                    ' After a right pass, a non-dunk result becomes Shot and is stored as the
                    ' possession's decision, and the assist check is skipped.
                    If mPossession.MadeRightPass Then
                        count = 0
                        If Value <> "Dribble/Dunk" Then
                            Value = "Shot"
                        End If
                        mPossession.PlayerDecision = Value
                        mPossession.MadeRightPass = False
                    End If
                End If

            End If
        End If
        ' Under man-to-man, an empty spot 16 forces a shot on every path, set plays included.
        If mWorking.BallPosition = 16 And mWorking.DefenseLocation(16) = 0 And mPossession.DefenseSet = 1 Then
            Value = "Shot"
        End If
        ' Late-game logic applies only in quarter 4 or later with 1 minute or less showing. A
        ' leading offense below position 15 with at least 5 seconds on the shot clock passes 75%
        ' of the time.
        If mWorking.Quarter >= 4 And mWorking.Minutes <= 1 Then
            If mWorking.Possession = 0 Then
                If mWorking.ScoreHome - mWorking.ScoreAway > 0 And mWorking.BallPosition < 15 And mWorking.ShotClock >= 5 Then
                    RandomNumber = RandomRange(1, 100)
                    If RandomNumber <= 75 Then
                        Value = "Pass"
                    End If
                Else
                    If mWorking.ScoreAway - mWorking.ScoreHome > 0 Then
                        ' When trailing by 3 or more with 10 seconds or less left, a capable
                        ' three-point shooter at 5 or below is forced to shoot.
                        If mWorking.ScoreAway - mWorking.ScoreHome >= 3 And mWorking.Minutes = 0 And mWorking.Seconds <= 10 Then
                            If (mWorking.BallPosition <= 5) Then
                                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner > 5 Then
                                    Value = "Shot"
                                End If
                            End If
                        Else
                            ' Otherwise Num counts 48-second chunks left plus one. For example,
                            ' 1:30 gives Int(90/48) + 1 = 2, so a deficit over 6 with the shot
                            ' clock at 18 or less triggers a 75% forced shot.
                            Num = Int(((mWorking.Minutes * 60) + mWorking.Seconds) / 48) + 1
                            If mWorking.ShotClock <= 18 And mWorking.ScoreAway - mWorking.ScoreHome > Num * 3 Then
                                RandomNumber = RandomRange(1, 100)
                                If RandomNumber <= 75 Then
                                    If mWorking.BallPosition > 5 Then
                                        Value = "Shot"
                                    Else
                                        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner > 5 Then
                                            Value = "Shot"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' Mirror of the home case for the away side.
                If mWorking.ScoreAway - mWorking.ScoreHome > 0 And mWorking.BallPosition < 15 And mWorking.ShotClock >= 5 Then
                    RandomNumber = RandomRange(1, 100)
                    If RandomNumber <= 75 Then
                        Value = "Pass"
                    End If
                Else
                    If mWorking.ScoreHome - mWorking.ScoreAway > 0 Then
                        If mWorking.ScoreHome - mWorking.ScoreAway >= 3 And mWorking.Minutes = 0 And mWorking.Seconds <= 10 Then
                            If (mWorking.BallPosition <= 5) Then
                                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner > 5 Then
                                    Value = "Shot"
                                End If
                            End If
                        Else
                            Num = Int(((mWorking.Minutes * 60) + mWorking.Seconds) / 48) + 1
                            If mWorking.ShotClock <= 18 And mWorking.ScoreHome - mWorking.ScoreAway > Num * 3 Then
                                RandomNumber = RandomRange(1, 100)
                                If RandomNumber <= 75 Then
                                    If mWorking.BallPosition > 5 Then
                                        Value = "Shot"
                                    Else
                                        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner > 5 Then
                                            Value = "Shot"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Cleared on every call, so only the first decision after a new play sees it set.
        mPossession.NewPlayStarted = False
        ' Only runs when an assist is pending; count chooses the argument or skips the call.
        If mWorking.PotentialAssistBy > 0 And count = 1 Then
            CheckAssistTakeaway(2)
        ElseIf mWorking.PotentialAssistBy > 0 And count = 2 Then
            CheckAssistTakeaway(1)
        End If
        ' Pass variants set PassTarget from GetPassOption before logging. Each variant logs its
        ' own play-by-play key and is then normalized to plain "Pass" or "Shot", so callers only
        ' see base action names.
        If Value = "Pass" Then
            PassOption = GetPassOption()
            mPossession.PassTarget = PassOption
            DisplayPBP("PassNormal")
        ElseIf Value = "PassDef" Then
            PassOption = GetPassOption()
            mPossession.PassTarget = PassOption
            DisplayPBP("PassDef")
            Value = "Pass"
        ElseIf Value = "PassHt" Then
            PassOption = GetPassOption()
            mPossession.PassTarget = PassOption
            DisplayPBP("PassHt")
            Value = "Pass"
        ElseIf Value = "PassWt" Then
            PassOption = GetPassOption()
            mPossession.PassTarget = PassOption
            DisplayPBP("PassWt")
            Value = "Pass"
        ElseIf Value = "PassDoubled" Then
            PassOption = GetPassOption()
            mPossession.PassTarget = PassOption
            DisplayPBP("PassDoubled")
            Value = "Pass"
        ElseIf Value = "Shot" Then
            DisplayPBP("ShotNormal")
        ElseIf Value = "ShotDef" Then
            DisplayPBP("ShotDef")
            Value = "Shot"
        ElseIf Value = "ShotHt" Then
            DisplayPBP("ShotHt")
            Value = "Shot"
        ElseIf Value = "ShotWt" Then
            DisplayPBP("ShotWt")
            Value = "Shot"
        ElseIf Value = "ShotOpen" Then
            DisplayPBP("ShotOpen")
            Value = "Shot"
        ElseIf Value = "Drive" Then
            DisplayPBP("DriveNormal")
        ElseIf Value = "Dribble" Then
            DisplayPBP("Dribble")
        ElseIf Value = "Dribble/Shot" Then
            DisplayPBP("Dribble/Shot")
        ElseIf Value = "Dribble/Dunk" Then
            DisplayPBP("Dribble/Dunk")
        End If
        Return Value
    End Function
End Class
