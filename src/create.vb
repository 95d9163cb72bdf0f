' Backs the league-creation start page: each load* handler sets the global CV_Mode and opens the
' next creation page, while the quick-start handler builds a whole league in memory before it
' leaves. Quick start reads the chosen abbreviation into sNameCheck, stops if a save file with
' that name already exists, and otherwise runs SetupQSLeague. That method fixes the CV_ creation
' options, creates a new League, then runs SetupTeams before SetupLeagueSettings. SetupTeams fills
' the global TeamList, SummerTeamList, TeamStatsList and NonPlayerList from SQLite tables, and
' SetupLeagueSettings then writes the rules, names, paths and salary tables onto League. Both
' steps read the shared CV_ globals, so those must be set before either runs.
Imports ElectricUI
Imports ElectricUI.Au.DataAccess
Imports System.IO
Public Class create
	Inherits BasePageHandler
	Implements ICustomPageBackground

	''' <summary>
	''' Holds the abbreviation read from the page's "s1" value in loadQuickStart; it names the save
	''' file checked for on disk and becomes save-name slot 0 in SetupLeagueSettings.
	''' </summary>
	Public sNameCheck As String

	''' <summary>
	''' The page does no work at load start, script-context creation, close-down or unload; only
	''' OnLoadEnd acts.
	''' </summary>
	Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Collections.Specialized.NameValueCollection)

	End Sub
	Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

	End Sub
	Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Collections.Specialized.NameValueCollection)
		webui.setCenterWindowRegion(" ")
	End Sub
	Public Overrides Sub CloseDown(webui As WebUI)

	End Sub
	Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

	End Sub

	''' <summary>
	''' Supplies this page's own background image through ICustomPageBackground.
	''' </summary>
	Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL

		Return "app://backgrounds/createbg.jpg"

	End Function

	''' <summary>
	''' Challenge and quick start both use mode 0, but challenge goes on to create2.html while quick
	''' start skips straight to create4.html after building the league itself.
	''' </summary>
	Public Function loadChallenge(webui As ElectricUI.WebUI, jsonObj As Object)
		CV_Mode = 0
		webui.GoToPage("create2.html", True)
	End Function
	''' <summary>
	''' Reads the abbreviation, checks for an existing save, and only then builds and opens the
	''' league; on a name clash the user stays on this page.
	''' </summary>
	Public Function loadQuickStart(webui As ElectricUI.WebUI, jsonObj As Object)
		sNameCheck = HelperLib.getValueFromJSDataObject(jsonObj, "s1", Nothing)
		CV_Mode = 0
		' The save file is looked for as <abbreviation>.pbb under app/disk/saves beside the
		' application, so an abbreviation already in use there blocks quick start.
		If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & sNameCheck & ".pbb") = True Then
			' The toast goes through the global g_webUI rather than the webui argument, and
			' nothing else happens: no league is built and no page change occurs.
			g_webUI.executeJavaScript("_e.include.msgboxToast('You already have a saved game with that abbreviation. Choose another abbreviation or remove the folder and the .pbb file with the corresponding abbreviation in your DDSPB22/app/disk/saves directory')")
		Else
			' SetupQSLeague must finish before the page change, because create4.html follows a
			' League and team lists that it creates.
			SetupQSLeague()
			webui.GoToPage("create4.html", True)
		End If
	End Function
	Public Function loadSandbox(webui As ElectricUI.WebUI, jsonObj As Object)
		CV_Mode = 1
		webui.GoToPage("create2.html", True)
	End Function
	''' <summary>
	''' Mode 2 is the only entry here that also stores the "s1" value, into CV_CommPW, before moving
	''' on.
	''' </summary>
	Public Function loadMP(webui As ElectricUI.WebUI, jsonObj As Object)
		CV_Mode = 2
		CV_CommPW = HelperLib.getValueFromJSDataObject(jsonObj, "s1", Nothing)
		webui.GoToPage("create2.html", True)
	End Function
	Public Function loadUniverse(webui As ElectricUI.WebUI, jsonObj As Object)
		CV_Mode = 3
		webui.GoToPage("create2.html", True)
	End Function


	''' <summary>
	''' Fixes every creation option that the custom path would take from the user, then builds the
	''' league; the order matters because SetupTeams reads these CV_ values and SetupLeagueSettings
	''' reads the lists SetupTeams fills.
	''' </summary>
	Private Sub SetupQSLeague()
		CV_Fictionalize = False
		CV_Offseason = False
		CV_RosterType = 0 'original
		' With CV_RosterType 0, SetupTeams reads teams from default.db and ignores this path, but
		' it still reads the staff (Nonplayers) table from this file.
		CV_RosterSource = My.Application.Info.DirectoryPath & "/app/data/playercreation.db"
		CV_RandomClass = False
		CV_DeleteData = False
		CV_ClearInjuries = False
		CV_ResetPicks = False
		CV_StartYear = "2021"
		' CV_NumTeams picks which TeamsN table SetupTeams reads; "30" selects Teams30.
		CV_NumTeams = "30"
		CV_DisableEuro = True
		' A fresh League must exist before SetupTeams, which writes League.TotalOIDs at its end.
		League = New clsLeague
		SetupTeams()
		SetupLeagueSettings()
	End Sub

	''' <summary>
	''' The quick start's league settings, read from the CV_ values (create3 gives them to a custom
	''' league); League and the team lists must exist.
	''' </summary>
	Friend Sub SetupLeagueSettings()
		' Set here as globals so any later step that reads them sees random owners and potentials
		' on.
		CV_RandomOwner = True
		CV_RandomPotential = True

		With League
			.AllowSummerInjuries = True
			.ASGDone = False
			.AutoSim = False
			.AutoDepth = False
			.AutoManage = False
			.AutoOffseason = False
			.AutoSave = False

			.CanBeFired = True
			.ConsecutivePicksRule = False
			.NinetyDayRule = False
			.SixtyDayRule = False
			.ThirtyDayRule = False
			.InitialDraft = False
			.DunkDone = False
			.FinanceModel = 0
			.LotteryType = 1
			.MakeGameLogs = False

			.IgnoreMilestones = False
			.InjuryFactor = 100
			.ThreeFactor = 100
			.PaceAdjustment = 0
			.ShowPriorSimDay = True
			' IgnoreForeign mirrors CV_DisableEuro, the same flag that makes SetupTeams skip the
			' TeamsEuro table.
			If CV_DisableEuro = True Then
				.IgnoreForeign = True
			Else
				.IgnoreForeign = False
			End If

			.IsMPLeague = False
			.GameType = 0
			.LastHTML = 0
			.LeagueLoaded = 0
			.LocalMode = False
			' RandomDraftClass simply mirrors CV_RandomClass, which quick start sets to False.
			If CV_RandomClass = True Then
				.RandomDraftClass = True
			Else
				.RandomDraftClass = False
			End If

			.LuxuryCap = 136606000
			.OutputPBP = False
			' NumTeams and SeasonID are taken from the CV_ values that SetupQSLeague set, "30" and
			' "2021" for quick start.
			.NumTeams = CV_NumTeams
			.SimStyle = 1
			' NumDivisions is 6, yet twelve division names are set: slots 7 and 8 are "n/a" and
			' slots 9 to 12 carry their own names.
			.NumDivisions = 6
			.SetPlayoffType("7-7-7-7")
			.SetDivName("Atlantic", 1)
			.SetDivName("Central", 2)
			.SetDivName("Southeast", 3)
			.SetDivName("Southwest", 4)
			.SetDivName("Northwest", 5)
			.SetDivName("Pacific", 6)
			.SetDivName("n/a", 7)
			.SetDivName("n/a", 8)
			.SetDivName("East", 9)
			.SetDivName("South", 10)
			.SetDivName("Central", 11)
			.SetDivName("West", 12)

			' Conference slots 1 and 2 are the two main conferences; slots 3 to 11 carry the other
			' league names.
			.SetConfName("Eastern", 1)
			.SetConfName("Western", 2)
			.SetConfName("Adriatic League", 3)
			.SetConfName("Aegean League", 4)
			.SetConfName("Baltic League", 5)
			.SetConfName("Central League", 6)
			.SetConfName("French League", 7)
			.SetConfName("Italian League", 8)
			.SetConfName("Mediterranean League", 9)
			.SetConfName("Russian League", 10)
			.SetConfName("Spanish League", 11)

			.SetDDSCBPath("none")
			.RookieGameDone = False
			.SalaryCap = 112414000
			.SeasonID = CV_StartYear
			.SetLeagueLogoPath("DDSPB.png", 1)
			.SetLeagueLogoPath("DDSPBD.png", 2)
			.SetLeagueLogoPath("DDSPBE.png", 3)
			.SetLeagueName("Pro Basketball League", 1)
			.SetLeagueName("Developmental Basketball League", 2)
			.SetLeagueName("European Basketball League", 3)

			' Save-name slot 0 is the user's abbreviation, the same name the .pbb file check used;
			' slots 1 to 3 get fixed short names that line up with the three league names and
			' logos above.
			.SetSaveName(sNameCheck, 0)
			.SetSaveName("PBL", 1)
			.SetSaveName("DBL", 2)
			.SetSaveName("EBL", 3)

			' LeagueMax uses indexes 0 to 10 in three bands: 0 to 6 share one value, 7 to 9 a
			' higher one, and 10 the highest.
			For i As Integer = 0 To 6
				.SetLeagueMax(28103500, i)
			Next i
			For i As Integer = 7 To 9
				.SetLeagueMax(33724200, i)
			Next i
			.SetLeagueMax(39344900, 10)

			' LeagueMin fills the same indexes 0 to 10, rising with each index.
			.SetLeagueMin(925258, 0)
			.SetLeagueMin(1489065, 1)
			.SetLeagueMin(1669178, 2)
			.SetLeagueMin(1729217, 3)
			.SetLeagueMin(1789256, 4)
			.SetLeagueMin(1939350, 5)
			.SetLeagueMin(2089448, 6)
			.SetLeagueMin(2239544, 7)
			.SetLeagueMin(2389641, 8)
			.SetLeagueMin(2401537, 9)
			.SetLeagueMin(2641691, 10)

			' Rookie amounts are set for slots 1 to 32 and fall as the slot number rises.
			.SetRookie(8375100, 1)
			.SetRookie(7493400, 2)
			.SetRookie(6729300, 3)
			.SetRookie(6067000, 4)
			.SetRookie(5494100, 5)
			.SetRookie(4990000, 6)
			.SetRookie(4555300, 7)
			.SetRookie(4173200, 8)
			.SetRookie(3836000, 9)
			.SetRookie(3644200, 10)
			.SetRookie(3462000, 11)
			.SetRookie(3289000, 12)
			.SetRookie(3124500, 13)
			.SetRookie(2968500, 14)
			.SetRookie(2819700, 15)
			.SetRookie(2678900, 16)
			.SetRookie(2544800, 17)
			.SetRookie(2417700, 18)
			.SetRookie(2308800, 19)
			.SetRookie(2216400, 20)
			.SetRookie(2127700, 21)
			.SetRookie(2042700, 22)
			.SetRookie(1961100, 23)
			.SetRookie(1882700, 24)
			.SetRookie(1807200, 25)
			.SetRookie(1747400, 26)
			.SetRookie(1696900, 27)
			.SetRookie(1686400, 28)
			.SetRookie(1674300, 29)
			.SetRookie(1662100, 30)
			.SetRookie(1650033, 31)
			.SetRookie(1617027, 32)

			' Rescales every max and min by SalaryCap / 112414000, the base cap set above,
			' truncating with Int; with the cap unchanged the ratio is 1 and nothing moves, but a
			' doubled cap of 224828000 would turn the index-0 minimum of 925258 into 1850516.
			For i As Integer = 0 To 10
				.SetLeagueMax(Int(.GetLeagueMax(i) * (.SalaryCap / 112414000)), i)
				.SetLeagueMin(Int(.GetLeagueMin(i) * (.SalaryCap / 112414000)), i)
			Next i
			' The rookie scale gets the same cap ratio over slots 1 to 32, so these loops must
			' stay after both the cap and the tables are set.
			For i As Integer = 1 To 32
				.SetRookie(Int(.GetRookie(i) * (.SalaryCap / 112414000)), i)
			Next i

			.SetChampName("Pro Championship", 1)
			.SetChampName("D-League Championship", 2)
			.SetChampName("EBL Championship", 3)
			.SetChampName("European Cup", 4)
			.SetFTPPassword("none")
			.SetFTPSite("none")
			.SetFTPPath("LeagueFiles")
			.SetFTPUser("none")
			' Court, logo, photo, jersey and owner image folders all sit under the application's
			' graphics directory.
			.SetCourtPath(My.Application.Info.DirectoryPath & "/graphics/courts/")
			.SetLogoPath(My.Application.Info.DirectoryPath & "/graphics/logos/")

			.SetPhotoPath(My.Application.Info.DirectoryPath & "/graphics/players/")
			.SetJerseyPath(My.Application.Info.DirectoryPath & "/graphics/jerseys/")
			.SetNonPlayerPhotoPath(My.Application.Info.DirectoryPath & "/graphics/nonplayers/")
			.SetOwnerPhotoPath(My.Application.Info.DirectoryPath & "/graphics/owners/")

			.SimReminder = True
			.StopOnEmail = True
			.StopOnInjury = True
			.TeamLoaded = 0
			.ThreePointDone = False

			' In SetupQSLeague, SetupTeams has already filled NonPlayerList by now, so this count
			' matches the staff loaded there.
			.TotalOIDs = NonPlayerList.Count()
			.TotalPIDs = 0
			.TotalGames = 0

			.UseForeign = True
			.UseHighSchool = False
			.UseInteraction = True
			.UseOutsideRookies = False
			.RandomTraits = True
			.RatingMode = 1
			.DynamicRatings = False
			.Historical = False
			.UseInflation = False
		End With
		' Cleared after the With block, outside League; this is another CV_ global rather than a
		' league property.
		CV_RandomFaces = False

	End Sub


	''' <summary>
	''' Builds the team and staff lists in a fixed ID layout: main-league teams fill IDs 1 to 32
	''' (blank padding where the table has fewer), then TeamsD IDs 33 to 64, then TeamsEuro IDs 65
	''' to 136 unless CV_DisableEuro is set, and finally the staff list.
	''' </summary>
	Private Sub SetupTeams()
		Dim xTeam As clsTeam
		Dim xStat As clsTeamStat
		Dim DBFull As String
		Dim iCount As Integer
		Dim xFake As CFictional

		xFake = New CFictional

		' Roster type 0 reads teams from default.db; any other type reads them from
		' CV_RosterSource.
		If CV_RosterType = 0 Then 'orig
			DBFull = My.Application.Info.DirectoryPath & "/app/data/default.db"
		Else
			DBFull = CV_RosterSource
		End If
		' Each SQLite handle here is opened with the same two flags; the code never closes one and
		' only drops the reference to it before opening the next.
		Dim dbAccess As SQLite = New SQLite(DBFull, True, False)

		iCount = 0
		TeamList = New clsTeamList
		SummerTeamList = New clsTeamList

		xTeam = New clsTeam
		TeamStatsList = New clsTeamStatsList
		xStat = New clsTeamStat

		' Starts as an empty list, so a CV_NumTeams value with no matching table below loads no
		' teams; all 32 main slots then become blank padding.
		Dim loadData = New List(Of Dictionary(Of String, Object))()
		' The offseason table is always Teams30OS, whatever CV_NumTeams is.
		If CV_Offseason = True Then
			loadData = dbAccess.loadDataListSQL("SELECT * FROM Teams30OS WHERE TeamID > 0 and TeamID <= 30 ORDER BY TeamID")
		Else
			' Each supported count has its own table, with the query limited to TeamIDs 1 to N and
			' sorted, so rows arrive as IDs 1, 2, 3 and so on in list order.
			If CV_NumTeams = 32 Then
				loadData = dbAccess.loadDataListSQL("SELECT * FROM Teams32 WHERE TeamID > 0 and TeamID <= 32 ORDER BY TeamID")
			ElseIf CV_NumTeams = 30 Then
				loadData = dbAccess.loadDataListSQL("SELECT * FROM Teams30 WHERE TeamID > 0 and TeamID <= 30 ORDER BY TeamID")
			ElseIf CV_NumTeams = 29 Then
				loadData = dbAccess.loadDataListSQL("SELECT * FROM Teams29 WHERE TeamID > 0 and TeamID <= 29 ORDER BY TeamID")
			ElseIf CV_NumTeams = 27 Then
				loadData = dbAccess.loadDataListSQL("SELECT * FROM Teams27 WHERE TeamID > 0 and TeamID <= 27 ORDER BY TeamID")
			ElseIf CV_NumTeams = 25 Then
				loadData = dbAccess.loadDataListSQL("SELECT * FROM Teams25 WHERE TeamID > 0 and TeamID <= 25 ORDER BY TeamID")
			ElseIf CV_NumTeams = 23 Then
				loadData = dbAccess.loadDataListSQL("SELECT * FROM Teams23 WHERE TeamID > 0 and TeamID <= 23 ORDER BY TeamID")
			ElseIf CV_NumTeams = 22 Then
				loadData = dbAccess.loadDataListSQL("SELECT * FROM Teams22 WHERE TeamID > 0 and TeamID <= 22 ORDER BY TeamID")
			ElseIf CV_NumTeams = 16 Then
				loadData = dbAccess.loadDataListSQL("SELECT * FROM Teams16 WHERE TeamID > 0 and TeamID <= 16 ORDER BY TeamID")
			ElseIf CV_NumTeams = 12 Then
				loadData = dbAccess.loadDataListSQL("SELECT * FROM Teams12 WHERE TeamID > 0 and TeamID <= 12 ORDER BY TeamID")
			ElseIf CV_NumTeams = 10 Then
				loadData = dbAccess.loadDataListSQL("SELECT * FROM Teams10 WHERE TeamID > 0 and TeamID <= 10 ORDER BY TeamID")
			ElseIf CV_NumTeams = 9 Then
				loadData = dbAccess.loadDataListSQL("SELECT * FROM Teams9 WHERE TeamID > 0 and TeamID <= 9 ORDER BY TeamID")
			ElseIf CV_NumTeams = 8 Then
				loadData = dbAccess.loadDataListSQL("SELECT * FROM Teams8 WHERE TeamID > 0 and TeamID <= 8 ORDER BY TeamID")
			End If
		End If
		' iCount tracks how many main-league rows were read, so the padding below can start at the
		' next free ID.
		For Each row In loadData
			iCount = iCount + 1
			xTeam = New clsTeam
			xStat = New clsTeamStat

			With xTeam
				.AffilID = row("Affiliate")
				.AltNoColor = row("AltNoColor")
				.AvgAttend = 0
				.AwayLosses = 0
				.AwayNoColor = row("AwayNoColor")
				.AwayWins = 0
				.Capacity = row("Capacity")
				.CapStatus = 0
				.Cash = 0
				.CityID = row("CityID")
				.ConferenceID = row("ConferenceID")
				.ConfLosses = 0
				.ConfWins = 0
				.Country = 1
				.DivisionID = row("DivisionID")
				.DivLosses = 0
				.DivWins = 0
				' DraftRank, PlayoffSeed, Wins and Losses come from the table for main-league
				' teams, while D-league teams get 0 for these.
				.DraftRank = row("DraftOrder")
				.EuroComp = 0
				.EuroGroup = ""
				.ExecutiveSeats = row("ExecutiveSeats")
				.GamesPlayed = 0
				.GMID = row("GMID")
				.HomeLosses = 0
				.HomeNoColor = row("HomeNoColor")
				.HomeWins = 0
				.HumanOwned = False
				.Losses = row("Losses")
				.ManageDLLineup = False
				.ManageDLRoster = False
				.MLEAmount = 0
				.NumInactive = 0
				.NumPlayers = 0
				.OfferedLowException = False
				.OfferedMidException = False
				.OrigID = row("OrigID")
				.Overall = row("Overall")
				.OwnerPatience = row("OwnerPatience")
				.OwnerSpend = row("OwnerSpend")
				.OwnerStar = row("OwnerStar")
				.OwnerWin = row("OwnerWin")
				.PlanSpend = 0
				.PlanWin = 0
				.PlayoffLosses = 0
				.PlayoffSeed = row("PlayoffSeed")
				.PlayoffWins = 0
				.PrimeColor = row("PrimeColor")
				.RankCurrent = 0
				.RankLast = 0
				.SecondColor = row("SecondColor")
				.SetAltJerseyPath(row("AltJerseyPath"))
				.SetArena(row("Arena"))
				.SetAwayJerseyPath(row("AwayJerseyPath"))
				.SetCityName(row("CityName"))
				.SetCoachID(row("CoachID"), 1)
				.SetCoachID(row("Coach2ID"), 2)
				.SetCoachID(row("Coach3ID"), 3)
				.SetCoachID(row("Coach4ID"), 4)
				For i As Integer = 1 To 4
					.SetCoachOffering(0, i)
					.SetCoachOfferSalary(0, i)
					.SetCoachOfferYears(0, i)
				Next i

				.SetCourtPath(row("CourtPath"))
				For i As Integer = 1 To 20
					.SetCurrentPlayers(0, i)
					.SetLastYearPlayers(0, i)
				Next i
				For i As Integer = 1 To 2
					.SetTwoWayPlayers(0, i)
				Next i
				For i As Integer = 1 To 7
					.SetCutSalary(0, i)
				Next i
				For i As Integer = 1 To 15
					.SetDepthChart(0, i)
				Next i
				For i As Integer = 1 To 5
					.SetDefDepth(0, i)
					.SetDefAssign(0, i)
					.SetDefMatchup(0, i)
				Next i
				.OffStrat = 1
				.DefM2MStrat = 1
				For i As Integer = 1 To 6
					.SetOffPlays(0, i)
				Next i
				' Outside the offseason a team owns all six of its own picks; in the offseason
				' picks 1 and 2 come from the Pick1 and Pick2 columns and only picks 3 to 6 are
				' its own.
				If CV_Offseason = False Then
					For i As Integer = 1 To 6
						.SetDraftPicks(row("TeamID"), i)
					Next i
				Else
					.SetDraftPicks(row("Pick1"), 1)
					.SetDraftPicks(row("Pick2"), 2)
					For i As Integer = 3 To 6
						.SetDraftPicks(row("TeamID"), i)
					Next i
				End If
				.SetHomeJerseyPath(row("HomeJerseyPath"))
				.SetJerseyFont("Arial")
				.SetLogoPath(row("LogoPath"))
				.SetOwnerName(row("OwnerName"))
				.SetOwnerPhoto("000.jpg")
				.SetRetiredJerseyPath(row("RetiredJerseyPath"))
				For i As Integer = 1 To 5
					For j As Integer = 1 To 26
						.SetSubMatrix(0, i, j)
						.SetLockedMatrix(0, i, j)
					Next j
				Next i
				For i As Integer = 1 To 5
					.SetTC_Pos_Def(0, i)
					.SetTC_Pos_Hdl(0, i)
					.SetTC_Pos_Off(0, i)
					.SetTC_Pos_Pass(0, i)
					.SetTC_Pos_Reb(0, i)
				Next i
				.SetTeamAbbrev(row("TeamAbbrev"))
				.SetTeamName(row("TeamName"))

				' The head-to-head arrays run 1 to 136, matching the highest team ID this method
				' can create.
				For i As Integer = 1 To 136
					.SetvsTeamL(0, i)
					.SetvsTeamW(0, i)
				Next i
				.StillInPlayoffs = False
				.TC_Team_DefSet = 0
				.TC_Team_Film = 0
				.TC_Team_OffSet = 0
				.TC_Team_Running = 0
				.TC_Team_Scrimmage = 0
				.TC_Team_Strategy = 0
				.TeamChampionships = row("TeamChampionships")
				.TeamFansPct = row("TeamFansPct")

				.TeamID = row("TeamID")
				.TeamLosses = row("TeamLosses")
				.TeamPlayoffs = row("TeamPlayoffs")
				.TeamSalary = 0
				.TeamWins = row("TeamWins")
				.TotalAttend = 0
				.TotalCutSalary = 0
				.UseCoachSetting = True
				.UsedLowException = False
				.UsedMidException = False
				.Wins = row("Wins")
				.YearBuilt = row("YearBuilt")
				.YearsOwned = 0
				' WinPct is a per-mille value truncated by Int: a 50-32 record gives 50 / 82 *
				' 1000 = 609.75, stored as 609, and 0-0 falls to 0 instead of dividing by zero.
				If (.Wins + .Losses) > 0 Then
					.WinPct = Int(.Wins / (.Wins + .Losses) * 1000)
				Else
					.WinPct = 0
				End If

			End With
			With xStat
				.TeamID = row("TeamID")
				.TeamAssists = 0
				.TeamBlocks = 0
				.TeamG = 0
				.TeamPoints = 0
				.TeamOffRebounds = 0
				.TeamDefRebounds = 0
				.TeamSteals = 0
				.TeamTurnovers = 0
				.OpponentAssists = 0
				.OpponentBlocks = 0
				.OpponentPoints = 0
				.OpponentOffRebounds = 0
				.OpponentDefRebounds = 0
				.OpponentSteals = 0
				.OpponentTurnovers = 0
				' Only main-league stat objects get their 5-by-500 lineup combos and 22-by-500
				' lineup stats zeroed; D-league and Euro stat objects get just a TeamID.
				For i As Integer = 1 To 5
					For j As Integer = 1 To 500
						.SetLineupCombo(0, i, j)
					Next j
				Next i
				For i As Integer = 1 To 22
					For j As Integer = 1 To 500
						.SetLineupStat(0, i, j)
					Next j
				Next i
			End With
			' For a created roster or a fictionalized league the GM and all four coach slots are
			' cleared, because the staff list is then built by FictionalCoaches instead of from
			' the table.
			If CV_RosterType = 1 Or CV_Fictionalize = True Then
				xTeam.GMID = 0
				xTeam.SetCoachID(0, 1)
				xTeam.SetCoachID(0, 2)
				xTeam.SetCoachID(0, 3)
				xTeam.SetCoachID(0, 4)
			End If

			' The same xTeam is added to both TeamList and SummerTeamList; SummerTeamList only
			' ever receives main-league and padding teams.
			TeamList.Add(xTeam)
			TeamStatsList.Add(xStat)
			SummerTeamList.Add(xTeam)
		Next

		' Pads the main league up to TeamID 32 with bare teams, so the D-league teams that follow
		' keep list positions after 32; with 30 real teams, IDs 31 and 32 become blank.
		If iCount < 32 Then
			For i As Integer = iCount + 1 To 32
				xTeam = New clsTeam
				xStat = New clsTeamStat
				xTeam.TeamID = i
				xStat.TeamID = i
				TeamList.Add(xTeam)
				TeamStatsList.Add(xStat)
				SummerTeamList.Add(xTeam)
			Next i
		End If

		dbAccess = Nothing
		' D-league and Euro teams always come from default.db, whatever the roster type.
		DBFull = My.Application.Info.DirectoryPath & "/app/data/default.db"
		dbAccess = New SQLite(DBFull, True, False)
		' D-league rows carry TeamIDs 33 to 64 and are appended straight after the 32 main slots.
		loadData = dbAccess.loadDataListSQL("SELECT * FROM TeamsD WHERE TeamID > 32 and TeamID <= 64 ORDER BY TeamID")
		For Each row In loadData
			xTeam = New clsTeam
			xStat = New clsTeamStat
			With xTeam
				.AffilID = 0
				.AltNoColor = row("AltNoColor")
				.AvgAttend = 0
				.AwayLosses = 0
				.AwayNoColor = row("AwayNoColor")
				.AwayWins = 0
				.Capacity = row("Capacity")
				.CapStatus = 0
				.Cash = 0
				.CityID = row("CityID")
				.ConferenceID = row("ConferenceID")
				.ConfLosses = 0
				.ConfWins = 0
				.Country = 1
				' D-league teams have no separate division: DivisionID copies ConferenceID, and
				' OrigID is their own TeamID.
				.DivisionID = row("ConferenceID")
				.DivLosses = 0
				.DivWins = 0
				.DraftRank = 0
				.EuroComp = 0
				.EuroGroup = ""
				.ExecutiveSeats = row("ExecutiveSeats")
				.GamesPlayed = 0
				.GMID = row("GMID")
				.HomeLosses = 0
				.HomeNoColor = row("HomeNoColor")
				.HomeWins = 0
				.HumanOwned = False
				.Losses = 0
				.ManageDLLineup = False
				.ManageDLRoster = False
				.MLEAmount = 0
				.NumInactive = 0
				.NumPlayers = 0
				.OfferedLowException = False
				.OfferedMidException = False
				.OrigID = row("TeamID")
				.Overall = row("Overall")
				.OwnerPatience = row("OwnerPatience")
				.OwnerSpend = row("OwnerSpend")
				.OwnerStar = row("OwnerStar")
				.OwnerWin = row("OwnerWin")
				.PlanSpend = 0
				.PlanWin = 0
				.PlayoffLosses = 0
				.PlayoffSeed = 0
				.PlayoffWins = 0
				.PrimeColor = row("PrimeColor")
				.RankCurrent = 0
				.RankLast = 0
				.SecondColor = row("SecondColor")
				.SetAltJerseyPath(row("AltJerseyPath"))
				.SetArena(row("Arena"))
				.SetAwayJerseyPath(row("AwayJerseyPath"))
				.SetCityName(row("CityName"))
				.SetCoachID(row("CoachID"), 1)
				.SetCoachID(row("Coach2ID"), 2)
				.SetCoachID(row("Coach3ID"), 3)
				.SetCoachID(row("Coach4ID"), 4)
				For i As Integer = 1 To 4
					.SetCoachOffering(0, i)
					.SetCoachOfferSalary(0, i)
					.SetCoachOfferYears(0, i)
				Next i

				.SetCourtPath(row("CourtPath"))
				For i As Integer = 1 To 20
					.SetCurrentPlayers(0, i)
					.SetLastYearPlayers(0, i)
				Next i
				For i As Integer = 1 To 2
					.SetTwoWayPlayers(0, i)
				Next i
				For i As Integer = 1 To 7
					.SetCutSalary(0, i)
				Next i
				For i As Integer = 1 To 15
					.SetDepthChart(0, i)
				Next i
				For i As Integer = 1 To 5
					.SetDefDepth(0, i)
					.SetDefAssign(0, i)
					.SetDefMatchup(0, i)
				Next i
				.OffStrat = 1
				.DefM2MStrat = 1
				For i As Integer = 1 To 6
					.SetOffPlays(0, i)
				Next i
				For i As Integer = 1 To 6
					.SetDraftPicks(row("TeamID"), i)
				Next i

				.SetHomeJerseyPath(row("HomeJerseyPath"))
				.SetJerseyFont("Arial")
				.SetLogoPath(row("LogoPath"))
				.SetOwnerName(row("OwnerName"))
				.SetOwnerPhoto("000.jpg")
				.SetRetiredJerseyPath(row("RetiredJerseyPath"))
				For i As Integer = 1 To 5
					For j As Integer = 1 To 26
						.SetSubMatrix(0, i, j)
						.SetLockedMatrix(0, i, j)
					Next j
				Next i
				For i As Integer = 1 To 5
					.SetTC_Pos_Def(0, i)
					.SetTC_Pos_Hdl(0, i)
					.SetTC_Pos_Off(0, i)
					.SetTC_Pos_Pass(0, i)
					.SetTC_Pos_Reb(0, i)
				Next i
				.SetTeamAbbrev(row("TeamAbbrev"))
				.SetTeamName(row("TeamName"))
				For i As Integer = 1 To 136
					.SetvsTeamL(0, i)
					.SetvsTeamW(0, i)
				Next i
				.StillInPlayoffs = False
				.TC_Team_DefSet = 0
				.TC_Team_Film = 0
				.TC_Team_OffSet = 0
				.TC_Team_Running = 0
				.TC_Team_Scrimmage = 0
				.TC_Team_Strategy = 0
				.TeamChampionships = row("TeamChampionships")
				.TeamFansPct = row("TeamFansPct")
				.TeamID = row("TeamID")
				.TeamLosses = row("TeamLosses")
				.TeamPlayoffs = row("TeamPlayoffs")
				.TeamSalary = 0
				.TeamWins = row("TeamWins")
				.TotalAttend = 0
				.TotalCutSalary = 0
				.UseCoachSetting = True
				.UsedLowException = False
				.UsedMidException = False
				.WinPct = 0
				.Wins = 0
				.YearBuilt = row("YearBuilt")
				.YearsOwned = 0

			End With
			' Only the TeamID is set on D-league stat objects; they are added to TeamList and
			' TeamStatsList but not to SummerTeamList.
			With xStat
				.TeamID = row("TeamID")
			End With
			TeamList.Add(xTeam)
			TeamStatsList.Add(xStat)
		Next

		' Euro teams (IDs 65 to 136) are loaded only when CV_DisableEuro is False; quick start
		' sets it True, so none are created there.
		If CV_DisableEuro = False Then
			loadData = dbAccess.loadDataListSQL("SELECT * FROM TeamsEuro WHERE TeamID > 64 and TeamID <= 136 ORDER BY TeamID")
			For Each row In loadData
				xTeam = New clsTeam
				xStat = New clsTeamStat
				With xTeam
					.AffilID = 0
					.AltNoColor = row("AltNoColor")
					.AvgAttend = 0
					.AwayLosses = 0
					.AwayNoColor = row("AwayNoColor")
					.AwayWins = 0
					.Capacity = row("Capacity")
					.CapStatus = 0
					.Cash = 0
					.CityID = row("CityID")
					.ConferenceID = row("ConferenceID")
					.ConfLosses = 0
					.ConfWins = 0
					' Unlike the other groups, Euro teams take Country and EuroComp from the row
					' and have DivisionID 0.
					.Country = row("Country")
					.DivisionID = 0
					.DivLosses = 0
					.DivWins = 0
					.DraftRank = 0
					.EuroComp = row("EuroComp")
					.EuroGroup = ""
					.ExecutiveSeats = row("ExecutiveSeats")
					.GamesPlayed = 0
					.GMID = row("GMID")
					.HomeLosses = 0
					.HomeNoColor = row("HomeNoColor")
					.HomeWins = 0
					.HumanOwned = False
					.Losses = row("Losses")
					.ManageDLLineup = False
					.ManageDLRoster = False
					.MLEAmount = 0
					.NumInactive = 0
					.NumPlayers = 0
					.OfferedLowException = False
					.OfferedMidException = False
					.OrigID = row("TeamID")
					.Overall = row("Overall")
					.OwnerPatience = row("OwnerPatience")
					.OwnerSpend = row("OwnerSpend")
					.OwnerStar = row("OwnerStar")
					.OwnerWin = row("OwnerWin")
					.PlanSpend = 0
					.PlanWin = 0
					.PlayoffLosses = 0
					.PlayoffSeed = 0
					.PlayoffWins = 0
					.PrimeColor = row("PrimeColor")
					.RankCurrent = 0
					.RankLast = 0
					.SecondColor = row("SecondColor")
					' Euro jersey and logo file names are stored with a "eurojerseys/" or
					' "eurologos/" prefix, while the retired-jersey and court paths are not.
					.SetAltJerseyPath("eurojerseys/" & row("AltJerseyPath"))
					.SetArena(row("Arena"))
					.SetAwayJerseyPath("eurojerseys/" & row("AwayJerseyPath"))
					.SetCityName(row("CityName"))
					.SetCoachID(row("CoachID"), 1)
					.SetCoachID(row("Coach2ID"), 2)
					.SetCoachID(row("Coach3ID"), 3)
					.SetCoachID(row("Coach4ID"), 4)
					For i As Integer = 1 To 4
						.SetCoachOffering(0, i)
						.SetCoachOfferSalary(0, i)
						.SetCoachOfferYears(0, i)
					Next i

					.SetCourtPath(row("CourtPath"))
					For i As Integer = 1 To 20
						.SetCurrentPlayers(0, i)
						.SetLastYearPlayers(0, i)
					Next i
					For i As Integer = 1 To 2
						.SetTwoWayPlayers(0, i)
					Next i
					For i As Integer = 1 To 7
						.SetCutSalary(0, i)
					Next i
					For i As Integer = 1 To 15
						.SetDepthChart(0, i)
					Next i
					For i As Integer = 1 To 5
						.SetDefDepth(0, i)
						.SetDefAssign(0, i)
						.SetDefMatchup(0, i)
					Next i
					.OffStrat = 1
					.DefM2MStrat = 1
					For i As Integer = 1 To 6
						.SetOffPlays(0, i)
					Next i
					For i As Integer = 1 To 6
						.SetDraftPicks(row("TeamID"), i)
					Next i
					.SetHomeJerseyPath("eurojerseys/" & row("HomeJerseyPath"))
					.SetJerseyFont("Arial")
					.SetLogoPath("eurologos/" & row("LogoPath"))
					.SetOwnerName(row("OwnerName"))
					.SetOwnerPhoto("000.jpg")
					.SetRetiredJerseyPath(row("RetiredJerseyPath"))
					For i As Integer = 1 To 5
						For j As Integer = 1 To 26
							.SetSubMatrix(0, i, j)
							.SetLockedMatrix(0, i, j)
						Next j
					Next i
					For i As Integer = 1 To 5
						.SetTC_Pos_Def(0, i)
						.SetTC_Pos_Hdl(0, i)
						.SetTC_Pos_Off(0, i)
						.SetTC_Pos_Pass(0, i)
						.SetTC_Pos_Reb(0, i)
					Next i
					.SetTeamAbbrev(row("TeamAbbrev"))
					.SetTeamName(row("TeamName"))

					For i As Integer = 1 To 136
						.SetvsTeamL(0, i)
						.SetvsTeamW(0, i)
					Next i
					.StillInPlayoffs = False
					.TC_Team_DefSet = 0
					.TC_Team_Film = 0
					.TC_Team_OffSet = 0
					.TC_Team_Running = 0
					.TC_Team_Scrimmage = 0
					.TC_Team_Strategy = 0
					.TeamChampionships = row("TeamChampionships")
					.TeamFansPct = row("TeamFansPct")
					.TeamID = row("TeamID")
					.TeamLosses = row("TeamLosses")
					.TeamPlayoffs = row("TeamPlayoffs")
					.TeamSalary = 0
					.TeamWins = row("TeamWins")
					.TotalAttend = 0
					.TotalCutSalary = 0
					.UseCoachSetting = True
					.UsedLowException = False
					.UsedMidException = False
					.WinPct = 0
					.Wins = row("Wins")
					.YearBuilt = row("YearBuilt")
					.YearsOwned = 0
				End With
				With xStat
					.TeamID = row("TeamID")
				End With
				TeamList.Add(xTeam)
				TeamStatsList.Add(xStat)

			Next

		End If


		' The staff list is always rebuilt from empty, either by FictionalCoaches or from the
		' Nonplayers table.
		NonPlayerList = New clsNonPlayerList
		If CV_RosterType = 1 Or CV_Fictionalize = True Then
			xFake.FictionalCoaches(1, CV_NumTeams)
		Else
			Dim xNonPlayer As clsNonPlayer
			xNonPlayer = New clsNonPlayer
			dbAccess = Nothing
			' Staff are read from CV_RosterSource even for roster type 0, while teams for that
			' type came from default.db.
			DBFull = CV_RosterSource
			dbAccess = New SQLite(DBFull, True, False)
			' The offseason uses NonplayersOS instead of Nonplayers, matching the Teams30OS choice
			' for teams.
			If CV_Offseason = False Then
				loadData = dbAccess.loadDataListSQL("SELECT * FROM Nonplayers ORDER BY NonPlayerID")
			Else
				loadData = dbAccess.loadDataListSQL("SELECT * FROM NonplayersOS ORDER BY NonPlayerID")
			End If
			For Each row In loadData
				xNonPlayer = New clsNonPlayer
				With xNonPlayer
					.Age = row("Age")
					.Attitude = 100
					.CoachLevel = row("CoachLevel")
					.ContractYears = row("ContractYears")
					.Country = row("Country")
					.CrashDefReb = row("CrashDefReb")
					.CrashOffReb = row("CrashOffReb")
					.DefIntesity = row("DefIntensity")
					.Destiny = ChooseDestiny()
					.FireRating = 0
					.FullCtD = row("FullCtD")
					.GMExperience = row("GMExperience")
					.GMPlayoffs = row("GMPlayoffs")
					.GMTitles = row("GMTitles")
					.GMWinSeasons = row("GMWinSeasons")
					.Greed = row("Greed")
					.Gender = row("Gender")
					.IsCoach = row("Coach")
					.IsGM = row("GM")
					.IsHuman = False
					.NonPlayerID = row("NonPlayerID")
					.OffPace = row("OffPace")
					.Personality = row("Personality")
					.PlayerPref = row("PlayerPref")
					.Rotation = row("Rotation")
					' The per-team negotiation arrays span 1 to 136, one slot for each possible
					' team ID.
					For i As Integer = 1 To 136
						.SetChancesLeft(0, i)
						.SetCurrentDemand(0, i)
						.SetMinimumAccepting(0, i)
						.SetMinimumYears(0, i)
						.SetYearsDemand(0, i)
					Next i
					' Fills ContractPer into the first ContractYears of seven slots and zeros the
					' rest: ContractYears 3 with ContractPer 5000000 gives 5000000 in years 1 to 3
					' and 0 in years 4 to 7.
					For i As Integer = 1 To 7
						If i <= row("ContractYears") Then
							.SetContractYear(row("ContractPer"), i)
						Else
							.SetContractYear(0, i)
						End If
					Next i

					.SetDevPlayer(row("DevPlayers"), 1)
					.SetDevPlayer(row("DevPlayers_POT"), 2)
					.SetEvalDef(row("EvalDef"), 1)
					.SetEvalDef(row("EvalDef_POT"), 2)
					.SetEvalOff(row("EvalOff"), 1)
					.SetEvalOff(row("EvalOff_POT"), 2)
					.SetEvalPot(row("EvalPot"), 1)
					.SetEvalPot(row("EvalPot_POT"), 2)
					.SetExperience(row("ProCoachExperience"), 1)
					.SetExperience(row("DLCoachExperience"), 2)
					.SetExperience(row("EuroCoachExperience"), 3)
					.SetFirstName(row("FirstName"))
					.SetLastName(row("LastName"))
					.SetLosses(row("ProCoachLosses"), 1)
					.SetLosses(row("DLCoachLosses"), 2)
					.SetLosses(row("EuroCoachLosses"), 3)
					.SetNonPlayerPhoto("000.png")
					.CoachStyle = 0
					.SetPlayoffs(row("ProCoachPlayoffs"), 1)
					.SetPlayoffs(row("DLCoachPlayoffs"), 2)
					.SetPlayoffs(row("EuroCoachPlayoffs"), 3)
					.SetStrategy(row("Strategy"), 1)
					.SetStrategy(row("Strategy_POT"), 2)
					.SetTitles(row("ProCoachTitles"), 1)
					.SetTitles(row("DLCoachTitles"), 2)
					.SetTitles(row("EuroCoachTitles"), 3)
					.SetWins(row("ProCoachWins"), 1)
					.SetWins(row("DLCoachWins"), 2)
					.SetWins(row("EuroCoachWins"), 3)
					' Staff tied to a main-league team (source TeamID 1 to 32) must be remapped,
					' because the chosen TeamsN table can number teams differently from the
					' source; staff outside that range keep their source TeamID.
					If row("TeamID") > 0 And row("TeamID") <= 32 Then
						Dim TestTeam As Boolean
						TestTeam = False
						Dim tdLoadData = New List(Of Dictionary(Of String, Object))()
						Dim DBFull2 As String
						' This lookup opens its own database for each staff row in range, picked
						' by the same roster-type rule as the team load.
						If CV_RosterType = 0 Then 'original
							DBFull2 = My.Application.Info.DirectoryPath & "/app/data/default.db"
						Else
							DBFull2 = CV_RosterSource
						End If
						Dim dbAccess2 As SQLite = New SQLite(DBFull2, True, False)
						' Reads the TeamID and OrigID pairs of the table chosen by CV_NumTeams; an
						' unmatched count leaves tdLoadData empty, so every staff member in range
						' ends up unattached.
						If CV_NumTeams = 32 Then
							tdLoadData = dbAccess2.loadDataListSQL("SELECT TeamID, OrigID FROM Teams32 ORDER BY OrigID")
						ElseIf CV_NumTeams = 30 Then
							tdLoadData = dbAccess2.loadDataListSQL("SELECT TeamID, OrigID FROM Teams30 ORDER BY OrigID")
						ElseIf CV_NumTeams = 29 Then
							tdLoadData = dbAccess2.loadDataListSQL("SELECT TeamID, OrigID FROM Teams29 ORDER BY OrigID")
						ElseIf CV_NumTeams = 27 Then
							tdLoadData = dbAccess2.loadDataListSQL("SELECT TeamID, OrigID FROM Teams27 ORDER BY OrigID")
						ElseIf CV_NumTeams = 25 Then
							tdLoadData = dbAccess2.loadDataListSQL("SELECT TeamID, OrigID FROM Teams25 ORDER BY OrigID")
						ElseIf CV_NumTeams = 23 Then
							tdLoadData = dbAccess2.loadDataListSQL("SELECT TeamID, OrigID FROM Teams23 ORDER BY OrigID")
						ElseIf CV_NumTeams = 22 Then
							tdLoadData = dbAccess2.loadDataListSQL("SELECT TeamID, OrigID FROM Teams22 ORDER BY OrigID")
						ElseIf CV_NumTeams = 16 Then
							tdLoadData = dbAccess2.loadDataListSQL("SELECT TeamID, OrigID FROM Teams16 ORDER BY OrigID")
						ElseIf CV_NumTeams = 12 Then
							tdLoadData = dbAccess2.loadDataListSQL("SELECT TeamID, OrigID FROM Teams12 ORDER BY OrigID")
						ElseIf CV_NumTeams = 10 Then
							tdLoadData = dbAccess2.loadDataListSQL("SELECT TeamID, OrigID FROM Teams10 ORDER BY OrigID")
						ElseIf CV_NumTeams = 9 Then
							tdLoadData = dbAccess2.loadDataListSQL("SELECT TeamID, OrigID FROM Teams9 ORDER BY OrigID")
						ElseIf CV_NumTeams = 8 Then
							tdLoadData = dbAccess2.loadDataListSQL("SELECT TeamID, OrigID FROM Teams8 ORDER BY OrigID")
						End If
						' A staff member's source team is found by matching its TeamID against
						' OrigID, and the league TeamID of the matching row is taken; if several
						' rows match, the last one wins.
						For Each iRow In tdLoadData
							If iRow("OrigID") = row("TeamID") Then
								TestTeam = True
								.TeamID = iRow("TeamID")
							End If
						Next
						' When no team in this layout came from the staff member's source team,
						' they become unattached with TeamID 0 and all contract years cleared.
						If TestTeam = False Then
							.TeamID = 0
							.ContractYears = 0
							For i As Integer = 1 To 7
								.SetContractYear(0, i)
							Next i
						End If
					Else
						.TeamID = row("TeamID")
					End If
					' UniqueNPID repeats the source NonPlayerID.
					.UniqueNPID = row("NonPlayerID")
					.ZoneD = row("ZoneD")
					.SetNPPassword("password")
				End With
				NonPlayerList.Add(xNonPlayer)
			Next
		End If
		' Recomputed once the staff list is final, so TotalOIDs matches NonPlayerList whichever
		' branch built it.
		League.TotalOIDs = NonPlayerList.Count()




	End Sub

End Class
