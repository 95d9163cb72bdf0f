' Drives the setup page for a 16-team tournament: the user either opens an existing .trn file or
' names a new one, which is copied from a template database, and then picks a season and a team
' for each seed. Seed choices live in the iSeeds, iSeedYr and sSeedTeam arrays, indexed 1 to 16,
' and ShowBracket redraws the bracket after every change. loadTeams must run for a year before
' loadSetSeed, because seeding looks names up in the intIDs and sTeams arrays that loadTeams
' fills. loadMakeTM needs loadCreateTM to have set sSave and all 16 seeds to be filled. It then
' writes the seeds and 15 empty game rows into the new file and moves to the tournament page.
Imports System.IO
Imports System.Text
Imports ElectricUI
Imports ElectricUI.Au.DataAccess

''' <summary>
''' Page handler whose public functions all take the WebUI and a JS data object. Each one returns
''' Nothing except loadCreateTM, which returns a dictionary with an ok flag.
''' </summary>
Public Class tournamentmakersetup
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    Private sFile As String
    ''' <summary>
    ''' Base file name typed in loadCreateTM, without the .trn extension. loadMakeTM rebuilds the
    ''' tournament path from it, so a tournament can only be made after a create in the same page
    ''' instance.
    ''' </summary>
    Private sSave As String
    ''' <summary>
    ''' Seed tables indexed 1 to 16, with slot 0 unused: team ID, season start year and city name
    ''' for each seed. A team ID of 0 means the seed is still open.
    ''' </summary>
    Private iSeeds(16) As Integer
    Private iSeedYr(16) As Integer
    Private sSeedTeam(16) As String
    ''' <summary>
    ''' Team IDs and city names for the selected year, filled contiguously from slot 1 by loadTeams.
    ''' The first 0 ID marks the end of the list.
    ''' </summary>
    Private intIDs(30) As Integer
    Private sTeams(30) As String
    Private Team_Array As New ArrayList
    Private iYear As Integer
    Private Hjerseys(3) As String
    Private Ajerseys(3) As String
    Private sHomeLogo As String
    Private sAwayLogo As String
    Private sHome As String
    Private sAway As String
    Private iHome As Integer
    Private iAway As Integer
    Private iHomeYr As Integer
    Private iAwayYr As Integer
    Private iHomeSeed As Integer
    Private iAwaySeed As Integer
    Private iGameNumber As Integer
    ''' <summary>
    ''' Declared as Object, so calls such as loadDataListSQL on it are bound at run time.
    ''' </summary>
    Private historicalDB As Object = Nothing

    ''' <summary>
    ''' Opens the historical database before the page finishes loading; loadTeams reads its team
    ''' lists from it.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        'set up to load the historical dataase
        historicalDB = New Au.DataAccess.SQLite(My.Application.Info.DirectoryPath & "/app/disk/setup_files/historical.db", True, False)
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
        'nothing here
    End Sub

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)

        'set the center area region to nothing
        webui.setCenterWindowRegion("")
    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)
        'nothing here
    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
        'nothing here

    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Lets the user pick an existing .trn file. On a valid pick, TMFile gets the bare file name
    ''' and the page moves to tournamentmaker.html; otherwise the page stays put.
    ''' </summary>
    Public Function loadLoadTM(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim dgOpen As New OpenFileDialog()
        Dim iOpenVal As Integer
        ' The open dialog is shown through runOnUIThread, since Windows Forms dialogs need the UI
        ' thread.
        webui.runOnUIThread(Sub()
                                'set the flags
                                dgOpen.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\tournaments"
                                dgOpen.Title = "Available Saved Tournaments"
                                dgOpen.Filter = "DDS:PB 2022 Tournaments|*.trn"
                                'open the dialog
                                iOpenVal = dgOpen.ShowDialog()
                                ' Anything other than Cancel opens the file when it is in the
                                ' tournaments folder. SafeFileName keeps only the name and
                                ' extension, not the folder.
                                If (iOpenVal <> System.Windows.Forms.DialogResult.Cancel) Then
                                    ' GetFullPath normalises both folders, so mixed slashes or
                                    ' relative parts still match. The comparison ignores case and
                                    ' accepts only files sitting directly in the tournaments
                                    ' folder, not in subfolders.
                                    If String.Equals(Path.GetFullPath(Path.GetDirectoryName(dgOpen.FileName)), Path.GetFullPath(dgOpen.InitialDirectory), StringComparison.OrdinalIgnoreCase) Then
                                        TMFile = dgOpen.SafeFileName
                                        webui.GoToPage("tournamentmaker.html", True)
                                    Else
                                        g_webUI.executeJavaScript("_e.include.msgboxToast('Please choose a tournament from your /app/disk/tournaments directory!')")
                                    End If
                                End If
                            End Sub)

        Return Nothing
    End Function

    ''' <summary>
    ''' Checks the typed name, copies the template database to a new .trn file and builds the empty
    ''' setup screen. The returned ok flag is False when the name is blank or already taken, and in
    ''' that case no file is created.
    ''' </summary>
    Public Function loadCreateTM(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim bOK As Boolean
        Dim OutParam As New Dictionary(Of String, Object)
        sSave = CStr(HelperLib.getValueFromJSDataObject(jsonObj, "s1", Nothing))
        ' VB's = treats a Nothing string as equal to "", so a missing s1 is caught here too. A
        ' name of two or more spaces still passes.
        If sSave = "" Or sSave = " " Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You need to enter a file name!')")
            bOK = False
        Else
            If fileExists(My.Application.Info.DirectoryPath & "/app/disk/tournaments/" & sSave & ".trn") Then
                g_webUI.executeJavaScript("_e.include.msgboxToast('You already have a saved tournament with that file name. Choose another filen ame or delete the file with the from your /app/disk/tournaments directory')")
                bOK = False
            Else
                bOK = True
            End If
        End If
        If bOK Then
            'file isn't there so proceed with setup
            FileCopy(My.Application.Info.DirectoryPath & "\app\data\tournamentmaker.db", My.Application.Info.DirectoryPath & "\app\disk\tournaments\" & sSave & ".trn")

            SetupTournament()
            OutParam.Add("ok", True)
        Else
            OutParam.Add("ok", False)
        End If

        Return OutParam
    End Function

    ''' <summary>
    ''' Draws the Save and Cancel buttons, clears the seeds, fills the season dropdown and shows an
    ''' empty bracket.
    ''' </summary>
    Private Sub SetupTournament()
        Dim t, str1, str2 As String
        Dim sList As StringBuilder = New StringBuilder
        t = "<button type='button' class='ui labeled icon fluid green button' id='btnCreateTournament'>" 'need id so you can attach button click event
        t = t & "<i class='save right icon'></i>"
        t = t & "Save Bracket"
        t = t & "</button>"
        g_webUI.html("#topbutton1", t, False)
        t = "<button type='button' class='ui labeled icon fluid red button' id='btnCancelTournament'>" 'need id so you can attach button click event
        t = t & "<i class='times right icon'></i>"
        t = t & "Cancel Tournament"
        t = t & "</button>"
        g_webUI.html("#topbutton2", t, False)
        'initialize the seeds
        For i As Integer = 1 To 16
            iSeeds(i) = 0
            iSeedYr(i) = 0
            sSeedTeam(i) = ""
        Next
        'populate the year selection drop downs
        If g_IsDemo = True Then
            ' Demo builds offer only the 2000 to 2010 seasons. Each label pairs the year with the
            ' next year's last two digits: for 2005, "2006".Remove(0, 2) gives "06", so the label
            ' is "2005-06".
            For i As Integer = 2000 To 2010
                str2 = (i + 1).ToString.Remove(0, 2)
                str1 = CStr(i) & "-" & str2
                sList.Append("<div Class='item' data-value='" & CStr(i) & "'>" & str1 & "</div>")
            Next
        Else
            For i As Integer = 1976 To 2019
                str2 = (i + 1).ToString.Remove(0, 2)
                str1 = CStr(i) & "-" & str2
                ' This list uses the plain year as its label, while data-value holds the start
                ' year in both branches.
                sList.Append("<div Class='item' data-value='" & CStr(i) & "'>" & CStr(i) & "</div>")
            Next
        End If
        g_webUI.html("#ddyearselect", sList.ToString, False)
        ShowBracket()
    End Sub

    ''' <summary>
    ''' Rebuilds the bracket from the seed arrays. Only first-round slots get team names;
    ''' later-round slots keep the blank rows written first.
    ''' </summary>
    Private Sub ShowBracket()
        Dim iSeed As Integer
        Dim t, str1, str2 As String
        Dim sComp(16) As String

        'this is a hack to make sure the markup is loaded
        t = ""
        t = "<li class='team team-top'>" & "&nbsp;" & "<span class='score'>" & "&nbsp;" & "</span></li>"
        t = t & "<li class='team team-bottom'>" & "&nbsp;" & "<span class='score'>" & "&nbsp;" & "</span></li>"
        g_webUI.html("#EastR1_1", t, False)
        g_webUI.html("#EastR1_2", t, False)
        g_webUI.html("#EastR1_3", t, False)
        g_webUI.html("#EastR1_4", t, False)
        g_webUI.html("#WestR1_1", t, False)
        g_webUI.html("#WestR1_2", t, False)
        g_webUI.html("#WestR1_3", t, False)
        g_webUI.html("#WestR1_4", t, False)
        g_webUI.html("#EastR2_1", t, False)
        g_webUI.html("#EastR2_2", t, False)
        g_webUI.html("#WestR2_1", t, False)
        g_webUI.html("#WestR2_2", t, False)
        g_webUI.html("#EastR3", t, False)
        g_webUI.html("#WestR3", t, False)
        g_webUI.html("#Finals", t, False)
        ' An open seed shows "- NONE -", and a filled one shows its season label and city. For
        ' example, year 1999 gives "2000".Remove(0, 2) = "00", so the label is "1999-00 " followed
        ' by the name.
        For iSeed = 1 To 16
            If iSeeds(iSeed) > 0 Then
                str2 = (iSeedYr(iSeed) + 1).ToString.Remove(0, 2)
                str1 = CStr(iSeedYr(iSeed)) & "-" & str2
                sComp(iSeed) = str1 & " " & sSeedTeam(iSeed)
            Else
                sComp(iSeed) = "- NONE -"
            End If
        Next
        'populate the first round games
        t = ""
        ' Pairs are laid out in bracket order: West holds 1-16, 8-9, 5-12 and 4-13, and East holds
        ' 2-15, 7-10, 6-11 and 3-14. The two seed numbers in each pair add up to 17.
        t = "<li class='team team-top'>" & "<span class='team2'>" & "(1) " & sComp(1) & "</span><span class='score'>" & "</span></li>"
        t = t & "<li class='team team-bottom'>" & "<span class='team2'>" & "(16) " & sComp(16) & "</span><span class='score'>" & "</span></li>"
        g_webUI.html("#WestR1_1", t, False)
        t = ""
        t = "<li class='team team-top'>" & "<span class='team2'>" & "(8) " & sComp(8) & "</span><span class='score'>" & "</span></li>"
        t = t & "<li class='team team-bottom'>" & "<span class='team2'>" & "(9) " & sComp(9) & "</span><span class='score'>" & "</span></li>"
        g_webUI.html("#WestR1_2", t, False)
        t = ""
        t = "<li class='team team-top'>" & "<span class='team2'>" & "(5) " & sComp(5) & "</span><span class='score'>" & "</span></li>"
        t = t & "<li class='team team-bottom'>" & "<span class='team2'>" & "(12) " & sComp(12) & "</span><span class='score'>" & "</span></li>"
        g_webUI.html("#WestR1_3", t, False)
        t = ""
        t = "<li class='team team-top'>" & "<span class='team2'>" & "(4) " & sComp(4) & "</span><span class='score'>" & "</span></li>"
        t = t & "<li class='team team-bottom'>" & "<span class='team2'>" & "(13) " & sComp(13) & "</span><span class='score'>" & "</span></li>"
        g_webUI.html("#WestR1_4", t, False)
        t = ""
        t = "<li class='team team-top'>" & "<span class='team2'>" & "(2) " & sComp(2) & "</span><span class='score'>" & "</span></li>"
        t = t & "<li class='team team-bottom'>" & "<span class='team2'>" & "(15) " & sComp(15) & "</span><span class='score'>" & "</span></li>"
        g_webUI.html("#EastR1_1", t, False)
        t = ""
        t = "<li class='team team-top'>" & "<span class='team2'>" & "(7) " & sComp(7) & "</span><span class='score'>" & "</span></li>"
        t = t & "<li class='team team-bottom'>" & "<span class='team2'>" & "(10) " & sComp(10) & "</span><span class='score'>" & "</span></li>"
        g_webUI.html("#EastR1_2", t, False)
        t = ""
        t = "<li class='team team-top'>" & "<span class='team2'>" & "(6) " & sComp(6) & "</span><span class='score'>" & "</span></li>"
        t = t & "<li class='team team-bottom'>" & "<span class='team2'>" & "(11) " & sComp(11) & "</span><span class='score'>" & "</span></li>"
        g_webUI.html("#EastR1_3", t, False)
        t = ""
        t = "<li class='team team-top'>" & "<span class='team2'>" & "(3) " & sComp(3) & "</span><span class='score'>" & "</span></li>"
        t = t & "<li class='team team-bottom'>" & "<span class='team2'>" & "(14) " & sComp(14) & "</span><span class='score'>" & "</span></li>"
        g_webUI.html("#EastR1_4", t, False)
    End Sub

    ''' <summary>
    ''' Fills the team dropdown with every team that has season stats in the chosen year, one entry
    ''' per team ID, sorted by city name.
    ''' </summary>
    Public Function loadTeams(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim iYear, i As Integer
        Dim TeamList As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))
        Dim bFound As Boolean
        Dim iCount, iIndex As Integer
        Dim str As StringBuilder = New StringBuilder
        Dim sTemp As String
        Dim iTemp As Integer

        ' This local iYear hides the field of the same name, so the field keeps its value.
        iYear = HelperLib.getValueFromJSDataObject(jsonObj, "year", Nothing)
        'initialize the team array
        For i = 1 To 30
            intIDs(i) = 0
            sTeams(i) = ""
        Next
        ' Each SeasonStats row for the season gives a team ID. The same ID can appear in several
        ' rows, so the loops below keep only one copy.
        TeamList = historicalDB.loadDataListSQL("SELECT ExhibID FROM SeasonStats WHERE SeasonID = " & CStr(iYear))
        For Each team As Dictionary(Of String, Object) In TeamList
            bFound = False
            For i = 1 To 30
                If team("ExhibID") = intIDs(i) Then
                    bFound = True
                    ' Setting the counter to 30 makes this the last pass, which works as an early
                    ' exit once the ID is found.
                    i = 30
                End If
            Next
            If Not bFound Then
                'on't already have this team add it
                For i = 1 To 30
                    If intIDs(i) = 0 Then
                        intIDs(i) = team("ExhibID")
                        i = 30
                    End If
                Next
            End If
        Next
        ' Looks up the city name of each kept ID from the first ExhibitionTeams row returned.
        ' iIndex ends as the number of kept teams, or 0 if the year had none, in which case the
        ' sort and list loops below do nothing.
        For i = 1 To 30
            If intIDs(i) > 0 Then
                TeamList = historicalDB.loadDataListSQL("SELECT * FROM ExhibitionTeams WHERE TeamID = " & CStr(intIDs(i)))
                sTeams(i) = TeamList.Item(0).Item("CityName")
                iIndex = i
            Else
                i = 30
            End If
        Next
        'sort the array alphabetically
        For iCount = 1 To iIndex
            For i = 1 To iIndex - 1
                If String.Compare(sTeams(i), sTeams(i + 1)) > 0 Then
                    sTemp = sTeams(i)
                    sTeams(i) = sTeams(i + 1)
                    sTeams(i + 1) = sTemp
                    iTemp = intIDs(i)
                    intIDs(i) = intIDs(i + 1)
                    intIDs(i + 1) = iTemp
                End If
            Next
        Next
        'now populate the team list
        For i = 1 To iIndex
            Dim sCity As String = sTeams(i)
            Dim sName As String = sTeams(i)
            Team_Array.Add(New ValueDescriptionPair(intIDs(i), sName))
            str.Append("<div Class='item' data-value='" & CStr(intIDs(i)) & "'>" & sName & "</div>")
        Next
        webui.html("#ddtnteamsselect", str.ToString, False)

        Return Nothing
    End Function

    ''' <summary>
    ''' Stores one seed choice from the page's team, seed and year values and redraws the bracket.
    ''' The seed must be in 0 to 16, or the array write throws. A new pick for a seed overwrites the
    ''' old one, and the same team may fill several seeds because only empty seeds are checked
    ''' later.
    ''' </summary>
    Public Function loadSetSeed(ByVal webUI As WebUI, ByVal jsonObj As Object) As Object
        Dim iTeam, iSeed, iIndex As Integer
        Dim str1, str2 As String

        iTeam = HelperLib.getValueFromJSDataObject(jsonObj, "team", Nothing)
        iSeed = HelperLib.getValueFromJSDataObject(jsonObj, "seed", Nothing)
        ' Unlike loadTeams, this writes the year to the iYear field.
        iYear = HelperLib.getValueFromJSDataObject(jsonObj, "year", Nothing)
        For i As Integer = 1 To 30
            ' If the ID is not found, iIndex stays 0 and the name is read from slot 0, which
            ' loadTeams never fills.
            If intIDs(i) = iTeam Then
                iIndex = i
            End If
        Next
        'write the seed to the array
        iSeeds(iSeed) = iTeam
        iSeedYr(iSeed) = iYear
        sSeedTeam(iSeed) = sTeams(iIndex)
        'now rebuild the bracket
        str2 = (iYear + 1).ToString.Remove(0, 2)
        str1 = CStr(iYear) & "-" & str2
        ShowBracket()

        Return Nothing
    End Function

    ''' <summary>
    ''' Clears all 16 seeds and redraws the bracket so every slot shows "- NONE -".
    ''' </summary>
    Public Function loadResetTM(ByVal webUI As WebUI, ByVal jsonObj As Object) As Object
        For i As Integer = 1 To 16
            iSeeds(i) = 0
            iSeedYr(i) = 0
            sSeedTeam(i) = ""
        Next
        ShowBracket()

        Return Nothing
    End Function

    ''' <summary>
    ''' Writes the finished setup into the .trn file made by loadCreateTM: 16 seed rows, then score
    ''' rows for games 1 to 15, all in region 0. Afterwards it hands the database to BackupAndClean
    ''' and opens the tournament page.
    ''' </summary>
    Public Function loadMakeTM(ByVal webUI As WebUI, ByVal jsonObj As Object) As Object
        ' The local iGameNumber hides the field of the same name, so the field is left untouched.
        Dim i, iGameNumber As Integer
        Dim str1, str2 As String
        Dim bAllSeeded As Boolean
        Dim SeedList As New List(Of Au.DataAccess.insertParameterSQLite)

        'see if all the seeds have been entered
        bAllSeeded = True
        'first make sure we have enough seeds
        For i = 1 To 16
            ' Any seed still at 0 blocks the save. The function then exits with its default result
            ' of Nothing and writes nothing.
            If iSeeds(i) = 0 Then
                bAllSeeded = False
            End If
        Next
        If bAllSeeded = False Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('One or more seeds still has not been assigned!')")
            Exit Function
        End If
        'got everything so set up database
        TMFile = sSave & ".trn"
        sFile = My.Application.Info.DirectoryPath & "\app\disk\tournaments\" & TMFile
        'set the global datbase to nothing
        g_miscDB = Nothing
        'create a new global miscDB object which points to the tournament database.
        g_miscDB = New Au.DataAccess.SQLite(sFile, True, False)
        'now add the seeds to the miscdB'sSeedTeam
        For i = 1 To 16
            ' Each seed row stores region 0, the seed number, the team ID, a label such as
            ' "1998-99 " followed by the city, and the season year.
            str2 = (iSeedYr(i) + 1).ToString.Remove(0, 2)
            str1 = CStr(iSeedYr(i)) & "-" & str2
            SeedList = New List(Of Au.DataAccess.insertParameterSQLite)
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Region", .value = 0})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Seed", .value = i})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = iSeeds(i)})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamName", .value = str1 & " " & sSeedTeam(i)})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@YearID", .value = iSeedYr(i)})
            'call the insert procedure
            Dim sql As String = "INSERT INTO Seeds (Region, Seed, TeamID, TeamName, YearID) VALUES (@Region, @Seed, @TeamID, @TeamName, @YearID)"
            g_miscDB.preparedInsert(sql, SeedList, Nothing)
        Next
        'add the scores to the database
        iGameNumber = 0
        ' First round: games 1 to 8 pair seed i at home with seed 17 - i away. For example, i = 3
        ' gives 3 against 14, the same pairs ShowBracket draws.
        For i = 1 To 8
            iGameNumber += 1
            SeedList = New List(Of Au.DataAccess.insertParameterSQLite)
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Region", .value = 0})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@GameNumber", .value = iGameNumber})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Home", .value = i})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Away", .value = 17 - i})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@HomeScore", .value = 0})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwayScore", .value = 0})
            'call the insert procedure
            Dim sql As String = "INSERT INTO Scores (Region, GameNumber, Home, Away, HomeScore, AwayScore) VALUES (@Region, @GameNumber, @Home, @Away, @HomeScore, @AwayScore)"
            g_miscDB.preparedInsert(sql, SeedList, Nothing)
        Next
        'add the second round scores
        iGameNumber = 8
        ' Games 9 to 12, 13 to 14 and 15 are stored with home and away set to 0, since their teams
        ' are not known yet.
        For i = 1 To 4
            iGameNumber += 1
            SeedList = New List(Of Au.DataAccess.insertParameterSQLite)
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Region", .value = 0})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@GameNumber", .value = iGameNumber})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Home", .value = 0})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Away", .value = 0})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@HomeScore", .value = 0})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwayScore", .value = 0})
            'call the insert procedure
            Dim sql As String = "INSERT INTO Scores (Region, GameNumber, Home, Away, HomeScore, AwayScore) VALUES (@Region, @GameNumber, @Home, @Away, @HomeScore, @AwayScore)"
            g_miscDB.preparedInsert(sql, SeedList, Nothing)
        Next
        'add the third rouund scores
        iGameNumber = 12
        For i = 1 To 2
            iGameNumber += 1
            SeedList = New List(Of Au.DataAccess.insertParameterSQLite)
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Region", .value = 0})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@GameNumber", .value = iGameNumber})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Home", .value = 0})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Away", .value = 0})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@HomeScore", .value = 0})
            SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwayScore", .value = 0})
            'call the insert procedure
            Dim sql As String = "INSERT INTO Scores (Region, GameNumber, Home, Away, HomeScore, AwayScore) VALUES (@Region, @GameNumber, @Home, @Away, @HomeScore, @AwayScore)"
            g_miscDB.preparedInsert(sql, SeedList, Nothing)
        Next
        'add the final game score
        iGameNumber = 15
        SeedList = New List(Of Au.DataAccess.insertParameterSQLite)
        SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Region", .value = 0})
        SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@GameNumber", .value = iGameNumber})
        SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Home", .value = 0})
        SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Away", .value = 0})
        SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@HomeScore", .value = 0})
        SeedList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwayScore", .value = 0})
        'call the insert procedure
        Dim sql2 As String = "INSERT INTO Scores (Region, GameNumber, Home, Away, HomeScore, AwayScore) VALUES (@Region, @GameNumber, @Home, @Away, @HomeScore, @AwayScore)"
        g_miscDB.preparedInsert(sql2, SeedList, Nothing)
        'back up all of the tables in the database
        Call BackupAndClean(g_miscDB, My.Application.Info.DirectoryPath & "/app/disk/tournaments/" & TMFile)
        g_miscDB = Nothing
        'lastly, go to the browser page
        webUI.GoToPage("tournamentmaker.html", True)

        Return Nothing
    End Function

    ''' <summary>
    ''' Drops the references held in the shared lists, all 365 schedule entries and the four
    ''' database handles, then returns to the main menu.
    ''' </summary>
    Public Function loadKillTM(ByVal webUI As WebUI, ByVal jsonObj As Object) As Object
        Dim i As Integer

        Config = Nothing
        PlayerList = Nothing
        NonPlayerList = Nothing
        TeamList = Nothing
        SummerTeamList = Nothing
        CurrentStatsList = Nothing
        DLeagueStatsList = Nothing
        PlayoffStatsList = Nothing
        InjuryList = Nothing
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
        'close the databases
        g_gameDB = Nothing
        g_commishDB = Nothing
        g_miscDB = Nothing
        g_ownerDB = Nothing
        webUI.GoToPage("mainmenu.html", True)

        Return Nothing

    End Function

    ''' <summary>
    ''' Leaves setup without touching any files, so a .trn copy already made by loadCreateTM stays
    ''' on disk.
    ''' </summary>
    Public Function loadCancelTM(ByVal webUI As WebUI, ByVal jsonObj As Object) As Object
        'return to the main menu

        webUI.GoToPage("mainmenu.html", True)

        Return Nothing
    End Function


End Class
