Option Strict Off
Option Explicit On
Partial Public Class gamescreen

#Region "Clock"

    ''' <summary>
    ''' A full reset gives 24 seconds; otherwise (an offensive board) the clock is raised to 14.
    ''' With less time left in the period the shot clock is off, showing the game clock.
    ''' </summary>
    Private Sub ResetShotClock(ByVal bFullReset As Boolean)
        If bFullReset Then
            mWorking.ShotClock = 24
        ElseIf mWorking.ShotClock < 14 Then
            mWorking.ShotClock = 14
        End If
        If mWorking.QSeconds < mWorking.ShotClock Then mWorking.ShotClock = mWorking.QSeconds
    End Sub

    ''' <summary>
    ''' Runs the game and shot clocks down by the seconds an action took (never past the end of the
    ''' period), credits the five on the floor with the time, and keeps the running score at each
    ''' quarter of a regulation period (HomeScore/VisitorScore 1-16; the period ends are stored by
    ''' EndQuarter and EndGame).
    ''' </summary>
    Private Sub TakeTimeOff(ByVal intSeconds As Integer)
        Dim t As Integer
        Dim i As Integer
        Dim iLength As Integer
        Dim iMark As Integer
        If intSeconds > mWorking.QSeconds Then intSeconds = mWorking.QSeconds
        If intSeconds <= 0 Then Exit Sub
        If mWorking.Quarter <= 4 Then
            If GamePlayType < 7 Or GamePlayType = 100 Then iLength = 720 Else iLength = 600
            For i = 1 To 3
                iMark = iLength - Int(iLength / 4) * i
                If mWorking.QSeconds > iMark And mWorking.QSeconds - intSeconds <= iMark Then
                    mWorking.HomeScore((mWorking.Quarter - 1) * 4 + i) = mWorking.ScoreHome
                    mWorking.VisitorScore((mWorking.Quarter - 1) * 4 + i) = mWorking.ScoreAway
                End If
            Next i
        End If
        For t = 0 To 1
            For i = 1 To 5
                mInGameStats(t, i).SecondsPlayed = mInGameStats(t, i).SecondsPlayed + intSeconds
            Next i
        Next t
        mWorking.QSeconds = mWorking.QSeconds - intSeconds
        mWorking.Minutes = Int(mWorking.QSeconds / 60)
        mWorking.Seconds = mWorking.QSeconds - mWorking.Minutes * 60
        mWorking.ShotClock = mWorking.ShotClock - intSeconds
        If mWorking.ShotClock < 0 Then mWorking.ShotClock = 0
        mWorking.TimeOffClock = mWorking.TimeOffClock + intSeconds
    End Sub

    ''' <summary>
    ''' Seconds an action takes, drawn from the range the caller picked for the pace. A league pace
    ''' adjustment shortens (or, below 0, lengthens) every action by that percentage.
    ''' </summary>
    Private Function GetTimeOffClock(ByVal intLow As Integer, ByVal intHigh As Integer) As Integer
        Dim iTime As Integer
        If intLow > intHigh Then
            iTime = intLow
            intLow = intHigh
            intHigh = iTime
        End If
        iTime = RandomRange(intLow, intHigh)
        If PaceAdj <> 0 Then iTime = CInt(iTime * (100 - PaceAdj) / 100)
        If iTime < 1 Then iTime = 1
        Return iTime
    End Function

#End Region

#Region "Strategy"

    ''' <summary>
    ''' The set the offense runs this possession. A play called in a timeout (7-9) or drawn on the
    ''' board (99) runs once; a CPU coach calls one of the scripted plays now and then, more often the
    ''' better his strategy. Otherwise the team's offensive strategy (1-6) is run.
    ''' </summary>
    Private Function GetOffenseSet() As Integer
        Dim iSet As Integer
        Dim iBest As Integer
        Dim i As Integer
        mPossession.PlayStage = 1
        mPossession.SpecificPlay = False
        mPossession.MatchedPlay = False
        With mTeam(mWorking.Possession)
            If .PlayCalled > 0 Then
                iSet = .PlayCalled
                .PlayCalled = 0
                mPossession.SpecificPlay = (iSet >= 7)
            ElseIf ((mWorking.Possession = 0 And HomeControl = 0) Or (mWorking.Possession = 1 And VisitorControl = 0)) And RandomRange(1, 100) <= 4 + mCoach(mWorking.Possession).StrategyAddition * 3 Then
                ' The play is run for the best scorer on the floor, fed by a team-mate.
                iSet = RandomRange(7, 9)
                mPossession.SpecificPlay = True
                mPossession.MatchedPlay = True
                iBest = 1
                For i = 2 To 5
                    If mInGame(mWorking.Possession, i).Rating_Scoring > mInGame(mWorking.Possession, iBest).Rating_Scoring Then iBest = i
                Next i
                .PlayerCalled(1) = mInGame(mWorking.Possession, If(iBest = 1, 2, 1)).PlayerID
                .PlayerCalled(2) = mInGame(mWorking.Possession, iBest).PlayerID
            ElseIf .OffStrat >= 1 And .OffStrat <= 6 Then
                iSet = .OffStrat
            Else
                iSet = 1
            End If
        End With
        Return iSet
    End Function

    ''' <summary>
    ''' 1 man-to-man, 2 zone, 3 full-court press. The defending coach's ZoneD and FullCtD (1-5 in
    ''' generated coaches) set how often he zones and presses; a side trailing late presses more.
    ''' </summary>
    Private Function GetDefenseSet() As Integer
        Dim iPress As Integer
        Dim iZone As Integer
        Dim iRoll As Integer
        Dim iMargin As Integer
        With mCoach(mWorking.Defenders)
            iPress = (.FullCtD - 1) * 4
            iZone = (.ZoneD - 1) * 5
        End With
        If mWorking.Defenders = 0 Then iMargin = mWorking.ScoreHome - mWorking.ScoreAway Else iMargin = mWorking.ScoreAway - mWorking.ScoreHome
        If mWorking.Quarter >= 4 And mWorking.Minutes < 3 And iMargin <= -6 Then iPress = iPress + 30
        iRoll = RandomRange(1, 100)
        If iRoll <= iPress Then
            Return 3
        ElseIf iRoll <= iPress + iZone Then
            Return 2
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Pace 1 (slowest) to 5, which the callers spend on the set-up, the bring-up and the passes.
    ''' Pace 2 gives the sport's hundred or so possessions a side and 3 about a tenth more, so a side
    ''' runs at 3 in OffPace + 3 of every 30 possessions (the coach's 1-10) and at 2 otherwise; 1, 4
    ''' and 5 are for the ends of periods. In the last two minutes of the fourth period or overtime
    ''' a trailing side hurries and a leading side slows down.
    ''' </summary>
    Private Function GetOffensePace() As Integer
        Dim iPace As Integer
        Dim iMargin As Integer
        iPace = If(RandomRange(1, 30) <= mCoach(mWorking.Possession).OffPace + 3, 3, 2)
        If mWorking.Possession = 0 Then iMargin = mWorking.ScoreHome - mWorking.ScoreAway Else iMargin = mWorking.ScoreAway - mWorking.ScoreHome
        If mWorking.Quarter >= 4 And mWorking.Minutes < 2 Then
            If iMargin < 0 Then
                iPace = 5
            ElseIf iMargin > 0 Then
                iPace = 1
            End If
        End If
        If iPace < 1 Then iPace = 1
        If iPace > 5 Then iPace = 5
        Return iPace
    End Function

    ''' <summary>
    ''' The defending coach's intensity (1-10), 5 when none is set.
    ''' </summary>
    Private Function GetDefensePressure() As Integer
        If mCoach(mWorking.Defenders).DefIntensity <= 0 Then Return 5
        If mCoach(mWorking.Defenders).DefIntensity > 10 Then Return 10
        Return mCoach(mWorking.Defenders).DefIntensity
    End Function

#End Region

#Region "Fouls and turnovers"

    ''' <summary>
    ''' Whistles a defensive foul or not. A shot (the default, with the shooter's defender already in
    ''' intDefender) is fouled more often than a pass or the press (bAwayFromShot). The ref's rate and
    ''' favour, the shooter's DrawFoul, the defender's discipline and the coach's intensity count; a
    ''' side set to foul on purpose (IntFoul 1) does so when it trails late. The foul is charged to
    ''' the defender and the team, and the fifth team foul of a period puts the other side in the bonus.
    ''' </summary>
    Private Function CheckForFoul(Optional ByVal bAwayFromShot As Boolean = False) As Boolean
        Dim bShot As Boolean
        Dim iDef As Integer
        Dim iChance As Integer
        Dim iMargin As Integer

        bShot = Not bAwayFromShot And mWorking.BallPosition > 0 And mPossession.PlayerDecision <> "Pass"
        If bShot And intDefender > 0 Then
            iDef = intDefender
        Else
            iDef = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
        End If
        If iDef < 1 Or iDef > 5 Then iDef = 1

        If bShot Then
            ' DrawFoul is the share of the player's shots that draw a foul.
            iChance = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_DrawFoul + mRef.FoulRate - 10
            If mWorking.BallPosition <= 5 Then iChance = Int(iChance / 3)
            If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then iChance = iChance + 2
        Else
            iChance = Int(mRef.FoulRate / 3)
        End If
        iChance = iChance + Int((50 - mInGame(mWorking.Defenders, iDef).Rating_Discipline) / 10) + Int((mCoach(mWorking.Defenders).DefIntensity - 5) / 2) + Int((80 - mRef.Tolerance) / 5)
        If mWorking.Defenders = 0 Then
            iChance = iChance - mRef.HomeFavor + mRef.VisitorFavor
        Else
            iChance = iChance - mRef.VisitorFavor + mRef.HomeFavor
        End If
        If mInGameStats(mWorking.Defenders, iDef).Fouls = 5 Then iChance = Int(iChance * 0.7)

        If mWorking.Defenders = 0 Then iMargin = mWorking.ScoreHome - mWorking.ScoreAway Else iMargin = mWorking.ScoreAway - mWorking.ScoreHome
        If mTeam(mWorking.Defenders).IntFoul = 1 And mWorking.Quarter >= 4 And mWorking.Minutes < 2 And iMargin < 0 And iMargin >= -10 Then iChance = 60

        If iChance < 1 Then iChance = 1
        If RandomRange(1, 100) > iChance Then Return False

        intDefender = iDef
        mInGameStats(mWorking.Defenders, iDef).Fouls = mInGameStats(mWorking.Defenders, iDef).Fouls + 1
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
        If Not bShot Then DisplayPBP("Foul")
        Return True
    End Function

    ''' <summary>
    ''' A turnover by the offense on its own: a bad pass (charged to the passer in PotentialAssistBy),
    ''' a travel on the shot or on the dribble. Handling or passing, discipline and fatigue decide.
    ''' intDefender is set to the ball handler's man, who is credited with the forced turnover.
    ''' </summary>
    Private Function CheckForOffenseMistake() As Boolean
        Dim iChance As Integer
        Dim iSkill As Integer
        Dim sKind As String

        With mInGame(mWorking.Possession, mWorking.PlayerWithBall)
            If mPossession.PlayerDecision = "Pass" And mWorking.PotentialAssistBy > 0 Then
                sKind = "BadPass"
                iSkill = Int((mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing + .Rating_Handling) / 2)
            ElseIf mPossession.PlayerDecision = "Shot" Then
                sKind = "BadShotDribble"
                iSkill = .Rating_Handling + 20
            Else
                sKind = "BadDribble"
                iSkill = .Rating_Handling
            End If
            iChance = 24 + Int((60 - iSkill) / 2) + Int((60 - .Rating_Discipline) / 4) + Int((100 - .Rating_CurrentEnergy) / 4)
        End With
        If iChance < 5 Then iChance = 5
        If RandomRange(1, 1000) > iChance Then Return False

        intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
        If intDefender < 1 Or intDefender > 5 Then intDefender = 1
        DisplayPBP(sKind)
        Return True
    End Function

    ''' <summary>
    ''' Kind 1: the receiver dribbled or drove before his shot, so the passer often loses the assist
    ''' (more so for a good ball handler). Kind 2: the receiver held the ball to decide.
    ''' </summary>
    Private Sub CheckAssistTakeaway(ByVal intKind As Integer)
        Dim iChance As Integer
        If mWorking.PotentialAssistBy = 0 Then Exit Sub
        If intKind = 1 Then
            iChance = 30 + Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling / 4)
        Else
            iChance = 10
        End If
        If RandomRange(1, 100) <= iChance Then mWorking.PotentialAssistBy = 0
    End Sub

    ''' <summary>
    ''' The man guarding the dribbler tries to take the ball: his steal rating against the
    ''' handling, the pressure and the press decide. A failed reach can be whistled as a foul
    ''' (FoulOnPlay). On a steal intDefender is the thief.
    ''' </summary>
    Private Function CheckForStolenDribble() As Boolean
        Dim iDef As Integer
        Dim iChance As Integer
        If mWorking.BallPosition > 0 Then iDef = mWorking.DefenseLocation(mWorking.BallPosition)
        If iDef = 0 Then iDef = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
        If iDef < 1 Or iDef > 5 Then iDef = 1
        iChance = 50 + Int((mInGame(mWorking.Defenders, iDef).Rating_Steal - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling) * 0.6) + (mPossession.DefensePressure - 5) * 3
        If mWorking.BallPosition = 0 Then iChance = iChance + 15
        If iChance < 3 Then iChance = 3
        If RandomRange(1, 1000) <= iChance Then
            intDefender = iDef
            mInGameStats(mWorking.Defenders, iDef).Steals = mInGameStats(mWorking.Defenders, iDef).Steals + 1
            DisplayPBP("DribbleStolen")
            Return True
        End If
        mWorking.FoulOnPlay = CheckForFoul(True)
        Return False
    End Function

    ''' <summary>
    ''' The receiver's man (or the zone) jumps the pass: his steal rating against the passer's
    ''' passing, the pressure and a zone decide. On a steal intDefender is the thief.
    ''' </summary>
    Private Function CheckForStolenPass() As Boolean
        Dim iDef As Integer
        Dim iChance As Integer
        iDef = mWorking.DefenseLocation(mWorking.BallPosition)
        If iDef = 0 Then iDef = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
        If iDef < 1 Or iDef > 5 Then iDef = 1
        iChance = 60 + Int((mInGame(mWorking.Defenders, iDef).Rating_Steal - mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing) * 0.5) + (mPossession.DefensePressure - 5) * 3
        If mPossession.DefenseSet = 2 Then iChance = iChance + 8
        If iChance < 3 Then iChance = 3
        If RandomRange(1, 1000) > iChance Then Return False
        intDefender = iDef
        mInGameStats(mWorking.Defenders, iDef).Steals = mInGameStats(mWorking.Defenders, iDef).Steals + 1
        DisplayPBP("PassStolen")
        Return True
    End Function

    ''' <summary>
    ''' Against the press the offense has eight seconds to cross; a poor handler against a hard
    ''' press can be called for the violation.
    ''' </summary>
    Private Function CheckForEightSeconds() As Boolean
        Dim iChance As Integer
        iChance = 20 + Int((60 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling) / 2) + (mPossession.DefensePressure - 5) * 2 + mCoach(mWorking.Defenders).FullCtD * 2
        If iChance < 5 Then iChance = 5
        If RandomRange(1, 1000) > iChance Then Return False
        intDefender = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
        If intDefender < 1 Or intDefender > 5 Then intDefender = 1
        DisplayPBP("TenSeconds")
        Return True
    End Function

