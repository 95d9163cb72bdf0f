' Runs one step of a simulated basketball possession. ExecutePossession first settles a coach
' technical: it blows the whistle, writes the play-by-play, ejects the coach on the second one and
' gives the ball to the other team with a technical free throw queued. Then each player on the
' floor gets a small random chance to work the referee. After that it either takes a pending
' timeout or dispatches on mPossession.PlayFlag. The handlers below do their share of the play and
' write the next PlayFlag, so repeated calls move a possession from tip or inbound through the
' backcourt or a press into the half court. They share state through mWorking, mPossession, mRef
' and the team and coach arrays, and animate only when FastForward is False.
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Ball coordinates read by UpdateBallAnimation; they are set from the ball handler's entry in
    ''' the per-player location arrays plus a small fixed offset.
    ''' </summary>
    Private LocationBall_L As Integer
    Private LocationBall_T As Integer
    ''' <summary>
    ''' Per-player location arrays, indexed by on-court slot 1 to 5, the same index as
    ''' mWorking.PlayerWithBall.
    ''' </summary>
    Private LocationHome_L() As Integer
    Private LocationHome_T() As Integer
    Private LocationAway_L() As Integer
    Private LocationAway_T() As Integer
    ''' <summary>
    ''' Holds mWorking.Possession as it was just before a technical hands the ball to the other
    ''' team.
    ''' </summary>
    Private intTechPossession As Integer
    Private sMoveType As String
    ''' <summary>
    ''' Count of technical free throws queued; every technical path here sets it to 1 before
    ''' switching PlayFlag to "ShootTech".
    ''' </summary>
    Private iTechShots As Integer
    ''' <summary>
    ''' Referee state: the name used in ejection text, technical counts per team and the
    ''' HomeFavor/VisitorFavor values that each technical sets to -2.
    ''' </summary>
    Private mRef As typRef
    ''' <summary>
    ''' Pending timeout request. ExecutePossession takes it before the next play unless a technical
    ''' shot is queued, and ContinuePossession clears it.
    ''' </summary>
    Public TimeOutFlag As Boolean

    ''' <summary>
    ''' One simulation step. Technical handling always comes before the timeout check and the
    ''' PlayFlag dispatch, so a technical changes which play runs in this same call.
    ''' </summary>
    Private Sub ExecutePossession()
        Dim intTeam As Integer
        Dim intPlayer As Integer
        Dim iRandom As Integer
        Dim iBeDriven As Integer
        Dim sEntry As String

        ' Home coach technical. The home team is index 0, so the visitors (1) get the ball, the
        ' home side defends, and the restart is a dead ball in the frontcourt (BallPosition 1; 0
        ' would route to BringBallUp).
        If mWorking.HomeTech = True Then
            sEntry = "whistle"
            PlayGameSound(sEntry)
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/tech.png'>", False)
            sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mCoach(0).CoachName & "."
            g_webUI.html("#pbptxt", sGamePBP, False)
            ' The label takes the team's primary colour stored as an OLE colour and converts it to
            ' an HTML colour string for the style attribute.
            g_webUI.html("#labpbp", "<div class='ui big label' style='background-color:" & _
                  System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(0).PrimeColor)) & _
                  "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & _
                  mTeam(0).LogoPath & "> Technical Foul - " & _
                  mCoach(0).CoachName & " </div>", False)

            intTechPossession = mWorking.Possession
            mWorking.Possession = 1
            mWorking.Defenders = 0
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.BallPosition = 1

            ' A count of 2 ejects the coach; a count of 1 only sets the referee's favor toward the
            ' home team to -2.
            mRef.HomeTechs = mRef.HomeTechs + 1
            If mRef.HomeTechs = 2 Then
                sGamePBP = sGamePBP & "<br>" & mRef.RefName & " has ejected " & mCoach(0).CoachName & " from the game."
                g_webUI.html("#pbptxt", sGamePBP, False)
                ' For GamePlayType from 1 to 99, the team's coach with GetCoachID(2) takes over.
                ' Temper is 11 minus Personality, so Personality 3 gives Temper 8.
                ' StrategyAddition comes from Strategy: 92 gives 2, 85 gives 1, 79 gives 0. Other
                ' play types get a generic name built from the team abbreviation.
                If GamePlayType > 0 And GamePlayType < 100 Then
                    mCoach(0).CoachName = NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetFirstName & " " & _
                        NonPlayerList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetLastName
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
                ' Clearing HomeControl also stops JumpBall from offering the home side a timeout.
                HomeControl = 0
                mRef.HomeFavor = -2
                g_webUI.executeJavaScript("vbEjectHome()")
            ElseIf mRef.HomeTechs < 2 Then
                mRef.HomeFavor = -2
            End If

            iTechShots = 1
            mPossession.PlayFlag = "ShootTech"
        ElseIf mWorking.VisitorTech = True Then
            sEntry = "whistle"
            PlayGameSound(sEntry)
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/tech.png'>", False)
            sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mCoach(1).CoachName & "."
            g_webUI.html("#pbptxt", sGamePBP, False)
            g_webUI.html("#labpbp", "<div class='ui big label' style='background-color:" & _
                  System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(1).PrimeColor)) & _
                  "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & _
                  mTeam(1).LogoPath & "> Technical Foul - " & _
                  mCoach(1).CoachName & " </div>", False)

            intTechPossession = mWorking.Possession
            mWorking.Possession = 0
            mWorking.Defenders = 1
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.BallPosition = 1

            ' As for the home side, a second visitor technical ejects the coach and a first only
            ' sets VisitorFavor to -2.
            mRef.VisitorTechs = mRef.VisitorTechs + 1
            If mRef.VisitorTechs = 2 Then
                sGamePBP = sGamePBP & "<br>" & mRef.RefName & " has ejected " & mCoach(1).CoachName & " from the game."
                g_webUI.html("#pbptxt", sGamePBP, False)
                If GamePlayType > 0 And GamePlayType < 100 Then
                    mCoach(1).CoachName = NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetFirstName & " " & _
                        NonPlayerList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetLastName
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
                g_webUI.executeJavaScript("vbEjectAway()")
            ElseIf mRef.VisitorTechs < 2 Then
                mRef.VisitorFavor = -2
            End If

            iTechShots = 1
            mPossession.PlayFlag = "ShootTech"
        End If

        ' Player technicals are only rolled when no coach technical was charged in this call.
        If mWorking.HomeTech = False And mWorking.VisitorTech = False Then
            For intTeam = 0 To 1
                For intPlayer = 1 To 5
                    ' Each of the ten players gets a 1-in-60 draw. Only a draw of exactly 1 goes
                    ' on to the attitude test.
                    iBeDriven = RandomRange(1, 60)
                    ' If a team's tech flag has become True earlier in this loop, its remaining
                    ' players are skipped, so a team builds up at most one player technical per
                    ' call through this loop.
                    If (intTeam = 0 And mWorking.HomeTech = True) Or _
                       (intTeam = 1 And mWorking.VisitorTech = True) Then
                        iBeDriven = 0
                    End If
                    If iBeDriven = 1 Then
                        ' The player works the ref when iRandom (1 to 95) reaches the threshold.
                        ' With GamePlayType 0 or 100, Attitude 50 gives Int(27.5 + 45) = 72, so 24
                        ' of 95 draws pass. Otherwise the player's Personality replaces the
                        ' constant 45: Attitude 50 and Personality 60 give Int(54.5) = 54, so 42
                        ' of 95 draws pass.
                        iRandom = RandomRange(1, 95)
                        If GamePlayType = 0 Or GamePlayType = 100 Then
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
            'control will only get here if a player was whistled for a technical foul
            If mWorking.HomeTech Then
                ' This applies the same possession change as a coach technical, but with no
                ' whistle, label or technical count. When both flags are set, the home technical
                ' is handled first.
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

        ' A pending free throw keeps its flag, so the shot is still taken after the timeout. Any
        ' other play becomes a fresh dead-ball possession; with IsInbounds False,
        ' ContinuePossession sends it to InboundBall and reruns DeterminePlayStrategy. A technical
        ' just charged is shot first (ShootTech clears its flag) and the timeout taken next step.
        If TimeOutFlag = True And mPossession.PlayFlag <> "ShootTech" Then
            ' Only a free throw keeps its PlayFlag here; IsTimeout is set so the shot follows the
            ' timeout.
            If mPossession.PlayFlag = "ShootFreeThrow" Then
                mWorking.IsTimeout = True
            Else
                mWorking.IsNewPossession = True
                mWorking.IsInbounds = False
                mWorking.IsDeadball = True
                mWorking.IsTimeout = True
                mWorking.BallPosition = 1
                mPossession.PlayFlag = "ContinuePossession"
            End If

            ' Every branch above has already set the possession state before TimeOut runs.
            TimeOut()
        Else
            With mPossession
                ' Each flag names the handler for the next stage. A flag that matches no case runs
                ' nothing in this step.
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
        End If
    End Sub

    ''' <summary>
    ''' Starts a period with a tip. The loser gets the possession arrow, the winner's team becomes
    ''' Possession, and the flag is set to ContinuePossession.
    ''' </summary>
    Private Sub JumpBall()
        Dim intWinBall As Integer
        Dim intPlayer As Integer
        Dim tinTimeOff As Integer

        ' IsNewPossession True with IsInbounds True makes ContinuePossession run
        ' DeterminePlayStrategy and then, because BallPosition is 1, route to DetermineAction
        ' without an inbound.
        With mWorking
            .IsNewPossession = True
            .BasketScored = False
            .IsInbounds = True
            .IsDeadball = False
            .IsTimeout = False
            .IsStartOfGame = False
        End With

        ' GetJumpBall returns the winning team index. The arrow and the defenders are both set to
        ' the other team.
        intWinBall = GetJumpBall(0, 1)
        mWorking.Possession = intWinBall
        If intWinBall = 0 Then
            mWorking.PossessionArrow = 1
            mWorking.Defenders = 1
        Else
            mWorking.PossessionArrow = 0
            mWorking.Defenders = 0
        End If

        ' On the first-quarter tip, slots 1 to 5 of both teams are credited as starters, each with
        ' its slot number as starting position.
        If mWorking.Quarter = 1 Then
            For intPlayer = 1 To 5
                mInGameStats(0, intPlayer).GamesStarted = 1
                mInGameStats(0, intPlayer).StartingPosition = intPlayer
            Next intPlayer
            For intPlayer = 1 To 5
                mInGameStats(1, intPlayer).GamesStarted = 1
                mInGameStats(1, intPlayer).StartingPosition = intPlayer
            Next intPlayer
        End If

        ' Slot 1 takes the tip and the ball starts in the frontcourt.
        mWorking.PlayerWithBall = 1
        mWorking.BallPosition = 1

        ' The tip uses GetTimeOffClock(1, 2) for its clock cost.
        tinTimeOff = GetTimeOffClock(1, 2)
        TakeTimeOff(tinTimeOff)

        mPossession.PlayFlag = "ContinuePossession"

        If mWorking.Possession = 0 Then
            g_webUI.html("#awayposs", "POSS", False)
            g_webUI.html("#homeposs", "", False)
        Else
            g_webUI.html("#homeposs", "POSS", False)
            g_webUI.html("#awayposs", "", False)
        End If

        Dim strHomePoss As String
        Dim strAwayPoss As String

        ' Only the team that won the tip can be offered a timeout. It gets "Y" only when it is
        ' under user control and has timeouts left; the other side always gets "N".
        If intWinBall = 0 Then
            If HomeControl = 1 Then
                If mWorking.HomeTimeOuts > 0 Then
                    strHomePoss = "Y"
                Else
                    strHomePoss = "N"
                End If
            Else
                strHomePoss = "N"
            End If
            strAwayPoss = "N"
        Else
            If VisitorControl = 1 Then
                If mWorking.AwayTimeOuts > 0 Then
                    strAwayPoss = "Y"
                Else
                    strAwayPoss = "N"
                End If
            Else
                strAwayPoss = "N"
            End If
            strHomePoss = "N"
        End If
        g_webUI.executeJavaScript("vbUpdateTimeout('" & strHomePoss & "', '" & strAwayPoss & "')")

        DisplayPBP("JumpBall")
        ' Animation is skipped when fast-forwarding. MessagePumpSet(100) runs before the jump-ball
        ' move loop.
        If FastForward = False Then
            g_webUI.executeJavaScript("vbPulseBall()")
            MessagePumpSet(100)
            sMoveType = "JumpBall"
            MoveLoop()
        End If
    End Sub

    ''' <summary>
    ''' Clears every per-play field before routing, so DetermineAction and the later shot and foul
    ''' handlers start each play from a clean state.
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
        mWorking.FoulOnPlay = False
        ShootingTeam = 0
        ShootingPlayer = 0
        ' A timeout request is dropped here, and TimeOutTeam is set to -1.
        TimeOutFlag = False
        TimeOutTeam = -1

        ' DeterminePlayStrategy clears IsNewPossession itself. It therefore runs once per
        ' possession, however many times ContinuePossession is reached.
        If mWorking.IsNewPossession = True Then
            Call DeterminePlayStrategy()
        End If

        ' A ball not yet inbounded goes to InboundBall. A backcourt ball (BallPosition 0) goes to
        ' BringBallUp. Anything else goes straight to the half-court action.
        If mWorking.IsInbounds = False Then
            mPossession.PlayFlag = "InboundBall"
        ElseIf mWorking.BallPosition = 0 Then
            mPossession.PlayFlag = "BringBallUp"
        Else
            mPossession.PlayFlag = "DetermineAction"
        End If
    End Sub

    ''' <summary>
    ''' Sets the possession's defense set, pressure, offensive pace and set, writes a
    ''' score-and-clock header to the play-by-play, may run time off the clock and then applies
    ''' fatigue.
    ''' </summary>
    Private Sub DeterminePlayStrategy()
        With mPossession
            .NewPlayStarted = True
            mWorking.IsDeadball = False

            .DefenseSet = GetDefenseSet()
            ' The header lists the away team (1) first. Seconds use two digits, so 4 minutes 7
            ' seconds shows as 4:07. Any Quarter above 4 is labelled Overtime.
            If mWorking.Quarter = 1 Then
                sGamePBP = sGamePBP & "<br><br>" & mTeam(1).TeamName & " " & mWorking.ScoreAway & ", " & _
                    mTeam(0).TeamName & " " & mWorking.ScoreHome & " - " & _
                    mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", 1st Quarter"
            ElseIf mWorking.Quarter = 2 Then
                sGamePBP = sGamePBP & "<br><br>" & mTeam(1).TeamName & " " & mWorking.ScoreAway & ", " & _
                    mTeam(0).TeamName & " " & mWorking.ScoreHome & " - " & _
                    mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", 2nd Quarter"
            ElseIf mWorking.Quarter = 3 Then
                sGamePBP = sGamePBP & "<br><br>" & mTeam(1).TeamName & " " & mWorking.ScoreAway & ", " & _
                    mTeam(0).TeamName & " " & mWorking.ScoreHome & " - " & _
                    mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", 3rd Quarter"
            ElseIf mWorking.Quarter = 4 Then
                sGamePBP = sGamePBP & "<br><br>" & mTeam(1).TeamName & " " & mWorking.ScoreAway & ", " & _
                    mTeam(0).TeamName & " " & mWorking.ScoreHome & " - " & _
                    mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", 4th Quarter"
            Else
                sGamePBP = sGamePBP & "<br><br>" & mTeam(1).TeamName & " " & mWorking.ScoreAway & ", " & _
                    mTeam(0).TeamName & " " & mWorking.ScoreHome & " - " & _
                    mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", Overtime"
            End If
            g_webUI.html("#pbptxt", sGamePBP, False)
            .DefensePressure = GetDefensePressure()

            .OffensePace = GetOffensePace()
            ' In the last 30 seconds of a period, the pace is forced to 4 whatever GetOffensePace
            ' chose.
            If mWorking.Minutes = 0 And mWorking.Seconds < 30 Then
                .OffensePace = 4
            End If

            .OffenseSet = GetOffenseSet()

            mWorking.IsNewPossession = False

            ' Time is burned only with at least 15 on the shot clock and at least a minute left. A
            ' slower pace burns more: pace 1 draws from RandomRange(4, 7), pace 4 from
            ' RandomRange(1, 3), and pace 5 or any other value from RandomRange(1, 2).
            If mWorking.ShotClock >= 15 And mWorking.Minutes >= 1 Then
                Dim timeOff As Integer
                Select Case .OffensePace
                    Case 1 : timeOff = RandomRange(4, 7)
                    Case 2 : timeOff = RandomRange(3, 5)
                    Case 3 : timeOff = RandomRange(2, 4)
                    Case 4 : timeOff = RandomRange(1, 3)
                    Case Else : timeOff = RandomRange(1, 2)
                End Select

                TakeTimeOff(timeOff)
            End If

            FatiguePlayers()
        End With

    End Sub

    ''' <summary>
    ''' Puts the ball in play. GetOutlet picks the receiver, which a called play can override. The
    ''' receiver's touch is counted, and the route goes to BringBallUp or DetermineAction by court
    ''' position.
    ''' </summary>
    Private Sub InboundBall()
        Dim intPlayer As Integer
        Dim intTotalPoints As Integer
        Dim intChance(2) As Integer
        Dim tinTimeOff As Integer

        mWorking.PlayerWithBall = GetOutlet()

        tinTimeOff = GetTimeOffClock(1, 1)
        TakeTimeOff(tinTimeOff)

        mWorking.IsInbounds = True
        mWorking.IsDeadball = False

        ' With a specific play called, the slot holding the team's PlayerCalled(1) receives the
        ' pass. If no slot matches, the GetOutlet choice stands.
        If mPossession.SpecificPlay = True Then
            For intPlayer = 1 To 5
                If mInGame(mWorking.Possession, intPlayer).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                    mWorking.PlayerWithBall = intPlayer
                End If
            Next intPlayer
        End If

        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

        ' A backcourt inbound goes through BringBallUp. A frontcourt inbound is fixed at
        ' BallPosition 1 and goes to DetermineAction.
        If mWorking.BallPosition = 0 Then
            ' Against DefenseSet 3, BasketScored is set so that BringBallUp takes its press
            ' branch. The ball goes to slot 1 or 2, with slot 1's handling counted double.
            ' Handling 60 and 80 give 120 and 80, total 200, so slot 1 gets 60 percent and wins on
            ' rolls 1 to 60.
            If mPossession.DefenseSet = 3 Then
                mWorking.BasketScored = True
                intTotalPoints = 0
                intChance(1) = mInGame(mWorking.Possession, 1).Rating_Handling * 2
                intChance(2) = mInGame(mWorking.Possession, 2).Rating_Handling
                intTotalPoints = intChance(1) + intChance(2)

                ' This guard keeps the division defined when both handling ratings are zero.
                If intTotalPoints <= 0 Then intTotalPoints = 1
                intChance(1) = Int(intChance(1) / intTotalPoints * 100)
                intChance(2) = 100 - intChance(1)

                If RandomRange(1, 100) <= intChance(1) Then
                    mWorking.PlayerWithBall = 1
                Else
                    mWorking.PlayerWithBall = 2
                End If
            End If
            DisplayInboundFull()
            mPossession.PlayFlag = "BringBallUp"
        Else
            mWorking.BallPosition = 1
            DisplayInboundHalf()
            mPossession.PlayFlag = "DetermineAction"
        End If
        DisplayPBP("Inbound")
        If FastForward = False Then
            sMoveType = "Pass"
            MoveLoop()
        End If
    End Sub

    ''' <summary>
    ''' Moves a backcourt ball up the floor. Without a press it is walked up or passed to an outlet.
    ''' Against a press after a made basket, it hands off to RunPress.
    ''' </summary>
    Private Sub BringBallUp()
        Dim patPace As Integer
        Dim intOutlet As Integer
        Dim intOutL As Integer
        Dim intOutT As Integer

        ' A higher OffensePace passes smaller bounds to GetTimeOffClock: pace 5 uses (2, 3) and
        ' pace 1 uses (4, 6). A pace outside 1 to 5 leaves patPace at 0.
        If mPossession.OffensePace = 5 Then
            patPace = GetTimeOffClock(2, 3)
        ElseIf mPossession.OffensePace = 4 Then
            patPace = GetTimeOffClock(2, 4)
        ElseIf mPossession.OffensePace = 3 Then
            patPace = GetTimeOffClock(2, 5)
        ElseIf mPossession.OffensePace = 2 Then
            patPace = GetTimeOffClock(3, 5)
        ElseIf mPossession.OffensePace = 1 Then
            patPace = GetTimeOffClock(4, 6)
        End If

        ' With no basket just scored, the ball is moved to the frontcourt right away. If the
        ' outlet is someone other than the current handler, an outlet pass is recorded.
        If mWorking.BasketScored = False Then
            mWorking.BallPosition = 1
            TakeTimeOff(patPace)
            intOutlet = GetOutlet()
            If mWorking.PlayerWithBall = intOutlet Then
                DisplayPBP("BallUp")

            Else
                ' PotentialAssistBy is set only while the outlet text is built, then cleared, so
                ' this pass never stands as an assist.
                mWorking.PotentialAssistBy = mWorking.PlayerWithBall
                mWorking.PlayerWithBall = intOutlet
                DisplayPBP("Outlet")
                mWorking.PotentialAssistBy = 0
                mPossession.OffenseSet = GetOffenseSet()
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                ' Teams switch ends after the half. In quarters 1 and 2 the away team with the
                ' ball uses offset +2 and home uses +30; from quarter 3 the offsets are swapped.
                If mWorking.Quarter <= 2 Then
                    If mWorking.Possession = 1 Then
                        intOutL = LocationAway_L(mWorking.PlayerWithBall) + 2
                        intOutT = LocationAway_T(mWorking.PlayerWithBall) + 8
                    Else
                        intOutL = LocationHome_L(mWorking.PlayerWithBall) + 30
                        intOutT = LocationHome_T(mWorking.PlayerWithBall) + 8
                    End If
                Else
                    If mWorking.Possession = 0 Then
                        intOutL = LocationHome_L(mWorking.PlayerWithBall) + 2
                        intOutT = LocationHome_T(mWorking.PlayerWithBall) + 8
                    Else
                        intOutL = LocationAway_L(mWorking.PlayerWithBall) + 30
                        intOutT = LocationAway_T(mWorking.PlayerWithBall) + 8
                    End If
                End If
                LocationBall_L = intOutL : LocationBall_T = intOutT

                If FastForward = False Then
                    UpdateBallAnimation()
                End If
            End If
            ' ContinuePossession then sees IsInbounds True and BallPosition 1, so it routes to
            ' DetermineAction.
            mPossession.PlayFlag = "ContinuePossession"
        Else
            ' The flag is consumed here. If BallPosition is not 0 nothing else changes, and the
            ' next call takes the branch above.
            mWorking.BasketScored = False
            If mWorking.BallPosition = 0 Then
                ' Defense sets below 3 let the ball be walked up. Set 3 or higher starts the press
                ' at stage 1 within this same call.
                If mPossession.DefenseSet < 3 Then
                    mWorking.BallPosition = 1
                    TakeTimeOff(patPace)
                    DisplayPBP("BallUp")
                    mPossession.PlayFlag = "DetermineAction"

                    If FastForward = False Then
                        sMoveType = "BallUp"
                        MoveLoop()
                    End If
                Else
                    mPossession.PressStage = 1
                    RunPress()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Plays the press in two calls. Stage 1 only animates and sets stage 2 with PlayFlag RunPress,
    ''' so the next step comes back here. Stage 2 runs the clock and settles the press.
    ''' </summary>
    Private Sub RunPress()
        Dim patPace As Integer
        Dim strOneonOne As String
        Dim blnStolenDribble As Boolean
        Dim blnOffenseMistake As Boolean
        Dim blnEightSeconds As Boolean
        Dim blnOneonOneEnded As Boolean
        Dim intBallL As Integer
        Dim intBallT As Integer

        blnOneonOneEnded = False
        ' A foul is checked only when the defending team's IntFoul is 1; otherwise the play starts
        ' with no foul.
        If mTeam(mWorking.Defenders).IntFoul = 1 Then
            mWorking.FoulOnPlay = CheckForFoul(True)
        Else
            mWorking.FoulOnPlay = False
        End If

        If mWorking.FoulOnPlay = False Then
            If mPossession.PressStage = 1 Then
                mWorking.FoulOnPlay = False
                blnStolenDribble = False
                blnOffenseMistake = False
                mPossession.PlayFlag = "RunPress"
                mPossession.PressStage = 2
                If FastForward = False Then
                    sMoveType = "HalfUp"
                    MoveLoop()
                End If
            Else
                patPace = GetTimeOffClock(5, 7)
                TakeTimeOff(patPace)

                ' Winning the one-on-one ("Offense") beats the press at once, so none of the
                ' turnover checks run.
                strOneonOne = CheckOneonOnePress()
                If strOneonOne = "Offense" Then
                    mWorking.BallPosition = 1
                    mPossession.PlayFlag = "DetermineAction"
                    blnOneonOneEnded = True
                    DisplayPBP("BallUp")
                    If FastForward = False Then
                        sMoveType = "HalfUp"
                        MoveLoop()
                    End If
                Else
                    ' The checks run in order: steal, then offensive mistake, then eight seconds.
                    ' Each runs only if the one before did not happen. An unrun check leaves its
                    ' Boolean False.
                    blnStolenDribble = CheckForStolenDribble()
                    mPossession.PlayerDecision = "Drive"
                    If blnStolenDribble = False And mWorking.FoulOnPlay = False Then
                        blnOffenseMistake = CheckForOffenseMistake()
                        If blnOffenseMistake = False Then
                            blnEightSeconds = CheckForEightSeconds()
                        End If
                    End If

                    If blnStolenDribble = True And mWorking.FoulOnPlay = False Then
                        TurnoverBall()
                        ' After a steal, rolls 11 to 100 (90 percent) start a fast break. Rolls 1
                        ' to 10 go to a half-court ContinuePossession.
                        If RandomRange(1, 100) > 10 Then
                            mPossession.PlayFlag = "FastBreak"
                        Else
                            mWorking.BallPosition = 1
                            mPossession.PlayFlag = "ContinuePossession"
                        End If
                        ' For a given quarter, the team choice here is the reverse of
                        ' BringBallUp's because it runs after TurnoverBall: in quarters 1 and 2,
                        ' Possession 0 gets +2.
                        If mWorking.Quarter <= 2 Then
                            If mWorking.Possession = 0 Then
                                intBallL = LocationHome_L(mWorking.PlayerWithBall) + 2
                                intBallT = LocationHome_T(mWorking.PlayerWithBall) + 8
                            Else
                                intBallL = LocationAway_L(mWorking.PlayerWithBall) + 30
                                intBallT = LocationAway_T(mWorking.PlayerWithBall) + 8
                            End If
                        Else
                            If mWorking.Possession = 1 Then
                                intBallL = LocationAway_L(mWorking.PlayerWithBall) + 2
                                intBallT = LocationAway_T(mWorking.PlayerWithBall) + 8
                            Else
                                intBallL = LocationHome_L(mWorking.PlayerWithBall) + 30
                                intBallT = LocationHome_T(mWorking.PlayerWithBall) + 8
                            End If
                        End If
                        LocationBall_L = intBallL : LocationBall_T = intBallT
                        If FastForward = False Then
                            UpdateBallAnimation()
                        End If

                        NewPossession()
                    ElseIf blnStolenDribble = False And blnOffenseMistake = True And mWorking.FoulOnPlay = False Then
                        TurnoverBall()
                        NewPossession()
                        mWorking.BallPosition = 1
                        mPossession.PlayFlag = "ContinuePossession"
                    ElseIf blnStolenDribble = False And blnEightSeconds = True And mWorking.FoulOnPlay = False Then
                        TurnoverBall()
                        NewPossession()
                        mWorking.BallPosition = 1
                        mPossession.PlayFlag = "ContinuePossession"

                    ElseIf blnStolenDribble = False And blnOffenseMistake = False And blnEightSeconds = False And mWorking.FoulOnPlay = False Then
                        mWorking.BallPosition = 1
                        mPossession.PlayFlag = "DetermineAction"
                        DisplayPBP("BallUp")
                        blnOneonOneEnded = True

                        If FastForward = False Then
                            sMoveType = "BallUp"
                            MoveLoop()
                        End If

                    ElseIf mWorking.FoulOnPlay = True Then  'Offense in Deadball situation
                        If mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 5 Then
                            mPossession.IsShootingFoul = True
                            mPossession.FoulShotsLeft = 2
                            mPossession.PlayFlag = "ShootFreeThrow"
                        ElseIf mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 5 Then
                            mPossession.PlayFlag = "ContinuePossession"
                        End If

                        If mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 5 Then
                            mPossession.IsShootingFoul = True
                            mPossession.FoulShotsLeft = 2
                            mPossession.PlayFlag = "ShootFreeThrow"
                        ElseIf mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 5 Then
                            mPossession.PlayFlag = "ContinuePossession"
                        End If
                    End If
                End If
            End If

            ' Once the press is beaten, the half-court defense is picked again. If the ball is not
            ' with slot 1 and OffenseSet is 6 or less, the offense restarts at set 1, stage 1.
            ' Otherwise a new offense set is drawn only when DefenseSet is above 1.
            If blnOneonOneEnded = True Then
                mPossession.DefenseSet = GetDefenseSet()
                If mWorking.PlayerWithBall > 1 And mPossession.OffenseSet <= 6 Then
                    'had to change the defense in mid possession
                    mPossession.OffenseSet = 1
                    mPossession.PlayStage = 1
                Else
                    If mPossession.DefenseSet > 1 Then
                        mPossession.OffenseSet = GetOffenseSet()
                    End If
                End If
            End If
        Else  'mWorking.FoulOnPlay = True from initial entry into RunPress sub
            ' A foul on entry costs GetTimeOffClock(1, 2), makes the ball dead so CheckForSubs can
            ' run, and then uses the same bonus rule as above: 5 or more team fouls give two
            ' shots, fewer give ContinuePossession.
            patPace = GetTimeOffClock(1, 2)
            TakeTimeOff(patPace)

            mWorking.IsDeadball = True
            Call CheckForSubs()
            If mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 5 Then
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
            ElseIf mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 5 Then
                mPossession.PlayFlag = "ContinuePossession"
            End If

            If mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 5 Then
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
            ElseIf mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 5 Then
                mPossession.PlayFlag = "ContinuePossession"
            End If
        End If
    End Sub

End Class
