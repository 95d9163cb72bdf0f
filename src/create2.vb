' Drives the second league-creation page: handlers read the user's choices (roster source, team
' count, start year and option flags) into shared CV_ settings, then build the league's team and
' non-player lists before moving on to the next page. loadCustomLeague or loadCustomFile can set
' CV_RosterSource first. loadContinue then fixes CV_RosterType and the other settings, creates a
' new League and calls SetupTeams, which reads those settings and so must run after them.
' SetupTeams fills TeamList, SummerTeamList and TeamStatsList from SQLite team tables, pads the
' league band to 32 IDs, and appends development and optional European teams. It then loads
' coaches and GMs into NonPlayerList, either from the roster database or through CFictional.
' returnPageInit supplies the year dropdown and the demo and historical-file flags the page starts
' with.
Imports ElectricUI
Imports ElectricUI.WebUI
Imports System.Collections.Specialized
Imports System.Text

''' <summary>
''' Page handler for this creation step. ICustomPageBackground lets it supply its own background
''' image through GetBackgroundURL, and the empty lifecycle overrides do nothing for their events.
''' </summary>
Public Class create2
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Public Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As NameValueCollection)

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As NameValueCollection)

        webui.setCenterWindowRegion(" ")

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub

    Public Overrides Function GetBackgroundURL() As String
        Return "app://backgrounds/createbg.jpg"
    End Function


    ''' <summary>
    ''' Shows a Windows file dialog rooted at the app's setup_files folder and reports, in a
    ''' dictionary under "found", whether a .db file was picked. A picked path goes straight into
    ''' the shared CV_RosterSource, which loadContinue and SetupTeams later read.
    ''' </summary>
    Public Function loadCustomLeague(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim strAns As Boolean

        Dim result = New Dictionary(Of String, Object)

        ' The dialog is created and shown inside runOnUIThread because Windows Forms dialogs have
        ' to run on the UI thread. The lambda writes its outcome into the captured local strAns.
        webui.runOnUIThread(Sub()

                                Dim openFileDialog1 As OpenFileDialog = New OpenFileDialog()

                                openFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\setup_files\"

                                openFileDialog1.Title = "Available Files"

                                openFileDialog1.Filter = "WELDAVIK:PB 2022 Roster Files|*.db"

                                ' On Cancel, CV_RosterSource keeps whatever value it held before,
                                ' so an earlier choice survives a cancelled dialog.
                                If openFileDialog1.ShowDialog() = DialogResult.Cancel Then

                                    strAns = False
                                Else
                                    CV_RosterSource = openFileDialog1.FileName

                                    strAns = True

                                End If


                            End Sub)

        ' strAns starts as False, so "found" is False unless the dialog lambda has set it True.
        result.Add("found", strAns)

        Return result


    End Function

    ''' <summary>
    ''' Alternative to loadCustomLeague that uses the web UI's own file prompt with the same filter
    ''' label, extension and start folder. The chosen path is both stored in CV_RosterSource and
    ''' returned to the caller as it is.
    ''' </summary>
    Public Function loadCustomFile(ByVal webui As WebUI, ByVal jsonObj As Object)

        CV_RosterSource = webui.OS.promptForFile("Select A Roster File", "WELDAVIK:PB 2022 Roster Files", "*.db", My.Application.Info.DirectoryPath & "\app\disk\setup_files\")

        Return CV_RosterSource
    End Function


    ''' <summary>
    ''' Commits the creation options from jsonObj into the shared CV_ settings, builds a fresh
    ''' League and its teams, then moves to create3.html. SetupTeams depends on every setting
    ''' assigned above its call.
    ''' </summary>
    Function loadContinue(ByVal webui As WebUI, ByVal jsonObj As Object)
        ' Both flags are reset first so a value from an earlier visit cannot carry over. Only the
        ' b4 branch turns CV_Fictionalize back on, and CV_Offseason stays False, which steers
        ' SetupTeams to the regular team and Nonplayers tables.
        CV_Fictionalize = False

        CV_Offseason = False


        ' The roster buttons are tested in the order b1a, b4, b2, b3, and the first one that is
        ' true wins. b1a and b4 both use the bundled playercreation.db as type 0, with b4 also
        ' fictionalizing; b2 uses historical.db as type 1. If none is true, CV_RosterType keeps
        ' its previous value.
        If HelperLib.getValueFromJSDataObject(jsonObj, "b1a", Nothing) = True Then
            CV_RosterType = 0
            CV_RosterSource = My.Application.Info.DirectoryPath & "/app/data/playercreation.db"
        ElseIf HelperLib.getValueFromJSDataObject(jsonObj, "b4", Nothing) = True Then
            CV_RosterType = 0
            CV_RosterSource = My.Application.Info.DirectoryPath & "/app/data/playercreation.db"
            CV_Fictionalize = True
        ElseIf HelperLib.getValueFromJSDataObject(jsonObj, "b2", Nothing) = True Then
            CV_RosterType = 1
            CV_RosterSource = My.Application.Info.DirectoryPath & "/app/disk/setup_files/historical.db"

        ElseIf HelperLib.getValueFromJSDataObject(jsonObj, "b3", Nothing) = True Then
            ' Type 2 sets no path here. It relies on CV_RosterSource already holding the file
            ' picked through loadCustomLeague or loadCustomFile, and SetupTeams reads both teams
            ' and non-players from that file.
            CV_RosterType = 2
        End If

        ' These options are copied without checks. CV_NumTeams must match one of the team table
        ' sizes SetupTeams knows (32, 30, 29, 27, 25, 23, 22, 16, 12, 10, 9 or 8); otherwise no
        ' league rows are read and IDs 1 to 32 are all filled with blank teams.
        CV_RandomClass = HelperLib.getValueFromJSDataObject(jsonObj, "b5", Nothing)
        CV_DeleteData = HelperLib.getValueFromJSDataObject(jsonObj, "b6", Nothing)
        CV_ClearInjuries = HelperLib.getValueFromJSDataObject(jsonObj, "b7", Nothing)
        CV_ResetPicks = HelperLib.getValueFromJSDataObject(jsonObj, "b8", Nothing)

        CV_StartYear = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        CV_NumTeams = HelperLib.getValueFromJSDataObject(jsonObj, "i2", Nothing)
        CV_DisableEuro = HelperLib.getValueFromJSDataObject(jsonObj, "b9", Nothing)


        ' League is replaced before SetupTeams because SetupTeams ends by writing League.TotalOIDs
        ' into it.
        League = New clsLeague()


        Call SetupTeams()

        ' Navigation happens only after the lists are built, so create3.html sees the new league;
        ' if SetupTeams throws, this line is never reached.
        Call webui.GoToPage("create3.html", True)

        Return Nothing

    End Function

    ''' <summary>
    ''' Leaves the creation flow for the main menu without changing any CV_ setting; jsonObj is not
    ''' used.
    ''' </summary>
    Function loadCancel(ByVal webui As WebUI, ByVal jsonObj As Object)

        Call webui.GoToPage("mainmenu.html", True)
        Return Nothing

    End Function


    ''' <summary>
    ''' Win32 ShellExecute imported in its ANSI form, with the window handle and show command passed
    ''' as Integer.
    ''' </summary>
    Private Declare Ansi Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, _
                     ByVal lpOperation As String, _
                     ByVal lpFile As String, _
         ByVal lpParameters As String, _
         ByVal lpDirectory As String, _
         ByVal nShowCmd As Integer) As Integer

    ''' <summary>
    ''' Opens a web page in the system's default handler for the URL through ShellExecute, with no
    ''' owner window, parameters or working directory.
    ''' </summary>
    Function loadOpenForum(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim hWnd As Integer = 0
        Dim lpOperation As String = vbNullString

        Dim lpFile As String = "https://www.forum.example/board/viewforum.php?f=252"

        Dim lpParameters As String = vbNullString

        Dim lpDirectory As String = vbNullString

        ' A null operation lets ShellExecute use the default verb for the target, and show command
        ' 1 asks for a normally sized window.
        Call ShellExecute(hWnd, lpOperation, lpFile, lpParameters, lpDirectory, 1)

        Return Nothing

    End Function

    ''' <summary>
    ''' Supplies the page's start-up state: it fills the year dropdown with HTML and returns the
    ''' demo flag and whether historical.db is present, so the page can enable or hide the
    ''' historical option.
    ''' </summary>
    Function returnPageInit(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim result = New Dictionary(Of String, Object)


        webui.html("#ddyearselect", populateHistYears(), False)

        result.Add("demo", g_IsDemo)

        Dim dfound As Boolean

        ' This is the same path loadContinue assigns for the b2 choice, so histfound tells whether
        ' that choice has a file to load.
        dfound = fileExists(My.Application.Info.DirectoryPath & "/app/disk/setup_files/historical.db")

        If dfound = True Then
            result.Add("histfound", True)

        Else
            result.Add("histfound", False)

        End If

        Return result

    End Function
    ''' <summary>
    ''' Builds one div per season for the year dropdown. Each div carries its first year in
    ''' data-value and a label spanning two years.
    ''' </summary>
    Private Function populateHistYears()

        Dim sbSport As New StringBuilder
        Dim dname As String

        ' The loop runs from 1976 to 2018 inclusive, giving 43 entries.
        For i = 1976 To 2018

            ' In VB, + binds tighter than &, so i + 1 is added before concatenation: for i = 1976
            ' the label is "1976-1977", not "1976-19761".
            dname = i & "-" & i + 1

            sbSport.Append("<div Class='item' data-value='" & i & "'>" & dname & "</div>")

        Next

        Return sbSport.ToString


    End Function


    ''' <summary>
    ''' Builds the league's team objects and non-players from the shared CV_ settings. Team IDs are
    ''' laid out in bands: 1 to 32 for the league (real rows first, then blank filler), 33 to 64
    ''' from TeamsD, and 65 to 136 from TeamsEuro when European teams are enabled. Non-players are
    ''' then loaded, and their team IDs are remapped to the chosen team count.
    ''' </summary>
    Private Sub SetupTeams()

        ' j and f are shared loop counters for every per-slot array below; i1 records whether a
        ' non-player's original team survives in the chosen league.
        Dim j, f As Integer

        Dim i1 As Boolean

        Dim f1 As CFictional = New CFictional()


        Dim sfile As String

        ' For type 0 the team rows always come from default.db, even though CV_RosterSource then
        ' points at playercreation.db, which is used later only for the non-players. Types 1 and 2
        ' take both teams and non-players from CV_RosterSource.
        If CV_RosterType = 0 Then
            sfile = My.Application.Info.DirectoryPath & "/app/data/default.db"
        Else
            sfile = CV_RosterSource
        End If


        Dim db2 As Au.DataAccess.SQLite = New Au.DataAccess.SQLite(sfile, True, False)

        Dim ncount As Integer = 0


        ' All three lists are created fresh, so each call discards any teams from an earlier
        ' league.
        TeamList = New clsTeamList()

        SummerTeamList = New clsTeamList

        Dim c1 As clsTeam
        c1 = New clsTeam()

        TeamStatsList = New clsTeamStatsList

        Dim c1s As clsTeamStat
        c1s = New clsTeamStat()


        Dim alist As List(Of Dictionary(Of String, Object))
        alist = New List(Of Dictionary(Of String, Object))

        ' The team table is chosen by league size, with each query capped at that size and sorted
        ' by TeamID. If CV_NumTeams matches no branch, alist stays the empty list created above
        ' and the row loop does nothing.
        If CV_Offseason = True Then
            alist = db2.loadDataListSQL("SELECT * FROM Teams30OS WHERE TeamID > 0 and TeamID <= 30 ORDER BY TeamID")
        Else

            If CV_NumTeams = 32 Then
                alist = db2.loadDataListSQL("SELECT * FROM Teams32 WHERE TeamID > 0 and TeamID <= 32 ORDER BY TeamID")
            ElseIf CV_NumTeams = 30 Then
                alist = db2.loadDataListSQL("SELECT * FROM Teams30 WHERE TeamID > 0 and TeamID <= 30 ORDER BY TeamID")
            ElseIf CV_NumTeams = 29 Then
                alist = db2.loadDataListSQL("SELECT * FROM Teams29 WHERE TeamID > 0 and TeamID <= 29 ORDER BY TeamID")
            ElseIf CV_NumTeams = 27 Then
                alist = db2.loadDataListSQL("SELECT * FROM Teams27 WHERE TeamID > 0 and TeamID <= 27 ORDER BY TeamID")
            ElseIf CV_NumTeams = 25 Then
                alist = db2.loadDataListSQL("SELECT * FROM Teams25 WHERE TeamID > 0 and TeamID <= 25 ORDER BY TeamID")
            ElseIf CV_NumTeams = 23 Then
                alist = db2.loadDataListSQL("SELECT * FROM Teams23 WHERE TeamID > 0 and TeamID <= 23 ORDER BY TeamID")
            ElseIf CV_NumTeams = 22 Then
                alist = db2.loadDataListSQL("SELECT * FROM Teams22 WHERE TeamID > 0 and TeamID <= 22 ORDER BY TeamID")
            ElseIf CV_NumTeams = 16 Then
                alist = db2.loadDataListSQL("SELECT * FROM Teams16 WHERE TeamID > 0 and TeamID <= 16 ORDER BY TeamID")
            ElseIf CV_NumTeams = 12 Then
                alist = db2.loadDataListSQL("SELECT * FROM Teams12 WHERE TeamID > 0 and TeamID <= 12 ORDER BY TeamID")
            ElseIf CV_NumTeams = 10 Then
                alist = db2.loadDataListSQL("SELECT * FROM Teams10 WHERE TeamID > 0 and TeamID <= 10 ORDER BY TeamID")
            ElseIf CV_NumTeams = 9 Then
                alist = db2.loadDataListSQL("SELECT * FROM Teams9 WHERE TeamID > 0 and TeamID <= 9 ORDER BY TeamID")
            ElseIf CV_NumTeams = 8 Then
                alist = db2.loadDataListSQL("SELECT * FROM Teams8 WHERE TeamID > 0 and TeamID <= 8 ORDER BY TeamID")
            End If

        End If


        ' ncount counts the league rows read, and the padding step after this loop relies on it.
        For Each row In alist

            ncount += 1

            c1 = New clsTeam()
            c1s = New clsTeamStat()

            ' Each team starts with zeroed records, finances and roster slots. Only identity,
            ' colours, arena, owner traits, season and historical totals come from the row.
            With c1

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
                .PitchesLeft = 0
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
                ' The four coach-offer slots line up with the four coach IDs set just above.
                For j = 1 To 4
                    .SetCoachOffering(0, j)
                    .SetCoachOfferSalary(0, j)
                    .SetCoachOfferYears(0, j)

                Next
                .SetCourtPath(row("CourtPath"))
                ' Roster arrays are cleared slot by slot: 20 current and 20 last-year players, 2
                ' two-way players, 7 cut-salary years and 15 depth-chart places.
                For j = 1 To 20
                    .SetCurrentPlayers(0, j)
                    .SetLastYearPlayers(0, j)

                Next
                For j = 1 To 2
                    .SetTwoWayPlayers(0, j)

                Next
                For j = 1 To 7
                    .SetCutSalary(0, j)

                Next
                For j = 1 To 15
                    .SetDepthChart(0, j)

                Next

                For j = 1 To 5
                    .SetDefDepth(0, j)
                    .SetDefAssign(0, j)
                    .SetDefMatchup(0, j)
                Next

                .OffStrat = 1
                .DefM2MStrat = 1

                For j = 1 To 6
                    .SetOffPlays(0, j)
                Next

                ' Outside the offseason, all six draft-pick slots hold the team's own TeamID, so
                ' each team starts owning its own picks. In the offseason table, the first two
                ' slots come from Pick1 and Pick2 and the other four still hold the team's own ID.
                If CV_Offseason = False Then
                    For j = 1 To 6
                        .SetDraftPicks(row("TeamID"), j)
                    Next
                Else
                    .SetDraftPicks(row("Pick1"), 1)
                    .SetDraftPicks(row("Pick2"), 2)
                    For j = 3 To 6
                        .SetDraftPicks(row("TeamID"), j)
                    Next
                End If

                .SetHomeJerseyPath(row("HomeJerseyPath"))
                .SetJerseyFont("Arial")
                .SetLogoPath(row("LogoPath"))
                .SetOwnerName(row("OwnerName"))
                .SetOwnerPhoto("000.jpg")
                .SetRetiredJerseyPath(row("RetiredJerseyPath"))

                ' The substitution and locked matrices are 5 by 26 and start all zero.
                For j = 1 To 5
                    For f = 1 To 26
                        .SetSubMatrix(0, j, f)

                        .SetLockedMatrix(0, j, f)

                    Next
                Next

                For j = 1 To 5
                    .SetTC_Pos_Def(0, j)
                    .SetTC_Pos_Hdl(0, j)
                    .SetTC_Pos_Off(0, j)
                    .SetTC_Pos_Pass(0, j)
                    .SetTC_Pos_Reb(0, j)
                Next

                .SetTeamAbbrev(row("TeamAbbrev"))
                .SetTeamName(row("TeamName"))

                ' The head-to-head win and loss arrays have 136 slots, one per possible TeamID
                ' across the league, development and European bands.
                For j = 1 To 136
                    .SetvsTeamL(0, j)
                    .SetvsTeamW(0, j)
                Next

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

                ' The guard avoids dividing by zero for a team with no games. WinPct is stored per
                ' thousand and truncated: 50 wins and 32 losses give 50 / 82 = 0.6097..., times
                ' 1000 is 609.7, and Int makes it 609.
                If (.Wins + .Losses) > 0 Then

                    .WinPct = Int(CInt(.Wins) / (CInt(.Wins) + CInt(.Losses)) * 1000)

                Else
                    .WinPct = 0

                End If

            End With


            ' Each team gets a matching stats object with the same TeamID. Its totals start at
            ' zero, and its lineup tables (5 by 500 combos, 22 by 500 stats) are cleared.
            With c1s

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

                For j = 1 To 5

                    For f = 1 To 500

                        .SetLineupCombo(0, j, f)

                    Next

                Next

                For j = 1 To 22

                    For f = 1 To 500

                        .SetLineupStat(0, j, f)

                    Next
                Next


            End With

            ' For historical or fictional rosters, the GM and all four coach links taken from the
            ' row are cleared. On that path the non-players are not read from a Nonplayers table;
            ' they come from CFictional further down.
            If CV_RosterType = 1 Or CV_Fictionalize = True Then
                c1.GMID = 0
                c1.SetCoachID(0, 1)
                c1.SetCoachID(0, 2)
                c1.SetCoachID(0, 3)
                c1.SetCoachID(0, 4)
            End If

            ' Teams and stats are appended in step here and in every band below, so TeamList and
            ' TeamStatsList stay index-aligned. Only league teams, real or filler, also go into
            ' SummerTeamList.
            TeamList.Add(c1)

            TeamStatsList.Add(c1s)

            SummerTeamList.Add(c1)
        Next


        ' Pads the league band to exactly 32 IDs with blank teams and stats, so the development
        ' band always starts at 33. With CV_NumTeams = 30 and 30 rows read, teams 31 and 32 are
        ' added with only TeamID set; with an unknown team count, ncount is 0 and all 32 are
        ' blank.
        If ncount < 32 Then

            For j = ncount + 1 To 32

                c1 = New clsTeam
                c1s = New clsTeamStat

                c1.TeamID = j
                c1s.TeamID = j

                TeamList.Add(c1)

                TeamStatsList.Add(c1s)

                SummerTeamList.Add(c1)

            Next

        End If

        ' The development and European bands always come from the bundled default.db, whatever
        ' roster was chosen.
        db2 = Nothing

        sfile = My.Application.Info.DirectoryPath & "/app/data/default.db"

        db2 = New Au.DataAccess.SQLite(sfile, True, False)


        ' Development-band teams (IDs 33 to 64) get no affiliate, draft rank or seed, zero wins
        ' and losses, and an OrigID equal to their own TeamID. They are added to TeamList and
        ' TeamStatsList but not to SummerTeamList.
        alist = db2.loadDataListSQL("SELECT * FROM TeamsD WHERE TeamID > 32 and TeamID <= 64 ORDER BY TeamID")


        For Each row In alist

            c1 = New clsTeam()
            c1s = New clsTeamStat()


            With c1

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
                ' In this band, DivisionID is filled from the ConferenceID column.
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
                .PitchesLeft = 0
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
                For j = 1 To 4
                    .SetCoachOffering(0, j)
                    .SetCoachOfferSalary(0, j)
                    .SetCoachOfferYears(0, j)

                Next
                .SetCourtPath(row("CourtPath"))
                For j = 1 To 20
                    .SetCurrentPlayers(0, j)
                    .SetLastYearPlayers(0, j)

                Next
                For j = 1 To 2
                    .SetTwoWayPlayers(0, j)

                Next
                For j = 1 To 7
                    .SetCutSalary(0, j)

                Next
                For j = 1 To 15
                    .SetDepthChart(0, j)

                Next

                For j = 1 To 5
                    .SetDefDepth(0, j)
                    .SetDefAssign(0, j)
                    .SetDefMatchup(0, j)
                Next

                .OffStrat = 1
                .DefM2MStrat = 1

                For j = 1 To 6
                    .SetOffPlays(0, j)
                Next

                For j = 1 To 6
                    .SetDraftPicks(row("TeamID"), j)
                Next

                .SetHomeJerseyPath(row("HomeJerseyPath"))
                .SetJerseyFont("Arial")
                .SetLogoPath(row("LogoPath"))
                .SetOwnerName(row("OwnerName"))
                .SetOwnerPhoto("000.jpg")
                .SetRetiredJerseyPath(row("RetiredJerseyPath"))

                For j = 1 To 5
                    For f = 1 To 26
                        .SetSubMatrix(0, j, f)

                        .SetLockedMatrix(0, j, f)

                    Next
                Next

                For j = 1 To 5
                    .SetTC_Pos_Def(0, j)
                    .SetTC_Pos_Hdl(0, j)
                    .SetTC_Pos_Off(0, j)
                    .SetTC_Pos_Pass(0, j)
                    .SetTC_Pos_Reb(0, j)
                Next

                .SetTeamAbbrev(row("TeamAbbrev"))
                .SetTeamName(row("TeamName"))

                For j = 1 To 136
                    .SetvsTeamL(0, j)
                    .SetvsTeamW(0, j)
                Next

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
                ' Unlike league teams, WinPct and Wins are zeroed here rather than read from the
                ' row, and Losses was zeroed above.
                .WinPct = 0
                .Wins = 0
                .YearBuilt = row("YearBuilt")
                .YearsOwned = 0

            End With


            ' Only the stats object's TeamID is set for this band; its counters and lineup tables
            ' stay as the clsTeamStat constructor leaves them.
            With c1s

                .TeamID = row("TeamID")

            End With

            TeamList.Add(c1)

            TeamStatsList.Add(c1s)

        Next


        ' European teams (IDs 65 to 136) are added only when CV_DisableEuro is False. When it is
        ' True, TeamList ends at ID 64 while the 136-slot head-to-head arrays keep their size.
        If CV_DisableEuro = False Then

            alist = db2.loadDataListSQL("SELECT * FROM TeamsEuro WHERE TeamID > 64 and TeamID <= 136 ORDER BY TeamID")


            For Each row In alist

                c1 = New clsTeam()
                c1s = New clsTeamStat()


                With c1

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
                    ' Country and EuroComp come from the row for this band, whereas the other
                    ' bands set Country to 1 and EuroComp to 0.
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
                    .PitchesLeft = 0
                    .PlanSpend = 0
                    .PlanWin = 0
                    .PlayoffLosses = 0
                    .PlayoffSeed = 0
                    .PlayoffWins = 0
                    .PrimeColor = row("PrimeColor")
                    .RankCurrent = 0
                    .RankLast = 0
                    .SecondColor = row("SecondColor")
                    ' Jersey and logo paths are stored with eurojerseys/ or eurologos/ in front of
                    ' the row value, while the retired-jersey path is kept as stored.
                    .SetAltJerseyPath("eurojerseys/" & row("AltJerseyPath"))
                    .SetArena(row("Arena"))
                    .SetAwayJerseyPath("eurojerseys/" & row("AwayJerseyPath"))
                    .SetCityName(row("CityName"))
                    .SetCoachID(row("CoachID"), 1)
                    .SetCoachID(row("Coach2ID"), 2)
                    .SetCoachID(row("Coach3ID"), 3)
                    .SetCoachID(row("Coach4ID"), 4)
                    For j = 1 To 4
                        .SetCoachOffering(0, j)
                        .SetCoachOfferSalary(0, j)
                        .SetCoachOfferYears(0, j)

                    Next
                    .SetCourtPath(row("CourtPath"))
                    For j = 1 To 20
                        .SetCurrentPlayers(0, j)
                        .SetLastYearPlayers(0, j)

                    Next
                    For j = 1 To 2
                        .SetTwoWayPlayers(0, j)

                    Next
                    For j = 1 To 7
                        .SetCutSalary(0, j)

                    Next
                    For j = 1 To 15
                        .SetDepthChart(0, j)

                    Next

                    For j = 1 To 5
                        .SetDefDepth(0, j)
                        .SetDefAssign(0, j)
                        .SetDefMatchup(0, j)
                    Next

                    .OffStrat = 1
                    .DefM2MStrat = 1

                    For j = 1 To 6
                        .SetOffPlays(0, j)
                    Next

                    For j = 1 To 6
                        .SetDraftPicks(row("TeamID"), j)
                    Next

                    .SetHomeJerseyPath("eurojerseys/" & row("HomeJerseyPath"))
                    .SetJerseyFont("Arial")
                    .SetLogoPath("eurologos/" & row("LogoPath"))
                    .SetOwnerName(row("OwnerName"))
                    .SetOwnerPhoto("000.jpg")
                    .SetRetiredJerseyPath(row("RetiredJerseyPath"))

                    For j = 1 To 5
                        For f = 1 To 26
                            .SetSubMatrix(0, j, f)

                            .SetLockedMatrix(0, j, f)

                        Next
                    Next

                    For j = 1 To 5
                        .SetTC_Pos_Def(0, j)
                        .SetTC_Pos_Hdl(0, j)
                        .SetTC_Pos_Off(0, j)
                        .SetTC_Pos_Pass(0, j)
                        .SetTC_Pos_Reb(0, j)
                    Next

                    .SetTeamAbbrev(row("TeamAbbrev"))
                    .SetTeamName(row("TeamName"))

                    For j = 1 To 136
                        .SetvsTeamL(0, j)
                        .SetvsTeamW(0, j)
                    Next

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
                    ' WinPct is 0 even though Wins and Losses are loaded from the row, so no
                    ' percentage is derived for this band.
                    .WinPct = 0
                    .Wins = row("Wins")
                    .YearBuilt = row("YearBuilt")
                    .YearsOwned = 0

                End With


                With c1s

                    .TeamID = row("TeamID")

                End With

                TeamList.Add(c1)

                TeamStatsList.Add(c1s)

            Next
        End If

        ' NonPlayerList is always rebuilt empty before either branch fills it.
        NonPlayerList = New clsNonPlayerList

        Dim c1n As clsNonPlayer


        'Load NBA Nonplayers

        If CV_RosterType = 1 Or CV_Fictionalize = True Then
            ' Historical and fictional rosters get their coaches and GMs from
            ' CFictional.FictionalCoaches with the league size, which matches the cleared GMID and
            ' coach links on the teams. No Nonplayers table is read on this path.
            f1.FictionalCoaches(True, CV_NumTeams)


        Else

            c1n = New clsNonPlayer

            Dim db3 As Au.DataAccess.SQLite

            db3 = Nothing

            ' Non-players come from CV_RosterSource even for type 0, where the teams were read
            ' from default.db. The offseason flag picks Nonplayers or NonplayersOS.
            sfile = CV_RosterSource

            db3 = New Au.DataAccess.SQLite(sfile, True, False)


            Dim adict As List(Of Dictionary(Of String, Object))

            If CV_Offseason = False Then
                adict = db3.loadDataListSQL("SELECT * FROM Nonplayers ORDER BY NonPlayerID")
            Else
                adict = db3.loadDataListSQL("SELECT * FROM NonplayersOS ORDER BY NonPlayerID")
            End If


            For Each row In adict

                c1n = New clsNonPlayer

                With c1n

                    ' Most attributes copy straight from the row. Attitude starts at 100, fire
                    ' rating and coach style at 0 and the photo at 000.png, while Destiny is drawn
                    ' fresh through ChooseDestiny for each non-player.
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

                    ' The negotiation arrays have one slot per possible TeamID, 1 to 136, and all
                    ' start at zero.
                    For j = 1 To 136

                        .SetChancesLeft(0, j)
                        .SetCurrentDemand(0, j)
                        .SetMinimumAccepting(0, j)
                        .SetMinimumYears(0, j)
                        .SetYearsDemand(0, j)

                    Next


                    ' The seven contract-year slots hold the per-year amount for each contracted
                    ' year and zero after that: ContractYears = 3 with ContractPer = 500 gives
                    ' 500, 500, 500, 0, 0, 0, 0.
                    For j = 1 To 7

                        If j <= row("ContractYears") Then
                            .SetContractYear(row("ContractPer"), j)
                        Else
                            .SetContractYear(0, j)
                        End If

                    Next

                    .SetDevPlayer(row("DevPlayers"), 1)
                    .SetDevPlayer(row("DevPlayers_POT"), 2)

                    .SetEvalDef(row("EvalDef"), 1)
                    .SetEvalDef(row("EvalDef_POT"), 2)

                    .SetEvalOff(row("EvalOff"), 1)
                    .SetEvalOff(row("EvalOff_POT"), 2)

                    .SetEvalPot(row("EvalPot"), 1)
                    .SetEvalPot(row("EvalPot_POT"), 2)

                    ' Indexes 1, 2 and 3 of the experience, losses, playoffs, titles and wins
                    ' arrays hold pro, development-league and European coaching records, matching
                    ' the column prefixes.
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

                    'check if exists in team table!!

                    If row("TeamID") > 0 And row("TeamID") <= 32 Then

                        ' A non-player whose stored TeamID is 1 to 32 is tied to a league team and
                        ' must be remapped, because smaller leagues renumber their teams. Any
                        ' other TeamID, such as 0 or a development or European ID, is kept as it
                        ' is.
                        i1 = False

                        Dim alist2 As List(Of Dictionary(Of String, Object))

                        alist2 = New List(Of Dictionary(Of String, Object))


                        Dim db2003 As Au.DataAccess.SQLite

                        ' The team database is reopened, and the TeamID/OrigID pairs for the
                        ' chosen size are read again for each such non-player, using the same file
                        ' choice as at the start of SetupTeams.
                        If CV_RosterType = 0 Then
                            sfile = My.Application.Info.DirectoryPath & "/app/data/default.db"
                        Else
                            sfile = CV_RosterSource
                        End If


                        db2003 = New Au.DataAccess.SQLite(sfile, True, False)


                        ' Unlike the earlier team load, these queries have no TeamID limit and are
                        ' sorted by OrigID. An unknown CV_NumTeams leaves alist2 empty, so no
                        ' match is found.
                        If CV_NumTeams = 32 Then
                            alist2 = db2003.loadDataListSQL("SELECT TeamID, OrigID FROM Teams32 ORDER BY OrigID")
                        ElseIf CV_NumTeams = 30 Then
                            alist2 = db2003.loadDataListSQL("SELECT TeamID, OrigID FROM Teams30 ORDER BY OrigID")
                        ElseIf CV_NumTeams = 29 Then
                            alist2 = db2003.loadDataListSQL("SELECT TeamID, OrigID FROM Teams29 ORDER BY OrigID")
                        ElseIf CV_NumTeams = 27 Then
                            alist2 = db2003.loadDataListSQL("SELECT TeamID, OrigID FROM Teams27 ORDER BY OrigID")
                        ElseIf CV_NumTeams = 25 Then
                            alist2 = db2003.loadDataListSQL("SELECT TeamID, OrigID FROM Teams25 ORDER BY OrigID")
                        ElseIf CV_NumTeams = 23 Then
                            alist2 = db2003.loadDataListSQL("SELECT TeamID, OrigID FROM Teams23 ORDER BY OrigID")
                        ElseIf CV_NumTeams = 22 Then
                            alist2 = db2003.loadDataListSQL("SELECT TeamID, OrigID FROM Teams22 ORDER BY OrigID")
                        ElseIf CV_NumTeams = 16 Then
                            alist2 = db2003.loadDataListSQL("SELECT TeamID, OrigID FROM Teams16 ORDER BY OrigID")
                        ElseIf CV_NumTeams = 12 Then
                            alist2 = db2003.loadDataListSQL("SELECT TeamID, OrigID FROM Teams12 ORDER BY OrigID")
                        ElseIf CV_NumTeams = 10 Then
                            alist2 = db2003.loadDataListSQL("SELECT TeamID, OrigID FROM Teams10 ORDER BY OrigID")
                        ElseIf CV_NumTeams = 9 Then
                            alist2 = db2003.loadDataListSQL("SELECT TeamID, OrigID FROM Teams9 ORDER BY OrigID")
                        ElseIf CV_NumTeams = 8 Then
                            alist2 = db2003.loadDataListSQL("SELECT TeamID, OrigID FROM Teams8 ORDER BY OrigID")
                        End If



                        ' The row whose OrigID equals the non-player's stored TeamID supplies the
                        ' new TeamID, and if several rows match, the last one wins. For example,
                        ' if Teams30 holds OrigID 12 at TeamID 11, a coach stored under 12 moves
                        ' to 11.
                        For Each ro2 In alist2

                            If ro2("OrigID") = row("TeamID") Then
                                i1 = True
                                .TeamID = ro2("TeamID")

                            End If

                        Next

                        ' When the original team is not in the chosen league, the non-player
                        ' becomes unattached: TeamID 0, zero contract years and all seven contract
                        ' slots cleared, overriding the values set above.
                        If i1 = False Then

                            .TeamID = 0
                            .ContractYears = 0

                            For j = 1 To 7
                                .SetContractYear(0, j)
                            Next

                        End If

                    Else
                        .TeamID = row("TeamID")
                    End If



                    .UniqueNPID = row("NonPlayerID")
                    .ZoneD = row("ZoneD")
                    .SetNPPassword("password")

                End With

                NonPlayerList.Add(c1n)

            Next


        End If

        ' TotalOIDs records how many entries NonPlayerList holds at this point. On the fictional
        ' path, that count reflects whatever FictionalCoaches left in the list that was created
        ' empty above.
        League.TotalOIDs = NonPlayerList.Count()

    End Sub


End Class
