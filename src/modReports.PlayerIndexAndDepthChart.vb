' Builds HTML pages for a league save: an alphabetical index of players and a team's depth chart
' tables. CreatePlayerIndex fills parallel name and index arrays from PlayerList, bubble-sorts
' them by last name plus first name, and writes the page through file number 4, which it opens and
' closes itself. OutputDepthChart also writes to file number 4 but never opens or closes it, so a
' caller must already have that file open. Both methods gather table rows in a StringBuilder and
' print them in one call; team, player, injury and stats data come from shared lists.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modReports

    ''' <summary>
    ''' Writes PlayerIndex.html into the save's output folder. Every player whose TeamID is not 1000
    ''' is listed under letter headings, with jump links to those headings at the top.
    ''' </summary>
    Public Sub CreatePlayerIndex(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")

        Dim i As Integer
        Dim j As Integer
        Dim tPly As clsPlayer
        Dim bLast As Boolean
        Dim sHeader As String
        Dim MyWork As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim bWorkBoolean As Boolean
        Dim lWorkLong As Integer
        ' Parallel arrays: sFName holds each sort key and iFNum holds the matching PlayerList
        ' index, and the sort swaps them together. Only slots 1 to g are used, so at most 10000
        ' players can be counted.
        Dim sFName(10000) As String
        Dim iFNum(10000) As Integer
        Dim g As Integer
        Dim bFound As Boolean
        Dim sTemp As String
        Dim lTemp As Integer

        ' Empty arguments fall back to defaults; sPath is joined to the save folder, so it needs
        ' its leading and trailing backslashes.
        If sPath = "" Then
            sPath = "\HTML\"
        End If

        If sLogo = "" Then
            sLogo = League.GetLogoPath
        End If

        If sImage = "" Then
            sImage = "../../../HTML/images/"
        End If

        ' Dir returns an empty string when the folder is missing, so it is created before FileOpen
        ' needs it; MkDir makes only the last level, so the save folder itself must already exist.
        If Dir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath, FileAttribute.Directory) = "" Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath)
        End If

        ' OpenMode.Output replaces any earlier PlayerIndex.html.
        FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath & "PlayerIndex.html", OpenMode.Output)

        PrintLine(4, "<html>")

        PrintLine(4, "<head>")
        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
        PrintLine(4, "<title> Player Index</title>")
        PrintLine(4, "<style>")

        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(4, "a:hover {color:#999999; !important;}")

        PrintLine(4, "</style>")
        PrintLine(4, "</head>")
        PrintLine(4, "<body style='background-color:#F6F6F6'>")
        PrintLine(4, "<font face='Roboto'>")

        ' When the save has a custom.txt, its text is written into the page as it stands, right
        ' after the body opens, so it can add its own markup or styles.
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\Website\custom\custom.txt") Then

            ' Read the contents of the file into a string value.
            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\Website\custom\custom.txt")

            ' fileReader is not declared in this method; it holds the text read just above.
            PrintLine(4, fileReader)

        End If

        ' Clears slots 1 to 10000 so no key from earlier data stays beyond g; slot 0 is never
        ' used.
        For i = 1 To 10000
            sFName(i) = ""
            iFNum(i) = 0
        Next i

        g = 0

        ' g counts the kept players and is also their next free slot. The key joins last and first
        ' name with no separator, so "Smith" and "John" give "SmithJohn" and last names decide the
        ' order first.
        For i = 1 To PlayerList.Count
            tPly = PlayerList.Item(i)
            With tPly
                If .TeamID <> 1000 Then
                    g = g + 1
                    sFName(g) = .GetLastName() & .GetFirstName()
                    iFNum(g) = i
                End If
            End With
        Next i

        ' Bubble sort of slots 1 to g in g passes, each comparing neighbours and swapping key and
        ' index together. For keys "Lee", "Adams", "Brown", the first pass gives "Adams", "Brown",
        ' "Lee". With g of 0 or 1 nothing is swapped.
        For i = 1 To g
            For j = 1 To g - 1
                If sFName(j) > sFName(j + 1) Then
                    sTemp = sFName(j)
                    sFName(j) = sFName(j + 1)
                    sFName(j + 1) = sTemp
                    lTemp = iFNum(j)
                    iFNum(j) = iFNum(j + 1)
                    iFNum(j + 1) = lTemp
                End If
            Next
        Next i

        ' Three-column grid with a 10% left spacer and an 80% white content column. The letter bar
        ' links to #A through #Z, but an anchor exists only for letters that start some player's
        ' last name.
        PrintLine(4, "<div class='ui three column grid'>")
        PrintLine(4, "<div class='ui column' style='width:10%'>")
        PrintLine(4, "</div>")
        PrintLine(4, "<div class='ui column' style='width:80%; background-color:white'>")
        PrintLine(4, "<h2><font face='Roboto'> Active Player List</font></h2>")
        PrintLine(4, "      <TABLE border=0 style=""border-collapse: collapse"" bordercolor=""#111111"" cellpadding=""2"">")
        PrintLine(4, "        <TR>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#A"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">A</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#B"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">B</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#C"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">C</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#D"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">D</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#E"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">E</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#F"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">F</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#G"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">G</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#H"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">H</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#I"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">I</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#J"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">J</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#K"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">K</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#L"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">L</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#M"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">M</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#N"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">N</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#O"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">O</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#P"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">P</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#Q"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">Q</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#R"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">R</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#S"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">S</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#T"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">T</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#U"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">U</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#V"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">V</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#W"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">W</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#X"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">X</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#Y"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">Y</font></a></TD>")
        PrintLine(4, "          <TD align=""center""><a style=""text-decoration: none"" href=""#Z"">")
        PrintLine(4, "          <font size=""2"" color=""#808080"">Z</font></a></TD>")
        PrintLine(4, "          </TR></TABLE>")

        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")

        ' The first heading is always A, even when no last name starts with A, so the #A link
        ' always has a target.
        sHeader = "A"

        MyWork.Append("<tr><td><a style='color:black' name=" & sHeader & "></a><h3>" & sHeader & "</h3></td></tr>")

        For i = 1 To g

            With PlayerList.Item(iFNum(i))

                ' The players are sorted, so a new heading starts each time the first letter of
                ' the last name changes; "Adams" then "Brown" adds a B heading. Substring(0, 1)
                ' needs a last name of at least one character. The comparison is case-sensitive,
                ' so a lowercase initial gets its own heading.
                If .GetLastName().Substring(0, 1) <> sHeader Then

                    sHeader = .GetLastName().Substring(0, 1)
                    MyWork.Append("<tr><td><a style='color:black' name=" & sHeader & "></a><h3>" & sHeader & "</h3></td></tr>")

                End If

                ' The TeamID decides the row. 1 to 499 shows the team logo, city and name from
                ' TeamList; 500 is labelled Draft Pool; 0 is labelled Free Agent. Any other ID
                ' adds no row, though it can still start a letter heading above.
                If .TeamID > 0 And .TeamID < 500 Then

                    ' Each link points to a page named after the player's unique ID, and the logo
                    ' source is sLogo followed by the team's own logo path.
                    MyWork.Append("<tr><td><a href=" & .GetUniqueID() & ".html>" & .GetLastName & ", " & .GetFirstName & "</a>&nbsp;<image src='" & sLogo & TeamList.Item(.TeamID).GetLogoPath & "' height='15' width='15'> (" & TeamList.Item(.TeamID).GetCityName & " " & TeamList.Item(.TeamID).GetTeamName & ")</td></tr>")

                ElseIf .TeamID = 500 Then

                    MyWork.Append("<tr><td><a href=" & .GetUniqueID() & ".html>" & .GetLastName & ", " & .GetFirstName & "</a> (Draft Pool)</td></tr>")

                ElseIf .TeamID = 0 Then

                    MyWork.Append("<tr><td><a href=" & .GetUniqueID() & ".html>" & .GetLastName & ", " & .GetFirstName & "</a> (Free Agent)</td></tr>")

                End If

            End With

        Next i

        ' All rows go out in one PrintLine rather than one write per player.
        MyWork.Append("</tbody>")
        PrintLine(4, MyWork.ToString)

        PrintLine(4, "</table>")

        PrintLine(4, "<br><table width='100%'>")
        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: Pro Basketball | <a alt='Example Games' href='http://www.examplegames.example'>http: //www.examplegames.example</a></td></tr>")
        PrintLine(4, "</table>")

        PrintLine(4, "</div>")

        PrintLine(4)
        PrintLine(4, "</body>")
        PrintLine(4)
        PrintLine(4, "</html>")

        ' Closing file number 4 frees it, so another writer such as OutputDepthChart can use the
        ' number.
        FileClose(4)

    End Sub

    ''' <summary>
    ''' Writes two tables to the file already open as number 4: starters from depth slots 1 to 5,
    ''' then the bench from slots 6 to 12. iTeam indexes TeamList, and each depth slot holds a
    ''' player index into PlayerList.
    ''' </summary>
    Public Sub OutputDepthChart(ByRef iTeam As Integer)

        Dim iStart As Integer
        Dim i As Integer
        Dim sName As String
        Dim iPosition As Integer
        Dim tStat As clsStat
        Dim sLink As String
        Dim MyWork As System.Text.StringBuilder = New System.Text.StringBuilder

        ' The header and opening table tag are printed at once; the head and body rows are
        ' buffered and printed together before the table closes.
        PrintLine(4, "<h5 class='ui header'><i class='basketball ball icon'></i><div class='content'>Starting Lineup</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        MyWork.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>PPG</th><th>APG</th><th>RPG</th><th>BPG</th><th>SPG</th></tr></thead>")

        MyWork.Append("<tbody>")

        For i = 1 To 5

            ' A slot value of 0 or less marks an empty slot, which gets no row, so a team with
            ' three starters shows three rows.
            If TeamList.Item(iTeam).GetDepthChart(i) > 0 Then

                With PlayerList.Item(TeamList.Item(iTeam).GetDepthChart(i))

                    sName = .GetFirstName & " " & .GetLastName
                    ' Position and link are kept in locals because the row is built after this
                    ' With block, inside a different one for the stats list.
                    iPosition = .Position
                    sLink = .GetUniqueID()

                    ' Injured players get a tooltip with the injury name and days left. An
                    ' InjuryCode of 2 or less reads PROB, anything higher reads OUT. The date is
                    ' GameDate plus TimeInjured, so 5 days from the current game date shows that
                    ' date.
                    If .InjuryID > 0 Then
                        If InjuryList.Item(.InjuryID).InjuryCode <= 2 Then
                            sName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName & " (PROB - " & .TimeInjured & " days until " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right'>" & sName & " <i class='user injured red icon'></i></div>"
                        Else
                            sName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName & " (OUT - " & .TimeInjured & " days, return " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right'>" & sName & " <i class='user injured red icon'></i></div>"
                        End If
                    End If
                    ' A player in the next draft is wrapped again, so an injured draft player ends
                    ' up with the draft tooltip around the injury one.
                    If .InNextDraft = True Then
                        sName = "<div data-tooltip='" & League.GetSaveName(2) & " Select Player' data-position='right'>" & sName & "  <i class='money check alternate icon'></div>"
                    End If

                End With


                ' Teams 1 to 32 take their averages from CurrentStatsList and higher team numbers
                ' from DLeagueStatsList. Both lists are keyed by the same player index as
                ' PlayerList, and each average is shown with one decimal.
                If iTeam <= 32 Then

                    With CurrentStatsList.Item(TeamList.Item(iTeam).GetDepthChart(i))
                        MyWork.Append("<tr><td>" & ConvertPosition(iPosition) & "</td><td><a href=" & sLink & ".html>" & sName & "</a></td><td>" & Format(.PPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td></tr>")
                    End With

                ElseIf iTeam > 32 Then

                    With DLeagueStatsList.Item(TeamList.Item(iTeam).GetDepthChart(i))
                        MyWork.Append("<tr><td>" & ConvertPosition(iPosition) & "</td><td><a href=" & sLink & ".html>" & sName & "</a></td><td>" & Format(.PPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td></tr>")
                    End With

                End If

            End If

        Next i

        MyWork.Append("</tbody>")
        PrintLine(4, MyWork.ToString)

        PrintLine(4, "</table>")
        ' A fresh builder keeps the starter rows from being printed again with the bench table.
        MyWork = New System.Text.StringBuilder

        PrintLine(4, "<h5 class='ui header'><i class='basketball ball icon'></i><div class='content'>Bench Depth</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        MyWork.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>PPG</th><th>APG</th><th>RPG</th><th>BPG</th><th>SPG</th></tr></thead>")

        MyWork.Append("<tbody>")

        ' Same row rules as the starters, for slots 6 to 12; an empty slot leaves no gap row.
        For i = 6 To 12

            If TeamList.Item(iTeam).GetDepthChart(i) > 0 Then

                With PlayerList.Item(TeamList.Item(iTeam).GetDepthChart(i))

                    sName = .GetFirstName & " " & .GetLastName
                    iPosition = .Position
                    sLink = .GetUniqueID()
                    If .InjuryID > 0 Then
                        If InjuryList.Item(.InjuryID).InjuryCode <= 2 Then
                            sName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName & " (PROB - " & .TimeInjured & " days until " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right'>" & sName & " <i class='user injured red icon'></i></div>"
                        Else
                            sName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName & " (OUT - " & .TimeInjured & " days, return " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right'>" & sName & " <i class='user injured red icon'></i></div>"
                        End If
                    End If
                    If .InNextDraft = True Then
                        sName = "<div data-tooltip='" & League.GetSaveName(2) & " Select Player' data-position='right'>" & sName & "  <i class='money check alternate icon'></div>"
                    End If

                End With


                ' The same split by team number picks the stats list for bench players.
                If iTeam <= 32 Then

                    With CurrentStatsList.Item(TeamList.Item(iTeam).GetDepthChart(i))
                        MyWork.Append("<tr><td>" & ConvertPosition(iPosition) & "</td><td><a href=" & sLink & ".html>" & sName & "</a></td><td>" & Format(.PPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td></tr>")
                    End With

                ElseIf iTeam > 32 Then

                    With DLeagueStatsList.Item(TeamList.Item(iTeam).GetDepthChart(i))
                        MyWork.Append("<tr><td>" & ConvertPosition(iPosition) & "</td><td><a href=" & sLink & ".html>" & sName & "</a></td><td>" & Format(.PPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td></tr>")
                    End With

                End If

            End If

        Next i

        ' The bench table is closed here, but file number 4 stays open for the caller to write
        ' further and close.
        MyWork.Append("</tbody>")
        PrintLine(4, MyWork.ToString)

        PrintLine(4, "</table>")

    End Sub

End Module
