' Holds the record layouts for game state, teams, stats, coaches, players, possessions and
' referees, plus the logic that resolves one shot and answers roster questions. GetShotResult
' reads the shared mWorking state, the on-floor ratings in mInGame, team and coach settings, and
' the defenders mapped at the ball's spot. It turns these into a success threshold, rolls against
' it, and writes the outcome back into mWorking and mPossession. The smaller predicates find a
' player by ID in roster slots 1 to 12 or lineup slots 1 to 5 and test fouls, energy or position
' eligibility. Structures with array members need Initialize called before those arrays are
' indexed, because a structure's arrays start as Nothing.
Partial Public Class CSimEngine

#Region "Declarations"

	Private Structure typGame
        Dim Quarter As Integer
        Dim Minutes As Integer
        Dim Seconds As Integer
        Dim QSeconds As Integer
        ''' <summary>
        ''' Compared against 16 in GetShotResult so coach rebounding settings apply only early in
        ''' the clock, and copied into SecondsOff when a shot is taken.
        ''' </summary>
        Dim ShotClock As Integer
        Dim SecondsOff As Integer
        Dim ScoreHome As Integer
        Dim ScoreAway As Integer
        Dim TeamFoulsHome As Integer
        Dim TeamFoulsAway As Integer
        Dim HomeTimeOuts As Integer
        Dim AwayTimeOuts As Integer
        Dim PossessionArrow As Integer
        Dim BonusHome As Boolean
        Dim BonusAway As Boolean
        Dim TimeOutsCalled As Integer
        Dim HomeScore() As Integer
        Dim VisitorScore() As Integer
        ''' <summary>
        ''' Possession and Defenders are team indexes, 0 or 1, used as the first index into mInGame,
        ''' mTeam and mCoach. GetShotResult pairs index 0 with ScoreHome and index 1 with ScoreAway
        ''' when it tests leads.
        ''' </summary>
        Dim Possession As Integer
        Dim Defenders As Integer
		''' <summary>
		''' BallPosition runs from 1 to 16 in GetShotResult. Spots up to 5 use three-point ratings,
		''' 6 to 9 use the jump rating, 10 to 15 use blends and 16 uses FGD. It also indexes the
		''' 0-to-16 location arrays.
		''' </summary>
		Dim BallPosition As Integer
		Dim PlayerWithBall As Integer
		''' <summary>
		''' Zero means no passer. Any other value is looked up in mPlayers for the passing bonus.
		''' </summary>
		Dim PotentialAssistBy As Integer
		Dim BasketScored As Boolean
        Dim IsEndOfGame As Boolean
        Dim IsStartOfGame As Boolean
        Dim IsInbounds As Boolean
		Dim IsDeadball As Boolean
		Dim IsTimeout As Boolean
		Dim IsNewPossession As Boolean
		Dim FoulOnPlay As Boolean
		Dim EndGameCalled As Boolean
		Dim TimeOffClock As Integer
        ''' <summary>
        ''' Indexed by BallPosition. DefenseLocation and DefenseLocation2 give the primary and
        ''' secondary defender slot at each spot, and 0 means nobody is there.
        ''' </summary>
        Dim OffenseLocation() As Integer
        Dim DefenseLocation() As Integer
        Dim DefenseLocation2() As Integer
        Dim HomeTech As Boolean
        Dim VisitorTech As Boolean
        Dim FastSim As Boolean
        Dim LeadChanges As Integer
        Dim Ties As Integer
        Dim LastTime As Integer
        Dim LastHome As Integer
        Dim LastAway As Integer
        ''' <summary>
        ''' Upper bounds are inclusive, so HomeScore gets 21 entries and the location arrays cover 0
        ''' through 16, which includes the largest BallPosition of 16.
        ''' </summary>
        Public Sub Initialize()
            ReDim HomeScore(20)
            ReDim VisitorScore(20)
            ReDim OffenseLocation(16)
            ReDim DefenseLocation(16)
            ReDim DefenseLocation2(16)
        End Sub
    End Structure

	''' <summary>
	''' Per-team settings and running totals. TeamOffense and TeamDefense scale shot chances in
	''' GetShotResult.
	''' </summary>
	Private Structure typTeam
        Dim TeamID As Integer
        Dim CityName As String
		Dim TeamName As String
		Dim TeamAbbrev As String
		Dim Arena As String
		Dim Capacity As Integer
		Dim TicketPriceFloor As Integer
		Dim TicketPriceLower As Integer
		Dim TicketPriceUpper As Integer
		Dim TicketPriceCheap As Integer
		Dim NumSuites As Integer
		Dim SuitePrice As Integer
		Dim CityPop As Integer
		Dim CityFans As Integer
		Dim GamesPlayed As Integer
		Dim TotalAttendance As Integer
		Dim TeamWins As Integer
		Dim TeamLosses As Integer
		Dim NumPlayers As Integer
		Dim IntFoul As Integer
		Dim ShootThrees As Integer
		Dim LastShot As Integer
        Dim TwoForOne As Integer
        Dim PlayerCalled() As Integer
        Dim PlayCalled As Integer
        Dim OffStrat As Integer
        Dim M2MStrat As Integer
        Dim DefDepth() As Integer
        Dim DefAssign() As Integer
        Dim DefMatchup() As Integer
        Dim Depth_C1 As Integer
        Dim Depth_PF1 As Integer
        Dim Depth_SF1 As Integer
        Dim Depth_SG1 As Integer
        Dim Depth_PG1 As Integer
        Dim Depth_Bench() As Integer
        Dim UseCoachSetting As Boolean
        Dim LastDefense As Integer
        Dim PrimeColor As String
        Dim SecondColor As String
        Dim NumberColor As String
        Dim LogoPath As String
        Dim JerseyPath As String
        Dim SubMatrix(,) As Integer
        Dim TeamDefense As Integer
        Dim TeamOffense As Integer
        Dim PointsInPaint As Integer
        Dim SecondChancePoints As Integer
        Dim FastBreakPoints As Integer
        Dim BiggestLead As Integer
        Dim LineupCombo(,) As Integer
        Dim LineupStat(,) As Integer
        Dim LastTmOrb As Integer
        Dim LastTmTo As Integer
        Dim LastTmFGA As Integer
        Dim LastTmFGM As Integer
        Dim LastTmFTA As Integer
        Dim LastTmFTM As Integer
        Dim LastTm3PA As Integer
        Dim LastTm3PM As Integer
        Dim LastTmDrb As Integer
        ''' <summary>
        ''' Allocates the team arrays with inclusive bounds, so LineupCombo(5, 500) is 6 by 501. If
        ''' this is skipped, the arrays stay Nothing and any index throws.
        ''' </summary>
        Public Sub Initialize()
			ReDim PlayerCalled(2)
			ReDim DefDepth(5)
			ReDim DefAssign(5)
			ReDim DefMatchup(5)
			ReDim Depth_Bench(7)
			ReDim SubMatrix(5, 26)
			ReDim LineupCombo(5, 500)
            ReDim LineupStat(22, 500)
        End Sub
    End Structure

	''' <summary>
	''' Per-player box-score line. Fouls is the count that IsInFoulTrouble reads.
	''' </summary>
	Private Structure typStats
        Dim PlayerID As Integer
        Dim PlayerName As String
        Dim SeasonID As Integer
        Dim GamesPlayedIn As Integer
        Dim GamesStarted As Integer
        Dim StartingPosition As Integer
        Dim SecondsPlayed As Integer
        Dim FGA As Integer
        Dim FGM As Integer
        Dim FTA As Integer
        Dim FTM As Integer
        Dim FGA3 As Integer
        Dim FGM3 As Integer
        Dim Points As Integer
        Dim Fouls As Integer
        Dim Assists As Integer
        Dim ORebs As Integer
        Dim DRebs As Integer
        Dim Steals As Integer
        Dim Blocks As Integer
        Dim Turnovers As Integer
        Dim FGLocA() As Integer
        Dim FGLocM() As Integer
        Dim Touches As Integer
        Dim OnFloor As Integer
        Dim OffFloor As Integer
        Dim DrivesFaced As Integer
        Dim DrivesStopped As Integer
        Dim ShotsFaced As Integer
        Dim PointsAllowed As Integer
        Dim TOForced As Integer
        Dim Charges As Integer
        Dim Techs As Integer
        ''' <summary>
        ''' Gives FGLocA and FGLocM indexes 0 to 16, the same span as BallPosition.
        ''' </summary>
        Public Sub Initialize()
            ReDim FGLocA(16)
            ReDim FGLocM(16)
        End Sub
    End Structure
	
	''' <summary>
	''' Coach settings. Only CrashDefReb and CrashOffReb are read in this file, and each counts only
	''' above 6.
	''' </summary>
	Private Structure typCoach
        Dim TeamID As Integer
        Dim CoachName As String
        Dim Strategy As Integer
        Dim CoachAttitude As Integer
        Dim CoachPhoto As String
        Dim StrategyAddition As Integer
        Dim Temper As Integer
        Dim FullCtD As Integer
        Dim ZoneD As Integer
        Dim DefIntensity As Integer
        Dim CrashDefReb As Integer
        Dim CrashOffReb As Integer
        Dim OffPace As Integer
    End Structure
    ''' <summary>
    ''' Player ratings and in-game flags. Rating_CurrentEnergy is a Double; IsPlayerTired compares
    ''' it with the Integer SubOut, and GetShotResult uses it for the energy penalty below 85.
    ''' </summary>
    Private Structure typPlayer
        Dim PlayerID As Integer
        Dim PlayerName As String
        Dim FirstName As String
        Dim LastName As String
        Dim Age As Integer
        Dim Experience As Integer
        Dim Position As Integer
        Dim JerseyNumber As Integer
        Dim DisplayHeight As String
        Dim Height As Integer
        Dim Weight As Integer
        Dim Motivation As Integer
        Dim Rhythm As Integer
        Dim Consistency As Integer
        Dim Durability As Integer
        Dim Attitude As Integer
        Dim Rating_PrefDunk As Integer
        Dim Rating_PrefRA As Integer
        Dim Rating_PrefPostUp As Integer
        Dim Rating_PrefDriveKick As Integer
        Dim Rating_PrefDriveShot As Integer
        Dim Rating_PrefCS As Integer
        Dim Rating_PrefPullUp As Integer
        Dim Rating_PrefPass As Integer
        Dim Rating_LocPaint As Integer
        Dim Rating_LocMidrange As Integer
        Dim Rating_LocCorner As Integer
        Dim Rating_LocATB As Integer
        Dim Rating_FGD As Integer
        Dim Rating_FGI As Integer
        Dim Rating_FGJ As Integer
        Dim Rating_FT As Integer
        Dim Rating_3COR As Integer
        Dim Rating_3ATB As Integer
        Dim Rating_Scoring As Integer
        Dim Rating_Passing As Integer
        Dim Rating_Handling As Integer
        Dim Rating_OReb As Integer
        Dim Rating_DReb As Integer
        Dim Rating_Block As Integer
        Dim Rating_Steal As Integer
        Dim Rating_Defender As Integer
        Dim Rating_Discipline As Integer
        Dim Rating_DrawFoul As Integer
        Dim Rating_Endurance As Integer
        Dim Rating_Athletic As Integer
        Dim Rating_CurrentEnergy As Double
        Dim Rating_MaxHealth As Integer
        Dim SubOut As Integer
        Dim InjuryID As Integer
        Dim DayInjured As Integer
        Dim Today As Integer
        Dim TimeInjured As Integer
        Dim TotalInjury As Integer
        Dim IsOutOfGame As Boolean
        Dim Ejected As Boolean
        Dim bBestOption As Boolean
        ''' <summary>
        ''' Depth flags let CanPlayPosition accept a player at positions 1 to 5 in addition to the
        ''' primary Position.
        ''' </summary>
        Dim DepthPG As Boolean
        Dim DepthSG As Boolean
        Dim DepthSF As Boolean
        Dim DepthPF As Boolean
        Dim DepthC As Boolean
        Dim Photo As String
        Dim DefendedBy As Integer
        Dim DefendedByOrig As Integer
        Dim Doubled As Integer
    End Structure

	''' <summary>
	''' Per-possession flow. GetShotResult sets IsShootingFoul and FoulShotsLeft when a foul is
	''' called on a shot.
	''' </summary>
	Private Structure typPossession
        Dim DefenseSet As Integer
        Dim DefensePressure As Integer
        Dim OffensePace As Integer
        Dim OffenseSet As Integer
		Dim SpecificPlay As Boolean
		Dim MatchedPlay As Boolean
		Dim PlayStage As Integer
        Dim PlayVersion As Integer
        Dim PlayerDecision As String
        Dim DesiredLocation As String
		Dim PlayResult As String
		Dim PassTarget As Integer
        Dim IsShootingFoul As Boolean
        Dim FoulShotsLeft As Integer
        Dim PassesNeeded As Integer
		Dim PressStage As Integer
		Dim PlayFlag As String
		Dim NewPlayStarted As Boolean
		Dim PassedOffDrive As Boolean
		Dim PassedOffDouble As Boolean
		Dim SecondChance As Boolean
		Dim MadeRightPass As Boolean
	End Structure

	''' <summary>
	''' Indexed by team and slot. IsInGameAlready scans slots 1 to 5 and compares the stored values
	''' directly with the player value it is given.
	''' </summary>
	Private intLineup(,) As Integer

	Private Structure typRef
		Dim RefID As Integer
		Dim RefName As String
		Dim HomeFavor As Integer
		Dim VisitorFavor As Integer
		Dim Tolerance As Integer
		Dim FoulRate As Integer
        Dim HomeTimesWorked As Integer
		Dim VisitorTimesWorked As Integer
		Dim HomeTechs As Integer
		Dim VisitorTechs As Integer
	End Structure


    ''' <summary>
    ''' Resolves the current shot. It builds a success threshold, intBonus, from the shooter's
    ''' rating for the ball position, then adjusts it for team strength, score margin, energy,
    ''' passer, blocks, coach settings and a possible foul. The shot succeeds when the random
    ''' intRoll is at or below the threshold. Returns "2 Points", "3 Points", "Miss", "Block" or
    ''' "Block2", and updates mWorking and mPossession as side effects.
    ''' </summary>
    Public Function GetShotResult() As String

		Dim intTemp As Integer
        Dim strResult As String
        Dim intBonus As Integer
        Dim intRoll As Integer
        Dim intDefRating3 As Integer
		Dim intDefRating2 As Integer
		Dim intDefRating As Integer
        Dim intDefRating4 As Integer
		Dim bBlocked As Boolean

		' Records the shot clock at the moment of the shot, before anything else changes it.
		mWorking.SecondsOff = mWorking.ShotClock

		intBonus = 0
        intRoll = 0

        ' Success needs intRoll <= intBonus, so a lower roll ceiling makes the same threshold
        ' easier. Position 16 rolls up to 100, spots 1 to 5 up to 99 and the rest up to 94.
        ' GameType 6 always rolls up to 80.
        If GameType <> 6 Then

            If mWorking.BallPosition = 16 Then
                intRoll = RandomRange(1, 100)
            ElseIf mWorking.BallPosition <= 5 Then
                intRoll = RandomRange(1, 99)
            Else
                intRoll = RandomRange(1, 94)
            End If

        Else

            intRoll = RandomRange(1, 80)

        End If


        ' Putbacks take only the raw rating, or a blend away from position 16, and skip every
        ' team, margin, energy and passer adjustment below. Example: FGI 60 and FGD 80 away from
        ' 16 give Int(12 + 64) = 76.
        If bPutback = True Then

			'Replace shooter rating with the next best option for putbacks.
			If mWorking.BallPosition = 16 Then
                intBonus = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD
            Else
                intBonus = Int((mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI * 0.2) + (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD * 0.8))
            End If

        Else

            'If coming off pass//Are they a good passer? Reset the success rating
            If mWorking.BallPosition <= 3 Then
                intBonus = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_3ATB
            ElseIf mWorking.BallPosition <= 5 Then
                intBonus = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_3COR
            ElseIf mWorking.BallPosition <= 9 Then
                intBonus = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGJ
            ElseIf mWorking.BallPosition <= 15 Then
                'See if their dunk/paint is greater than 80, if so, score location is greater way of doing
                If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Then
                    If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocPaint >= 80 Then
                        intBonus = Int((mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI * 0.3) + (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD * 0.7))
                    Else
                        intBonus = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGJ
                    End If
                Else
                    intBonus = Int((mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGJ * 0.3) + (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI * 0.7))
                End If
            ElseIf mWorking.BallPosition = 16 Then
                intBonus = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD
            End If

            ' The full set of adjustments applies only below 15. Positions 15 and 16 get just the
            ' energy and passer terms in the Else branch.
            If mWorking.BallPosition < 15 Then

                If GameType <> 6 Then

                    ' An offense rating of 65 or more adds 2.5%, and below 45 it removes 5%. Each
                    ' step truncates with Int, so 50 becomes Int(51.25) = 51.
                    If mTeam(mWorking.Possession).TeamOffense >= 65 Then
                        intBonus = Int(intBonus * 1.025)
                    ElseIf mTeam(mWorking.Possession).TeamOffense < 45 Then
                        intBonus = Int(intBonus * 0.95)
                    End If
                End If

                If GameType <> 6 Then

                    'If team is down 20+ and their defense is above 85, make its success rating 5+
                    If mWorking.Defenders = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then

                        If mTeam(mWorking.Defenders).TeamDefense >= 85 Then
                            intBonus = Int(intBonus * 1.05)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 80 Then
                            intBonus = Int(intBonus * 1.07)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 75 Then
                            intBonus = Int(intBonus * 1.09)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 70 Then
                            intBonus = Int(intBonus * 1.11)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 65 Then
                            intBonus = Int(intBonus * 1.13)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 60 Then
                            intBonus = Int(intBonus * 1.15)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 55 Then
                            intBonus = Int(intBonus * 1.2)
                        Else
                            intBonus = Int(intBonus * 1.3)
                        End If

                    ElseIf mWorking.Defenders = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then

                        If mTeam(mWorking.Defenders).TeamDefense >= 85 Then
                            intBonus = Int(intBonus * 1.05)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 80 Then
                            intBonus = Int(intBonus * 1.07)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 75 Then
                            intBonus = Int(intBonus * 1.09)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 70 Then
                            intBonus = Int(intBonus * 1.11)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 65 Then
                            intBonus = Int(intBonus * 1.13)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 60 Then
                            intBonus = Int(intBonus * 1.15)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 55 Then
                            intBonus = Int(intBonus * 1.2)
                        Else
                            intBonus = Int(intBonus * 1.3)
                        End If

                    Else

                        If mTeam(mWorking.Defenders).TeamDefense >= 85 Then
                            intBonus = Int(intBonus * 0.95)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 80 Then
                            intBonus = Int(intBonus * 0.97)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 75 Then
                            intBonus = Int(intBonus * 0.99)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 70 Then
                            intBonus = Int(intBonus * 1)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 65 Then
                            intBonus = Int(intBonus * 1.025)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 60 Then
                            intBonus = Int(intBonus * 1.05)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 55 Then
                            intBonus = Int(intBonus * 1.075)
                        Else
                            intBonus = Int(intBonus * 1.1)
                        End If

                    End If

                Else

                    ' With GameType 6, the team and margin scaling is replaced by a flat 20% rise.
                    intBonus = Int(intBonus * 1.2)

                End If

                If GameType <> 6 Then

                    'Lower the percentage a little if team is up by 15 or more
                    If mWorking.Possession = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 15 Then
                        intBonus = Int(intBonus * 0.975)
                    ElseIf mWorking.Possession = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 15 Then
                        intBonus = Int(intBonus * 0.975)
                    End If
                End If

                'Take away a few depending on current energy
                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy < 85 Then
                    ' Removes one point per full 10 energy below 85. Energy 65 gives Int(2.0) = 2,
                    ' and energy 80 gives Int(0.5) = 0.
                    intTemp = Int((85 - (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy)) / 10)
                    intBonus = intBonus - intTemp
                End If

                'Add 1 if good passer on dime
                If mWorking.PotentialAssistBy <> 0 Then
                    ' The passer is read from mPlayers rather than mInGame. A passing rating of 90
                    ' or more adds a single point.
                    If mPlayers(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 90 Then intBonus = intBonus + 1
                End If

                Dim intHighOffense As Integer = 0
                Dim intHighDefense As Integer = 0

                ' Finds the best Rating_Scoring among on-floor slots 1 to 5 for each side.
                For intcounter As Integer = 1 To 5

                    If mInGame(mWorking.Possession, intcounter).Rating_Scoring > intHighOffense Then
                        intHighOffense = mInGame(mWorking.Possession, intcounter).Rating_Scoring
                    End If

                    If mInGame(mWorking.Defenders, intcounter).Rating_Scoring > intHighDefense Then
                        intHighDefense = mInGame(mWorking.Defenders, intcounter).Rating_Scoring
                    End If

                Next

                ' When no one on offense reaches 45 and someone on defense reaches 75, the
                ' threshold drops by 1 to 3 percent. A draw of 2 turns 50 into Int(49.0) = 49.
                If intHighOffense < 45 And intHighDefense >= 75 Then

                    Dim intRandom As Integer

                    intRandom = RandomRange(1, 3)
                    intBonus = Int(intBonus * ((100 - intRandom) / 100))

                End If

            Else

                'Take away a few depending on current energy
                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy < 85 Then
                    intTemp = Int((85 - (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy)) / 10)
                    intBonus = intBonus - intTemp
                End If

                'Add 1 if good passer on dime
                If mWorking.PotentialAssistBy <> 0 Then
                    If mPlayers(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 90 Then intBonus = intBonus + 1
                End If

            End If

        End If

		bBlocked = False

		'Get their block rating
		intDefRating3 = 0
		intDefRating = 0
        intDefRating2 = 0
		intDefRating4 = 0

		' Primary defender slot at the ball's spot. A value of 0 leaves both of its ratings at 0
		' and also skips the foul check later.
		intDefender = mWorking.DefenseLocation(mWorking.BallPosition)

		If intDefender = 0 Then
			intDefRating3 = 0
            intDefRating = 0
        Else

            ' Two terms come from one Rating_Block. intDefRating3 is a small penalty that goes
            ' negative below 80, and intDefRating is the block chance. Block 85 gives 0 and
            ' Int(28.5) + 3 = 31; block 50 gives -5 and Int(11.875) + 3 = 14.
            intDefRating3 = Int((mInGame(mWorking.Defenders, intDefender).Rating_Block - 80) / 6)
            intDefRating = Int((mInGame(mWorking.Defenders, intDefender).Rating_Block - 25) * 0.475) + 3

            'Change if they are shooting a dunk/lay up(increase) or a jumper(decrease)
            If mWorking.BallPosition = 16 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk = 0 Then
				intDefRating = Int(intDefRating * 1.2)
			ElseIf mWorking.BallPosition <= 5 Then
                intDefRating = Int(intDefRating * 0.35)
            ElseIf mWorking.BallPosition >= 15 Then
                intDefRating = Int(intDefRating * 1)
            ElseIf mWorking.BallPosition >= 10 Then
                intDefRating = Int(intDefRating * 0.95)
			ElseIf mWorking.BallPosition > 5 Then
                intDefRating = Int(intDefRating * 0.75)
            End If

        End If

        'Get their block rating
        intDefender2 = mWorking.DefenseLocation2(mWorking.BallPosition)

        If intDefender2 = 0 Then
            intDefRating4 = 0
            intDefRating2 = 0
        Else

            ' Same formulas for the secondary defender taken from DefenseLocation2.
            intDefRating4 = Int((mInGame(mWorking.Defenders, intDefender2).Rating_Block - 80) / 6)
            intDefRating2 = Int((mInGame(mWorking.Defenders, intDefender2).Rating_Block - 25) * 0.475) + 3

            'Change if they are shooting a dunk/lay up(increase) or a jumper(decrease)
            If mWorking.BallPosition = 16 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk = 0 Then
                intDefRating2 = Int(intDefRating2 * 1.2)
            ElseIf mWorking.BallPosition <= 5 Then
                intDefRating2 = Int(intDefRating2 * 0.35)
            ElseIf mWorking.BallPosition >= 15 Then
                intDefRating2 = Int(intDefRating2 * 1)
            ElseIf mWorking.BallPosition >= 10 Then
                intDefRating2 = Int(intDefRating2 * 0.95)
            ElseIf mWorking.BallPosition > 5 Then
                intDefRating2 = Int(intDefRating2 * 0.75)
            End If

        End If

        ' The primary defender rolls first, and the secondary rolls only if that roll fails. A
        ' successful block sets that chance to 1000 as a marker and zeroes the other; a failed
        ' roll zeroes its own chance.
        If RandomRange(1, 100) <= intDefRating Then
			'blocked!
			intDefRating = 1000
            intDefRating2 = 0
            bBlocked = True
		Else
			intDefRating = 0
            If RandomRange(1, 100) <= intDefRating2 Then
                intDefRating2 = 1000
                bBlocked = True
            Else
                intDefRating2 = 0
            End If
		End If

		' Without a block, both chances are already 0. So at 12, 13, 15 and 16 only the
		' non-negative part of each penalty counts, and at other spots neither penalty counts.
		If bBlocked = False Then

			If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then

                intDefRating3 = intDefRating3 + intDefRating
				intDefRating4 = intDefRating4 + intDefRating2
				If intDefRating3 < 0 Then
					intDefRating3 = 0
				End If
				If intDefRating4 < 0 Then
					intDefRating4 = 0
				End If
			Else
				intDefRating3 = 0
				intDefRating4 = 0
			End If

		Else

			' With a block, the 1000 marker becomes the penalty. This pushes intBonus far below
			' any roll from these ranges, and the same value is what the Block and Block2 labels
			' test later.
			intDefRating3 = intDefRating
			intDefRating4 = intDefRating2

		End If

		intBonus = intBonus - intDefRating3 - intDefRating4

		'Coach Setting
		If mWorking.ShotClock > 16 Then

			If mWorking.Possession = 0 Then

                'Take away crash off reb
                If mCoach(0).CrashDefReb > 6 Then
                    intBonus = intBonus - (mCoach(0).CrashDefReb - 6)
                End If

                'add off reb for shot crasher
                If mCoach(1).CrashOffReb > 6 Then
                    intBonus = intBonus + (mCoach(1).CrashOffReb - 6)
                End If

            Else

                If mCoach(1).CrashDefReb > 6 Then
                    intBonus = intBonus - (mCoach(1).CrashDefReb - 6)
                End If

                'add off reb for shot crasher
                If mCoach(0).CrashOffReb > 6 Then
                    intBonus = intBonus + (mCoach(0).CrashOffReb - 6)
                End If

            End If

        End If

		'CHECK FOR FOUL
		If intDefender > 0 Then
            ' A foul halves the threshold and caps it at 20, so 56 becomes 20 and 30 becomes 15.
            mWorking.FoulOnPlay = CheckForFoul()

			If mWorking.FoulOnPlay = True Then
				intBonus = Int(intBonus * 0.5)

                If intBonus > 20 Then
                    intBonus = 20
                End If

            End If
		End If

		' Makes from spots 1 to 5 count three only when ThreeFactor is above 0. A make resets the
		' shot clock and clears IsInbounds; a miss sets IsInbounds.
		If mWorking.BallPosition <= 5 Then
			If intRoll <= intBonus Then
				ResetShotClock(True)

				If ThreeFactor > 0 Then
					strResult = "3 Points"
				Else
					strResult = "2 Points"
				End If
				mWorking.BasketScored = True
				mWorking.IsInbounds = False
			Else
				strResult = "Miss"
				mWorking.BasketScored = False
				mWorking.IsInbounds = True
			End If
		Else
			If intRoll <= intBonus Then
				ResetShotClock(True)
				strResult = "2 Points"
				mWorking.BasketScored = True
                mWorking.IsInbounds = False
            Else
                strResult = "Miss"
                mWorking.BasketScored = False
                mWorking.IsInbounds = True
            End If
		End If

		' Block labels replace a miss only when no foul was called, so a fouled blocked shot
		' reports Miss.
		If strResult = "Miss" And mWorking.FoulOnPlay = False Then

			'Add blocking option
			If bBlocked = True And intDefRating3 >= 1000 Then
				strResult = "Block"
            ElseIf bBlocked = True And intDefRating4 >= 1000 Then
                strResult = "Block2"
            Else
                strResult = "Miss"
            End If

        End If

		' Fouled misses from 1 to 5 get three shots, other fouled misses get two, and a fouled
		' make gets one. The shooter and team are stored in ShootingPlayer and ShootingTeam.
		If mWorking.FoulOnPlay = True Then
			'SET to force a foul shot
            mPossession.IsShootingFoul = True
            If mWorking.BallPosition <= 5 And (strResult = "Miss" Or strResult = "Block" Or strResult = "Block2") Then
                mPossession.FoulShotsLeft = 3
            ElseIf mWorking.BallPosition > 5 And (strResult = "Miss" Or strResult = "Block" Or strResult = "Block2") Then
                mPossession.FoulShotsLeft = 2
            Else
                mPossession.FoulShotsLeft = 1
            End If

            ShootingPlayer = mWorking.PlayerWithBall
            ShootingTeam = mWorking.Possession

        End If

        Return strResult

    End Function

	''' <summary>
	''' Returns True when intPlayer matches any of lineup slots 1 to 5 for the team. Slot 0 is never
	''' checked, and the loop keeps running after a match.
	''' </summary>
	Public Function IsInGameAlready(ByRef intTeam As Object, ByRef intPlayer As Integer) As Boolean

		Dim intCounter As Integer

		IsInGameAlready = False

		For intCounter = 1 To 5

			If intPlayer = intLineup(intTeam, intCounter) Then
				IsInGameAlready = True
			End If

		Next

	End Function

	''' <summary>
	''' Finds the player by PlayerID in roster slots 1 to 12. An ID that is not found leaves the
	''' fouls at 0 and the answer False.
	''' </summary>
	Public Function IsInFoulTrouble(ByRef intTeam As Object, ByRef intPlayer As Integer) As Boolean
        'Checks to see if a player in foul trouble
        Dim intFouls As Integer

		Dim intCounter As Integer

        IsInFoulTrouble = False

		For intCounter = 1 To 12
			If mPlayers(intTeam, intCounter).PlayerID = intPlayer Then
				intFouls = mStats(intTeam, intCounter).Fouls
				' A player out of the game counts as six fouls, which always reads as trouble.
				If mPlayers(intTeam, intCounter).IsOutOfGame = True Then
                    intFouls = 6
                End If
            End If
        Next

		' Limits rise by quarter: 2 in the first, 3 in the second, 4 in the third, and 5 in the
		' fourth only while Minutes is above 6; 6 counts at any time. Example: five fouls in the
		' fourth with Minutes 8 is trouble, but with Minutes 6 it is not. Quarters above 4 use
		' only the six-foul rule.
		If intFouls >= 6 Then

			IsInFoulTrouble = True

        ElseIf mWorking.Quarter = 1 Then

            If intFouls >= 2 Then
                IsInFoulTrouble = True
            End If

        ElseIf mWorking.Quarter = 2 Then

            If intFouls >= 3 Then
                IsInFoulTrouble = True
            End If

        ElseIf mWorking.Quarter = 3 Then

            If intFouls >= 4 Then
                IsInFoulTrouble = True
            End If

        ElseIf mWorking.Quarter = 4 Then

            If mWorking.Minutes > 6 Then
                If intFouls >= 5 Then
                    IsInFoulTrouble = True
                End If
            End If

        End If

    End Function

	''' <summary>
	''' True when the matching roster player's Rating_CurrentEnergy is at or below SubOut, for
	''' example 64.5 against 65. An unknown ID gives False.
	''' </summary>
	Public Function IsPlayerTired(ByRef intTeam As Object, ByRef intPlayer As Integer) As Boolean
		'Checks to see if a player needs to be subbed out due to fatigue

		Dim intCounter As Integer

		IsPlayerTired = False

		For intCounter = 1 To 12
			If mPlayers(intTeam, intCounter).PlayerID = intPlayer Then
				If mPlayers(intTeam, intCounter).Rating_CurrentEnergy <= mPlayers(intTeam, intCounter).SubOut Then
                    IsPlayerTired = True
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' True when the matching roster player's Position equals intPositionNeeded, or when that
    ''' player's Depth flag for the needed position 1 to 5 is set. A True result is never reset by
    ''' later slots, and an unknown ID gives False.
    ''' </summary>
    Public Function CanPlayPosition(ByRef intTeam As Object, ByRef intPlayer As Integer, ByRef intPositionNeeded As Object) As Boolean

        Dim intCounter As Integer

        CanPlayPosition = False

        For intCounter = 1 To 12
            If mPlayers(intTeam, intCounter).PlayerID = intPlayer Then
                If mPlayers(intTeam, intCounter).Position = intPositionNeeded Then
                    CanPlayPosition = True
                ElseIf mPlayers(intTeam, intCounter).DepthPG And intPositionNeeded = 1 Then
                    CanPlayPosition = True
                ElseIf mPlayers(intTeam, intCounter).DepthSG And intPositionNeeded = 2 Then
                    CanPlayPosition = True
                ElseIf mPlayers(intTeam, intCounter).DepthSF And intPositionNeeded = 3 Then
                    CanPlayPosition = True
                ElseIf mPlayers(intTeam, intCounter).DepthPF And intPositionNeeded = 4 Then
                    CanPlayPosition = True
                ElseIf mPlayers(intTeam, intCounter).DepthC And intPositionNeeded = 5 Then
                    CanPlayPosition = True
                End If
            End If
        Next

    End Function

#End Region

End Class
