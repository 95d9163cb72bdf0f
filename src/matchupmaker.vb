' Drives the exhibition matchup page, where the user picks a season, team, jersey and control
' setting for each of the home and away sides before a game starts. On load it opens the
' historical SQLite database and resets the shared team selections. Each year choice calls
' loadTeams, which lists that season's teams and caches their logo and jersey paths in per-side
' arrays. Picking a team calls loadShowTeam, which reads those cached arrays to build the jersey
' dropdown and logo and reports whether the matchup is valid. Jersey and control choices go into
' shared globals, and the advance or cancel calls leave the page.
Imports System
Imports System.Runtime.InteropServices
Imports System.Collections
Imports System.Data.SQLite
Imports Microsoft.VisualBasic
Imports Steamworks
Imports System.Collections.Specialized
Imports ElectricUI
Imports ElectricUI.HelperLib
Imports ElectricUI.Au.DataAccess

Public Class matchupmaker
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' These are per-side caches that loadTeams fills and loadShowTeam reads. Slots 1 to 30 hold
    ''' teams in their sorted dropdown order, and slot 0 is never filled. The H arrays belong to the
    ''' home side and the A arrays to the away side.
    ''' </summary>
    Dim Hlogos(30) As String
    Dim Alogos(30) As String
    ''' <summary>
    ''' Second index 1, 2 and 3 hold the home, away and alternate jersey file names, matching jersey
    ''' dropdown values 0, 1 and 2 in that order.
    ''' </summary>
    Dim Hjerseys(30, 3) As String
    Dim Ajerseys(30, 3) As String
    Dim Hteams(30) As String
    Dim Ateams(30) As String
    Dim Htids(30) As Integer
    Dim Atids(30) As Integer
    Dim Home_Array As New ArrayList
    Dim Away_Array As New ArrayList
    Dim bChangeOK As Boolean
    ''' <summary>
    ''' Declared without a type, so calls on it such as loadDataListSQL are resolved late, at run
    ''' time.
    ''' </summary>
    Dim historicalDB = Nothing

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' The database sits under the application directory, is opened on each page load and is
        ' queried by loadTeams.
        historicalDB = New ElectricUI.Au.DataAccess.SQLite(My.Application.Info.DirectoryPath & "/app/disk/setup_files/historical.db", True, False)
        GamePlayType = 0
        ' Zero marks a side with no team chosen yet, and loadShowTeam refuses the matchup until
        ' both sides are nonzero.
        HomeTeamTemp = 0
        AwayTeamTemp = 0
    End Sub


    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As NameValueCollection)

        webui.setCenterWindowRegion("")
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    Function loadPageItems(webui As WebUI, jsonObj As Object) As Object
        Dim i As Integer
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()

        ' Both year dropdowns get the same list, and each item's data-value is the year that
        ' loadTeams later receives. The demo limits the range to 2000 through 2010, otherwise it
        ' is 1976 through 2020, both ends included.
        If g_IsDemo = True Then
            For i = 2000 To 2010
                sb.Append("<div Class='item' data-value='" & i.ToString & "'>" & i.ToString & "</div>")
            Next
        Else
            For i = 1976 To 2020
                sb.Append("<div Class='item' data-value='" & i.ToString & "'>" & i.ToString & "</div>")
            Next
        End If
        webui.html("#ddawayyearselect", sb.ToString, False)
        webui.html("#ddhomeyearselect", sb.ToString, False)
        Return Nothing
    End Function

    Function loadTeams(webui As WebUI, jsonObj As Object) As Object
        Dim i, j, k As Integer
        Dim tid(30) As Integer
        Dim wtid As New List(Of Dictionary(Of String, Object))
        Dim DuplicateItem As Boolean
        Dim maxnameslots As Integer

        Dim Sortedt As String, Sortedi As Integer
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()

        ' j is the season year and k the side, 0 for home and anything else for away. Once the
        ' season has been stored, j is reused as a sort index.
        j = CInt(getValueFromJSDataObject(jsonObj, "year", Nothing))
        k = CInt(getValueFromJSDataObject(jsonObj, "side", Nothing))


        If k = 0 Then
            HomeSeasonTemp = j

            ' Only the chosen side is cleared, so the other side's cached teams survive a year
            ' change.
            For i = 1 To 30 'clear time to update teams
                tid(i) = 0
                Hteams(i) = ""
                Htids(i) = 0
                Hlogos(i) = ""
                For n As Integer = 1 To 3
                    Hjerseys(i, n) = ""
                Next
            Next
        Else
            AwaySeasonTemp = j
            For i = 1 To 30 'clear time to update teams
                tid(i) = 0
                Ateams(i) = ""
                Atids(i) = 0
                Alogos(i) = ""
                For n As Integer = 1 To 3
                    Ajerseys(i, n) = ""
                Next
            Next
        End If
        ' Collects the season's distinct team ids into tid in first-seen order. Setting i to 30
        ' ends the For loop after the Next step. Once all 30 slots are taken, further ids find no
        ' free slot and are dropped.
        wtid = historicalDB.loadDataListSQL("SELECT ExhibID FROM SeasonStats WHERE SeasonID = " & j)
        For Each r In wtid
            DuplicateItem = False
            For i = 1 To 30
                If r("ExhibID") = tid(i) Then
                    DuplicateItem = True
                    i = 30
                End If
            Next
            If DuplicateItem = False Then
                For i = 1 To 30
                    If tid(i) = 0 Then
                        tid(i) = r("ExhibID")
                        i = 30
                    End If
                Next
            End If
        Next

        If k = 0 Then
            ' Filled slots run without gaps from 1, so the first zero ends the scan and
            ' maxnameslots becomes the team count. With no teams it stays 0, the following loops
            ' do nothing and the dropdown is left empty.
            For i = 1 To 30  'pre sort
                If tid(i) > 0 Then

                    wtid = historicalDB.loadDataListSQL("SELECT * FROM ExhibitionTeams WHERE TeamID = " & tid(i))
                    Hteams(i) = wtid(0).Item("CityName")
                    maxnameslots = i
                Else
                    i = 30
                End If
            Next

            ' Bubble sort by city name that swaps tid in step so each id stays with its name; for
            ' example Boston then Atlanta becomes Atlanta then Boston.
            For i = 1 To maxnameslots 'presort
                For j = 1 To maxnameslots - 1
                    If Hteams(j) > Hteams(j + 1) Then

                        Sortedt = Hteams(j)
                        Hteams(j) = Hteams(j + 1)
                        Hteams(j + 1) = Sortedt
                        Sortedi = tid(j)
                        tid(j) = tid(j + 1)
                        tid(j + 1) = Sortedi

                    End If
                Next
            Next
            Dim clubname As String
            ' The logo and jersey paths are cached at the same sorted position as the team id,
            ' which is how loadShowTeam finds them again.
            For i = 1 To maxnameslots
                clubname = Hteams(i)
                sb.Append("<div Class='item' data-value='" & tid(i) & "'>" & clubname & "</div>")
                wtid = historicalDB.loadDataListSQL("SELECT * FROM ExhibitionTeams WHERE TeamID = " & tid(i))
                Htids(i) = tid(i)
                Hlogos(i) = wtid(0).Item("LogoPath")
                Hjerseys(i, 1) = wtid(0).Item("HomeJerseyPath")
                Hjerseys(i, 2) = wtid(0).Item("AwayJerseyPath")
                Hjerseys(i, 3) = wtid(0).Item("AltJerseyPath")

            Next
            webui.html("#ddhometeamselect", sb.ToString, False)
        Else
            ' Mirrors the home branch, but fills the away arrays and the away team dropdown.
            For i = 1 To 30
                If tid(i) > 0 Then
                    wtid = historicalDB.loadDataListSQL("SELECT * FROM ExhibitionTeams WHERE TeamID = " & tid(i))
                    Ateams(i) = wtid(0).Item("CityName")
                    maxnameslots = i
                Else
                    i = 30
                End If
            Next

            For i = 1 To maxnameslots 'presort
                For j = 1 To maxnameslots - 1
                    If Ateams(j) > Ateams(j + 1) Then

                        Sortedt = Ateams(j)
                        Ateams(j) = Ateams(j + 1)
                        Ateams(j + 1) = Sortedt
                        Sortedi = tid(j)
                        tid(j) = tid(j + 1)
                        tid(j + 1) = Sortedi

                    End If
                Next
            Next
            Dim clubname As String
            For i = 1 To maxnameslots
                clubname = Ateams(i)
                sb.Append("<div Class='item' data-value='" & tid(i) & "'>" & clubname & "</div>")
                wtid = historicalDB.loadDataListSQL("SELECT * FROM ExhibitionTeams WHERE TeamID = " & tid(i))
                Atids(i) = tid(i)
                Alogos(i) = wtid(0).Item("LogoPath")
                Ajerseys(i, 1) = wtid(0).Item("HomeJerseyPath")
                Ajerseys(i, 2) = wtid(0).Item("AwayJerseyPath")
                Ajerseys(i, 3) = wtid(0).Item("AltJerseyPath")
            Next
            webui.html("#ddawayteamselect", sb.ToString, False)
        End If


        Return Nothing
    End Function

    Function loadShowTeam(webui As WebUI, jsonObj As Object) As Object
        Dim val As Integer, sb As System.Text.StringBuilder = New System.Text.StringBuilder(), tp1, tp2, tp3 As String
        Dim Sresult As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim l, q As Integer
        ' val is the team id from the dropdown's data-value, not its position in the list.
        val = CInt(getValueFromJSDataObject(jsonObj, "team", Nothing))
        If CInt(getValueFromJSDataObject(jsonObj, "side", Nothing)) = 0 Then
            'HomeTeamTemp is to determine if HomeTeam has been selected
            l = 0

            HomeTeamTemp = val
            ' Defaults to jersey value 0, the home jersey, while the away branch defaults to 1,
            ' the away jersey.
            HomeJerseyTemp = 0

            ' Maps the id back to its cached slot, and the last match wins. With no match, l stays
            ' 0, a slot loadTeams never fills.
            For q = 1 To 30
                If Htids(q) = val Then
                    l = q

                End If
            Next

            tp1 = "disk://graphics/jerseys/" & Hjerseys(l, 1)
            tp2 = "disk://graphics/jerseys/" & Hjerseys(l, 2)
            tp3 = "disk://graphics/jerseys/" & Hjerseys(l, 3)


            sb.Append("<div Class='item' data-value='0'><image src='" & tp1 & "'> Home Jersey</div>")
            sb.Append("<div Class='item' data-value='1'><image src='" & tp2 & "'> Away Jersey</div>")
            sb.Append("<div Class='item' data-value='2'><image src='" & tp3 & "'> Alternate Jersey</div>")


            webui.html("#ddhomejerseyselect", sb.ToString.ToString, False)


            sb = New System.Text.StringBuilder()
            sb.Append("<center>")
            sb.Append("<img src='disk://graphics/logos/" & Hlogos(l) & "' style='height:300px; width:300px'>")
            sb.Append("</center>")
            webui.html("#hometop", sb.ToString, False)


        Else
            l = 0
            AwayTeamTemp = val
            AwayJerseyTemp = 1


            For q = 1 To 30
                If Atids(q) = val Then
                    l = q

                End If
            Next

            tp1 = "disk://graphics/jerseys/" & Ajerseys(l, 1)
            tp2 = "disk://graphics/jerseys/" & Ajerseys(l, 2)
            tp3 = "disk://graphics/jerseys/" & Ajerseys(l, 3)


            sb.Append("<div Class='item' data-value='0'><image src='" & tp1 & "'> Home Jersey</div>")
            sb.Append("<div Class='item' data-value='1'><image src='" & tp2 & "'> Away Jersey</div>")
            sb.Append("<div Class='item' data-value='2'><image src='" & tp3 & "'> Alternate Jersey</div>")

            webui.html("#ddawayjerseyselect", sb.ToString.ToString, False)


            sb = New System.Text.StringBuilder()
            sb.Append("<center>")
            sb.Append("<img src='disk://graphics/logos/" & Alogos(l) & "' style='height:300px; width:300px'>")
            sb.Append("</center>")
            webui.html("#awaytop", sb.ToString, False)

        End If

        ' Tells the page whether the matchup can go ahead. Both sides need a team, and the same
        ' team id may face itself only from different seasons. For example, id 12 from 1990
        ' against id 12 from 1990 gives false, while id 12 from 1990 against id 12 from 1991 gives
        ' true.
        If HomeTeamTemp = 0 Or AwayTeamTemp = 0 Then
            Sresult.Add("ok", False)
        Else
            If HomeTeamTemp = AwayTeamTemp And HomeSeasonTemp = AwaySeasonTemp Then
                Sresult.Add("ok", False)
            Else

                Sresult.Add("ok", True)
            End If

        End If


        Return Sresult


    End Function

    Function loadJersey(webui As WebUI, jsonObj As Object) As Object
        Dim val As Integer

        ' Stores 0, 1 or 2 as set in the jersey dropdown built by loadShowTeam.
        val = CInt(getValueFromJSDataObject(jsonObj, "jersey", Nothing))
        If CInt(getValueFromJSDataObject(jsonObj, "side", Nothing)) = 0 Then
            HomeJerseyTemp = val
        Else
            AwayJerseyTemp = val
        End If

        Return Nothing
    End Function

    Function loadControl(webui As WebUI, jsonObj As Object) As Object
        Dim val As Integer

        ' The value is stored exactly as sent, with no range check here.
        val = CInt(getValueFromJSDataObject(jsonObj, "teamcontrol", Nothing))
        If CInt(getValueFromJSDataObject(jsonObj, "side", Nothing)) = 0 Then
            HomeControlTemp = val
        Else
            AwayControlTemp = val
        End If

        Return Nothing
    End Function

    Function loadAdvanceMM(webui As WebUI, jsonObj As Object) As Object

        ' Marks the game as an exhibition in 2D mode before going to the game screen. The season,
        ' team, jersey and control globals set on this page are left as chosen.
        ExhibGame = True
        PlayType = "2D"
        webui.GoToPage("gamescreen.html", True)

        Return Nothing
    End Function

    Function loadCancelMM(webui As WebUI, jsonObj As Object) As Object

        ' Returns to the main menu without resetting any globals here; OnLoadStart resets the team
        ' choices the next time this page loads.
        webui.GoToPage("mainmenu.html", True)

        Return Nothing
    End Function


End Class
