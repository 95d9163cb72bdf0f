' Drives a single-elimination tournament page stored in its own SQLite file. It opens that file
' plus a historical team database, finds the next unplayed game in the Scores table and draws the
' 15-game bracket with that matchup highlighted. It then shows the two teams and their jersey
' choices, and hands the chosen settings to the game screen through shared globals. loadNextGame
' fills the class fields (team IDs, years, names, logos, jerseys) that ShowFullBracket, loadPlayTM
' and loadAdvanceTM read, so it has to run before them. Exit paths either clear all loaded league
' state or simply return to the main menu.
Imports ElectricUI
Imports System.Text
Imports System.Windows.Forms

Public Class tournamentmaker
    Inherits BasePageHandler
    Implements ICustomPageBackground


    ''' <summary>
    ''' Full path of the current tournament database, built in OnLoadStart from the global TMFile.
    ''' </summary>
    Dim sFile As String
    Dim iSeeds(16) As Integer
    Dim iSeedYr(16) As Integer
    Dim sSeedTeam(16) As String

    Dim intIDs(30) As Integer
    Dim sTeams(30) As String
    Dim Team_Array As New ArrayList()
    Dim iYear As Integer

    ''' <summary>
    ''' Jersey image file names for the home team of the next game, filled at indexes 1 to 3 by
    ''' loadNextGame (home, away, alternate); index 0 is never set.
    ''' </summary>
    Dim Hjerseys(3) As String
    ''' <summary>
    ''' Same layout as Hjerseys, for the away team.
    ''' </summary>
    Dim Ajerseys(3) As String
    Dim sHomeLogo As String
    Dim sAwayLogo As String
    Dim sHome As String
    Dim sAway As String
    ''' <summary>
    ''' TeamID of the next game's home team, or 0 when loadNextGame found no playable game;
    ''' ShowFullBracket compares against it to highlight that game.
    ''' </summary>
    Dim iHome As Integer
    Dim iAway As Integer
    Dim iHomeYr As Integer
    Dim iAwayYr As Integer

    ''' <summary>
    ''' Declared without a type, so calls such as loadDataListSQL on it are resolved late, at run
    ''' time.
    ''' </summary>
    Dim historicalDB = Nothing


    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' Opens the shared historical database, which supplies logos and jersey paths keyed by
        ' TeamID.
        historicalDB = New ElectricUI.Au.DataAccess.SQLite(My.Application.Info.DirectoryPath & "/app/disk/setup_files/historical.db", True, False)

        ' Resets the game mode to exhibition and clears any team IDs left by an earlier page.
        GamePlayType = gamemodes.Exhibition
        HomeTeamTemp = 0
        AwayTeamTemp = 0
        ' TMFile selects which tournament file under the tournaments folder this page works on;
        ' every Scores and Seeds query below runs against it.
        sFile = My.Application.Info.DirectoryPath & "\app\disk\tournaments\" & TMFile
        ' The previous g_miscDB handle is dropped before being replaced by one opened on the
        ' tournament file.
        g_miscDB = Nothing
        g_miscDB = New ElectricUI.Au.DataAccess.SQLite(sFile, True, False)
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        webui.setCenterWindowRegion("")
    End Sub
    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub
    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function
    ''' <summary>
    ''' Does no loading itself; it asks the page to run vbLoadNextTGame and returns Nothing.
    ''' </summary>
    Public Function loadPageItems(webui As ElectricUI.WebUI, jsonObj As Object)
        g_webUI.executeJavaScript("vbLoadNextTGame()")
        Return Nothing
    End Function
    ''' <summary>
    ''' Rebuilds all 15 bracket slots from the Scores table. Each row becomes one two-line cell with
    ''' seed, name, logo and score, and the cell is placed by the row's position in the result set.
    ''' </summary>
    Private Sub ShowFullBracket()
        Dim aCell As String
        Dim iNext As Integer
        Dim iTotal As Integer
        Dim rGames As New List(Of Dictionary(Of String, Object))
        Dim rTeams As New List(Of Dictionary(Of String, Object))
        Dim rTeam As New List(Of Dictionary(Of String, Object))
        Dim sName As String
        Dim sSeed As String
        Dim sScore As String
        Dim iTeam As Integer
        Dim iYear As Integer
        Dim sLogo As String

        Dim sName2 As String
        Dim sSeed2 As String
        Dim sScore2 As String
        Dim iTeam2 As Integer
        Dim iYear2 As Integer
        Dim sLogo2 As String

        ' Every slot is first reset to an empty two-line cell, so slots whose Scores row is
        ' missing or past the rows returned still render as blank boxes.
        aCell = ""
        aCell = "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
        aCell = aCell & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
        g_webUI.html("#EastR1_1", aCell, False)
        g_webUI.html("#EastR1_2", aCell, False)
        g_webUI.html("#EastR1_3", aCell, False)
        g_webUI.html("#EastR1_4", aCell, False)
        g_webUI.html("#WestR1_1", aCell, False)
        g_webUI.html("#WestR1_2", aCell, False)
        g_webUI.html("#WestR1_3", aCell, False)
        g_webUI.html("#WestR1_4", aCell, False)
        g_webUI.html("#EastR2_1", aCell, False)
        g_webUI.html("#EastR2_2", aCell, False)
        g_webUI.html("#WestR2_1", aCell, False)
        g_webUI.html("#WestR2_2", aCell, False)
        g_webUI.html("#EastR3", aCell, False)
        g_webUI.html("#WestR3", aCell, False)
        g_webUI.html("#Finals", aCell, False)

        iNext = 0
        iTotal = 0
        ' No ORDER BY is used, so the position of each row in storage order decides which bracket
        ' slot it fills.
        rGames = g_miscDB.loadDataListSQL("SELECT * FROM Scores")

        For Each row As Dictionary(Of String, Object) In rGames
            iNext = iNext + 1

            ' A seed of 0 marks a side whose team is not yet decided, and its cell shows blanks
            ' with team and year 0.
            If row("Home") > 0 Then
                ' rTeams(0) needs a Seeds row for that seed number; an empty result raises an
                ' index error here.
                rTeams = g_miscDB.loadDataListSQL("SELECT * FROM Seeds WHERE Seed = " & row("Home"))
                sName = rTeams(0)("TeamName")
                sSeed = "(" & rTeams(0)("Seed") & ")"
                ' A score of 0 is treated as not played and shown as an empty string.
                If row("HomeScore") > 0 Then
                    sScore = row("HomeScore")
                Else
                    sScore = ""
                End If

                iTeam = rTeams(0)("TeamID")
                iYear = rTeams(0)("YearID")
                ' The logo is looked up by TeamID alone; the year is not part of this query.
                rTeam = historicalDB.loadDataListSQL("SELECT * FROM ExhibitionTeams WHERE TeamID = " & iTeam)
                sLogo = "disk://graphics/logos/" & rTeam(0)("LogoPath")
            Else
                sName = ""
                sSeed = ""
                sScore = ""
                sLogo = ""
                iTeam = 0
                iYear = 0
            End If

            iNext = iNext + 1
            If row("Away") > 0 Then
                rTeams = g_miscDB.loadDataListSQL("SELECT * FROM Seeds WHERE Seed = " & row("Away"))
                sName2 = rTeams(0)("TeamName")
                sSeed2 = "(" & rTeams(0)("Seed") & ")"
                ' The away score is gated on HomeScore being positive, the same test used for the
                ' home side.
                If row("HomeScore") > 0 Then
                    sScore2 = row("AwayScore")
                Else
                    sScore2 = ""
                End If

                iTeam2 = rTeams(0)("TeamID")
                iYear2 = rTeams(0)("YearID")
                rTeam = historicalDB.loadDataListSQL("SELECT * FROM ExhibitionTeams WHERE TeamID = " & iTeam2)
                sLogo2 = "disk://graphics/logos/" & rTeam(0)("LogoPath")
            Else
                sName2 = ""
                sSeed2 = ""
                sScore2 = ""
                sLogo2 = ""
                iTeam2 = 0
                iYear2 = 0
            End If

            iTotal = iTotal + 1
            ' Rows 11 and 12 are drawn with the away team on the top line and the home team on the
            ' bottom; every other row puts the home team on top.
            If iTotal = 11 Or iTotal = 12 Then
                ' Gold highlight when both teams and both years equal the next game chosen by
                ' loadNextGame. The iHome > 0 and iAway > 0 guards stop empty slots (team 0, year
                ' 0) from matching when no game is pending and both fields were reset to 0.
                If iTeam = iHome And iTeam2 = iAway And iYear = iHomeYr And iYear2 = iAwayYr And iHome > 0 And iAway > 0 Then
                    aCell = ""
                    aCell = aCell & "<li class='team team-top' style='background-color:gold'><image src='" & sLogo2 & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2' style='color:#333333'>" & sSeed2 & " " & sName2 & "</span><span class='score'>" & sScore2 & "</span></li>"
                    aCell = aCell & "<li class='team team-bottom' style='background-color:gold'><image src='" & sLogo & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2' style='color:#333333'>" & sSeed & " " & sName & "</span><span class='score'>" & sScore & "</span></li>"
                Else
                    aCell = ""
                    aCell = aCell & "<li class='team team-top'><image src='" & sLogo2 & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>" & sSeed2 & " " & sName2 & "</span><span class='score'>" & sScore2 & "</span></li>"
                    aCell = aCell & "<li class='team team-bottom'><image src='" & sLogo & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>" & sSeed & " " & sName & "</span><span class='score'>" & sScore & "</span></li>"
                End If
            Else
                If iTeam = iHome And iTeam2 = iAway And iYear = iHomeYr And iYear2 = iAwayYr And iHome > 0 And iAway > 0 Then
                    aCell = ""
                    aCell = aCell & "<li class='team team-top' style='background-color:gold'><image src='" & sLogo & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2' style='color:#333333'>" & sSeed & " " & sName & "</span><span class='score'>" & sScore & "</span></li>"
                    aCell = aCell & "<li class='team team-bottom' style='background-color:gold'><image src='" & sLogo2 & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2' style='color:#333333'>" & sSeed2 & " " & sName2 & "</span><span class='score'>" & sScore2 & "</span></li>"
                Else
                    aCell = ""
                    aCell = aCell & "<li class='team team-top'><image src='" & sLogo & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>" & sSeed & " " & sName & "</span><span class='score'>" & sScore & "</span></li>"
                    aCell = aCell & "<li class='team team-bottom'><image src='" & sLogo2 & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>" & sSeed2 & " " & sName2 & "</span><span class='score'>" & sScore2 & "</span></li>"
                End If
            End If

            ' Rows 1 to 8 fill first-round slots, alternating between the West and East halves (1
            ' West slot 1, 2 East slot 1, 3 East slot 4, 4 West slot 4, and so on). Rows 9 to 12
            ' fill round two, 13 and 14 fill round three, and 15 is the final. Any row after 15 is
            ' not drawn.
            If iTotal = 1 Then
                g_webUI.html("#WestR1_1", aCell, False)
            ElseIf iTotal = 2 Then
                g_webUI.html("#EastR1_1", aCell, False)
            ElseIf iTotal = 3 Then
                g_webUI.html("#EastR1_4", aCell, False)
            ElseIf iTotal = 4 Then
                g_webUI.html("#WestR1_4", aCell, False)
            ElseIf iTotal = 5 Then
                g_webUI.html("#WestR1_3", aCell, False)
            ElseIf iTotal = 6 Then
                g_webUI.html("#EastR1_3", aCell, False)
            ElseIf iTotal = 7 Then
                g_webUI.html("#EastR1_2", aCell, False)
            ElseIf iTotal = 8 Then
                g_webUI.html("#WestR1_2", aCell, False)
            ElseIf iTotal = 9 Then
                g_webUI.html("#WestR2_1", aCell, False)
            ElseIf iTotal = 10 Then
                g_webUI.html("#EastR2_1", aCell, False)
            ElseIf iTotal = 11 Then
                g_webUI.html("#EastR2_2", aCell, False)
            ElseIf iTotal = 12 Then
                g_webUI.html("#WestR2_2", aCell, False)
            ElseIf iTotal = 13 Then
                g_webUI.html("#WestR3", aCell, False)
            ElseIf iTotal = 14 Then
                g_webUI.html("#EastR3", aCell, False)
            ElseIf iTotal = 15 Then
                g_webUI.html("#Finals", aCell, False)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Finds the first playable game, stores its teams in fields and globals, draws the top buttons
    ''' and refreshes the bracket. It returns a dictionary whose "ok" says whether a game is
    ''' available.
    ''' </summary>
    Public Function loadNextGame(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim rReturn As New Dictionary(Of String, Object)
        Dim avail As Boolean
        Dim aCell As String
        Dim row As Dictionary(Of String, Object)
        Dim rSeeds As New List(Of Dictionary(Of String, Object))
        Dim rTeam As New List(Of Dictionary(Of String, Object))

        ' Clears the previous selection first, so a tournament with no playable game leaves every
        ' ID at 0 and nothing is highlighted.
        iTMHome = 0
        iTMAway = 0
        iTMHomeSeed = 0
        iTMAwaySeed = 0
        iHome = 0
        iAway = 0

        avail = False
        rSeeds = g_miscDB.loadDataListSQL("SELECT * FROM Scores")

        ' The Exit For runs at the start of the next iteration, so the first matching row is the
        ' one kept and later rows cannot overwrite it.
        For Each row In rSeeds
            If avail Then Exit For
            ' A game is playable when both seeds are filled in and both scores are still 0; a row
            ' with one seed at 0 is waiting on an earlier result.
            If (row("HomeScore") = 0 And row("AwayScore") = 0) And row("Home") > 0 And row("Away") > 0 Then
                iTMHomeSeed = row("Home")
                iTMAwaySeed = row("Away")
                iTMRegion = row("Region")
                iTMGameNumber = row("GameNumber")
                avail = True
            End If
        Next


        ' Seed numbers are mapped to TeamID, year and name through the Seeds table, then to logo
        ' and jersey paths through ExhibitionTeams. Each lookup needs exactly a first row to
        ' exist.
        If iTMHomeSeed > 0 And iTMAwaySeed > 0 Then
            rSeeds = g_miscDB.loadDataListSQL("SELECT * FROM Seeds WHERE Seed = " & iTMHomeSeed)
            iHome = rSeeds(0)("TeamID")
            iHomeYr = rSeeds(0)("YearId")
            sHome = rSeeds(0)("TeamName")
            rSeeds = g_miscDB.loadDataListSQL("SELECT * FROM Seeds WHERE Seed = " & iTMAwaySeed)

            iAway = rSeeds(0)("TeamID")
            iAwayYr = rSeeds(0)("YearId")
            sAway = rSeeds(0)("TeamName")

            rTeam = historicalDB.loadDataListSQL("SELECT * FROM ExhibitionTeams WHERE TeamID = " & iHome)
            sHomeLogo = rTeam(0)("LogoPath")

            ' Index 1 holds the home jersey, 2 the away jersey and 3 the alternate, matching the
            ' order loadPlayTM lists them.
            Hjerseys(1) = rTeam(0)("HomeJerseyPath")
            Hjerseys(2) = rTeam(0)("AwayJerseyPath")
            Hjerseys(3) = rTeam(0)("AltJerseyPath")

            rTeam = historicalDB.loadDataListSQL("SELECT * FROM ExhibitionTeams WHERE TeamID = " & iAway)
            sAwayLogo = rTeam(0)("LogoPath")

            Ajerseys(1) = rTeam(0)("HomeJerseyPath")
            Ajerseys(2) = rTeam(0)("AwayJerseyPath")
            Ajerseys(3) = rTeam(0)("AltJerseyPath")

        End If

        ' Both branches write the play button with the disabled class; only its caption differs
        ' between the matchup text and "No Games".
        If avail Then
            rReturn.Add("ok", True)

            aCell = "<button type='button' class='ui labeled icon fluid green disabled button' id='btnPlayTournament'>"
            aCell = aCell & "<i class='basketball ball right icon'></i>"
            aCell = aCell & "Play " & sHome & " vs. " & sAway
            aCell = aCell & "</button>"
        Else
            rReturn.Add("ok", False)
            aCell = "<button type='button' class='ui labeled icon fluid green disabled button' id='btnPlayTournament'>"
            aCell = aCell & "<i class='basketball ball right icon'></i>"
            aCell = aCell & "No Games"
            aCell = aCell & "</button>"
        End If


        g_webUI.html("#topbutton1", aCell, False)

        aCell = "<button type='button' class='ui labeled icon fluid red button' id='btnCancelTournament'>"
        aCell = aCell & "<i class='times right icon'></i>"
        aCell = aCell & "Exit"
        aCell = aCell & "</button>"

        g_webUI.html("#topbutton2", aCell, False)

        ' Called after iHome, iAway and their years are set, so the bracket highlights the game
        ' just selected.
        ShowFullBracket()

        Return rReturn
    End Function
    ''' <summary>
    ''' Moves to the matchup view for the game found by loadNextGame. It shows both logos and names,
    ''' sets default teams and jerseys, and fills both jersey dropdowns.
    ''' </summary>
    Public Function loadPlayTM(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim rReturn As New Dictionary(Of String, Object)
        Dim aCell As String
        Dim b1 As String
        Dim b2 As String
        Dim b3 As String
        Dim jObjs As New StringBuilder

        ' In demo mode any game number above 8 is refused with a toast and "ok" False, so only the
        ' first eight games can be started.
        If iTMGameNumber > 8 And g_IsDemo Then
            rReturn.Add("ok", False)
            g_webUI.executeJavaScript("_e.include.msgboxToast('Only first round games are playable while in demo mode - please purchase a license key to continue this tournament')")
        Else
            rReturn.Add("ok", True)

            aCell = "<button type='button' class='ui labeled icon fluid green button' id='btnGoTM'>"
            aCell = aCell & "<i class='basketball ball right icon'></i>"
            aCell = aCell & "Begin Game"
            aCell = aCell & "</button>"

            g_webUI.html("#topbutton1", aCell, False)


            aCell = "<center>"
            aCell = aCell & "<img src='disk://graphics/logos/" & sAwayLogo & "' style='height:300px; width:300px'>"
            aCell = aCell & "<h2 style='color:#D5D6D7'>" & UCase(sAway) & "</h2>"
            aCell = aCell & "</center>"

            webui.html("#awaytop", aCell, False)

            aCell = "<center>"
            aCell = aCell & "<img src='disk://graphics/logos/" & sHomeLogo & "' style='height:300px; width:300px'>"
            aCell = aCell & "<h2 style='color:#D5D6D7'>" & UCase(sHome) & "</h2>"
            aCell = aCell & "</center>"

            webui.html("#hometop", aCell, False)

            ' The defaults match the dropdown values: away side starts on value 1 (Away Jersey)
            ' and home side on value 0 (Home Jersey).
            AwayTeamTemp = iAway
            AwayJerseyTemp = 1
            HomeTeamTemp = iHome
            HomeJerseyTemp = 0

            ' Dropdown data-value 0, 1 and 2 correspond to array indexes 1, 2 and 3, one higher
            ' than the value.
            b1 = "disk://graphics/jerseys/" & Ajerseys(1)
            b2 = "disk://graphics/jerseys/" & Ajerseys(2)
            b3 = "disk://graphics/jerseys/" & Ajerseys(3)

            jObjs.Append("<div Class='item' data-value='0'><image src='" & b1 & "'> Home Jersey</div>")
            jObjs.Append("<div Class='item' data-value='1'><image src='" & b2 & "'> Away Jersey</div>")
            jObjs.Append("<div Class='item' data-value='2'><image src='" & b3 & "'> Alternate Jersey</div>")

            webui.html("#ddawayjerseyselect", jObjs.ToString, False)

            b1 = "disk://graphics/jerseys/" & Hjerseys(1)
            b2 = "disk://graphics/jerseys/" & Hjerseys(2)
            b3 = "disk://graphics/jerseys/" & Hjerseys(3)

            ' The builder is emptied so the home dropdown does not carry over the away items.
            jObjs.Clear()
            jObjs.Append("<div Class='item' data-value='0'><image src='" & b1 & "'> Home Jersey</div>")
            jObjs.Append("<div Class='item' data-value='1'><image src='" & b2 & "'> Away Jersey</div>")
            jObjs.Append("<div Class='item' data-value='2'><image src='" & b3 & "'> Alternate Jersey</div>")

            webui.html("#ddhomejerseyselect", jObjs.ToString, False)

        End If

        Return rReturn
    End Function
    ''' <summary>
    ''' Stores a jersey choice from the page: "side" 0 sets the home jersey and any other value sets
    ''' the away jersey. "jersey" is the dropdown data-value 0 to 2.
    ''' </summary>
    Public Function loadJersey(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim v As Integer
        Dim iVal As Integer

        iVal = HelperLib.getValueFromJSDataObject(jsonObj, "jersey", Nothing)

        v = HelperLib.getValueFromJSDataObject(jsonObj, "side", Nothing)
        If v = 0 Then
            HomeJerseyTemp = iVal
        Else
            AwayJerseyTemp = iVal
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Same side rule as loadJersey, storing the "teamcontrol" value into the home or away control
    ''' global.
    ''' </summary>
    Public Function loadControl(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim v As Integer
        Dim iVal As Integer

        iVal = HelperLib.getValueFromJSDataObject(jsonObj, "teamcontrol", Nothing)

        v = HelperLib.getValueFromJSDataObject(jsonObj, "side", Nothing)
        If v = 0 Then
            HomeControlTemp = iVal
        Else
            AwayControlTemp = iVal
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Relies on loadPlayTM having already set HomeTeamTemp and AwayTeamTemp. It adds the two
    ''' seasons from the seed lookup, marks the game as an exhibition in 2D and opens the game
    ''' screen.
    ''' </summary>
    Public Function loadAdvanceTM(webui As ElectricUI.WebUI, jsonObj As Object)

        ExhibGame = True
        HomeSeasonTemp = iHomeYr
        AwaySeasonTemp = iAwayYr
        PlayType = "2D"
        webui.GoToPage("gamescreen.html", True)
        Return Nothing
    End Function
    ''' <summary>
    ''' Drops every loaded league list and database handle before returning to the main menu, so the
    ''' next page starts from an empty state.
    ''' </summary>
    Public Function loadKillTM(webui As ElectricUI.WebUI, jsonObj As Object)

        Config = Nothing
        PlayerList = Nothing
        NonPlayerList = Nothing
        TeamList = Nothing
        SummerTeamList = Nothing
        CurrentStatsList = Nothing
        DLeagueStatsList = Nothing
        PlayoffStatsList = Nothing
        InjuryList = Nothing
        ' Schedule entries 1 to 365 are cleared; index 0 is not touched.
        For i = 1 To 365
            ScheduleList(i) = Nothing
        Next
        League = Nothing
        TeamStatsList = Nothing
        TransactionList = Nothing
        CollegeList = Nothing
        CountryList = Nothing
        SuggestionList = Nothing
        AwardList = Nothing
        RookieList = Nothing
        FAList = Nothing
        TeamGameRecordList = Nothing
        TeamSeasonRecordList = Nothing
        TeamCareerRecordList = Nothing
        LeagueGameRecordList = Nothing
        LeagueSeasonRecordList = Nothing
        LeagueCareerRecordList = Nothing
        UniqueList = Nothing
        g_gameDB = Nothing
        g_commishDB = Nothing
        g_miscDB = Nothing
        g_ownerDB = Nothing

        webui.GoToPage("mainmenu.html", True)
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns to the main menu without clearing any loaded state, unlike loadKillTM.
    ''' </summary>
    Public Function loadCancelTM(webui As ElectricUI.WebUI, jsonObj As Object)
        webui.GoToPage("mainmenu.html", True)
        Return Nothing
    End Function

End Class
