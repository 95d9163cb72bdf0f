Imports ElectricUI
Partial Public Class gamescreen
  Inherits BasePageHandler
  Implements ElectricUI.ICustomPageBackground
  ''' <summary>
  ''' Builds the full game state before tip-off: clock, referee, both teams, both coaches, twelve
  ''' player slots a side, their box-score rows and the five starters each. Exhibition types 0 and
  ''' 100 build players from SeasonStats history. Every other type copies them from the league
  ''' lists. Ratings are then scaled for jersey side, motivation, consistency and injury, and
  ''' CheckForSubs runs last.
  ''' </summary>
  Private Sub InitializeGame()
    Dim datHome As New List(Of Dictionary(Of String, Object))
    Dim datPlayersData As New List(Of Dictionary(Of String, Object))
    'These are the arrays for the top 30 players by minutes (gp) for each team in the Players collection
    Dim HomePlayers(30) As String
    Dim HomePlayersG(30) As Integer
    Dim VisitorPlayers(30) As String
    Dim VisitorPlayersG(30) As Integer
    Dim i, j, k As Integer
    Dim tmpJerseyEnergyModifier As Double
    Dim InitialEnergy As Integer

    HomeControl = ModGlobals.HomeControlTemp
    HomeID = ModGlobals.HomeTeamTemp
    HomeJersey = ModGlobals.HomeJerseyTemp

    VisitorControl = ModGlobals.AwayControlTemp
    VisitorID = ModGlobals.AwayTeamTemp
    VisitorJersey = ModGlobals.AwayJerseyTemp

    ' Exhibition games ignore the league's three-point and pace settings. A ThreeFactor of 100
    ' leaves shot locations as loaded.
    If ModGlobals.GamePlayType = 0 Or ModGlobals.GamePlayType = 100 Then
      ThreeFactor = 100
      PaceAdj = 0
    Else
      ThreeFactor = ModGlobals.League.ThreeFactor
      PaceAdj = ModGlobals.League.PaceAdjustment
    End If

    iHalftime = 0
    'force halftime to be 0 inasmuch as halftime is only used for loading sims
    'long and ugly sub incoming
    'filled with stuff that more or less just clears the arrays before a game begins

    With mWorking
      .Initialize()
      .Quarter = 1 'quarter
      ' Type 100 is grouped with the types below 7, so it plays 12-minute quarters even though its
      ' number is higher. QSeconds is Minutes × 60.
      If ModGlobals.GamePlayType < 7 Or ModGlobals.GamePlayType = 100 Then 'handle periods
        .Minutes = 12 'minutes per quarter
        .Seconds = 0
        .QSeconds = 720 'MMSS measured as seconds played
      Else
        .Minutes = 10 'minutes per quarter
        .Seconds = 0
        .QSeconds = 600 'MMSS measured as seconds played
      End If
      .ShotClock = 24 'shotclock
      .ScoreHome = 0 'home score
      .ScoreAway = 0 'away score
      .Possession = 0 'possession
      .Defenders = 1 'defenders
      .TeamFoulsHome = 0 'home team fouls
      .TeamFoulsAway = 0 'away team fouls
      .HomeTimeOuts = 6 'home timeouts
      .AwayTimeOuts = 6 'away timeouts
      .BonusHome = False 'is home team in the bonus?
      .BonusAway = False 'is away team in the bonus?
      .IsStartOfGame = True 'is it start of game?
      .IsEndOfGame = False 'is it end of game?
      .IsDeadball = True 'is it a deadball (inbound)?
      .IsTimeout = False 'is it a timeout?
      .PossessionArrow = 0 'whose possession arrow is it?
      .BallPosition = 1 '1 = backcourt, 2 = frontcourt
      .BasketScored = False 'was there a made shot since last possession change?
      .IsNewPossession = True 'is it the 1st play of new possession?
      .HomeTech = False 'is home team in the bonus (receives a free throw)?
      .VisitorTech = False 'is away team in the bonus (receives a free throw)?
      For i = 1 To 20
        .HomeScore(i) = 0 'records scores of home team every period
        .VisitorScore(i) = 0 'records scores of visitor team every period
      Next i
      For i = 1 To 16
        .OffenseLocation(i) = 0 'tracks which offense player catches the ball next according to % chance
        .DefenseLocation(i) = 0 'tracks where defenders are guarding on location 1
        .DefenseLocation2(i) = 0 'tracks where defenders are guarding on location 2 (for zone)
      Next i
      .LeadChanges = 0 'record # of times lead changed in this game
      .Ties = 0 'record # of times score tied in this game
      .LastTime = 0 'record time of last lead/tie
      .LastHome = 0
      .LastAway = 0
    End With
    bBlowoutOn = False 'is sim in blowout mode for current game? (turns on auto-clock)
    ShootingTeam = 0 'what team is responsible for the next basket (home/away) used to calculate
    'plusminus for the possession and for assist purposes
    ShootingPlayer = 0 'player who has the ball
    With mRef
      .RefID = 0 'the ID# of the referee (for random team calls and favor on one team)
      .RefName = "Referee" 'store ref name
      ' The home side starts with a favor of 1 and the visitor with 0.
      .HomeFavor = 1 'home team modifier (+% = that much better; -% = that much worse)
      .VisitorFavor = 0 'away team modifier 0 (+% = that much better; -% = that much worse)
      ' Tolerance and FoulRate are rolled fresh for every game, so the same two teams can see a
      ' stricter or looser referee each time.
      .Tolerance = ModGlobals.RandomRange(70, 89) 'how quickly does the ref call a foul if he sees one?
      .FoulRate = ModGlobals.RandomRange(7, 12) 'how frequently does the ref call a foul?
      .HomeTimesWorked = 0 'how many times the ref has been home / visitor games
      .VisitorTimesWorked = 0 'totals accounting for other teams
      .HomeTechs = 0 'how many techs the ref calls aganist the home team
      .VisitorTechs = 0 'how many techs the ref calls aganist the visitor team
    End With

    mTeam(0).TeamID = HomeID
    mTeam(1).TeamID = VisitorID
    If ModGlobals.GamePlayType = 0 Or ModGlobals.GamePlayType = 100 Then 'exhibition
      For j = 0 To 1
        With mTeam(j)
          'load stuff
          .Initialize()
          If j = 0 Then
            ' Each exhibition team needs its row in ExhibitionTeams; every field below reads
            ' datHome(0).
            datHome = historicalDB.loadDataListSQL("SELECT * FROM ExhibitionTeams WHERE TeamID = " & HomeID)
          ElseIf j = 1 Then
            datHome = historicalDB.loadDataListSQL("SELECT * FROM ExhibitionTeams WHERE TeamID = " & VisitorID)
          End If
          .CityName = datHome(0)("CityName")
          .TeamName = datHome(0)("TeamName")
          .Arena = ""
          .TeamAbbrev = datHome(0)("TeamAbbrev")
          .Capacity = 0
          .NumSuites = 0
          .CityFans = 0
          .GamesPlayed = 0
          .TotalAttendance = 0
          .TeamWins = 0
          .TeamLosses = 0
          .NumPlayers = 12
          .Depth_C1 = 0
          .Depth_PF1 = 0
          .Depth_SF1 = 0
          .Depth_SG1 = 0
          .Depth_PG1 = 0
          For i = 6 To 12
            .Depth_Bench(i - 5) = 0
          Next i
          For i = 1 To 12 'reset the depth chart for the team
            .DepthChart(i) = 0
          Next i
          .UseCoachSetting = True 'use the GM's settings for defensive alignments, etc.
          If j = 0 Then
            ' Jersey code 0 selects the home set, 1 the away set and 2 the alternate. Any other
            ' code leaves JerseyPath and NumberColor as Initialize left them.
            If HomeJersey = 0 Then
              .JerseyPath = datHome(0)("HomeJerseyPath")
              .NumberColor = datHome(0)("HomeNoColor")
            ElseIf HomeJersey = 1 Then
              .JerseyPath = datHome(0)("AwayJerseyPath")
              .NumberColor = datHome(0)("AwayNoColor")
            ElseIf HomeJersey = 2 Then
              .JerseyPath = datHome(0)("AltJerseyPath")
              .NumberColor = datHome(0)("AltNoColor")
            End If
          Else
            If VisitorJersey = 0 Then
              .JerseyPath = datHome(0)("HomeJerseyPath")
              .NumberColor = datHome(0)("HomeNoColor")
            ElseIf VisitorJersey = 1 Then
              .JerseyPath = datHome(0)("AwayJerseyPath")
              .NumberColor = datHome(0)("AwayNoColor")
            ElseIf VisitorJersey = 2 Then
              .JerseyPath = datHome(0)("AltJerseyPath")
              .NumberColor = datHome(0)("AltNoColor")
            End If
          End If
          .PrimeColor = datHome(0)("PrimeColor")
          .SecondColor = datHome(0)("SecondColor")
          .LogoPath = datHome(0)("LogoPath")
          'encoded substitution pattern with assignments
          For i = 1 To 5
            For k = 1 To 26
              .SubMatrix(i, k) = 0
            Next k
          Next i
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
          .OffStrat = 1
          .M2MStrat = 1
          For i = 1 To 5
            .DefDepth(i) = 0
            .DefAssign(i) = 0
            .DefMatchup(i) = 0
          Next i
          For i = 1 To 5
            For k = 1 To 500
              .LineupCombo(i, k) = 0
            Next k
          Next i
          For i = 1 To 3
            For k = 1 To 500
              .LineupStat(i, k) = 0
            Next k
          Next i
        End With
      Next j
      ' Exhibition coaches get neutral middle values, so neither side gains a coaching edge.
      mCoach(0).TeamID = HomeID
      mCoach(1).TeamID = VisitorID
      For j = 0 To 1
        With mCoach(j)
          .CoachName = mTeam(j).TeamAbbrev & " Coach" 'get the coach's name
          .Strategy = 50
          .CoachAttitude = 5
          .CoachPhoto = "default.png"
          .Temper = 5
          .CrashDefReb = 5
          .CrashOffReb = 5
          .DefIntensity = 5
          .FullCtD = 1
          .OffPace = 5
          .ZoneD = 1
        End With
      Next j
      For i = 1 To 30 'clear the arrays of the top players for the incoming teams
        HomePlayers(i) = ""
        HomePlayersG(i) = 0
        VisitorPlayers(i) = ""
        VisitorPlayersG(i) = 0
      Next i
      'if this team has ever played any reg season games before, grab the top 30 players to load into the sim
      datHome = historicalDB.loadDataListSQL("SELECT PlayerID,G FROM SeasonStats WHERE ExhibID = " & HomeID & " AND SeasonID = " & ModGlobals.HomeSeasonTemp)
      ' The arrays run from 0 to 30 and filling starts at 1, so this query may return at most 30
      ' rows. A 31st row would go past the bound and raise IndexOutOfRangeException.
      k = 0
      For Each dict In datHome
        k = k + 1
        HomePlayers(k) = dict("PlayerID")
        HomePlayersG(k) = dict("G")
      Next
      'sort the 31 member array 
      For j = 1 To k
        For i = 1 To k - 1
          If HomePlayersG(i) < HomePlayersG(i + 1) Then
            Dim T1 As String = HomePlayers(i)
            HomePlayers(i) = HomePlayers(i + 1)
            HomePlayers(i + 1) = T1
            Dim TG As Integer = HomePlayersG(i)
            HomePlayersG(i) = HomePlayersG(i + 1)
            HomePlayersG(i + 1) = TG
          End If
        Next i
      Next j
      'visitor too if it ever played any games before
      datHome = historicalDB.loadDataListSQL("SELECT PlayerID,G FROM SeasonStats WHERE ExhibID = " & VisitorID & " AND SeasonID = " & ModGlobals.AwaySeasonTemp)
      k = 0
      For Each dict In datHome
        k = k + 1
        VisitorPlayers(k) = dict("PlayerID")
        VisitorPlayersG(k) = dict("G")
      Next
      'sort the 31 member array 
      For j = 1 To k
        For i = 1 To k - 1
          If VisitorPlayersG(i) < VisitorPlayersG(i + 1) Then
            Dim T2 As String = VisitorPlayers(i)
            VisitorPlayers(i) = VisitorPlayers(i + 1)
            VisitorPlayers(i + 1) = T2
            Dim TB As Integer = VisitorPlayersG(i)
            VisitorPlayersG(i) = VisitorPlayersG(i + 1)
            VisitorPlayersG(i + 1) = TB
          End If
        Next i
      Next j
      'roll through both teams
      For j = 0 To 1
        'roll through 12 players on each team on the list (create a player object out of them)
        For i = 1 To 12
          If j = 0 Then
            ' Single quotes are doubled so that an ID containing an apostrophe stays inside the
            ' quoted SQL literal.
            datHome = historicalDB.loadDataListSQL("SELECT * FROM UniqueIDs WHERE UniqueID = '" & Replace(HomePlayers(i), "'", "''") & "'")
          ElseIf j = 1 Then
            datHome = historicalDB.loadDataListSQL("SELECT * FROM UniqueIDs WHERE UniqueID = '" & Replace(VisitorPlayers(i), "'", "''") & "'")
          End If
          'load stuff
          With mPlayers(j, i)
            .Used = False 'is the player being used for this game
            ' Home players get IDs 1 to 12 and visitors 13 to 24, so IDs never collide across the
            ' two sides when starters are matched against the depth chart.
            .PlayerID = i + (12 * j)
            .FirstName = datHome(0)("FirstName")
            .LastName = datHome(0)("LastName")
            .PlayerName = .FirstName & " " & .LastName
            If j = 0 Then
              ' Age is the season year minus birth year, so it reflects the historical season
              ' chosen rather than today.
              .Age = HomeSeasonTemp - datHome(0)("BirthYear")
            ElseIf j = 1 Then
              .Age = AwaySeasonTemp - datHome(0)("BirthYear")
            End If
            .Experience = 0
            .Position = datHome(0)("Position")
            .JerseyNumber = datHome(0)("Jersey1")
            ' Height is stored in inches for the depth tests below. 6-7 gives 79.
            .Height = (datHome(0)("Feet") * 12) + datHome(0)("Inches")
            .Weight = datHome(0)("Weight")
            .DisplayHeight = datHome(0)("Feet") & "-" & datHome(0)("Inches")

            'declare variables for this next block
            'if its named "ATTR", the ATTR is the sum of three components: 
            'Box (% of its ATTR derived from player's box score numbers)
            'Prior (% of the attribute derived from last year's numbers, even if it includes the ATTR of multiple players with excel data)
            'Base (% of the attribute derived from the league's base numbers for this position)
            Dim tmpPos As Integer = 0 'position (temporary)
            Dim tmpFG As Integer = 0 'how many FGA a player took, or how many % difference to shoot higher/lower with ITP

            Dim tmpBasePower As Double 'used for injuries to adjust their strength based on which injury it is
            Dim tmpBaseExcel As Double 'used if this is the first time the player plays this team but he played at least one other team
            Dim tmpBasePlayer As Double 'used to determine what player's info to use when determining player rating rewards by credits
            Dim tempBaseRatio As Double 'used to calculate base ratio in placement of shots by location

            Dim tmpBaseFG As Integer 'used for their FG% designation
            Dim tmp3Pct As Integer 'used for their 3P% designation
            Dim tmpFTPct As Integer 'used for their FT% designation
            Dim tmpTotCr As Long 'sum of core stats (assists, rebounds, scoring, blocks, etc.)

            tmpPos = .Position

            'bring in stuff from Box Score Stats
            'get the box score stats here
            'set up the Max ranges so that they are used as placement markers as you go down the list of stats for the initial rating point assignment for each
            If j = 0 Then
              ' datHome is reused. From here on datHome(0) is the player's SeasonStats row, so all
              ' name, height and position fields must be read from the UniqueIDs row above this
              ' query.
              datHome = historicalDB.loadDataListSQL("SELECT * FROM SeasonStats WHERE ExhibID = " & HomeID & " AND SeasonID = " & ModGlobals.HomeSeasonTemp & " AND PlayerID = '" & Replace(HomePlayers(i), "'", "''") & "'")
            ElseIf j = 1 Then
              datHome = historicalDB.loadDataListSQL("SELECT * FROM SeasonStats WHERE ExhibID = " & VisitorID & " AND SeasonID = " & ModGlobals.AwaySeasonTemp & " AND PlayerID = '" & Replace(VisitorPlayers(i), "'", "''") & "'")
            End If
            .Attitude = 100
            .Motivation = 100
            .Rhythm = 0
            .Consistency = 100
            .DepthPG = False
            .DepthSG = False
            .DepthSF = False
            .DepthPF = False
            .DepthC = False
            .Durability = 100
            'all this does is reset the rating points so they don't accumulate when you do multiple sims in a row
            'base the endurance on the new rating formula
            'endurance of a pg (pos = 1) should be higher than a c (pos = 5)
            If .Position = 1 Then
              ' Handling is set by position alone. Position 1 gives Int(45.2575) + 30 = 75,
              ' position 2 gives 61, position 3 gives 56, position 4 gives 49, and any other value
              ' uses the last formula (position 5 gives 42).
              .Rating_Handling = Int(((6 - .Position) * 5) + 20.2575) + 30
            ElseIf .Position = 2 Then
              .Rating_Handling = Int(((6 - .Position) * 5) + 11.9325) + 30
            ElseIf .Position = 3 Then
              .Rating_Handling = Int(((6 - .Position) * 5) + 11.5625) + 30
            ElseIf .Position = 4 Then
              .Rating_Handling = Int(((6 - .Position) * 5) + 9.1575) + 30
            Else
              .Rating_Handling = Int(((6 - .Position) * 5) + 7.3075) + 30
            End If
            ' Each rating maps its per-game stat linearly from 30 at zero to 100 at the divisor.
            ' 15 PPG gives 65 and 30 PPG gives 100. Nothing caps these values, so a 33 PPG scorer
            ' gets 107.
            .Rating_Scoring = Int((datHome(0)("PPG") / 30) * 70) + 30
            .Rating_Passing = Int((datHome(0)("APG") / 11) * 70) + 30
            .Rating_OReb = Int((datHome(0)("ORPG") / 4.5) * 70) + 30
            .Rating_DReb = Int((datHome(0)("DRPG") / 11) * 70) + 30
            .Rating_Block = Int((datHome(0)("BPG") / 3.5) * 70) + 30
            .Rating_Steal = Int((datHome(0)("SPG") / 2.5) * 70) + 30
            ' 1.5 steals plus 1.0 blocks gives Int(31.25) = 31, plus a roll of 30 to 49. Any
            ' result over 100 is replaced by a roll of 97 to 100.
            .Rating_Defender = Int(((datHome(0)("SPG") + datHome(0)("BPG")) / 4) * 50) + ModGlobals.RandomRange(30, 49)
            If .Rating_Defender > 100 Then
              .Rating_Defender = ModGlobals.RandomRange(97, 100) 'set the cap really high so good defenders are really good
            End If

            'determine their overall credits (used to determine how many rating points to distribute)
            tmpBasePlayer = ModGlobals.RandomRange(90, 110) / 100

            tmpBaseExcel = (modBaselines.GetBaseline(.Position, "PF") * tmpBasePlayer)
            .Rating_Discipline = Int(tmpBaseExcel * 2.5) + 30

            'get the draw fouls attribute, using the combination of sources (box, last year's data, league average data)
            'this one is solely based on the last year's data
            If datHome(0)("Minutes") > 500 Then
              If datHome(0)("FTA") > 0 Then
                tempBaseRatio = datHome(0)("FTA") / 2.3
                .Rating_DrawFoul = Int(((tempBaseRatio / (tempBaseRatio + datHome(0)("FGA"))) * 100))
              Else
                .Rating_DrawFoul = ModGlobals.RandomRange(1, 5) 'give him some degree of possibility of getting fouled
              End If
            Else
              .Rating_DrawFoul = ModGlobals.RandomRange(1, 5) 'give him some degree of possibility of getting fouled
            End If

            '--------IQ ATTR---------
            Dim tmpAwareness As Integer 'what is the player's awareness--low, average, or good
            ' Four tiers on a roll of 1 to 1000. 3 in 1000 draw IQ from 30 to 100, 47 from 40 to
            ' 95, 270 from 50 to 90, and the remaining 680 from 60 to 80.
            tmpAwareness = ModGlobals.RandomRange(1, 1000)
            If tmpAwareness <= 3 Then
              .Rating_IQ = ModGlobals.RandomRange(30, 100)
            ElseIf tmpAwareness <= 50 Then
              .Rating_IQ = ModGlobals.RandomRange(40, 95)
            ElseIf tmpAwareness <= 320 Then
              .Rating_IQ = ModGlobals.RandomRange(50, 90)
            Else
              .Rating_IQ = ModGlobals.RandomRange(60, 80)
            End If

            tmpBaseFG = Int(datHome(0)("FGPct") * 100) 'pull in fg attempt info
            tmp3Pct = Int(datHome(0)("FG3PPct") * 100) 'pull in 3p attempt info
            tmpFTPct = Int(datHome(0)("FTPct") * 100) 'pull in ft attempt info

            ' Per-game totals scaled to an 82-game season. 20 + 5 + 5 + 1 + 1 + 0.5 = 32.5; 32.5 ×
            ' 82 = 2665; × 0.584987 gives 1558 credits.
            tmpTotCr = Int(((datHome(0)("PPG") + datHome(0)("APG") + datHome(0)("DRPG") + datHome(0)("ORPG") + datHome(0)("SPG") + datHome(0)("BPG")) * 82) * 0.584987)
            ' Only negative totals are lifted to 1. A player with all-zero stats keeps 0 credits.
            If tmpTotCr < 0 Then
              tmpTotCr = 1
            End If
            .Rating_Credits = tmpTotCr
            ' Declared with an initializer inside the loop, so both start at 0 for every player.
            ' They hold only this player's attempts, which the ratio tests below compare against
            ' the candidate.
            Dim tmpFG3AGlobal As Integer = 0 'increment for the number of 3PA by the team
            Dim tmpFGAGlobal As Integer = 0 'increment for the number of FGA by the team
            'increment the number of 3PA for the team
            tmpFG3AGlobal = tmpFG3AGlobal + datHome(0)("FG3PA")
            'increment the number of FGA for the team
            tmpFGAGlobal = tmpFGAGlobal + datHome(0)("FGA")

            Dim tmpBasisGuard As Integer
            tmpBasisGuard = 0 'choose who to base this on from sourceDB
            Dim tmpFound As Boolean = False 'have we found a player to match this one?
            'grab the list of the players from sourceDB comparing against other players in the sim
            datPlayersData = sourceDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc")
            ' First pass: the player's own row in sourceDB, matched by UniqueID. If it exists, his
            ' shot profile below comes from his own data and the similarity search is skipped.
            For Each dict In datPlayersData 'this should actually find the same player that was found in the excel sim completely by default
              If dict("UniqueID") = datHome(0)("PlayerID") Then
                tmpBasisGuard = dict("PlayerID") 'the stats are determined by the raw player sheet though
                tmpFound = True
                Exit For
              End If
            Next
            If tmpFound = False Then 'if the guy is too high or low credits and there is nobody with similar credits
              tmpBasisGuard = 0 'choose who to base this on from sourceDB
              datPlayersData = sourceDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc") 'start over
              For Each dict In datPlayersData 'find players of the same position who are of the same type (ex: tall, high post, etc.)
                Dim tmpType As Boolean = False
                'basically this shit determines whether a player is of the same type as the excel guy from his own position on the similar team
                If .Position = dict("Position") Then
                  tmpType = True
                End If
                ' Candidates arrive in descending Credits order. The first one accepted is the
                ' highest-credit player at the same position whose Credits do not exceed this
                ' player's and who has ProExperience above 0.
                If tmpTotCr >= dict("Credits") And tmpType = True And dict("ProExperience") > 0 Then
                  tmpFound = True
                  ' Both counts are Integers, but VB's / returns a Double, so 1 three out of 12
                  ' attempts gives 0.083, under the 0.1 cutoff. With zero FGA the ratio is NaN or
                  ' infinite, both tests fail, and the Else branch skips its check because
                  ' tmpFGAGlobal is 0.
                  If tmpFG3AGlobal / tmpFGAGlobal <= 0.1 And .Position >= 4 Then
                    'a player who rarely takes threes (pos >= 4) is not matched with a player who takes many
                    If dict("ATBFGA") + dict("CORFGA") > 0.5 Then
                      tmpFound = False
                    End If
                  ElseIf tmpFG3AGlobal / tmpFGAGlobal <= 0.1 And .Position < 4 Then
                    'a player who rarely takes threes (pos < 4) is not matched with a player who takes many
                    If dict("ATBFGA") + dict("CORFGA") > 1 Then
                      tmpFound = False
                    End If
                  Else
                    'the share of threes must be close to this player's share
                    Dim Ratio3FGA1 As Double
                    Dim Ratio3FGA2 As Double
                    Ratio3FGA1 = dict("ATBFGA") + dict("CORFGA")
                    Ratio3FGA2 = dict("RAFGA") + dict("ITPFGA") + dict("MIDFGA") +
                      dict("ATBFGA") + dict("CORFGA")
                    If tmpFGAGlobal > 0 And Ratio3FGA2 > 0 Then
                      ' The candidate's three-point share of all five shot zones must sit within
                      ' 0.05 of this player's share. A player at 0.30 matches candidates between
                      ' 0.25 and 0.35.
                      If (tmpFG3AGlobal / tmpFGAGlobal) < (Ratio3FGA1 / Ratio3FGA2) - 0.05 Or (tmpFG3AGlobal / tmpFGAGlobal) > (Ratio3FGA1 / Ratio3FGA2) + 0.05 Then
                        tmpFound = False
                      End If
                    End If
                  End If
                  ' The first candidate passing the credits, position and experience test is kept
                  ' as a fallback. A later candidate replaces it only through the accept paths
                  ' below.
                  If tmpBasisGuard = 0 Then 'if there is still nobody with similar credits to the guy
                    tmpBasisGuard = dict("PlayerID") 'choose a player who is high/low credits enough for this one
                  End If
                  ' Established players at 650 credits or more need an FG% within 5 points of the
                  ' candidate's, and lower-credit players within 10. tmpBaseFG is FGPct × 100, so
                  ' the candidate's FGPct is compared on a 0 to 100 scale.
                  If tmpTotCr >= 650 Then
                    'have the first comparison be the FG%
                    If tmpBaseFG < dict("FGPct") - 5 Or tmpBaseFG > dict("FGPct") + 5 Then
                      tmpFound = False
                    End If
                  Else
                    'if you are a rookie, your FG% has to be within 10 percentage points of your basis
                    If tmpBaseFG < dict("FGPct") - 10 Or tmpBaseFG > dict("FGPct") + 10 Then
                      tmpFound = False
                    End If
                  End If
                  ' Filters only decide the outcome when tmpTotCr is above 650. At 650 or below,
                  ' the first candidate reaching this point is taken even after the three-point or
                  ' FG% checks rejected it.
                  If tmpFound Then
                    tmpBasisGuard = dict("PlayerID")
                    tmpFound = True
                    GoTo SkipRest1
                  ElseIf tmpTotCr <= 650 Then
                    tmpBasisGuard = dict("PlayerID")
                    tmpFound = True
                    GoTo SkipRest1
                  Else
                    'if the player is unmatched, try for a lower credit player
                  End If
                ElseIf tmpTotCr <= 200 And dict("Credits") <= 200 And .Position = dict("Position") Then
                  tmpBasisGuard = dict("PlayerID")
                  tmpFound = True
                  GoTo SkipRest1
                End If
              Next
            End If
SkipRest1:

            ' FT% from his own season with a spread of two points, capped at 99 so a free throw
            ' can always miss.
            .Rating_FT = Int(tmpFTPct) + ModGlobals.RandomRange(-2, 2) 'base their ft% on the excel version
            If .Rating_FT >= 100 Then
              .Rating_FT = 99
            End If
            'reset the player's crap
            datPlayersData = sourceDB.loadDataListSQL("SELECT * FROM Players WHERE PlayerID = " & tmpBasisGuard)
            ' The 650-minute cutoff separates players whose own tracking rates are used directly
            ' from those blended toward the position baselines below.
            If datPlayersData(0)("Mins") >= 650 Then 'if he is getting the big bucks he should be an established pro
              'all actions should be displayed by percentages
              .Rating_PrefDunk = datPlayersData(0)("DunkRate")
              Dim tmpBaseDiff As Double 'this section is used to readjust the formulas to get more specifics about the player
              tmpBaseDiff = datPlayersData(0)("RAFGA") - datPlayersData(0)("DriveFGAPG")
              If tmpBaseDiff < 0 Then
                tmpBaseDiff = 0
              End If
              If tmpBaseDiff + datPlayersData(0)("ITPFGA") > 0 Then
                .Rating_PrefRA = Int(((tmpBaseDiff / (tmpBaseDiff + datPlayersData(0)("ITPFGA"))) * 100))
              Else
                .Rating_PrefRA = 0
              End If
              Dim tmpBaseFGA As Double 'the number of field goals attempted by a player on the team
              tmpBaseFGA = datPlayersData(0)("RAFGA") + datPlayersData(0)("ITPFGA") + datPlayersData(0)("MIDFGA") +
                datPlayersData(0)("CORFGA") + datPlayersData(0)("ATBFGA")
              Dim tmpBaseFCT As Double '=League average attempts/40* #front court touches per game by the player
              ' Front-court touches are scaled up for smaller positions: ×1.4 at position 1, ×1.2
              ' at 3 and ×1.0 at 5. Each assist adds 4 touches.
              tmpBaseFCT = (datPlayersData(0)("FrontCtTchPG") * ((5 - datPlayersData(0)("Position")) * 0.1 + 1)) +
                (datPlayersData(0)("APG") * 4)
              .Rating_PrefCS = Int((datPlayersData(0)("CSPG") / tmpBaseFCT) * 100)
              .Rating_PrefPullUp = Int((datPlayersData(0)("PUJPG") / tmpBaseFCT) * 100)
              .Rating_PrefDriveShot = Int((datPlayersData(0)("DriveFGAPG") / tmpBaseFCT) * 100)
              .Rating_PrefDriveKick = Int((((datPlayersData(0)("DrivePG") - datPlayersData(0)("DriveFGAPG")) / tmpBaseFCT) * 100))
              .Rating_PrefPostUp = Int((((tmpBaseFGA - datPlayersData(0)("CSPG") - datPlayersData(0)("PUJPG") - datPlayersData(0)("DriveFGAPG")) / tmpBaseFCT) * 100))
              ' Passing takes whatever share of 100 the five shot preferences leave over.
              .Rating_PrefPass = 100 - .Rating_PrefCS - .Rating_PrefDriveKick - .Rating_PrefDriveShot -
                .Rating_PrefPostUp - .Rating_PrefPullUp
              'make sure you don't promote the post up if you do not have a big enough normal inside shot and good enough passing skills
              'your gonna be penalized for your post up chase if you do and passing skills don't mesh (if you start to pass that is)
              'post up cutoffs should be listed at
              'make sure you admit that the player only takes FGA and FTs
              'make sure you throw the post up down enough so that the change of possession is at its most accurate

              'get rid of type = 3 because now you just pass, and if you don't pass, you get plays specifically choreographed with
              'your variables

              'after you set the preferences, get a ratio of midrange to corner and baseline
              'set that to 0% in terms of corner/baseline cutoffs
              'set to 100% in terms of midrange cutoffs
              'get ratio for the other two
              Dim tmpDrive1 As Double
              ' The midrange share among jump-shot zones decides how many drive attempts count as
              ' midrange. MID 4, COR 1 and ATB 5 give 0.4.
              If datPlayersData(0)("MIDFGA") + datPlayersData(0)("CORFGA") + datPlayersData(0)("ATBFGA") > 0 Then
                tmpDrive1 = (datPlayersData(0)("MIDFGA") / (datPlayersData(0)("MIDFGA") + datPlayersData(0)("CORFGA") + datPlayersData(0)("ATBFGA")))
              Else
                tmpDrive1 = 0
              End If
              ' Drive attempts are taken out of the paint share and split between midrange (by
              ' tmpDrive1) and above-the-break. The above-the-break share absorbs them as the
              ' remainder of 100.
              .Rating_LocPaint = Int((((datPlayersData(0)("RAFGA") + datPlayersData(0)("ITPFGA") -
                datPlayersData(0)("DriveFGAPG")) / tmpBaseFGA)) * 100)
              .Rating_LocCorner = Int(((datPlayersData(0)("CORFGA") / tmpBaseFGA)) * 100)
              .Rating_LocMidrange = Int(((datPlayersData(0)("MIDFGA") + (datPlayersData(0)("DriveFGAPG") * tmpDrive1)) / tmpBaseFGA) * 100)
              .Rating_LocATB = 100 - .Rating_LocPaint - .Rating_LocCorner - .Rating_LocMidrange
              'retrieved success rate range
              .Rating_FGD = ModGlobals.RandomRange(Int(datPlayersData(0)("RAFGPct")) * 0.95, Int(datPlayersData(0)("RAFGPct")) * 1.05) 'paint percentage
              .Rating_FGI = ModGlobals.RandomRange(Int(datPlayersData(0)("ITPFGPct")) * 0.95, Int(datPlayersData(0)("ITPFGPct")) * 1.05) 'inside the paint percentage
              .Rating_FGJ = ModGlobals.RandomRange(Int(datPlayersData(0)("MIDFGPct")) * 0.95, Int(datPlayersData(0)("MIDFGPct")) * 1.05) 'midrange percentage
              .Rating_3COR = ModGlobals.RandomRange(Int(datPlayersData(0)("CORFGPct")) * 0.95, Int(datPlayersData(0)("CORFGPct")) * 1.05) 'corner 3 success rate
              .Rating_3ATB = ModGlobals.RandomRange(Int(datPlayersData(0)("ATBFGPct")) * 0.95, Int(datPlayersData(0)("ATBFGPct")) * 1.05) 'top of the key 3 success rate
            Else 'if the guy is not getting lots of minutes, use the base attributes and his minutes to set his base skills
              ' From here the baselines use the matched player's position, which can differ from
              ' this player's own Position.
              tmpPos = datPlayersData(0)("Position")

              ' The weight on the matched player's own rates grows with minutes, and the baseline
              ' covers the rest. 325 minutes gives 0.5 each, so a DunkRate of 20 against a
              ' baseline of 10 gives 15. With 0 minutes only the baseline counts.
              Dim tmpMinConv As Double = datPlayersData(0)("Mins") / 650

              Dim tmpBaseConv2 As Double = 1 - tmpMinConv
              .Rating_PrefDunk = Int(((datPlayersData(0)("DunkRate") * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "DunkRate") * tmpBaseConv2)))
              Dim tmpBaseDiff As Double = datPlayersData(0)("RAFGA") - datPlayersData(0)("DriveFGAPG")
              If tmpBaseDiff + datPlayersData(0)("ITPFGA") > 0 Then
                .Rating_PrefRA = Int((tmpBaseDiff / (tmpBaseDiff + datPlayersData(0)("ITPFGA"))) * 100)
              Else
                .Rating_PrefRA = 0
              End If
              'total field goal attempt composite
              Dim tmpBaseFGA As Double = ((datPlayersData(0)("RAFGA") + datPlayersData(0)("ITPFGA") +
                  datPlayersData(0)("MIDFGA") + datPlayersData(0)("CORFGA") + datPlayersData(0)("ATBFGA")) * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "FGA") * tmpBaseConv2)
              Dim tmpBaseFCT As Double = ((datPlayersData(0)("FrontCtTchPG") * ((5 - datPlayersData(0)("Position")) * 0.1 + 1)) +
                (datPlayersData(0)("APG") * 4)) * tmpMinConv + (modBaselines.GetBaseline(tmpPos, "FCT") * tmpBaseConv2)
              Dim tmpBase1 As Double = (datPlayersData(0)("CSPG") * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "CS") * tmpBaseConv2)
              tmpBaseFGA = tmpBaseFGA - tmpBase1
              .Rating_PrefCS = Int((tmpBase1 / tmpBaseFCT) * 100)
              tmpBase1 = (datPlayersData(0)("PUJPG") * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "PUJ") * tmpBaseConv2)
              tmpBaseFGA = tmpBaseFGA - tmpBase1
              .Rating_PrefPullUp = Int((tmpBase1 / tmpBaseFCT) * 100)
              tmpBase1 = (datPlayersData(0)("DrivePG") * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "Drive") * tmpBaseConv2)
              ' Drives are split 60 percent shots and 40 percent kick-outs. Only the 60 percent is
              ' taken out of the attempts that remain for post-ups.
              tmpBaseFGA = tmpBaseFGA - (tmpBase1 * 0.6)
              .Rating_PrefDriveKick = Int(((tmpBase1 * 0.4) / tmpBaseFCT) * 100)
              .Rating_PrefDriveShot = Int(((tmpBase1 * 0.6) / tmpBaseFCT) * 100)
              .Rating_PrefPostUp = Int(tmpBaseFGA / tmpBaseFCT * 100)
              .Rating_PrefPass = 100 - .Rating_PrefCS - .Rating_PrefDriveKick - .Rating_PrefDriveShot -
                .Rating_PrefPostUp - .Rating_PrefPullUp

              ' tmpBaseFGA was reduced by catch-and-shoot, pull-up and drive attempts above, so
              ' the full blended total is rebuilt before the location shares.
              tmpBaseFGA = ((datPlayersData(0)("RAFGA") + datPlayersData(0)("ITPFGA") +
                  datPlayersData(0)("MIDFGA") + datPlayersData(0)("CORFGA") +
                  datPlayersData(0)("ATBFGA")) * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "FGA") * tmpBaseConv2)

              tmpBase1 = ((datPlayersData(0)("ATBFGA") + (datPlayersData(0)("DrivePG") * 0.6)) * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "LocATB") * tmpBaseConv2)
              .Rating_LocATB = Int(tmpBase1 / tmpBaseFGA * 100)

              tmpBase1 = ((datPlayersData(0)("CORFGA")) * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "LocCOR") * tmpBaseConv2)
              .Rating_LocCorner = Int(tmpBase1 / tmpBaseFGA * 100)

              tmpBase1 = ((datPlayersData(0)("MIDFGA")) * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "LocMID") * tmpBaseConv2)
              .Rating_LocMidrange = Int(tmpBase1 / tmpBaseFGA * 100)

              ' Negative shares are raised to 0 first. If the three outside shares still exceed
              ' 100, above-the-break is cut so that paint is left at exactly 0 and never below.
              If .Rating_LocATB < 0 Then
                .Rating_LocATB = 0
              End If
              If .Rating_LocCorner < 0 Then
                .Rating_LocCorner = 0
              End If
              If .Rating_LocMidrange < 0 Then
                .Rating_LocMidrange = 0
              End If
              If (.Rating_LocATB + .Rating_LocCorner + .Rating_LocMidrange > 100) Then
                .Rating_LocATB = 100 - .Rating_LocCorner - .Rating_LocMidrange
              End If
              .Rating_LocPaint = 100 - .Rating_LocATB - .Rating_LocCorner - .Rating_LocMidrange

              Dim tmpBase2 As Double = (datPlayersData(0)("RAFGPct") * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "RA") * tmpBaseConv2)
              .Rating_FGD = Int(tmpBase2)
              tmpBase2 = (datPlayersData(0)("ITPFGPct") * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "ITP") * tmpBaseConv2)
              .Rating_FGI = Int(tmpBase2)
              tmpBase2 = (datPlayersData(0)("MIDFGPct") * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "MID") * tmpBaseConv2)
              .Rating_FGJ = Int(tmpBase2)
              tmpBase2 = (datPlayersData(0)("CORFGPct") * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "COR") * tmpBaseConv2)
              .Rating_3COR = Int(tmpBase2)
              tmpBase2 = (datPlayersData(0)("ATBFGPct") * tmpMinConv) + (modBaselines.GetBaseline(tmpPos, "ATB") * tmpBaseConv2)
              .Rating_3ATB = Int(tmpBase2)
            End If
            'determine where a player likes to pass it (1 - 5: 1 = inside out, 5 = outside in) and replace the shot with the pass on the locations they like to pass it
            Dim tmpBaseMin As Integer 'temp variable to be used in the arithmetic thing we are trying to make up for this switch in passes to locations preferences
            Dim tmpBasePass As Integer 'the guy's clock for passes
            Dim tmpBaseOther As Integer 'the guy's clock for other plays than pass or pull up jumper
            Dim tmpBase4 As Integer 'used to take number out of another number in boxes below
            ' The post-up share is rebuilt from the pass share and the paint share, replacing the
            ' PrefPostUp from either branch above. For PrefPass 40 and LocPaint 30: Int(12) + 1 =
            ' 13, so PrefPostUp becomes 87. The remaining 27 points of passing leave 73 for the
            ' four other preferences. PrefPass itself stays 40.
            tmpBaseMin = Int(((.Rating_PrefPass * .Rating_LocPaint) / 100)) + 1
            tmpBase4 = 100 - tmpBaseMin
            .Rating_PrefPostUp = tmpBase4
            tmpBaseMin = .Rating_PrefPass - tmpBaseMin
            tmpBaseOther = .Rating_PrefDriveKick + .Rating_PrefDriveShot + .Rating_PrefCS +
                  .Rating_PrefPullUp
            tmpBase4 = 100 - tmpBaseMin
            If tmpBaseOther > 0 Then
              ' Each of the four non-pass preferences keeps its proportion of their old total,
              ' rescaled so together they come to about tmpBase4. Int truncation can leave the sum
              ' a point or two short.
              .Rating_PrefDriveKick = Int((.Rating_PrefDriveKick / tmpBaseOther) * tmpBase4)
              .Rating_PrefDriveShot = Int((.Rating_PrefDriveShot / tmpBaseOther) * tmpBase4)
              .Rating_PrefCS = Int((.Rating_PrefCS / tmpBaseOther) * tmpBase4)
              .Rating_PrefPullUp = Int((.Rating_PrefPullUp / tmpBaseOther) * tmpBase4)
              .Rating_PrefPass = .Rating_PrefPass
            Else
              .Rating_PrefDriveKick = 0
              .Rating_PrefDriveShot = 0
              .Rating_PrefCS = 0
              .Rating_PrefPullUp = 0
              .Rating_PrefPass = .Rating_PrefPass
            End If
            'so no one can be a post up guy that doesn't have a lot of inside shot chances, starting point for guards should be around
            'the equivalent of the 35th percentile in the post for the paint shots
            If .Position = 1 Or (.Position = 2 And .Rating_Handling >= 50) Or (.Position = 3 And .Rating_Handling >= 65) _
              Or (.Position = 4 And .Rating_Handling >= 75) Then
              .DepthPG = True
            Else
              .DepthPG = False
            End If

            ' Players at positions 1 or 3 can also play SG when they are 72 to 80 inches tall,
            ' have Handling of at least 50 and take at least 5 percent of shots from three.
            If .Position = 2 Or ((.Rating_Handling >= 50) And (.Height > 71 And .Height < 81) And (.Rating_LocCorner + .Rating_LocATB >= 5) And .Position < 4) Then
              .DepthSG = True
            Else
              .DepthSG = False
            End If

            ' And binds tighter than Or in VB, so the 235-pound limit applies only to the second
            ' alternative, and a listed position-3 player is always SF-eligible. In exhibition
            ' games every position 2 to 4 player has Handling of at least 45 (61, 56 or 49), so
            ' any of them over 75 inches and at most 235 pounds also qualifies.
            If .Position = 3 Or (.Height > 75 And ((.Rating_Handling >= 45) Or (.Rating_LocMidrange + .Rating_LocCorner + .Rating_LocATB >= 45)) And .Position > 1 And .Position < 5) And .Weight <= 235 Then
              .DepthSF = True
            Else
              .DepthSF = False
            End If

            ' Forwards and centers over 78 inches weighing 205 to 240 pounds can also play PF.
            If .Position = 4 Or (.Height > 78 And .Weight >= 205 And .Weight <= 240 And .Position > 2) Then
              .DepthPF = True
            Else
              .DepthPF = False
            End If

            ' Position 4 players over 81 inches and at least 220 pounds can also play C.
            If .Position = 5 Or (.Height > 81 And .Weight >= 220 And .Position > 3) Then
              .DepthC = True
            Else
              .DepthC = False
            End If

            .Rating_Endurance = 100

            .Rating_CurrentEnergy = 100 'set startgin energy to the max rating of endurance
            .Rating_MaxHealth = 100 'set the Max Health to 100 at the beginning of a game

            .InjuryID = 0
            .TimeInjured = 0
            .DayInjured = 0
            .TotalInjury = 0 'injury cure time
            .Today = 0 'current day
            .SubOut = 75 'House substitution threshold
            .IsOutOfGame = False 'is player either injured badly or minutes shouldn't have come into a game based on his limit (!playing)
            .Ejected = False 'was the player tossed from the game?
            .Doubled = 0 'is the player "double teamed"?  (Can't receive ball again)
            ' Looks for first_last.png, then first_last.jpg, both lower-cased and trimmed. Dir
            ' returns an empty string when a file is missing, and the default photo is used when
            ' neither exists.
            If Dir(My.Application.Info.DirectoryPath & "/graphics/players/" & Trim(LCase(mPlayers(j, i).FirstName)) & "_" & Trim(LCase(mPlayers(j, i).LastName)) & ".png") = "" And Dir(My.Application.Info.DirectoryPath & "/graphics/players/" & Trim(LCase(mPlayers(j, i).FirstName)) & "_" & Trim(LCase(mPlayers(j, i).LastName)) & ".jpg") = "" Then
              .Photo = My.Application.Info.DirectoryPath & "/graphics/players/default.png"
            ElseIf Dir(My.Application.Info.DirectoryPath & "/graphics/players/" & Trim(LCase(mPlayers(j, i).FirstName)) & "_" & Trim(LCase(mPlayers(j, i).LastName)) & ".png") = "" Then
              .Photo = My.Application.Info.DirectoryPath & "/graphics/players/" & Trim(LCase(mPlayers(j, i).FirstName)) & "_" & Trim(LCase(mPlayers(j, i).LastName)) & ".jpg"
            Else
              .Photo = My.Application.Info.DirectoryPath & "/graphics/players/" & Trim(LCase(mPlayers(j, i).FirstName)) & "_" & Trim(LCase(mPlayers(j, i).LastName)) & ".png"
            End If
          End With
          With mStats(j, i)
            .Initialize()
            .PlayerID = mPlayers(j, i).PlayerID
            .SeasonID = 0
            .GamesPlayedIn = 0
            .GamesStarted = 0
            .SecondsPlayed = 0
            .FGA = 0 'sum of field goal attempts
            .FGM = 0 'sum of field goal made
            .FTA = 0 'sum of free throw attempts
            .FTM = 0 'sum of free throw made
            .FGA3 = 0 'sum of three point field goal attempts
            .FGM3 = 0 'sum of three point field goals made
            .Points = 0 'sum of points (2*FGM + 1*FTM + 3*FGM3)
            .Assists = 0 'sum of assists
            .ORebs = 0 'sum of offensive rebounds
            .DRebs = 0 'sum of defensive rebounds
            .Steals = 0 'sum of steals
            .Blocks = 0 'sum of blocks
            .Turnovers = 0 'sum of turnovers
            .Fouls = 0 'sum of fouls
            .Touches = 0 'sum of touches
            .OnFloor = 0 'sum of OnFloor seconds (plus/minus stat)
            .OffFloor = 0 'sum of OffFloor seconds (plus/minus stat)
            .DrivesFaced = 0 'number of penetrations by ball handler (after game)
            .DrivesStopped = 0 'number that result in blocks, steals, loose ball fouls, charging fouls or travelling calls  (after game)
            .ShotsFaced = 0 'number of jump shots faced by a defender (after game)
            .PointsAllowed = 0
            .TOForced = 0
            .Charges = 0
            .Techs = 0
            'this byte for GUI stuff
            For k = 1 To 16
              .FGLocA(k) = 0 'locations of field goals attempted
              .FGLocM(k) = 0 'locations of field goals made
            Next
          End With

        Next i
        'this byte for GUI stuff
      Next j
      'this byte for GUI stuff
      For j = 0 To 1
        If j = 0 Then
          tmpJerseyEnergyModifier = 1.01
        Else
          tmpJerseyEnergyModifier = 0.985
        End If
        For i = 1 To 12
          With mPlayers(j, i)
            'early on-the energy bar measure
            .Motivation = 100
            .Rhythm = 0
            InitialEnergy = 100
            ' Int truncates, so a home rating under 100 comes out unchanged (70 × 1.01 = 70.7
            ' gives 70). The visitor always drops: 60 gives 59.1, so 59, and 70 gives 68.95, so
            ' 68.
            .Rating_FGD = Int(.Rating_FGD * tmpJerseyEnergyModifier)
            .Rating_FGI = Int(.Rating_FGI * tmpJerseyEnergyModifier)
            .Rating_FGJ = Int(.Rating_FGJ * tmpJerseyEnergyModifier)
            .Rating_FT = Int(.Rating_FT * tmpJerseyEnergyModifier)
            .Rating_3COR = Int(.Rating_3COR * tmpJerseyEnergyModifier)
            .Rating_3ATB = Int(.Rating_3ATB * tmpJerseyEnergyModifier)
            .Rating_Scoring = Int(((.Rating_Scoring * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * InitialEnergy) / 100)
            .Rating_Passing = Int(((.Rating_Passing * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * InitialEnergy) / 100)
            .Rating_Handling = Int(((.Rating_Handling * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * InitialEnergy) / 100)
            .Rating_OReb = Int(((.Rating_OReb * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * InitialEnergy) / 100)
            .Rating_DReb = Int(((.Rating_DReb * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * InitialEnergy) / 100)
            .Rating_Block = Int(((.Rating_Block * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * InitialEnergy) / 100)
            .Rating_Steal = Int(((.Rating_Steal * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * InitialEnergy) / 100)
            .Rating_Discipline = Int(((.Rating_Discipline * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * InitialEnergy) / 100)
            .Rating_Defender = Int(((.Rating_Defender * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * InitialEnergy) / 100)
            .Rating_IQ = Int(((.Rating_IQ * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * InitialEnergy) / 100)
          End With
        Next i
      Next j
      ' Runs after every exhibition rating is final and before the starter lookup, which reads
      ' mTeam.DepthChart.
      SetupDepthChart()

    Else
      ' Types 0 and 100 never reach here. Types below 5 and 7 or above load league teams, 5 loads
      ' playoff teams and 6 loads summer-league teams.
      If ModGlobals.GamePlayType < 5 Or ModGlobals.GamePlayType >= 7 Then 'Regular season
        For j = 0 To 1
          With mTeam(j) 'this is the TEAM, so TEAM stuff is here
            'initializes team stuff at the beginning
            .Initialize()
            'names
            .CityName = ModGlobals.TeamList.Item(.TeamID).GetCityName
            .TeamName = ModGlobals.TeamList.Item(.TeamID).GetTeamName
            .Arena = ModGlobals.TeamList.Item(.TeamID).GetArena
            .TeamAbbrev = ModGlobals.TeamList.Item(.TeamID).GetTeamAbbrev
            .Capacity = ModGlobals.TeamList.Item(.TeamID).Capacity
            .NumSuites = ModGlobals.TeamList.Item(.TeamID).ExecutiveSeats
            .CityFans = ModGlobals.TeamList.Item(.TeamID).TeamFansPct
            .GamesPlayed = ModGlobals.TeamList.Item(.TeamID).GamesPlayed
            .TotalAttendance = ModGlobals.TeamList.Item(.TeamID).TotalAttend
            .TeamWins = ModGlobals.TeamList.Item(.TeamID).TeamWins
            .TeamLosses = ModGlobals.TeamList.Item(.TeamID).TeamLosses
            .NumPlayers = ModGlobals.TeamList.Item(.TeamID).NumPlayers
            .Depth_C1 = ModGlobals.TeamList.Item(.TeamID).GetDepthChart(5)
            .Depth_PF1 = ModGlobals.TeamList.Item(.TeamID).GetDepthChart(4)
            .Depth_SF1 = ModGlobals.TeamList.Item(.TeamID).GetDepthChart(3)
            .Depth_SG1 = ModGlobals.TeamList.Item(.TeamID).GetDepthChart(2)
            .Depth_PG1 = ModGlobals.TeamList.Item(.TeamID).GetDepthChart(1)
            For i = 6 To 12
              .Depth_Bench(i - 5) = ModGlobals.TeamList.Item(.TeamID).GetDepthChart(i)
            Next i
            .UseCoachSetting = ModGlobals.TeamList.Item(.TeamID).UseCoachSetting
            If j = 0 Then
              If HomeJersey = 0 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetHomeJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).HomeNoColor
              ElseIf HomeJersey = 1 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAwayJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).AwayNoColor
              ElseIf HomeJersey = 2 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAltJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).AltNoColor
              End If
            Else
              If VisitorJersey = 0 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetHomeJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).HomeNoColor
              ElseIf VisitorJersey = 1 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAwayJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).AwayNoColor
              ElseIf VisitorJersey = 2 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAltJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).AltNoColor
              End If
            End If
            .PrimeColor = ModGlobals.TeamList.Item(.TeamID).PrimeColor
            .SecondColor = ModGlobals.TeamList.Item(.TeamID).SecondColor
            .LogoPath = ModGlobals.TeamList.Item(.TeamID).GetLogoPath
            'matrix of which players are designated (on the PG line) to guard the opposition at certain positions
            For i = 1 To 5
              For k = 1 To 26
                .SubMatrix(i, k) = ModGlobals.TeamList.Item(.TeamID).GetSubMatrix(i, k)
              Next k
            Next i
            'this byte for team off/def ratings
            .TeamDefense = 0
            .TeamOffense = 0
            'this byte for team #s
            'Addendeum-add in secondChancePoints, fastBreakPoints and pointsInPaint
            .PointsInPaint = 0
            .SecondChancePoints = 0
            .FastBreakPoints = 0
            .BiggestLead = 0
            .IntFoul = 0
            .ShootThrees = 0
            .LastShot = 0
            .TwoForOne = 0
            .LastDefense = 0
            'get rid of the denominator of defense in the screen (!)

            'this byte for defensive alignments
            .OffStrat = ModGlobals.TeamList.Item(.TeamID).OffStrat
            .M2MStrat = ModGlobals.TeamList.Item(.TeamID).DefM2MStrat
            For i = 1 To 5
              .DefDepth(i) = ModGlobals.TeamList.Item(.TeamID).GetDefDepth(i)
              .DefAssign(i) = ModGlobals.TeamList.Item(.TeamID).GetDefAssign(i)
              .DefMatchup(i) = ModGlobals.TeamList.Item(.TeamID).GetDefMatchup(i)
            Next i
            'Initialize lineups (moved from CheckForSubs so that 3PT Shootout and FT Shootout can have their own lineups)
            'Can have maximum of 5 players per Lineup (#1 is normal lineup)
            For i = 1 To 5
              For k = 1 To 500
                .LineupCombo(i, k) = ModGlobals.TeamStatsList.Item(.TeamID).GetLineupCombo(i, k)
              Next k
            Next i
            For i = 1 To 22
              For k = 1 To 500
                .LineupStat(i, k) = 0
              Next k
            Next i
            'INITIALIZE STUFF FOR PBP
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
        Next j
      ElseIf ModGlobals.GamePlayType = 5 Then 'Playoffs
        For j = 0 To 1
          With mTeam(j) 'this is the TEAM, so TEAM stuff is here
            'initializes team stuff at the beginning
            .Initialize()
            'names
            .CityName = ModGlobals.TeamList.Item(.TeamID).GetCityName
            .TeamName = ModGlobals.TeamList.Item(.TeamID).GetTeamName
            .TeamAbbrev = ModGlobals.TeamList.Item(.TeamID).GetTeamAbbrev
            .Arena = ModGlobals.TeamList.Item(.TeamID).GetArena
            .Capacity = ModGlobals.TeamList.Item(.TeamID).Capacity
            .NumSuites = ModGlobals.TeamList.Item(.TeamID).ExecutiveSeats
            .CityFans = ModGlobals.TeamList.Item(.TeamID).TeamFansPct
            .GamesPlayed = ModGlobals.TeamList.Item(.TeamID).GamesPlayed
            .TotalAttendance = ModGlobals.TeamList.Item(.TeamID).TotalAttend
            .TeamWins = ModGlobals.TeamList.Item(.TeamID).TeamWins
            .TeamLosses = ModGlobals.TeamList.Item(.TeamID).TeamLosses
            .NumPlayers = ModGlobals.TeamList.Item(.TeamID).NumPlayers
            ' Playoff teams take their depth chart and substitution matrix from SummerTeamList,
            ' and everything else from TeamList.
            .Depth_C1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(5)
            .Depth_PF1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(4)
            .Depth_SF1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(3)
            .Depth_SG1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(2)
            .Depth_PG1 = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(1)
            For i = 6 To 12
              .Depth_Bench(i - 5) = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(i)
            Next i
            .UseCoachSetting = ModGlobals.TeamList.Item(.TeamID).UseCoachSetting
            If j = 0 Then
              If HomeJersey = 0 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetHomeJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).HomeNoColor
              ElseIf HomeJersey = 1 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAwayJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).AwayNoColor
              ElseIf HomeJersey = 2 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAltJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).AltNoColor
              End If
            Else
              If VisitorJersey = 0 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetHomeJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).HomeNoColor
              ElseIf VisitorJersey = 1 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAwayJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).AwayNoColor
              ElseIf VisitorJersey = 2 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAltJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).AltNoColor
              End If
            End If
            .PrimeColor = ModGlobals.TeamList.Item(.TeamID).PrimeColor
            .SecondColor = ModGlobals.TeamList.Item(.TeamID).SecondColor
            .LogoPath = ModGlobals.TeamList.Item(.TeamID).GetLogoPath
            'matrix of which players are designated (on the PG line) to guard the opposition at certain positions
            For i = 1 To 5
              For k = 1 To 26
                .SubMatrix(i, k) = ModGlobals.SummerTeamList.Item(.TeamID).GetSubMatrix(i, k)
              Next k
            Next i
            'this byte for team off/def ratings
            .TeamDefense = 0
            .TeamOffense = 0
            'this byte for team #s
            'Addendeum-add in secondChancePoints, fastBreakPoints and pointsInPaint
            .PointsInPaint = 0
            .SecondChancePoints = 0
            .FastBreakPoints = 0
            .BiggestLead = 0
            .IntFoul = 0
            .ShootThrees = 0
            .LastShot = 0
            .TwoForOne = 0
            .LastDefense = 0
            'get rid of the denominator of defense in the screen (!)

            'this byte for defensive alignments
            .OffStrat = ModGlobals.TeamList.Item(.TeamID).OffStrat
            .M2MStrat = ModGlobals.TeamList.Item(.TeamID).DefM2MStrat
            ' Playoff and summer-league teams start with empty defensive assignments, unlike the
            ' regular-season branch, which copies them.
            For i = 1 To 5
              .DefDepth(i) = 0
              .DefAssign(i) = 0
              .DefMatchup(i) = 0
            Next i
          End With
        Next j
      ElseIf ModGlobals.GamePlayType = 6 Then 'Summer League
        For j = 0 To 1
          With mTeam(j)
            'initializes team stuff at the beginning
            .Initialize()
            'names
            .CityName = ModGlobals.SummerTeamList.Item(.TeamID).GetCityName
            .TeamName = ModGlobals.SummerTeamList.Item(.TeamID).GetTeamName
            .TeamAbbrev = ModGlobals.SummerTeamList.Item(.TeamID).GetTeamAbbrev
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
            For i = 6 To 12
              .Depth_Bench(i - 5) = ModGlobals.SummerTeamList.Item(.TeamID).GetDepthChart(i)
            Next i
            ' Summer-league teams always use the coach's settings and the default offensive and
            ' man-to-man strategies.
            .UseCoachSetting = True
            If j = 0 Then
              If HomeJersey = 0 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetHomeJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).HomeNoColor
              ElseIf HomeJersey = 1 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAwayJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).AwayNoColor
              ElseIf HomeJersey = 2 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAltJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).AltNoColor
              End If
            Else
              If VisitorJersey = 0 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetHomeJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).HomeNoColor
              ElseIf VisitorJersey = 1 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAwayJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).AwayNoColor
              ElseIf VisitorJersey = 2 Then
                .JerseyPath = ModGlobals.TeamList.Item(.TeamID).GetAltJerseyPath
                .NumberColor = ModGlobals.TeamList.Item(.TeamID).AltNoColor
              End If
            End If
            .PrimeColor = ModGlobals.SummerTeamList.Item(.TeamID).PrimeColor
            .SecondColor = ModGlobals.SummerTeamList.Item(.TeamID).SecondColor
            .LogoPath = ModGlobals.SummerTeamList.Item(.TeamID).GetLogoPath
            'matrix of which players are designated (on the PG line) to guard the opposition at certain positions
            For i = 1 To 5
              For k = 1 To 26
                .SubMatrix(i, k) = ModGlobals.SummerTeamList.Item(.TeamID).GetSubMatrix(i, k)
              Next k
            Next i
            'this byte for team off/def ratings
            .TeamDefense = 0
            .TeamOffense = 0
            'this byte for team #s
            'Addendeum-add in secondChancePoints, fastBreakPoints and pointsInPaint
            .PointsInPaint = 0
            .SecondChancePoints = 0
            .FastBreakPoints = 0
            .BiggestLead = 0
            .IntFoul = 0
            .ShootThrees = 0
            .LastShot = 0
            .TwoForOne = 0
            .LastDefense = 0
            'get rid of the denominator of defense in the screen (!)

            'this byte for defensive alignments
            .OffStrat = 1
            .M2MStrat = 1
            For i = 1 To 5
              .DefDepth(i) = 0
              .DefAssign(i) = 0
              .DefMatchup(i) = 0
            Next i
          End With
        Next j
      End If
      mCoach(0).TeamID = HomeID
      mCoach(1).TeamID = VisitorID
      For j = 0 To 1
        With mCoach(j)
          ' Every non-exhibition mode reads the coach through TeamList and NonPlayerList.
          .CoachName = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).GetFirstName _
          & " " & ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).GetLastName 'get the coach's name
          .Strategy = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).GetStrategy(1)
          ' Personality drives two values: 3 gives CoachAttitude 2 and Temper 8.
          .CoachAttitude = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).Personality - 1
          'set up the strategy multiplier (for winning games)
          If .Strategy >= 90 Then
            .StrategyAddition = 2
          ElseIf .Strategy >= 80 Then
            .StrategyAddition = 1
          Else
            .StrategyAddition = 0
          End If
          .CoachPhoto = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).GetNonPlayerPhoto
          .Temper = 11 - ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).Personality
          ' The tactical settings come from the head coach when the team uses coach settings,
          ' otherwise from the team's GM record.
          If mTeam(j).UseCoachSetting Then 'is this one using the coach's settings?
            .CrashDefReb = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).CrashDefReb
            .CrashOffReb = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).CrashOffReb
            .DefIntensity = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).DefIntesity
            .FullCtD = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).FullCtD
            .OffPace = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).OffPace
            .ZoneD = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).ZoneD
          Else 'get the GM settings for the team
            .CrashDefReb = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GMID).CrashDefReb
            .CrashOffReb = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GMID).CrashOffReb
            .DefIntensity = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GMID).DefIntesity
            .FullCtD = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GMID).FullCtD
            .OffPace = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GMID).OffPace
            .ZoneD = ModGlobals.NonPlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GMID).ZoneD
          End If
        End With
      Next j
      For j = 0 To 1 'this block is for both teams
        For i = 1 To 12 'this block is for all 12 players on both of the teams
          ' Only types 5 and 6 reach the Else branch, so playoff rosters also load from
          ' SummerTeamList, matching the playoff depth chart read above.
          If ModGlobals.GamePlayType < 5 Or ModGlobals.GamePlayType >= 7 Then 'regular season
            'based on SIMULATED PLAYER json id#---------
            If ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i) > 0 Then
              With mPlayers(j, i)
                'This handles all of the precept PLAYER things
                .PlayerID = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).PlayerID
                .FirstName = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFirstName
                .LastName = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLastName
                .PlayerName = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFirstName & " " & ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLastName
                .Age = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Age
                If ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).TeamID <= 64 Then
                  .Experience = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetExperience(1)
                Else
                  .Experience = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetExperience(2)
                End If
                .Position = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Position
                .JerseyNumber = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).JerseyNum
                .DisplayHeight = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetDisplayHeight
                .Height = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Height
                .Weight = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Weight
                ' Weighted 65/25/10. AttitudeT 80, AttitudeC 60 and AttitudeO 40 give 52 + 15 + 4
                ' = 71.
                .Attitude = Int(((ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).AttitudeT * 0.65) + (ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).AttitudeC * 0.25) + (ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).AttitudeO * 0.1)))
                .Motivation = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Motivation
                .Rhythm = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Rhythm
                .Consistency = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Consistency
                .DepthPG = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DepthPG
                .DepthSG = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DepthSG
                .DepthSF = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DepthSF
                .DepthPF = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DepthPF
                .DepthC = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DepthC
                .Durability = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Durability
                .Rating_PrefDunk = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DunkRate
                .Rating_PrefRA = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).RARate
                .Rating_LocATB = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLocATB(2)
                .Rating_LocCorner = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLocCorner(2)
                .Rating_LocMidrange = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLocMidrange(2)
                .Rating_LocPaint = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLocPaint(2)
                'enacts the 3 point factor modified percentages (based on selection factor)/------------------------------------------
                'round down your 3 point attempts for either corner and top of the key, and if you do, add them back into the mid-range
                'base factor should be 33% or so
                Dim tmpBase1 As Integer = 0
                ' ThreeFactor moves part of each three-point share into midrange. At 80, an ATB
                ' share of 25 becomes 20 and midrange gains 5, so the four location shares keep
                ' the same total. At 100 nothing moves.
                tmpBase1 = Int(.Rating_LocATB * (ThreeFactor / 100))
                .Rating_LocMidrange = .Rating_LocMidrange + (.Rating_LocATB - tmpBase1)
                .Rating_LocATB = tmpBase1
                '-------
                tmpBase1 = Int(.Rating_LocCorner * (ThreeFactor / 100))
                .Rating_LocMidrange = .Rating_LocMidrange + (.Rating_LocCorner - tmpBase1)
                .Rating_LocCorner = tmpBase1
                '------------------------------------------------------------------prefpostup creation
                Dim tmpBaseMin As Integer 'temp variable to be used in the arithmetic thing we are trying to make up for this switch in passes to locations preferences
                Dim tmpBasePass As Integer 'the guy's clock for passes
                Dim tmpBaseOther As Integer 'the guy's clock for other plays than pass or pull up jumper
                Dim tmpBase4 As Integer 'used to take number out of another number in boxes below
                tmpBaseMin = Int(((ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefPass(2) * ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLocPaint(2)) / 100)) + 1
                tmpBase4 = 100 - tmpBaseMin
                .Rating_PrefPostUp = tmpBase4
                tmpBaseMin = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefPass(2) - tmpBaseMin
                tmpBaseOther = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefDriveKick(2) +
                     ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefDriveShot(2) +
                     ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefCS(2) +
                     ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefPullUp(2)
                tmpBase4 = 100 - tmpBaseMin
                If tmpBaseOther > 0 Then
                  .Rating_PrefDriveKick = Int((ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefDriveKick(2) / tmpBaseOther) * tmpBase4)
                  .Rating_PrefDriveShot = Int((ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefDriveShot(2) / tmpBaseOther) * tmpBase4)
                  .Rating_PrefCS = Int((ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefCS(2) / tmpBaseOther) * tmpBase4)
                  .Rating_PrefPullUp = Int((ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefPullUp(2) / tmpBaseOther) * tmpBase4)
                  .Rating_PrefPass = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefPass(2)
                Else
                  .Rating_PrefDriveKick = 0
                  .Rating_PrefDriveShot = 0
                  .Rating_PrefCS = 0
                  .Rating_PrefPullUp = 0
                  .Rating_PrefPass = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefPass(2)
                End If

                .Rating_FGD = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFG_RA(1)
                .Rating_FGI = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFG_ITP(1)
                .Rating_FGJ = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFG_MID(1)
                ' FT gets a spread of two points either way before the 99 cap below.
                .Rating_FT = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFT(1) + ModGlobals.RandomRange(0, 4) - 2
                ' The floor is random, not a clamp. A 41 can be lifted as high as 64 while a
                ' player at exactly 42 keeps 42, so the order of weak shooters can change from
                ' game to game.
                If .Rating_FGD < 42 Then
                  .Rating_FGD = ModGlobals.RandomRange(42, 64) 'prevents mediocre guys from being unable to shoot hard layups (AI guys only)
                End If
                If .Rating_FGI < 27 Then
                  .Rating_FGI = ModGlobals.RandomRange(27, 44) 'prevents mediocre guys from being unable to shoot soft jumpers (AI guys only)
                End If
                If .Rating_FGJ < 26 Then
                  .Rating_FGJ = ModGlobals.RandomRange(26, 42) 'prevents mediocre guys from not being able to hit 3s
                End If
                If .Rating_FT >= 100 Then
                  .Rating_FT = 99 'can't shoot 100% ever, need a cap there
                End If
                .Rating_3COR = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFG_COR(1)
                .Rating_3ATB = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFG_ATB(1)
                .Rating_Scoring = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetScoring(1)
                .Rating_Passing = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPassing(1)
                .Rating_Handling = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetHandling(1)
                .Rating_OReb = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetOReb(1)
                .Rating_DReb = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetDReb(1)
                .Rating_Block = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetBlock(1)
                .Rating_Steal = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetSteal(1)
                .Rating_Discipline = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetDiscipline(1)
                .Rating_DrawFoul = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetDrawFoul(1)
                .Rating_Endurance = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Endurance
                .Rating_IQ = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetBballIQ(1)
                .Rating_Defender = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetDefender(1)

                If ModGlobals.GamePlayType = 0 Then 'exhibition
                  .Rating_CurrentEnergy = 100 'set startgin energy to the max rating of endurance
                  .Rating_MaxHealth = 100 'set the Max Health to 100 at the beginning of a game
                Else
                  ' League players start at their stored EnduranceMax, not full energy.
                  .Rating_CurrentEnergy = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).EnduranceMax
                  .Rating_MaxHealth = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).EnduranceMax
                End If

                .InjuryID = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).InjuryID
                .TimeInjured = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).TimeInjured
                .DayInjured = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DayInjured
                .TotalInjury = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).InjuryLength 'injury cure time
                .Today = ModGlobals.League.GameDate 'get current day
                .SubOut = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).SubOut
                ' Injury codes 1 and 2 still play at reduced ratings. Any higher code keeps the
                ' player out.
                If ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).InjuryID > 0 Then
                  If ModGlobals.InjuryList.Item(ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).InjuryID).InjuryCode > 2 Then
                    .IsOutOfGame = True
                  Else
                    .IsOutOfGame = False
                  End If
                Else
                  .IsOutOfGame = False
                End If
                .Ejected = False 'was the player tossed from the game?
                .Doubled = 0 'is the player "double teamed"?  (Can't receive ball again)
                .Photo = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPhoto
              End With
            Else
              mPlayers(j, i).PlayerID = 0
              mPlayers(j, i).IsOutOfGame = True
            End If
          Else
            'for summer league pickup games
            If ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i) > 0 Then
              With mPlayers(j, i)
                'Declare player variables = player object
                'this sub is just to load their stuff into mPlayers(), never stuff IN the player object
                .PlayerID = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).PlayerID
                .FirstName = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFirstName
                .LastName = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLastName
                .PlayerName = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFirstName & " " & ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLastName
                .Age = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Age
                .Experience = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetExperience(1)
                .Position = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Position
                .JerseyNumber = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).JerseyNum
                .DisplayHeight = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetDisplayHeight
                .Height = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Height
                .Weight = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Weight
                .Motivation = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Motivation
                .Rhythm = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Rhythm
                .Consistency = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Consistency
                .DepthPG = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DepthPG
                .DepthSG = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DepthSG
                .DepthSF = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DepthSF
                .DepthPF = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DepthPF
                .DepthC = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DepthC
                .Durability = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Durability
                .Rating_PrefDunk = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DunkRate
                .Rating_PrefRA = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).RARate
                .Rating_LocATB = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLocATB(2)
                .Rating_LocCorner = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLocCorner(2)
                .Rating_LocMidrange = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLocMidrange(2)
                .Rating_LocPaint = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLocPaint(2)
                Dim tmpBase1 As Integer = 0
                tmpBase1 = Int(.Rating_LocATB * (ThreeFactor / 100))
                .Rating_LocMidrange = .Rating_LocMidrange + (.Rating_LocATB - tmpBase1)
                .Rating_LocATB = tmpBase1
                '-------
                tmpBase1 = Int(.Rating_LocCorner * (ThreeFactor / 100))
                .Rating_LocMidrange = .Rating_LocMidrange + (.Rating_LocCorner - tmpBase1)
                .Rating_LocCorner = tmpBase1
                '------------------------------------------------------------------prefpostup creation
                Dim tmpBaseMin As Integer 'temp variable to be used in the arithmetic thing we are trying to make up for this switch in passes to locations preferences
                Dim tmpBasePass As Integer 'the guy's clock for passes
                Dim tmpBaseOther As Integer 'the guy's clock for other plays than pass or pull up jumper
                Dim tmpBase4 As Integer 'used to take number out of another number in boxes below
                tmpBaseMin = Int(((ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefPass(2) * ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetLocPaint(2)) / 100)) + 1
                tmpBase4 = 100 - tmpBaseMin
                .Rating_PrefPostUp = tmpBase4
                tmpBaseMin = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefPass(2) - tmpBaseMin
                tmpBaseOther = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefDriveKick(2) +
                       ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefDriveShot(2) +
                       ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefCS(2) +
                       ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefPullUp(2)
                tmpBase4 = 100 - tmpBaseMin
                If tmpBaseOther > 0 Then
                  .Rating_PrefDriveKick = Int((ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefDriveKick(2) / tmpBaseOther) * tmpBase4)
                  .Rating_PrefDriveShot = Int((ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefDriveShot(2) / tmpBaseOther) * tmpBase4)
                  .Rating_PrefCS = Int((ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefCS(2) / tmpBaseOther) * tmpBase4)
                  .Rating_PrefPullUp = Int((ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefPullUp(2) / tmpBaseOther) * tmpBase4)
                  .Rating_PrefPass = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefPass(2)
                Else
                  .Rating_PrefDriveKick = 0
                  .Rating_PrefDriveShot = 0
                  .Rating_PrefCS = 0
                  .Rating_PrefPullUp = 0
                  .Rating_PrefPass = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPrefPass(2)
                End If

                .Rating_FGD = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFG_RA(1)
                .Rating_FGI = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFG_ITP(1)
                .Rating_FGJ = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFG_MID(1)
                .Rating_FT = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFT(1) + ModGlobals.RandomRange(0, 4) - 2
                If .Rating_FGD < 42 Then
                  .Rating_FGD = ModGlobals.RandomRange(42, 64) 'prevents mediocre guys from being unable to shoot hard layups (AI guys only)
                End If
                If .Rating_FGI < 27 Then
                  .Rating_FGI = ModGlobals.RandomRange(27, 44) 'prevents mediocre guys from being unable to shoot soft jumpers (AI guys only)
                End If
                If .Rating_FGJ < 26 Then
                  .Rating_FGJ = ModGlobals.RandomRange(26, 42) 'prevents mediocre guys from not being able to hit 3s
                End If
                If .Rating_FT >= 100 Then
                  .Rating_FT = 99 'can't shoot 100% ever, need a cap there
                End If
                .Rating_3COR = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFG_COR(1)
                .Rating_3ATB = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetFG_ATB(1)
                .Rating_Scoring = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetScoring(1)
                .Rating_Passing = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPassing(1)
                .Rating_Handling = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetHandling(1)
                .Rating_OReb = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetOReb(1)
                .Rating_DReb = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetDReb(1)
                .Rating_Block = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetBlock(1)
                .Rating_Steal = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetSteal(1)
                .Rating_Discipline = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetDiscipline(1)
                .Rating_DrawFoul = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetDrawFoul(1)
                .Rating_Endurance = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Endurance
                .Rating_IQ = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetBballIQ(1)
                .Rating_Defender = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetDefender(1)

                .Rating_CurrentEnergy = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).EnduranceMax
                .Rating_MaxHealth = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).EnduranceMax
                .InjuryID = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).InjuryID
                .TimeInjured = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).TimeInjured
                .DayInjured = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).DayInjured
                .TotalInjury = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).InjuryLength 'injury cure time
                .Today = ModGlobals.League.GameDate 'get current day
                .SubOut = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).SubOut
                If ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).InjuryID > 0 Then
                  If ModGlobals.InjuryList.Item(ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).InjuryID).InjuryCode > 2 Then
                    .IsOutOfGame = True
                  Else
                    .IsOutOfGame = False
                  End If
                Else
                  .IsOutOfGame = False
                End If

                .Ejected = False 'was the player tossed from the game?
                .Doubled = 0 'is the player "double teamed"?  (Can't receive ball again)
                .Photo = ModGlobals.PlayerList.Item(ModGlobals.SummerTeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).GetPhoto
              End With
            Else
              mPlayers(j, i).PlayerID = 0
              mPlayers(j, i).IsOutOfGame = True
            End If
          End If
          With mStats(j, i)
            .Initialize()
            .PlayerID = mPlayers(j, i).PlayerID
            .SeasonID = 0
            .GamesPlayedIn = 0
            .GamesStarted = 0
            .SecondsPlayed = 0
            .FGA = 0 'sum of field goal attempts
            .FGM = 0 'sum of field goal made
            .FTA = 0 'sum of free throw attempts
            .FTM = 0 'sum of free throw made
            .FGA3 = 0 'sum of three point field goal attempts
            .FGM3 = 0 'sum of three point field goals made
            .Points = 0 'sum of points (2*FGM + 1*FTM + 3*FGM3)
            .Assists = 0 'sum of assists
            .ORebs = 0 'sum of offensive rebounds
            .DRebs = 0 'sum of defensive rebounds
            .Steals = 0 'sum of steals
            .Blocks = 0 'sum of blocks
            .Turnovers = 0 'sum of turnovers
            .Fouls = 0 'sum of fouls
            .Touches = 0 'sum of touches
            .OnFloor = 0 'sum of OnFloor seconds (plus/minus stat)
            .OffFloor = 0 'sum of OffFloor seconds (plus/minus stat)
            .DrivesFaced = 0 'number of penetrations by ball handler (after game)
            .DrivesStopped = 0 'number that result in blocks, steals, loose ball fouls, charging fouls or travelling calls  (after game)
            .ShotsFaced = 0 'number of jump shots faced by a defender (after game)
            .PointsAllowed = 0
            .TOForced = 0
            .Charges = 0
            .Techs = 0
            'this byte for GUI stuff
            For k = 1 To 16
              .FGLocA(k) = 0 'locations of field goals attempted
              .FGLocM(k) = 0 'locations of field goals made
            Next k
          End With
        Next i
        'this byte for GUI stuff
      Next j
      'this byte for GUI stuff
      For j = 0 To 1
        ' Playoffs, or two teams both with IDs 33 to 64, get the larger factors. A 50 rating
        ' becomes 58 for the home side (58.075) and 56 for the visitor (56.6375). All other games
        ' use 1.01 and 0.985.
        If ModGlobals.GamePlayType = 5 Or (HomeID > 32 And HomeID <= 64 And VisitorID > 32 And VisitorID <= 64) Then
          If j = 0 Then
            tmpJerseyEnergyModifier = 1.1615
          Else
            tmpJerseyEnergyModifier = 1.13275
          End If
        Else
          If j = 0 Then
            tmpJerseyEnergyModifier = 1.01
          Else
            tmpJerseyEnergyModifier = 0.985
          End If
        End If
        For i = 1 To 12
          With mPlayers(j, i)
            ' Motivation is remapped onto a narrow band before scaling: 100 becomes 102, 95 to 99
            ' become 100, 90 to 94 become 99, 85 to 89 become 98, 80 to 84 become 96, 75 to 79
            ' become 94, and below 75 becomes 92. Because the first test is equality, a value
            ' above 100 lands in the 95-or-more band and becomes 100.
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
            Dim tmpConsist As Integer 'consistency roll
            tmpConsist = ModGlobals.RandomRange(1, 100)
            Dim tmpConsistAdj As Integer 'consistency roll
            ' A roll at or under Consistency leaves ratings unscaled (100). A miss moves them by
            ' equal chance down or up, by 1 percent for a miss under 10, 2 percent for 10 to 19,
            ' and 3 percent beyond. Consistency 80 with a roll of 93 misses by 13 and gives 98 or
            ' 102.
            If tmpConsist <= .Consistency Then
              tmpConsist = 100
            Else
              tmpConsistAdj = ModGlobals.RandomRange(1, 2)
              If tmpConsist - .Consistency < 10 Then
                If tmpConsistAdj = 1 Then
                  tmpConsist = 99
                Else
                  tmpConsist = 101
                End If
              ElseIf tmpConsist - .Consistency >= 10 And tmpConsist - .Consistency < 20 Then
                If tmpConsistAdj = 1 Then
                  tmpConsist = 98
                Else
                  tmpConsist = 102
                End If
              Else
                If tmpConsistAdj = 1 Then
                  tmpConsist = 97
                Else
                  tmpConsist = 103
                End If
              End If
            End If
            ' Shot percentages get only the jersey factor. Motivation, rhythm and consistency
            ' touch only the general ratings below.
            .Rating_FGD = Int(.Rating_FGD * tmpJerseyEnergyModifier)
            .Rating_FGI = Int(.Rating_FGI * tmpJerseyEnergyModifier)
            .Rating_FGJ = Int(.Rating_FGJ * tmpJerseyEnergyModifier)
            .Rating_FT = Int(.Rating_FT * tmpJerseyEnergyModifier)
            .Rating_3COR = Int(.Rating_3COR * tmpJerseyEnergyModifier)
            .Rating_3ATB = Int(.Rating_3ATB * tmpJerseyEnergyModifier)
            ' Rating × jersey factor × Motivation/100, plus Rhythm/10, then × the consistency
            ' factor. Scoring 70 at home (1.01), Motivation 102, Rhythm 5, factor 100: 70 × 1.01 ×
            ' 1.02 = 72.114, + 0.5 = 72.614, giving 72. With factor 97 it becomes 70.
            .Rating_Scoring = Int(((.Rating_Scoring * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * tmpConsist) / 100)
            .Rating_Passing = Int(((.Rating_Passing * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * tmpConsist) / 100)
            .Rating_Handling = Int(((.Rating_Handling * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * tmpConsist) / 100)
            .Rating_OReb = Int(((.Rating_OReb * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * tmpConsist) / 100)
            .Rating_DReb = Int(((.Rating_DReb * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * tmpConsist) / 100)
            .Rating_Block = Int(((.Rating_Block * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * tmpConsist) / 100)
            .Rating_Steal = Int(((.Rating_Steal * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * tmpConsist) / 100)
            .Rating_Discipline = Int(((.Rating_Discipline * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * tmpConsist) / 100)
            .Rating_Defender = Int(((.Rating_Defender * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * tmpConsist) / 100)
            .Rating_IQ = Int(((.Rating_IQ * tmpJerseyEnergyModifier * (.Motivation / 100) + (.Rhythm / 10)) * tmpConsist) / 100)
          End With
        Next i
      Next j
    End If
    'injury sub for reduced player status
    For j = 0 To 1
      For i = 1 To 12
        ' Exhibition players are built with InjuryID 0, so this pass changes only league rosters.
        If mPlayers(j, i).InjuryID > 0 Then
          Dim tmpInjDivisor As Double
          ' Injury code 1 keeps 80 to 90 percent of the non-shooting ratings and code 2 keeps 70
          ' to 80 percent. Any higher code zeroes them, along with Endurance and MaxHealth. Those
          ' players are already marked out of the game when loaded.
          If InjuryList.Item(mPlayers(j, i).InjuryID).InjuryCode <= 2 Then
            If InjuryList.Item(mPlayers(j, i).InjuryID).InjuryCode = 1 Then
              tmpInjDivisor = RandomRange(80, 90) / 100 'short-term injury, small variance
            Else
              tmpInjDivisor = RandomRange(70, 80) / 100 'short-term injury, small variance
            End If
          Else
            tmpInjDivisor = 0
          End If

          With mPlayers(j, i)
            ' Shooting is scaled separately by the injury's EffShooting percent. FGD 60 with
            ' EffShooting 90 gives 54.
            .Rating_FGD = Int(.Rating_FGD * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting / 100))
            .Rating_FGI = Int(.Rating_FGI * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting / 100))
            .Rating_FGJ = Int(.Rating_FGJ * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting / 100))
            .Rating_FT = Int(.Rating_FT * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting / 100))
            .Rating_3COR = Int(.Rating_3COR * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting / 100))
            .Rating_3ATB = Int(.Rating_3ATB * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting / 100))
            .Rating_Scoring = Int(.Rating_Scoring * tmpInjDivisor)
            .Rating_Passing = Int(.Rating_Passing * tmpInjDivisor)
            .Rating_Handling = Int(.Rating_Handling * tmpInjDivisor)
            .Rating_OReb = Int(.Rating_OReb * tmpInjDivisor)
            .Rating_DReb = Int(.Rating_DReb * tmpInjDivisor)
            .Rating_Block = Int(.Rating_Block * tmpInjDivisor)
            .Rating_Steal = Int(.Rating_Steal * tmpInjDivisor)
            .Rating_Defender = Int(.Rating_Defender * tmpInjDivisor)
            .Rating_Endurance = Int(.Rating_Endurance * tmpInjDivisor)
            .Rating_MaxHealth = Int(.Rating_MaxHealth * tmpInjDivisor)
          End With
        End If
        If mPlayers(j, i).InjuryID <> 0 Then
          If mPlayers(j, i).InjuryID < 55 Then
            ' A CPU-run team halves the MaxHealth of an injured player near his SubOut threshold
            ' and starts him at that energy. MaxHealth 80 with SubOut 75 is at the limit (80 ≤ 80)
            ' and becomes 40. A human-controlled team starts him at his full reduced MaxHealth.
            If mPlayers(j, i).Rating_MaxHealth <= (mPlayers(j, i).SubOut + 5) Then
              If (j = 0 And HomeControl = 0) Or (j = 1 And VisitorControl = 0) Then 'home player is on cpu control, so pull him
                mPlayers(j, i).Rating_MaxHealth = Int(mPlayers(j, i).Rating_MaxHealth * 0.5)
                mPlayers(j, i).Rating_CurrentEnergy = mPlayers(j, i).Rating_MaxHealth
              Else 'player is player controlled, so no energy hampering for the minutes exceeded
                mPlayers(j, i).Rating_CurrentEnergy = mPlayers(j, i).Rating_MaxHealth
              End If
            Else
              mPlayers(j, i).Rating_CurrentEnergy = mPlayers(j, i).Rating_MaxHealth
            End If
          ElseIf mPlayers(j, i).InjuryID = 55 Then
            mPlayers(j, i).Rating_CurrentEnergy = 0 'red rotation, so no current energy for this guy
            mPlayers(j, i).Rating_MaxHealth = 0
            mPlayers(j, i).IsOutOfGame = True
          End If
        End If
      Next i
    Next j
    If ModGlobals.GamePlayType = 0 Or ModGlobals.GamePlayType = 100 Then
      Dim tmp1 As Integer = 0 'defense tmp1
      Dim tmp2 As Integer = 0 'offense tmp2
      For j = 1 To 5
        For i = 1 To 12
          ' Setting i to 12 ends the inner loop after a match, so each depth slot takes at most
          ' one player.
          If mPlayers(0, i).PlayerID = mTeam(0).DepthChart(j) Then
            mInGame(0, j) = mPlayers(0, i) 'player in game variable collection
            mInGame(0, j).DefendedBy = j 'they sub in playing with somebody else, thus the DB comes in with them
            mInGame(0, j).DefendedByOrig = j
            mInGameStats(0, j) = mStats(0, i)
            tmp1 = tmp1 + mInGame(0, j).Rating_Defender
            tmp2 = tmp2 + mInGame(0, j).Rating_Scoring
            i = 12
          End If
        Next i
      Next j
      ' Team ratings are the starters' average. Defenders of 70, 65, 80, 60 and 75 give 350 / 5 =
      ' 70. A depth slot with no matching player adds nothing but still counts in the divide by 5.
      mTeam(0).TeamDefense = Int(tmp1 / 5)
      mTeam(0).TeamOffense = Int(tmp2 / 5)
      tmp1 = 0
      tmp2 = 0
      For j = 1 To 5
        For i = 1 To 12
          If mPlayers(1, i).PlayerID = mTeam(1).DepthChart(j) Then
            mInGame(1, j) = mPlayers(1, i) 'player in game variable collection
            mInGame(1, j).DefendedBy = j 'they sub in playing with somebody else, thus the DB comes in with them
            mInGame(1, j).DefendedByOrig = j
            mInGameStats(1, j) = mStats(1, i)
            tmp1 = tmp1 + mInGame(1, j).Rating_Defender
            tmp2 = tmp2 + mInGame(1, j).Rating_Scoring
            i = 12
          End If
        Next i
      Next j
      mTeam(1).TeamDefense = Int(tmp1 / 5)
      mTeam(1).TeamOffense = Int(tmp2 / 5)
    ElseIf ModGlobals.GamePlayType < 5 Or ModGlobals.GamePlayType >= 7 Then 'Regular season
      Dim tmp1 As Integer = 0 'defense tmp1
      Dim tmp2 As Integer = 0 'offense tmp2
      For j = 1 To 5
        For i = 1 To 12
          ' League starters are matched against TeamList's depth positions 1 to 5, the same order
          ' that filled slots 1 to 5.
          If mPlayers(0, i).PlayerID = ModGlobals.TeamList.Item(HomeID).GetDepthChart(j) Then
            mInGame(0, j) = mPlayers(0, i) 'player in game variable collection
            mInGame(0, j).DefendedBy = j 'they sub in playing with somebody else, thus the DB comes in with them
            mInGame(0, j).DefendedByOrig = j
            mInGameStats(0, j) = mStats(0, i)
            tmp1 = tmp1 + mInGame(0, j).Rating_Defender
            tmp2 = tmp2 + mInGame(0, j).Rating_Scoring
            i = 12
          End If
        Next i
      Next j
      mTeam(0).TeamDefense = Int(tmp1 / 5)
      mTeam(0).TeamOffense = Int(tmp2 / 5)
      tmp1 = 0
      tmp2 = 0
      For j = 1 To 5
        For i = 1 To 12
          If mPlayers(1, i).PlayerID = ModGlobals.TeamList.Item(VisitorID).GetDepthChart(j) Then
            mInGame(1, j) = mPlayers(1, i) 'player in game variable collection
            mInGame(1, j).DefendedBy = j 'they sub in playing with somebody else, thus the DB comes in with them
            mInGame(1, j).DefendedByOrig = j
            mInGameStats(1, j) = mStats(1, i)
            tmp1 = tmp1 + mInGame(1, j).Rating_Defender
            tmp2 = tmp2 + mInGame(1, j).Rating_Scoring
            i = 12
          End If
        Next i
      Next j
      mTeam(1).TeamDefense = Int(tmp1 / 5)
      mTeam(1).TeamOffense = Int(tmp2 / 5)
    Else
      ' Only types 5 and 6 reach here, so playoff and summer-league starters both come from
      ' SummerTeamList.
      Dim tmp1 As Integer = 0 'defense tmp1
      Dim tmp2 As Integer = 0 'offense tmp2
      For j = 1 To 5
        For i = 1 To 12
          If mPlayers(0, i).PlayerID = ModGlobals.SummerTeamList.Item(HomeID).GetDepthChart(j) Then
            mInGame(0, j) = mPlayers(0, i) 'player in game variable collection
            mInGame(0, j).DefendedBy = j 'they sub in playing with somebody else, thus the DB comes in with them
            mInGame(0, j).DefendedByOrig = j
            mInGameStats(0, j) = mStats(0, i)
            tmp1 = tmp1 + mInGame(0, j).Rating_Defender
            tmp2 = tmp2 + mInGame(0, j).Rating_Scoring
            i = 12
          End If
        Next i
      Next j
      mTeam(0).TeamDefense = Int(tmp1 / 5)
      mTeam(0).TeamOffense = Int(tmp2 / 5)
      tmp1 = 0
      tmp2 = 0
      For j = 1 To 5
        For i = 1 To 12
          If mPlayers(1, i).PlayerID = ModGlobals.SummerTeamList.Item(VisitorID).GetDepthChart(j) Then
            mInGame(1, j) = mPlayers(1, i) 'player in game variable collection
            mInGame(1, j).DefendedBy = j 'they sub in playing with somebody else, thus the DB comes in with them
            mInGame(1, j).DefendedByOrig = j
            mInGameStats(1, j) = mStats(1, i)
            tmp1 = tmp1 + mInGame(1, j).Rating_Defender
            tmp2 = tmp2 + mInGame(1, j).Rating_Scoring
            i = 12

          End If
        Next i
      Next j
      mTeam(1).TeamDefense = Int(tmp1 / 5)
      mTeam(1).TeamOffense = Int(tmp2 / 5)
    End If
    'All the crap below is just to eliminate possible errors in substitution algorithm
    Me.ShowingHomePopup = False
    Me.ShowingAwayPopup = False
    ' Runs only after all starters and team ratings are set, with both popup flags cleared first.
    CheckForSubs() 'do an initial substitution and use default alignments and strats
    UpdateScoreboard()
  End Sub
End Class
