''' <summary>
''' Holds per-game state only. Every field starts at its type default (0, False or Nothing) until
''' assigned. Arrays declared (1, n) have two rows, 0 and 1, matching the 0 = Home, 1 = Visitor
''' convention of PossessionArrow.
''' </summary>
Public Class CGameCastEngine
    Private intDefender, intDefender2, intBack As Integer
    ''' <summary>
    ''' VB bounds are inclusive, so this is 2 by 6. Each team gets indices 0 to 5, one slot more
    ''' than a five-man lineup.
    ''' </summary>
    Private intLineup(1, 5) As Integer
    Private intTechPossession As Integer
    Private sMoveType As String
    Private bDefReady As Boolean
    Private bAutoStop As Boolean
    Private sShotResult As String
    Private iTechShots As Integer
    Private bPutback, bBlowoutOn As Boolean
    Private intHPoints, intHFGM, intHFGA, intHFTM, intHFTA, intH3PM, intH3PA As Integer
    Private intHAssists, intHORebs, intHDRebs, intHSteals, intHBlocks, intHTurnovers, intHFouls As Integer
    Private intVPoints, intVFGM, intVFGA, intVFTM, intVFTA, intV3PM, intV3PA As Integer
    Private intVAssists, intVORebs, intVDRebs, intVSteals, intVBlocks, intVTurnovers, intVFouls As Integer
    ''' <summary>
    ''' Same 2 by 6 shape as intLineup and mInGameStats, so one pair of indices addresses all three.
    ''' </summary>
    Private mInGame(1, 5) As typPlayer
    Private mInGameStats(1, 5) As typStats
    ''' <summary>
    ''' The elements are Structures. mTeam(0).Initialize() changes the element in place. A local
    ''' copy taken from it shares the same arrays, but its scalar fields change independently of the
    ''' element.
    ''' </summary>
    Private mTeam(1) As typTeam
    ''' <summary>
    ''' Each team gets 13 slots, indices 0 to 12, matching mStats.
    ''' </summary>
    Private mPlayers(1, 12) As typPlayer
    Private mCoach(1) As typCoach
    Private mRef As typRef
    ''' <summary>
    ''' typGame is a Structure, so its array fields are Nothing until Initialize runs on mWorking
    ''' itself. Indexing HomeScore before then throws NullReferenceException.
    ''' </summary>
    Private mWorking As typGame
    Private mStats(1, 12) As typStats
    Private mPossession As typPossession
    ''' <summary>
    ''' These are plain public fields. Callers read and write them directly, and nothing here checks
    ''' their ranges.
    ''' </summary>
    Public HomeID, VisitorID, HomeJersey, VisitorJersey, RefID, HomeControl, VisitorControl, TeamSelected As Integer
    Public ShootingTeam, ShootingPlayer As Integer
    Public TimeOutFlag As Boolean
    Public TimeOutTeam As Integer
    Public IsPaused As Boolean
    Public GameType As Integer
    Public GameSpeed As Integer
    ''' <summary>
    ''' ArrayList is untyped. Items come back as Object and need a cast, so a wrong item type only
    ''' fails at the cast.
    ''' </summary>
    Private HomePlayers1_Array As New ArrayList
    Private HomePlayers2_Array As New ArrayList
    Private AwayPlayers1_Array As New ArrayList
    Private AwayPlayers2_Array As New ArrayList
    Private HomeDefenders_Array As New ArrayList
    Private AwayDefenders_Array As New ArrayList

    'defines the types of variables within the game setting
    Private Structure typGame
        Public Quarter As Integer           'Current Quarter
        Public Minutes As Integer           'Minutes remaining on the clock
        Public Seconds As Integer           'Seconds remaining on the clock
        Public QSeconds As Integer          'Game seconds remaining
        Public ShotClock As Integer         'Shot Clock Time Remaining
        Public SecondsOff As Integer        'Time in between plays
        Public ScoreHome As Integer         'Home Current Score
        Public ScoreAway As Integer         'Visitor Current Score
        Public TeamFoulsHome As Integer     'Home Foul Count
        Public TeamFoulsAway As Integer     'Visitor Foul Count
        Public HomeTimeOuts As Integer      'Home Timeouts Remaining
        Public AwayTimeOuts As Integer      'Visitor Timeouts Remaining
        Public PossessionArrow As Integer   '0 = Home, 1 = Visitor
        Public BonusHome As Boolean         'Home in Bonus
        Public BonusAway As Boolean         'Away in Bonus
        Public TimeOutsCalled As Integer    'Number of time outs called during the game
        Public HomeScore() As Integer       'points scored by the home team in each quarter
        Public VisitorScore() As Integer    'points scored by the visiting team in each quarter
        Public Possession As Integer        'team possession (0/1)
        Public Defenders As Integer         'The team on defense
        Public BallPosition As Integer      'position of the ball, 1-16
        Public PlayerWithBall As Integer    'current possession player
        Public PotentialAssistBy As Integer 'Player if score on this pass will get an assist
        Public BasketScored, IsEndOfGame As Boolean
        Public IsStartOfGame As Boolean     'location in game, true when game starts
        Public IsInbounds As Boolean        'location in game, true when changing team possession
        Public IsDeadball As Boolean        'location in game, true during timeouts or fouls, etc
        Public IsTimeout As Boolean         'location in game, true during timeouts only
        Public IsNewPossession As Boolean   'location in game, true when at the start of a possession
        Public FoulOnPlay, EndGameCalled As Boolean
        Public TimeOffClock As Integer      'When a call must be placed on timed situations (inbounds, shot change, bonus)
        Public OffenseLocation() As Integer
        Public DefenseLocation() As Integer
        Public DefenseLocation2() As Integer
        Public HomeTech, VisitorTech, FastSim As Boolean
        Public LeadChanges As Integer            'Total lead changes in a game
        Public Ties As Integer             'Total ties in a game
        Public LastTime As Integer         'Last time a potential tie was recorded
        Public LastHome As Integer         'Last score values at time of summary
        Public LastAway As Integer         'Last score values at time of summary

        ''' <summary>
        ''' ReDim without Preserve replaces each array. Calling this again wipes the quarter scores
        ''' and location arrays. Call it on the stored field, not on a copy, or the stored arrays
        ''' stay unchanged.
        ''' </summary>
        Public Sub Initialize()
            ' Index 0 is the total and indices 1 to 20 hold periods. A period number above 20 is
            ' out of range.
            ReDim HomeScore(20)                     '0 = total
            ReDim VisitorScore(20)                   '0 = total
            ' Bounds are 0 to 16, so BallPosition values 1-16 index directly without an offset.
            ReDim OffenseLocation(16)
            ReDim DefenseLocation(16)
            ReDim DefenseLocation2(16)
        End Sub
    End Structure

    'define game specific team attributes
    Private Structure typTeam
        Public TeamID As Integer
        Public CityName As String
        Public TeamName As String
        Public TeamAbbrev As String
        Public Arena As String
        Public Capacity As Integer
        Public TicketPriceFloor As Integer
        Public TicketPriceLower As Integer
        Public TicketPriceUpper As Integer
        Public TicketPriceCheap As Integer
        Public NumSuites As Integer
        Public SuitePrice As Integer
        Public CityPop As Integer
        Public CityFans As Integer
        Public GamesPlayed, TotalAttendance As Integer
        Public TeamWins As Integer
        Public TeamLosses As Integer
        Public NumPlayers As Integer
        Public IntFoul As Integer
        Public ShootThrees As Integer
        Public LastShot As Integer
        Public TwoForOne As Integer
        Public PlayerCalled() As Integer
        Public PlayCalled As Integer
        Public OffStrat As Integer
        Public M2MStrat As Integer
        Public DefDepth() As Integer
        Public DefAssign() As Integer
        Public DefMatchup() As Integer
        Public Depth_C1 As Integer
        Public Depth_PF1 As Integer
        Public Depth_SF1 As Integer
        Public Depth_SG1 As Integer
        Public Depth_PG1 As Integer
        Public Depth_Bench() As Integer
        Public UseCoachSetting As Boolean
        Public LastDefense As Integer
        Public PrimeColor, SecondColor As String
        Public NumberColor As String
        Public LogoPath As String
        Public JerseyPath As String
        Public SubMatrix(,) As Integer 'submatrix after each substitution
        Public TeamDefense As Integer
        Public TeamOffense As Integer
        Public PointsInPaint As Integer
        Public SecondChancePoints As Integer
        Public FastBreakPoints As Integer
        Public BiggestLead As Integer
        Public LineupCombo(,) As Integer
        Public LineupStat(,) As Integer
        ''' <summary>
        ''' Each ReDim discards prior contents, so rerunning this resets the depth, matchup and
        ''' lineup arrays.
        ''' </summary>
        Public Sub Initialize()
            ' Three slots, 0 to 2. The settings below use 1 and 2.
            ReDim PlayerCalled(2)
            '1=GameStartSetting, 2=CurrentSetting
            ReDim DefDepth(0 To 5)
            ReDim DefAssign(0 To 5)
            ReDim DefMatchup(0 To 5)
            ' Index 0 holds the total, which leaves bench entries in 1 to 7.
            ReDim Depth_Bench(7)   '0 = total
            ' 6 by 27 after ReDim, since both bounds are inclusive.
            ReDim SubMatrix(5, 26)
            ' Columns 0 to 500 cap storage at 501 lineups. Writing column 501 raises
            ' IndexOutOfRangeException.
            ReDim LineupCombo(5, 500)
            ' Four rows per column, sharing the 0 to 500 column range with LineupCombo, so one
            ' column index can address both.
            ReDim LineupStat(3, 500)
        End Sub
    End Structure

    'define the player in game stats
    Private Structure typStats
        Public PlayerID As Integer
        Public PlayerName As String
        Public SeasonID As Integer
        Public GamesPlayedIn As Integer
        Public GamesStarted As Integer
        Public StartingPosition As Integer
        Public SecondsPlayed As Integer
        Public FGA As Integer
        Public FGM As Integer
        Public FTA As Integer
        Public FTM As Integer
        Public FGA3 As Integer
        Public FGM3 As Integer
        Public Points As Integer
        Public Fouls As Integer
        Public Assists As Integer
        Public ORebs As Integer
        Public DRebs As Integer
        Public Steals As Integer
        Public Blocks As Integer
        Public Turnovers As Integer
        Public FGLocA() As Integer
        Public FGLocM() As Integer
        Public Touches As Integer             'How often a player touches the ball
        Public OnFloor As Integer             'How often a team scores or allows a score while a player is on floor
        Public OffFloor As Integer             'How often a team scores or allows a score while a player is off floor
        Public DrivesFaced As Integer             'How often a player is involved in a drive
        Public DrivesStopped As Integer             'How often a player stops a drive
        Public ShotsFaced As Integer             'How often a player gets a chance to block a shot
        Public PointsAllowed As Integer             'The total amount of points a player allowed from defense
        Public TOForced As Integer             'Total amount of forced turnovers
        Public Charges As Integer             'total charge fouls
        Public Techs As Integer

        Public Sub Initialize()
            ' FGLocA and FGLocM share bounds 0 to 16 with the typGame location arrays. Until this
            ' runs, both are Nothing.
            ReDim FGLocA(16)
            ReDim FGLocM(16)
        End Sub
    End Structure


    'contains variables for coaches
    Private Structure typCoach
        Public TeamID As Integer
        Public CoachName As String
        Public Strategy As Integer
        Public CoachAttitude As Integer
        Public CoachPhoto As String
        Public StrategyAddition As Integer
        Public Temper As Integer
        Public FullCtD As Integer
        Public ZoneD As Integer
        Public DefIntensity As Integer
        Public CrashDefReb As Integer
        Public CrashOffReb As Integer
        Public OffPace As Integer
    End Structure


    'The players variables used during the game
    Private Structure typPlayer
        Public PlayerID As Integer
        Public PlayerName As String
        Public FirstName As String
        Public LastName As String
        Public Age As Integer
        Public Experience As Integer
        Public Position As Integer
        Public JerseyNumber As Integer
        Public DisplayHeight As String
        Public Height As Integer      'converts display height to inches
        Public Weight As Integer
        Public Motivation As Integer
        Public Rhythm As Integer
        Public Consistency As Integer
        Public Durability As Integer
        Public Attitude As Integer
        Public Rating_PrefDunk As Integer
        Public Rating_PrefRA As Integer
        Public Rating_PrefPostUp As Integer
        Public Rating_PrefDriveKick As Integer
        Public Rating_PrefDriveShot As Integer
        Public Rating_PrefCS As Integer
        Public Rating_PrefPullUp As Integer
        Public Rating_PrefPass As Integer
        Public Rating_LocPaint As Integer
        Public Rating_LocMidrange As Integer
        Public Rating_LocCorner As Integer
        Public Rating_LocATB As Integer
        Public Rating_FGD As Integer
        Public Rating_FGI As Integer
        Public Rating_FGJ As Integer
        Public Rating_FT As Integer
        Public Rating_3COR As Integer
        Public Rating_3ATB As Integer
        Public Rating_Scoring As Integer
        Public Rating_Passing As Integer
        Public Rating_Handling As Integer
        Public Rating_OReb As Integer
        Public Rating_DReb As Integer
        Public Rating_Block As Integer
        Public Rating_Steal As Integer
        Public Rating_Defender As Integer
        Public Rating_Discipline As Integer
        Public Rating_DrawFoul As Integer
        Public Rating_Endurance As Integer
        Public Rating_IQ As Integer
        Public Rating_Athletic As Integer
        ''' <summary>
        ''' This is the only Double among the ratings. Mixing it with the Integer ratings widens
        ''' results to Double.
        ''' </summary>
        Public Rating_CurrentEnergy As Double
        Public Rating_MaxHealth As Integer
        Public SubOut As Integer
        Public InjuryID As Integer
        Public DayInjured As Integer
        Public TimeInjured As Integer
        Public TotalInjury As Integer
        Public Today As Integer
        Public IsOutOfGame As Boolean
        Public Ejected As Boolean
        Public bBestOption As Boolean 'being used to determine if the player is the best option for a position (used in subs)
        Public DepthPG As Boolean
        Public DepthSG As Boolean
        Public DepthSF As Boolean
        Public DepthPF As Boolean
        Public DepthC As Boolean
        Public Photo As String
        Public DefendedBy, DefendedByOrig, Doubled As Integer
    End Structure


    'defines the shot type and other variables associated with possession type possibilities
    Private Structure typPossession
        Public DefenseSet As Integer          '0 = normal, 1 = switches, 2 = automatic double, 3 = preset push
        Public DefensePressure As Integer    '0 = soft, 1 = normal, 2 = tight
        Public OffensePace As Integer         'this is set by the coach on the highest level
        Public OffenseSet As Integer          '0 = traditional, 1 = motion
        Public SpecificPlay As Boolean
        Public MatchedPlay As Boolean
        Public PlayStage As Integer           'possession tag used to identify the possession being played
        Public PlayVersion As Integer         'variation of the play (tempo, 2-step fastbreak, etc)
        Public PlayerDecision As String       'Defines the move by the team in possession
        Public DesiredLocation As String      'players current in game location based on defense placement
        Public PlayResult As String           'used to define results based on side for some passes/shots/rebounds
        Public PassTarget As Integer          'the intended receiver of the ball
        Public IsShootingFoul As Boolean      'true if being fouled in the act of shooting
        Public FoulShotsLeft As Integer
        Public PassesNeeded, PressStage As Integer 'determine the amount of passes before the pass pressure kicks in
        Public PlayFlag As String             'Either a result from the past or what will happen on the next possession
        Public NewPlayStarted, PassedOffDrive, PassedOffDouble As Boolean
        Public SecondChance As Boolean
        Public MadeRightPass As Boolean
    End Structure

    'defines the referee
    Private Structure typRef
        Public RefID As Integer
        Public RefName As String
        Public HomeFavor As Integer
        Public VisitorFavor As Integer
        Public Tolerance As Integer 'how often a ref makes team foul calls and bonus situations
        Public FoulRate As Integer
        Public HomeTimesWorked As Integer
        Public VisitorTimesWorked As Integer
        Public HomeTechs As Integer
        Public VisitorTechs As Integer
    End Structure

End Class
