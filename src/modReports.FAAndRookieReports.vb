' Writes three league web pages as HTML files under the current save folder: free agent players,
' rookies and free agent coaches. It also supplies one division's standings table for a standings
' page. Each Create routine fills in default path, image and logo values and makes sure the output
' folder exists. It then opens file number 4 for output, writes the page header and any custom
' header text, has a separate output routine write the body, writes the footer and closes the
' file. LoadDivision opens no file and writes to file number 4, so its caller must already have
' that file open. All routines share file number 4, so each page must be closed before the next
' one is opened.
Imports RALROLIX.ModGlobals
Imports System.Text

Partial Module modReports

    ''' <summary>
    ''' The parameters are ByRef, so a caller that passes its own empty variables gets the default
    ''' values written back into them.
    ''' </summary>
    Public Sub CreateFAReport(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")
        ' The path is joined directly between the save name and the file name, so it needs
        ' backslashes at both ends; the default \HTML\ gives app\disk\saves\<save>\HTML\FA.html
        ' under the application folder.
        If sPath = "" Then
            sPath = "\HTML\"
        End If
        If sLogo = "" Then
            sLogo = League.GetLogoPath()
        End If
        If sImage = "" Then
            sImage = "../../../HTML/images/"
        End If
        ' Dir returns an empty string only when the folder is missing, so the folder is created
        ' only then and an existing one is reused.
        If Dir(My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & sPath, FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & sPath)
        ' OpenMode.Output creates or truncates the file, so each run replaces the previous page
        ' completely.
        FileOpen(4, My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & sPath & "FA.html", OpenMode.Output)
        PrintLine(4, "<html>")
        PrintLine(4, "<head>")
        ' jQuery and the Fomantic UI stylesheet and script come from public CDNs, so the grid and
        ' table classes below are styled only when the viewer is online.
        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
        PrintLine(4, "<title>Free Agent Pool</title>")
        PrintLine(4, "<style>")
        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(4, "a:hover {color:#999999; !important;}")
        PrintLine(4, "</style>")
        PrintLine(4, "</head>")
        PrintLine(4, "<body style='background-color:#F6F6F6'>")
        PrintLine(4, "<font face='Roboto'>")
        ' When custom.txt exists in the save's Website\custom folder, its whole text is written
        ' verbatim right after the body opens, so it can carry raw HTML.
        If fileExists(My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt") Then
            ' Read the custom header text into fileReader
            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt")

            ' Write the custom header text to the report
            PrintLine(4, fileReader)
        End If
        ' The grid has empty 10% margin columns on both sides, and the white 80% column holds the
        ' heading, the ratings and the footer; its divs are closed after the footer.
        PrintLine(4, "<div class='ui three column grid'>")
        PrintLine(4, "<div class='ui column' style='width:10%'>")
        PrintLine(4, "</div>")
        PrintLine(4, "<div class='ui column' style='width:80%; background-color:white'>")
        PrintLine(4, "<h2><font face='Roboto'>Available Free Agents</font></h2>")

        Dim bIsVet As Boolean = True
        ' The ratings body is written here while file 4 is open, between the heading and the
        ' footer, and the flag passed is always True in this report.
        OutputFARatings(bIsVet)

        PrintLine(4, "<br><table width='100%'>")
        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: Pro Basketball | <a alt='Northbridge Games' href='http://www.northbridgegames.example'>http: //www.northbridgegames.example</a></td></tr>")
        PrintLine(4, "</table>")
        PrintLine(4, "</div>")
        PrintLine(4, "<div class='ui column' style='width:10%'>")
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")
        PrintLine(4, "")
        PrintLine(4, "</body>")
        PrintLine(4, "")
        PrintLine(4, "</html>")
        ' Closing file 4 flushes the page to disk and frees the number for the next report.
        FileClose(4)
    End Sub

    ''' <summary>
    ''' Follows the same default, folder, open and custom header steps as CreateFAReport, but writes
    ''' Rookies.html using fixed-width tables and no CDN assets.
    ''' </summary>
    Public Sub CreateRookieReport(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")
        If sPath = "" Then
            sPath = "\HTML\"
        End If
        If sImage = "" Then
            sImage = "../../../HTML/images/"
        End If
        If sLogo = "" Then
            sLogo = League.GetLogoPath()
        End If
        If Dir(My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & sPath, FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & sPath)
        FileOpen(4, My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & sPath & "Rookies.html", OpenMode.Output)
        PrintLine(4, "<html>")
        PrintLine(4, "")
        PrintLine(4, "<head>")
        PrintLine(4, "<title>Free Agent Pool</title>")
        PrintLine(4, "</head>")
        PrintLine(4, "")
        PrintLine(4, "<body style='background-color:#F6F6F6'>")
        PrintLine(4, "<font face='Roboto'>")
        If fileExists(My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt") Then
            ' Read the custom header text into fileReader
            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt")

            ' Write the custom header text to the report
            PrintLine(4, fileReader)
        End If
        PrintLine(4, "<table width=""795"" border=""0"">")
        PrintLine(4, "  <tr>")
        PrintLine(4, "    <td height=""33"" width=""125"">")
        ' sImage is used as a URL prefix, so it must end with a slash; with the default sPath the
        ' page lies in saves\<save>\HTML, and the default prefix climbs three levels to
        ' app\disk\HTML\images.
        PrintLine(4, "      <div align=""center""><img width=""116"" height=""45"" src=""" & sImage & "tpb_logo.jpg ""></div>")
        PrintLine(4, "    </td>")
        PrintLine(4, "    <td height=""33"" width=""670"">")
        PrintLine(4, "      <div align=""center""><img src=""" & sImage & "htmlbanner.jpg "" width=""595"" height=""24""></div>")
        PrintLine(4, "    </td>")
        PrintLine(4, "  </tr>")
        PrintLine(4, "</table>")
        PrintLine(4, "<table width=""795"" border=""0"">")
        PrintLine(4, "  <tr>")
        PrintLine(4, "    <td width=""75"">")
        ' The logo source is the sLogo prefix followed by GetLeagueLogoPath(1), and the same image
        ' appears on both sides of the title.
        PrintLine(4, "      <div align=""center""><img src=""" & sLogo & League.GetLeagueLogoPath(1) & """ width=""125"" height=""125""></div>")
        PrintLine(4, "    </td>")
        PrintLine(4, "    <td width=""645"">")
        PrintLine(4, "      <div align=""center""><font face=""Slicker"" size=""5"">Rookie Report</font></div>")
        PrintLine(4, "    </td>")
        PrintLine(4, "    <td width=""75"">")
        PrintLine(4, "      <div align=""center""><img src=""" & sLogo & League.GetLeagueLogoPath(1) & """ width=""125"" height=""125""></div>")
        PrintLine(4, "    </td>")
        PrintLine(4, "  </tr>")
        PrintLine(4, "</table>")
        PrintLine(4, "<br>")

        ' Prospect rows are written while file 4 is open, between the title table and the closing
        ' tags.
        OutputRookieProspects()

        PrintLine(4, "</TABLE>")
        PrintLine(4, "</body>")
        PrintLine(4, "</html>")
        FileClose(4)
    End Sub

    ''' <summary>
    ''' Uses the same defaults, folder handling and page frame as CreateFAReport, writing
    ''' FACoach.html with OutputCoachFARatings as the body.
    ''' </summary>
    Public Sub CreateCoachFAReport(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")
        If sPath = "" Then
            sPath = "\HTML\"
        End If
        If sLogo = "" Then
            sLogo = League.GetLogoPath()
        End If
        If sImage = "" Then
            sImage = "../../../HTML/images/"
        End If
        If Dir(My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & sPath, FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & sPath)
        FileOpen(4, My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & sPath & "FACoach.html", OpenMode.Output)
        PrintLine(4, "<html>")
        PrintLine(4, "<head>")
        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
        PrintLine(4, "<title>Coaching Free Agent Pool</title>")
        PrintLine(4, "<style>")
        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(4, "a:hover {color:#999999; !important;}")
        PrintLine(4, "</style>")
        PrintLine(4, "</head>")
        PrintLine(4, "<body style='background-color:#F6F6F6'>")
        PrintLine(4, "<font face='Roboto'>")
        If fileExists(My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt") Then
            ' Read the custom header text into fileReader
            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\" & "app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt")

            ' Write the custom header text to the report
            PrintLine(4, fileReader)
        End If
        PrintLine(4, "<div class='ui three column grid'>")
        PrintLine(4, "<div class='ui column' style='width:10%'>")
        PrintLine(4, "</div>")
        PrintLine(4, "<div class='ui column' style='width:80%; background-color:white'>")
        PrintLine(4, "<h2><font face='Roboto'>Available Coaches</font></h2>")


        ' No flag is passed here, unlike the player report, and the body goes to the still-open
        ' file 4.
        OutputCoachFARatings()


        PrintLine(4, "<br><table width='100%'>")
        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: Pro Basketball | <a alt='Northbridge Games' href='http://www.northbridgegames.example'>http: //www.northbridgegames.example</a></td></tr>")
        PrintLine(4, "</table>")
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
    ''' Reads slots iStart to iStop of parallel arrays that share one index. The slot at iStart is
    ''' treated as the division leader, so the range must already be sorted with the leader first.
    ''' </summary>
    Public Sub LoadDivision(ByRef iDiv As Integer, ByRef sName As String, ByRef iStart As Integer, ByRef iStop As Integer, ByRef sCity() As String, ByRef sTeam() As String, ByRef intTeamID() As Integer, ByRef intWins() As Integer, ByRef intLosses() As Integer, ByRef intWinPct() As Integer, ByRef sConfName() As String, ByRef sDivisionName() As String, ByRef varGB() As Double)
        Dim iIdx As Integer
        Dim sGB As String
        Dim sPct As String
        Dim sImgPath As String
        ' The header and all rows are gathered in the builder and written in a single PrintLine
        ' after the loop, while the wrapper div and table tag are printed at once.
        Dim sb As New StringBuilder
        ' The image folder is relative, so team logos resolve only when the page sits beside an
        ' images folder.
        sImgPath = "images/"
        ' PRINT HEADER INFO
        '	BUILD TABLE AND ASSIGN HEADER
        PrintLine(4, "<div class='column'>")
        PrintLine(4, "<table class='ui selectable basic table' style='width: 100%;'>")
        sb.Append("<thead><tr><th style='width:24%'></th><th style='width:7%'>W</th><th style='width:7%'>L</th><th style='width:7%'>PCT</th><th style='width:7%'>GB</th><th style='width:8%'>CONF</th><th style='width:8%'>DIV</th><th style='width:8%'>HOME</th><th style='width:8%'>AWAY</th><th style='width:8%'>L10</th><th style='width:8%'>STREAK</th></tr></thead>")
        sb.Append("<tbody>")
        'PRINT DIVISION NAME
        sb.Append("<tr><td><b>" & sName & " Division</b></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
        For iIdx = iStart To iStop
            'FORMAT WIN PERCENTAGE
            If intWinPct(iIdx) <> 0 Then
                sPct = Format(intWinPct(iIdx) / 1000, ".000")
            Else
                sPct = ".000"
            End If
            'ADD GAMES BEHIND (DIVISION LEADER SHOWS A DASH)
            If iIdx = iStart Then
                sGB = "-"
            Else
                sGB = CStr(((intWins(iStart) - intWins(iIdx)) / 2) + ((intLosses(iIdx) - intLosses(iStart)) / 2))
            End If

            ' intTeamID turns the array slot into the TeamList key, which supplies the logo, the
            ' roster link and the conference, division, home and away splits; the last-10 and
            ' streak text use the same id.
            With TeamList.Item(intTeamID(iIdx))
                ' The roster link is the team abbreviation and name followed by _Roster.html, so
                ' the roster pages must be in the same folder as this page.
                sb.Append("<tr><td><image src='" & sImgPath & .GetLogoPath() & "' height='20px' width='20px'>&nbsp;&nbsp;<a href = '" & .GetTeamAbbrev() & .GetTeamName() & "_Roster.html'>" & sCity(iIdx) & " " & sTeam(iIdx) & "</a></td><td>" + CStr(intWins(iIdx)) + "</td><td>" + CStr(intLosses(iIdx)) + "</td><td>" + sPct + "</td><td>" + sGB + "</td><td>" + CStr(.ConfWins) & "-" & CStr(.ConfLosses) + "</td><td>" + CStr(.DivWins) & "-" & CStr(.DivLosses) + "</td><td>" + CStr(.HomeWins) + "-" + CStr(.HomeLosses) + "</td><td>" + CStr(.AwayWins) + "-" + CStr(.AwayLosses) + "</td><td>" + GetLast10(intTeamID(iIdx)) + "</td><td>" + GetStreak(intTeamID(iIdx)) + "</td></tr>")
            End With
        Next
        ' The buffered header, division title row and team rows go to file 4 in one write, before
        ' the table and wrapper are closed.
        PrintLine(4, sb.ToString)
        PrintLine(4, "</table>")
        PrintLine(4, "<br>")
        PrintLine(4, "</div>")
    End Sub
End Module
