' Writes one team's schedule as an HTML table to file number 4. For each schedule day from 107 to
' 365 it scans that day's games and emits a row for every game the team plays. Each row holds the
' date, the opponent's logo and roster link, the result or a pending marker, the running win-loss
' record, and the team's points, assists and rebounds leaders. Rows build up in a StringBuilder
' and are written with one PrintLine between the table's opening and closing tags, so file 4 must
' already be open and ScheduleList, TeamList and PlayerList filled.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modReports

    ''' <summary>
    ''' iTeam is an index into TeamList and is compared against each game's Home and Visitor; it is
    ''' passed ByRef but never changed here.
    ''' </summary>
    Public Sub OutputSchedule(ByRef iTeam As Integer)

        Dim i As Integer
        Dim b As Integer
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim sTeamName As String
        Dim sResult As String
        Dim iTeam1 As Integer
        Dim iDivision As Integer
        Dim row As New System.Text.StringBuilder
        Dim intWins As Integer
        Dim intLosses As Integer
        Dim strRecord As String
        Dim strHigh As String
        Dim strAssistHigh As String
        Dim strReboundHigh As String
        Dim strLogoPath As String
        ' Relative prefix joined to each team's logo path in the image tag of every row.
        strLogoPath = "images/"
        ' Teams numbered above 64 get a division; for other teams iDivision stays 0, and it is
        ' only read under the same iTeam > 64 test.
        If iTeam > 64 Then iDivision = GetEuroDivision(iTeam)

        ' Only ScheduleList days 107 through 365 are scanned; games on other days never appear in
        ' the table.
        iStart = 107
        iEnd = 365
        ' The opening tag is written at once, while the header and rows wait in the buffer until
        ' after the loop, so the tags still enclose the rows in the right order.
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        ' The counts carry across all days, so each played game's row shows the record up to and
        ' including that game, assuming days are stored in date order.
        intWins = 0
        intLosses = 0
        ' Print table headers
        row.Append("<thead><tr><th>Date</th><th>Opponent</th><th>Result</th><th>W-L</th><th>High Pts</th><th>High Ast</th><th>High Reb</th></tr></thead>")
        row.Append("<tbody>")
        For i = iStart To iEnd
            ' output team schedule
            strHigh = ""
            strAssistHigh = ""
            strReboundHigh = ""
            strRecord = ""

            ' Each day's game collection is read from index 1 through Count.
            For b = 1 To ScheduleList.Item(i).Count
                ' And binds tighter than Or, so this reads (Home = iTeam And Visitor > 0) Or
                ' (Visitor = iTeam And Home > 0); a game whose other slot is 0 is skipped.
                If ScheduleList.Item(i).Item(b).Home = iTeam And ScheduleList.Item(i).Item(b).Visitor > 0 Or ScheduleList.Item(i).Item(b).Visitor = iTeam And ScheduleList.Item(i).Item(b).Home > 0 Then

                    ' A home score above zero marks the game as played; otherwise the Else branch
                    ' shows a pending marker.
                    If ScheduleList.Item(i).Item(b).HomeScore > 0 Then
                        ' At home the opponent's name is uppercased with no prefix; away it keeps
                        ' its case and gets "@ ". The link joins abbreviation and team name, e.g.
                        ' ABC and Owls give ABCOwls_Roster.html.
                        If ScheduleList.Item(i).Item(b).Home = iTeam Then
                            sTeamName = UCase(TeamList.Item(ScheduleList.Item(i).Item(b).Visitor).GetCityName & " " & TeamList.Item(ScheduleList.Item(i).Item(b).Visitor).GetTeamName)
                            ' iTeam1 holds the opponent so the row can show that team's logo.
                            iTeam1 = ScheduleList.Item(i).Item(b).Visitor
                            sTeamName = "<a href=" & TeamList.Item(ScheduleList.Item(i).Item(b).Visitor).GetTeamAbbrev & TeamList.Item(ScheduleList.Item(i).Item(b).Visitor).GetTeamName & "_Roster.html>" & sTeamName & "</a>"
                        Else
                            sTeamName = "@ " & TeamList.Item(ScheduleList.Item(i).Item(b).Home).GetCityName & " " & TeamList.Item(ScheduleList.Item(i).Item(b).Home).GetTeamName
                            iTeam1 = ScheduleList.Item(i).Item(b).Home
                            sTeamName = "<a href=" & TeamList.Item(ScheduleList.Item(i).Item(b).Home).GetTeamAbbrev & TeamList.Item(ScheduleList.Item(i).Item(b).Home).GetTeamName & "_Roster.html>" & sTeamName & "</a>"
                        End If

                        If ScheduleList.Item(i).Item(b).Home = iTeam Then
                            ' Only a strictly higher score counts as a win, so a 100-100 score is
                            ' shown as "L 100-100" and adds a loss.
                            If ScheduleList.Item(i).Item(b).HomeScore > ScheduleList.Item(i).Item(b).VisitorScore Then
                                sResult = "W " & ScheduleList.Item(i).Item(b).HomeScore & "-" & ScheduleList.Item(i).Item(b).VisitorScore
                                intWins += 1
                            Else
                                sResult = "L " & ScheduleList.Item(i).Item(b).HomeScore & "-" & ScheduleList.Item(i).Item(b).VisitorScore
                                intLosses += 1
                            End If
                            ' Each leader cell shows the first initial and last name, linked to
                            ' the player's UniqueID page, followed by the stat, e.g. "J. Smith
                            ' 31".
                            With PlayerList.Item(ScheduleList.Item(i).Item(b).HomeHighPointsPlayer)
                                strHigh = "<a href=" & .GetUniqueID & ".html>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & "</a> " & ScheduleList.Item(i).Item(b).HomeHighPoints
                            End With
                            With PlayerList.Item(ScheduleList.Item(i).Item(b).HomeHighAssistsPlayer)
                                strAssistHigh = "<a href=" & .GetUniqueID & ".html>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & "</a> " & ScheduleList.Item(i).Item(b).HomeHighAssists
                            End With
                            With PlayerList.Item(ScheduleList.Item(i).Item(b).HomeHighReboundsPlayer)
                                strReboundHigh = "<a href=" & .GetUniqueID & ".html>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & "</a> " & ScheduleList.Item(i).Item(b).HomeHighRebounds
                            End With
                        Else
                            ' On the road the team's own score is still listed first, so a 98-95
                            ' road win reads "W 98-95".
                            If ScheduleList.Item(i).Item(b).VisitorScore > ScheduleList.Item(i).Item(b).HomeScore Then
                                sResult = "W " & ScheduleList.Item(i).Item(b).VisitorScore & "-" & ScheduleList.Item(i).Item(b).HomeScore
                                intWins += 1
                            Else
                                sResult = "L " & ScheduleList.Item(i).Item(b).VisitorScore & "-" & ScheduleList.Item(i).Item(b).HomeScore
                                intLosses += 1
                            End If
                            With PlayerList.Item(ScheduleList.Item(i).Item(b).VisitorHighPointsPlayer)
                                strHigh = "<a href=" & .GetUniqueID & ".html>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & "</a> " & ScheduleList.Item(i).Item(b).VisitorHighPoints
                            End With
                            With PlayerList.Item(ScheduleList.Item(i).Item(b).VisitorHighAssistsPlayer)
                                strAssistHigh = "<a href=" & .GetUniqueID & ".html>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & "</a> " & ScheduleList.Item(i).Item(b).VisitorHighAssists
                            End With
                            With PlayerList.Item(ScheduleList.Item(i).Item(b).VisitorHighReboundsPlayer)
                                strReboundHigh = "<a href=" & .GetUniqueID & ".html>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & "</a> " & ScheduleList.Item(i).Item(b).VisitorHighRebounds
                            End With
                        End If
                        ' A value above zero in either side's QOT field appends " OT" to the
                        ' result.
                        If ScheduleList.Item(i).Item(b).HomeQOT > 0 Or ScheduleList.Item(i).Item(b).VisitorQOT > 0 Then
                            sResult = sResult & " OT"
                        End If
                        ' append win-loss record
                        strRecord = intWins & "-" & intLosses
                        ' The finished result text becomes a link to that game's page, Game
                        ' followed by GameNo and .html.
                        sResult = "<a href = Game" & CStr(ScheduleList.Item(i).Item(b).GameNo) & ".html>" & sResult & "</a>"

                    Else
                        ' Pending games default to " - " unless the cross-division rule below
                        ' replaces it.
                        sResult = " - "
                        If ScheduleList.Item(i).Item(b).Home = iTeam Then
                            sTeamName = UCase(TeamList.Item(ScheduleList.Item(i).Item(b).Visitor).GetCityName & " " & TeamList.Item(ScheduleList.Item(i).Item(b).Visitor).GetTeamName)
                            iTeam1 = ScheduleList.Item(i).Item(b).Visitor
                            sTeamName = "<a href=" & TeamList.Item(ScheduleList.Item(i).Item(b).Visitor).GetTeamAbbrev & TeamList.Item(ScheduleList.Item(i).Item(b).Visitor).GetTeamName & "_Roster.html>" & sTeamName & "</a>"
                            ' For a team above 64 facing an opponent from another division, the
                            ' result cell shows the team's EuroGroup, prefixed "#" when EuroComp
                            ' is 1 and "^" otherwise.
                            If iTeam > 64 Then
                                If GetEuroDivision(ScheduleList.Item(i).Item(b).Visitor) <> iDivision Then
                                    If TeamList(iTeam).EuroComp = 1 Then
                                        sResult = "#" & TeamList(iTeam).EuroGroup
                                    Else
                                        sResult = "^" & TeamList(iTeam).EuroGroup
                                    End If
                                End If
                            End If
                        Else
                            sTeamName = "@ " & TeamList.Item(ScheduleList.Item(i).Item(b).Home).GetCityName & " " & TeamList.Item(ScheduleList.Item(i).Item(b).Home).GetTeamName
                            iTeam1 = ScheduleList.Item(i).Item(b).Home
                            sTeamName = "<a href=" & TeamList.Item(ScheduleList.Item(i).Item(b).Home).GetTeamAbbrev & TeamList.Item(ScheduleList.Item(i).Item(b).Home).GetTeamName & "_Roster.html>" & sTeamName & "</a>"
                            ' Same cross-division marker as the home case, using the home team as
                            ' the opponent.
                            If iTeam > 64 Then
                                If GetEuroDivision(ScheduleList.Item(i).Item(b).Home) <> iDivision Then
                                    If TeamList(iTeam).EuroComp = 1 Then
                                        sResult = "#" & TeamList(iTeam).EuroGroup
                                    Else
                                        sResult = "^" & TeamList(iTeam).EuroGroup
                                    End If
                                End If
                            End If
                        End If

                    End If
                    ' One row per matching game; ConvertFullDate is called with False for the date
                    ' cell, and the logo comes from the opponent held in iTeam1.
                    row.Append("<tr><td>" & ConvertFullDate(ScheduleList.Item(i).Item(b).GameDate, False) & "</td>" & "<td><image src='" & strLogoPath & TeamList(iTeam1).GetLogoPath & "' height='20px' width='20px'> " & sTeamName & "</td>" & "<td data-label='Result'>" & sResult & "</td><td>" & strRecord & "</td><td>" & strHigh & "</td><td>" & strAssistHigh & "</td><td>" & strReboundHigh & "</td></tr>")
                End If

            Next b
        Next i
        ' The body is closed in the buffer so the single write below outputs complete table
        ' content.
        row.Append("</tbody>")

        ' The header and every row go out in one write, followed by the closing table tag.
        PrintLine(4, row.ToString)
        PrintLine(4, "</table>")

    End Sub

End Module
