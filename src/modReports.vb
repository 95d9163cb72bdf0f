' Builds the league's HTML website pages and single-game box score pages inside the current save
' folder. CreateWebPages stores its five flags in module fields, then calls the per-team,
' schedule, draft or free-agent, leaders, standings, transaction, headline and optional player
' reporters in a fixed order. CreateBoxScore writes one game page on file number 5. It finds the
' game in ScheduleList for the given date and may delete the page and return early. Otherwise it
' writes the page head, an optional custom include and a colored score banner, then calls
' DoBoxScore before adding the footer. Because bBS2 is only set by CreateWebPages, a box score
' written before any CreateWebPages call sees it as False.
Partial Module modReports
    ''' <summary>
    ''' Flags set from the first three arguments of CreateWebPages; bBS2 suppresses schedule pages
    ''' there and, in CreateBoxScore, drops games with no human-owned team.
    ''' </summary>
    Private bBS1 As Boolean
    Private bBS2 As Boolean
    Private bBS3 As Boolean
    ''' <summary>
    ''' When True, CreateWebPages also builds the player index and player pages after everything
    ''' else.
    ''' </summary>
    Private bDoInd As Boolean
    ''' <summary>
    ''' Holds the fifth argument of CreateWebPages.
    ''' </summary>
    Private bDoHumanOnly As Boolean
    ''' <summary>
    ''' Holds the text of custom.txt between reading it and printing it into a box score page.
    ''' </summary>
    Private fileReader As String
    ''' <summary>
    ''' The arguments are ByRef but only read; the flags persist in module fields after the call, so
    ''' later box score writes use the last values given here.
    ''' </summary>
    Public Sub CreateWebPages(ByRef b1 As Boolean, ByRef b2 As Boolean, ByRef b3 As Boolean, ByRef b4 As Boolean, ByRef b5 As Boolean)
        bBS1 = b1
        bBS2 = b2
        bBS3 = b3
        bDoInd = b4
        bDoHumanOnly = b5
        Dim i, j, k, x, z, num As Integer
        i = 1
        ' Walks the schedule dates after League.LastHTML up to 352 and counts each game with a
        ' home score above zero; starting from 1, three such games leave i at 4.
        For j = League.LastHTML + 1 To 352
            num = ScheduleList(j).Count
            For k = 1 To num
                If ScheduleList(j).Item(k).HomeScore > 0 Then
                    i = i + 1
                End If
            Next k
        Next j
        ' Each team gets five reports in this order, with "\Website\" as the folder and "images/"
        ' for every image argument; teams are addressed by list position x here.
        For x = 1 To League.NumTeams
            CreateTeamRosterReport(x, "\Website\", "images/", "images/", "images/")
            CreateTeamRatingsReport(x, "\Website\", "images/", "images/", "images/")
            CreateTeamDepthReport(x, "\Website\", "images/", "images/", "images/")
            CreateTeamStatsReport(x, "\Website\", "images/", "images/", "images/")
            CreateTeamInfoReport(x, "\Website\", "images/", "images/", "images/")
        Next x
        ' Positions 33 to 64 are always processed, whatever League.NumTeams is.
        For x = 33 To 64
            CreateTeamRosterReport(x, "\Website\", "images/", "images/", "images/")
            CreateTeamRatingsReport(x, "\Website\", "images/", "images/", "images/")
            CreateTeamDepthReport(x, "\Website\", "images/", "images/", "images/")
            CreateTeamStatsReport(x, "\Website\", "images/", "images/", "images/")
            CreateTeamInfoReport(x, "\Website\", "images/", "images/", "images/")
        Next x
        If League.IgnoreForeign = False Then
            ' Positions 65 to 136 are included only when foreign teams are not ignored.
            For x = 65 To 136
                CreateTeamRosterReport(x, "\Website\", "images/", "images/", "images/")
                CreateTeamRatingsReport(x, "\Website\", "images/", "images/", "images/")
                CreateTeamDepthReport(x, "\Website\", "images/", "images/", "images/")
                CreateTeamStatsReport(x, "\Website\", "images/", "images/", "images/")
                CreateTeamInfoReport(x, "\Website\", "images/", "images/", "images/")
            Next x
        End If
        ' Schedule pages are written only while the game date is below 364 and bBS2 is False.
        If League.GameDate < 364 Then
            If bBS2 = False Then
                CreateScheduleReport("\Website\", "images/", "images/")
                For x = 1 To League.NumTeams
                    ' Unlike the reports above, team schedule pages are keyed by the team's TeamID
                    ' rather than its list position.
                    z = TeamList.Item(x).TeamID
                    CreateTeamScheduleReport(z, "\Website\", "images/", "images/", "images/")
                Next x
                For x = 33 To 64
                    z = TeamList.Item(x).TeamID
                    CreateTeamScheduleReport(z, "\Website\", "images/", "images/", "images/")
                Next x
                If League.IgnoreForeign = False Then
                    For x = 65 To 136
                        z = TeamList.Item(x).TeamID
                        CreateTeamScheduleReport(z, "\Website\", "images/", "images/", "images/")
                    Next x
                End If
            End If
        End If

        ' On game date 0 the fantasy draft page is written in place of the free agent page;
        ' exactly one of the two is produced per run.
        If League.GameDate = 0 Then
            CreateFantasyDraftReport("\Website\", "images/", "images/")
        Else
            CreateFAReport("\Website\", "images/", "images/")
        End If

        CreateCoachFAReport("\Website\", "images/", "images/")
        ' Leaders and standings 1 and 2 are always written; standings 3 to 11 and leaders 3 follow
        ' only when foreign teams are included.
        For x = 1 To 2
            CreateLeagueLeaders(x, "\Website\", "images/", "images/")
            CreateStandingsReport(x, "\Website\", "images/", "images/")
        Next x
        If League.IgnoreForeign = False Then
            For x = 3 To 11
                CreateStandingsReport(x, "\Website\", "images/", "images/")
            Next x
            CreateLeagueLeaders(3, "\Website\", "images/", "images/")
        End If

        CreateTransactionReport("\Website\", "images/", "images/")
        CreateHeadlineReport("\Website\", "images/", "images/")
        ' Both player pages get an empty fourth argument.
        If bDoInd = True Then
            CreatePlayerIndex("\Website\", "images/", "images/", "")
            CreatePlayerReport("\Website\", "images/", "images/", "")
        End If
    End Sub
    ''' <summary>
    ''' Writes Game&lt;GameID&gt;.html under the save folder plus sPath. Empty optionals default to
    ''' the league logo path, "\HTML\" and a relative images path; because they are ByRef, a caller
    ''' passing its own variables holding "" gets those defaults written back.
    ''' </summary>
    Public Sub CreateBoxScore(ByRef GameDate As Integer, ByRef GameID As String, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")
        Dim i As Integer
        Dim gm As Integer, VScore As Integer, HScore As Integer, Home As Integer, Visitor As Integer
        Dim sLine As String, VColor As String, HColor As String, VQOT As String, HQOT As String
        If sLogo = "" Then
            sLogo = League.GetLogoPath
        End If
        If sPath = "" Then
            sPath = "\HTML\"
        End If
        If sImage = "" Then
            sImage = "../../../HTML/images/"
        End If

        ' Creates the output folder when Dir finds no such directory, so FileOpen below has
        ' somewhere to write.
        If Dir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath, FileAttribute.Directory) = "" Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath)
        End If
        ' Output mode truncates any earlier page for this game; the file stays open on number 5
        ' across the DoBoxScore call and is closed on every exit path.
        FileOpen(5, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath & "Game" & GameID & ".html", OpenMode.Output)
        Try
        ' GameID is compared numerically through CDbl, so a non-numeric ID throws here and lands
        ' in the Catch, which deletes the new file.
        For i = 1 To ScheduleList(GameDate).Count
            If ScheduleList(GameDate).Item(i).GameNo = CDbl(GameID) Then
                If bBS2 = True Then
                    ' IDs below 500 index TeamList directly; larger IDs are summer teams at ID
                    ' minus 468, so 470 maps to SummerTeamList item 2. With bBS2 on, a game where
                    ' neither side is human-owned gets its file closed and deleted before
                    ' returning, which does not go through the Catch.
                    If If(ScheduleList(GameDate).Item(i).Home < 500, TeamList.Item(ScheduleList(GameDate).Item(i).Home).HumanOwned = False And TeamList.Item(ScheduleList(GameDate).Item(i).Visitor).HumanOwned = False, SummerTeamList.Item(ScheduleList(GameDate).Item(i).Home - 468).HumanOwned = False And SummerTeamList.Item(ScheduleList(GameDate).Item(i).Visitor - 468).HumanOwned = False) Then
                        FileClose(5)
                        Kill(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath & "Game" & GameID & ".html")
                        Exit Sub
                    End If
                End If
                ' Records the matching schedule index and scores; if several entries share the
                ' same GameNo, the last match wins.
                gm = i
                VScore = ScheduleList(GameDate).Item(i).VisitorScore
                HScore = ScheduleList(GameDate).Item(i).HomeScore
                Home = ScheduleList(GameDate).Item(i).Home
                Visitor = ScheduleList(GameDate).Item(i).Visitor
            End If
        Next
        g_webUI.messagePumpAll(1)
        ' The head pulls jQuery and Fomantic UI from public CDNs, so the page's grid styling
        ' depends on network access when viewed.
        PrintLine(5, "<html>")
        PrintLine(5, "<head>")
        PrintLine(5, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
        PrintLine(5, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
        PrintLine(5, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")

        ' The title reads visitor abbreviation and score, then home, such as "VIS - 98, HOM -
        ' 101".
        If Home < 500 Then
            PrintLine(5, "<title>" & TeamList.Item(Visitor).GetTeamAbbrev & " - " & VScore & ", " & TeamList.Item(Home).GetTeamAbbrev & " - " & HScore & "</title>")
        Else
            PrintLine(5, "<title>" & SummerTeamList.Item(Visitor - 468).GetTeamAbbrev & " - " & VScore & ", " & SummerTeamList.Item(Home - 468).GetTeamAbbrev & " - " & HScore & "</title>")
        End If
        PrintLine(5, "<style>")
        PrintLine(5, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(5, "a:hover {color:#999999; !important;}")
        PrintLine(5, ".bsleft {text-align: left;}")
        PrintLine(5, "</style>")
        PrintLine(5, "</head>")
        PrintLine(5, "<body style='background-color:white'>")
        PrintLine(5, "<font face='Roboto'>")

        ' The custom include is always read from the fixed Website\custom folder, whatever sPath
        ' is, and is inserted verbatim just after the body opens.
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt") Then
            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt")
            PrintLine(5, fileReader)
        End If

        ' The banner row splits into visitor logo 10%, visitor name and score 27%, line score 26%,
        ' home logo 10% and home name and score 27%, totalling 100%.
        PrintLine(5, "<div class='ui one column grid'>")
        PrintLine(5, "<div class='column' style='width:100%;'>")
        PrintLine(5, "<div class='ui five column grid' style='padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>")

        With ScheduleList(GameDate).Item(gm)
            If .Home < 500 Then
                ' Team primary colors are stored as OLE color values and converted to HTML color
                ' strings for the banner backgrounds.
                VColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(.Visitor).PrimeColor))
                HColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(.Home).PrimeColor))
            Else
                VColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(SummerTeamList.Item(.Visitor - 468).PrimeColor))
                HColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(SummerTeamList.Item(.Home - 468).PrimeColor))
            End If
            ' Quarter fields are cumulative, so overtime points are QOT minus Q4: VisitorQ4 100
            ' and VisitorQOT 108 show 8. A QOT of 0 means no overtime and shows "-".
            If .VisitorQOT = 0 Then
                VQOT = "-"
            Else
                VQOT = .VisitorQOT - .VisitorQ4
            End If
            If .HomeQOT = 0 Then
                HQOT = "-"
            Else
                HQOT = .HomeQOT - .HomeQ4
            End If
            ' Regular-league games show city plus team name; the summer branch below shows the
            ' team name only.
            If .Home < 500 Then
                sLine = "<div class='ui column' style='width:10%; background-color:" & VColor & "; padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
                sLine = sLine & "<img src='" & sLogo & TeamList.Item(.Visitor).GetLogoPath & "'; style='padding-left:5%; height:auto; width:100%; max-width:130px'>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column' style='width:27%; background-color:" & VColor & "'>"
                sLine = sLine & "<div align='right' style='padding-right:5%; padding-top:2%'><font size='6' face='Roboto' color='white'>" & TeamList.Item(.Visitor).GetCityName & " " & TeamList.Item(.Visitor).GetTeamName & "</font><br><br><br><font size='10' color='white' face='League Spartan'>" & .VisitorScore & "</font></div>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column' style='width:26%'>"
                sLine = sLine & "<div class='ui column' align='center'>"
                sLine = sLine & "<label id= ''>Final Score</label>"
                sLine = sLine & "</div>"
                sLine = sLine & "<div class='ui nine column grid' style='padding-top:20px'>"
                sLine = sLine & "<div class='ui column'>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column'>"
                sLine = sLine & "<font size='2' face='League Spartan'> <br>" & (UCase(TeamList.Item(.Visitor).GetTeamAbbrev)) & "<br>" & (UCase(TeamList.Item(.Home).GetTeamAbbrev)) & "</font>"
                sLine = sLine & "</div>"
                sLine = sLine & "<div class='ui column' align='center'>"
                sLine = sLine & "<font size='2' face='League Spartan'>1<br>" & .VisitorQ1 & "<br>" & .HomeQ1 & "</font>"
                sLine = sLine & "</div>"
                sLine = sLine & "<div class='ui column' align='center'>"
                ' Each period is the difference of cumulative totals: Q1 25 and Q2 51 display 26
                ' for the second quarter.
                sLine = sLine & "<font size='2' face='League Spartan'>2<br>" & .VisitorQ2 - .VisitorQ1 & "<br>" & .HomeQ2 - .HomeQ1 & "</font>"
                sLine = sLine & "</div>"
                sLine = sLine & "<div class='ui column' align='center'>"
                sLine = sLine & "<font size='2' face='League Spartan'>3<br>" & .VisitorQ3 - .VisitorQ2 & "<br>" & .HomeQ3 - .HomeQ2 & "</font>"
                sLine = sLine & "</div>"
                sLine = sLine & "<div class='ui column' align='center'>"
                sLine = sLine & "<font size='2' face='League Spartan'>4<br>" & .VisitorQ4 - .VisitorQ3 & "<br>" & .HomeQ4 - .HomeQ3 & "</font>"
                sLine = sLine & "</div>"
                sLine = sLine & "<div class='ui column' align='center'>"
                sLine = sLine & "<font size='2' face='League Spartan'>OT<br>" & VQOT & "<br>" & HQOT & "</font>"
                sLine = sLine & "</div>"
                sLine = sLine & "<div class='ui column' align='center'>"
                sLine = sLine & "<font size='2' face='League Spartan'>F<br>" & .VisitorScore & "<br>" & .HomeScore & "</font>"
                sLine = sLine & "</div>"
                sLine = sLine & "<div class='ui column'>"
                sLine = sLine & "</div>"
                sLine = sLine & "</div>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column' style='width:10%; background-color:" & HColor & ";  padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
                sLine = sLine & "<img src='" & sLogo & TeamList.Item(.Home).GetLogoPath & "'; style='padding-left:5%; height:auto; width:100%; max-width:130px'>"
                sLine = sLine & "</div>"


                sLine = sLine & "<div class='ui column' style='width:27%; background-color:" & HColor & "'>"
                sLine = sLine & "<div align='right' style='padding-right:5%; padding-top:2%'><font size='6' = face='Roboto' color='white'>" & TeamList.Item(.Home).GetCityName & " " & TeamList.Item(.Home).GetTeamName & "</font><br><br><br><font size='10' color='white' face='League Spartan'>" & .HomeScore & "</font></div>"
                sLine = sLine & "</div>"
            Else
                ' Same layout as the regular-league branch, but every team lookup goes through
                ' SummerTeamList at ID minus 468.
                sLine = "<div class='ui column' style='width:10%; background-color:" & VColor & "; padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
                sLine = sLine & "<img src='" & sLogo & SummerTeamList.Item(.Visitor - 468).GetLogoPath & "'; style='padding-left:5%; height:auto; width:100%; max-width:130px'>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column' style='width:27%; background-color:" & VColor & "'>"
                sLine = sLine & "<div align='right' style='padding-right:5%; padding-top:2%'><font size='6' face='Roboto' color='white'>" & SummerTeamList.Item(.Visitor - 468).GetTeamName & "</font><br><br><br><font size='10' color='white' face='League Spartan'>" & .VisitorScore & "</font></div>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column' style='width:26%'>"
                sLine = sLine & "<div class='ui column' align='center'>"
                sLine = sLine & "<label id= ''>Final Score</label>"
                sLine = sLine & "</div>"
                sLine = sLine & "<div class='ui nine column grid' style='padding-top:20px'>"
                sLine = sLine & "<div class='ui column'>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column'>"
                sLine = sLine & "<font size='2' face='League Spartan'> <br>" & UCase(SummerTeamList.Item(.Visitor - 468).GetTeamAbbrev) & "<br>" & UCase(SummerTeamList.Item(.Home - 468).GetTeamAbbrev) & "</font>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column' align='center'>"
                sLine = sLine & "<font size='2' face='League Spartan'>1<br>" & .VisitorQ1 & "<br>" & .HomeQ1 & "</font>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column' align='center'>"
                ' Summer games use the same cumulative quarter arithmetic as above.
                sLine = sLine & "<font size='2' face='League Spartan'>2<br>" & .VisitorQ2 - .VisitorQ1 & "<br>" & .HomeQ2 - .HomeQ1 & "</font>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column' align='center'>"
                sLine = sLine & "<font size='2' face='League Spartan'>3<br>" & .VisitorQ3 - .VisitorQ2 & "<br>" & .HomeQ3 - .HomeQ2 & "</font>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column' align='center'>"
                sLine = sLine & "<font size='2' face='League Spartan'>4<br>" & .VisitorQ4 - .VisitorQ3 & "<br>" & .HomeQ4 - .HomeQ3 & "</font>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column' align='center'>"
                sLine = sLine & "<font size='2' face='League Spartan'>OT<br>" & VQOT & "<br>" & HQOT & "</font>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column' align='center'>"
                sLine = sLine & "<font size='2' face='League Spartan'>F<br>" & .VisitorScore & "<br>" & .HomeScore & "</font>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column'>"
                sLine = sLine & "</div>"
                sLine = sLine & "</div>"
                sLine = sLine & "</div>"

                sLine = sLine & "<div class='ui column' style='width:10%; background-color:" & HColor & ";  padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
                sLine = sLine & "<img src='" & sLogo & SummerTeamList.Item(.Home - 468).GetLogoPath & "'; style='padding-left:5%; height:auto; width:100%; max-width:130px'>"
                sLine = sLine & "</div>"


                sLine = sLine & "<div class='ui column' style='width:27%; background-color:" & HColor & "'>"
                sLine = sLine & "<div align='right' style='padding-right:5%; padding-top:2%'><font size='6' = face='Roboto' color='white'>" & SummerTeamList.Item(.Home - 468).GetTeamName & "</font><br><br><br><font size='10' color='white' face='League Spartan'>" & .HomeScore & "</font></div>"
                sLine = sLine & "</div>"
            End If

            ' The whole banner is built in sLine and written as a single line.
            PrintLine(5, sLine)
        End With
        ' Closes the five-column banner grid opened above.
        PrintLine(5, "</div>")

        PrintLine(5, "<br/><b />")
        ' DoBoxScore receives the schedule index found in the search loop along with the date and
        ' ID.
        DoBoxScore(GameDate, GameID, gm)
        PrintLine(5, "<br><table width='100%'>")
        ' Footer credit line written after the box score body.
        PrintLine(5, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: Pro Basketball | <a alt='CynoNo' href='http://www.cynono.com'>http: //www.cynono.com</a></td></tr>")
        PrintLine(5, "</table>")
        PrintLine(5)
        PrintLine(5, "</body>")
        PrintLine(5)
        PrintLine(5, "</html>")

        ' Closing here on success matters because the fixed file number 5 must be free for the
        ' next page.
        FileClose(5)
        Catch
            ' On any failure the partial page is closed and deleted, then the original exception
            ' is rethrown to the caller.
            FileClose(5)
            Kill(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath & "Game" & GameID & ".html")
            Throw
        End Try
    End Sub
End Module
