' Writes the season schedule as one HTML page into the save's report folder, with one table for
' each day that has games. The sub walks ScheduleList by day index, builds each day's table body
' in a StringBuilder and prints it through file number 4, which stays open from the header until
' FileClose at the end. For played games it may also call CreateBoxScore, and it links results,
' rosters and stat leaders to pages named by game number, team and player ID, bolding the winner.
' Pro games draw names from TeamList and summer league games from SummerTeamList.
Imports System.Text
Imports ElectricUI

Partial Module modReports

    ''' <summary>
    ''' Every optional argument is ByRef, so when a caller passes an empty variable, the default
    ''' filled in below is written back into it. sPath is a folder under the save folder, wrapped in
    ''' backslashes; sLogo is a prefix put before each team's logo path; sImage is only passed on to
    ''' CreateBoxScore.
    ''' </summary>
    Public Sub CreateScheduleReport(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")
        'simple schedule report

        Dim pbuilder As New StringBuilder

        Dim lCounter As Integer
        Dim lCount As Integer

        Dim sAway As String
        Dim sHome As String
        Dim hResult As String
        Dim hPts As String
        Dim hAst As String
        Dim hReb As String

        Dim lAway As Integer
        Dim lHome As Integer

        If sPath = "" Then sPath = "\HTML\"
        If sLogo = "" Then sLogo = League.GetLogoPath()
        If sImage = "" Then sImage = "../../../HTML/images/"

        'create directory if necessary
        If (Dir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath, FileAttribute.Directory) = "") Then
            ' Reached only when Dir returned an empty string, meaning the folder is missing; the
            ' page is opened inside it next, so it has to exist first.
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath)
        End If

        'create html
        FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath & "Schedule.html", OpenMode.Output)
        ' FileOpen in Output mode replaces any earlier Schedule.html, so each run rewrites the
        ' whole page; every PrintLine below writes to file number 4, which must not already be
        ' open elsewhere.
        PrintLine(4, "<html>")
        PrintLine(4, "<head>")
        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
        PrintLine(4, "<title>" & League.SeasonID & " Schedule</title>")
        PrintLine(4, "<style>")
        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(4, "a:hover {color:#999999; !important;}")
        PrintLine(4, "</style>")
        PrintLine(4, "</head>")
        PrintLine(4, "<body style='background-color:#F6F6F6'>")
        PrintLine(4, "<font face='Roboto'>")

        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt") Then
            ' When the custom file exists, its whole text is written into the page as is, straight
            ' after the body opens, so it can add markup or styles to every schedule page.
            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt")
            PrintLine(4, fileReader)
        End If

        PrintLine(4, "<div class='ui three column grid'>")
        PrintLine(4, "<div class='ui column' style='width:10%'>")
        PrintLine(4, "</div>")
        PrintLine(4, "<div class='ui column' style='width:80%; background-color:white'>")
        PrintLine(4, "<h2><font face='Roboto'>" & League.SeasonID & " Schedule</font></h2>")

        ' Each index in this range is a day slot in ScheduleList; days with no games print
        ' nothing, so the page holds one table per day with games, in index order.
        For lCounter = 107 To 365
            ' A fresh builder per day keeps one day's rows out of the next day's table.
            pbuilder = New StringBuilder

            If ScheduleList((lCounter)).Count > 0 Then
                PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
                pbuilder.Append("<thead><tr><th style='width:5%'>Date</th><th style='width:19%'>Away</th><th style='width:19%'>Home</th><th style='width:12%'>Result</th><th style='width:15%'>High Pts</th><th style='width:15%'>High Ast</th><th style='width:15%'>High Reb</th></tr></thead>")
                pbuilder.Append("<tbody>")

                ' The leader strings are reset once per day, not per game; unplayed rows print
                ' literal dashes, so only played games use them.
                hPts = ""
                hAst = ""
                hReb = ""

                ' Items are read 1 to Count, so the schedule collection is indexed from 1.
                For lCount = 1 To ScheduleList(lCounter).Count
                    hResult = "-"
                    With ScheduleList(lCounter).Item(lCount)

                        ' A game counts as played only when its home score is above zero;
                        ' otherwise hResult stays "-". For a played game on a day at or after
                        ' League.LastHTML, with bBS3 False, a box score page is also generated.
                        If .HomeScore > 0 Then
                            'create box score
                            If lCounter >= League.LastHTML And bBS3 = False Then CreateBoxScore(lCounter, .GameNo, sPath, sImage, "images/")

                            ' The leader is whichever side's figure is greater, and a tie goes to
                            ' the visitor: with 9 assists on each side, the visitor's player is
                            ' shown. The link text is the first initial, a period, the last name
                            ' and the count, linking to the player's UniqueID page.
                            If .HomeHighAssists > .VisitorHighAssists Then
                                hAst = "<a href=" & PlayerList(ScheduleList(lCounter).Item(lCount).HomeHighAssistsPlayer).GetUniqueID & ".html>" & Trim(Mid(PlayerList(ScheduleList(lCounter).Item(lCount).HomeHighAssistsPlayer).GetFirstName, 1, 1)) & ". " & PlayerList(ScheduleList(lCounter).Item(lCount).HomeHighAssistsPlayer).GetLastName & "</a> " & ScheduleList(lCounter).Item(lCount).HomeHighAssists
                            Else
                                hAst = "<a href=" & PlayerList(ScheduleList(lCounter).Item(lCount).VisitorHighAssistsPlayer).GetUniqueID & ".html>" & Trim(Mid(PlayerList(ScheduleList(lCounter).Item(lCount).VisitorHighAssistsPlayer).GetFirstName, 1, 1)) & ". " & PlayerList(ScheduleList(lCounter).Item(lCount).VisitorHighAssistsPlayer).GetLastName & "</a> " & ScheduleList(lCounter).Item(lCount).VisitorHighAssists
                            End If

                            If .HomeHighPoints > .VisitorHighPoints Then
                                hPts = "<a href=" & PlayerList(ScheduleList(lCounter).Item(lCount).HomeHighPointsPlayer).GetUniqueID & ".html>" & Trim(Mid(PlayerList(ScheduleList(lCounter).Item(lCount).HomeHighPointsPlayer).GetFirstName, 1, 1)) & ". " & PlayerList(ScheduleList(lCounter).Item(lCount).HomeHighPointsPlayer).GetLastName & "</a> " & ScheduleList(lCounter).Item(lCount).HomeHighPoints
                            Else
                                hPts = "<a href=" & PlayerList(ScheduleList(lCounter).Item(lCount).VisitorHighPointsPlayer).GetUniqueID & ".html>" & Trim(Mid(PlayerList(ScheduleList(lCounter).Item(lCount).VisitorHighPointsPlayer).GetFirstName, 1, 1)) & ". " & PlayerList(ScheduleList(lCounter).Item(lCount).VisitorHighPointsPlayer).GetLastName & "</a> " & ScheduleList(lCounter).Item(lCount).VisitorHighPoints
                            End If

                            If .HomeHighRebounds > .VisitorHighRebounds Then
                                hReb = "<a href=" & PlayerList(ScheduleList(lCounter).Item(lCount).HomeHighReboundsPlayer).GetUniqueID & ".html>" & Trim(Mid(PlayerList(ScheduleList(lCounter).Item(lCount).HomeHighReboundsPlayer).GetFirstName, 1, 1)) & ". " & PlayerList(ScheduleList(lCounter).Item(lCount).HomeHighReboundsPlayer).GetLastName & "</a> " & ScheduleList(lCounter).Item(lCount).HomeHighRebounds
                            Else
                                hReb = "<a href=" & PlayerList(ScheduleList(lCounter).Item(lCount).VisitorHighReboundsPlayer).GetUniqueID & ".html>" & Trim(Mid(PlayerList(ScheduleList(lCounter).Item(lCount).VisitorHighReboundsPlayer).GetFirstName, 1, 1)) & ". " & PlayerList(ScheduleList(lCounter).Item(lCount).VisitorHighReboundsPlayer).GetLastName & "</a> " & ScheduleList(lCounter).Item(lCount).VisitorHighRebounds
                            End If


                            ' The score reads visitor first: visitor 101 and home 98 with any
                            ' overtime period on either side gives "101-98 OT".
                            hResult = .VisitorScore & "-" & .HomeScore
                            If .HomeQOT > 0 Or .VisitorQOT > 0 Then hResult = hResult & " OT"

                            ' The result links to Game plus GameNo plus .html, the same GameNo
                            ' passed to CreateBoxScore.
                            hResult = "<a href = Game" & .GameNo & ".html>" & hResult & "</a>"
                        End If

                        ' Following the comments here, a home ID below 500 is a pro game and 500
                        ' to 999 a summer league game; an ID of 1000 or more writes no row at all.
                        If .Home < 500 Then 'pro team
                            sAway = TeamList(ScheduleList(lCounter).Item(lCount).Visitor).GetCityName & " " & TeamList(ScheduleList(lCounter).Item(lCount).Visitor).GetTeamName
                            lAway = ScheduleList(lCounter).Item(lCount).Visitor
                            ' Roster links are built from the team abbreviation plus team name,
                            ' for example abbreviation ABC and name Hawks give
                            ' ABCHawks_Roster.html.
                            sAway = "<a href=" & TeamList(ScheduleList(lCounter).Item(lCount).Visitor).GetTeamAbbrev & TeamList(ScheduleList(lCounter).Item(lCount).Visitor).GetTeamName & "_Roster.html>" & sAway & "</a>"

                            sHome = TeamList(ScheduleList(lCounter).Item(lCount).Home).GetCityName & " " & TeamList(ScheduleList(lCounter).Item(lCount).Home).GetTeamName
                            lHome = ScheduleList(lCounter).Item(lCount).Home
                            sHome = "<a href=" & TeamList(ScheduleList(lCounter).Item(lCount).Home).GetTeamAbbrev & TeamList(ScheduleList(lCounter).Item(lCount).Home).GetTeamName & "_Roster.html>" & sHome & "</a>"


                            If .HomeScore > 0 Then
                                ' Only a strictly higher home score bolds the home team, so an
                                ' equal score bolds the away team.
                                If .HomeScore > .VisitorScore Then
                                    sHome = "<b>" & sHome & "</b>"
                                Else
                                    sAway = "<b>" & sAway & "</b>"
                                End If

                                ' lAway and lHome keep the TeamList indexes so each row can show
                                ' both teams' logos, each path prefixed by sLogo.
                                pbuilder.Append("<tr><td>" & ConvertShortDate(.GameDate) & "</td><td><image src='" & sLogo & TeamList(lAway).GetLogoPath & "' height='20px' width='20px'> " & sAway & "</td><td><image src='" & sLogo & TeamList(lHome).GetLogoPath & "' height='20px' width='20px'> " & sHome & "</td><td data-label='Result'>" & hResult & "</td><td>" & hPts & "</td><td>" & hAst & "</td><td>" & hReb & "</td></tr>")
                            Else
                                ' An unplayed pro game shows dashes in the result and all three
                                ' leader columns.
                                pbuilder.Append("<tr><td>" & ConvertShortDate(.GameDate) & "</td><td><image src='" & sLogo & TeamList(lAway).GetLogoPath & "' height='20px' width='20px'> " & sAway & "</td><td><image src='" & sLogo & TeamList(lHome).GetLogoPath & "' height='20px' width='20px'> " & sHome & "</td><td data-label='Result'>-</td><td>-</td><td>-</td><td>-</td></tr>")
                            End If

                        ElseIf .Home < 1000 Then 'summer league
                            If .HomeScore > 0 Then
                                If .HomeScore > .VisitorScore Then
                                    ' Summer league teams are found by subtracting 468 from the
                                    ' ID, so home ID 470 reads SummerTeamList entry 2; these rows
                                    ' show city names only, with no logos or roster links.
                                    sHome = "<b>" & SummerTeamList(.Home - 468).GetCityName & "</b>"
                                    sAway = SummerTeamList(.Visitor - 468).GetCityName
                                Else
                                    sHome = SummerTeamList(.Home - 468).GetCityName
                                    sAway = "<b>" & SummerTeamList(.Visitor - 468).GetCityName & "</b>"
                                End If

                                pbuilder.Append("<tr><td>" & ConvertShortDate(.GameDate) & "</td><td>" & sAway & "</td><td>" & sHome & "</td><td data-label='Result'>" & hResult & "</td><td>" & hPts & "</td><td>" & hAst & "</td><td>" & hReb & "</td></tr>")

                            Else
                                sHome = SummerTeamList(.Home - 468).GetCityName
                                sAway = SummerTeamList(.Visitor - 468).GetCityName
                                ' As with pro games, an unplayed summer game gets dashes in place
                                ' of the result and leaders.
                                pbuilder.Append("<tr><td>" & ConvertShortDate(.GameDate) & "</td><td>" & sAway & "</td><td>" & sHome & "</td><td data-label='Result'>-</td><td>-</td><td>-</td><td>-</td></tr>")
                            End If

                        End If
                    End With
                Next

                ' The day's whole body goes out in one PrintLine, after the table tag printed
                ' earlier and before the closing tag.
                pbuilder.Append("</tbody>")
                PrintLine(4, pbuilder.ToString)
                PrintLine(4, "</table>")
            End If

        Next

        ' The footer table comes after all days, inside the middle column opened before the loop.
        PrintLine(4, "<br><table width='100%'>")

        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: Pro Basketball | <a alt='Northwind Games' href='http://www.northwindgames.example'>http: //www.northwindgames.example</a></td></tr>")
        PrintLine(4, "</table>")
        ' Closes the middle column, then adds the right spacer column and closes the three-column
        ' grid.
        PrintLine(4, "</div>")
        PrintLine(4, "<div class='ui column' style='width:10%'>")
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")

        PrintLine(4)
        PrintLine(4, "</body>")
        PrintLine(4)
        PrintLine(4, "</html>")

        ' Closing writes out the page and frees file number 4 for the next report that uses it.
        FileClose(4)

    End Sub

End Module
