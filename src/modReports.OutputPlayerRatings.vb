' Writes a team's roster section as HTML to file number 4: a ratings table, a contracts table and
' a key that explains the contract tags. OutputPlayerRatings gathers the team's roster and two-way
' player ids and sorts them by position. It then walks that order twice, once for rating rows and
' once for contract rows, and also records the order in CardOrder. The ratings table is built in a
' StringBuilder and the contract section as one string, and each is written with PrintLine, so
' file 4 must already be open. Within one range of game dates, former players who now have no team
' are appended as free-agent rows.
Imports System.Text

Partial Module modReports

#Region "TEAM REPORTS"
    ''' <summary>
    ''' iTeam is read but never assigned here. Every name tag below, and the free-agent block, apply
    ''' only when iTeam is 32 or less.
    ''' </summary>
    Public Sub OutputPlayerRatings(ByRef iTeam As Integer)

        Dim i, j As Integer
        Dim sPlayerName As String
        Dim sStars As String
        Dim sPotentialStars As String
        Dim sb As New StringBuilder
        Dim adjEndur As Integer
        ' new array for player sorting
        Dim iPlayerArray(20) As Integer
        ' The two arrays run in parallel and are indexed 1 to 20, with index 0 unused. A player id
        ' and its position share one index, so the sort can swap them together. The team's roster
        ' plus its two-way players must fit in 20 slots.
        Dim iPositionArray(20) As Integer
        Dim sTemp As String
        Dim xValue As Integer
        Dim iTotalPlayers As Integer
        Dim iTotal As Integer

        ' These arrays are indexed 1 to 5, one per contract year. Salary totals start at zero from
        ' the declaration and add up every contract row. Each contract string is overwritten for
        ' each row.
        Dim iTotalSalary(5) As Integer
        Dim sContractArray(5) As String


        ' An empty slot gets player id 0 and position 100, so the ascending sort below moves empty
        ' slots after any player whose position is lower.
        For i = 1 To 20
            iPlayerArray(i) = 0
            iPositionArray(i) = 100
        Next i

        For i = 1 To 20
            iPlayerArray(i) = 0
            iPositionArray(i) = 100
        Next i

        ' count the roster including two-way players
        iTotalPlayers = TeamList.Item(iTeam).NumPlayers
        ' Each filled two-way slot adds one to the count of rows that both tables print.
        For i = 1 To 2
            If TeamList.Item(iTeam).GetTwoWayPlayers(i) > 0 Then
                iTotalPlayers = iTotalPlayers + 1
            End If
        Next i

        ' add the players to the array
        For i = 1 To TeamList.Item(iTeam).NumPlayers
            ' A zero id leaves the slot's position at 100, so the slot sorts as empty.
            iPlayerArray(i) = TeamList.Item(iTeam).GetCurrentPlayers(i)
            If iPlayerArray(i) > 0 Then iPositionArray(i) = PlayerList.Item(iPlayerArray(i)).Position
        Next i

        ' add the two-way players after the roster
        For i = 1 To 2
            If TeamList.Item(iTeam).GetTwoWayPlayers(i) > 0 Then
                ' Two-way players go to index NumPlayers+1 and NumPlayers+2. If only slot 2 is
                ' filled, say with NumPlayers 13, index 14 stays empty and index 15 is used. The
                ' sort then pushes the empty entry past the filled ones, so the first 14 entries
                ' still hold all the players.
                iPlayerArray(TeamList.Item(iTeam).NumPlayers + i) = TeamList.Item(iTeam).GetTwoWayPlayers(i)
                iPositionArray(TeamList.Item(iTeam).NumPlayers + i) = PlayerList.Item(iPlayerArray(TeamList.Item(iTeam).NumPlayers + i)).Position
            End If
        Next i

        ' order the players
        For i = 1 To 20
            ' This is a bubble sort: 20 passes of adjacent swaps on the 20 slots. It uses a strict
            ' greater-than test, so players with equal positions keep roster order, and two-way
            ' players stay after regular players.
            For j = 1 To 19
                If iPositionArray(j) > iPositionArray(j + 1) Then
                    xValue = iPositionArray(j)
                    iPositionArray(j) = iPositionArray(j + 1)
                    iPositionArray(j + 1) = xValue
                    xValue = iPlayerArray(j)
                    iPlayerArray(j) = iPlayerArray(j + 1)
                    iPlayerArray(j + 1) = xValue
                End If
            Next j
        Next i

        ' output the table header
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        ' The header has 20 columns. Every row appended below must supply the cells in this same
        ' order.
        sb.Append("<thead><tr><th>NUM</th><th>POS</th><th>PLAYER</th><th>FGI</th>" &
            "<th>FGJ</th><th>FT</th><th>SCR</th><th>PAS</th><th>HDL</th><th>ORB</th><th>DRB</th>" &
            "<th>DEF</th><th>BLK</th><th>STL</th><th>DRFL</th><th>DI</th><th>IQ</th><th>EN</th>" &
            "<th>OVERALL</th><th>POTENTIAL</th></tr></thead>")
        sb.Append("<tbody>")

        For i = 1 To iTotalPlayers
            ' Entries that are still empty after the sort are skipped.
            If iPlayerArray(i) > 0 Then
                With PlayerList.Item(iPlayerArray(i))
                    sPlayerName = .GetFirstName & " " & .GetLastName
                    ' Tags are checked in order. An inactive two-way player gets 2W-DLG, another
                    ' inactive player gets DLG, and an active two-way player gets 2W.
                    If iTeam <= 32 And .OnTwoWay = True And .Inactive = True Then
                        sPlayerName = sPlayerName & " (2W-DLG)"
                    ElseIf iTeam <= 32 And .OnTwoWay = False And .Inactive = True Then
                        sPlayerName = sPlayerName & " (DLG)"
                    ElseIf iTeam <= 32 And .OnTwoWay = True Then
                        sPlayerName = sPlayerName & " (2W)"
                    End If

                    ' Injury codes of 2 or less show as PROB, and higher codes show as OUT. Both
                    ' show the day count and the date ConvertDate gives for GameDate plus
                    ' TimeInjured. For example, GameDate 40 and TimeInjured 5 show
                    ' ConvertDate(45).
                    If .InjuryID > 0 Then
                        If InjuryList.Item(.InjuryID).InjuryCode <= 2 Then
                            sPlayerName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName() & " (PROB - " & .TimeInjured & " days until " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right center'>" & sPlayerName & " <i class='user injured red icon'></i></div>"
                        Else
                            sPlayerName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName() & " (OUT - " & .TimeInjured & " days, return " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right center'>" & sPlayerName & " <i class='user injured red icon'></i></div>"
                        End If
                    End If

                    ' This wraps whatever the name has become by now, so an injured draft-eligible
                    ' player ends up with the injury div nested inside this one.
                    If .InNextDraft = True Then
                        sPlayerName = "<div data-tooltip='" & League.GetSaveName(2) & " Select Player' data-position='right center'>" & sPlayerName & "  <i class='money check alternate icon'></div>"
                    End If

                    ' The ratings are filled in only when GetScoring(3) is above zero. Otherwise
                    ' the row falls through to the zero-filled branch below.
                    If .GetScoring(3) > 0 Then
                        If League.RatingMode = 1 Then
                            ' In rating mode 1, endurance becomes half the excess over 80, rounded
                            ' down by Int, with a floor of 1. For example, 90 gives 5, 81 gives
                            ' Int(0.5) = 0 and so becomes 1, and 70 gives -5 and so becomes 1. In
                            ' other modes the raw value is shown.
                            If Int((.Endurance - 80) / 2) > 0 Then
                                adjEndur = Int((.Endurance - 80) / 2)
                            Else
                                adjEndur = 1
                            End If
                        Else
                            adjEndur = .Endurance
                        End If

                        ' The current and potential ratings are turned into star markup by the
                        ' same GetRatingStarCode routine, so both columns render alike.
                        iTotal = GetRating(.PlayerID)
                        Dim iPotential As Integer = GetRatingPot(.PlayerID)

                        sStars = GetRatingStarCode(iTotal)
                        sPotentialStars = GetRatingStarCode(iPotential)

                        ' The cell order matches the header: jersey, position, linked name, the
                        ' two FG displays, the thirteen attribute values from FT to IQ, endurance,
                        ' overall stars and potential stars.
                        sb.Append("<tr><td>" & .JerseyNum & "</td><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .GetUniqueID & ".html>" & sPlayerName & "</a></td><td>" & DisplayFGRating(.PlayerID, "I") & "</td><td>" & DisplayFGRating(.PlayerID, "O") & "</td><td>" & .GetFT(3) & "</td><td>" & .GetScoring(3) & "</td><td>" & .GetPassing(3) & "</td><td>" & .GetHandling(3) & "</td><td>" & .GetOReb(3) & "</td><td>" & .GetDReb(3) & "</td><td>" & .GetDefender(3) & "</td><td>" & .GetBlock(3) & "</td><td>" & .GetSteal(3) & "</td><td>" & .GetDrawFoul(3) & "</td><td>" & .GetDiscipline(3) & "</td><td>" & .GetBballIQ(3) & "</td><td>" & adjEndur & "</td><td>" & sStars & "</td><td>" & sPotentialStars & "</td></tr>")

                    Else
                        adjEndur = 0
                        ' A player without ratings still gets a full-width row. Every rating cell
                        ' shows 0, endurance is set to 0, and both star columns are left blank.
                        sb.Append("<tr><td>" & .JerseyNum & "</td><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .GetUniqueID & ".html>" & sPlayerName & "</a></td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>" & adjEndur & "</td><td>" & "</td><td>" & "</td></tr>")
                    End If

                End With
            End If
        Next i

        sb.Append("</tbody>")
        ' The header line was printed on its own first. The body and the closing tag are written
        ' separately after it.
        PrintLine(4, sb.ToString)
        PrintLine(4, "</table>")

        sTemp = "<br><div class='ui one column grid'>"

        'Player Contracts
        sTemp = sTemp & "<div class='ui column'>"
        sTemp = sTemp & "<h5 class='ui header'><i class='money bill icon'></i><div class='content'>Player Contracts</div></h5>"
        sTemp = sTemp & "<table class='ui selectable basic table' style='width:100%;'>"
        sTemp = sTemp & "<thead><tr><th>POS</th><th>PLAYER</th><th>FA YEAR</th><th>" & League.SeasonID & "</th><th>" & League.SeasonID + 1 & "</th><th>" & League.SeasonID + 2 & "</th><th>" & League.SeasonID + 3 & "</th><th>" & League.SeasonID + 4 & "</th><th>TOTAL VALUE</th><th>BIRD YRS</th></tr></thead>"
        sTemp = sTemp & "<tbody>"

        ' This loop relies on the sort having packed all players into the first iTotalPlayers
        ' slots, so it reads each entry directly.
        For i = 1 To iTotalPlayers
            With PlayerList.Item(iPlayerArray(i))

                ' CardOrder(i) is filled with player ids in the same position order used by both
                ' tables.
                CardOrder(i) = .PlayerID

                sPlayerName = .GetFirstName & " " & .GetLastName

                If iTeam <= 32 And .OnTwoWay = True And .Inactive = True Then
                    sPlayerName = sPlayerName & " (2W-DLG)"
                ElseIf iTeam <= 32 And .OnTwoWay = False And .Inactive = True Then
                    sPlayerName = sPlayerName & " (DLG)"
                ElseIf iTeam <= 32 And .OnTwoWay = True Then
                    sPlayerName = sPlayerName & " (2W)"
                End If

                If .InjuryID > 0 Then
                    If InjuryList.Item(.InjuryID).InjuryCode <= 2 Then
                        sPlayerName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName() & " (PROB - " & .TimeInjured & " days until " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right center'>" & sPlayerName & " <i class='user injured red icon'></i></div>"
                    Else
                        sPlayerName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName() & " (OUT - " & .TimeInjured & " days, return " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right center'>" & sPlayerName & " <i class='user injured red icon'></i></div>"
                    End If
                End If

                If .InNextDraft = True Then
                    sPlayerName = "<div data-tooltip='" & League.GetSaveName(2) & " Select Player' data-position='right center'>" & sPlayerName & "  <i class='money check alternate icon'></div>"
                End If

                ' There are five contract years, with column j labelled SeasonID + j - 1. A year
                ' with no salary shows "-", and every year's amount is added to that year's team
                ' total.
                For j = 1 To 5
                    sContractArray(j) = "-"
                    iTotalSalary(j) = iTotalSalary(j) + .GetContractYear(j)
                    If .GetContractYear(j) > 0 Then
                        sContractArray(j) = "$" & Format(.GetContractYear(j), "0,000")
                        ' Option type 1 is tagged PO, 2 is TO and 3 is ETO.
                        If .GetOptionType(j) > 0 Then
                            If .GetOptionType(j) = 1 Then
                                sContractArray(j) = sContractArray(j) & " <b><i>(PO)</i></b>"
                            ElseIf .GetOptionType(j) = 2 Then
                                sContractArray(j) = sContractArray(j) & " <b><i>(TO)</i></b>"
                            ElseIf .GetOptionType(j) = 3 Then
                                sContractArray(j) = sContractArray(j) & " <b><i>(ETO)</i></b>"
                            End If
                        ' When a year has no option, RO is shown only on the last paid year. That
                        ' is the year whose following year is zero, for a player who cannot be
                        ' extended but has a rookie option available.
                        ElseIf .CanBeExtended = False And .RookieOptionAvailable = True And .GetContractYear(j + 1) = 0 Then
                            sContractArray(j) = sContractArray(j) & " <b><i>(RO)</i></b>"
                        End If
                    End If
                Next j

                ' FA YEAR is ContractYearsLeft plus SeasonID, so 2 years left in season 10 shows
                ' 10 + 2 = 12. The first salary cell carries a data-sort value of the raw amount,
                ' so it sorts by number, not by the formatted text.
                sTemp = sTemp & "<tr><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .GetUniqueID & ".html>" & sPlayerName & "</a></td><td>" & .ContractYearsLeft + League.SeasonID & "</td><td data-sort=" & .GetContractYear(1) & ">" & sContractArray(1) & "</td><td>" & sContractArray(2) & "</td><td>" & sContractArray(3) & "</td><td>" & sContractArray(4) & "</td><td>" & sContractArray(5) & "</td><td>$" & Format(.ContractValue, "0,000") & "</td><td>" & .BirdYears & "</td></tr>"

            End With
        Next i

        ' Free-agent rows and the cut-salary row are shown only for game dates 11 to 46, team ids
        ' up to 32 and finance model 0. This branch prints no total-salary row.
        If League.GameDate >= 11 And League.GameDate <= 46 And iTeam <= 32 And League.FinanceModel = 0 Then
            ' loop through all players to get ufa's and those with 0 team IDs
            For i = 1 To PlayerList.Count
                With PlayerList.Item(i)
                    ' The name and its tags are built for every player in the list. They are used
                    ' only if the team check below matches.
                    sPlayerName = .GetFirstName & " " & .GetLastName

                    If iTeam <= 32 And .OnTwoWay = True And .Inactive = True Then
                        sPlayerName = sPlayerName & " (2W-DLG)"
                    ElseIf iTeam <= 32 And .OnTwoWay = False And .Inactive = True Then
                        sPlayerName = sPlayerName & " (DLG)"
                    ElseIf iTeam <= 32 And .OnTwoWay = True Then
                        sPlayerName = sPlayerName & " (2W)"
                    End If

                    If .InjuryID > 0 Then
                        If InjuryList.Item(.InjuryID).InjuryCode <= 2 Then
                            sPlayerName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName() & " (PROB - " & .TimeInjured & " days until " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right center'>" & sPlayerName & " <i class='user injured red icon'></i></div>"
                        Else
                            sPlayerName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName() & " (OUT - " & .TimeInjured & " days, return " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right center'>" & sPlayerName & " <i class='user injured red icon'></i></div>"
                        End If
                    End If

                    If .InNextDraft = True Then
                        sPlayerName = "<div data-tooltip='" & League.GetSaveName(2) & " Select Player' data-position='right center'>" & sPlayerName & "  <i class='money check alternate icon'></div>"
                    End If

                    ' A player is listed here only when he has no team and his last team is this
                    ' one.
                    If .TeamID = 0 And .LastTeamID = iTeam Then

                        ' A former first-round pick with 4 Bird years and 4 years of experience,
                        ' or a second-round pick with 2 and 2, is tagged RFA if IsRFA is set and
                        ' QO if not. Every other player is tagged UFA.
                        If .TeamID = 0 And .LastTeamID = iTeam And ((.BirdYears = 4 And .GetExperience(1) = 4 And .DraftRound = 1) Or (.BirdYears = 2 And .GetExperience(1) = 2 And .DraftRound = 2)) Then
                            If .IsRFA = True Then
                                sContractArray(1) = "$" & Format(.GetContractYear(1), "0,000") & " <b><i>(RFA)</i></b>"
                            Else
                                sContractArray(1) = "$" & Format(.GetContractYear(1), "0,000") & " <b><i>(QO)</i></b>"
                            End If
                        Else
                            sContractArray(1) = "$" & Format(.GetContractYear(1), "0,000") & " <b><i>(UFA)</i></b>"
                        End If

                        ' Years 2 to 5 must be reset to "-" here, because the array still holds
                        ' the previous row's strings. Free-agent amounts are not added to the
                        ' salary totals.
                        For j = 2 To 5
                            sContractArray(j) = "-"
                        Next j

                        ' Free-agent rows are shaded to set them apart from signed players.
                        sTemp = sTemp & "<tr style='color: #333333; background: #F5F5F5;'><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .GetUniqueID & ".html>" & sPlayerName & "</a></td><td>" & .ContractYearsLeft + League.SeasonID & "</td><td data-sort=" & .GetContractYear(1) & ">" & sContractArray(1) & "</td><td>" & sContractArray(2) & "</td><td>" & sContractArray(3) & "</td><td>" & sContractArray(4) & "</td><td>" & sContractArray(5) & "</td><td>$" & Format(.ContractValue, "0,000") & "</td><td>" & .BirdYears & "</td></tr>"
                    End If

                End With
            Next i

            ' The data-sort values -5 and -10 on the summary rows are below any non-negative
            ' salary, so a sort on that column keeps these rows together at one end.
            sTemp = sTemp & "<tr style='color: #333333; background: #CCCCCC;'><td></td><td>CUT SALARY :</td><td></td><td data-sort=-5>$" & Format(TeamList.Item(iTeam).GetCutSalary(1), "0,000") & "</td><td>$" & Format(TeamList.Item(iTeam).GetCutSalary(2), "0,000") & "</td><td>$" & Format(TeamList.Item(iTeam).GetCutSalary(3), "0,000") & "</td><td>$" & Format(TeamList.Item(iTeam).GetCutSalary(4), "0,000") & "</td><td>$" & Format(TeamList.Item(iTeam).GetCutSalary(5), "0,000") & "</td><td></td><td></td></tr>"

        Else

            sTemp = sTemp & "<tr style='color: #333333; background: #CCCCCC;'><td></td><td>CUT SALARY :</td><td></td><td data-sort=-5>$" & Format(TeamList.Item(iTeam).GetCutSalary(1), "0,000") & "</td><td>$" & Format(TeamList.Item(iTeam).GetCutSalary(2), "0,000") & "</td><td>$" & Format(TeamList.Item(iTeam).GetCutSalary(3), "0,000") & "</td><td>$" & Format(TeamList.Item(iTeam).GetCutSalary(4), "0,000") & "</td><td>$" & Format(TeamList.Item(iTeam).GetCutSalary(5), "0,000") & "</td><td></td><td></td></tr>"

            ' The totals cover only the roster rows built in the contract loop above.
            sTemp = sTemp & "<tr style='color: #333333; background: #999999;'><td></td><td>TOTAL SALARY :</td><td></td><td data-sort=-10>$" & Format(iTotalSalary(1), "0,000") & "</td><td>$" & Format(iTotalSalary(2), "0,000") & "</td><td>$" & Format(iTotalSalary(3), "0,000") & "</td><td>$" & Format(iTotalSalary(4), "0,000") & "</td><td>$" & Format(iTotalSalary(5), "0,000") & "</td><td></td><td></td></tr>"

        End If

        sTemp = sTemp & "</tbody>"
        sTemp = sTemp & "</table>"

        'Add a message explaining the types of contracts.
        sTemp = sTemp & "<div class='ui message'>"
        sTemp = sTemp & "<div class='header'>"
        sTemp = sTemp & "Contracts Key"
        sTemp = sTemp & "</div>"
        sTemp = sTemp & "<b>PO - </b>Player Option - player can choose to forgo final year of contract For free agency<br />"
        sTemp = sTemp & "<b>TO - </b>Team Option - team can decide to keep player For final year of contract or Let go to free agency<br />"
        sTemp = sTemp & "<b>ETO - </b>Early Termination Option - player can terminate contract early<br />"
        sTemp = sTemp & "<b>RFA - </b>Restricted Free Agent - controlling team will have opportunity to match final offer<br />"
        sTemp = sTemp & "<b>QO - </b>Qualified Offer - player is eligible For a qualifying offer to make him a RFA<br />"
        sTemp = sTemp & "<b>UFA - </b>Unrestricted Free Agent - player is free to sign With any team of his choosing<br />"
        sTemp = sTemp & "<b>RO - </b>Rookie Option - 1st round draft picks have options you can pick up for years 3 And 4<br />"
        sTemp = sTemp & "</div>"

        sTemp = sTemp & "</div>"
        sTemp = sTemp & "</div>"

        ' The whole contract section, including the closing grid divs, goes out in a single
        ' PrintLine after the ratings table.
        PrintLine(4, sTemp)

    End Sub

#End Region

End Module
