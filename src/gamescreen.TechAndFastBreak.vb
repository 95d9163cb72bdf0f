' Simulates several basketball game moments: one technical free throw, the setup of a fast break
' (from a live break or after a steal with an optional outlet pass), the fast-break shot itself,
' and the stat bookkeeping for a turnover. The routines share game state in mWorking, mPossession,
' mInGame and mInGameStats. They hand control onward by writing mPossession.PlayFlag rather than
' by calling each other. FastBreak or PassStealFastBreak has to run before FastBreakShot, because
' they store the trailing player in the class field intBack, which FastBreakShot treats as the
' defender for fouls, block rating and block credit. Animations run through sMoveType and MoveLoop
' and are skipped when FastForward is on, while the score and stat updates in this file are made
' whether or not they run.
Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler

    ''' <summary>
    ''' Slot index of the player that FastBreak or PassStealFastBreak picks as the one trailing the
    ''' break. FastBreakShot reads it as a slot on the Defenders team for the foul count, the block
    ''' rating and block credit. It keeps its value between calls, so it only means something after
    ''' one of those setup routines has run for the current break. Both setups raise it to at least
    ''' 1.
    ''' </summary>
    Dim intBack As Integer

    ''' <summary>
    ''' Shoots one technical free throw. It picks the best free-throw shooter, rolls the make,
    ''' records stats and play-by-play, then gives the ball to intTechPossession and plays the make
    ''' or miss animation. intTechPossession is cleared to 0 after it is read, so a later call that
    ''' finds it unchanged gives the ball to team 0.
    ''' </summary>
    Private Sub ShootTech()


        ' Both technical flags are cleared before the roll, so the pending technical counts as
        ' taken whether the shot falls or not.
        mWorking.IsDeadball = True
        mWorking.IsInbounds = False
        mWorking.HomeTech = False
        mWorking.VisitorTech = False
        Dim intCount As Integer
        Dim intMakeToBe As Integer
        Dim intMax As Integer

        Dim n As Object
        Dim intHold As Integer
        Dim intPlayer As Integer
        ' The shooter search starts at slot 1 with a best rating of 0, and the strict > keeps the
        ' earliest of tied players. Example: FT ratings 80, 85, 85, 70, 60 pick slot 2.
        ' PlayerWithBall is only moved when some rating is above 0.
        n = 1
        intMax = 0
        intPlayer = 0
        For intCount = 1 To 5
            If mInGame(mWorking.Possession, intCount).Rating_FT > intMax Then
                n = intCount
                mWorking.PlayerWithBall = CInt(n)
                intMax = mInGame(mWorking.Possession, intCount).Rating_FT
            End If
        Next intCount
        Call DisplayTechFT()
        If FastForward = False Then
            g_webUI.executeJavaScript("vbPulseBall()")
        End If
        Call MessagePumpSet(100)

        mWorking.BallPosition = 14
        ' The make total is a 1-100 roll plus a fatigue penalty of half of (100 - current energy).
        ' The shot falls when the total is at most the shooter's FT rating. Example: energy 80
        ' gives (20*5)/10 = 10, and a roll of 42 makes 52, which goes in for a rating of 75 and
        ' misses for a rating of 50. At full energy the penalty is 0, so the rating is the make
        ' percentage.
        Dim intSharedRoll As Integer
        intSharedRoll = RandomRange(1, 100)
        intMakeToBe = Int(100 - mInGame(mWorking.Possession, n).Rating_CurrentEnergy) * 5
        ' The / produces a Double that is rounded back into the Integer, so a product ending in 5
        ' lands on a half and rounds to even. Example: energy 95 gives 25/10 = 2.5, which becomes
        ' 2.
        intMakeToBe = intMakeToBe / 10
        intMakeToBe = intSharedRoll + intMakeToBe

        ' The attempt is counted before the roll, so FTA rises on a make and a miss alike, while
        ' FTM and Points rise only on a make.
        mInGameStats(mWorking.Possession, n).FTA = mInGameStats(mWorking.Possession, n).FTA + 1
        Dim intSubPowers As Integer
        Dim iTeam As Integer
        ' intSubPowers only chooses among three play-by-play wordings for the make or the miss and
        ' does not affect the result.
        intSubPowers = RandomRange(1, 3)
        If intMakeToBe <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FT Then
            mInGameStats(mWorking.Possession, n).FTM = mInGameStats(mWorking.Possession, n).FTM + 1
            mInGameStats(mWorking.Possession, n).Points = mInGameStats(mWorking.Possession, n).Points + 1
            ' Possession 0 scores for home and 1 for away; the same mapping chooses ScoreHome or
            ' ScoreAway everywhere in this file.
            If mWorking.Possession = 0 Then mWorking.ScoreHome = mWorking.ScoreHome + 1
            If mWorking.Possession = 1 Then mWorking.ScoreAway = mWorking.ScoreAway + 1
            iTeam = 1
            Call UpdateExtraTeamStats(iTeam)
            ' intHold marks the make, so the animation block below chooses make moves instead of
            ' miss moves.
            intHold = 1
            Call ShowPopup("FT")
            Select Case intSubPowers
                Case 1
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the free throw"

                Case 2
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " drops one in from the line"

                Case Else
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks one from the charity stripe"
            End Select
            g_webUI.html("#pbptxt", sGamePBP & "", False)

            ' The label is coloured with the possessing team's primary colour, converted from an
            ' OLE colour value to an HTML colour string, and shows the team logo next to the
            ' shooter's full name.
            g_webUI.html("#labpbp", "<div class='ui big label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the free throw </div>", False)
            ' DisplayGC receives the clock as minutes and two-digit seconds (7 seconds shows as
            ' :07), the logo, the description and the score in away - home order. The make line is
            ' bold and the miss line below is not.
            Call DisplayGC(CStr(mWorking.Minutes) & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes free throw</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
        Else
            Select Case intSubPowers
                Case 1
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw"

                Case 2
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " throws up a brick from the line"

                Case Else
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " bounces the free throw off the rim"
            End Select
            g_webUI.html("#pbptxt", sGamePBP & "", False)
            g_webUI.html("#labpbp", "<div class='ui big label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw </div>", False)
            Call DisplayGC(CStr(mWorking.Minutes) & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses free throw", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
        End If

        ' Each call uses up one pending technical shot.
        iTechShots = iTechShots - 1

        ' intShootTeam keeps the shooting side before Possession is handed to intTechPossession,
        ' because the animation choice below depends on who shot, not on who gets the ball next.
        Dim intShootTeam As Integer = mWorking.Possession
        mWorking.Possession = intTechPossession
        ' Defenders is set to the side opposite Possession: 0 gives 1, and any other value gives
        ' 0.
        If mWorking.Possession = 0 Then
            mWorking.Defenders = 1
        Else
            mWorking.Defenders = 0
        End If
        intTechPossession = 0
        'now give the shot to the correct player
        Call CheckForSubs()
        ' After substitutions the ball restarts at BallPosition 1 as a new possession that is not
        ' an inbound. PlayFlag ContinuePossession names the next step.
        mWorking.IsInbounds = False
        mWorking.BallPosition = 1
        mWorking.IsNewPossession = True
        mPossession.PlayFlag = "ContinuePossession"

        Dim n2 As Integer
        Dim intShotSide As Integer
        ' n2 keeps the possession set above. Possession is overwritten while the shot animates and
        ' is restored from n2 afterwards.
        ' intShotSide stays 0, and the shot moves below pick the basket for that value from the
        ' shooting team, intShootTeam.
        n2 = mWorking.Possession
        mWorking.Possession = intShotSide
        ' intHold is 1 only after a make. Home shots (team 0) use ShotMake2 or ShotMiss, and
        ' visitor shots use ShotMake or ShotMiss2. The make or miss sound plays even in
        ' FastForward.
        If intHold > 0 Then
            If intShootTeam = 0 Then
                'home team is shooting
                If FastForward = False Then
                    sMoveType = "ShotMake2"
                    MoveLoop()
                End If

            Else
                'visitor is shooting
                If FastForward = False Then
                    sMoveType = "ShotMake"
                    MoveLoop()
                End If

            End If
            PlayGameSound("make")
        Else

            If intShootTeam = 0 Then
                'home team is shooting
                If FastForward = False Then
                    sMoveType = "ShotMiss"
                    MoveLoop()
                End If
            Else
                'visitor is shooting
                If FastForward = False Then
                    sMoveType = "ShotMiss2"
                    MoveLoop()
                End If

            End If
            PlayGameSound("miss")
        End If
        ' Restoring from n2 puts the ball back with the team taken from intTechPossession before
        ' the scoreboard is redrawn.
        mWorking.Possession = n2
        UpdateScoreboard()

    End Sub

    ''' <summary>
    ''' Sets up a fast break. It picks the trailing player into intBack and gathers up to four other
    ''' players from each side's location slots. It then clears every slot and rebuilds them around
    ''' slot 16, where the ball is placed. PotentialAssistBy is cleared, so a basket from this break
    ''' earns no assist and keeps the plain FBMake or FBMiss result names.
    ''' </summary>
    Private Sub FastBreak()
        Dim lSteels(5) As Integer
        Dim lOpps(5) As Integer
        Dim intCount As Integer
        Dim intCount2 As Integer
        Dim intNumberOfPlayers As Integer

        Dim bPlayers(5) As Boolean
        mWorking.PotentialAssistBy = 0

        ' With DefenseSet 2 or lower, intBack becomes the first nonzero OffenseLocation entry
        ' scanning from slot 1 upward. Example: entries 0, 0, 4, 2 give 4. Otherwise intBack is
        ' the last Defenders slot whose DefendedBy equals the ball handler.
        If mPossession.DefenseSet <= 2 Then
            intBack = 0
            For intCount = 1 To 16
                If mWorking.OffenseLocation(intCount) > 0 AndAlso intBack = 0 Then
                    intBack = mWorking.OffenseLocation(intCount)
                End If
            Next intCount
        Else
            intBack = 0
            For intCount = 1 To 5
                If mInGame(mWorking.Defenders, intCount).DefendedBy = mWorking.PlayerWithBall Then
                    intBack = intCount
                End If
            Next intCount
        End If
        ' The fallback to 1 keeps intBack a usable array index when nothing matched.
        If intBack = 0 Then
            intBack = 1
        End If
        ' Only entries 1 to 4 are placed later, so those are the ones zeroed. A list with fewer
        ' than four players leaves the rest at 0, and a 0 written into a location slot leaves it
        ' unoccupied under the > 0 tests used here.
        For intCount = 1 To 4
            lSteels(intCount) = 0
            lOpps(intCount) = 0
        Next intCount
        For intCount = 1 To 5
            bPlayers(intCount) = False
        Next intCount

        ' With Defenders at 0 or 1, each branch runs once across the two passes. The pass matching
        ' Defenders copies OffenseLocation slots 1-15 into lOpps, skipping intBack. The other pass
        ' copies DefenseLocation slots 1-15 into lSteels, skipping the ball handler and any player
        ' already marked in bPlayers. Slot 16 is not scanned.
        For intCount = 0 To 1
            intNumberOfPlayers = 0
            For intCount2 = 1 To 15
                If mWorking.Defenders = intCount Then
                    If mWorking.OffenseLocation(intCount2) > 0 And mWorking.OffenseLocation(intCount2) <> intBack Then
                        intNumberOfPlayers = intNumberOfPlayers + 1
                        lOpps(intNumberOfPlayers) = mWorking.OffenseLocation(intCount2)
                    End If
                Else
                    If mWorking.DefenseLocation(intCount2) > 0 And mWorking.DefenseLocation(intCount2) <> mWorking.PlayerWithBall Then
                        'make sure we don't already have this player
                        If bPlayers(mWorking.DefenseLocation(intCount2)) = False Then
                            bPlayers(mWorking.DefenseLocation(intCount2)) = True
                            intNumberOfPlayers = intNumberOfPlayers + 1
                            lSteels(intNumberOfPlayers) = mWorking.DefenseLocation(intCount2)
                        End If
                    End If
                End If
            Next intCount2
        Next intCount
        'end doing the analysis on the player movement

        ' Reset locations before reassigning
        For intCount = 1 To 16
            mWorking.OffenseLocation(intCount) = 0
            mWorking.DefenseLocation(intCount) = 0
            mWorking.DefenseLocation2(intCount) = 0
        Next intCount

        ' The ball handler and intBack both go to slot 16, and BallPosition 16 puts the ball
        ' there. The gathered players fill slots 15, 6, 11 and 1 in list order: entries from
        ' lSteels go into OffenseLocation and entries from lOpps go into DefenseLocation.
        mWorking.BallPosition = 16
        mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
        mWorking.DefenseLocation(16) = intBack
        mWorking.OffenseLocation(15) = lSteels(1)
        mWorking.OffenseLocation(6) = lSteels(2)
        mWorking.OffenseLocation(11) = lSteels(3)
        mWorking.OffenseLocation(1) = lSteels(4)
        mWorking.DefenseLocation(15) = lOpps(1)
        mWorking.DefenseLocation(6) = lOpps(2)
        mWorking.DefenseLocation(11) = lOpps(3)
        mWorking.DefenseLocation(1) = lOpps(4)

        ' PlayFlag FastBreakShot names the next step. The HCFB animation plays only when
        ' FastForward is off.
        mPossession.PlayFlag = "FastBreakShot"
        If FastForward = False Then
            sMoveType = "HCFB"
            MoveLoop()

        End If
    End Sub

    ''' <summary>
    ''' Resolves the fast-break attempt after taking time off the clock. An offensive foul ends it
    ''' as a turnover. Otherwise the ball handler either draws a shooting foul on intBack, with a
    ''' 25% chance the basket still counts, or shoots with a make on 1-95 of a 1-100 roll, a rimmed
    ''' miss, or a block. It then credits any assist, checks scoring milestones, moves plus/minus on
    ''' made baskets and sets PlayFlag to ReboundBall, ShootFreeThrow or ContinuePossession.
    ''' </summary>
    Private Sub FastBreakShot()
        Dim intRoll As Integer
        Dim sResult As String

        Dim tmpAdd As Integer
        Dim iTime As Integer

        Dim intBlockChance As Integer
        Dim iTeam As Integer

        tmpAdd = 3

        ' GetTimeOffClock receives 3 and 5. Its result is taken off the clock before any outcome
        ' is decided, so a turnover also uses the time.
        iTime = GetTimeOffClock(tmpAdd, 5)

        Call TakeTimeOff(iTime)

        ' The offensive-foul check runs on a 1-10 roll of 5 or more (six of the ten values), or
        ' whenever intBack is above 1. With intBack at 1 the check is skipped 40% of the time.
        If (RandomRange(1, 10) >= 5 Or intBack > 1) Then
            mWorking.FoulOnPlay = CheckForOffFoul()
        Else
            mWorking.FoulOnPlay = False
        End If

        Dim iHold As Integer
        iHold = 0

        ' An offensive foul calls TurnoverBall, NewPossession and CheckForSubs in that order and
        ' leaves the routine, so no shot, play-by-play or plus/minus is recorded. TurnoverBall
        ' charges the ball handler and credits intDefender as it currently stands.
        If mWorking.FoulOnPlay = True Then
            Call TurnoverBall()
            Call NewPossession()
            Call CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            Exit Sub
        Else
            If FastForward = False Then
                g_webUI.executeJavaScript("vbPulseBall()")
            End If
            Call MessagePumpSet(100)
            intRoll = RandomRange(1, 100)
            ' The defender can be called for the foul only while his mInGameStats count is below 5.
            ' Otherwise the shot goes to the make/rim/block roll.
            If intRoll <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_DrawFoul And mInGameStats(mWorking.Defenders, intBack).Fouls < 5 Then
                mWorking.FoulOnPlay = True
                Call ResetShotClock(True)
                mWorking.IsDeadball = True
                mWorking.IsInbounds = False
                mWorking.IsTimeout = False
                mWorking.IsNewPossession = True
                mPossession.NewPlayStarted = True
                ' The personal foul goes to intBack on the Defenders team, and the team foul count
                ' for that side follows.
                mInGameStats(mWorking.Defenders, intBack).Fouls = mInGameStats(mWorking.Defenders, intBack).Fouls + 1

                ' Team fouls rise by one, are raised to 4 when Minutes is below 2, and are capped
                ' at 5. Reaching 5 gives the other side the bonus. Example: home at 1 foul with
                ' Minutes at 1 goes to 2 and then to 4, so there is no bonus yet; the next foul
                ' makes 5 and sets BonusAway.
                If mWorking.Defenders = 0 Then
                    mWorking.TeamFoulsHome = mWorking.TeamFoulsHome + 1
                    If mWorking.Minutes < 2 And mWorking.TeamFoulsHome < 4 Then mWorking.TeamFoulsHome = 4
                    If mWorking.TeamFoulsHome > 5 Then mWorking.TeamFoulsHome = 5
                    If mWorking.TeamFoulsHome >= 5 Then
                        mWorking.BonusAway = True
                        ShootingPlayer = mWorking.PlayerWithBall
                        ShootingTeam = mWorking.Possession
                    End If
                Else
                    mWorking.TeamFoulsAway = mWorking.TeamFoulsAway + 1
                    If mWorking.Minutes < 2 And mWorking.TeamFoulsAway < 4 Then mWorking.TeamFoulsAway = 4
                    If mWorking.TeamFoulsAway > 5 Then mWorking.TeamFoulsAway = 5
                    If mWorking.TeamFoulsAway >= 5 Then
                        mWorking.BonusHome = True
                        ShootingPlayer = mWorking.PlayerWithBall
                        ShootingTeam = mWorking.Possession
                    End If
                End If
                ' On a shooting foul the shot still falls on 1-25 of a fresh 1-100 roll. A make
                ' counts FGA, FGM, location 16, 2 points and 2 fast-break points, and later leads
                ' to one free throw. A miss leads to two.
                intRoll = RandomRange(1, 100)
                If intRoll <= 25 Then 'they make it anyway
                    mWorking.BasketScored = True
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 2
                    If mWorking.Possession = 0 Then
                        mWorking.ScoreHome = mWorking.ScoreHome + 2
                    Else
                        mWorking.ScoreAway = mWorking.ScoreAway + 2
                    End If
                    mTeam(mWorking.Possession).FastBreakPoints = mTeam(mWorking.Possession).FastBreakPoints + 2
                    iTeam = 2

                    Call UpdateExtraTeamStats(iTeam)

                    sResult = "FBMake"
                    iHold = 2
                    Call ShowPopup("2 Points")
                Else
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                    ' IsInbounds is False for a fouled miss, while the unfouled rimmed and blocked
                    ' misses below set it to True.
                    mWorking.BasketScored = False
                    mWorking.IsInbounds = False
                    sResult = "FBMiss"
                End If
            Else
                mWorking.FoulOnPlay = False
                intRoll = RandomRange(1, 100)
                ' The block chance is a tenth of (Block rating - 25), truncated. Example: a rating
                ' of 75 gives 5, so a separate 1-100 roll of 5 or less forces intRoll to 500.
                ' Ratings of 34 or lower give 0 or less, so no block can happen.
                intBlockChance = Int((mInGame(mWorking.Defenders, intBack).Rating_Block - 25) * 0.1)
                If RandomRange(1, 100) <= intBlockChance Then
                    intRoll = 500
                End If

                ' Without a block, 1-95 is a make and 96-100 is a rimmed miss; 500 passes both
                ' tests and falls to the block branch.
                If intRoll <= 95 Then 'ball is falling

                    mWorking.BasketScored = True
                    mWorking.IsInbounds = False

                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) + 1

                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 2
                    If mWorking.Possession = 0 Then
                        mWorking.ScoreHome = mWorking.ScoreHome + 2
                    Else
                        mWorking.ScoreAway = mWorking.ScoreAway + 2
                    End If

                    mTeam(mWorking.Possession).FastBreakPoints = mTeam(mWorking.Possession).FastBreakPoints + 2

                    iTeam = 2
                    Call UpdateExtraTeamStats(iTeam)
                    sResult = "FBMake"
                    iHold = 2
                    Call ShowPopup("2 Points")
                ElseIf intRoll <= 100 Then 'ball is rimming around
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                    mWorking.BasketScored = False
                    mWorking.IsInbounds = True
                    sResult = "FBMiss"
                Else 'ball is blocked
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                    mInGameStats(mWorking.Defenders, intBack).Blocks = mInGameStats(mWorking.Defenders, intBack).Blocks + 1
                    mWorking.BasketScored = False
                    mWorking.IsInbounds = True
                    ' intDefender is set to the blocker.
                    intDefender = intBack
                    sResult = "Blocked"
                    Call ShowPopup("Block")

                End If
            End If
        End If

        'check for assist
        If mWorking.PotentialAssistBy > 0 Then
            ' An assist is credited only when the basket counts. The wPass result names are used
            ' for both make and miss so the play-by-play mentions the pass; a Blocked result keeps
            ' its name.
            If mWorking.BasketScored Then
                mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists + 1
            End If
            If sResult = "FBMiss" Then
                sResult = "FBMisswPass"
            ElseIf sResult = "FBMake" Then
                sResult = "FBMakewPass"
            End If
        End If

        ' Each milestone check matches an exact total or the value one above it, so a two-pointer
        ' that jumps from 19 to 21 still triggers the 20-point check. Only the first matching
        ' branch runs. The triple-double test for the scorer is only reached in the 10/11 branch.
        ' The passer's assist milestones (exactly 10, 15 or 20) are only checked when the scorer
        ' reached no points milestone.
        If mWorking.BasketScored = True Then
            If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 10 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 11 Then
                If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists >= 10 And ((mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs) >= 10) Then
                    Call SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                End If
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 20 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 21 Then
                Call SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "20pointcheck")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 30 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 31 Then
                Call SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "30points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 40 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 41 Then
                Call SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "40points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 50 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 51 Then
                Call SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "50points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 60 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 61 Then
                Call SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "60points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 70 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 71 Then
                Call SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "70points")
            ElseIf mWorking.PotentialAssistBy > 0 Then
                If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 10 Then
                    If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists >= 10 And ((mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).DRebs + mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).ORebs) >= 10) Then
                        Call SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "tripledouble")
                    End If

                ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 15 Then
                    Call SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "15assists")
                ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 20 Then
                    Call SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "20assists")
                End If
            End If
        End If

        ' DisplayPBP receives the final result name, including any wPass suffix added above.
        Call DisplayPBP(sResult)

        Dim intCount As Integer
        Dim intCount2 As Integer
        ' iHold is 2 only on made baskets, so plus/minus moves by the basket's points. The five on
        ' offense gain 2 in mInGameStats.OnFloor and the five on defense lose 2.
        If iHold > 0 Then
            For intCount = 1 To 5
                mInGameStats(mWorking.Possession, intCount).OnFloor = mInGameStats(mWorking.Possession, intCount).OnFloor + iHold
                mInGameStats(mWorking.Defenders, intCount).OnFloor = mInGameStats(mWorking.Defenders, intCount).OnFloor - iHold
            Next intCount

            'time to handle on the floor stats
            For intCount = 1 To 12
                Dim bOnFloor As Boolean
                bOnFloor = False
                'if player is on floor and in game, no need to update plus/minus
                For intCount2 = 1 To 5
                    If mPlayers(mWorking.Possession, intCount).PlayerID = mInGame(mWorking.Possession, intCount2).PlayerID Then
                        bOnFloor = True
                    End If
                Next intCount2
                If bOnFloor = False Then mStats(mWorking.Possession, intCount).OffFloor = mStats(mWorking.Possession, intCount).OffFloor + iHold


                bOnFloor = False
                'if player is on floor and in game, no need to update plus/minus
                For intCount2 = 1 To 5
                    If mPlayers(mWorking.Defenders, intCount).PlayerID = mInGame(mWorking.Defenders, intCount2).PlayerID Then
                        bOnFloor = True
                    End If
                Next intCount2
                If bOnFloor = False Then mStats(mWorking.Defenders, intCount).OffFloor = mStats(mWorking.Defenders, intCount).OffFloor - iHold
            Next intCount
        End If

        ' With no foul and no basket (a rimmed or blocked shot), the next step is ReboundBall. A
        ' foul names the ball handler as free-throw shooter and awards one shot after a basket
        ' that counted, or two after a miss. A clean make records 2 Points and calls
        ' NewPossession.
        If mWorking.BasketScored = False And mWorking.FoulOnPlay = False Then
            mPossession.PlayFlag = "ReboundBall"
            If FastForward = False Then
                sMoveType = "ShotMiss"
                MoveLoop()
            End If
        ElseIf mWorking.FoulOnPlay = True Then
            ShootingPlayer = mWorking.PlayerWithBall
            ShootingTeam = mWorking.Possession

            Call CheckForSubs()

            If mWorking.BasketScored = True Then
                'one shot
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 1
                mPossession.PlayFlag = "ShootFreeThrow"
                If FastForward = False Then
                    sMoveType = "ShotMake2"
                    MoveLoop()
                End If
            Else
                'two shots
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
                If FastForward = False Then
                    sMoveType = "ShotMiss"
                    MoveLoop()
                End If
            End If
        Else
            mPossession.PlayResult = "2 Points"
            Call NewPossession()
            mPossession.PlayFlag = "ContinuePossession"
            If FastForward = False Then
                sMoveType = "ShotMake"
                MoveLoop()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets up a fast break after a steal. The trailing player is the first nonzero OffenseLocation
    ''' entry, or 1 if there is none. On a roll of 1-84 the ball is passed to a random other slot
    ''' from 1 to 5, and the old handler becomes the potential passer. The same gather-and-rebuild
    ''' of location slots as in FastBreak follows, and PlayFlag is set to FastBreakShot either way.
    ''' </summary>
    Private Sub PassStealFastBreak()
        Dim lSteels(4) As Integer
        Dim lOpps(4) As Integer
        Dim intCount As Integer
        Dim intCount2 As Integer
        Dim intNumberOfPlayers As Integer

        Dim bPlayers(5) As Boolean

        mWorking.PotentialAssistBy = 0
        intBack = 0
        For intCount = 1 To 16
            If mWorking.OffenseLocation(intCount) > 0 AndAlso intBack = 0 Then
                intBack = mWorking.OffenseLocation(intCount)
            End If
        Next intCount
        If intBack = 0 Then
            intBack = 1
        End If
        mWorking.BallPosition = 16
        mPossession.PlayFlag = "FastBreakShot"
        Dim iRoll As Integer
        iRoll = RandomRange(1, 100)
        Dim iNewPlayer As Integer
        ' A roll below 85 (84 of the 100 values) means an outlet pass. The loop draws again until
        ' the new slot differs from the ball handler, which takes 1.25 draws on average when the
        ' handler is one of the five slots.
        If iRoll < 85 Then
            Dim bOK As Boolean
            bOK = False
            Do Until bOK = True
                iNewPlayer = RandomRange(1, 5)
                If iNewPlayer <> mWorking.PlayerWithBall Then
                    bOK = True
                End If
            Loop

            ' Setting PotentialAssistBy here lets FastBreakShot credit an assist and use the wPass
            ' result names. The receiver is credited with a touch.
            mWorking.PotentialAssistBy = mWorking.PlayerWithBall
            mWorking.PlayerWithBall = iNewPlayer

            'Add to mInGameStats
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

            'accumulate all the players and their locations
        End If

        For intCount = 1 To 4
            lSteels(intCount) = 0
            lOpps(intCount) = 0
        Next intCount

        ' Unlike FastBreak, bPlayers is cleared at the start of each team pass and both lists skip
        ' duplicates. lOpps comes from OffenseLocation without intBack, and lSteels comes from
        ' DefenseLocation without the ball handler, who may be the new receiver.
        For intCount = 0 To 1
            For intCount2 = 1 To 5
                bPlayers(intCount2) = False
            Next intCount2

            intNumberOfPlayers = 0
            For intCount2 = 1 To 15
                If mWorking.Defenders = intCount Then
                    If mWorking.OffenseLocation(intCount2) > 0 And mWorking.OffenseLocation(intCount2) <> intBack Then
                        'make sure we don't already have this player
                        If bPlayers(mWorking.OffenseLocation(intCount2)) = False Then
                            bPlayers(mWorking.OffenseLocation(intCount2)) = True
                            intNumberOfPlayers = intNumberOfPlayers + 1
                            lOpps(intNumberOfPlayers) = mWorking.OffenseLocation(intCount2)
                        End If
                    End If
                Else
                    If mWorking.DefenseLocation(intCount2) > 0 And mWorking.DefenseLocation(intCount2) <> mWorking.PlayerWithBall Then
                        'make sure we don't already have this player
                        If bPlayers(mWorking.DefenseLocation(intCount2)) = False Then
                            bPlayers(mWorking.DefenseLocation(intCount2)) = True
                            intNumberOfPlayers = intNumberOfPlayers + 1
                            lSteels(intNumberOfPlayers) = mWorking.DefenseLocation(intCount2)
                        End If
                    End If
                End If
            Next intCount2
        Next intCount
        'end doing the analysis on the player movement

        ' Reset locations before reassigning
        For intCount = 1 To 16
            mWorking.OffenseLocation(intCount) = 0
            mWorking.DefenseLocation(intCount) = 0
            mWorking.DefenseLocation2(intCount) = 0
        Next intCount

        ' Placement matches FastBreak: the handler and intBack at slot 16, and the gathered
        ' players at slots 15, 6, 11 and 1. BallPosition was already set to 16 above.
        mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
        mWorking.DefenseLocation(16) = intBack
        mWorking.OffenseLocation(15) = lSteels(1)
        mWorking.OffenseLocation(6) = lSteels(2)
        mWorking.OffenseLocation(11) = lSteels(3)
        mWorking.OffenseLocation(1) = lSteels(4)
        mWorking.DefenseLocation(15) = lOpps(1)
        mWorking.DefenseLocation(6) = lOpps(2)
        mWorking.DefenseLocation(11) = lOpps(3)
        mWorking.DefenseLocation(1) = lOpps(4)

        If FastForward = False Then
            ' The animation follows the earlier roll: HCFB when there was no pass (85-100) and HC
            ' after the outlet pass.
            If iRoll >= 85 Then
                sMoveType = "HCFB"
            Else
                sMoveType = "HC"
            End If
            MoveLoop()
        End If
    End Sub

    ''' <summary>
    ''' Records a turnover. The offense is charged with it, intDefender on the Defenders team is
    ''' credited with a forced turnover, and a new possession is marked. The routine reads
    ''' intDefender and PotentialAssistBy as they stand, so both must hold the right slots before
    ''' the call.
    ''' </summary>
    Private Sub TurnoverBall()

        If mWorking.FoulOnPlay = False Then
            ' With no foul, a Pass decision charges the passer held in PotentialAssistBy, and any
            ' other decision charges the ball handler. In both cases the defender also gets a
            ' touch.
            If mPossession.PlayerDecision = "Pass" Then
                mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Turnovers = mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Turnovers + 1
                mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
                mInGameStats(mWorking.Defenders, intDefender).Touches = mInGameStats(mWorking.Defenders, intDefender).Touches + 1
            Else
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers + 1
                mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
                mInGameStats(mWorking.Defenders, intDefender).Touches = mInGameStats(mWorking.Defenders, intDefender).Touches + 1
            End If
            mWorking.IsNewPossession = True
        Else
            ' An offensive foul charges the ball handler and credits intDefender with a charge
            ' taken instead of a touch.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers + 1
            mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
            mInGameStats(mWorking.Defenders, intDefender).Charges = mInGameStats(mWorking.Defenders, intDefender).Charges + 1
            mWorking.IsNewPossession = True
        End If

    End Sub

End Class
