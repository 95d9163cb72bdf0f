''' <summary>
''' Declares the record shapes that the program keeps its league settings, people, teams, schedule,
''' statistics and free-agency offers in, as structures inside one module. Each member declared with
''' Dim inside a Structure is a public field, so other code reads and writes fields directly.
''' Structures that hold arrays have an Initialize method that sizes every array with ReDim, and
''' those array fields stay Nothing until it runs, so any indexed field must wait until Initialize
''' has been called. Assigning one of these values copies its fields, but arrays are reference
''' types, so both copies then share the same arrays until one of them is initialized again.
''' Structures without arrays need no setup and start with zero, False and Nothing defaults.
''' </summary>
Module modUserTypes

	''' <summary>
	''' League-wide settings and switches. Its scalar fields are usable at once, but LeagueName,
	''' SaveName, ConfName, DivName, ChampName, LeagueLogoPath, LeagueMin, LeagueMax and Rookie are
	''' Nothing until Initialize runs.
	''' </summary>
	Public Structure League_Input
		Dim GameType As Integer
		''' <summary>
		''' Initialize gives LeagueName, SaveName and LeagueLogoPath the same upper bound of 3, four
		''' slots each, so an index valid for one is valid for the other two.
		''' </summary>
		Dim LeagueName() As String
		Dim SaveName() As String
		Dim ConfName() As String
		Dim DivName() As String
		Dim ChampName() As String
		Dim DDSCBPath As String
		Dim TotalPIDs As Integer
		Dim TotalOIDs As Integer
		Dim TotalGames As Integer
		Dim SeasonID As Integer
		Dim GameDate As Integer
		Dim TeamLoaded As Integer
		Dim LeagueLoaded As Integer
		Dim NumDivisions As Integer
		Dim NumTeams As Integer
		Dim FinanceModel As Integer
		Dim SalaryCap As Integer
		Dim LuxuryCap As Integer
		Dim PlayoffType As String
		Dim LocalMode As Boolean
		Dim InitialDraft As Boolean
		Dim NinetyDayRule As Boolean
		Dim SixtyDayRule As Boolean
		Dim ThirtyDayRule As Boolean
		Dim ConsecutivePicksRule As Boolean
		Dim UseOutsideRookies As Boolean
		Dim SimReminder As Boolean
		Dim StopOnInjury As Boolean
		Dim StopOnEmail As Boolean
		Dim OutputPBP As Boolean
		Dim AutoSim As Boolean
		Dim AutoDepth As Boolean
		Dim AutoManage As Boolean
		Dim AutoOffseason As Boolean
		Dim AutoSave As Boolean
		Dim UseForeign As Boolean
		Dim UseHighSchool As Boolean
		Dim IsMPLeague As Boolean
		Dim ThreePointDone As Boolean
		Dim DunkDone As Boolean
		Dim RookieGameDone As Boolean
		Dim ASGDone As Boolean
		Dim LastHTML As Integer
		Dim CanBeFired As Boolean
		Dim IgnoreForeign As Boolean
		Dim UseInteraction As Boolean
		Dim UseInflation As Boolean
		Dim RandomTraits As Boolean
		Dim RatingMode As Integer
		Dim DynamicRatings As Boolean
		Dim Historical As Boolean
		Dim MakeGameLogs As Boolean
		Dim RandomDraftClass As Boolean
		Dim InjuryFactor As Integer
		Dim ThreeFactor As Integer
		Dim PaceAdjustment As Integer
		Dim ShowPriorSimDay As Boolean
		Dim SimStyle As Integer
		Dim LotteryType As Integer
		Dim AllowSummerInjuries As Boolean
		Dim IgnoreMilestones As Boolean
		Dim DisableTrades As Boolean
		Dim FTPSite As String
		Dim FTPUser As String
		Dim FTPPath As String
		Dim FTPPassword As String
		Dim LeagueLogoPath() As String
		Dim LogoPath As String
		Dim CourtPath As String
		Dim PhotoPath As String
		Dim NonPlayerPhotoPath As String
		Dim OwnerPhotoPath As String
		Dim JerseyPath As String
		''' <summary>
		''' LeagueMin and LeagueMax both get upper bound 10, 11 slots each, so they line up index
		''' for index.
		''' </summary>
		Dim LeagueMin() As Integer
		Dim LeagueMax() As Integer
		Dim Rookie() As Integer

		''' <summary>
		''' ReDim takes an inclusive upper bound, so ReDim ConfName(11) makes 12 elements numbered 0
		''' to 11. There is no Preserve, so calling this on a value already filled with data
		''' discards the old arrays and leaves zero or Nothing elements. Because the structure is a
		''' value type, call it on a variable or an array element; calling it on a copy, such as an
		''' item returned by a property or a generic list indexer, sizes the copy's arrays and
		''' leaves the stored value untouched.
		''' </summary>
		Public Sub Initialize()
			ReDim LeagueName(3)
			ReDim SaveName(3)
			ReDim ConfName(11)
			ReDim DivName(12)
			ReDim ChampName(4)
			ReDim LeagueLogoPath(3)
			ReDim LeagueMin(10)
			ReDim LeagueMax(10)
			ReDim Rookie(32)
		End Sub

	End Structure

	''' <summary>
	''' Record for a non-player person. The five history arrays and the evaluation arrays are small,
	''' while the five demand arrays share the upper bound 136 used by FA_Input's per-team arrays
	''' and Team_Input's vsTeamW and vsTeamL.
	''' </summary>
	Public Structure NonPlayer_Input
		Dim NonPlayerID As Integer
		Dim UniqueNPID As Integer
		Dim TeamID As Integer
		Dim Country As Integer
		Dim Destiny As Integer
		Dim CoachLevel As Integer
		Dim NPPassword As String
		Dim IsGM As Boolean
		Dim IsCoach As Boolean
		Dim FirstName As String
		Dim LastName As String
		Dim NonPlayerPhoto As String
		Dim CoachStyle As Integer
		Dim Gender As Integer
		Dim Age As Integer
		''' <summary>
		''' Experience, Wins, Losses, Playoffs and Titles all get upper bound 3, so the same index
		''' reaches matching slots in each.
		''' </summary>
		Dim Experience() As Integer
		Dim Wins() As Integer
		Dim Losses() As Integer
		Dim Playoffs() As Integer
		Dim Titles() As Integer
		Dim GMExperience As Integer
		Dim GMWinSeasons As Integer
		Dim GMPlayoffs As Integer
		Dim GMTitles As Integer
		Dim ContractYears As Integer
		Dim ContractYear() As Integer
		Dim Attitude As Integer
		Dim FireRating As Integer
		Dim IsHuman As Boolean
		Dim Personality As Integer
		Dim Greed As Integer
		Dim EvalOff() As Integer
		Dim EvalDef() As Integer
		Dim EvalPot() As Integer
		Dim DevPlayer() As Integer
		Dim Strategy() As Integer
		Dim Rotation As Integer
		Dim PlayerPref As Integer
		Dim FullCtD As Integer
		Dim ZoneD As Integer
		Dim DefIntesity As Integer
		Dim CrashDefReb As Integer
		Dim CrashOffReb As Integer
		Dim OffPace As Integer
		''' <summary>
		''' These five arrays each get upper bound 136 in Initialize, 137 slots, whereas
		''' Player_Input keeps fields of the same names as single Integers.
		''' </summary>
		Dim CurrentDemand() As Integer
		Dim MinimumAccepting() As Integer
		Dim YearsDemand() As Integer
		Dim MinimumYears() As Integer
		Dim ChancesLeft() As Integer

		''' <summary>
		''' Allocates 5 × 137 = 685 integers for the demand arrays alone, plus eight slots for
		''' ContractYear and three each for the evaluation, DevPlayer and Strategy arrays. As with
		''' every Initialize here, a second call replaces all of them with fresh zeroed arrays.
		''' </summary>
		Public Sub Initialize()
			ReDim Experience(3)
			ReDim Wins(3)
			ReDim Losses(3)
			ReDim Playoffs(3)
			ReDim Titles(3)
			ReDim ContractYear(7)
			ReDim EvalOff(2)
			ReDim EvalDef(2)
			ReDim EvalPot(2)
			ReDim DevPlayer(2)
			ReDim Strategy(2)
			ReDim CurrentDemand(136)
			ReDim MinimumAccepting(136)
			ReDim YearsDemand(136)
			ReDim MinimumYears(136)
			ReDim ChancesLeft(136)
		End Sub

	End Structure

	''' <summary>
	''' Record for a rostered player. Its preference and location arrays use upper bound 2 and its
	''' rating arrays upper bound 4, the same bounds Rookie_Input uses, so those arrays can be
	''' copied slot for slot between the two structures.
	''' </summary>
	Public Structure Player_Input
		Dim PlayerID As Integer
		Dim TeamID As Integer
		Dim Destiny As Integer
		Dim Country As Integer
		Dim FirstName As String
		Dim LastName As String
		Dim Photo As String
		Dim UniqueID As String
		Dim DepthPG As Boolean
		Dim DepthSG As Boolean
		Dim DepthSF As Boolean
		Dim DepthPF As Boolean
		Dim DepthC As Boolean
		Dim Inactive As Boolean
		Dim Position As Integer
		Dim Age As Integer
		''' <summary>
		''' An array with upper bound 2 here, while Rookie_Input declares Experience as a single
		''' Integer.
		''' </summary>
		Dim Experience() As Integer
		Dim JerseyNum As Integer
		Dim Height As Integer
		Dim Weight As Integer
		Dim DisplayHeight As String
		Dim College As String
		Dim DraftRound As Integer
		Dim DraftPick As Integer
		Dim DraftYear As Integer
		''' <summary>
		''' These four fields are Double, while the other personality values below are Integer.
		''' </summary>
		Dim AttitudeC As Double
		Dim AttitudeT As Double
		Dim AttitudeO As Double
		Dim Motivation As Double
		Dim Consistency As Integer
		Dim Rhythm As Integer
		Dim Greed As Integer
		Dim Loyalty As Integer
		Dim PlayForWinner As Integer
		Dim PlayingTime As Integer
		Dim Personality As Integer
		Dim Durability As Integer
		Dim WorkEthic As Integer
		Dim Popularity As Integer
		''' <summary>
		''' ScoutedCredits and ScoutedPotential both get upper bound 4, five slots each.
		''' </summary>
		Dim ScoutedCredits() As Integer
		Dim ScoutedPotential() As Integer
		Dim DunkRate As Integer
		Dim RARate As Integer
		Dim PrefPass() As Integer
		Dim PrefDriveKick() As Integer
		Dim PrefDriveShot() As Integer
		Dim PrefPullUp() As Integer
		Dim PrefCS() As Integer
		Dim PrefPostUp() As Integer
		Dim LocPaint() As Integer
		Dim LocMidrange() As Integer
		Dim LocCorner() As Integer
		Dim LocATB() As Integer
		Dim Scoring() As Integer
		Dim Passing() As Integer
		Dim Handling() As Integer
		Dim OReb() As Integer
		Dim DReb() As Integer
		Dim Block() As Integer
		Dim Steal() As Integer
		Dim Defender() As Integer
		Dim Discipline() As Integer
		Dim DrawFoul() As Integer
		''' <summary>
		''' Endurance and EnduranceMax are plain Integers, unlike the neighbouring rating fields,
		''' which are arrays with upper bound 4.
		''' </summary>
		Dim Endurance As Integer
		Dim EnduranceMax As Integer
		Dim BballIQ() As Integer
		Dim FG_RA() As Integer
		Dim FG_ITP() As Integer
		Dim FG_MID() As Integer
		Dim FG_COR() As Integer
		Dim FG_ATB() As Integer
		Dim FT() As Integer
		Dim TimeInjured As Integer
		Dim InjuryLength As Integer
		Dim DayInjured As Integer
		Dim InjuryID As Integer
		Dim SubOut As Integer
		Dim Credits As Integer
		Dim AllStarStarter As Boolean
		Dim AllStarReserve As Boolean
		Dim RookieStarter As Boolean
		Dim RookieReserve As Boolean
		Dim SophStarter As Boolean
		Dim SophReserve As Boolean
		Dim ThreeContestant As Boolean
		Dim DunkContestant As Boolean
		Dim ThreeScore1 As Integer
		Dim ThreeScore2 As Integer
		Dim DunkScore1 As Integer
		Dim DunkScore2 As Integer
		Dim BoomYear As Integer
		Dim BustYear As Integer
		Dim BreakdownAge As Integer
		Dim ContractYears As Integer
		Dim ContractYearsLeft As Integer
		Dim ContractValue As Integer
		''' <summary>
		''' ContractYear and OptionType both get upper bound 7, eight slots. That matches the second
		''' dimension of FA_Input.SalaryOffer and OptionOffer, so a contract year index fits all of
		''' them.
		''' </summary>
		Dim ContractYear() As Integer
		Dim ContractPitch As Integer
		Dim OptionType() As Integer
		Dim Exception As Boolean
		Dim BirdYears As Integer
		Dim LastTeamID As Integer
		Dim CanBeExtended As Boolean
		Dim RookieOptionAvailable As Boolean
		Dim RookieOptionTaken As Boolean
		Dim IsRFA As Boolean
		Dim NinetyDayNoTrade As Boolean
		Dim SixtyDayNoTrade As Boolean
		Dim ThirtyDayNoTrade As Boolean
		Dim DaysLeftUntilTradeable As Integer
		Dim NotTradeable As Boolean
		Dim TradeBlock As Boolean
		Dim OwnedBy As Integer
		Dim RightsHeld As Integer
		Dim OnTwoWay As Boolean
		Dim ServiceDays As Integer
		''' <summary>
		''' Single values here; NonPlayer_Input holds fields of the same names as arrays with upper
		''' bound 136.
		''' </summary>
		Dim CurrentDemand As Integer
		Dim MinimumAccepting As Integer
		Dim YearsDemand As Integer
		Dim MinimumYears As Integer
		Dim RaiseDemand As Integer
		Dim MinimumRaise As Integer
		Dim ChancesLeft As Integer
		Dim HighPoints As Integer
		Dim HighRebounds As Integer
		Dim HighAssists As Integer
		Dim HighBlocks As Integer
		Dim HighSteals As Integer
		''' <summary>
		''' Career totals are Long, while single-game highs above are Integer, so the totals can
		''' grow past Integer.MaxValue (2,147,483,647) without overflowing.
		''' </summary>
		Dim CareerPoints As Long
		Dim CareerRebounds As Long
		Dim CareerAssists As Long
		Dim CareerBlocks As Long
		Dim CareerSteals As Long
		Dim HallOfFame As Boolean
		Dim PlayerOfGame As Integer
		Dim PlayerOfWeek As Integer
		Dim PlayerOfMonth As Integer
		Dim RookieOfMonth As Integer
		Dim TitlesWon As Integer
		Dim DoubleDoubles As Integer
		Dim TripleDoubles As Integer
		Dim WeekScore As Integer
		Dim WeekG As Integer
		Dim MonthScore As Integer
		Dim MonthG As Integer
		Dim InNextDraft As Boolean
		Dim TC_FT As Integer
		Dim TC_FGD As Integer
		Dim TC_FGI As Integer
		Dim TC_FGJ As Integer
		Dim TC_3PT As Integer
		Dim TC_Agility As Integer
		Dim TC_WeightTrain As Integer
		Dim TC_FreeTime As Integer
		Dim GamesStored As Integer

		''' <summary>
		''' Sizes all 32 array fields: Experience, two scouting arrays, 10 preference and location
		''' arrays with bound 2, 17 rating arrays with bound 4, and the two contract arrays with
		''' bound 7.
		''' </summary>
		Public Sub Initialize()
			ReDim Experience(2)
			ReDim ScoutedCredits(4)
			ReDim ScoutedPotential(4)
			ReDim PrefPass(2)
			ReDim PrefDriveKick(2)
			ReDim PrefDriveShot(2)
			ReDim PrefPullUp(2)
			ReDim PrefCS(2)
			ReDim PrefPostUp(2)
			ReDim LocPaint(2)
			ReDim LocMidrange(2)
			ReDim LocCorner(2)
			ReDim LocATB(2)
			ReDim Scoring(4)
			ReDim Passing(4)
			ReDim Handling(4)
			ReDim OReb(4)
			ReDim DReb(4)
			ReDim Block(4)
			ReDim Steal(4)
			ReDim Defender(4)
			ReDim Discipline(4)
			ReDim DrawFoul(4)
			ReDim BballIQ(4)
			ReDim FG_RA(4)
			ReDim FG_ITP(4)
			ReDim FG_MID(4)
			ReDim FG_COR(4)
			ReDim FG_ATB(4)
			ReDim FT(4)
			ReDim ContractYear(7)
			ReDim OptionType(7)
		End Sub

	End Structure

	''' <summary>
	''' Record for a draft prospect. It shares Player_Input's rating and preference array layout but
	''' has no contract, injury or award fields, and it stores per-game averages as Object.
	''' </summary>
	Public Structure Rookie_Input
		Dim RookieID As Integer
		Dim SchoolId As Integer
		Dim Country As Integer
		Dim Destiny As Integer
		Dim FirstName As String
		Dim LastName As String
		Dim Photo As String
		Dim Rank As Integer
		Dim LastRank As Integer
		Dim EnterDraft As Boolean
		Dim DepthPG As Boolean
		Dim DepthSG As Boolean
		Dim DepthSF As Boolean
		Dim DepthPF As Boolean
		Dim DepthC As Boolean
		Dim Position As Integer
		Dim Age As Integer
		''' <summary>
		''' A single Integer here, unlike Player_Input.Experience, which is an array.
		''' </summary>
		Dim Experience As Integer
		Dim Height As Integer
		Dim Weight As Integer
		Dim DisplayHeight As String
		Dim College As String
		Dim Consistency As Integer
		Dim Greed As Integer
		Dim Loyalty As Integer
		Dim PlayForWinner As Integer
		Dim PlayingTime As Integer
		Dim Personality As Integer
		Dim Durability As Integer
		Dim WorkEthic As Integer
		Dim Popularity As Integer
		Dim DunkRate As Integer
		Dim RARate As Integer
		Dim PrefPass() As Integer
		Dim PrefDriveKick() As Integer
		Dim PrefDriveShot() As Integer
		Dim PrefPullUp() As Integer
		Dim PrefCS() As Integer
		Dim PrefPostUp() As Integer
		Dim LocPaint() As Integer
		Dim LocMidrange() As Integer
		Dim LocCorner() As Integer
		Dim LocATB() As Integer
		Dim Scoring() As Integer
		Dim Passing() As Integer
		Dim Handling() As Integer
		Dim OReb() As Integer
		Dim DReb() As Integer
		Dim Block() As Integer
		Dim Steal() As Integer
		Dim Defender() As Integer
		Dim Discipline() As Integer
		Dim DrawFoul() As Integer
		Dim BballIQ() As Integer
		Dim FG_RA() As Integer
		Dim FG_ITP() As Integer
		Dim FG_MID() As Integer
		Dim FG_COR() As Integer
		Dim FG_ATB() As Integer
		Dim FT() As Integer
		Dim Credits As Integer
		''' <summary>
		''' These averages and percentages are typed Object, so they are Nothing until assigned and
		''' can hold any boxed value; arithmetic on them is resolved at run time from whatever value
		''' they hold.
		''' </summary>
		Dim PPG As Object
		Dim RPG As Object
		Dim APG As Object
		Dim SPG As Object
		Dim BPG As Object
		Dim TOPG As Object
		Dim MPG As Object
		Dim FGAPG As Object
		Dim FG3APG As Object
		Dim FGPercent As Object
		Dim FG3Percent As Object
		Dim FTPercent As Object
		Dim FPG As Object

		''' <summary>
		''' Sizes the same 27 preference, location and rating arrays with the same bounds as
		''' Player_Input.Initialize. It leaves out the experience, scouting and contract arrays that
		''' Player_Input has.
		''' </summary>
		Public Sub Initialize()
			ReDim PrefPass(2)
			ReDim PrefDriveKick(2)
			ReDim PrefDriveShot(2)
			ReDim PrefPullUp(2)
			ReDim PrefCS(2)
			ReDim PrefPostUp(2)
			ReDim LocPaint(2)
			ReDim LocMidrange(2)
			ReDim LocCorner(2)
			ReDim LocATB(2)
			ReDim Scoring(4)
			ReDim Passing(4)
			ReDim Handling(4)
			ReDim OReb(4)
			ReDim DReb(4)
			ReDim Block(4)
			ReDim Steal(4)
			ReDim Defender(4)
			ReDim Discipline(4)
			ReDim DrawFoul(4)
			ReDim BballIQ(4)
			ReDim FG_RA(4)
			ReDim FG_ITP(4)
			ReDim FG_MID(4)
			ReDim FG_COR(4)
			ReDim FG_ATB(4)
			ReDim FT(4)
		End Sub

	End Structure

	''' <summary>
	''' Per-player free-agency state. The first dimension of the offer grids and every
	''' one-dimensional array share upper bound 136, so one index addresses a bidder consistently
	''' across all of them.
	''' </summary>
	Public Structure FA_Input
		Dim PlayerID As Integer
		Dim BestOffer As Integer
		Dim SalaryDemand As Integer
		Dim YearsDemand As Integer
		Dim RFADaysLeft As Integer
		Dim DaysAvailable As Integer
		''' <summary>
		''' SalaryOffer and OptionOffer have the same shape, so the same pair of indices reads the
		''' salary and the option for one year of one offer.
		''' </summary>
		Dim SalaryOffer(,) As Integer
		Dim OptionOffer(,) As Integer
		Dim TotalSalary() As Integer
		Dim AvgSalary() As Integer
		Dim SalaryYears() As Integer
		Dim WillPlayFor() As Integer
		Dim Exception() As Boolean
		Dim HadMeeting() As Boolean
		Dim PitchMade() As Integer

		''' <summary>
		''' Each two-dimensional grid holds 137 × 8 = 1,096 integers, and the seven one-dimensional
		''' arrays hold 137 slots each, so every FA_Input that is initialized allocates about 3,150
		''' elements.
		''' </summary>
		Public Sub Initialize()
			ReDim SalaryOffer(136, 7) '136 teams, 8 contract years
			ReDim OptionOffer(136, 7)
			ReDim TotalSalary(136)
			ReDim AvgSalary(136)
			ReDim SalaryYears(136)
			ReDim WillPlayFor(136)
			ReDim Exception(136)
			ReDim HadMeeting(136)
			ReDim PitchMade(136)
		End Sub

	End Structure

	''' <summary>
	''' Record for one scheduled or played game. Its only arrays are HomeInc and VisitorInc, so the
	''' other fields are usable without Initialize.
	''' </summary>
	Public Structure Schedule_Input
		Dim GameDate As Integer
		Dim Home As Integer
		Dim GameNo As Integer
		Dim Visitor As Integer
		Dim HomeScore As Integer
		Dim VisitorScore As Integer
		Dim Attendance As Integer
		Dim POTG As Integer
		Dim Promotion As Integer
		Dim PlayWatch As Boolean
		Dim HomeHighPointsPlayer As Integer
		Dim HomeHighPoints As Integer
		Dim HomeHighAssistsPlayer As Integer
		Dim HomeHighAssists As Integer
		Dim HomeHighReboundsPlayer As Integer
		Dim HomeHighRebounds As Integer
		Dim VisitorHighPointsPlayer As Integer
		Dim VisitorHighPoints As Integer
		Dim VisitorHighAssistsPlayer As Integer
		Dim VisitorHighAssists As Integer
		Dim VisitorHighReboundsPlayer As Integer
		Dim VisitorHighRebounds As Integer
		Dim HomeQ1 As Integer
		Dim HomeQ2 As Integer
		Dim HomeQ3 As Integer
		Dim HomeQ4 As Integer
		Dim HomeQOT As Integer
		Dim VisitorQ1 As Integer
		Dim VisitorQ2 As Integer
		Dim VisitorQ3 As Integer
		Dim VisitorQ4 As Integer
		Dim VisitorQOT As Integer
		''' <summary>
		''' HomeInc and VisitorInc both get upper bound 20, 21 slots, so home and visitor entries
		''' pair by index.
		''' </summary>
		Dim HomeInc() As Integer
		Dim VisitorInc() As Integer
		Dim LeadChanges As Integer
		Dim Ties As Integer
		Dim HomePointsInPaint As Integer
		Dim HomeSecondChancePoints As Integer
		Dim HomeFastBreakPoints As Integer
		Dim HomeBiggestLead As Integer
		Dim VisitorPointsInPaint As Integer
		Dim VisitorSecondChancePoints As Integer
		Dim VisitorFastBreakPoints As Integer
		Dim VisitorBiggestLead As Integer

		Public Sub Initialize()
			ReDim HomeInc(20)
			ReDim VisitorInc(20)
		End Sub

	End Structure

	''' <summary>
	''' Season totals for one player, with counting stats as Integer and per-game and percentage
	''' fields as Object, which are Nothing until something assigns them.
	''' </summary>
	Public Structure Stat_Input
		Dim SeasonID As Integer
		Dim Team As String
		Dim PlayerID As Integer
		Dim G As Integer
		Dim GS As Integer
		Dim Minutes As Integer
		Dim MPG As Object
		Dim FGA As Integer
		Dim FGM As Integer
		Dim FGPct As Object
		Dim FTA As Integer
		Dim FTM As Integer
		Dim FTPct As Object
		Dim FG3PA As Integer
		Dim FG3PM As Integer
		Dim FG3PPct As Object
		Dim Points As Integer
		Dim PPG As Object
		Dim Assists As Integer
		Dim APG As Object
		Dim ORebs As Integer
		Dim DRebs As Integer
		Dim ORPG As Object
		Dim DRPG As Object
		Dim RPG As Object
		Dim Steals As Integer
		Dim SPG As Object
		Dim Blocks As Integer
		Dim BPG As Object
		Dim Turnovers As Integer
		Dim TOPG As Object
		Dim DQ As Integer
		Dim DoubleDoubles As Integer
		Dim TripleDoubles As Integer
		Dim Ejections As Integer
		Dim Fouls As Integer
		''' <summary>
		''' FGLocA and FGLocM both get upper bound 16, 17 slots, so the same index reaches paired
		''' entries.
		''' </summary>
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
		''' Only the two shot-location arrays need sizing; every other field is a scalar.
		''' </summary>
		Public Sub Initialize()
			ReDim FGLocA(16)
			ReDim FGLocM(16)
		End Sub

	End Structure

	''' <summary>
	''' Record for one team, covering standings, finances, ownership, roster, lineup settings and
	''' appearance. Most roster and lineup fields are arrays sized by Initialize.
	''' </summary>
	Public Structure Team_Input
		Dim TeamID As Integer
		Dim OrigID As Integer
		Dim AffilID As Integer
		Dim Country As Integer
		Dim Overall As Integer
		Dim CityName As String
		Dim TeamName As String
		Dim TeamAbbrev As String
		Dim CoachID() As Integer
		Dim GMID As Integer
		Dim DivisionID As Integer
		Dim ConferenceID As Integer
		Dim Wins As Integer
		Dim Losses As Integer
		Dim WinPct As Integer
		Dim HomeWins As Integer
		Dim HomeLosses As Integer
		Dim AwayWins As Integer
		Dim AwayLosses As Integer
		''' <summary>
		''' vsTeamW and vsTeamL both get upper bound 136, the same bound as the per-team arrays in
		''' FA_Input, so one index can be used for both.
		''' </summary>
		Dim vsTeamW() As Integer
		Dim vsTeamL() As Integer
		Dim ConfWins As Integer
		Dim ConfLosses As Integer
		Dim DivWins As Integer
		Dim DivLosses As Integer
		Dim Arena As String
		Dim Capacity As Integer
		Dim YearBuilt As Integer
		Dim ExecutiveSeats As Integer
		Dim Cash As Integer
		Dim CityID As Integer
		Dim TeamFansPct As Integer
		Dim RankLast As Integer
		Dim RankCurrent As Integer
		Dim TeamSalary As Integer
		Dim TotalCutSalary As Integer
		Dim MLEAmount As Integer
		Dim CutSalary() As Integer
		Dim CapStatus As Integer
		Dim CoachOffering() As Integer
		Dim CoachOfferSalary() As Integer
		Dim CoachOfferYears() As Integer
		Dim Targets() As Integer
		Dim PitchesLeft As Integer
		Dim UsedLowException As Boolean
		Dim UsedMidException As Boolean
		Dim OfferedLowException As Boolean
		Dim OfferedMidException As Boolean
		Dim NumPlayers As Integer
		Dim NumInactive As Integer
		Dim HumanOwned As Boolean
		Dim OwnerSpend As Integer
		Dim OwnerWin As Integer
		Dim OwnerPatience As Integer
		Dim OwnerStar As Integer
		Dim YearsOwned As Integer
		Dim TrainingStaff As Integer
		Dim OwnerName As String
		Dim OwnerPhoto As String
		Dim PlanSpend As Integer
		Dim PlanWin As Integer
		Dim ManageDLRoster As Boolean
		Dim ManageDLLineup As Boolean
		Dim EuroComp As Integer
		Dim EuroGroup As String
		Dim PlayoffSeed As Integer
		Dim PlayoffWins As Integer
		Dim PlayoffLosses As Integer
		Dim StillInPlayoffs As Boolean
		Dim DraftRank As Integer
		Dim DraftPicks() As Integer
		Dim GamesPlayed As Integer
		Dim TotalAttend As Integer
		Dim AvgAttend As Integer
		Dim TeamWins As Integer
		Dim TeamLosses As Integer
		Dim TeamChampionships As Integer
		Dim TeamPlayoffs As Integer
		Dim DepthChart() As Integer
		Dim CurrentPlayers() As Integer
		Dim LastYearPlayers() As Integer
		''' <summary>
		''' SubMatrix and LockedMatrix both become 6 × 27 (bounds 5 and 26), so any index pair valid
		''' in one is valid in the other.
		''' </summary>
		Dim SubMatrix(,) As Integer
		Dim LockedMatrix(,) As Integer
		''' <summary>
		''' DefDepth, DefAssign, DefMatchup and the five TC_Pos arrays all get upper bound 5, six
		''' slots each.
		''' </summary>
		Dim DefDepth() As Integer
		Dim DefAssign() As Integer
		Dim DefMatchup() As Integer
		Dim UseCoachSetting As Boolean
		Dim OffPlays() As Integer
		Dim OffStrat As Integer
		Dim DefM2MStrat As Integer
		Dim TwoWayPlayers() As Integer
		Dim RookieFollow() As Integer
		Dim LogoPath As String
		Dim CourtPath As String
		Dim HomeJerseyPath As String
		Dim AwayJerseyPath As String
		Dim AltJerseyPath As String
		Dim RetiredJerseyPath As String
		Dim JerseyFont As String
		Dim PrimeColor As Integer
		Dim SecondColor As Integer
		Dim HomeNoColor As Integer
		Dim AwayNoColor As Integer
		Dim AltNoColor As Integer
		Dim ScoutRegion() As Integer
		Dim TC_Pos_Hdl() As Integer
		Dim TC_Pos_Pass() As Integer
		Dim TC_Pos_Reb() As Integer
		Dim TC_Pos_Def() As Integer
		Dim TC_Pos_Off() As Integer
		Dim TC_Team_Scrimmage As Integer
		Dim TC_Team_Film As Integer
		Dim TC_Team_Running As Integer
		Dim TC_Team_OffSet As Integer
		Dim TC_Team_DefSet As Integer
		Dim TC_Team_Strategy As Integer

		''' <summary>
		''' Sizes 26 arrays. For example, Targets gets 51 slots (0 to 50), RookieFollow 101,
		''' CurrentPlayers and LastYearPlayers 21 each, and DepthChart 16. Calling it again resets
		''' the roster and lineup arrays to zeros.
		''' </summary>
		Public Sub Initialize()
			ReDim CoachID(4)
			ReDim vsTeamW(136)
			ReDim vsTeamL(136)
			ReDim CutSalary(7)
			ReDim CoachOffering(4)
			ReDim CoachOfferSalary(4)
			ReDim CoachOfferYears(4)
			ReDim Targets(50)
			ReDim DraftPicks(6)
			ReDim DepthChart(15)
			ReDim CurrentPlayers(20)
			ReDim LastYearPlayers(20)
			ReDim SubMatrix(5, 26)
			ReDim LockedMatrix(5, 26)
			ReDim DefDepth(5)
			ReDim DefAssign(5)
			ReDim DefMatchup(5)
			ReDim OffPlays(6)
			ReDim TwoWayPlayers(2)
			ReDim RookieFollow(100)
			ReDim ScoutRegion(12)
			ReDim TC_Pos_Hdl(5)
			ReDim TC_Pos_Pass(5)
			ReDim TC_Pos_Reb(5)
			ReDim TC_Pos_Def(5)
			ReDim TC_Pos_Off(5)
		End Sub

	End Structure

	''' <summary>
	''' Team and opponent season totals, plus two lineup grids that Initialize sizes.
	''' </summary>
	Public Structure TeamStat_Input
		Dim TeamID As Integer
		Dim TeamName As String
		Dim TeamG As Integer
		Dim TeamFGA As Integer
		Dim TeamFGM As Integer
		Dim TeamFTA As Integer
		Dim TeamFTM As Integer
		Dim TeamFG3PA As Integer
		Dim TeamFG3PM As Integer
		Dim TeamPoints As Integer
		Dim TeamAssists As Integer
		Dim TeamOffRebounds As Integer
		Dim TeamDefRebounds As Integer
		Dim TeamSteals As Integer
		Dim TeamBlocks As Integer
		Dim TeamTurnovers As Integer
		Dim OpponentFGA As Integer
		Dim OpponentFGM As Integer
		Dim OpponentFTA As Integer
		Dim OpponentFTM As Integer
		Dim OpponentFG3PA As Integer
		Dim OpponentFG3PM As Integer
		Dim OpponentPoints As Integer
		Dim OpponentAssists As Integer
		Dim OpponentOffRebounds As Integer
		Dim OpponentDefRebounds As Integer
		Dim OpponentSteals As Integer
		Dim OpponentBlocks As Integer
		Dim OpponentTurnovers As Integer
		''' <summary>
		''' LineupCombo is Integer and LineupStat is Long, so lineup accumulations can grow past
		''' Integer.MaxValue.
		''' </summary>
		Dim LineupCombo(,) As Integer
		Dim LineupStat(,) As Long

		''' <summary>
		''' LineupCombo becomes 6 × 501 and LineupStat 23 × 501, with rows 0 to 22. Because both
		''' share the column bound of 500, one column index addresses the same lineup in both grids.
		''' </summary>
		Public Sub Initialize()
			ReDim LineupCombo(5, 500)
			ReDim LineupStat(22, 500) 'TeamG,TeamFGA,TeamFGM,TeamPoints,TeamAssists,TeamOffRebounds,TeamDefRebounds,
			'OpponentFGA,OpponentFGM,OpponentPoints,Starter,TeamMIN, TeamFTA, TeamFTM, TeamFG3PA, TeamFG3PM, TeamSteals, TeamBlocks, 
			'TeamTurnovers, OpponentAssists, OpponentOffRebounds, OpponentDefRebounds
		End Sub

	End Structure

	''' <summary>
	''' Holds seven parallel arrays, and Initialize gives each one upper bound 31, 32 slots. The
	''' same index therefore reaches matching name, value, team, year, opponent and home entries.
	''' </summary>
	Public Structure TeamRecord_Input
		Dim ID As Integer
		Dim FirstName() As String
		Dim LastName() As String
		Dim dValue() As Double
		Dim iTeam() As Integer
		Dim iYear() As Integer
		Dim iOpp() As Integer
		Dim iHome() As Integer

		Public Sub Initialize()
			ReDim FirstName(31)
			ReDim LastName(31)
			ReDim dValue(31)
			ReDim iTeam(31)
			ReDim iYear(31)
			ReDim iOpp(31)
			ReDim iHome(31)
		End Sub

	End Structure

	''' <summary>
	''' Award entry with only scalar fields, so it needs no Initialize and starts with zeros and
	''' Nothing strings.
	''' </summary>
	Public Structure Award_Input
		Dim AwardId As Integer
		Dim PlayerID As Integer
		Dim Season As Integer
		Dim Month As Integer
		Dim Week As Integer
		Dim PlayerName As String
		Dim TeamName As String
		Dim Award As String
	End Structure

	''' <summary>
	''' College record made only of scalar fields, usable without any setup.
	''' </summary>
	Public Structure College_Input
		Dim CollegeID As Integer
		Dim CollegeName As String
		Dim NickName As String
		Dim Abbrev As String
		Dim CollegeLogo As String
		Dim Region As Integer
		Dim NumDrafted As Integer
		Dim HighestDrafted As Integer
		Dim NumFirstPicks As Integer
		Dim NumTopFivePicks As Integer
		Dim Prestige As Integer
	End Structure

	''' <summary>
	''' Holds count fields that are all Integer except lUniquePIDs, which is Long.
	''' </summary>
	Public Structure Config_Input
		Dim iAwards As Integer
		Dim iPlayers As Integer
		Dim iNonPlayers As Integer
		Dim iTeams As Integer
		Dim iSummerTeams As Integer
		Dim iCurrentStats As Integer
		Dim iDLeagueStats As Integer
		Dim iPlayoffStats As Integer
		Dim iInjuries As Integer
		Dim iTransactions As Integer
		Dim iSuggestions As Integer
		Dim iColleges As Integer
		Dim iCountries As Integer
		Dim iRookies As Integer
		Dim iFAs As Integer
		Dim lUniquePIDs As Long
	End Structure

	''' <summary>
	''' Four-integer record with no arrays and no setup.
	''' </summary>
	Public Structure GameLog_Input
		Dim Home As Integer
		Dim Visitor As Integer
		Dim GameKey As Integer
		Dim GameType As Integer
	End Structure

	''' <summary>
	''' One player's line for one game. Every field is a scalar, so it needs no Initialize.
	''' </summary>
	Public Structure GameStat_Input
		Dim GameDate As Integer
		Dim Team As String
		Dim Opponent As String
		Dim GameID As String
		Dim PlayerID As Integer
		Dim TeamID As Integer
		Dim OpponentID As Integer
		Dim HomeID As Integer
		Dim VisitorID As Integer
		Dim Minutes As Integer
		Dim FGA As Integer
		Dim FGM As Integer
		Dim FTA As Integer
		Dim FTM As Integer
		Dim FG3PA As Integer
		Dim FG3PM As Integer
		Dim Points As Integer
		Dim Assists As Integer
		Dim ORebs As Integer
		Dim DRebs As Integer
		Dim Steals As Integer
		Dim Blocks As Integer
		Dim Turnovers As Integer
		Dim Fouls As Integer
		Dim PlusMinus As Integer
		Dim Position As Integer
		Dim Starter As Boolean
		Dim Rookie As Boolean
		Dim StartingPosition As Integer
	End Structure

	''' <summary>
	''' Injury definition with a name, a code, a maximum time and one integer per affected skill
	''' area; it has no arrays.
	''' </summary>
	Public Structure Injury_Input
		Dim InjuryID As Integer
		Dim InjuryName As String
		Dim InjuryCode As Integer
		Dim MaxTime As Integer
		Dim EffScoring As Integer
		Dim EffHandling As Integer
		Dim EffPassing As Integer
		Dim EffRebounding As Integer
		Dim EffDefense As Integer
		Dim EffShooting As Integer
		Dim EffBlocking As Integer
		Dim EffStealing As Integer
		Dim EffEndurance As Integer
	End Structure

	''' <summary>
	''' Scalar-only record; all fields start at zero.
	''' </summary>
	Public Structure Suggestion_Input
		Dim SuggestionID As Integer
		Dim TeamID As Integer
		Dim SuggestedBy As Integer
		Dim SuggestedTo As Integer
		Dim Player As Integer
		Dim Length As Integer
		Dim TimeExpired As Integer
	End Structure

	''' <summary>
	''' Scalar-only record whose Action text starts as Nothing until assigned.
	''' </summary>
	Public Structure Transaction_Input
		Dim Season As Integer
		Dim GameDate As Integer
		Dim TeamID As Integer
		Dim Action As String
	End Structure

	''' <summary>
	''' UID is a Long like Config_Input.lUniquePIDs, while UniquePID is a String like
	''' Player_Input.UniqueID.
	''' </summary>
	Public Structure Unique_Input
		Dim UID As Long
		Dim UniquePID As String
	End Structure
End Module
