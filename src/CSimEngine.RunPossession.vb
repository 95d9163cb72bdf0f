Option Strict Off
Option Explicit On
Partial Public Class CSimEngine

    ''' <summary>
    ''' Set by the caller before Initialize (dayschedule: SimGame.VisitorID). Jersey 0, 1 or 2 picks
    ''' the home, away or alternate set; control 1 marks a human side (a simulated game has none).
    ''' </summary>
    Public VisitorID As Integer
    Public HomeJersey As Integer
    Public VisitorJersey As Integer
    ''' <summary>
    ''' Control 0 marks a side the engine substitutes for. A coach's second technical sets the
    ''' control to 0, so the engine runs that side from then on.
    ''' </summary>
    Public HomeControl As Integer
    Public VisitorControl As Integer

    Private PaceAdj As Integer
    Private bBlowoutOn As Boolean
    ''' <summary>
    ''' The defender guarding a fast break, from FastBreak or PassStealFastBreak to FastBreakShot.
    ''' </summary>
    Private intBack As Integer
    ''' <summary>
    ''' The possession from before a technical, given back after the technical free throw.
    ''' </summary>
    Private intTechPossession As Integer
    ''' <summary>
    ''' Every technical path in ExecutePossession sets this to 1, and ShootTech takes one off after
    ''' its single shot.
    ''' </summary>
    Private iTechShots As Integer

    ''' <summary>
    ''' Sizes the per-side arrays. Index 0 is the home side and 1 the away side, matching Possession
    ''' 0 scoring to ScoreHome. The other dimension is 1 to 5 for the floor or 1 to 12 for the
    ''' roster, and the loops here never read index 0 of it.
    ''' </summary>
    Public Sub New()
        ReDim mInGame(1, 5)
        ReDim mInGameStats(1, 5)
        ReDim mTeam(1)
        ReDim mPlayers(1, 12)
        ReDim mStats(1, 12)
        ReDim mCoach(1)
        ReDim intLineup(1, 5)
    End Sub

#Region "Possession loop"

    ''' <summary>
    ''' Runs the steps of play until the ball is dead or the game is over; the first step of the
    ''' game is the tip. A step that runs the period clock out ends the period once any free throws
    ''' awarded before the horn are taken. In league games the ball handler can get hurt at the
    ''' start of a possession that begins in live play (a rebound or a steal): he leaves the game
    ''' and gets his injury after it (endurance 0). A CPU side replaces a fouled-out or hurt player
    ''' at once.
    ''' </summary>
    Private Sub RunPossession()
        Dim t As Integer
        Dim i As Integer
        Dim bSub As Boolean
        ' At the start of a game the tip overrides whatever flag was left behind.
        If mWorking.IsStartOfGame Then mPossession.PlayFlag = "JumpBall"
        Do
            ' The injury roll runs only in league games (GameType 1 to 99), on a new possession
            ' that continues from live play with a slot holding the ball. It also needs GameDate
            ' above 26 or summer injuries allowed.
            If mPossession.PlayFlag = "ContinuePossession" And mWorking.IsNewPossession And GameType > 0 And GameType < 100 Then
                If (League.GameDate > 26 Or League.AllowSummerInjuries) And mWorking.PlayerWithBall > 0 And mWorking.IsInbounds Then
                    If CheckForInjury() Then
                        ' Endurance 0 together with IsOutOfGame lets CheckForSubs take him off.
                        ' The dead ball makes this a stoppage for the change.
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Endurance = 0
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).IsOutOfGame = True
                        mWorking.IsDeadball = True
                        CheckForSubs()
                    End If
                End If
            End If
            ExecutePossession()
            ' After each step, one CheckForSubs covers both sides when any filled slot on a side
            ' with control 0 has six fouls or is out of the game. A human side keeps such a player
            ' until its own change.
            bSub = False
            For t = 0 To 1
                For i = 1 To 5
                    If mInGame(t, i).PlayerID > 0 And (mInGameStats(t, i).Fouls >= 6 Or mInGame(t, i).IsOutOfGame) And ((t = 0 And HomeControl = 0) Or (t = 1 And VisitorControl = 0)) Then bSub = True
                Next i
            Next t
            If bSub Then CheckForSubs()
            ' The period ends only when the clock is out and no free throw is pending. Free throws
            ' awarded at the horn are taken on later passes, and EndQuarter runs on the pass after
            ' the last one changes the flag. Loop Until tests after the body, so at least one step
            ' always runs.
            If mWorking.QSeconds <= 0 And mPossession.PlayFlag <> "ShootFreeThrow" And mPossession.PlayFlag <> "ShootTech" Then EndQuarter()
        Loop Until mWorking.IsDeadball Or mWorking.IsEndOfGame
    End Sub

    ''' <summary>
    ''' The horn: stores the running score of the period, ends the game when the fourth period or an
    ''' overtime ends with a winner (EndGame), or starts the next period: a five-minute overtime opens
    ''' with a tip, the second and third quarters go to the side that lost the opening tip and the
    ''' fourth to the other. Team fouls start again and the break rests every player.
    ''' </summary>
    Private Sub EndQuarter()
        Dim t As Integer
        Dim j As Integer
        Dim dRest As Double
        UpdateLineupStats()
        ' Period scores go to slots 4, 8, 12 and 16 for quarters 1 to 4, and to 17 to 20 for
        ' overtimes 5 to 8. For example, quarter 2 stores at 8 and the first overtime (quarter 5)
        ' at 17. A ninth period or later is not stored.
        If mWorking.Quarter <= 4 Then
            mWorking.HomeScore(mWorking.Quarter * 4) = mWorking.ScoreHome
            mWorking.VisitorScore(mWorking.Quarter * 4) = mWorking.ScoreAway
        ElseIf mWorking.Quarter <= 8 Then
            mWorking.HomeScore(mWorking.Quarter + 12) = mWorking.ScoreHome
            mWorking.VisitorScore(mWorking.Quarter + 12) = mWorking.ScoreAway
        End If
        mWorking.IsDeadball = True
        ' From the fourth period on, any unequal score ends the game, and a tie goes on to
        ' overtime. Before the fourth the game never ends here.
        If mWorking.Quarter >= 4 And mWorking.ScoreHome <> mWorking.ScoreAway Then
            sGamePBP = sGamePBP & "<br><br>That's the game! Final score: " & mTeam(1).TeamName & " " & mWorking.ScoreAway & ", " & mTeam(0).TeamName & " " & mWorking.ScoreHome
            mWorking.IsEndOfGame = True
            EndGame()
            Exit Sub
        End If
        If mWorking.Quarter >= 4 Then
            sGamePBP = sGamePBP & "<br><br>The score is tied at the horn - we are going to overtime!"
        Else
            ' Choose is only reached for quarters 1 to 3, because quarter 4 and later take the
            ' overtime message above.
            sGamePBP = sGamePBP & "<br><br>That's the end of the " & Choose(mWorking.Quarter, "1st", "2nd", "3rd") & " quarter"
        End If

        mWorking.Quarter = mWorking.Quarter + 1
        ' Overtime lasts 300 seconds. Regulation lasts 720 for GameType below 7 or equal to 100,
        ' and 600 otherwise.
        If mWorking.Quarter > 4 Then
            mWorking.QSeconds = 300
        ElseIf GameType < 7 Or GameType = 100 Then
            mWorking.QSeconds = 720
        Else
            mWorking.QSeconds = 600
        End If
        ' Splits the clock for display. For example, 720 gives 12 minutes and 0 seconds, and 300
        ' gives 5 and 0.
        mWorking.Minutes = Int(mWorking.QSeconds / 60)
        mWorking.Seconds = mWorking.QSeconds - mWorking.Minutes * 60
        mWorking.ShotClock = 24
        mWorking.TeamFoulsHome = 0
        mWorking.TeamFoulsAway = 0
        mWorking.BonusHome = False
        mWorking.BonusAway = False

        ' The break before the third quarter restores 25 energy and other breaks restore 10,
        ' capped at MaxHealth. Both the roster and the on-floor arrays are raised. Example: energy
        ' 80 and max 95 at the third quarter gives Min(95, 105) = 95.
        If mWorking.Quarter = 3 Then dRest = 25 Else dRest = 10
        For t = 0 To 1
            For j = 1 To 12
                mPlayers(t, j).Rating_CurrentEnergy = Math.Min(mPlayers(t, j).Rating_MaxHealth, mPlayers(t, j).Rating_CurrentEnergy + dRest)
            Next j
            For j = 1 To 5
                mInGame(t, j).Rating_CurrentEnergy = Math.Min(mInGame(t, j).Rating_MaxHealth, mInGame(t, j).Rating_CurrentEnergy + dRest)
                ' Restores the original matchups, undoing switches such as the one SetPlaces makes
                ' at stage 3.
                mInGame(t, j).DefendedBy = mInGame(t, j).DefendedByOrig
            Next j
        Next t

        mWorking.PotentialAssistBy = 0
        mWorking.BasketScored = False
        mWorking.FoulOnPlay = False
        mWorking.IsInbounds = False
        mWorking.IsNewPossession = True
        mWorking.BallPosition = 0
        If mWorking.Quarter > 4 Then
            mPossession.PlayFlag = "JumpBall"
        Else
            If mWorking.Quarter = 4 Then
                ' Defenders is always set to the side opposite the new Possession.
                mWorking.Possession = 1 - mWorking.PossessionArrow
            Else
                mWorking.Possession = mWorking.PossessionArrow
            End If
            mWorking.Defenders = 1 - mWorking.Possession
            mPossession.PlayFlag = "ContinuePossession"
        End If
        ' Runs last, so substitutions take effect before the new period's first step.
        CheckForSubs()
    End Sub

    ''' <summary>
    ''' One free throw by the fouled player (ShootingPlayer when set). A make counts for the score
    ''' and the plus/minus. After the last shot a make gives the other side the ball and a miss is
    ''' rebounded from the lane (ReboundBallFT).
    ''' </summary>
    Private Sub ShootFreeThrow()
        Dim bMade As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim bOnFloor As Boolean
        mWorking.IsDeadball = True
        ' ShootingPlayer, when non-zero, names the fouled slot and overrides the current ball
        ' handler.
        If ShootingPlayer > 0 Then mWorking.PlayerWithBall = ShootingPlayer
        mWorking.BallPosition = 14
        With mInGame(mWorking.Possession, mWorking.PlayerWithBall)
            ' A make needs the roll (1 to 100) plus half the missing energy, truncated, to be at
            ' or below the FT rating. Example: energy 90 and FT 80 give a penalty of 5, so rolls 1
            ' to 75 make, a 75% chance.
            bMade = RandomRange(1, 100) + Int((100 - .Rating_CurrentEnergy) / 2) <= .Rating_FT
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTA += 1
            If bMade Then
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTM += 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points += 1
                If mWorking.Possession = 0 Then mWorking.ScoreHome += 1 Else mWorking.ScoreAway += 1
                UpdateExtraTeamStats(1)
                ' Plus/minus: each of the scoring side's five gains 1, and each of the other
                ' side's five loses 1.
                For x = 1 To 5
                    mInGameStats(mWorking.Possession, x).OnFloor += 1
                    mInGameStats(mWorking.Defenders, x).OnFloor -= 1
                Next x
                ' Roster players not found among their side's five by PlayerID get OffFloor +1 on
                ' the scoring side and -1 on the other.
                For x = 1 To 12
                    For t As Integer = 0 To 1
                        bOnFloor = False
                        For y = 1 To 5
                            If mPlayers(t, x).PlayerID = mInGame(t, y).PlayerID Then bOnFloor = True
                        Next y
                        If Not bOnFloor Then mStats(t, x).OffFloor += If(t = mWorking.Possession, 1, -1)
                    Next t
                Next x
                sGamePBP = sGamePBP & "<br>" & .LastName & " hits the free throw"
            Else
                sGamePBP = sGamePBP & "<br>" & .LastName & " misses the free throw"
            End If
        End With

        ' While shots remain, the flag stays ShootFreeThrow. The dead ball still stops
        ' RunPossession's loop, and its horn check waits.
        mPossession.FoulShotsLeft = mPossession.FoulShotsLeft - 1
        If mPossession.FoulShotsLeft > 0 Then
            mPossession.PlayFlag = "ShootFreeThrow"
            Exit Sub
        End If
        mPossession.IsShootingFoul = False
        ShootingPlayer = 0
        ShootingTeam = 0
        ' After a made last shot, NewPossession gives the ball to the other side. With IsInbounds
        ' False and the ball still dead, RunPossession's loop stops, and the next possession
        ' starts from ContinuePossession.
        If bMade Then
            mWorking.BasketScored = True
            NewPossession()
            mWorking.IsInbounds = False
            mPossession.PlayFlag = "ContinuePossession"
        Else
            ' A miss leaves the ball live, so RunPossession keeps looping and the next pass plays
            ' the rebound from the lane.
            mPossession.PlayResult = "FT Miss"
            mWorking.FoulOnPlay = True
            mWorking.IsDeadball = False
            mPossession.PlayFlag = "ReboundBallFT"
        End If
    End Sub

    ''' <summary>
    ''' Lines both sides up for the rebound of a missed last free throw, the shooter at the line (14),
    ''' two team-mates in the lane and the defenders on the inside spots, and plays the rebound.
    ''' </summary>
    Private Sub ReboundBallFT()
        ' Example: with shooter slot 3, slots 1, 2, 4 and 5 go to spots 12, 13, 1 and 2 in that
        ' order. Defenders 1 to 5 always take 16, 15, 10, 11 and 1 by number. PlayerWithBall must
        ' be a slot from 1 to 5, or all five slots would take a spot and overrun iOffSpot.
        Dim iOffSpot() As Integer = {12, 13, 1, 2}
        Dim iDefSpot() As Integer = {16, 15, 10, 11, 1}
        Dim i As Integer
        Dim k As Integer
        ' All three location arrays are cleared first, so no spot from the earlier play survives.
        For i = 1 To 16
            mWorking.OffenseLocation(i) = 0
            mWorking.DefenseLocation(i) = 0
            mWorking.DefenseLocation2(i) = 0
        Next i
        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
        k = 0
        For i = 1 To 5
            If i <> mWorking.PlayerWithBall Then
                mWorking.OffenseLocation(iOffSpot(k)) = i
                k = k + 1
            End If
            mWorking.DefenseLocation(iDefSpot(i - 1)) = i
        Next i
        mWorking.BallPosition = 14
        ReboundBall()
    End Sub

    ''' <summary>
    ''' A simulated game draws no scoreboard. As on the live page, the shot clock is kept at 0 or
    ''' above and each side's offense and defense ratings follow the five on the floor.
    ''' </summary>
    Public Sub UpdateScoreboard()
        Dim t As Integer
        Dim i As Integer
        Dim iDef As Integer
        Dim iOff As Integer
        If mWorking.ShotClock < 0 Then mWorking.ShotClock = 0
        For t = 0 To 1
            iDef = 0
            iOff = 0
            For i = 1 To 5
                iDef = iDef + mInGame(t, i).Rating_Defender
                iOff = iOff + mInGame(t, i).Rating_Scoring
            Next i
            ' Int of the mean of the five. Example: defender ratings 70, 65, 60, 55 and 52 add to
            ' 302, giving 60.
            mTeam(t).TeamDefense = Int(iDef / 5)
            mTeam(t).TeamOffense = Int(iOff / 5)
        Next t
    End Sub

    ''' <summary>
    ''' One step of play: a technical is settled first, then the step PlayFlag names runs.
    ''' </summary>
    Private Sub ExecutePossession()
        Dim intTeam As Integer
        Dim intPlayer As Integer
        Dim iRandom As Integer
        Dim iBeDriven As Integer

        ' A technical flagged before this step gives the other side one free throw with a dead
        ' ball at spot 1. The side that had the ball is saved for ShootTech.
        If mWorking.HomeTech = True Then
            sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mCoach(0).CoachName & "."

            intTechPossession = mWorking.Possession
            mWorking.Possession = 1
            mWorking.Defenders = 0
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.BallPosition = 1

            mRef.HomeTechs = mRef.HomeTechs + 1
            ' A second technical ejects the coach. In league games the coach from GetCoachID(2)
            ' takes over, with Temper 11 minus Personality and StrategyAddition 2 for strategy
            ' 90+, 1 for 80 to 89, and 0 otherwise; for example, strategy 85 gives 1. A third or
            ' later technical leaves HomeFavor unchanged.
            If mRef.HomeTechs = 2 Then
                sGamePBP = sGamePBP & "<br>" & mRef.RefName & " has ejected " & mCoach(0).CoachName & " from the game."
                If GameType > 0 And GameType < 100 Then
                    mCoach(0).CoachName = NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetLastName
                    mCoach(0).Temper = 11 - NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).Personality
                    mCoach(0).Strategy = NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetStrategy(1)
                    If mCoach(0).Strategy >= 90 Then
                        mCoach(0).StrategyAddition = 2
                    ElseIf mCoach(0).Strategy >= 80 Then
                        mCoach(0).StrategyAddition = 1
                    Else
                        mCoach(0).StrategyAddition = 0
                    End If
                    mCoach(0).CoachPhoto = NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetNonPlayerPhoto
                Else
                    mCoach(0).CoachName = mTeam(0).TeamAbbrev & " AST COACH"
                End If
                HomeControl = 0
                mRef.HomeFavor = -2
            ElseIf mRef.HomeTechs < 2 Then
                mRef.HomeFavor = -2
            End If

            iTechShots = 1
            mPossession.PlayFlag = "ShootTech"
        ElseIf mWorking.VisitorTech = True Then
            sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mCoach(1).CoachName & "."

            intTechPossession = mWorking.Possession
            mWorking.Possession = 0
            mWorking.Defenders = 1
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.BallPosition = 1

            mRef.VisitorTechs = mRef.VisitorTechs + 1
            If mRef.VisitorTechs = 2 Then
                sGamePBP = sGamePBP & "<br>" & mRef.RefName & " has ejected " & mCoach(1).CoachName & " from the game."
                If GameType > 0 And GameType < 100 Then
                    mCoach(1).CoachName = NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetLastName
                    mCoach(1).Temper = 11 - NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).Personality
                    mCoach(1).Strategy = NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetStrategy(1)
                    If mCoach(1).Strategy >= 90 Then
                        mCoach(1).StrategyAddition = 2
                    ElseIf mCoach(1).Strategy >= 80 Then
                        mCoach(1).StrategyAddition = 1
                    Else
                        mCoach(1).StrategyAddition = 0
                    End If
                    mCoach(1).CoachPhoto = NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetNonPlayerPhoto
                Else
                    mCoach(1).CoachName = mTeam(1).TeamAbbrev & " AST COACH"
                End If
                VisitorControl = 0
                mRef.VisitorFavor = -2
            ElseIf mRef.VisitorTechs < 2 Then
                mRef.VisitorFavor = -2
            End If

            iTechShots = 1
            mPossession.PlayFlag = "ShootTech"
        End If

        ' With no technical pending, each of the ten players has a 1-in-60 chance to argue. Once
        ' WorkRefPlayer flags a technical on a side, that side's remaining players in this pass
        ' get no roll.
        If mWorking.HomeTech = False And mWorking.VisitorTech = False Then
            For intTeam = 0 To 1
                For intPlayer = 1 To 5
                    iBeDriven = RandomRange(1, 60)
                    If (intTeam = 0 And mWorking.HomeTech = True) Or (intTeam = 1 And mWorking.VisitorTech = True) Then
                        iBeDriven = 0
                    End If
                    If iBeDriven = 1 Then
                        iRandom = RandomRange(1, 95)
                        ' An argument calls WorkRefPlayer when a roll of 1 to 95 reaches the
                        ' threshold. In GameType 0 or 100 the threshold is Attitude times 0.55
                        ' plus 45; other games use the league Personality times 0.45 in place of
                        ' 45. Example: Attitude 60 gives 33 + 45 = 78, so rolls 78 to 95 (18 of
                        ' 95) pass.
                        If GameType = 0 Or GameType = 100 Then
                            If iRandom >= Int(mInGame(intTeam, intPlayer).Attitude * 0.55 + 45) Then
                                WorkRefPlayer(intTeam, intPlayer)
                            End If
                        Else
                            If iRandom >= Int(mInGame(intTeam, intPlayer).Attitude * 0.55 + PlayerList.Item(mInGame(intTeam, intPlayer).PlayerID).Personality * 0.45) Then
                                WorkRefPlayer(intTeam, intPlayer)
                            End If
                        End If
                    End If
                Next intPlayer
            Next intTeam
            ' The same hand-over as above but without counting toward ejection. The home side is
            ' checked first.
            If mWorking.HomeTech Then
                intTechPossession = mWorking.Possession
                mWorking.Possession = 1
                mWorking.Defenders = 0
                mWorking.IsDeadball = True
                mWorking.IsInbounds = False
                mWorking.IsTimeout = False
                mWorking.BallPosition = 1

                mRef.HomeFavor = -2
                iTechShots = 1
                mPossession.PlayFlag = "ShootTech"
            ElseIf mWorking.VisitorTech Then
                intTechPossession = mWorking.Possession
                mWorking.Possession = 0
                mWorking.Defenders = 1
                mWorking.IsDeadball = True
                mWorking.IsInbounds = False
                mWorking.IsTimeout = False
                mWorking.BallPosition = 1

                mRef.VisitorFavor = -2
                iTechShots = 1
                mPossession.PlayFlag = "ShootTech"
            End If
        End If

        ' The flag names the step to run. A flag not listed here runs nothing in this step.
        With mPossession
            Select Case .PlayFlag
                Case "JumpBall" : JumpBall()
                Case "ContinuePossession" : ContinuePossession()
                Case "InboundBall" : InboundBall()
                Case "RunPress" : RunPress()
                Case "BringBallUp" : BringBallUp()
                Case "DetermineAction" : DetermineAction()
                Case "DetermineAction2" : DetermineAction2()
                Case "CarryOutAction" : CarryOutAction()
                Case "ReboundBall" : ReboundBall()
                Case "ReboundBallFT" : ReboundBallFT()
                Case "ShootFreeThrow" : ShootFreeThrow()
                Case "ShootTech" : ShootTech()
                Case "FastBreak" : FastBreak()
                Case "FastBreakShot" : FastBreakShot()
                Case "PassStealFastBreak" : PassStealFastBreak()
            End Select
        End With
    End Sub

    ''' <summary>
    ''' The technical free throw by the best free-throw shooter on the floor; the ball then goes back
    ''' to the side that had it.
    ''' </summary>
    Private Sub ShootTech()
        ' Both technical flags are cleared before the shot, so ExecutePossession does not charge
        ' this technical again.
        mWorking.IsDeadball = True
        mWorking.IsInbounds = False
        mWorking.HomeTech = False
        mWorking.VisitorTech = False
        Dim intCount As Integer
        Dim intMakeToBe As Integer
        Dim intMax As Integer

        Dim n As Object
        Dim intPlayer As Integer
        n = 1
        intMax = 0
        intPlayer = 0
        ' The slot with the highest FT rating shoots. Ties go to the lower slot, because only a
        ' strictly greater rating replaces the choice. If every rating is 0, n stays 1 and
        ' PlayerWithBall keeps its value.
        For intCount = 1 To 5
            If mInGame(mWorking.Possession, intCount).Rating_FT > intMax Then
                n = intCount
                mWorking.PlayerWithBall = CInt(n)
                intMax = mInGame(mWorking.Possession, intCount).Rating_FT
            End If
        Next intCount

        mWorking.BallPosition = 14
        ' The energy penalty is (100 - energy) times 5, divided by 10, then stored as an Integer.
        ' Example: energy 90 gives 50 / 10 = 5, so with FT 80, rolls 1 to 75 make. A half such as
        ' 6.5 is rounded on assignment, not truncated as in ShootFreeThrow.
        Dim intSharedRoll As Integer
        intSharedRoll = RandomRange(1, 100)
        intMakeToBe = Int(100 - mInGame(mWorking.Possession, n).Rating_CurrentEnergy) * 5
        intMakeToBe = intMakeToBe / 10
        intMakeToBe = intSharedRoll + intMakeToBe

        mInGameStats(mWorking.Possession, n).FTA = mInGameStats(mWorking.Possession, n).FTA + 1
        Dim intSubPowers As Integer
        Dim iTeam As Integer
        ' Picks one of three play-by-play wordings for the result.
        intSubPowers = RandomRange(1, 3)
        If intMakeToBe <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FT Then
            mInGameStats(mWorking.Possession, n).FTM = mInGameStats(mWorking.Possession, n).FTM + 1
            mInGameStats(mWorking.Possession, n).Points = mInGameStats(mWorking.Possession, n).Points + 1
            If mWorking.Possession = 0 Then mWorking.ScoreHome = mWorking.ScoreHome + 1
            If mWorking.Possession = 1 Then mWorking.ScoreAway = mWorking.ScoreAway + 1
            iTeam = 1
            Call UpdateExtraTeamStats(iTeam)
            Select Case intSubPowers
                Case 1
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the free throw"

                Case 2
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " drops one in from the line"

                Case Else
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks one from the charity stripe"
            End Select
        Else
            Select Case intSubPowers
                Case 1
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw"

                Case 2
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " throws up a brick from the line"

                Case Else
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " bounces the free throw off the rim"
            End Select
        End If

        iTechShots = iTechShots - 1

        ' The ball goes back to the side saved before the technical, Defenders becomes its
        ' opposite, and the saved value is reset to 0. Play then restarts dead at spot 1 as a new
        ' possession.
        mWorking.Possession = intTechPossession
        If mWorking.Possession = 0 Then
            mWorking.Defenders = 1
        Else
            mWorking.Defenders = 0
        End If
        intTechPossession = 0
        Call CheckForSubs()
        mWorking.IsInbounds = False
        mWorking.BallPosition = 1
        mWorking.IsNewPossession = True
        mPossession.PlayFlag = "ContinuePossession"

        ' Refreshes team offense and defense, since CheckForSubs may have changed the five.
        UpdateScoreboard()
    End Sub

#End Region

End Class
