Imports RALROLIX.ModEnums
Imports RALROLIX.ModStatEnums

Partial Public Class CSimEngine

    ''' <summary>
    ''' Builds the whole game state in a fixed order and then plays the game. The order is clock and
    ''' score state, referee, both teams, coaches, the 12-slot rosters and their stat rows, the
    ''' team, motivation and consistency adjustments, injuries, the five starters per side, and
    ''' finally the opening text. Each step reads what an earlier one wrote, so moving a block
    ''' changes results. For example, applying injuries before the team bonus would truncate with
    ''' Int at different points and give different ratings.
    ''' </summary>
    Public Sub Initialize()
        'This sets up the game data so it's ready for other subs/functions to use
        Dim i As Integer
        ' i indexes the team in the team and coach loops and the lineup slot when starters are
        ' placed. It is also the inner counter for the FGLoc arrays, which works because the loops
        ' around that use j and E. j is the team index (0 home, 1 visitor) in the roster, bonus
        ' and injury loops, and a plain counter inside the team setup.
        Dim j As Integer
        ' E is the roster slot from 1 to 12 in the player loops, and the column index of
        ' SubMatrix, LineupCombo and LineupStat in the team setup.
        Dim E As Integer
        ' T holds the sum of the four drive and shot tendencies that the tendency split divides
        ' by.
        Dim T As Integer
        ' temp is reused for several unrelated values: the post-up remainder, the share left for
        ' the four tendencies, the consistency percent from 97 to 103, and the starters' scoring
        ' total.
        Dim temp As Integer
        ' TempV holds the truncated three-point location share, the pass split, and the 1 or 2
        ' coin flip of the consistency roll.
        Dim TempV As Integer
        ' psTeamIQ is chosen once per team in the bonus loop, before that team's 12 slots are
        ' scaled.
        Dim psTeamIQ As Double
        ' HWeight is the injury multiplier for the non-shooting ratings, from 0 up to 0.9.
        Dim HWeight As Double
        ' TempFT is indexed by team (0 to 1) and roster slot (1 to 12). It keeps each player's raw
        ' FT rating from before the random offset and the cap.
        Dim TempFT(1, 12) As Integer
        ' TempAvail sums the five starters' Rating_Defender for the team defense mean.
        Dim TempAvail As Integer

        PSDoevents()

        sGamePBP = ""

        'Selecting three-point and pace adjustments for the league
        If (GameType = 0) Or (GameType = 100) Then
            ' A factor of 100 leaves every three-point location unchanged in the roster step,
            ' because Int(30 * 100 / 100) is still 30, so nothing moves to midrange.
            ThreeFactor = 100
            PaceAdj = 0
        Else
            ' ThreeFactor is used as a percent. With 80, an ATB location of 30 becomes Int(24.0) =
            ' 24, and the other 6 move to midrange.
            ThreeFactor = League.ThreeFactor
            ' PaceAdj is set here and not read again in this method.
            PaceAdj = League.PaceAdjustment
        End If

        'Set up the mWorking variable, which keeps track of most of the game state
        With mWorking
            ' Called before the explicit assignments, so the values set below are what the game
            ' starts with, whatever Initialize puts in place.
            .Initialize()
            .Quarter = 1
            ' Types below 7 play 12-minute quarters and the rest play 10-minute quarters. QSeconds
            ' must equal Minutes * 60 for each setting.
            If GameType < 7 Then
                .Minutes = 12
                .Seconds = 0
                .QSeconds = 720
            Else
                ' Game type 100 reaches this branch too, so it plays 10-minute quarters while
                ' keeping ThreeFactor 100 from above.
                .Minutes = 10
                .Seconds = 0
                .QSeconds = 600
            End If
            ' The shot clock starts at 24 for every game type, whatever the quarter length.
            .ShotClock = 24
            .ScoreHome = 0
            .ScoreAway = 0
            .Possession = 0
            .Defenders = 1
            .TeamFoulsHome = 0
            .TeamFoulsAway = 0
            ' Both sides start with six timeouts, no team fouls and no bonus.
            .HomeTimeOuts = 6
            .AwayTimeOuts = 6
            .BonusHome = False
            .BonusAway = False
            ' The game opens at its start on a dead ball with a new possession pending, which
            ' matches the opening-tip line written at the end of this method.
            .IsStartOfGame = True
            .IsEndOfGame = False
            .IsDeadball = True
            .IsTimeout = False
            .PossessionArrow = 0
            .BallPosition = 1
            .BasketScored = False
            .IsNewPossession = True
            .HomeTech = False
            .VisitorTech = False
            ' Only indices 1 to 20 of the two score arrays are cleared.
            For i = 1 To 20
                .HomeScore(i) = 0
                .VisitorScore(i) = 0
            Next i
            ' The three location arrays are cleared for 16 entries, the same count as the FGLocA
            ' and FGLocM stat arrays cleared further down.
            For i = 1 To 16
                .OffenseLocation(i) = 0
                .DefenseLocation(i) = 0
                .DefenseLocation2(i) = 0
            Next i
            ' Lead change and tie counts start at zero, together with the LastTime, LastHome and
            ' LastAway values.
            .LeadChanges = 0
            .Ties = 0
            .LastTime = 0
            .LastHome = 0
            .LastAway = 0
        End With
        ' bBlowoutOn, ShootingTeam and ShootingPlayer live outside mWorking, so they are reset
        ' here separately.
        bBlowoutOn = False
        ShootingTeam = 0
        ShootingPlayer = 0
        'Set up the mRef object
        With mRef
            ' The referee is a generic one with RefID 0 and fixed favor values. Only Tolerance and
            ' FoulRate vary between games, and the worked and technical counters start at zero.
            .RefID = 0
            .RefName = "Referee"
            .HomeFavor = 1
            .VisitorFavor = 0
            ' Referee tolerance and foul rate are rolled fresh for each game.
            .Tolerance = ModGlobals.RandomRange(70, 89)
            .FoulRate = ModGlobals.RandomRange(7, 12)
            .HomeTimesWorked = 0
            .VisitorTimesWorked = 0
            .HomeTechs = 0
            .VisitorTechs = 0
        End With

        'Set up the mTeam array
        mTeam(0).TeamID = HomeID
        ' Index 0 is the home team and 1 the visitor, here and in mCoach, mPlayers, mStats and
        ' mInGame. Both TeamIDs are set before the branches below because every lookup in them is
        ' keyed by .TeamID.
        mTeam(1).TeamID = VisitorID

        'This is the complicated part
        'We could have three cases-Regular Season, Summer League, and Exhibition/All-Star
        'Different degrees of data are required for each kind of game
        'In an exhibition game, the user can mix teams and choose different lineups, jerseys, etc.  We need pretty much everything
        If GameType < 5 Or GameType >= 7 Then
            ' Types below 5 and types 7 and up, including 100, take this full branch. Types 5 and
            ' 6 each have their own branch below, and together the three conditions cover every
            ' integer game type.
            For i = 0 To 1
                With mTeam(i)
                    ' Called first for each team. After it, nearly every field in this branch is
                    ' filled from TeamList entry .TeamID.
                    .Initialize()
                    .CityName = ModGlobals.TeamList.Item(.TeamID).GetCityName()
                    .TeamName = ModGlobals.TeamList.Item(.TeamID).GetTeamName()
                    .Arena = ModGlobals.TeamList.Item(.TeamID).GetArena()
                    .TeamAbbrev = ModGlobals.TeamList.Item(.TeamID).GetTeamAbbrev()
                    .Capacity = ModGlobals.TeamList.Item(.TeamID).Capacity
                    .NumSuites = ModGlobals.TeamList.Item(.TeamID).ExecutiveSeats
                    .CityFans = ModGlobals.TeamList.Item(.TeamID).TeamFansPct
                    .GamesPlayed = ModGlobals.TeamList.Item(.TeamID).GamesPlayed
                    .TotalAttendance = ModGlobals.TeamList.Item(.TeamID).TotalAttend
                    .TeamWins = ModGlobals.TeamList.Item(.TeamID).TeamWins
                    .TeamLosses = ModGlobals.TeamList.Item(.TeamID).TeamLosses
                    .NumPlayers = ModGlobals.TeamList.Item(.TeamID).NumPlayers
                    ' Depth chart slot 5 is the starting center and slot 1 the starting point
                    ' guard, so slots 1 to 5 run PG, SG, SF, PF, C. The same order decides the
                    ' mInGame positions later.
                    .Depth_C1 = ModGlobals.TeamList.Item(.TeamID).GetDepthChart(5)
                    .Depth_PF1 = ModGlobals.TeamList.Item(.TeamID).GetDepthChart(4)
                    .Depth_SF1 = ModGlobals.TeamList.Item(.TeamID).GetDepthChart(3)
                    .Depth_SG1 = ModGlobals.TeamList.Item(.TeamID).GetDepthChart(2)
                    .Depth_PG1 = ModGlobals.TeamList.Item(.TeamID).GetDepthChart(1)
                    ' Depth slots 6 to 12 are stored as bench entries 1 to 7.
                    For j = 6 To 12
                        .Depth_Bench(j - 5) = ModGlobals.TeamList.Item(.TeamID).GetDepthChart(j)
                    Next j
                    ' UseCoachSetting is read in the coach loop below to choose which
                    ' NonPlayerList record supplies the rebounding, defense and pace tendencies.
                    .UseCoachSetting = ModGlobals.TeamList.Item(.TeamID).UseCoachSetting
                    If i = 0 Then
                        ' Jersey choice 0, 1 or 2 picks the home, away or alternate set. Any other
                        ' value leaves JerseyPath and NumberColor as Initialize set them.
                        If HomeJersey = 0 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetHomeJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).HomeNoColor
                        ElseIf HomeJersey = 1 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAwayJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).AwayNoColor
                        ElseIf HomeJersey = 2 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAltJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).AltNoColor
                        End If
                    Else
                        If VisitorJersey = 0 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetHomeJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).HomeNoColor
                        ElseIf VisitorJersey = 1 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAwayJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).AwayNoColor
                        ElseIf VisitorJersey = 2 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAltJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).AltNoColor
                        End If
                    End If
                    .PrimeColor = ModGlobals.TeamList.Item(.TeamID).PrimeColor
                    .SecondColor = ModGlobals.TeamList.Item(.TeamID).SecondColor
                    .LogoPath = ModGlobals.TeamList.Item(.TeamID).GetLogoPath()
                    ' The substitution matrix is copied as 5 rows by 26 columns from the same team
                    ' record.
                    For j = 1 To 5
                        For E = 1 To 26
                            .SubMatrix(j, E) = ModGlobals.TeamList.Item(.TeamID).GetSubMatrix(j, E)
                        Next E
                    Next j
                    ' The team's game counters start at zero. TeamDefense and TeamOffense are
                    ' later replaced by the starters' averages.
                    .TeamDefense = 0
                    .TeamOffense = 0
                    .PointsInPaint = 0
                    .SecondChancePoints = 0
                    .FastBreakPoints = 0
                    .BiggestLead = 0
                    .IntFoul = 0
                    .ShootThrees = 0
                    .LastShot = 0
                    .TwoForOne = 0
                    .LastDefense = 0
                    .OffStrat = ModGlobals.TeamList.Item(.TeamID).OffStrat
                    .M2MStrat = ModGlobals.TeamList.Item(.TeamID).DefM2MStrat
                    ' Defensive depth, assignment and matchup are copied for the five positions in
                    ' one pass.
                    For j = 1 To 5
                        .DefDepth(j) = ModGlobals.TeamList.Item(.TeamID).GetDefDepth(j)
                        .DefAssign(j) = ModGlobals.TeamList.Item(.TeamID).GetDefAssign(j)
                        .DefMatchup(j) = ModGlobals.TeamList.Item(.TeamID).GetDefMatchup(j)
                    Next j
                    ' LineupCombo is read from TeamStatsList, a separate list keyed by the same
                    ' team ID, as 5 rows by 500 columns.
                    For j = 1 To 5
                        For E = 1 To 500
                            .LineupCombo(j, E) = ModGlobals.TeamStatsList.Item(.TeamID).GetLineupCombo(j, E)
                        Next E
                    Next j
                    ' Lineup combinations carry over from saved team stats, but their per-game
                    ' stat rows (22 by 500) start at zero.
                    For j = 1 To 22
                        For E = 1 To 500
                            .LineupStat(j, E) = 0
                        Next E
                    Next j
                    ' The LastTm shooting, rebound and turnover totals start at zero for this
                    ' game.
                    .LastTm3PA = 0
                    .LastTm3PM = 0
                    .LastTmFGA = 0
                    .LastTmFGM = 0
                    .LastTmFTA = 0
                    .LastTmFTM = 0
                    .LastTmOrb = 0
                    .LastTmTo = 0
                    .LastTmDrb = 0
                End With
            Next i
        ElseIf GameType = 5 Then '3-on-3
            ' The 3-on-3 branch mixes two lists under the same ID. Names, arena, attendance and
            ' record come from TeamList, while the depth chart and SubMatrix come from
            ' SummerTeamList.
            For i = 0 To 1
                With mTeam(i)
                    .Initialize()
                    .CityName = ModGlobals.TeamList.Item(.TeamID).GetCityName()
                    .TeamName = ModGlobals.TeamList.Item(.TeamID).GetTeamName()
                    .Arena = ModGlobals.TeamList.Item(.TeamID).GetArena()
                    .TeamAbbrev = ModGlobals.TeamList.Item(.TeamID).GetTeamAbbrev()
                    .Capacity = ModGlobals.TeamList.Item(.TeamID).Capacity
                    .NumSuites = ModGlobals.TeamList.Item(.TeamID).ExecutiveSeats
                    .CityFans = ModGlobals.TeamList.Item(.TeamID).TeamFansPct
                    .GamesPlayed = ModGlobals.TeamList.Item(.TeamID).GamesPlayed
                    .TotalAttendance = ModGlobals.TeamList.Item(.TeamID).TotalAttend
                    .TeamWins = ModGlobals.TeamList.Item(.TeamID).TeamWins
                    .TeamLosses = ModGlobals.TeamList.Item(.TeamID).TeamLosses
                    .NumPlayers = ModGlobals.TeamList.Item(.TeamID).NumPlayers
                    .Depth_C1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(5)
                    .Depth_PF1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(4)
                    .Depth_SF1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(3)
                    .Depth_SG1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(2)
                    .Depth_PG1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(1)
                    For j = 6 To 12
                        .Depth_Bench(j - 5) = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(j)
                    Next j
                    ' Unlike the summer branch, UseCoachSetting here follows the team's stored
                    ' setting in TeamList.
                    .UseCoachSetting = ModGlobals.TeamList.Item(.TeamID).UseCoachSetting
                    If i = 0 Then
                        If HomeJersey = 0 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetHomeJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).HomeNoColor
                        ElseIf HomeJersey = 1 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAwayJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).AwayNoColor
                        ElseIf HomeJersey = 2 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAltJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).AltNoColor
                        End If
                    Else
                        If VisitorJersey = 0 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetHomeJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).HomeNoColor
                        ElseIf VisitorJersey = 1 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAwayJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).AwayNoColor
                        ElseIf VisitorJersey = 2 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAltJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).AltNoColor
                        End If
                    End If
                    .PrimeColor = ModGlobals.TeamList.Item(.TeamID).PrimeColor
                    .SecondColor = ModGlobals.TeamList.Item(.TeamID).SecondColor
                    .LogoPath = ModGlobals.TeamList.Item(.TeamID).GetLogoPath()
                    For j = 1 To 5
                        For E = 1 To 26
                            .SubMatrix(j, E) = ModGlobals.SummerTeamList.Item(.TeamID).GetSubMatrix(j, E)
                        Next E
                    Next j
                    .TeamDefense = 0
                    .TeamOffense = 0
                    .PointsInPaint = 0
                    .SecondChancePoints = 0
                    .FastBreakPoints = 0
                    .BiggestLead = 0
                    .IntFoul = 0
                    .ShootThrees = 0
                    .LastShot = 0
                    .TwoForOne = 0
                    .LastDefense = 0
                    ' Offensive and man-to-man strategies still come from TeamList in 3-on-3
                    ' games.
                    .OffStrat = ModGlobals.TeamList.Item(.TeamID).OffStrat
                    .M2MStrat = ModGlobals.TeamList.Item(.TeamID).DefM2MStrat
                    ' 3-on-3 and summer teams have no stored defensive depth, assignments or
                    ' matchups, so all five stay 0.
                    For j = 1 To 5
                        .DefDepth(j) = 0
                        .DefAssign(j) = 0
                        .DefMatchup(j) = 0
                    Next j
                End With
            Next i
        ElseIf GameType = 6 Then 'Summer
            ' Summer games take name, abbreviation, roster size, depth chart, logo and SubMatrix
            ' from SummerTeamList. They blank the arena and zero every attendance, ticket, suite
            ' and record field.
            For i = 0 To 1
                With mTeam(i)
                    .Initialize()
                    .CityName = ModGlobals.SummerTeamList.Item(.TeamID).GetCityName()
                    .TeamName = ModGlobals.SummerTeamList.Item(.TeamID).GetTeamName()
                    .TeamAbbrev = ModGlobals.SummerTeamList.Item(.TeamID).GetTeamAbbrev()
                    .Arena = ""
                    .Capacity = 0
                    .TicketPriceFloor = 0
                    .TicketPriceLower = 0
                    .TicketPriceUpper = 0
                    .TicketPriceCheap = 0
                    .NumSuites = 0
                    .SuitePrice = 0
                    .CityFans = 0
                    .GamesPlayed = 0
                    .TotalAttendance = 0
                    .TeamWins = 0
                    .TeamLosses = 0
                    .NumPlayers = ModGlobals.SummerTeamList.Item(.TeamID).NumPlayers
                    .Depth_C1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(5)
                    .Depth_PF1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(4)
                    .Depth_SF1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(3)
                    .Depth_SG1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(2)
                    .Depth_PG1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(1)
                    For j = 6 To 12
                        .Depth_Bench(j - 5) = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(j)
                    Next j
                    ' Summer games always take tendencies from the head coach, never from GMID.
                    .UseCoachSetting = True
                    ' Jersey paths and number colors are still read from TeamList, using the
                    ' summer team's ID as the key.
                    If i = 0 Then
                        If HomeJersey = 0 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetHomeJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).HomeNoColor
                        ElseIf HomeJersey = 1 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAwayJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).AwayNoColor
                        ElseIf HomeJersey = 2 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAltJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).AltNoColor
                        End If
                    Else
                        If VisitorJersey = 0 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetHomeJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).HomeNoColor
                        ElseIf VisitorJersey = 1 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAwayJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).AwayNoColor
                        ElseIf VisitorJersey = 2 Then
                            .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAltJerseyPath()
                            .NumberColor = ModGlobals.TeamList.Item(.TeamID).AltNoColor
                        End If
                    End If
                    ' Primary and secondary colors come from TeamList, while the logo comes from
                    ' SummerTeamList.
                    .PrimeColor = ModGlobals.TeamList.Item(.TeamID).PrimeColor
                    .SecondColor = ModGlobals.TeamList.Item(.TeamID).SecondColor
                    .LogoPath = ModGlobals.SummerTeamList.Item(.TeamID).GetLogoPath()
                    For j = 1 To 5
                        For E = 1 To 26
                            .SubMatrix(j, E) = ModGlobals.SummerTeamList.Item(.TeamID).GetSubMatrix(j, E)
                        Next E
                    Next j
                    .TeamDefense = 0
                    .TeamOffense = 0
                    .PointsInPaint = 0
                    .SecondChancePoints = 0
                    .FastBreakPoints = 0
                    .BiggestLead = 0
                    .IntFoul = 0
                    .ShootThrees = 0
                    .LastShot = 0
                    .TwoForOne = 0
                    .LastDefense = 0
                    ' Both strategies are fixed at 1 for summer teams instead of being loaded.
                    .OffStrat = 1
                    .M2MStrat = 1
                    For j = 1 To 5
                        .DefDepth(j) = 0
                        .DefAssign(j) = 0
                        .DefMatchup(j) = 0
                    Next j
                End With
            Next i
        End If

        ' Coaches use the same index order as mTeam: 0 home, 1 visitor.
        mCoach(0).TeamID = HomeID
        mCoach(1).TeamID = VisitorID
        ' Every coach field repeats a two-step lookup. TeamList gives the head coach ID through
        ' GetCoachID(1), and that ID selects the NonPlayerList entry read for the field.
        For i = 0 To 1
            With mCoach(i)
                ' Coach data is always looked up through TeamList with the team's ID, even in
                ' summer games. CoachAttitude is Personality - 1 and Temper is 11 - Personality,
                ' so Personality 3 gives attitude 2 and temper 8.
                .CoachName = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).GetFirstName() & " " & ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).GetLastName()
                .Strategy = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).GetStrategy(1)
                .CoachAttitude = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).Personality - 1
                ' Strategy 90 or above adds 2, 80 to 89 adds 1, and anything lower adds 0.
                If .Strategy >= 90 Then
                    .StrategyAddition = 2
                ElseIf .Strategy >= 80 Then
                    .StrategyAddition = 1
                Else
                    .StrategyAddition = 0
                End If
                ' CoachPhoto comes from the head coach in both settings; only the six tendencies
                ' below switch records.
                .CoachPhoto = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).GetNonPlayerPhoto()
                .Temper = 11 - ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).Personality
                ' When UseCoachSetting is set, tendencies come from the head coach. Otherwise they
                ' come from the team's GMID record in the same NonPlayerList.
                If mTeam(i).UseCoachSetting = True Then
                    .CrashDefReb = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).CrashDefReb
                    .CrashOffReb = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).CrashOffReb
                    .DefIntensity = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).DefIntesity
                    .FullCtD = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).FullCtD
                    .OffPace = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).OffPace
                    .ZoneD = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).ZoneD
                Else
                    .CrashDefReb = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GMID).CrashDefReb
                    .CrashOffReb = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GMID).CrashOffReb
                    .DefIntensity = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GMID).DefIntesity
                    .FullCtD = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GMID).FullCtD
                    .OffPace = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GMID).OffPace
                    .ZoneD = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(i).TeamID).GMID).ZoneD
                End If
            End With
        Next i

        ' Roster slot E for each team is filled from depth chart slot E, so starters sit in slots
        ' 1 to 5 and the bench in 6 to 12.
        For j = 0 To 1
            For E = 1 To 12
                ' Fills roster slots 1 to 12 from the depth chart. A depth entry of 0 marks an
                ' empty slot. Only PlayerID (0) and IsOutOfGame (True) are set for an empty slot;
                ' its other fields are not touched here.
                If (GameType < 5) Or (GameType >= 7) Then
                    ' The depth chart is read again from the list here, not from the Depth fields
                    ' copied into mTeam above.
                    If ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(E) > 0 Then
                        ' All player data comes from PlayerList, keyed by the player ID stored in
                        ' the depth chart slot.
                        With ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(E))
                            mPlayers(j, E).PlayerID = .PlayerID
                            mPlayers(j, E).FirstName = .GetFirstName()
                            mPlayers(j, E).LastName = .GetLastName()
                            ' PlayerName is FirstName and LastName joined by a single space.
                            mPlayers(j, E).PlayerName = .GetFirstName() & " " & .GetLastName()
                            mPlayers(j, E).Age = .Age
                            ' Experience index 1 is used for TeamID 64 and below, index 2 above
                            ' that. Summer rosters always use index 1.
                            If .TeamID <= 64 Then
                                mPlayers(j, E).Experience = .GetExperience(1)
                            Else
                                mPlayers(j, E).Experience = .GetExperience(2)
                            End If
                            mPlayers(j, E).Position = .Position
                            mPlayers(j, E).JerseyNumber = .JerseyNum
                            mPlayers(j, E).DisplayHeight = .GetDisplayHeight()
                            mPlayers(j, E).Height = .Height
                            mPlayers(j, E).Weight = .Weight
                            ' Weighted attitude of 65/25/10. For example, T 80, C 60 and O 50 give
                            ' 52 + 15 + 5 = 72, truncated by Int. Summer rosters skip this and use
                            ' a flat 100.
                            mPlayers(j, E).Attitude = Int((.AttitudeT * 0.65) + (.AttitudeC * 0.25) + (.AttitudeO * 0.1))
                            ' Motivation is loaded as an integer here and replaced by a percent
                            ' band in the bonus loop further down.
                            mPlayers(j, E).Motivation = CInt(.Motivation)
                            mPlayers(j, E).Rhythm = .Rhythm
                            mPlayers(j, E).Consistency = .Consistency
                            ' The five position depth values are copied unchanged.
                            mPlayers(j, E).DepthPG = .DepthPG
                            mPlayers(j, E).DepthSG = .DepthSG
                            mPlayers(j, E).DepthSF = .DepthSF
                            mPlayers(j, E).DepthPF = .DepthPF
                            mPlayers(j, E).DepthC = .DepthC
                            mPlayers(j, E).Durability = .Durability
                            mPlayers(j, E).Rating_PrefDunk = .DunkRate
                            mPlayers(j, E).Rating_PrefRA = .RARate
                            ' Location tendencies are read at index 2, while the shooting
                            ' percentages further down are read at index 1.
                            mPlayers(j, E).Rating_LocATB = .GetLocATB(2)
                            mPlayers(j, E).Rating_LocCorner = .GetLocCorner(2)
                            mPlayers(j, E).Rating_LocMidrange = .GetLocMidrange(2)
                            mPlayers(j, E).Rating_LocPaint = .GetLocPaint(2)
                            TempV = 0

                            'Dealing with 3-point Pct a little later in the league means adjusting 3pt locations and shift to mid-range
                            TempV = Int(mPlayers(j, E).Rating_LocATB * (ThreeFactor / 100))
                            ' The scaling keeps the total of the location ratings unchanged, since
                            ' whatever is cut from ATB and Corner is added to Midrange. Paint is
                            ' not touched. With ThreeFactor 100 both cuts are 0.
                            mPlayers(j, E).Rating_LocMidrange += (mPlayers(j, E).Rating_LocATB - TempV)
                            mPlayers(j, E).Rating_LocATB = TempV
                            TempV = Int(mPlayers(j, E).Rating_LocCorner * (ThreeFactor / 100))
                            mPlayers(j, E).Rating_LocMidrange += (mPlayers(j, E).Rating_LocCorner - TempV)
                            mPlayers(j, E).Rating_LocCorner = TempV

                            ' Splits the pass preference into post-ups and the four drive and shot
                            ' tendencies. With PrefPass 40 and LocPaint 30: TempV =
                            ' Int(40*30/100)+1 = 13, so PostUp = 87. Then TempV = 40-13 = 27 and
                            ' temp = 73. With DriveKick 20, DriveShot 30, CS 30 and PullUp 20 (T =
                            ' 100), these become 14, 21, 21 and 14. Int truncation means the four
                            ' can total a little under temp.
                            TempV = CInt(Int(.GetPrefPass(2) * .GetLocPaint(2) / 100) + 1)
                            temp = 100 - TempV
                            mPlayers(j, E).Rating_PrefPostUp = temp
                            TempV = .GetPrefPass(2) - TempV
                            T = .GetPrefDriveKick(2) + .GetPrefDriveShot(2) + .GetPrefCS(2) + .GetPrefPullUp(2)
                            temp = 100 - TempV
                            ' When all four source tendencies are zero there is nothing to divide
                            ' by, so all four stay 0. Rating_PrefPass keeps the raw value in both
                            ' branches.
                            If T > 0 Then
                                mPlayers(j, E).Rating_PrefDriveKick = Int(.GetPrefDriveKick(2) / T * temp)
                                mPlayers(j, E).Rating_PrefDriveShot = Int(.GetPrefDriveShot(2) / T * temp)
                                mPlayers(j, E).Rating_PrefCS = Int(.GetPrefCS(2) / T * temp)
                                mPlayers(j, E).Rating_PrefPullUp = Int(.GetPrefPullUp(2) / T * temp)
                                mPlayers(j, E).Rating_PrefPass = .GetPrefPass(2)
                            Else
                                mPlayers(j, E).Rating_PrefDriveKick = 0
                                mPlayers(j, E).Rating_PrefDriveShot = 0
                                mPlayers(j, E).Rating_PrefCS = 0
                                mPlayers(j, E).Rating_PrefPullUp = 0
                                mPlayers(j, E).Rating_PrefPass = .GetPrefPass(2)
                            End If
                            ' FGD, FGI and FGJ take the restricted area, in-the-paint and midrange
                            ' percentages, in that order.
                            mPlayers(j, E).Rating_FGD = .GetFG_RA(1)
                            mPlayers(j, E).Rating_FGI = .GetFG_ITP(1)
                            mPlayers(j, E).Rating_FGJ = .GetFG_MID(1)
                            ' Free throw rating gets a small random offset of RandomRange(0, 4) -
                            ' 2 and is capped at 99. The floors below replace a low rating with a
                            ' random value starting at the floor. For example, FGD 41 can come out
                            ' anywhere from 42 up to 64.
                            mPlayers(j, E).Rating_FT = .GetFT(1) + ModGlobals.RandomRange(0, 4) - 2
                            If mPlayers(j, E).Rating_FGD < 42 Then mPlayers(j, E).Rating_FGD = ModGlobals.RandomRange(42, 64)
                            If mPlayers(j, E).Rating_FGI < 27 Then mPlayers(j, E).Rating_FGI = ModGlobals.RandomRange(27, 44)
                            If mPlayers(j, E).Rating_FGJ < 26 Then mPlayers(j, E).Rating_FGJ = ModGlobals.RandomRange(26, 42)
                            ' Only the top end of FT is bounded. The floors above cover FGD, FGI
                            ' and FGJ but not FT.
                            If mPlayers(j, E).Rating_FT >= 100 Then mPlayers(j, E).Rating_FT = 99
                            TempFT(j, E) = .GetFT(1)
                            ' The corner and above-the-break three percentages are copied as
                            ' loaded, with no floor and no offset.
                            mPlayers(j, E).Rating_3COR = .GetFG_COR(1)
                            mPlayers(j, E).Rating_3ATB = .GetFG_ATB(1)
                            mPlayers(j, E).Rating_Scoring = .GetScoring(1)
                            mPlayers(j, E).Rating_Passing = .GetPassing(1)
                            mPlayers(j, E).Rating_Handling = .GetHandling(1)
                            mPlayers(j, E).Rating_OReb = .GetOReb(1)
                            mPlayers(j, E).Rating_DReb = .GetDReb(1)
                            mPlayers(j, E).Rating_Block = .GetBlock(1)
                            mPlayers(j, E).Rating_Steal = .GetSteal(1)
                            mPlayers(j, E).Rating_Discipline = .GetDiscipline(1)
                            mPlayers(j, E).Rating_DrawFoul = .GetDrawFoul(1)
                            ' CurrentEnergy and MaxHealth both start at EnduranceMax. The injury
                            ' pass below can lower MaxHealth and then resets CurrentEnergy to
                            ' match it.
                            mPlayers(j, E).Rating_Endurance = .Endurance
                            mPlayers(j, E).Rating_Defender = .GetDefender(1)
                            mPlayers(j, E).Rating_CurrentEnergy = .EnduranceMax
                            mPlayers(j, E).Rating_MaxHealth = .EnduranceMax
                            ' The injury fields are copied so that InjuryID can drive both the
                            ' out-of-game check just below and the later rating cuts.
                            mPlayers(j, E).InjuryID = .InjuryID
                            mPlayers(j, E).TimeInjured = .TimeInjured
                            mPlayers(j, E).DayInjured = .DayInjured
                            mPlayers(j, E).TotalInjury = .InjuryLength
                            ' Today is stamped with the league's game date for every filled slot.
                            mPlayers(j, E).Today = League.GameDate
                            mPlayers(j, E).SubOut = .SubOut
                            ' Injury codes above 2 keep the player out of this game. Codes 1 and 2
                            ' play on with the reduced ratings applied further down.
                            If .InjuryID > 0 Then
                                If ModGlobals.InjuryList.Item(.InjuryID).InjuryCode > 2 Then
                                    mPlayers(j, E).IsOutOfGame = True
                                Else
                                    mPlayers(j, E).IsOutOfGame = False
                                End If
                            Else
                                mPlayers(j, E).IsOutOfGame = False
                            End If
                            ' Ejected and Doubled start cleared for every filled slot.
                            mPlayers(j, E).Ejected = False
                            mPlayers(j, E).Doubled = 0
                            mPlayers(j, E).Photo = .GetPhoto()
                        End With
                    Else 'Missing player
                        ' PlayerID 0 also marks the slot as empty later, when starters are matched
                        ' by PlayerID.
                        mPlayers(j, E).PlayerID = 0
                        mPlayers(j, E).IsOutOfGame = True
                    End If
                Else 'Game type 5 or 6; use Summer League roster
                    ' This branch follows the full-roster branch field by field. Only the roster
                    ' source, Experience and Attitude differ, so a change to one branch usually
                    ' needs the same change in the other.
                    If ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(E) > 0 Then
                        With ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(E))
                            mPlayers(j, E).PlayerID = .PlayerID
                            mPlayers(j, E).FirstName = .GetFirstName()
                            mPlayers(j, E).LastName = .GetLastName()
                            mPlayers(j, E).PlayerName = .GetFirstName() & " " & .GetLastName()
                            mPlayers(j, E).Age = .Age
                            mPlayers(j, E).Experience = .GetExperience(1)
                            mPlayers(j, E).Position = .Position
                            mPlayers(j, E).JerseyNumber = .JerseyNum
                            mPlayers(j, E).DisplayHeight = .GetDisplayHeight()
                            mPlayers(j, E).Height = .Height
                            mPlayers(j, E).Weight = .Weight
                            mPlayers(j, E).Attitude = 100
                            mPlayers(j, E).Motivation = CInt(.Motivation)
                            mPlayers(j, E).Rhythm = .Rhythm
                            mPlayers(j, E).Consistency = .Consistency
                            mPlayers(j, E).DepthPG = .DepthPG
                            mPlayers(j, E).DepthSG = .DepthSG
                            mPlayers(j, E).DepthSF = .DepthSF
                            mPlayers(j, E).DepthPF = .DepthPF
                            mPlayers(j, E).DepthC = .DepthC
                            mPlayers(j, E).Durability = .Durability
                            mPlayers(j, E).Rating_PrefDunk = .DunkRate
                            mPlayers(j, E).Rating_PrefRA = .RARate
                            mPlayers(j, E).Rating_LocATB = .GetLocATB(2)
                            mPlayers(j, E).Rating_LocCorner = .GetLocCorner(2)
                            mPlayers(j, E).Rating_LocMidrange = .GetLocMidrange(2)
                            mPlayers(j, E).Rating_LocPaint = .GetLocPaint(2)
                            TempV = 0

                            'Dealing with 3-point Pct a little later in the league means adjusting 3pt locations and shift to mid-range
                            TempV = Int(mPlayers(j, E).Rating_LocATB * (ThreeFactor / 100))
                            mPlayers(j, E).Rating_LocMidrange += (mPlayers(j, E).Rating_LocATB - TempV)
                            mPlayers(j, E).Rating_LocATB = TempV
                            TempV = Int(mPlayers(j, E).Rating_LocCorner * (ThreeFactor / 100))
                            mPlayers(j, E).Rating_LocMidrange += (mPlayers(j, E).Rating_LocCorner - TempV)
                            mPlayers(j, E).Rating_LocCorner = TempV

                            TempV = CInt(Int(.GetPrefPass(2) * .GetLocPaint(2) / 100) + 1)
                            temp = 100 - TempV
                            mPlayers(j, E).Rating_PrefPostUp = temp
                            TempV = .GetPrefPass(2) - TempV
                            T = .GetPrefDriveKick(2) + .GetPrefDriveShot(2) + .GetPrefCS(2) + .GetPrefPullUp(2)
                            temp = 100 - TempV
                            If T > 0 Then
                                mPlayers(j, E).Rating_PrefDriveKick = Int(.GetPrefDriveKick(2) / T * temp)
                                mPlayers(j, E).Rating_PrefDriveShot = Int(.GetPrefDriveShot(2) / T * temp)
                                mPlayers(j, E).Rating_PrefCS = Int(.GetPrefCS(2) / T * temp)
                                mPlayers(j, E).Rating_PrefPullUp = Int(.GetPrefPullUp(2) / T * temp)
                                mPlayers(j, E).Rating_PrefPass = .GetPrefPass(2)
                            Else
                                mPlayers(j, E).Rating_PrefDriveKick = 0
                                mPlayers(j, E).Rating_PrefDriveShot = 0
                                mPlayers(j, E).Rating_PrefCS = 0
                                mPlayers(j, E).Rating_PrefPullUp = 0
                                mPlayers(j, E).Rating_PrefPass = .GetPrefPass(2)
                            End If
                            mPlayers(j, E).Rating_FGD = .GetFG_RA(1)
                            mPlayers(j, E).Rating_FGI = .GetFG_ITP(1)
                            mPlayers(j, E).Rating_FGJ = .GetFG_MID(1)
                            mPlayers(j, E).Rating_FT = .GetFT(1) + ModGlobals.RandomRange(0, 4) - 2
                            If mPlayers(j, E).Rating_FGD < 42 Then mPlayers(j, E).Rating_FGD = ModGlobals.RandomRange(42, 64)
                            If mPlayers(j, E).Rating_FGI < 27 Then mPlayers(j, E).Rating_FGI = ModGlobals.RandomRange(27, 44)
                            If mPlayers(j, E).Rating_FGJ < 26 Then mPlayers(j, E).Rating_FGJ = ModGlobals.RandomRange(26, 42)
                            If mPlayers(j, E).Rating_FT >= 100 Then mPlayers(j, E).Rating_FT = 99
                            TempFT(j, E) = .GetFT(1)
                            mPlayers(j, E).Rating_3COR = .GetFG_COR(1)
                            mPlayers(j, E).Rating_3ATB = .GetFG_ATB(1)
                            mPlayers(j, E).Rating_Scoring = .GetScoring(1)
                            mPlayers(j, E).Rating_Passing = .GetPassing(1)
                            mPlayers(j, E).Rating_Handling = .GetHandling(1)
                            mPlayers(j, E).Rating_OReb = .GetOReb(1)
                            mPlayers(j, E).Rating_DReb = .GetDReb(1)
                            mPlayers(j, E).Rating_Block = .GetBlock(1)
                            mPlayers(j, E).Rating_Steal = .GetSteal(1)
                            mPlayers(j, E).Rating_Discipline = .GetDiscipline(1)
                            mPlayers(j, E).Rating_DrawFoul = .GetDrawFoul(1)
                            mPlayers(j, E).Rating_Endurance = .Endurance
                            mPlayers(j, E).Rating_Defender = .GetDefender(1)
                            mPlayers(j, E).Rating_CurrentEnergy = .EnduranceMax
                            mPlayers(j, E).Rating_MaxHealth = .EnduranceMax
                            mPlayers(j, E).InjuryID = .InjuryID
                            mPlayers(j, E).TimeInjured = .TimeInjured
                            mPlayers(j, E).DayInjured = .DayInjured
                            mPlayers(j, E).TotalInjury = .InjuryLength
                            mPlayers(j, E).Today = League.GameDate
                            mPlayers(j, E).SubOut = .SubOut
                            If .InjuryID > 0 Then
                                If ModGlobals.InjuryList.Item(.InjuryID).InjuryCode > 2 Then
                                    mPlayers(j, E).IsOutOfGame = True
                                Else
                                    mPlayers(j, E).IsOutOfGame = False
                                End If
                            Else
                                mPlayers(j, E).IsOutOfGame = False
                            End If
                            mPlayers(j, E).Ejected = False
                            mPlayers(j, E).Doubled = 0
                            mPlayers(j, E).Photo = .GetPhoto()
                        End With
                    Else 'Missing player
                        mPlayers(j, E).PlayerID = 0
                        mPlayers(j, E).IsOutOfGame = True
                    End If
                End If
                'Set up the stats object
                With mStats(j, E)
                    ' A stats row is set up for every slot, including empty ones, which carry
                    ' PlayerID 0. Initialize runs first and each counter is then zeroed
                    ' explicitly, so the row starts at zero whatever Initialize leaves.
                    .Initialize()
                    .PlayerID = mPlayers(j, E).PlayerID
                    .SeasonID = 0
                    .GamesPlayedIn = 0
                    .GamesStarted = 0
                    .SecondsPlayed = 0
                    .FGA = 0
                    .FGM = 0
                    .FTA = 0
                    .FTM = 0
                    .FGA3 = 0
                    .FGM3 = 0
                    .Points = 0
                    .Assists = 0
                    .ORebs = 0
                    .DRebs = 0
                    .Steals = 0
                    .Blocks = 0
                    .Turnovers = 0
                    .Fouls = 0
                    .Touches = 0
                    .OnFloor = 0
                    .OffFloor = 0
                    .DrivesFaced = 0
                    .DrivesStopped = 0
                    .ShotsFaced = 0
                    .PointsAllowed = 0
                    .TOForced = 0
                    .Charges = 0
                    .Techs = 0
                    ' i is free here because the loops around this one use j and E.
                    For i = 1 To 16
                        .FGLocA(i) = 0
                        .FGLocM(i) = 0
                    Next i
                End With
            Next E
        Next j

        'Apply a team bonus, which varies depending on league.
        For j = 0 To 1
            ' Team multiplier. In 3-on-3, or when both team IDs are in 33 to 64, home gets 1.1615
            ' and visitor 1.13275. In all other games it is 1.01 and 0.985. Home always gets the
            ' larger factor.
            If (GameType = 5) Or ((HomeID > 32) And (HomeID <= 64) And (VisitorID > 32) And (VisitorID <= 64)) Then
                If j = 0 Then
                    psTeamIQ = 1.1615
                Else
                    psTeamIQ = 1.13275
                End If
            Else
                If j = 0 Then
                    psTeamIQ = 1.01
                Else
                    psTeamIQ = 0.985
                End If
            End If
            ' This runs after all 24 roster slots are filled, since the scaling reads the loaded
            ' ratings and Motivation. All 12 slots of each team are processed, including empty
            ' ones.
            For E = 1 To 12
                ' Motivation is overwritten in place, so after this loop it holds the percent, not
                ' the loaded value. For example, a loaded 87 becomes 98 and a loaded 74 becomes
                ' 92.
                With mPlayers(j, E)
                    ' Motivation is mapped to a percent used below. Exactly 100 becomes 102, 95
                    ' and up becomes 100, and so on in bands down to 92 for anything under 75.
                    ' Values above 100 fall into the 95 band and become 100.
                    If .Motivation = 100 Then
                        .Motivation = 102
                    ElseIf .Motivation >= 95 Then
                        .Motivation = 100
                    ElseIf .Motivation >= 90 And .Motivation < 95 Then
                        .Motivation = 99
                    ElseIf .Motivation >= 85 And .Motivation < 90 Then
                        .Motivation = 98
                    ElseIf .Motivation >= 80 And .Motivation < 85 Then
                        .Motivation = 96
                    ElseIf .Motivation >= 75 And .Motivation < 80 Then
                        .Motivation = 94
                    ElseIf .Motivation < 75 Then
                        .Motivation = 92
                    End If
                    ' Consistency roll. A roll at or below Consistency leaves the multiplier at
                    ' 100. A miss by under 10 gives 99 or 101, a miss by 10 to 19 gives 98 or 102,
                    ' and anything larger gives 97 or 103. A second roll picks whether it goes
                    ' down or up, so the spread is 97 to 103 percent.
                    temp = ModGlobals.RandomRange(1, 100)
                    ' The roll is drawn once per player and applies to all nine non-shooting
                    ' ratings alike.
                    If temp <= .Consistency Then
                        temp = 100
                    Else
                        ' Tempv is the same variable as TempV, since Visual Basic names ignore
                        ' case.
                        Tempv = ModGlobals.RandomRange(1, 2)
                        ' For example, Consistency 70 and a roll of 85 miss by 15, giving 98 or
                        ' 102 depending on the coin flip.
                        If temp - .Consistency < 10 Then
                            If TempV = 1 Then
                                temp = 99
                            Else
                                temp = 101
                            End If
                        ElseIf temp - .Consistency >= 10 And temp - .Consistency < 20 Then
                            If TempV = 1 Then
                                temp = 98
                            Else
                                temp = 102
                            End If
                        Else
                            If TempV = 1 Then
                                temp = 97
                            Else
                                temp = 103
                            End If
                        End If
                    End If
                    ' Shooting ratings are scaled only by the team factor. The other ratings also
                    ' take motivation, rhythm and the consistency roll: Int(((R * IQ *
                    ' Motivation/100) + Rhythm/10) * temp/100). For example, Scoring 70 with IQ
                    ' 1.01, Motivation 98, Rhythm 20 and temp 102 gives ((70*1.01*0.98)+2)*1.02 =
                    ' 72.71, so 72. DrawFoul and Endurance are not adjusted here.
                    .Rating_FGD = Int(.Rating_FGD * psTeamIQ * 1)
                    ' For example, FGI 50 with the 3-on-3 home factor 1.1615 gives Int(58.075) =
                    ' 58, and with the visitor factor 0.985 in other games it gives Int(49.25) =
                    ' 49.
                    .Rating_FGI = Int(.Rating_FGI * psTeamIQ * 1)
                    .Rating_FGJ = Int(.Rating_FGJ * psTeamIQ * 1)
                    .Rating_FT = Int(.Rating_FT * psTeamIQ * 1)
                    .Rating_3COR = Int(.Rating_3COR * psTeamIQ * 1)
                    .Rating_3ATB = Int(.Rating_3ATB * psTeamIQ * 1)
                    .Rating_Scoring = Int(((.Rating_Scoring * psTeamIQ * (.Motivation / 100)) + (.Rhythm / 10)) * temp / 100)
                    .Rating_Passing = Int(((.Rating_Passing * psTeamIQ * (.Motivation / 100)) + (.Rhythm / 10)) * temp / 100)
                    .Rating_Handling = Int(((.Rating_Handling * psTeamIQ * (.Motivation / 100)) + (.Rhythm / 10)) * temp / 100)
                    .Rating_OReb = Int(((.Rating_OReb * psTeamIQ * (.Motivation / 100)) + (.Rhythm / 10)) * temp / 100)
                    .Rating_DReb = Int(((.Rating_DReb * psTeamIQ * (.Motivation / 100)) + (.Rhythm / 10)) * temp / 100)
                    .Rating_Block = Int(((.Rating_Block * psTeamIQ * (.Motivation / 100)) + (.Rhythm / 10)) * temp / 100)
                    .Rating_Steal = Int(((.Rating_Steal * psTeamIQ * (.Motivation / 100)) + (.Rhythm / 10)) * temp / 100)
                    .Rating_Discipline = Int(((.Rating_Discipline * psTeamIQ * (.Motivation / 100)) + (.Rhythm / 10)) * temp / 100)
                    .Rating_Defender = Int(((.Rating_Defender * psTeamIQ * (.Motivation / 100)) + (.Rhythm / 10)) * temp / 100)
                End With
            Next E
        Next j

        'Apply Injuries
        For j = 0 To 1
            ' Injury scaling. Code 1 plays at 80 to 90 percent and code 2 at 70 to 80 percent. Any
            ' higher code gives a weight of 0, which zeroes the non-shooting ratings, Endurance
            ' and MaxHealth; those players were already marked IsOutOfGame. Shooting is scaled
            ' separately by the injury's EffShooting percent. For example, Scoring 72 with a
            ' weight of 0.85 becomes 61.
            HWeight = 0
            ' The injury pass runs after the team bonus, so its cuts apply to the already boosted
            ' ratings. HWeight is set by each injured player before the With block reads it.
            ' Uninjured players skip the block.
            For E = 1 To 12
                If mPlayers(j, E).InjuryID > 0 Then
                    If ModGlobals.InjuryList.Item(mPlayers(j, E).InjuryID).InjuryCode <= 2 Then
                        If ModGlobals.InjuryList.Item(mPlayers(j, E).InjuryID).InjuryCode = 1 Then
                            HWeight = ModGlobals.RandomRange(80, 90) / 100
                        Else
                            HWeight = ModGlobals.RandomRange(70, 80) / 100
                        End If
                    Else
                        HWeight = 0
                    End If
                    With mPlayers(j, E)
                        ' EffShooting is a percent. FGD 58 with EffShooting 90 becomes Int(52.2) =
                        ' 52. Shooting is cut by this percent for every injury code, including
                        ' codes above 2.
                        .Rating_FGD = Int(.Rating_FGD * (ModGlobals.InjuryList.Item(mPlayers(j, E).InjuryID).EffShooting / 100))
                        .Rating_FGI = Int(.Rating_FGI * (ModGlobals.InjuryList.Item(mPlayers(j, E).InjuryID).EffShooting / 100))
                        .Rating_FGJ = Int(.Rating_FGJ * (ModGlobals.InjuryList.Item(mPlayers(j, E).InjuryID).EffShooting / 100))
                        .Rating_FT = Int(.Rating_FT * (ModGlobals.InjuryList.Item(mPlayers(j, E).InjuryID).EffShooting / 100))
                        .Rating_3COR = Int(.Rating_3COR * (ModGlobals.InjuryList.Item(mPlayers(j, E).InjuryID).EffShooting / 100))
                        .Rating_3ATB = Int(.Rating_3ATB * (ModGlobals.InjuryList.Item(mPlayers(j, E).InjuryID).EffShooting / 100))
                        .Rating_Scoring = Int(.Rating_Scoring * HWeight)
                        .Rating_Passing = Int(.Rating_Passing * HWeight)
                        .Rating_Handling = Int(.Rating_Handling * HWeight)
                        .Rating_OReb = Int(.Rating_OReb * HWeight)
                        .Rating_DReb = Int(.Rating_DReb * HWeight)
                        .Rating_Block = Int(.Rating_Block * HWeight)
                        .Rating_Steal = Int(.Rating_Steal * HWeight)
                        .Rating_Defender = Int(.Rating_Defender * HWeight)
                        ' Endurance and MaxHealth are scaled by the same weight as the skill
                        ' ratings. Discipline and DrawFoul are not scaled here.
                        .Rating_Endurance = Int(.Rating_Endurance * HWeight)
                        .Rating_MaxHealth = Int(.Rating_MaxHealth * HWeight)
                    End With
                End If
                ' Runs after the injury scaling, so MaxHealth here is already reduced. For IDs
                ' below 55, a player whose MaxHealth is at or below SubOut + 5 has it halved only
                ' on a side whose control flag is 0; for example, 40 with SubOut 38 becomes 20.
                ' Every branch then sets CurrentEnergy to MaxHealth, replacing the EnduranceMax
                ' loaded earlier. ID 55 zeroes both values and sits the player out. Higher IDs
                ' skip this block.
                If mPlayers(j, E).InjuryID <> 0 Then
                    ' The ID checks in this block use InjuryID itself, not the InjuryCode used
                    ' above.
                    If mPlayers(j, E).InjuryID < 55 Then
                        If mPlayers(j, E).Rating_MaxHealth <= mPlayers(j, E).SubOut + 5 Then
                            ' HomeControl and VisitorControl are compared with 0 per side. A
                            ' nonzero value leaves MaxHealth as it is and only copies it to
                            ' CurrentEnergy.
                            If (j = 0 And HomeControl = 0) Or (j = 1 And VisitorControl = 0) Then
                                mPlayers(j, E).Rating_MaxHealth = Int(mPlayers(j, E).Rating_MaxHealth * 0.5)
                                mPlayers(j, E).Rating_CurrentEnergy = mPlayers(j, E).Rating_MaxHealth
                            Else
                                mPlayers(j, E).Rating_CurrentEnergy = mPlayers(j, E).Rating_MaxHealth
                            End If
                        Else
                            mPlayers(j, E).Rating_CurrentEnergy = mPlayers(j, E).Rating_MaxHealth
                        End If
                    ElseIf mPlayers(j, E).InjuryID = 55 Then
                        ' Zeroing both energy values and setting IsOutOfGame keeps an ID 55 player
                        ' out, even when the injury's code alone would let him play.
                        mPlayers(j, E).Rating_CurrentEnergy = 0
                        mPlayers(j, E).Rating_MaxHealth = 0
                        mPlayers(j, E).IsOutOfGame = True
                    End If
                End If
            Next E
        Next j

        'Put players in their default position within the mInGame array
        'Also we set team defensive and offensive ratings here
        'Start with the home team
        If (GameType < 5) Or (GameType >= 7) Then
            ' Starters come from depth chart slots 1 to 5 of the list that matches the roster
            ' source, so mInGame slots 1 to 5 hold PG, SG, SF, PF and C.
            TempAvail = 0
            temp = 0
            For i = 1 To 5
                ' For each lineup slot i, the roster is scanned for the player whose PlayerID
                ' equals depth slot i. A depth slot of 0 matches the first empty roster slot,
                ' which also has PlayerID 0.
                For E = 1 To 12
                    If mPlayers(0, E).PlayerID = ModGlobals.TeamList.Item(HomeID).GetDepthChart(i) Then
                        mInGame(0, i) = mPlayers(0, E)
                        ' DefendedBy and DefendedByOrig both start as the player's own slot number
                        ' i.
                        mInGame(0, i).DefendedBy = i
                        mInGame(0, i).DefendedByOrig = i
                        ' The starter's stat row is taken from mStats at the same roster slot E
                        ' where the player was found.
                        mInGameStats(0, i) = mStats(0, E)
                        TempAvail += mInGame(0, i).Rating_Defender
                        temp += mInGame(0, i).Rating_Scoring
                        ' Setting E to 12 makes the Next step end the inner loop, so only the
                        ' first matching roster slot is used.
                        E = 12
                    End If
                Next E
            Next i
            ' Team ratings are the starters' mean, always divided by 5. For example, defenders 60,
            ' 55, 70, 65 and 50 total 300, giving TeamDefense 60.
            mTeam(0).TeamDefense = Int(TempAvail / 5)
            mTeam(0).TeamOffense = Int(temp / 5)
            'And then the visitor
            TempAvail = 0
            ' The visitor pass repeats the same steps against VisitorID's depth chart and writes
            ' mInGame and mInGameStats row 1.
            temp = 0
            For i = 1 To 5
                For E = 1 To 12
                    If mPlayers(1, E).PlayerID = ModGlobals.TeamList.Item(VisitorID).GetDepthChart(i) Then
                        mInGame(1, i) = mPlayers(1, E)
                        mInGame(1, i).DefendedBy = i
                        mInGame(1, i).DefendedByOrig = i
                        mInGameStats(1, i) = mStats(1, E)
                        TempAvail += mInGame(1, i).Rating_Defender
                        temp += mInGame(1, i).Rating_Scoring
                        E = 12
                    End If
                Next E
            Next i
            mTeam(1).TeamDefense = Int(TempAvail / 5)
            mTeam(1).TeamOffense = Int(temp / 5)
        Else
            'And then again for the Summer League teams
            TempAvail = 0
            ' Types 5 and 6 look starters up in SummerTeamList, which is where their rosters were
            ' filled from.
            temp = 0
            For i = 1 To 5
                For E = 1 To 12
                    If mPlayers(0, E).PlayerID = ModGlobals.SummerTeamList.Item(HomeID).GetDepthChart(i) Then
                        mInGame(0, i) = mPlayers(0, E)
                        mInGame(0, i).DefendedBy = i
                        mInGame(0, i).DefendedByOrig = i
                        mInGameStats(0, i) = mStats(0, E)
                        TempAvail += mInGame(0, i).Rating_Defender
                        temp += mInGame(0, i).Rating_Scoring
                        E = 12
                    End If
                Next E
            Next i
            mTeam(0).TeamDefense = Int(TempAvail / 5)
            mTeam(0).TeamOffense = Int(temp / 5)
            'And then the visitor
            TempAvail = 0
            temp = 0
            For i = 1 To 5
                For E = 1 To 12
                    If mPlayers(1, E).PlayerID = ModGlobals.SummerTeamList.Item(VisitorID).GetDepthChart(i) Then
                        mInGame(1, i) = mPlayers(1, E)
                        mInGame(1, i).DefendedBy = i
                        mInGame(1, i).DefendedByOrig = i
                        mInGameStats(1, i) = mStats(1, E)
                        TempAvail += mInGame(1, i).Rating_Defender
                        temp += mInGame(1, i).Rating_Scoring
                        E = 12
                    End If
                Next E
            Next i
            mTeam(1).TeamDefense = Int(TempAvail / 5)
            mTeam(1).TeamOffense = Int(temp / 5)
        End If

        ' The two branches cover every game type, so sGamePBP is always replaced here. Lines are
        ' joined with "<br>", and the visitor is named before the home team.
        If GameType <> 6 Then
            ' Every type except 6 names the arena from TeamList, including 3-on-3 games.
            sGamePBP = "Welcome to " & ModGlobals.TeamList.Item(HomeID).GetArena()
            sGamePBP = sGamePBP & "<br>Tonights game features <br>" & ModGlobals.TeamList.Item(VisitorID).GetCityName() & "<br> against <br>" & ModGlobals.TeamList.Item(HomeID).GetCityName()
            sGamePBP &= "<br>It's time for the opening tip"
        ElseIf GameType = 6 Then
            ' The summer text names no arena, in line with the blank Arena set for summer teams.
            sGamePBP = "Welcome to tonight's game featuring <br>" & ModGlobals.SummerTeamList.Item(VisitorID).GetCityName() & "<br> against <br>" & ModGlobals.SummerTeamList.Item(HomeID).GetCityName()
            sGamePBP &= "<br>It's time for the opening tip"
        End If

        ' CheckForSubs and UpdateScoreboard run once, after the starters and opening text are in
        ' place and before the first possession.
        CheckForSubs()

        UpdateScoreboard()

        ' Initialize returns only after the whole game has been played. IsEndOfGame starts False,
        ' so at least one possession always runs, and the loop ends only when something in
        ' RunPossession sets the flag.
        While Not mWorking.IsEndOfGame
            RunPossession()
        End While
    End Sub

End Class