#End Region

#Region "Matchups"

    ''' <summary>
    ''' The dribbler against the man at his spot ("Offense" wins the drive). Handling and scoring
    ''' against defending and stealing, with fatigue and the pressure; an unguarded man wins.
    ''' </summary>
    Private Function CheckOneonOnePerim() As String
        Dim iDef As Integer
        Dim iChance As Integer
        iDef = mWorking.DefenseLocation(mWorking.BallPosition)
        If iDef = 0 Then Return "Offense"
        With mInGame(mWorking.Possession, mWorking.PlayerWithBall)
            iChance = 45 + Int((.Rating_Handling * 0.5 + .Rating_Scoring * 0.5 - mInGame(mWorking.Defenders, iDef).Rating_Defender * 0.8 - mInGame(mWorking.Defenders, iDef).Rating_Steal * 0.2) / 2)
            iChance = iChance + Int((.Rating_CurrentEnergy - mInGame(mWorking.Defenders, iDef).Rating_CurrentEnergy) / 5) - (mPossession.DefensePressure - 5)
        End With
        mInGameStats(mWorking.Defenders, iDef).DrivesFaced = mInGameStats(mWorking.Defenders, iDef).DrivesFaced + 1
        If RandomRange(1, 100) <= iChance Then Return "Offense"
        mInGameStats(mWorking.Defenders, iDef).DrivesStopped = mInGameStats(mWorking.Defenders, iDef).DrivesStopped + 1
        Return "Defense"
    End Function

    ''' <summary>
    ''' The post-up: scoring, height and weight against the post defender (kept in intDefender for
    ''' the caller; 0 when nobody guards the spot, which the offense wins).
    ''' </summary>
    Private Function CheckOneonOnePost() As String
        Dim iChance As Integer
        intDefender = mWorking.DefenseLocation(mWorking.BallPosition)
        If intDefender = 0 Then Return "Offense"
        With mInGame(mWorking.Possession, mWorking.PlayerWithBall)
            iChance = 45 + Int((.Rating_Scoring - mInGame(mWorking.Defenders, intDefender).Rating_Defender) / 2) + (.Height - mInGame(mWorking.Defenders, intDefender).Height) * 2
            iChance = iChance + Int((.Weight - mInGame(mWorking.Defenders, intDefender).Weight) / 10) - Int((mInGame(mWorking.Defenders, intDefender).Rating_Block - 50) / 5)
        End With
        If RandomRange(1, 100) <= iChance Then Return "Offense"
        Return "Defense"
    End Function

    ''' <summary>
    ''' The ball handler against the press: handling against his man's steal rating and the
    ''' defending coach's full-court intensity.
    ''' </summary>
    Private Function CheckOneonOnePress() As String
        Dim iDef As Integer
        Dim iChance As Integer
        iDef = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
        If iDef < 1 Or iDef > 5 Then Return "Offense"
        iChance = 70 + Int((mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling - mInGame(mWorking.Defenders, iDef).Rating_Steal) / 2) - (mPossession.DefensePressure - 5) * 2 - mCoach(mWorking.Defenders).FullCtD
        If RandomRange(1, 100) <= iChance Then Return "Offense"
        Return "Defense"
    End Function

    ''' <summary>
    ''' In man-to-man, a ball handler marked for a double team (Doubled = the defending slot sent)
    ''' draws that second man to his spot (DefenseLocation2).
    ''' </summary>
    Private Sub CheckForDoubleTeam()
        Dim iDbl As Integer
        Dim s As Integer
        If mWorking.BallPosition < 1 Or mWorking.PlayerWithBall < 1 Then Exit Sub
        iDbl = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Doubled
        If iDbl < 1 Or iDbl > 5 Or mWorking.DefenseLocation(mWorking.BallPosition) = iDbl Then Exit Sub
        For s = 1 To 16
            If mWorking.DefenseLocation(s) = iDbl Then mWorking.DefenseLocation(s) = 0
            If mWorking.DefenseLocation2(s) = iDbl Then mWorking.DefenseLocation2(s) = 0
        Next s
        mWorking.DefenseLocation2(mWorking.BallPosition) = iDbl
    End Sub

    ''' <summary>
    ''' The opening tip between the two centres (slot 5): height and shot blocking. Returns the team
    ''' (iTeam1 or iTeam2) that gets the ball.
    ''' </summary>
    Private Function GetJumpBall(ByVal iTeam1 As Integer, ByVal iTeam2 As Integer) As Integer
        Dim iChance As Integer
        iChance = 50 + (mInGame(iTeam1, 5).Height - mInGame(iTeam2, 5).Height) * 4 + Int((mInGame(iTeam1, 5).Rating_Block - mInGame(iTeam2, 5).Rating_Block) / 4)
        If iChance < 10 Then iChance = 10
        If iChance > 90 Then iChance = 90
        If RandomRange(1, 100) <= iChance Then Return iTeam1
        Return iTeam2
    End Function

#End Region

#Region "Energy and injuries"

    ''' <summary>
    ''' Spends the seconds run off since the last call (TimeOffClock): the five on the floor tire by
    ''' their endurance, the pace and the defensive intensity; the bench gets its breath back up to
    ''' each player's MaxHealth.
    ''' </summary>
    Private Sub FatiguePlayers()
        Dim t As Integer
        Dim i As Integer
        Dim j As Integer
        Dim bOnFloor As Boolean
        Dim dLoss As Double
        If mWorking.TimeOffClock <= 0 Then Exit Sub
        For t = 0 To 1
            For i = 1 To 5
                With mInGame(t, i)
                    dLoss = mWorking.TimeOffClock * (0.02 + (100 - .Rating_Endurance) * 0.0005) * (0.9 + mCoach(t).OffPace * 0.01 + mCoach(t).DefIntensity * 0.01)
                    .Rating_CurrentEnergy = .Rating_CurrentEnergy - dLoss
                    If .Rating_CurrentEnergy < 0 Then .Rating_CurrentEnergy = 0
                End With
            Next i
            For j = 1 To 12
                bOnFloor = False
                For i = 1 To 5
                    If mPlayers(t, j).PlayerID = mInGame(t, i).PlayerID Then bOnFloor = True
                Next i
                If Not bOnFloor And mPlayers(t, j).PlayerID > 0 Then
                    With mPlayers(t, j)
                        .Rating_CurrentEnergy = .Rating_CurrentEnergy + mWorking.TimeOffClock * 0.05
                        If .Rating_CurrentEnergy > .Rating_MaxHealth Then .Rating_CurrentEnergy = .Rating_MaxHealth
                    End With
                End If
            Next j
        Next t
        mWorking.TimeOffClock = 0
    End Sub

    ''' <summary>
    ''' A player hurt in the game (endurance 0): most are out a few days, some weeks, a few longer.
    ''' The days follow the injury's code (1 and 2 can play through it).
    ''' </summary>
    Private Sub AssignInjury(ByRef iTeam As Integer, ByRef iSlot As Integer)
        Dim iInjury As Integer
        Dim iCode As Integer
        Dim iDays As Integer
        Dim oInjury As clsInjury
        iInjury = RandomRange(1, 50)
        oInjury = InjuryList.Item(iInjury)
        If oInjury Is Nothing Then iCode = 3 Else iCode = oInjury.InjuryCode
        If iCode <= 2 Then
            iDays = RandomRange(1, 5)
        ElseIf iCode = 3 Then
            iDays = RandomRange(5, 20)
        Else
            iDays = RandomRange(20, 60)
        End If
        With PlayerList.Item(mPlayers(iTeam, iSlot).PlayerID)
            .InjuryID = iInjury
            .TimeInjured = iDays
            .InjuryLength = iDays
            .DayInjured = League.GameDate
        End With
    End Sub

    ''' <summary>
    ''' The chance a player comes out of the game sore: more minutes, less durability and a higher
    ''' league injury factor raise it.
    ''' </summary>
    Private Function PostGameInjury(ByRef iTeam As Integer, ByRef iSlot As Integer) As Boolean
        Dim iChance As Integer
        If mStats(iTeam, iSlot).SecondsPlayed = 0 Or League.InjuryFactor <= 0 Then Return False
        iChance = Int(mStats(iTeam, iSlot).SecondsPlayed / 60 * (110 - mPlayers(iTeam, iSlot).Durability) / 200 * League.InjuryFactor / 100)
        Return RandomRange(1, 1000) <= iChance
    End Function

    ''' <summary>
    ''' A minor knock out of the game, as the daily injuries give: out one to four days.
    ''' </summary>
    Private Sub AssignPostGameInjury(ByRef iTeam As Integer, ByRef iSlot As Integer)
        Dim iDays As Integer
        iDays = RandomRange(1, 4)
        With PlayerList.Item(mPlayers(iTeam, iSlot).PlayerID)
            .InjuryID = RandomRange(21, 40)
            .TimeInjured = iDays
            .InjuryLength = iDays
            .DayInjured = League.GameDate
        End With
    End Sub

#End Region

#Region "Records and team stats"

    ''' <summary>
    ''' Enters each player's points, rebounds, assists, steals and blocks of this game in his team's
    ''' and his league's single-game record books (books 1 NBA, 2 development league, 3 Europe).
    ''' </summary>
    Private Sub CheckForRecords()
        Dim sRecord() As String = {"Points", "Rebounds", "Assists", "Steals", "Blocks"}
        Dim dValue(4) As Double
        Dim t As Integer
        Dim j As Integer
        Dim k As Integer
        Dim iLeague As Integer
        If TeamGameRecordList Is Nothing Or LeagueGameRecordList Is Nothing Then Exit Sub
        If HomeID <= 32 Then
            iLeague = 1
        ElseIf HomeID <= 64 Then
            iLeague = 2
        Else
            iLeague = 3
        End If
        For t = 0 To 1
            For j = 1 To 12
                If mPlayers(t, j).PlayerID > 0 And mStats(t, j).SecondsPlayed > 0 Then
                    dValue(0) = mStats(t, j).Points
                    dValue(1) = mStats(t, j).ORebs + mStats(t, j).DRebs
                    dValue(2) = mStats(t, j).Assists
                    dValue(3) = mStats(t, j).Steals
                    dValue(4) = mStats(t, j).Blocks
                    For k = 0 To 4
                        AddGameRecord(TeamGameRecordList.Item(CStr(mTeam(t).TeamID)), sRecord(k), t, j, dValue(k))
                        AddGameRecord(LeagueGameRecordList.Item(CStr(iLeague)), sRecord(k), t, j, dValue(k))
                    Next k
                End If
            Next j
        Next t
    End Sub

    Private Sub AddGameRecord(ByVal oBook As clsTeamRecord, ByVal sRecord As String, ByVal t As Integer, ByVal j As Integer, ByVal dValue As Double)
        Dim i As Integer
        Dim v As Integer
        If oBook Is Nothing Or dValue <= 0 Then Exit Sub
        ' Every slot is read, so CascadeRecords finds all 30 in place.
        For i = 1 To 30
            If v = 0 And oBook(i).GetRecordValue(sRecord) < dValue Then v = i
        Next i
        If v = 0 Then Exit Sub
        With oBook(0)
            .SetRecordFirstName(sRecord, mPlayers(t, j).FirstName)
            .SetRecordLastName(sRecord, mPlayers(t, j).LastName)
            .SetRecordTeam(sRecord, mTeam(t).TeamID)
            .SetRecordOpp(sRecord, mTeam(1 - t).TeamID)
            .SetRecordHome(sRecord, 1 - t)
            .SetRecordYear(sRecord, League.SeasonID)
            .SetRecordValue(sRecord, dValue)
        End With
        oBook.CascadeRecords(sRecord, v)
    End Sub

    ''' <summary>
    ''' Adds the game to both teams' season totals and opponent totals, and each five-man unit's
    ''' minutes and numbers to the same unit among the team's lineups (or a new one).
    ''' </summary>
    Private Sub UpdateTeamStats()
        Dim iTot(1, 12) As Integer
        Dim t As Integer
        Dim o As Integer
        Dim j As Integer
        Dim k As Integer
        Dim c As Integer
        Dim r As Integer
        Dim iFree As Integer
        Dim iSame As Integer
        For t = 0 To 1
            For j = 1 To 12
                iTot(t, 0) += mStats(t, j).FGA
                iTot(t, 1) += mStats(t, j).FGM
                iTot(t, 2) += mStats(t, j).FTA
                iTot(t, 3) += mStats(t, j).FTM
                iTot(t, 4) += mStats(t, j).FGA3
                iTot(t, 5) += mStats(t, j).FGM3
                iTot(t, 6) += mStats(t, j).Points
                iTot(t, 7) += mStats(t, j).Assists
                iTot(t, 8) += mStats(t, j).ORebs
                iTot(t, 9) += mStats(t, j).DRebs
                iTot(t, 10) += mStats(t, j).Steals
                iTot(t, 11) += mStats(t, j).Blocks
                iTot(t, 12) += mStats(t, j).Turnovers
            Next j
        Next t
        For t = 0 To 1
            o = 1 - t
            If TeamStatsList.Item(mTeam(t).TeamID) Is Nothing Then Continue For
            With TeamStatsList.Item(mTeam(t).TeamID)
                .TeamG += 1
                .TeamFGA += iTot(t, 0) : .OpponentFGA += iTot(o, 0)
                .TeamFGM += iTot(t, 1) : .OpponentFGM += iTot(o, 1)
                .TeamFTA += iTot(t, 2) : .OpponentFTA += iTot(o, 2)
                .TeamFTM += iTot(t, 3) : .OpponentFTM += iTot(o, 3)
                .TeamFG3PA += iTot(t, 4) : .OpponentFG3PA += iTot(o, 4)
                .TeamFG3PM += iTot(t, 5) : .OpponentFG3PM += iTot(o, 5)
                .TeamPoints += iTot(t, 6) : .OpponentPoints += iTot(o, 6)
                .TeamAssists += iTot(t, 7) : .OpponentAssists += iTot(o, 7)
                .TeamOffRebounds += iTot(t, 8) : .OpponentOffRebounds += iTot(o, 8)
                .TeamDefRebounds += iTot(t, 9) : .OpponentDefRebounds += iTot(o, 9)
                .TeamSteals += iTot(t, 10) : .OpponentSteals += iTot(o, 10)
                .TeamBlocks += iTot(t, 11) : .OpponentBlocks += iTot(o, 11)
                .TeamTurnovers += iTot(t, 12) : .OpponentTurnovers += iTot(o, 12)
                For k = 1 To 500
                    If mTeam(t).LineupCombo(1, k) = 0 Then Exit For
                    If mTeam(t).LineupStat(1, k) > 0 Then
                        iFree = 0
                        For c = 1 To 500
                            If .GetLineupCombo(1, c) = 0 Then
                                iFree = c
                                Exit For
                            End If
                            iSame = 0
                            For j = 1 To 5
                                For r = 1 To 5
                                    If .GetLineupCombo(j, c) = mTeam(t).LineupCombo(r, k) Then iSame += 1
                                Next r
                            Next j
                            If iSame = 5 Then
                                iFree = c
                                Exit For
                            End If
                        Next c
                        If iFree > 0 Then
                            For r = 1 To 5
                                .SetLineupCombo(mTeam(t).LineupCombo(r, k), r, iFree)
                            Next r
                            For r = 1 To 22
                                .SetLineupStat(.GetLineupStat(r, iFree) + mTeam(t).LineupStat(r, k), r, iFree)
                            Next r
                        End If
                    End If
                Next k
            End With
        Next t
    End Sub

#End Region

End Class
