' Runs one basketball possession as a chain of small steps, each of which ends by writing the name
' of the next step into mPossession.PlayFlag instead of calling it directly. A possession starts
' at JumpBall or ContinuePossession and routes through InboundBall, BringBallUp (and RunPress
' against a press), DetermineAction and DetermineAction2, then CarryOutAction. All steps share
' mWorking for clock, score, ball and possession state, mPossession for per-play decisions, and
' sGamePBP for the growing play-by-play text. YellRef and WorkRefPlayer move the referee's
' tolerance and favor in mRef and can flag or call technicals.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class CSimEngine
    ''' <summary>
    ''' Play-by-play text built up over the game as HTML, with each entry starting on a new line via
    ''' "&lt;br&gt;".
    ''' </summary>
    Dim sGamePBP As String
    ''' <summary>
    ''' Set when a shot-clock violation is called, to the on-court defender of the ball handler as
    ''' read from DefendedBy.
    ''' </summary>
    Dim intDefender As Integer
    ''' <summary>
    ''' Indexed by team (0 is home, matched with ScoreHome, and 1 is away) and by on-court slot,
    ''' which the code here uses as 1 to 5.
    ''' </summary>
    Dim mInGame(,) As typPlayer
    ''' <summary>
    ''' Stat lines parallel to mInGame, with the same team and slot indexes.
    ''' </summary>
    Dim mInGameStats(,) As typStats
    Dim mTeam() As typTeam
    Dim mRef As typRef
    Dim mWorking As typGame
    Dim mPossession As typPossession
    Public ShootingTeam As Integer
    Public ShootingPlayer As Integer
    Public TimeOutFlag As Boolean
    ''' <summary>
    ''' ContinuePossession resets this to -1 at the start of every play, so -1 means no team has
    ''' called a time-out on that play.
    ''' </summary>
    Public TimeOutTeam As Integer
    Public GameType As Integer
    ''' <summary>
    ''' Does nothing in game types 6 and 100, or for a team already leading by 20 or more. Each call
    ''' adds 10 to the team's worked counter, so the tolerance drops by 5 when the counter lands on
    ''' exactly 20 and the counter then restarts at 0.
    ''' </summary>
    Sub YellRef(ByRef intTeam As Integer)

        If GameType = 6 Or GameType = 100 Then Return

        If intTeam = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then Return
        If intTeam = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then Return

        Dim intRando As Integer
        Dim blnRSL As Boolean

        If intTeam = 0 Then
            mRef.HomeTimesWorked = mRef.HomeTimesWorked + 10
            If mRef.HomeTimesWorked = 20 Then
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.HomeTimesWorked = 0
            End If

            ' With Tolerance 60 the cut-off is Int(60/2) = 30. A draw below 30 costs 2 favor and
            ' sets no technical. A draw from 30 to 98 shifts favor by RandomRange(0, 6) - 3 and
            ' sets blnRSL. A draw of 99 or more changes nothing.
            intRando = RandomRange(1, 100)
            If intRando < VB.Int(mRef.Tolerance / 2) Then
                mRef.HomeFavor = mRef.HomeFavor - 2
                blnRSL = False
            ElseIf intRando < 99 Then
                mRef.HomeFavor = mRef.HomeFavor + RandomRange(0, 6) - 3
                blnRSL = True
            Else
                blnRSL = False
            End If

            ' Only raises the HomeTech flag. HomeTechs is read here as a cap of 2 but is not
            ' incremented in this routine.
            If blnRSL = True And mRef.HomeTechs <= 2 Then
                mWorking.HomeTech = True
            End If

        Else
            mRef.VisitorTimesWorked = mRef.VisitorTimesWorked + 10
            If mRef.VisitorTimesWorked = 20 Then
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.VisitorTimesWorked = 0
            End If

            ' The visitor draw uses a wider range than the home draw's 1 to 100, so more draws
            ' land at 99 or above in the no-effect branch. The tolerance cut-off and the favor
            ' changes are the same as for home.
            intRando = RandomRange(1, 130)
            If intRando < VB.Int(mRef.Tolerance / 2) Then
                mRef.VisitorFavor = mRef.VisitorFavor - 2
                blnRSL = False
            ElseIf intRando < 99 Then
                mRef.VisitorFavor = mRef.VisitorFavor + RandomRange(0, 6) - 3
                blnRSL = True
            Else
                blnRSL = False
            End If

            If blnRSL = True And mRef.VisitorTechs <= 2 Then
                mWorking.VisitorTech = True
            End If

        End If

    End Sub
    ''' <summary>
    ''' Does nothing in game type 6 or for a team leading by 20 or more. It adds 1 to the same
    ''' worked counters YellRef uses, and the tolerance drops by 5 each time the counter reaches
    ''' exactly 25.
    ''' </summary>
    Private Sub WorkRefPlayer(ByRef intTeam As Integer, ByRef intPlayer As Integer)

        If GameType = 6 Then Exit Sub

        If intTeam = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then Exit Sub
        If intTeam = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then Exit Sub

        Dim intRando As Integer

        If intTeam = 0 Then
            mRef.HomeTimesWorked = mRef.HomeTimesWorked + 1
            If mRef.HomeTimesWorked = 25 Then
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.HomeTimesWorked = 0
            End If

            ' With Tolerance 60, a draw above 60 lowers favor by 1 and a draw below Int(60/10) = 6
            ' raises it by 1; any other draw leaves favor alone. Because tolerance only falls, the
            ' -1 case grows more likely the more a team works the ref.
            intRando = RandomRange(1, 100)
            If intRando > mRef.Tolerance Then
                mRef.HomeFavor = mRef.HomeFavor - 1
            ElseIf intRando < VB.Int(mRef.Tolerance / 10) Then
                mRef.HomeFavor = mRef.HomeFavor + 1
            End If

            ' Favor is not reset after the technical, so each later call that leaves favor at -10
            ' or below calls another technical on the player named.
            If mRef.HomeFavor <= -10 Then
                mWorking.HomeTech = True
                mInGameStats(intTeam, intPlayer).Techs = mInGameStats(intTeam, intPlayer).Techs + 1
                sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mInGame(intTeam, intPlayer).PlayerName & "!"
            End If

        Else
            mRef.VisitorTimesWorked = mRef.VisitorTimesWorked + 1
            If mRef.VisitorTimesWorked = 25 Then
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.VisitorTimesWorked = 0
            End If

            intRando = RandomRange(1, 100)
            If intRando > mRef.Tolerance Then
                mRef.VisitorFavor = mRef.VisitorFavor - 1
            ElseIf intRando < VB.Int(mRef.Tolerance / 10) Then
                mRef.VisitorFavor = mRef.VisitorFavor + 1
            End If

            If mRef.VisitorFavor <= -10 Then
                mWorking.VisitorTech = True
                mInGameStats(intTeam, intPlayer).Techs = mInGameStats(intTeam, intPlayer).Techs + 1
                sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mInGame(intTeam, intPlayer).PlayerName & "!"
            End If
        End If

    End Sub
    ''' <summary>
    ''' Starts a period. The jump-ball winner gets possession, and the other team gets both the
    ''' possession arrow and the Defenders role. The ball goes to slot 1, past midcourt.
    ''' </summary>
    Private Sub JumpBall()

        Dim iTemp As Integer
        Dim j As Integer
        Dim i As Integer

        With mWorking
            .IsNewPossession = True
            .BasketScored = False
            .IsInbounds = True
            .IsDeadball = False
            .IsTimeout = False
            .IsStartOfGame = False

            ' The returned value is used directly as a team index, 0 for home and 1 for away.
            iTemp = GetJumpBall(0, 1)
            .Possession = iTemp
            If iTemp = 0 Then
                .PossessionArrow = 1
                .Defenders = 1
            Else
                .PossessionArrow = 0
                .Defenders = 0
            End If

            ' In the first quarter only, the five players in slots 1 to 5 of both teams are
            ' recorded as starters, with StartingPosition equal to their slot.
            If .Quarter = 1 Then
                For i = 0 To 1
                    For j = 1 To 5
                        mInGameStats(i, j).GamesStarted = 1
                        mInGameStats(i, j).StartingPosition = j
                    Next
                Next
            End If

            .PlayerWithBall = 1
            .BallPosition = 1

        End With

        iTemp = GetTimeOffClock(1, 2)
        TakeTimeOff(iTemp)

        With mPossession
            ' The next step is ContinuePossession. IsNewPossession was set above, so that step
            ' will run DeterminePlayStrategy before routing.
            .PlayFlag = "ContinuePossession"
        End With

        DisplayPBP("JumpBall")

    End Sub
    ''' <summary>
    ''' Clears every per-play field so decisions from the last play cannot leak into the next one,
    ''' then picks the next step from ball state.
    ''' </summary>
    Private Sub ContinuePossession()

        With mPossession
            .PlayerDecision = ""
            .DesiredLocation = ""
            .PlayResult = ""
            .PassTarget = 0
            .IsShootingFoul = False
            .FoulShotsLeft = 0
            .PassesNeeded = 0
            .NewPlayStarted = True
            .PassedOffDrive = False
            .PassedOffDouble = False
            .MadeRightPass = False
        End With

        ' DetermineAction2 only sets FoulOnPlay on a Pass decision, so clearing it here keeps an
        ' earlier foul from being seen again.
        mWorking.FoulOnPlay = False
        ShootingTeam = 0
        ShootingPlayer = 0
        TimeOutFlag = False
        TimeOutTeam = -1

        With mWorking
            ' DeterminePlayStrategy clears IsNewPossession, so strategy is set once per possession
            ' rather than once per play.
            If .IsNewPossession = True Then
                DeterminePlayStrategy()
            End If

            ' The checks run in order. A ball not yet inbounded goes to InboundBall even when
            ' BallPosition is 0, and BallPosition 0 (under the basket) goes to BringBallUp.
            ' Anything else goes straight to DetermineAction.
            If .IsInbounds = False Then
                mPossession.PlayFlag = "InboundBall"
                Exit Sub
            ElseIf .BallPosition = 0 Then
                mPossession.PlayFlag = "BringBallUp"
                Exit Sub
            Else
                mPossession.PlayFlag = "DetermineAction"
                Exit Sub
            End If
        End With

    End Sub
    Private Sub DeterminePlayStrategy()

        '===============================================================
        'This sub is initiated at the start of a new possession (either
        'as the start of each quarter/overtime or during the game.
        'This sub determines all possession-based stances and traits
        'that secondary subs will use to conduct play-making activities

        '===============================================================
        'Outline
        '   1. Set defense
        '   2. PBP description of play
        '   3. Set defense pressure
        '   4. Set offensive pace
        '   5. Set offensive set
        '   6. New possession time
        '===============================================================

        'Play itself===================================================

        With mPossession
            .NewPlayStarted = True
        End With
        mWorking.IsDeadball = False

        'Set Defense=======================================================

        mPossession.DefenseSet = GetDefenseSet()

        'PBP text===========================================================

        If mWorking.Quarter = 1 Then
            ' Score line shows the away team first (mTeam(1) with ScoreAway) and then home. Any
            ' quarter past 4 is labelled Overtime.
            sGamePBP = sGamePBP & "<br><br>" & mTeam(1).TeamName & " " & mWorking.ScoreAway & ", " & mTeam(0).TeamName & " " & mWorking.ScoreHome & " - " & mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", 1st Quarter"
        ElseIf mWorking.Quarter = 2 Then
            sGamePBP = sGamePBP & "<br><br>" & mTeam(1).TeamName & " " & mWorking.ScoreAway & ", " & mTeam(0).TeamName & " " & mWorking.ScoreHome & " - " & mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", 2nd Quarter"
        ElseIf mWorking.Quarter = 3 Then
            sGamePBP = sGamePBP & "<br><br>" & mTeam(1).TeamName & " " & mWorking.ScoreAway & ", " & mTeam(0).TeamName & " " & mWorking.ScoreHome & " - " & mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", 3rd Quarter"
        ElseIf mWorking.Quarter = 4 Then
            sGamePBP = sGamePBP & "<br><br>" & mTeam(1).TeamName & " " & mWorking.ScoreAway & ", " & mTeam(0).TeamName & " " & mWorking.ScoreHome & " - " & mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", 4th Quarter"
        Else
            sGamePBP = sGamePBP & "<br><br>" & mTeam(1).TeamName & " " & mWorking.ScoreAway & ", " & mTeam(0).TeamName & " " & mWorking.ScoreHome & " - " & mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", Overtime"
        End If

        'Set Defensive Pressure=============================================

        mPossession.DefensePressure = GetDefensePressure()

        'Set Offensive Pace=============================================

        mPossession.OffensePace = GetOffensePace()
        ' In the last 30 seconds of a period the three slower paces (1 to 3) are raised to 4.
        ' Lower pace numbers take more clock here and in BringBallUp.
        If mWorking.Minutes = 0 And mWorking.Seconds < 30 And mPossession.OffensePace <= 3 Then
            mPossession.OffensePace = 4
        End If

        'Set Offensive Set=============================================

        mPossession.OffenseSet = GetOffenseSet()

        'Set Possession Time===========================================

        mWorking.IsNewPossession = False
        ' Setup time is charged only when at least 15 seconds remain on the shot clock and at
        ' least a minute on the game clock. Pace 1 draws 4 to 7, pace 4 draws 1 to 3, and pace 5
        ' or any other value draws 1 to 2.
        If mWorking.ShotClock >= 15 And mWorking.Minutes >= 1 Then
            Dim iTemp As Integer
            If mPossession.OffensePace = 1 Then
                iTemp = RandomRange(4, 7)
            ElseIf mPossession.OffensePace = 2 Then
                iTemp = RandomRange(3, 5)
            ElseIf mPossession.OffensePace = 3 Then
                iTemp = RandomRange(2, 4)
            ElseIf mPossession.OffensePace = 4 Then
                iTemp = RandomRange(1, 3)
            Else
                iTemp = RandomRange(1, 2)
            End If
            TakeTimeOff(iTemp)
        End If

        FatiguePlayers()

    End Sub
    ''' <summary>
    ''' Puts the ball in play after a dead ball. It picks the receiver, charges time, and routes to
    ''' BringBallUp from under the basket or to DetermineAction otherwise.
    ''' </summary>
    Private Sub InboundBall()

        Dim iTemp As Integer

        Dim aTemp(2) As Integer
        Dim iTemp2 As Integer
        Dim i As Integer

        With mWorking
            .PlayerWithBall = GetOutlet()
        End With

        iTemp = GetTimeOffClock(1, 1)
        TakeTimeOff(iTemp)

        mWorking.IsInbounds = True
        mWorking.IsDeadball = False

        'Handle special
        If mPossession.SpecificPlay = True Then
            For i = 1 To 5
                If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                    mWorking.PlayerWithBall = i
                End If
            Next
        End If

        ' Counted after any called-play override so the touch goes to the player who actually
        ' receives the inbound.
        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

        If mWorking.BallPosition = 0 Then
            'Ball is already under the basket
            If mPossession.DefenseSet = 3 Then
                mWorking.BasketScored = True
                iTemp2 = 0
                aTemp(1) = mInGame(mWorking.Possession, 1).Rating_Handling * 2
                aTemp(2) = mInGame(mWorking.Possession, 2).Rating_Handling
                iTemp2 = aTemp(1) + aTemp(2)
                If iTemp2 <= 0 Then iTemp2 = 1
                ' Example: handling 60 and 50 gives 120 and 50, a sum of 170, so slot 1 gets
                ' Int(120/170*100) = 70 and slot 2 gets 30. A draw of 70 or less picks slot 1. The
                ' sum is forced to at least 1 so two zero ratings cannot divide by zero.
                aTemp(1) = VB.Int(aTemp(1) / iTemp2 * 100)
                aTemp(2) = 100 - aTemp(1)

                If RandomRange(1, 100) <= aTemp(1) Then
                    mWorking.PlayerWithBall = 1
                Else
                    mWorking.PlayerWithBall = 2
                End If
            End If
            mPossession.PlayFlag = "BringBallUp"
        Else
            'Ball is at least past midcourt or was inbounded past midcourt on time in backcourt
            mWorking.BallPosition = 1
            mPossession.PlayFlag = "DetermineAction"
        End If

        DisplayPBP("Inbound")

    End Sub
    ''' <summary>
    ''' Moves the ball from the backcourt. After a miss it outlets and continues; after a score it
    ''' either walks the ball up or starts the press sequence.
    ''' </summary>
    Private Sub BringBallUp()

        Dim iTemp As Integer
        Dim iTemp2 As Integer
        Dim iTemp3 As Integer
        Dim iTemp4 As Integer

        'Take time off
        If mPossession.OffensePace = 5 Then
            iTemp3 = 2
            iTemp4 = 3
            iTemp = GetTimeOffClock(iTemp3, iTemp4)
        ElseIf mPossession.OffensePace = 4 Then
            iTemp4 = 2
            iTemp3 = 4
            iTemp = GetTimeOffClock(iTemp4, iTemp3)
        ElseIf mPossession.OffensePace = 3 Then
            iTemp3 = 2
            iTemp4 = 5
            iTemp = GetTimeOffClock(iTemp3, iTemp4)
        ElseIf mPossession.OffensePace = 2 Then
            iTemp4 = 3
            iTemp3 = 5
            iTemp = GetTimeOffClock(iTemp4, iTemp3)
        ElseIf mPossession.OffensePace = 1 Then
            iTemp3 = 4
            iTemp4 = 6
            iTemp = GetTimeOffClock(iTemp3, iTemp4)
        End If

        If mWorking.BasketScored = False Then
            'If no one scored just bring the ball up

            mWorking.BallPosition = 1
            TakeTimeOff(iTemp)
            iTemp2 = GetOutlet()
            ' If the outlet is a different player, the current holder is recorded as
            ' PotentialAssistBy only while the Outlet text is written, then cleared. The offense
            ' set is then re-picked for the new ball handler.
            If mWorking.PlayerWithBall = iTemp2 Then
                DisplayPBP("BallUp")
            Else
                mWorking.PotentialAssistBy = mWorking.PlayerWithBall
                mWorking.PlayerWithBall = iTemp2
                DisplayPBP("Outlet")
                mWorking.PotentialAssistBy = 0
                mPossession.OffenseSet = GetOffenseSet()
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
            End If
            mPossession.PlayFlag = "ContinuePossession"

        Else
            'If the offense just scored, this is a fast break situation
            mWorking.BasketScored = False

            If mWorking.BallPosition = 0 Then
                ' Defense sets below 3 do not press. The press path charges no time here because
                ' RunPress takes its own time once it reaches stage 2.
                If mPossession.DefenseSet < 3 Then
                    'No press...bring ball up
                    mWorking.BallPosition = 1
                    TakeTimeOff(iTemp)
                    DisplayPBP("BallUp")
                    mPossession.PlayFlag = "DetermineAction"
                Else
                    'Press
                    mPossession.PressStage = 1
                    RunPress()
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Handles a full-court press in two passes. Stage 1 only arms the press and sends control back
    ''' to RunPress. Stage 2 takes 5 to 7 seconds and then resolves a foul, a beaten press, a steal,
    ''' an error or an eight-second call.
    ''' </summary>
    Private Sub RunPress()

        Dim bSteal As Boolean
        Dim bErrors As Boolean
        Dim bCalled As Boolean
        Dim iTemp As Integer

        'Step sequence
        '================================================================================
        '1. Check for foul
        '2. Check for one on one press
        '3. Check for steal
        '4. Check for offensive errors
        '5. Check for 8 second violation
        '==================================================================================


        Dim bOOO As Boolean = False

        '1. Check for a foul
        '==================================================================================
        With mTeam(mWorking.Defenders)
            ' A foul is checked only when the defending team's IntFoul setting is 1. Otherwise no
            ' foul can occur on the press.
            If .IntFoul = 1 Then
                mWorking.FoulOnPlay = CheckForFoul()
            Else
                mWorking.FoulOnPlay = False
            End If
        End With

        If mWorking.FoulOnPlay = False Then

            ' The first pass takes no time and rolls nothing. It leaves PlayFlag at RunPress with
            ' stage 2 so the next pass does the real press.
            If mPossession.PressStage = 1 Then

                'First initial setup...don't actually press

                mWorking.FoulOnPlay = False
                bSteal = False
                bErrors = False

                mPossession.PlayFlag = "RunPress"
                mPossession.PressStage = 2

            Else

                iTemp = GetTimeOffClock(5, 7)
                TakeTimeOff(iTemp)

                '2. Check for one on one press
                '==================================================================================
                If CheckOneonOnePress() = "Offense" Then
                    'offense won
                    mWorking.BallPosition = 1
                    mPossession.PlayFlag = "DetermineAction"
                    bOOO = True
                    DisplayPBP("BallUp")
                Else
                    'defense won

                    '3. Check for steal
                    '==================================================================================

                    bSteal = CheckForStolenDribble()
                    ' Set before the turnover checks so that any turnover recorded below is
                    ' treated as a Drive.
                    mPossession.PlayerDecision = "Drive"

                    '4. Check for offensive errors
                    '==================================================================================

                    If bSteal = False And mWorking.FoulOnPlay = False Then
                        bErrors = CheckForOffenseMistake()

                        '5. Check for 8 second violation
                        '==================================================================================
                        If bErrors = False Then
                            bCalled = CheckForEightSeconds()
                        End If
                    End If

                    If bSteal = True And mWorking.FoulOnPlay = False Then

                        TurnoverBall()
                        ' A steal becomes a fast break on draws above 10, about nine times in ten.
                        ' On other draws the ball is placed past midcourt and play continues
                        ' normally.
                        If RandomRange(1, 100) > 10 Then
                            mPossession.PlayFlag = "FastBreak"
                        Else
                            mWorking.BallPosition = 1
                            mPossession.PlayFlag = "ContinuePossession"
                        End If
                        NewPossession()

                    ElseIf bErrors = True And mWorking.FoulOnPlay = False Then

                        TurnoverBall()
                        NewPossession()
                        mWorking.BallPosition = 1
                        mPossession.PlayFlag = "ContinuePossession"

                    ElseIf bCalled = True And mWorking.FoulOnPlay = False Then
                        TurnoverBall()
                        NewPossession()
                        mWorking.BallPosition = 1
                        mPossession.PlayFlag = "ContinuePossession"

                    ElseIf bErrors = False And bCalled = False And bSteal = False And mWorking.FoulOnPlay = False Then

                        mWorking.BallPosition = 1
                        mPossession.PlayFlag = "DetermineAction"
                        DisplayPBP("BallUp")
                        bOOO = True

                    ElseIf mWorking.FoulOnPlay = True Then

                        ' Defenders 0 means home is defending, so home team fouls decide the
                        ' result. Five or more fouls give two free throws; fewer just restart the
                        ' possession.
                        If (mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 5) Then
                            mPossession.IsShootingFoul = True
                            mPossession.FoulShotsLeft = 2
                            mPossession.PlayFlag = "ShootFreeThrow"
                        ElseIf (mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 5) Then
                            mPossession.PlayFlag = "ContinuePossession"
                        End If

                        If (mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 5) Then
                            mPossession.IsShootingFoul = True
                            mPossession.FoulShotsLeft = 2
                            mPossession.PlayFlag = "ShootFreeThrow"
                        ElseIf (mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 5) Then
                            mPossession.PlayFlag = "ContinuePossession"
                        End If

                    End If
                End If
            End If

            ' When the ball handler beat the press, the defense is re-picked. A ball handler
            ' outside slot 1 with an offense set of 6 or below is moved to set 1 at play stage 1.
            ' Otherwise the offense set is re-picked only if the new defense set is above 1.
            If bOOO = True Then
                'Reset defense and offense..if the player was avoided by the ball handler
                mPossession.DefenseSet = GetDefenseSet()

                If mWorking.PlayerWithBall > 1 And mPossession.OffenseSet <= 6 Then
                    mPossession.OffenseSet = 1
                    mPossession.PlayStage = 1
                    Exit Sub
                End If

                If mPossession.DefenseSet > 1 Then
                    mPossession.OffenseSet = GetOffenseSet()
                    Exit Sub
                End If
            End If

        Else

            ' A foul at the start of the press stops play. It charges 1 to 2 seconds and marks a
            ' dead ball so that substitutions can be checked before free throws or a restart.
            iTemp = GetTimeOffClock(1, 2)
            TakeTimeOff(iTemp)
            mWorking.IsDeadball = True

            '==================================================================================
            'Check for subs
            '==================================================================================
            CheckForSubs()

            If (mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 5) Then
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
            ElseIf (mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 5) Then
                mPossession.PlayFlag = "ContinuePossession"
            End If

            If (mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 5) Then
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
                Exit Sub
            ElseIf (mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 5) Then
                mPossession.PlayFlag = "ContinuePossession"
            End If

        End If

    End Sub
    ''' <summary>
    ''' Positions players only when the ball is past the backcourt, then hands off to
    ''' DetermineAction2 as a separate step.
    ''' </summary>
    Private Sub DetermineAction()

        If mWorking.BallPosition > 0 Then
            SetPlaces()
        End If
        mPossession.PlayFlag = "DetermineAction2"
    End Sub
    Private Sub DetermineAction2()

        mPossession.PlayerDecision = GetPlayerDecision()
        ' Only a Pass decision can draw a foul at this stage. For other decisions FoulOnPlay keeps
        ' the False value set by ContinuePossession.
        If mPossession.PlayerDecision = "Pass" Then mWorking.FoulOnPlay = CheckForFoul()
        If mWorking.FoulOnPlay = True Then

            mWorking.IsDeadball = True

            '==================================================================================
            'Check for subs
            '==================================================================================
            CheckForSubs()

            ' Two shots are awarded when the defense is 0 and BonusAway is set, or when the
            ' defense is 1 and BonusHome is set. Otherwise the offense keeps the ball and the shot
            ' clock is reset.
            If (mWorking.Defenders = 0 And mWorking.BonusAway = True) Then
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
                Exit Sub
            ElseIf (mWorking.Defenders = 1 And mWorking.BonusHome = True) Then
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
                Exit Sub
            Else
                mPossession.IsShootingFoul = False
                mPossession.FoulShotsLeft = 0
                mPossession.PlayFlag = "ContinuePossession"
                ResetShotClock(True)
                Exit Sub
            End If
        End If

        ' The violation applies only when the shot clock is out and the player did not choose to
        ' shoot, so a shot launched at zero still goes to CarryOutAction.
        If (mWorking.ShotClock <= 0 And mPossession.PlayerDecision <> "Shot") Then

            sGamePBP = sGamePBP & "<br>" & "The ref blows the whistle...a shot-clock violation has been called!"
            intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy

            ' The decision is forced to Dribble before TurnoverBall runs, so the turnover is
            ' credited as a dribble turnover.
            mPossession.PlayerDecision = "Dribble"
            TurnoverBall()
            NewPossession()

            mWorking.BasketScored = False
            mWorking.IsDeadball = True
            ' With IsInbounds False and IsNewPossession True, the next ContinuePossession sets a
            ' fresh strategy for the other team and then routes to InboundBall.
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.BallPosition = 0

            mPossession.PlayFlag = "ContinuePossession"
            mWorking.IsNewPossession = True
            mPossession.NewPlayStarted = True

            CheckForSubs()
            Exit Sub

        Else

            mPossession.PlayFlag = "CarryOutAction"
        End If
    End Sub
    ''' <summary>
    ''' Runs the routine matching the decision from DetermineAction2. Dribble/Dunk, and any decision
    ''' not matched by name, go to Drive.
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

End Class
