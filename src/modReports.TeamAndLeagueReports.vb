Option Strict Off
Option Explicit On

Partial Module modReports

    ''' <summary>
    ''' Team pages are named after the team as the links of the schedule, standings and box score
    ''' pages expect: abbreviation, team name, then _Roster, _Ratings, _Depth, _Stats, _Info or
    ''' _Schedule, e.g. ABCStars_Roster.html.
    ''' </summary>
    Public Sub CreateTeamRosterReport(ByRef iTeam As Integer, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")
        ' The path, image and logo arguments are passed on by reference, so any default that
        ' OpenReportPage puts into an empty one comes back to the caller's own variable.
        WriteTeamReport(iTeam, sPath, sImage, sLogo, "Roster")
    End Sub

    ''' <summary>
    ''' Each wrapper differs only in the kind string. That string names the file suffix and the
    ''' heading word, and picks the helper in WriteTeamReport.
    ''' </summary>
    Public Sub CreateTeamRatingsReport(ByRef iTeam As Integer, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")
        WriteTeamReport(iTeam, sPath, sImage, sLogo, "Ratings")
    End Sub

    Public Sub CreateTeamDepthReport(ByRef iTeam As Integer, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")
        WriteTeamReport(iTeam, sPath, sImage, sLogo, "Depth")
    End Sub

    Public Sub CreateTeamStatsReport(ByRef iTeam As Integer, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")
        WriteTeamReport(iTeam, sPath, sImage, sLogo, "Stats")
    End Sub

    Public Sub CreateTeamInfoReport(ByRef iTeam As Integer, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")
        WriteTeamReport(iTeam, sPath, sImage, sLogo, "Info")
    End Sub

    Public Sub CreateTeamScheduleReport(ByRef iTeam As Integer, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")
        WriteTeamReport(iTeam, sPath, sImage, sLogo, "Schedule")
    End Sub

    ''' <summary>
    ''' The page is built in a fixed order: OpenReportPage opens file 4 and writes the head, then
    ''' the team banner and menu are written, then one helper's tables, then CloseReportPage writes
    ''' the footer and closes the file. The helpers only print to file 4, so they must run between
    ''' the open and the close.
    ''' </summary>
    Private Sub WriteTeamReport(ByVal iTeam As Integer, ByRef sPath As String, ByRef sImage As String, ByRef sLogo As String, ByVal sKind As String)
        With TeamList.Item(iTeam)
            ' For team Stars of city Metro with abbreviation ABC, the Ratings kind writes
            ' ABCStars_Ratings.html with the title "Metro Stars Ratings".
            OpenReportPage(sPath, sImage, sLogo, .GetTeamAbbrev & .GetTeamName & "_" & sKind & ".html", .GetCityName & " " & .GetTeamName & " " & sKind)
            ' PrimeColor is an OLE color turned into an HTML color string for the banner
            ' background. The logo path is prefixed with sLogo, and the record is shown as
            ' wins-losses, e.g. (41-12).
            PrintLine(4, "<div style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor)) & "; padding:10px'><image src='" & sLogo & .GetLogoPath & "' height='60px' width='60px'> <font size='6' color='white'>" & .GetCityName & " " & .GetTeamName & "</font> <font color='white'>(" & .Wins & "-" & .Losses & ")</font></div>")
            Dim sb As New Text.StringBuilder("<div class='ui secondary menu'>")
            For Each sPage As String In {"Roster", "Ratings", "Depth", "Stats", "Schedule", "Info"}
                ' Schedule is the only page that can be left out of the menu. Once ScheduleWritten
                ' is False, the menu holds five links and none of them points to a schedule page.
                If sPage <> "Schedule" Or ScheduleWritten() Then sb.Append("<a class='item' href='" & .GetTeamAbbrev & .GetTeamName & "_" & sPage & ".html'>" & sPage & "</a>")
            Next
            ' The menu is built in one builder and printed as a single line once its div is
            ' closed.
            PrintLine(4, sb.Append("</div>").ToString)
        End With
        ' Each helper writes its tables into file 4 between the page head and the footer.
        Select Case sKind
            Case "Roster" : OutputRosterInfo(iTeam)
            Case "Ratings" : OutputPlayerRatings(iTeam)
            Case "Depth" : OutputDepthChart(iTeam)
            Case "Stats" : OutputPlayerStats(iTeam)
            Case "Info" : OutputTeamInfo(iTeam)
            Case "Schedule" : OutputSchedule(iTeam)
        End Select
        ' CloseReportPage also closes file 4, so the next page can reuse that file number.
        CloseReportPage()
    End Sub

    ''' <summary>
    ''' iLeague 1 is the league's own teams by conference and division, 2 the teams 33 to 64 by
    ''' division, 3 to 11 the European leagues of eight teams each (GetEuroDivision - 10).
    ''' </summary>
    Public Sub CreateStandingsReport(ByRef iLeague As Integer, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")
        ' iFirst and iLast bound the team IDs scanned. c is the conference, d the division and t
        ' the team.
        Dim iFirst, iLast, c, d, t As Integer
        If iLeague = 1 Then
            iFirst = 1 : iLast = League.NumTeams
        ElseIf iLeague = 2 Then
            iFirst = 33 : iLast = 64
        Else
            ' Each group beyond league 2 covers eight consecutive IDs. League 3 gives 65 to 72,
            ' league 4 gives 73 to 80, and league 11 gives 129 to 136.
            iFirst = 65 + (iLeague - 3) * 8 : iLast = iFirst + 7
        End If
        ' The file name carries the league number, e.g. Standings3.html, which matches the links
        ' built in WriteSiteMenu.
        OpenReportPage(sPath, sImage, sLogo, "Standings" & iLeague & ".html", League.SeasonID & " " & StandingsName(iLeague) & " Standings")
        WriteSiteMenu()
        PrintLine(4, "<div class='ui one column grid'>")
        ' Only league 1 is split into its two conferences.
        For c = If(iLeague = 1, 1, 0) To If(iLeague = 1, 2, 0)
            If c > 0 Then PrintLine(4, "<h3>" & League.GetConfName(c) & " Conference</h3>")
            ' Divisions 0 to 12 are scanned, so a team whose DivisionID falls outside that range
            ' never appears in these standings.
            For d = 0 To 12
                Dim lTeams As New List(Of Integer)
                For t = iFirst To iLast
                    ' Leagues above 2 take every team in the range. League 2 filters by division
                    ' only, and league 1 filters by both division and conference.
                    If (iLeague > 2 Or TeamList.Item(t).DivisionID = d) And (iLeague <> 1 Or TeamList.Item(t).ConferenceID = c) Then lTeams.Add(t)
                Next
                If lTeams.Count > 0 Then
                    If iLeague = 1 Then
                        WriteStandingsDivision(lTeams, d, League.GetDivName(d))
                    ElseIf iLeague = 2 Then
                        ' League 2 division names are read eight places further on, so its
                        ' division 0 is shown under GetDivName(8).
                        WriteStandingsDivision(lTeams, d, League.GetDivName(d + 8))
                    Else
                        ' The first pass, with d = 0, already holds every team in the group
                        ' because the division test is skipped. Exit For then stops the division
                        ' loop, so the group is written once, under its own name.
                        WriteStandingsDivision(lTeams, d, League.GetConfName(iLeague))
                        Exit For
                    End If
                End If
            Next
        Next
        PrintLine(4, "</div>")
        CloseReportPage()
    End Sub

    Private Function StandingsName(ByVal iLeague As Integer) As String
        ' Leagues 1 to 3 are named by GetLeagueName, while 4 and above use GetConfName with the
        ' same number.
        If iLeague <= 3 Then Return League.GetLeagueName(iLeague)
        Return League.GetConfName(iLeague)
    End Function

    ''' <summary>
    ''' Sorts one division by winning percentage, then wins, and hands it to LoadDivision, which
    ''' reads the games behind against the first row.
    ''' </summary>
    Private Sub WriteStandingsDivision(ByVal lTeams As List(Of Integer), ByVal iDiv As Integer, ByVal sName As String)
        Dim n As Integer = lTeams.Count
        ' The arrays are declared with upper bound n, so slots 1 to n hold the rows and slot 0
        ' stays unused. This matches the first-row and last-row arguments 1 and n given to
        ' LoadDivision.
        Dim sCity(n), sTeam(n), sConf(n), sDiv(n) As String
        Dim iID(n), iW(n), iL(n), iPct(n) As Integer
        Dim dGB(n) As Double
        ' The sort is descending: the higher winning percentage comes first, and on equal
        ' percentage the team with more wins. A 30-20 team (600) goes ahead of a 29-21 team (580),
        ' and ahead of a 24-16 team (also 600) because it has more wins.
        lTeams.Sort(Function(a, b) If(TeamPct(b) <> TeamPct(a), TeamPct(b).CompareTo(TeamPct(a)), TeamList.Item(b).Wins.CompareTo(TeamList.Item(a).Wins)))
        For i As Integer = 1 To n
            With TeamList.Item(lTeams(i - 1))
                sCity(i) = .GetCityName : sTeam(i) = .GetTeamName : iID(i) = .TeamID
                iW(i) = .Wins : iL(i) = .Losses : iPct(i) = TeamPct(lTeams(i - 1))
            End With
        Next
        ' sConf, sDiv and dGB are handed over without being filled here.
        LoadDivision(iDiv, sName, 1, n, sCity, sTeam, iID, iW, iL, iPct, sConf, sDiv, dGB)
    End Sub

    ''' <summary>
    ''' The percentage is an integer in thousandths. For 45-37, 45 × 1000 / 82 = 548.78, which CInt
    ''' rounds to 549. A team with no games gets 0 instead of a division by zero.
    ''' </summary>
    Private Function TeamPct(ByVal iTeam As Integer) As Integer
        With TeamList.Item(iTeam)
            If .Wins + .Losses = 0 Then Return 0
            Return CInt(.Wins * 1000 / (.Wins + .Losses))
        End With
    End Function

    ''' <summary>
    ''' Ten leaders per category from SortReportLeaders; league 2 reads DLeagueStatsList, the
    ''' others CurrentStatsList.
    ''' </summary>
    Public Sub CreateLeagueLeaders(ByRef iLeague As Integer, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")
        ' Only slots 1 to 10 are read, one per leader row.
        Dim sLeaders(10) As String
        Dim tStat As clsStat
        Dim sb As Text.StringBuilder
        Dim sValue As String
        OpenReportPage(sPath, sImage, sLogo, "Leaders" & iLeague & ".html", League.SeasonID & " " & League.GetLeagueName(iLeague) & " League Leaders")
        WriteSiteMenu()
        PrintLine(4, "<div class='ui three column grid'>")
        ' Each of the ten categories becomes its own column in the three-column grid.
        For Each sType As String In {"PPG", "RPG", "APG", "SPG", "BPG", "MPG", "FG%", "3P%", "FT%", "DD"}
            ' Each non-empty entry is read as a number that indexes both the stats list and
            ' PlayerList, so one index has to name the same player in both lists. Empty entries
            ' produce no row.
            SortReportLeaders(sType, sLeaders, iLeague)
            sb = New Text.StringBuilder("<div class='column'><h5 class='ui header'>" & sType & "</h5><table class='ui selectable basic table' style='width:100%;'><thead><tr><th>#</th><th>PLAYER</th><th>TEAM</th><th>" & sType & "</th></tr></thead><tbody>")
            For j As Integer = 1 To 10
                If sLeaders(j) <> "" Then
                    If iLeague = eLeagues.DLeague Then
                        tStat = DLeagueStatsList.Item(CInt(sLeaders(j)))
                    Else
                        tStat = CurrentStatsList.Item(CInt(sLeaders(j)))
                    End If
                    Select Case sType
                        Case "PPG" : sValue = Format(tStat.PPG, "0.0")
                        Case "RPG" : sValue = Format(tStat.RPG, "0.0")
                        Case "APG" : sValue = Format(tStat.APG, "0.0")
                        Case "SPG" : sValue = Format(tStat.SPG, "0.0")
                        Case "BPG" : sValue = Format(tStat.BPG, "0.0")
                        Case "MPG" : sValue = Format(tStat.MPG, "0.0")
                        ' The percentages print without a leading zero, so 0.4567 shows .457.
                        ' Double-doubles fall to Case Else and print as a whole count.
                        Case "FG%" : sValue = Format(tStat.FGPct, ".000")
                        Case "3P%" : sValue = Format(tStat.FG3PPct, ".000")
                        Case "FT%" : sValue = Format(tStat.FTPct, ".000")
                        Case Else : sValue = CStr(tStat.DoubleDoubles)
                    End Select
                    With PlayerList.Item(CInt(sLeaders(j)))
                        ' TeamCell decides whether the team column links to a roster page or shows
                        ' plain text.
                        sb.Append("<tr><td>" & j & "</td><td><a href=" & .GetUniqueID & ".html>" & .GetFirstName & " " & .GetLastName & "</a></td><td>" & TeamCell(.TeamID, sLogo) & "</td><td>" & sValue & "</td></tr>")
                    End With
                End If
            Next
            PrintLine(4, sb.Append("</tbody></table></div>").ToString)
        Next
        PrintLine(4, "</div>")
        CloseReportPage()
    End Sub

    ''' <summary>
    ''' Written on day 0 in place of FA.html: the whole pool the fantasy draft picks from.
    ''' </summary>
    Public Sub CreateFantasyDraftReport(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")
        OpenReportPage(sPath, sImage, sLogo, "FantasyDraft.html", "Fantasy Draft Pool")
        WriteSiteMenu()
        ' False means players with TeamID 500 are listed along with the free agents.
        OutputFARatings(False)
        CloseReportPage()
    End Sub

    ''' <summary>
    ''' Writes the free agents (TeamID 0), best rated first, into file 4. With bIsVet False the
    ''' draft pool (TeamID 500) is listed too, as the fantasy draft picks from both.
    ''' </summary>
    Public Sub OutputFARatings(ByRef bIsVet As Boolean)
        ' The sort key is the two-digit rating followed by the two-digit potential, so rating 72
        ' with potential 85 gives "7285". The "00" format pads 9 to 09, which keeps string order
        ' equal to numeric order for values below 100.
        Dim lSorted As New clsSortedList
        Dim sb As New Text.StringBuilder
        Dim i, j As Integer
        Dim sAsk As String
        For i = 1 To PlayerList.Count
            If PlayerList.Item(i).TeamID = 0 Or (Not bIsVet And PlayerList.Item(i).TeamID = 500) Then
                lSorted.Add(i, Format(GetRating(PlayerList.Item(i).PlayerID), "00") & Format(GetRatingPot(PlayerList.Item(i).PlayerID), "00"))
            End If
        Next
        lSorted.Sort()
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>AGE</th><th>HT</th><th>WT</th><th>EXP</th><th>OVERALL</th><th>POTENTIAL</th><th>ASKING</th></tr></thead><tbody>")
        ' The list is read from its last entry back to its first, so the highest key is written
        ' first and ties on rating are broken by potential.
        For i = lSorted.Count To 1 Step -1
            With PlayerList.Item(lSorted.Item(i))
                sAsk = "-"
                ' Every FAList entry is checked, so the last matching entry with a positive demand
                ' decides the text. With no match the cell shows "-".
                For j = 1 To FAList.Count
                    ' A demand of 2500000 over 3 years shows as "$2,500,000 / 3 yrs".
                    If FAList.Item(j).PlayerID = .PlayerID And FAList.Item(j).SalaryDemand > 0 Then sAsk = "$" & Format(FAList.Item(j).SalaryDemand, "0,000") & " / " & FAList.Item(j).YearsDemand & " yrs"
                Next
                sb.Append("<tr><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .GetUniqueID & ".html>" & .GetFirstName & " " & .GetLastName & "</a></td><td>" & .Age & "</td><td>" & .GetDisplayHeight & "</td><td>" & .Weight & " lbs</td><td>" & .GetExperience(1) & "</td>")
                ' When GetScoring(3) is not positive, the two star cells are written empty, so the
                ' row keeps the nine columns of the header.
                If .GetScoring(3) > 0 Then
                    sb.Append("<td>" & GetRatingStarCode(GetRating(.PlayerID)) & "</td><td>" & GetRatingStarCode(GetRatingPot(.PlayerID)) & "</td>")
                Else
                    sb.Append("<td></td><td></td>")
                End If
                sb.Append("<td>" & sAsk & "</td></tr>")
            End With
        Next
        PrintLine(4, sb.Append("</tbody>").ToString)
        PrintLine(4, "</table>")
    End Sub

    ''' <summary>
    ''' Writes the coaches without a team (the ones coachFA offers) into file 4, graded A to F with
    ''' the bands of the roster page's coaching staff.
    ''' </summary>
    Public Sub OutputCoachFARatings()
        Dim sb As New Text.StringBuilder
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        sb.Append("<thead><tr><th>COACH</th><th>AGE</th><th>LEVEL</th><th>STRAT</th><th>OFF</th><th>DEF</th><th>POT</th><th>DEV</th></tr></thead><tbody>")
        For i As Integer = 1 To NonPlayerList.Count
            With NonPlayerList.Item(i)
                ' The row needs TeamID 0, IsCoach and not IsHuman together.
                If .TeamID = 0 And .IsCoach And Not .IsHuman Then
                    ' A CoachLevel of 1 or less reads as Head Coach, and any higher level as Asst.
                    ' Coach.
                    sb.Append("<tr><td>" & .GetFirstName & " " & .GetLastName & "</td><td>" & .Age & "</td><td>" & If(.CoachLevel <= 1, "Head Coach", "Asst. Coach") & "</td><td>" & Grade(.GetStrategy(1)) & "</td><td>" & Grade(.GetEvalOff(1)) & "</td><td>" & Grade(.GetEvalDef(1)) & "</td><td>" & Grade(.GetEvalPot(1)) & "</td><td>" & Grade(.GetDevPlayer(1)) & "</td></tr>")
                End If
            End With
        Next
        PrintLine(4, sb.Append("</tbody>").ToString)
        PrintLine(4, "</table>")
    End Sub

    ''' <summary>
    ''' The bands are checked from the top down, so 74 grades C and 75 grades B.
    ''' </summary>
    Private Function Grade(ByVal iValue As Integer) As String
        If iValue >= 90 Then Return "A"
        If iValue >= 75 Then Return "B"
        If iValue >= 55 Then Return "C"
        If iValue >= 40 Then Return "D"
        Return "F"
    End Function

    ''' <summary>
    ''' Writes the draft class by rank into file 4 in the old table layout of CreateRookieReport,
    ''' which closes the table.
    ''' </summary>
    Public Sub OutputRookieProspects()
        Dim lSorted As New clsSortedList
        Dim i As Integer
        For i = 1 To RookieList.Count
            ' Ranks are padded to four digits so the string sort follows the number: rank 7
            ' becomes "0007" and sorts before rank 12, "0012".
            lSorted.Add(i, Format(RookieList.Item(i).Rank, "0000"))
        Next
        lSorted.Sort()
        PrintLine(4, "<TABLE border=0 cellpadding=""2"" style=""border-collapse: collapse"" width=""795"">")
        PrintLine(4, "<TR bgColor=#000000><TD><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Rank</font></TD><TD><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Pos</font></TD><TD><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Name</font></TD><TD><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Age</font></TD><TD><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Ht</font></TD><TD><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Wt</font></TD><TD><font face=""Verdana"" size=""1"" color=""#FFFFFF"">College</font></TD><TD><font face=""Verdana"" size=""1"" color=""#FFFFFF"">PPG</font></TD><TD><font face=""Verdana"" size=""1"" color=""#FFFFFF"">RPG</font></TD><TD><font face=""Verdana"" size=""1"" color=""#FFFFFF"">APG</font></TD></TR>")
        For i = 1 To lSorted.Count
            With RookieList.Item(lSorted.Item(i))
                ' The grey fill follows the row's place in the sorted list (every even row), not
                ' the rank value itself.
                PrintLine(4, "<TR" & If(i Mod 2 = 0, " bgcolor=""#C0C0C0""", "") & "><TD><font face=""Verdana"" size=""1"">" & .Rank & "</font></TD><TD><font face=""Verdana"" size=""1"">" & ConvertPosition(.Position) & "</font></TD><TD><font face=""Verdana"" size=""1"">" & .GetFirstName & " " & .GetLastName & "</font></TD><TD><font face=""Verdana"" size=""1"">" & .Age & "</font></TD><TD><font face=""Verdana"" size=""1"">" & .GetDisplayHeight & "</font></TD><TD><font face=""Verdana"" size=""1"">" & .Weight & "</font></TD><TD><font face=""Verdana"" size=""1"">" & .GetCollege & "</font></TD><TD><font face=""Verdana"" size=""1"">" & Format(.PPG, "0.0") & "</font></TD><TD><font face=""Verdana"" size=""1"">" & Format(.RPG, "0.0") & "</font></TD><TD><font face=""Verdana"" size=""1"">" & Format(.APG, "0.0") & "</font></TD></TR>")
            End With
        Next
    End Sub

    ''' <summary>
    ''' Opens file 4 and writes the head, custom.txt and the white centre column, as the pages of
    ''' CreateFAReport and CreateScheduleReport do. Empty arguments get the same defaults.
    ''' </summary>
    Private Sub OpenReportPage(ByRef sPath As String, ByRef sImage As String, ByRef sLogo As String, ByVal sFile As String, ByVal sTitle As String)
        ' The defaults are written back through the ByRef arguments, and the team and page helpers
        ' then reuse them as URL prefixes.
        If sPath = "" Then sPath = "\HTML\"
        If sLogo = "" Then sLogo = League.GetLogoPath()
        If sImage = "" Then sImage = "../../../HTML/images/"
        ' Dir with the Directory attribute returns an empty string when the folder is missing. In
        ' that case the folder under the save's directory is created before FileOpen needs it.
        If Dir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath, FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath)
        ' Output mode replaces any earlier file of the same name. All report output goes to the
        ' fixed file number 4, so only one page can be open at a time.
        FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath & sFile, OpenMode.Output)
        PrintLine(4, "<html>")
        PrintLine(4, "<head>")
        ' The ui table, menu, grid and label classes used in every page body come from this jQuery
        ' and Fomantic UI setup.
        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
        PrintLine(4, "<title>" & sTitle & "</title>")
        PrintLine(4, "<style>")
        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(4, "a:hover {color:#999999; !important;}")
        PrintLine(4, "</style>")
        PrintLine(4, "</head>")
        PrintLine(4, "<body style='background-color:#F6F6F6'>")
        PrintLine(4, "<font face='Roboto'>")
        ' The text of custom.txt is inserted unchanged into the body, ahead of the page grid.
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt") Then
            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt")
            PrintLine(4, fileReader)
        End If
        PrintLine(4, "<div class='ui three column grid'>")
        PrintLine(4, "<div class='ui column' style='width:10%'>")
        PrintLine(4, "</div>")
        ' The white centre column is left open here; CloseReportPage closes it after the page
        ' body.
        PrintLine(4, "<div class='ui column' style='width:80%; background-color:white'>")
        PrintLine(4, "<h2><font face='Roboto'>" & sTitle & "</font></h2>")
    End Sub

    Private Sub CloseReportPage()
        ' The footer sits inside the centre column, before the column is closed.
        PrintLine(4, "<br><table width='100%'>")
        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'>" & League.GetLeagueName(0) & " | " & ConvertFullDate(League.GameDate, False) & "</td></tr>")
        PrintLine(4, "</table>")
        ' This closes the centre column and adds the right 10% spacer. The following close ends
        ' the grid opened in OpenReportPage.
        PrintLine(4, "</div>")
        PrintLine(4, "<div class='ui column' style='width:10%'>")
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")
        PrintLine(4, "")
        PrintLine(4, "</body>")
        PrintLine(4, "")
        PrintLine(4, "</html>")
        FileClose(4)
    End Sub

    ''' <summary>
    ''' Links to the league pages that CreateWebPages writes in this run, so no link leads to a page
    ''' that was skipped.
    ''' </summary>
    Private Sub WriteSiteMenu()
        Dim sb As New Text.StringBuilder("<div class='ui secondary menu'>")
        ' The Schedule link follows the same test as the team menu, so both menus agree on whether
        ' a schedule page exists.
        If ScheduleWritten() Then sb.Append("<a class='item' href='Schedule.html'>Schedule</a>")
        ' Standings 1 and 2 are always linked, while 3 to 11 appear only when foreign leagues are
        ' not ignored.
        For x As Integer = 1 To 11
            If x <= 2 Or League.IgnoreForeign = False Then sb.Append("<a class='item' href='Standings" & x & ".html'>" & StandingsName(x) & " Standings</a>")
        Next
        For x As Integer = 1 To 3
            If x <= 2 Or League.IgnoreForeign = False Then sb.Append("<a class='item' href='Leaders" & x & ".html'>" & League.GetLeagueName(x) & " Leaders</a>")
        Next
        ' On day 0 the free agent link is replaced by the fantasy draft pool page.
        sb.Append(If(League.GameDate = 0, "<a class='item' href='FantasyDraft.html'>Fantasy Draft</a>", "<a class='item' href='FA.html'>Free Agents</a>"))
        sb.Append("<a class='item' href='FACoach.html'>Coaches</a><a class='item' href='Transactions.html'>Transactions</a><a class='item' href='Headlines.html'>Headlines</a>")
        If bDoInd Then sb.Append("<a class='item' href='PlayerIndex.html'>Players</a>")
        PrintLine(4, sb.Append("</div>").ToString)
    End Sub

    Private Function ScheduleWritten() As Boolean
        ' GameDate 363 with bBS2 False gives True, while GameDate 364 or a set bBS2 gives False.
        Return League.GameDate < 364 And bBS2 = False
    End Function

    ''' <summary>
    ''' Logo and name of a team, linked to its roster page when CreateWebPages writes one.
    ''' </summary>
    Private Function TeamCell(ByVal iTeam As Integer, ByVal sLogo As String) As String
        ' IDs of 0 or less and of 500 or more, the draft pool included, show the text Free Agent.
        If iTeam <= 0 Or iTeam >= 500 Then Return "Free Agent"
        With TeamList.Item(iTeam)
            ' Only teams whose roster pages are written get a link: IDs up to NumTeams, IDs 33 to
            ' 64, and 65 and above unless foreign leagues are ignored. With NumTeams 30, team 31
            ' shows its abbreviation alone.
            If iTeam <= League.NumTeams Or (iTeam >= 33 And iTeam <= 64) Or (iTeam >= 65 And League.IgnoreForeign = False) Then
                Return "<image src='" & sLogo & .GetLogoPath & "' height='15px' width='15px'> <a href='" & .GetTeamAbbrev & .GetTeamName & "_Roster.html'>" & .GetTeamAbbrev & "</a>"
            End If
            Return .GetTeamAbbrev
        End With
    End Function

End Module
