' Writes one month's section of an HTML schedule page to file number 4. The section has a heading
' anchored by the lowercase month name, a header row of column titles, and then one table row per
' scheduled game across a fixed range of ScheduleList indexes chosen by iMonth. For each played
' game the code picks the better of the home and visitor single-game leaders in points, rebounds
' and assists, looks their names up in PlayerList, and may first call CreateBoxScore for that
' game. Team names come from TeamList or SummerTeamList, depending on the range of the Home value.
' Rows alternate between plain and grey shading using a running counter that is not reset between
' indexes, and file number 4 must already be open for output because every line goes through
' PrintLine on it.
Option Strict Off
Option Explicit On
Imports ElectricUI

Partial Module modReports
	
	''' <summary>
	''' iMonth selects the index range, with 1 giving October through 9 giving June. None of the
	''' three ByRef parameters is assigned in here; sPath and sImage are only passed on to
	''' CreateBoxScore.
	''' </summary>
	Public Sub OutputMonth(ByRef iMonth As Integer, ByRef sPath As String, ByRef sImage As String)
		Dim sName As String
		Dim iGameCnt As Integer
		
        Dim iHighAssists As Integer
        Dim iHighPoints As Integer
        Dim iHighRebounds As Integer
        Dim sHighAssists As String
        Dim sHighPoints As String
        Dim sHighRebounds As String
		
        Dim iRow As Integer
        Dim ii As Integer
        Dim iw As Integer
        Dim iGame As Integer

        ' sMonth becomes the lowercase anchor name written into the heading's a name, and sName
        ' the visible heading text. Both stay empty if iMonth is not between 1 and 9.
        Dim sMonth As String = ""
		sName = ""

		
		' Each branch sets the first (iw) and last (iGameCnt) ScheduleList index scanned for the
		' month, both inclusive. The ranges abut, so no index is covered twice: month 1 ends at
		' 134 and month 2 starts at 135, giving November 30 indexes (135 to 164). For an iMonth
		' outside 1 to 9, both stay 0 and the loop visits index 0 only.
		If iMonth = 1 Then
			sMonth = "october"
			sName = "October"
			iw = 120
			iGameCnt = 134
		ElseIf iMonth = 2 Then
			sMonth = "november"
			sName = "November"
			iw = 135
			iGameCnt = 164
		ElseIf iMonth = 3 Then
			sMonth = "december"
			sName = "December"
			iw = 165
			iGameCnt = 195
		ElseIf iMonth = 4 Then
			sMonth = "january"
			sName = "January"
			iw = 196
			iGameCnt = 226
		ElseIf iMonth = 5 Then
			sMonth = "february"
			sName = "February"
			iw = 227
			iGameCnt = 254
		ElseIf iMonth = 6 Then
			sMonth = "march"
			sName = "March"
			iw = 255
			iGameCnt = 285
		ElseIf iMonth = 7 Then
			sMonth = "april"
			sName = "April"
			iw = 286
			iGameCnt = 315
		ElseIf iMonth = 8 Then
			sMonth = "may"
			sName = "May"
			iw = 316
			iGameCnt = 346
		ElseIf iMonth = 9 Then
			sMonth = "june"
			sName = "June"
			iw = 347
			iGameCnt = 352
		End If
		
		' Opens an outer borderless table with an empty spacer row, then opens a row and cell that
		' hold the month heading and the nested game table. That cell is ended after the loop.
		PrintLine(4, "  <TABLE border=0 style=""border-collapse: collapse"" bordercolor=""#111111"" cellpadding=""2"">")
		PrintLine(4, "<tr>")
		PrintLine(4, "<td><p align=""left""><font face=""Verdana"" size=""2""></font></td>")
		PrintLine(4, "</tr>")
		PrintLine(4, "<TR>")
		PrintLine(4, "<TD>")
		
		' The empty anchor named by sMonth lets a link jump to this month with a fragment, for
		' example #november when iMonth is 2.
		PrintLine(4, "  <p align=""left""><b><font size=""2"" face=""Verdana""><a name=""" & sMonth & """></a>" & sName & "</font></b></p>")
		
		' In the header row, Date, Game and Result are single cells. Each of the three leader
		' titles spans two columns so it sits over the name cell and the value cell written in
		' every game row, making nine columns in all.
		PrintLine(4, "      <TABLE border=0 cellpadding=""2"" style=""border-collapse: collapse"" bordercolor=""#111111"" align=""left"" width=""750"">")
		PrintLine(4, "        <TR>")
		PrintLine(4, "          <TD align=""left"" width=""74"" bgColor=#000000>")
		PrintLine(4, "          <b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Date</font></b></TD>")
		PrintLine(4, "          <TD align=""left"" width=""180"" bgColor=#000000>")
		PrintLine(4, "          <b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Game</font></b></TD>")
		PrintLine(4, "          <TD align=center width=""63"" bgColor=#000000>")
		PrintLine(4, "          <b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Result</font></b></TD>")
		PrintLine(4, "          <TD align=center width=""153"" bgColor=#000000 colspan=""2"">")
		PrintLine(4, "          <p align=""left""><b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">")
		PrintLine(4, "          High Points</font></b></TD>")
		PrintLine(4, "          <TD align=center width=""176"" bgColor=#000000 colspan=""2"">")
		PrintLine(4, "          <p align=""left""><b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">")
		PrintLine(4, "          High Rebounds</font></b></TD>")
		PrintLine(4, "          <TD align=center width=""149"" bgColor=#000000 colspan=""2"">")
		PrintLine(4, "          <p align=""left""><b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">High")
		PrintLine(4, "          Assists</font></b></TD>")
		PrintLine(4, "          </TR>")
		
		
        ' iRow drives the odd/even shading and is set only once here, so the striping runs on
        ' across every index of the month. The leader names are cleared once before the loop.
        ' Leader values and names are reassigned only for played games and printed only in
        ' played-game rows, so an unplayed row never shows leftover leaders.
        iRow = 1
        sHighAssists = ""
        sHighPoints = ""
        sHighRebounds = ""
        ' The outer loop walks the month's ScheduleList indexes; the inner loop walks that index's
        ' games from 1 to Count. An index with no games therefore writes no row at all.
        For ii = iw To iGameCnt
            For iGame = 1 To ScheduleList(ii).Count
                With ScheduleList(ii).Item(iGame)
                    ' A HomeScore above zero is the played-game test throughout this routine. A
                    ' game with a home score of 0 is treated as unplayed and gets dash cells with
                    ' no link.
                    If .HomeScore > 0 Then
                        ' CreateBoxScore runs only for indexes at or beyond League.LastHTML, and
                        ' only while bBS3 is False. It is called before this game's row is written
                        ' and receives the index, the game number, both paths and the "images/"
                        ' prefix.
                        If ii >= League.LastHTML And Not bBS3 Then
                            CreateBoxScore(ii, .GameNo, sPath, sImage, "images/")
                        End If
                        ' Strict greater-than sends a tie to the visitor: 10 home assists against
                        ' 10 visitor assists shows the visitor's leader with 10. The player fields
                        ' index PlayerList, and the name is built as first name, a space, then
                        ' last name.
                        If .HomeHighAssists > .VisitorHighAssists Then
                            iHighAssists = .HomeHighAssists
                            sHighAssists = PlayerList.Item(.HomeHighAssistsPlayer).GetFirstName & " " & PlayerList.Item(.HomeHighAssistsPlayer).GetLastName
                        Else
                            iHighAssists = .VisitorHighAssists
                            sHighAssists = PlayerList.Item(.VisitorHighAssistsPlayer).GetFirstName & " " & PlayerList.Item(.VisitorHighAssistsPlayer).GetLastName
                        End If
                        ' Points follow the same rule: home 30 against visitor 28 shows the home
                        ' leader with 30, while 28 against 28 shows the visitor leader.
                        If .HomeHighPoints > .VisitorHighPoints Then
                            iHighPoints = .HomeHighPoints
                            sHighPoints = PlayerList.Item(.HomeHighPointsPlayer).GetFirstName & " " & PlayerList.Item(.HomeHighPointsPlayer).GetLastName
                        Else
                            iHighPoints = .VisitorHighPoints
                            sHighPoints = PlayerList.Item(.VisitorHighPointsPlayer).GetFirstName & " " & PlayerList.Item(.VisitorHighPointsPlayer).GetLastName
                        End If
                        ' Rebounds use the same comparison, so again an equal count resolves to
                        ' the visitor's player.
                        If .HomeHighRebounds > .VisitorHighRebounds Then
                            iHighRebounds = .HomeHighRebounds
                            sHighRebounds = PlayerList.Item(.HomeHighReboundsPlayer).GetFirstName & " " & PlayerList.Item(.HomeHighReboundsPlayer).GetLastName
                        Else
                            iHighRebounds = .VisitorHighRebounds
                            sHighRebounds = PlayerList.Item(.VisitorHighReboundsPlayer).GetFirstName & " " & PlayerList.Item(.VisitorHighReboundsPlayer).GetLastName
                        End If
                    End If
                    ' Odd iRow values (1, 3, 5…) get plain rows and even values take the grey
                    ' branch, so the month's first game is always plain.
                    If iRow Mod 2 = 1 Then
                        PrintLine(4, "        <TR>")
                        ' The date cell is built from the schedule index ii, so every game under
                        ' the same index shows the same date.
                        PrintLine(4, "          <TD width=""74""><font face=""Verdana"" size=""1"">" & ConvertShortDate(ii) & "</font></TD>")
                        ' Home values below 500 name teams in TeamList directly. Values from 500
                        ' to 999 go to SummerTeamList with 468 subtracted from both Home and
                        ' Visitor, so a Home of 500 reads item 32. A Home of 1000 or more matches
                        ' neither branch, and its row holds only the date cell.
                        If .Home < 500 Then
                            If .HomeScore > 0 Then
                                ' The winner's city is wrapped in B. A home win needs a strictly
                                ' higher home score, so an equal score bolds the visitor. The
                                ' whole matchup links to "Game" & GameNo & ".html", for example
                                ' Game57.html for game 57.
                                If .HomeScore > .VisitorScore Then
                                    PrintLine(4, "          <TD width=""274""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html"">" & TeamList.Item(.Visitor).GetCityName & " @ <B>" & TeamList.Item(.Home).GetCityName & "</B></a></font></TD>")
                                Else
                                    PrintLine(4, "          <TD width=""274""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html""><B>" & TeamList.Item(.Visitor).GetCityName & "</B> @ " & TeamList.Item(.Home).GetCityName & "</a></font></TD>")
                                End If
                                ' The result lists the visitor score first, matching the "Visitor
                                ' @ Home" order, so a 105 to 98 home win prints as 98-105.
                                PrintLine(4, "          <TD width=""72"" align=""center""><font face=""Verdana"" size=""1"">" & .VisitorScore & "-" & .HomeScore & "</font></TD>")
                                ' Each leader takes two cells, name then value, in the order
                                ' points, rebounds, assists, lining up under the two-column header
                                ' spans.
                                PrintLine(4, "          <TD width=""181""><font face=""Verdana"" size=""1"">" & sHighPoints & "</font></TD>")
                                PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1"">" & iHighPoints & "</font></TD>")
                                PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">" & sHighRebounds & "</font></TD>")
                                PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1"">" & iHighRebounds & "</font></TD>")
                                PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">" & sHighAssists & "</font></TD>")
                                PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1"">" & iHighAssists & "</font></TD>")
                            Else
                                ' An unplayed game shows the matchup as plain text with no link or
                                ' bold. It gets a dash for the result and for each leader name,
                                ' and empty value cells, keeping nine cells so the row still lines
                                ' up with the header.
                                PrintLine(4, "          <TD width=""274""><font face=""Verdana"" size=""1"">" & TeamList.Item(.Visitor).GetCityName & " @ " & TeamList.Item(.Home).GetCityName & "</font></TD>")
                                PrintLine(4, "          <TD width=""72"" align=""center""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""181""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1""></font></TD>")
                                PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1""></font></TD>")
                                PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1""></font></TD>")
                            End If
                        ' This uses the same markup as the TeamList branch, but city names come
                        ' from SummerTeamList at Home - 468 and Visitor - 468.
                        ElseIf .Home < 1000 Then
                            If .HomeScore > 0 Then
                                If .HomeScore > .VisitorScore Then
                                    ' Bolding and the Game link follow the same winner rule as the
                                    ' TeamList branch; only the lookup list and the offset differ.
                                    PrintLine(4, "          <TD width=""274""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html"">" & SummerTeamList.Item(.Visitor - 468).GetCityName & " @ <B>" & SummerTeamList.Item(.Home - 468).GetCityName & "</B></a></font></TD>")
                                Else
                                    PrintLine(4, "          <TD width=""274""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html""><B>" & SummerTeamList.Item(.Visitor - 468).GetCityName & "</B> @ " & SummerTeamList.Item(.Home - 468).GetCityName & "</a></font></TD>")
                                End If
                                PrintLine(4, "          <TD width=""72"" align=""center""><font face=""Verdana"" size=""1"">" & .VisitorScore & "-" & .HomeScore & "</font></TD>")

                                PrintLine(4, "          <TD width=""181""><font face=""Verdana"" size=""1"">" & sHighPoints & "</font></TD>")
                                PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1"">" & iHighPoints & "</font></TD>")
                                PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">" & sHighRebounds & "</font></TD>")
                                PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1"">" & iHighRebounds & "</font></TD>")
                                PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">" & sHighAssists & "</font></TD>")
                                PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1"">" & iHighAssists & "</font></TD>")

                            Else
                                ' An unplayed game from the SummerTeamList range gets the same
                                ' dash layout as an unplayed TeamList game.
                                PrintLine(4, "          <TD width=""274""><font face=""Verdana"" size=""1"">" & SummerTeamList.Item(.Visitor - 468).GetCityName & " @ " & SummerTeamList.Item(.Home - 468).GetCityName & "</font></TD>")
                                PrintLine(4, "          <TD width=""72"" align=""center""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""181""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1""></font></TD>")
                                PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1""></font></TD>")
                                PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1""></font></TD>")
                            End If
                        End If
                    Else
                        ' Even rows set the row itself to dark grey (#808080), while every cell
                        ' overrides it with light grey (#C0C0C0). Apart from the cell colour, this
                        ' branch mirrors the odd-row branch line for line, so any column change in
                        ' one branch must be repeated in the other to keep the table aligned.
                        PrintLine(4, "        <TR bgColor=#808080>")
                        PrintLine(4, "          <TD width=""74"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & ConvertShortDate(ii) & "</font></TD>")
                        ' The Home range decides between TeamList and SummerTeamList exactly as in
                        ' the odd-row branch.
                        If .Home < 500 Then
                            If .HomeScore > 0 Then
                                If .HomeScore > .VisitorScore Then
                                    PrintLine(4, "          <TD width=""274"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html"">" & TeamList.Item(.Visitor).GetCityName & " @ <B>" & TeamList.Item(.Home).GetCityName & "</B></a></font></TD>")
                                Else
                                    PrintLine(4, "          <TD width=""274"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html""><B>" & TeamList.Item(.Visitor).GetCityName & "</B> @ " & TeamList.Item(.Home).GetCityName & "</a></font></TD>")
                                End If
                                PrintLine(4, "          <TD width=""72"" align=""center"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & .VisitorScore & "-" & .HomeScore & "</font></TD>")

                                PrintLine(4, "          <TD width=""181"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sHighPoints & "</font></TD>")
                                PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & iHighPoints & "</font></TD>")
                                PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sHighRebounds & "</font></TD>")
                                PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & iHighRebounds & "</font></TD>")
                                PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sHighAssists & "</font></TD>")
                                PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & iHighAssists & "</font></TD>")
                            Else
                                PrintLine(4, "          <TD width=""274"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & TeamList.Item(.Visitor).GetCityName & " @ " & TeamList.Item(.Home).GetCityName & "</font></TD>")
                                PrintLine(4, "          <TD width=""72"" align=""center"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""181"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""></font></TD>")
                                PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""></font></TD>")
                                PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""></font></TD>")
                            End If
                        ' SummerTeamList games on grey rows subtract the same 468 from both Home
                        ' and Visitor before the lookup.
                        ElseIf .Home < 1000 Then
                            If .HomeScore > 0 Then
                                If .HomeScore > .VisitorScore Then
                                    PrintLine(4, "          <TD width=""274"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html"">" & SummerTeamList.Item(.Visitor - 468).GetCityName & " @ <B>" & SummerTeamList.Item(.Home - 468).GetCityName & "</B></a></font></TD>")
                                Else
                                    PrintLine(4, "          <TD width=""274"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html""><B>" & SummerTeamList.Item(.Visitor - 468).GetCityName & "</B> @ " & SummerTeamList.Item(.Home - 468).GetCityName & "</a></font></TD>")
                                End If
                                PrintLine(4, "          <TD width=""72"" align=""center"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & .VisitorScore & "-" & .HomeScore & "</font></TD>")

                                PrintLine(4, "          <TD width=""181"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sHighPoints & "</font></TD>")
                                PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & iHighPoints & "</font></TD>")
                                PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sHighRebounds & "</font></TD>")
                                PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & iHighRebounds & "</font></TD>")
                                PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sHighAssists & "</font></TD>")
                                PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & iHighAssists & "</font></TD>")
                            Else
                                PrintLine(4, "          <TD width=""274"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & SummerTeamList.Item(.Visitor - 468).GetCityName & " @ " & SummerTeamList.Item(.Home - 468).GetCityName & "</font></TD>")
                                PrintLine(4, "          <TD width=""72"" align=""center"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""181"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""></font></TD>")
                                PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""></font></TD>")
                                PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                                PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""></font></TD>")
                            End If
                        End If
                    End If
                    ' Every game closes its row here, including a Home of 1000 or more whose row
                    ' held only the date cell.
                    PrintLine(4, "          </TR>")
                    ' iRow advances once per game, not once per index, so the shading alternates
                    ' game by game even within one date.
                    iRow = iRow + 1
                End With
            Next
        Next
		
		
		' Closes the nested game table, writes an empty spacer row, and ends the cell that was
		' opened before the month heading.
		PrintLine(4, "  </TABLE>")
		PrintLine(4, "<tr>")
		PrintLine(4, "<td><p align=""left""><font face=""Verdana"" size=""2""></font></td>")
		PrintLine(4, "</tr>")
		PrintLine(4, "</TD>")
		
	End Sub

End Module
