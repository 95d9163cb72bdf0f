' Writes three HTML report sections for one team to the file opened as number 4: an injured-player
' table, a seven-year cut-salary table and a contracts table. The injury and contract sections
' walk the team's roster slots 1 to NumPlayers, skip any slot whose player ID is zero or less, and
' read each player from PlayerList by that ID. File 4 must already be open before any of these
' subs is called, and each section lands in the file in the order the subs are called. The injury
' section gathers its rows in a StringBuilder and writes them with one PrintLine, while the other
' two write line by line.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports System.Text

Partial Module modReports

    ''' <summary>
    ''' iTeam indexes TeamList and is only read, though it is passed ByRef. Only players whose
    ''' InjuryID is above zero get a row, so a team with no injuries still gets the heading, the
    ''' header row and an empty tbody.
    ''' </summary>
    Public Sub OutputInjuries(ByRef iTeam As Integer)
        Dim i As Integer
        ' The header row and all body rows are appended here and written after the loop, so the
        ' table open tag printed before the loop must stay ahead of this buffer in the output.
        Dim sbRows As StringBuilder = New StringBuilder
        PrintLine(4, "<h5 class='ui header'><i class='user injured red icon'></i><div class='content'>Injured Players</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        sbRows.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>INJURY</th><th>DURATION</th></tr></thead>")
        sbRows.Append("<tbody>")
        ' Roster slots are numbered from 1. A slot value of zero or less marks an empty slot and
        ' is skipped before it can be used as a PlayerList key.
        For i = 1 To TeamList.Item(iTeam).NumPlayers
            If TeamList.Item(iTeam).GetCurrentPlayers(i) > 0 Then
            ' The value from GetCurrentPlayers(i) is a player ID and serves as the key into
            ' PlayerList for every field read in this block.
            With PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(i))
                If .InjuryID > 0 Then
                    Dim sPlayerName As String
                    sPlayerName = .GetFirstName & " " & .GetLastName
                    ' Players flagged InNextDraft have their name wrapped in a tooltip div,
                    ' labelled with League.GetSaveName(2) plus " Select Player", and followed by
                    ' an icon. The link built below then encloses that markup.
                    If .InNextDraft Then
                        sPlayerName = "<div data-tooltip='" & League.GetSaveName(2) & " Select Player' data-position='right'>" & sPlayerName & "  <i class='money check alternate icon'></div>"

                    End If

                    ' InjuryCode 2 or lower is shown as probable and any higher code as out. Both
                    ' forms add TimeInjured days to League.GameDate for the date, so with
                    ' TimeInjured 5 a code 2 shows "(PROB - 5 days until …)" and a code 3 shows
                    ' "(OUT - 5 days, return …)", both with the date five days past GameDate.
                    If InjuryList.Item(.InjuryID).InjuryCode <= 2 Then
                        ' The player link points at a page named after GetUniqueID with ".html"
                        ' added, written as an unquoted href attribute.
                        sbRows.Append("<tr><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .GetUniqueID & ".html>" & sPlayerName & "</a></td><td>" & InjuryList.Item(.InjuryID).GetInjuryName & "</td><td>(PROB - " & .TimeInjured & " days until " & ConvertDate(League.GameDate + .TimeInjured) & ") </td></tr>")
                    Else
                        sbRows.Append("<tr><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .GetUniqueID & ".html>" & sPlayerName & "</a></td><td>" & InjuryList.Item(.InjuryID).GetInjuryName & "</td><td>(OUT - " & .TimeInjured & " days, return " & ConvertDate(League.GameDate + .TimeInjured) & ") </td></tr>")

                    End If

                End If
            End With
            End If
        Next i
        ' The tbody is closed inside the buffer, and the table is closed by its own PrintLine
        ' after the buffer is written.
        sbRows.Append("</tbody>")
        PrintLine(4, sbRows.ToString)
        PrintLine(4, "</table>")


    End Sub



    ''' <summary>
    ''' Emits a single fixed table: a header row labelled Year 1 to Year 7 plus Total, then one
    ''' value row. The Total cell shows TotalCutSalary as the team reports it, and nothing here sums
    ''' the seven yearly values.
    ''' </summary>
    Public Sub OutputCutPlayers(ByRef iTeam As Integer)

        PrintLine(4, "  <p><b><font face=""Verdana"" size=""2""><a name=""cut_players""></a>Cut Players</font></b></p>")
        PrintLine(4, "      <TABLE border=0 cellpadding=""2"" cellspacing=""0"" style=""border-collapse: collapse"" bordercolor=""#111111"">")
        PrintLine(4, "        <TR>")
        PrintLine(4, "          <TD align=center width=65 bgColor=#000080>")
        PrintLine(4, "          <FONT color=#FFFFFF")
        PrintLine(4, "            size=1 face=""Verdana""><B>Year 1</B></FONT></TD>")
        PrintLine(4, "          <TD align=center width=65 bgColor=#000080>")
        PrintLine(4, "          <FONT color=#FFFFFF")
        PrintLine(4, "            size=1 face=""Verdana""><B>Year 2</B></FONT></TD>")
        PrintLine(4, "          <TD align=center width=65 bgColor=#000080>")
        PrintLine(4, "          <FONT color=#FFFFFF")
        PrintLine(4, "            size=1 face=""Verdana""><B>Year 3</B></FONT></TD>")
        PrintLine(4, "          <TD align=center width=65 bgColor=#000080>")
        PrintLine(4, "          <FONT color=#FFFFFF")
        PrintLine(4, "            size=1 face=""Verdana""><B>Year 4</B></FONT></TD>")
        PrintLine(4, "          <TD align=center width=65 bgColor=#000080>")
        PrintLine(4, "          <FONT color=#FFFFFF")
        PrintLine(4, "            size=1 face=""Verdana""><B>Year 5</B></FONT></TD>")
        PrintLine(4, "          <TD align=center width=65 bgColor=#000080>")
        PrintLine(4, "          <FONT color=#FFFFFF")
        PrintLine(4, "            size=1 face=""Verdana""><B>Year 6</B></FONT></TD>")
        PrintLine(4, "          <TD align=center width=65 bgColor=#000080>")
        PrintLine(4, "          <FONT color=#FFFFFF")
        PrintLine(4, "            size=1 face=""Verdana""><B>Year 7</B></FONT></TD>")
        PrintLine(4, "          <TD align=center width=75 bgColor=#000080>")
        PrintLine(4, "          <FONT color=#FFFFFF")
        PrintLine(4, "            size=1 face=""Verdana""><B>Total</B></FONT></TD></TR>")
        PrintLine(4, "        <TR>")
        ' The "$0,000" pattern pads to at least four digits with a thousands separator, so 0 shows
        ' as "$0,000", 500 as "$0,500" and 1234567 as "$1,234,567". This differs from the "$#,##0"
        ' pattern in OutputSalary, which would show "$0" and "$500".
        PrintLine(4, "          <TD align=""center""><FONT size=1 face=""Verdana"">" & Format(TeamList.Item(iTeam).GetCutSalary(1), "$0,000") & "</FONT></TD>")
        PrintLine(4, "          <TD align=""center""><FONT size=1 face=""Verdana"">" & Format(TeamList.Item(iTeam).GetCutSalary(2), "$0,000") & "</FONT></TD>")
        PrintLine(4, "          <TD align=""center""><FONT size=1 face=""Verdana"">" & Format(TeamList.Item(iTeam).GetCutSalary(3), "$0,000") & "</FONT></TD>")
        PrintLine(4, "          <TD align=""center""><FONT size=1 face=""Verdana"">" & Format(TeamList.Item(iTeam).GetCutSalary(4), "$0,000") & "</FONT></TD>")
        PrintLine(4, "          <TD align=""center""><FONT size=1 face=""Verdana"">" & Format(TeamList.Item(iTeam).GetCutSalary(5), "$0,000") & "</FONT></TD>")
        PrintLine(4, "          <TD align=""center""><FONT size=1 face=""Verdana"">" & Format(TeamList.Item(iTeam).GetCutSalary(6), "$0,000") & "</FONT></TD>")
        PrintLine(4, "          <TD align=""center""><FONT size=1 face=""Verdana"">" & Format(TeamList.Item(iTeam).GetCutSalary(7), "$0,000") & "</FONT></TD>")
        ' The Total cell, the end of the row and the table close are all written on this one line.
        PrintLine(4, "          <TD align=""center""><FONT size=1 face=""Verdana"">" & Format(TeamList.Item(iTeam).TotalCutSalary, "$0,000") & "</FONT></TD></TR></TABLE>")


    End Sub

    ''' <summary>
    ''' Prints the contracts header, then one row per filled roster slot with the name, free-agent
    ''' year, this and next year's salary, total contract value, Bird years and extension or
    ''' rookie-option eligibility. It ends with the table close.
    ''' </summary>
    Public Sub OutputSalary(ByRef iTeam As Integer)
        Dim i As Integer
        Dim sTempString As String
        PrintLine(4, "<p><b><font face=""Verdana"" size=""2""><a name=""contracts""></a>Contracts</font></b></p>")
        PrintLine(4, "      <TABLE border=0 style=""border-collapse: collapse"" bordercolor=""#111111"" cellpadding=""2"" width=""546"">")
        PrintLine(4, "        <TR>")
        PrintLine(4, "          <TD width=107 bgColor=#000080 valign=""middle"" align=""center"">")
        PrintLine(4, "          <p align=""left""><b>")
        PrintLine(4, "          <font face=""Verdana"" style=""font-size: 7pt"" color=""#FFFFFF"">Player")
        PrintLine(4, "          Name</font></b></TD>")
        PrintLine(4, "          <TD align=center width=40 bgColor=#000080 valign=""middle"">")
        PrintLine(4, "          <b><font face=""Verdana"" style=""font-size: 7pt"" color=""#FFFFFF"">FA Yr</font></b></TD>")
        PrintLine(4, "          <TD align=left width=83 bgColor=#000080 valign=""middle"">")
        PrintLine(4, "          <b><font style=""font-size: 7pt"" face=""Verdana"" color=""#FFFFFF"">This")
        PrintLine(4, "          Year</font></b></TD>")
        PrintLine(4, "          <TD align=left width=81 bgColor=#000080 valign=""middle"">")
        PrintLine(4, "          <b><font face=""Verdana"" style=""font-size: 7pt"" color=""#FFFFFF"">Next")
        PrintLine(4, "          Year</font></b></TD>")
        PrintLine(4, "          <TD align=center width=74 bgColor=#000080 valign=""middle"">")
        PrintLine(4, "          <b><font face=""Verdana"" style=""font-size: 7pt"" color=""#FFFFFF"">")
        PrintLine(4, "          Contract Value</font></b></TD>")
        PrintLine(4, "          <TD align=center width=64 bgColor=#000080 valign=""middle"">")
        PrintLine(4, "          <b><font face=""Verdana"" style=""font-size: 7pt"" color=""#FFFFFF"">Bird</font></b></TD>")
        PrintLine(4, "          <TD align=center width=69 bgColor=#000080 valign=""middle"">")
        PrintLine(4, "          <b><font face=""Verdana"" style=""font-size: 7pt"" color=""#FFFFFF"">")
        PrintLine(4, "          Eligible For</font></b></TD>")
        PrintLine(4, "        </TR>")

        ' Empty slots are skipped with the same test as the injury table, so the number of rows
        ' equals the number of filled slots.
        For i = 1 To TeamList.Item(iTeam).NumPlayers
            If TeamList.Item(iTeam).GetCurrentPlayers(i) > 0 Then
                With PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(i))
                    ' Odd slot indexes get a plain row and even ones a gray row. Shading follows
                    ' the slot index i and not the count of rows printed, so when an empty slot
                    ' lies between two players, both of their rows come out the same shade.
                    If ((i Mod 2) = 1) Then
                        PrintLine(4, "        <TR>")
                        PrintLine(4, "          <TD width=107 valign=""middle"">")
                        PrintLine(4, "          <FONT face=""Verdana"" style=""font-size: 7pt"">" & .GetFirstName & " " & .GetLastName & "</FONT></TD>")
                        PrintLine(4, "          <TD align=middle width=40 valign=""middle"">")
                        ' The FA year is the current SeasonID plus ContractYearsLeft. For example,
                        ' season 10 with 3 years left prints 13.
                        PrintLine(4, "          <font face=""Verdana"" style=""font-size: 7pt"">" & CStr(League.SeasonID + .ContractYearsLeft) & "</font></TD>")
                        PrintLine(4, "          <TD align=left width=83 valign=""middle"">")
                        ' Contract year 1 fills "This Year" and year 2 fills "Next Year". The
                        ' "$#,##0" pattern prints 1250000 as "$1,250,000" and 0 as "$0".
                        PrintLine(4, "          <font face=""Verdana"" style=""font-size: 7pt"">" & Format(.GetContractYear(1), "$#,##0") & "</font></TD>")
                        PrintLine(4, "          <TD align=left width=81 valign=""middle"">")
                        PrintLine(4, "          <font face=""Verdana"" style=""font-size: 7pt"">" & Format(.GetContractYear(2), "$#,##0") & "</font></TD>")
                        PrintLine(4, "          <TD align=left width=74 valign=""middle"">")
                        PrintLine(4, "          <font face=""Verdana"" style=""font-size: 7pt"">" & Format(.ContractValue, "$#,##0") & "</font></TD>")
                        PrintLine(4, "          <TD align=center width=64 valign=""middle"">")
                        PrintLine(4, "          <font face=""Verdana"" style=""font-size: 7pt"">" & CStr(.BirdYears) & "</font></TD>")
                        PrintLine(4, "          <TD align=center width=69 valign=""middle"">")

                        ' The eligibility label depends on two flags. When neither flag is set it
                        ' is a single space, CanBeExtended alone gives "Extension", and
                        ' RookieOptionAvailable alone gives "Rookie Opt.". When both are true, no
                        ' branch matches and the label stays an empty string.
                        sTempString = ""
                        If (.CanBeExtended = False) And (.RookieOptionAvailable = False) Then
                            sTempString = " "
                        ElseIf (.CanBeExtended = True) And (.RookieOptionAvailable = False) Then
                            sTempString = "Extension"
                        ElseIf (.CanBeExtended = False) And (.RookieOptionAvailable = True) Then
                            sTempString = "Rookie Opt."
                        End If

                        PrintLine(4, "          <font face=""Verdana"" style=""font-size: 7pt"">" & sTempString & "</font></TD>")
                        PrintLine(4, "       </TR>")
                    Else
                        ' This branch writes the same seven cells as the odd branch, adding only
                        ' the gray row and cell backgrounds. A column change has to be made in
                        ' both branches, or the two kinds of row will no longer line up under the
                        ' header.
                        PrintLine(4, "       <TR bgColor=#808080>")
                        PrintLine(4, "          <TD width=107 valign=""middle"" bgcolor=""#C0C0C0"">")
                        PrintLine(4, "          <FONT face=""Verdana"" style=""font-size: 7pt"">" & .GetFirstName & " " & .GetLastName & "</FONT></TD>")
                        PrintLine(4, "          <TD align=middle width=40 valign=""middle"" bgcolor=""#C0C0C0"">")
                        PrintLine(4, "          <font face=""Verdana"" style=""font-size: 7pt"">" & CStr(League.SeasonID + .ContractYearsLeft) & "</font></TD>")
                        PrintLine(4, "          <TD align=left width=83 valign=""middle"" bgcolor=""#C0C0C0"">")
                        PrintLine(4, "          <font face=""Verdana"" style=""font-size: 7pt"">" & Format(.GetContractYear(1), "$#,##0") & "</font></TD>")
                        PrintLine(4, "          <TD align=left width=81 valign=""middle"" bgcolor=""#C0C0C0"">")
                        PrintLine(4, "          <font face=""Verdana"" style=""font-size: 7pt"">" & Format(.GetContractYear(2), "$#,##0") & "</font></TD>")
                        PrintLine(4, "          <TD align=left width=74 valign=""middle"" bgcolor=""#C0C0C0"">")
                        PrintLine(4, "          <font face=""Verdana"" style=""font-size: 7pt"">" & Format(.ContractValue, "$#,##0") & "</font></TD>")
                        PrintLine(4, "          <TD align=center width=64 valign=""middle"" bgcolor=""#C0C0C0"">")
                        PrintLine(4, "          <font face=""Verdana"" style=""font-size: 7pt"">" & CStr(.BirdYears) & "</font></TD>")
                        PrintLine(4, "          <TD align=center width=69 valign=""middle"" bgcolor=""#C0C0C0"">")

                        ' This is the same eligibility mapping as in the odd-row branch and must
                        ' be kept in step with it.
                        sTempString = ""
                        If (.CanBeExtended = False) And (.RookieOptionAvailable = False) Then
                            sTempString = " "
                        ElseIf (.CanBeExtended = True) And (.RookieOptionAvailable = False) Then
                            sTempString = "Extension"
                        ElseIf (.CanBeExtended = False) And (.RookieOptionAvailable = True) Then
                            sTempString = "Rookie Opt."
                        End If

                        PrintLine(4, "          <font face=""Verdana"" style=""font-size: 7pt"">" & sTempString & "</font></TD>")
                        PrintLine(4, "       </TR>")
                    End If
                End With
            End If
        Next i

        ' If every slot is empty, the table closed here holds only the header row.
        PrintLine(4, "  </TABLE>")
    End Sub

End Module
