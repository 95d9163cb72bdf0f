Partial Public Class gamescreen

#Region "Possession loop"

    ''' <summary>
    ''' Runs the steps of play until the ball is dead, the game is over or the user pauses; the
    ''' first step of the game is the tip. A step that runs the period clock out ends the period
    ''' once any free throws awarded before the horn are taken. In league games the ball handler can
    ''' get hurt at the start of a possession that begins in live play (a rebound or a steal): he
    ''' leaves the game and gets his injury after it (endurance 0). A CPU side replaces a fouled-out
    ''' or hurt player at once.
    ''' </summary>
    Private Sub RunPossession()
        Dim t As Integer
        Dim i As Integer
        Dim bSub As Boolean
        If mWorking.IsStartOfGame Then mPossession.PlayFlag = "JumpBall"
        Do
            If mPossession.PlayFlag = "ContinuePossession" And mWorking.IsNewPossession And GamePlayType > 0 And GamePlayType < 100 Then
                If (League.GameDate > 26 Or League.AllowSummerInjuries) And mWorking.PlayerWithBall > 0 And mWorking.IsInbounds Then
                    If CheckForInjury() Then
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Endurance = 0
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).IsOutOfGame = True
                        mWorking.IsDeadball = True
                        g_webUI.html("#pbptxt", sGamePBP, False)
                        CheckForSubs()
                    End If
                End If
            End If
            ExecutePossession()
            bSub = False
            For t = 0 To 1
                For i = 1 To 5
                    If mInGame(t, i).PlayerID > 0 And (mInGameStats(t, i).Fouls >= 6 Or mInGame(t, i).IsOutOfGame) And ((t = 0 And HomeControl = 0) Or (t = 1 And VisitorControl = 0) Or AutoSub) Then bSub = True
                Next i
            Next t
            If bSub Then CheckForSubs()
            If mWorking.QSeconds <= 0 And mPossession.PlayFlag <> "ShootFreeThrow" And mPossession.PlayFlag <> "ShootTech" Then EndQuarter()
            If Not FastForward Then UpdateScoreboard()
        Loop Until mWorking.IsDeadball Or mWorking.IsEndOfGame Or GamePaused
        If FastForward Then UpdateScoreboard()
    End Sub

    ''' <summary>
    ''' The horn: stores the running score of the period, ends the game when the fourth period or an
    ''' overtime ends with a winner (EndGame), or starts the next period: a five-minute overtime opens
    ''' with a tip, the second and third quarters go to the side that lost the opening tip and the
    ''' fourth to the other. Team fouls start again and the break rests every player. At the half
    ''' the page shows the half-time view when ShowHalf is set.
    ''' </summary>
    Private Sub EndQuarter()
        Dim t As Integer
        Dim j As Integer
        Dim dRest As Double
        UpdateLineupStats()
        If mWorking.Quarter <= 4 Then
            mWorking.HomeScore(mWorking.Quarter * 4) = mWorking.ScoreHome
            mWorking.VisitorScore(mWorking.Quarter * 4) = mWorking.ScoreAway
        ElseIf mWorking.Quarter <= 8 Then
            mWorking.HomeScore(mWorking.Quarter + 12) = mWorking.ScoreHome
            mWorking.VisitorScore(mWorking.Quarter + 12) = mWorking.ScoreAway
        End If
        mWorking.IsDeadball = True
        If mWorking.Quarter >= 4 And mWorking.ScoreHome <> mWorking.ScoreAway Then
            sGamePBP = sGamePBP & "<br><br>That's the game! Final score: " & mTeam(1).TeamName & " " & mWorking.ScoreAway & ", " & mTeam(0).TeamName & " " & mWorking.ScoreHome
            mWorking.IsEndOfGame = True
            PlayGameSound("buzzer")
            g_webUI.html("#pbptxt", sGamePBP, False)
            g_webUI.html("#labpbp", "<div class='ui big black label'> Final </div>", False)
            EndGame()
            UpdateScoreboard()
            Exit Sub
        End If
        If mWorking.Quarter >= 4 Then
            sGamePBP = sGamePBP & "<br><br>The score is tied at the horn - we are going to overtime!"
        Else
            sGamePBP = sGamePBP & "<br><br>That's the end of the " & Choose(mWorking.Quarter, "1st", "2nd", "3rd") & " quarter"
        End If
        PlayGameSound("horn")
        g_webUI.html("#pbptxt", sGamePBP, False)

        mWorking.Quarter = mWorking.Quarter + 1
        If mWorking.Quarter > 4 Then
            mWorking.QSeconds = 300
        ElseIf GamePlayType < 7 Or GamePlayType = 100 Then
            mWorking.QSeconds = 720
        Else
            mWorking.QSeconds = 600
        End If
        mWorking.Minutes = Int(mWorking.QSeconds / 60)
        mWorking.Seconds = mWorking.QSeconds - mWorking.Minutes * 60
        mWorking.ShotClock = 24
        mWorking.TeamFoulsHome = 0
        mWorking.TeamFoulsAway = 0
        mWorking.BonusHome = False
        mWorking.BonusAway = False

        If mWorking.Quarter = 3 Then dRest = 25 Else dRest = 10
        For t = 0 To 1
            For j = 1 To 12
                mPlayers(t, j).Rating_CurrentEnergy = Math.Min(mPlayers(t, j).Rating_MaxHealth, mPlayers(t, j).Rating_CurrentEnergy + dRest)
            Next j
            For j = 1 To 5
                mInGame(t, j).Rating_CurrentEnergy = Math.Min(mInGame(t, j).Rating_MaxHealth, mInGame(t, j).Rating_CurrentEnergy + dRest)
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
                mWorking.Possession = 1 - mWorking.PossessionArrow
            Else
                mWorking.Possession = mWorking.PossessionArrow
            End If
            mWorking.Defenders = 1 - mWorking.Possession
            mPossession.PlayFlag = "ContinuePossession"
        End If
        CheckForSubs()
        UpdateScoreboard()
        If mWorking.Quarter = 3 And ShowHalf And Not FastForward Then
            iHalftime = 0
            HalftimeTimer.Enabled = True
        End If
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
        Dim sText As String
        mWorking.IsDeadball = True
        If ShootingPlayer > 0 Then mWorking.PlayerWithBall = ShootingPlayer
        mWorking.BallPosition = 14
        If Not FastForward Then
            DisplayFT()
            g_webUI.executeJavaScript("vbPulseBall()")
            MessagePumpSet(100)
        End If
        With mInGame(mWorking.Possession, mWorking.PlayerWithBall)
            bMade = RandomRange(1, 100) + Int((100 - .Rating_CurrentEnergy) / 2) <= .Rating_FT
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTA += 1
            If bMade Then
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTM += 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points += 1
                If mWorking.Possession = 0 Then mWorking.ScoreHome += 1 Else mWorking.ScoreAway += 1
                UpdateExtraTeamStats(1)
                For x = 1 To 5
                    mInGameStats(mWorking.Possession, x).OnFloor += 1
                    mInGameStats(mWorking.Defenders, x).OnFloor -= 1
                Next x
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
                sText = " makes the free throw"
                ShowPopup("FT")
                PlayGameSound("ftmake")
            Else
                sGamePBP = sGamePBP & "<br>" & .LastName & " misses the free throw"
                sText = " misses the free throw"
                PlayGameSound("ftmiss")
            End If
            g_webUI.html("#pbptxt", sGamePBP, False)
            g_webUI.html("#labpbp", "<div class='ui big label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & .FirstName & " " & .LastName & sText & " </div>", False)
            DisplayGC(CStr(mWorking.Minutes) & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", .FirstName & " " & .LastName & sText, mWorking.ScoreAway & " - " & mWorking.ScoreHome)
        End With

        mPossession.FoulShotsLeft = mPossession.FoulShotsLeft - 1
        If mPossession.FoulShotsLeft > 0 Then
            mPossession.PlayFlag = "ShootFreeThrow"
            Exit Sub
        End If
        mPossession.IsShootingFoul = False
        ShootingPlayer = 0
        ShootingTeam = 0
        If bMade Then
            mWorking.BasketScored = True
            NewPossession()
            mWorking.IsInbounds = False
            mPossession.PlayFlag = "ContinuePossession"
        Else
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
        Dim iOffSpot() As Integer = {12, 13, 1, 2}
        Dim iDefSpot() As Integer = {16, 15, 10, 11, 1}
        Dim i As Integer
        Dim k As Integer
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
    ''' A timeout by TimeOutTeam (0 home, 1 away) when it has one left: the ball is dead (a human
    ''' side may now call a play) and every player gets some breath back.
    ''' </summary>
    Private Sub TimeOut()
        Dim t As Integer
        Dim j As Integer
        TimeOutFlag = False
        If TimeOutTeam = 0 And mWorking.HomeTimeOuts > 0 Then
            mWorking.HomeTimeOuts = mWorking.HomeTimeOuts - 1
        ElseIf TimeOutTeam = 1 And mWorking.AwayTimeOuts > 0 Then
            mWorking.AwayTimeOuts = mWorking.AwayTimeOuts - 1
        Else
            Exit Sub
        End If
        mWorking.TimeOutsCalled = mWorking.TimeOutsCalled + 1
        mWorking.IsTimeout = True
        mWorking.IsDeadball = True
        For t = 0 To 1
            For j = 1 To 12
                mPlayers(t, j).Rating_CurrentEnergy = Math.Min(mPlayers(t, j).Rating_MaxHealth, mPlayers(t, j).Rating_CurrentEnergy + 5)
            Next j
            For j = 1 To 5
                mInGame(t, j).Rating_CurrentEnergy = Math.Min(mInGame(t, j).Rating_MaxHealth, mInGame(t, j).Rating_CurrentEnergy + 5)
            Next j
        Next t
        sGamePBP = sGamePBP & "<br>Timeout called by " & mTeam(TimeOutTeam).TeamName
        PlayGameSound("whistle")
        g_webUI.html("#pbptxt", sGamePBP, False)
        g_webUI.html("#labpbp", "<div class='ui large black label'> Timeout - " & mTeam(TimeOutTeam).TeamName & " </div>", False)
        UpdateScoreboard()
    End Sub

#End Region

#Region "Court drawing"

    ''' <summary>
    ''' Players at the free-throw line for a technical, with the shooter named.
    ''' </summary>
    Private Sub DisplayTechFT()
        DisplayFT()
        g_webUI.html("#labpbp", "<div class='ui large black label'> Technical Free Throw - " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " </div>", False)
    End Sub

    ''' <summary>
    ''' Moves the ten jerseys and the ball to their current positions on the court.
    ''' </summary>
    Private Sub UpdateAnimation()
        Dim sb As New System.Text.StringBuilder
        Dim i As Integer
        For i = 1 To 5
            sb.Append(MoveScript("imgHome" & i, LocationHome_L(i), LocationHome_T(i)))
            sb.Append(MoveScript("imgAway" & i, LocationAway_L(i), LocationAway_T(i)))
        Next i
        sb.Append(MoveScript("imgball", LocationBall_L, LocationBall_T))
        g_webUI.executeJavaScript(sb.ToString)
    End Sub

    Private Sub UpdateBallAnimation()
        g_webUI.executeJavaScript(MoveScript("imgball", LocationBall_L, LocationBall_T))
    End Sub

    Private Function MoveScript(ByVal sID As String, ByVal iLeft As Integer, ByVal iTop As Integer) As String
        Return "document.getElementById('" & sID & "').style.left='" & iLeft & "px';document.getElementById('" & sID & "').style.top='" & iTop & "px';"
    End Function

#End Region

    ''' <summary>
    ''' The substitution matrix of an exhibition side from its depth chart: the starters (depth 1-5)
    ''' in every column, the bench (6-10) in the blowout column 26; with bBench the bench also takes
    ''' the middle columns of the first three quarters (5, 11 and 17).
    ''' </summary>
    Private Sub UpdateSubMatrix(ByVal intTeam As Integer, ByVal bBench As Boolean)
        Dim i As Integer
        Dim j As Integer
        With mTeam(intTeam)
            For i = 1 To 5
                For j = 1 To 26
                    .SubMatrix(i, j) = .DepthChart(i)
                Next j
                If .DepthChart(i + 5) > 0 Then
                    .SubMatrix(i, 26) = .DepthChart(i + 5)
                    If bBench Then
                        .SubMatrix(i, 5) = .DepthChart(i + 5)
                        .SubMatrix(i, 11) = .DepthChart(i + 5)
                        .SubMatrix(i, 17) = .DepthChart(i + 5)
                    End If
                End If
            Next i
        End With
    End Sub

End Class
