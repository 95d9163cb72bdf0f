Partial Public Class gamescreen

    ''' <summary>
    ''' The engine state of the live game, in the shapes CSimEngine uses, plus the depth chart an
    ''' exhibition side builds (typTeam.DepthChart, typPlayer.Used, Rating_Credits) and Rating_IQ.
    ''' </summary>
    Private Structure typGame
        ''' <summary>
        ''' Any Quarter above 4 is overtime, and CheckForSubs then uses SubMatrix column 25 instead
        ''' of the per-quarter columns.
        ''' </summary>
        Dim Quarter As Integer
        ''' <summary>
        ''' Minutes left in the period are read in two-minute buckets. In the regular branch of
        ''' CheckForSubs, 7 minutes gives bucket 3 and anything under 2 gives bucket 6.
        ''' </summary>
        Dim Minutes As Integer
        Dim Seconds As Integer
        Dim QSeconds As Integer
        Dim ShotClock As Integer
        Dim SecondsOff As Integer
        ''' <summary>
        ''' The margin between ScoreHome and ScoreAway drives blowout benching. The thresholds are
        ''' 40 or more in the third quarter, 30 or more with over 4 minutes left in the fourth, and
        ''' 20 in the last 4 minutes, dropping to 15 at 1 minute or less.
        ''' </summary>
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
        Dim Possession As Integer
        Dim Defenders As Integer
        Dim BallPosition As Integer
        ''' <summary>
        ''' This is a floor slot number 1-5 in mInGame, not a player ID. CheckForSubs sets it to the
        ''' shooter's new slot when he is moved to another row.
        ''' </summary>
        Dim PlayerWithBall As Integer
        Dim PotentialAssistBy As Integer
        Dim BasketScored As Boolean
        Dim IsEndOfGame As Boolean
        ''' <summary>
        ''' While True, CheckForSubs skips the scoreboard update and the JS matchup refresh.
        ''' </summary>
        Dim IsStartOfGame As Boolean
        Dim IsInbounds As Boolean
        Dim IsDeadball As Boolean
        Dim IsTimeout As Boolean
        Dim IsNewPossession As Boolean
        Dim FoulOnPlay As Boolean
        Dim EndGameCalled As Boolean
        Dim TimeOffClock As Integer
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
        ''' VB structure fields cannot declare array bounds, so these arrays are Nothing until
        ''' Initialize runs. Each ReDim(n) gives indexes 0 to n.
        ''' </summary>
        Public Sub Initialize()
            ReDim HomeScore(20)
            ReDim VisitorScore(20)
            ' OffenseLocation and both DefenseLocation arrays share the 0-16 bound used by FGLocA
            ' and FGLocM in typStats.
            ReDim OffenseLocation(16)
            ReDim DefenseLocation(16)
            ReDim DefenseLocation2(16)
        End Sub
    End Structure

    ''' <summary>
    ''' mTeam(0) is the home side and mTeam(1) the visitor, matching the first index of the lineup
    ''' and player arrays.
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
        ''' <summary>
        ''' Holds defender player IDs in priority order at indexes 1-5. CheckIndivDefMatchups stops
        ''' at the first 0, so entries after a gap are never applied.
        ''' </summary>
        Dim DefDepth() As Integer
        ''' <summary>
        ''' Read at the same index as DefDepth, and only for a defender not already locked by a
        ''' DefMatchup entry.
        ''' </summary>
        Dim DefAssign() As Integer
        ''' <summary>
        ''' Opponent player ID that the DefDepth defender at the same index must guard. A 0 leaves
        ''' his man to the DefAssign rule.
        ''' </summary>
        Dim DefMatchup() As Integer
        ''' <summary>
        ''' Declared C to PG, but CheckForSubs reads these five in PG, SG, SF, PF, C order for its
        ''' depth slots 1-5.
        ''' </summary>
        Dim Depth_C1 As Integer
        Dim Depth_PF1 As Integer
        Dim Depth_SF1 As Integer
        Dim Depth_SG1 As Integer
        Dim Depth_PG1 As Integer
        ''' <summary>
        ''' Indexes 1-7 become depth slots 6-12 in CheckForSubs, and index 0 is not read there.
        ''' </summary>
        Dim Depth_Bench() As Integer
        Dim UseCoachSetting As Boolean
        Dim LastDefense As Integer
        Dim PrimeColor As String
        Dim SecondColor As String
        Dim NumberColor As String
        Dim LogoPath As String
        Dim JerseyPath As String
        ''' <summary>
        ''' Each cell is a player ID for a lineup slot (rows 1-5) in a rotation column (1-26). The
        ''' bounds fit the largest column computed: quarter 4's last bucket is (4-1)*6+6 = 24, with
        ''' 25 and 26 above it.
        ''' </summary>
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
        Dim DepthChart() As Integer
        ''' <summary>
        ''' None of these ReDims uses Preserve, so each drops existing contents. Calling Initialize
        ''' again clears rotations, depth lists and defensive settings.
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
            ReDim DepthChart(20)
        End Sub
    End Structure

    ''' <summary>
    ''' Box-score tallies for one player. mStats keeps one per roster row and mInGameStats one per
    ''' floor slot, and CheckForSubs copies them both ways alongside the matching player records.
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
        Public Sub Initialize()
            ' Sized 0-16, like the location arrays in typGame.
            ReDim FGLocA(16)
            ReDim FGLocM(16)
        End Sub
    End Structure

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
    ''' One player's ratings and live status. mPlayers holds 12 per team and mInGame the five on the
    ''' floor, and CheckForSubs copies whole records between them by matching PlayerID.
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
        ''' <summary>
        ''' When True, the last two fill passes of CheckForSubs count the player as having 6 fouls
        ''' and skip him.
        ''' </summary>
        Dim IsOutOfGame As Boolean
        Dim Ejected As Boolean
        Dim bBestOption As Boolean
        Dim DepthPG As Boolean
        Dim DepthSG As Boolean
        Dim DepthSF As Boolean
        Dim DepthPF As Boolean
        Dim DepthC As Boolean
        Dim Photo As String
        ''' <summary>
        ''' Holds the slot number 1-5 of the opposing defender guarding this player.
        ''' CheckIndivDefMatchups starts from DefendedByOrig and writes the same result into both
        ''' fields.
        ''' </summary>
        Dim DefendedBy As Integer
        Dim DefendedByOrig As Integer
        Dim Doubled As Integer
        Dim Rating_IQ As Integer
        Dim Rating_Credits As Integer
        Dim Used As Boolean
    End Structure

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
    ''' Page state: FastForward skips the animation, AutoSub lets the CPU substitute for a human
    ''' side, GameSimSpeed (1-11) sets the frames per move, PauseAtStops halts play at dead balls.
    ''' </summary>
    Private FastForward As Boolean
    Private AutoSub As Boolean
    Private GameSimSpeed As Integer
    Private GameSounds As Boolean
    Private PauseAtStops As Boolean
    Private ShowHalf As Boolean
    Private GamePaused As Boolean
    Private sGameOver As String
    Private bDefReady As Boolean
    Private intCount As Integer
    Private PaceAdj As Integer

    Public HomeID As Integer
    Public VisitorID As Integer
    Public HomeJersey As Integer
    Public VisitorJersey As Integer

    Private historicalDB As ElectricUI.Au.DataAccess.SQLite
    Private sourceDB As ElectricUI.Au.DataAccess.SQLite

    ''' <summary>
    ''' Sizes the per-team arrays, with first index 0 for home and 1 for visitor. The shown loops
    ''' read floor slots 1 to 5 and roster rows 1 to 12, leaving index 0 unused there.
    ''' </summary>
    Public Sub New()
        ReDim mInGame(1, 5)
        ReDim mInGameStats(1, 5)
        ReDim mTeam(1)
        ' Twelve roster rows per team match the 12 depth slots CheckForSubs builds from the five
        ' starters and seven bench entries.
        ReDim mPlayers(1, 12)
        ReDim mStats(1, 12)
        ReDim mCoach(1)
        ' intLineup shares the shape of mInGame, so slot o of the chosen lineup maps to floor slot
        ' o when CheckForSubs copies players onto the floor.
        ReDim intLineup(1, 5)
        ReDim LocationHome_L(5)
        ReDim LocationHome_T(5)
        ReDim LocationAway_L(5)
        ReDim LocationAway_T(5)
        ReDim GCtime(20)
        ReDim GCteam(20)
        ReDim GCplay(20)
        ReDim GCscore(20)
        ' A designed play has five stages; the arrays leave room for the stages a possession can
        ' run past them.
        ReDim PlayLocation(10, 5)
        ReDim PlayerAction(10)
        ReDim PlayTarget(10)
        ReDim PlayBallLoc(10)
        ReDim iJerseyL(5)
        ReDim iJerseyT(5)
        ' Both lists start empty.
        HomeDefenders_Array = New ArrayList
        AwayDefenders_Array = New ArrayList
    End Sub

End Class
