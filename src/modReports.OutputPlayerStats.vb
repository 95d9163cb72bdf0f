' Writes a team's player statistics as four HTML tables (basic, shooting, advanced and
' miscellaneous) to file number 4, which must already be open for output. The roster goes into a
' 1-based slot array, with current players first and then up to two two-way players. That array is
' bubble-sorted by Position so every table lists players in the same order. Each table prints its
' heading and table tag directly, collects the header row and body rows in a StringBuilder, then
' prints them in one call before the closing tag. Per-player figures come from the stats list
' chosen by team number, while team totals for the advanced table come from TeamStatsList.
Imports System.Text

Partial Module modReports

    ''' <summary>
    ''' iTeam is a 1-based key into TeamList and TeamStatsList. It also chooses the per-player stats
    ''' list and whether roster tags appear next to names. The routine only reads it.
    ''' </summary>
    Public Sub OutputPlayerStats(ByRef iTeam As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim tmpString As New StringBuilder
        Dim PlayerDesc As String
        Dim tmpPlayerID As Integer

        ' Scratch arrays reused for every player in the shooting table. Index 1 is two-pointers
        ' overall, 2 to 5 are distance bands and 6 is three-pointers; element 0 is unused.
        Dim PerGameLinear(6) As Double
        Dim PerGameLinearPct(6) As Double
        ' Formatted text for the six attempt shares and the six make rates, filled in the same
        ' index order as the arrays above.
        Dim FGLocAPct(6) As String
        Dim FGLocMPct(6) As String

        Dim iTeamMinutes As Integer
        Dim dPossessions As Double

        Dim EFG_Pct As String
        Dim TS_Pct As String
        Dim sPER As String
        Dim sASTPct As String
        Dim sTOPct As String
        Dim sORBPct As String
        Dim sDRBPct As String
        Dim sTRBPct As String
        Dim sSTLPct As String
        Dim sBLKPct As String
        Dim sUSGPct As String
        Dim BASIC_TO_AST As Double

        Dim OnFloor As Double
        Dim OffFloor As Double
        Dim OnOff As Double

        Dim DrivesStopped As String
        Dim PointsAllowed As String
        Dim TouchTurnoverPct As String
        Dim TouchAssistPct As String


        ' Teams numbered 33 to 64 take their per-player lines from DLeagueStatsList; every other
        ' number uses CurrentStatsList. DummyStatsList is module-level state set here and read by
        ' all four tables.
        If iTeam <= 32 Or iTeam > 64 Then
            DummyStatsList = CurrentStatsList
        Else
            DummyStatsList = DLeagueStatsList
        End If

        ' Index 0 is unused and slots 1 to 20 hold player keys with their Position sort keys.
        ' NumPlayers plus the two-way count must not exceed 20, or the writes below run past the
        ' arrays.
        Dim CheckString(20) As Integer
        Dim SortMe(20) As Integer

        ' Empty slots get player key 0 and sort key 100, so the sort pushes them behind any real
        ' Position below 100.
        For i = 1 To 20
            CheckString(i) = 0
            SortMe(i) = 100
        Next i

        Dim tmpSortMe As Integer
        ' tmpNumPlayers is how many slots the tables scan: the roster size plus one for each
        ' non-zero two-way slot. For example, 15 players and one two-way player give 16.
        Dim tmpNumPlayers As Integer = TeamList.Item(iTeam).NumPlayers

        For i = 1 To 2
            If TeamList.Item(iTeam).GetTwoWayPlayers(i) > 0 Then
                tmpNumPlayers += 1
            End If
        Next i
        ' A roster slot whose player key is 0 keeps sort key 100 and is later skipped by the
        ' CheckString(i) > 0 tests.
        For i = 1 To TeamList.Item(iTeam).NumPlayers
            CheckString(i) = TeamList.Item(iTeam).GetCurrentPlayers(i)
            If CheckString(i) > 0 Then SortMe(i) = PlayerList.Item(CheckString(i)).Position
        Next i
        ' Two-way players are placed right after the roster, at NumPlayers + 1 and NumPlayers + 2.
        ' Each keeps its own slot even when the first two-way slot is empty; the sort below moves
        ' that gap to the end.
        For i = 1 To 2
            If TeamList.Item(iTeam).GetTwoWayPlayers(i) > 0 Then
                CheckString(TeamList.Item(iTeam).NumPlayers + i) = TeamList.Item(iTeam).GetTwoWayPlayers(i)
                SortMe(TeamList.Item(iTeam).NumPlayers + i) = PlayerList.Item(CheckString(TeamList.Item(iTeam).NumPlayers + i)).Position
            End If
        Next i

        ' Bubble sort by ascending Position, swapping the player key along with its sort key so
        ' each pair stays together. Twenty passes cover 20 slots. The strict greater-than keeps
        ' players with equal Position in roster order. Every real player sorts ahead of the 100
        ' markers, so all of them land within the first tmpNumPlayers slots.
        For i = 1 To 20
            For j = 1 To 19
                If SortMe(j) > SortMe(j + 1) Then
                    tmpSortMe = SortMe(j)
                    SortMe(j) = SortMe(j + 1)
                    SortMe(j + 1) = tmpSortMe
                    tmpSortMe = CheckString(j)
                    CheckString(j) = CheckString(j + 1)
                    CheckString(j + 1) = tmpSortMe
                End If
            Next j
        Next i

        ' Only the header row and body rows go through tmpString; the heading and opening table
        ' tag are printed straight away.
        PrintLine(4, "<h5 class='ui header'><div class='content'>Basic Stats</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        tmpString.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>GP</th><th>GS</th><th>MIN</th><th>FGM</th><th>FGA</th><th>FG%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>ORB</th><th>DRB</th><th>TRB</th><th>AST</th><th>STL</th><th>BLK</th><th>TOV</th><th>PF</th><th>PTS</th></tr></thead>")
        tmpString.Append("<tbody>")
        For i = 1 To tmpNumPlayers
            If CheckString(i) > 0 Then
                ' The per-player stats record uses the same key as PlayerList and is read from
                ' whichever list was chosen above.
                With DummyStatsList.Item(CheckString(i))
                    PlayerDesc = PlayerList.Item(CheckString(i)).GetFirstName & " " & PlayerList.Item(CheckString(i)).GetLastName
                    ' Roster tags appear only for team numbers 32 and below, and at most one is
                    ' added. Inactive two-way players get one tag, inactive regular players
                    ' another, and active two-way players a third; active regular players get
                    ' none.
                    If iTeam <= 32 And (PlayerList.Item(CheckString(i)).OnTwoWay And PlayerList.Item(CheckString(i)).Inactive) Then
                        PlayerDesc &= " (2W-DLG)"
                    ElseIf iTeam <= 32 And (Not PlayerList.Item(CheckString(i)).OnTwoWay And PlayerList.Item(CheckString(i)).Inactive) Then
                        PlayerDesc &= " (DLG)"
                    ElseIf iTeam <= 32 And PlayerList.Item(CheckString(i)).OnTwoWay Then
                        PlayerDesc &= " (2W)"
                    End If
                    ' A non-zero injury ID wraps the name in a tooltip div. The tooltip gives the
                    ' injury name, days remaining and the date GameDate plus TimeInjured as
                    ' formatted by ConvertDate. Injury codes 2 and below are labelled PROB, higher
                    ' codes OUT. Here tmpPlayerID holds the injury key, not a player key.
                    If PlayerList.Item(CheckString(i)).InjuryID > 0 Then
                        tmpPlayerID = PlayerList.Item(CheckString(i)).InjuryID
                        If InjuryList.Item(tmpPlayerID).InjuryCode <= 2 Then 'PROBABLE
                            PlayerDesc = "<div data-tooltip='" & InjuryList.Item(tmpPlayerID).GetInjuryName & " (" & "PROB" & " - " & PlayerList.Item(CheckString(i)).TimeInjured & " days until " & ConvertDate(League.GameDate + PlayerList.Item(CheckString(i)).TimeInjured) & ")' data-position='right center'>" & PlayerDesc & " <i class='user injured red icon'></i></div>"
                        Else
                            PlayerDesc = "<div data-tooltip='" & InjuryList.Item(tmpPlayerID).GetInjuryName & " (" & "OUT" & " - " & PlayerList.Item(CheckString(i)).TimeInjured & " days, return " & ConvertDate(League.GameDate + PlayerList.Item(CheckString(i)).TimeInjured) & ")' data-position='right center'>" & PlayerDesc & " <i class='user injured red icon'></i></div>"
                        End If
                    End If
                    ' The draft wrapper is applied after the injury wrapper, so when both apply it
                    ' becomes the outer div. Its tooltip text starts with League.GetSaveName(2).
                    If PlayerList.Item(CheckString(i)).InNextDraft Then
                        PlayerDesc = "<div data-tooltip='" & League.GetSaveName(2) & " Select Player' data-position='right center'>" & PlayerDesc & "  <i class='money check alternate icon'></div>"
                    End If
                    ' G > 0 guards every per-game division in the next line. Players with no games
                    ' get a literal zero row with the same number of columns.
                    If .G > 0 Then
                        ' data-sort carries the numeric Position next to the ConvertPosition
                        ' label, and the name links to a page named by the player's unique ID. MPG
                        ' and the rebound, assist, steal, block, turnover and point rates are read
                        ' already averaged. Field goals, threes, free throws and fouls are divided
                        ' by G here.
                        tmpString.Append("<tr><td data-sort=" & CStr(PlayerList.Item(CheckString(i)).Position) & ">" & ConvertPosition(PlayerList.Item(CheckString(i)).Position) & "</td><td><a href=" & PlayerList.Item(CheckString(i)).GetUniqueID & ".html>" & PlayerDesc & "</a></td><td>" & Format(.G, "0") & "</td><td>" & Format(.GS, "0") & "</td><td>" & Format(.MPG, "0.0") & "</td><td>" & Format(.FGM / .G, "0.0") & "</td><td>" & Format(.FGA / .G, "0.0") & "</td><td>" & Format(.FGPct, ".000") & "</td><td>" & Format(.FG3PM / .G, "0.0") & "</td><td>" & Format(.FG3PA / .G, "0.0") & "</td><td>" & Format(.FG3PPct, ".000") & "</td><td>" & Format(.FTM / .G, "0.0") & "</td><td>" & Format(.FTA / .G, "0.0") & "</td><td>" & Format(.FTPct, ".000") & "</td><td>" & Format(.ORPG, "0.0") & "</td><td>" & Format(.dRPG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.TOPG, "0.0") & "</td><td>" & Format(.Fouls / .G, "0.0") & "</td><td>" & Format(.PPG, "0.0") & "</td></tr>")
                    Else
                        tmpString.Append("<tr><td data-sort=" & CStr(PlayerList.Item(CheckString(i)).Position) & ">" & ConvertPosition(PlayerList.Item(CheckString(i)).Position) & "</td><td><a href=" & PlayerList.Item(CheckString(i)).GetUniqueID & ".html>" & PlayerDesc & "</a></td><td>0</td><td>0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                    End If
                End With
            End If
        Next i

        tmpString.Append("</tbody>")
        ' The header row and all body rows go out in a single PrintLine call.
        PrintLine(4, tmpString.ToString)
        PrintLine(4, "</table>")


        ' Each table needs a fresh StringBuilder; reusing the old one would print the previous
        ' table's rows again.
        tmpString = New StringBuilder
        PrintLine(4, "<h5 class='ui header'><div class='content'>Shooting Stats</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        tmpString.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>2PA</th><th>0-3A</th><th>3-10A</th><th>10-16A</th><th>16-3PA</th><th>3PA</th><th>2P%</th><th>0-3%</th><th>3-10%</th><th>10-16%</th><th>16-3P%</th><th>3P%</th></tr></thead>")
        tmpString.Append("<tbody>")
        ' Same slot order and name-building as the basic table, so rows line up across the tables.
        For i = 1 To tmpNumPlayers
            If CheckString(i) > 0 Then
                With DummyStatsList.Item(CheckString(i))
                    PlayerDesc = PlayerList.Item(CheckString(i)).GetFirstName & " " & PlayerList.Item(CheckString(i)).GetLastName
                    If iTeam <= 32 And (PlayerList.Item(CheckString(i)).OnTwoWay And PlayerList.Item(CheckString(i)).Inactive) Then
                        PlayerDesc &= " (2W-DLG)"
                    ElseIf iTeam <= 32 And (Not PlayerList.Item(CheckString(i)).OnTwoWay And PlayerList.Item(CheckString(i)).Inactive) Then
                        PlayerDesc &= " (DLG)"
                    ElseIf iTeam <= 32 And PlayerList.Item(CheckString(i)).OnTwoWay Then
                        PlayerDesc &= " (2W)"
                    End If
                    If PlayerList.Item(CheckString(i)).InjuryID > 0 Then
                        tmpPlayerID = PlayerList.Item(CheckString(i)).InjuryID
                        If InjuryList.Item(tmpPlayerID).InjuryCode <= 2 Then 'PROBABLE
                            PlayerDesc = "<div data-tooltip='" & InjuryList.Item(tmpPlayerID).GetInjuryName & " (" & "PROB" & " - " & PlayerList.Item(CheckString(i)).TimeInjured & " days until " & ConvertDate(League.GameDate + PlayerList.Item(CheckString(i)).TimeInjured) & ")' data-position='right center'>" & PlayerDesc & " <i class='user injured red icon'></i></div>"
                        Else
                            PlayerDesc = "<div data-tooltip='" & InjuryList.Item(tmpPlayerID).GetInjuryName & " (" & "OUT" & " - " & PlayerList.Item(CheckString(i)).TimeInjured & " days, return " & ConvertDate(League.GameDate + PlayerList.Item(CheckString(i)).TimeInjured) & ")' data-position='right center'>" & PlayerDesc & " <i class='user injured red icon'></i></div>"
                        End If
                    End If
                    If PlayerList.Item(CheckString(i)).InNextDraft Then
                        PlayerDesc = "<div data-tooltip='" & League.GetSaveName(2) & " Select Player' data-position='right center'>" & PlayerDesc & "  <i class='money check alternate icon'></div>"
                    End If
                    ' With no field-goal attempts, every share and make rate below would divide by
                    ' zero, so those players get an all-.000 row instead.
                    If .FGA > 0 Then
                        ' Attempt shares: index 6 is threes over all attempts and index 1 is the
                        ' two-point remainder. Indexes 2 to 4 are the shares of shot-location
                        ' bucket 16, then buckets 12, 13 and 15, then buckets 8 to 11.
                        PerGameLinearPct(6) = .FG3PA / .FGA
                        PerGameLinearPct(1) = 1 - PerGameLinearPct(6)
                        PerGameLinearPct(2) = .GetFGLocA(16) / .FGA
                        PerGameLinearPct(3) = (.GetFGLocA(12) + .GetFGLocA(13) + .GetFGLocA(15)) / .FGA
                        PerGameLinearPct(4) = (.GetFGLocA(8) + .GetFGLocA(9) + .GetFGLocA(10) + .GetFGLocA(11)) / .FGA
                        ' Index 5 is whatever two-point share is left. For example, 100 FGA with
                        ' 30 threes gives .300 and .700. If bucket 16 has 20 attempts, buckets
                        ' 12/13/15 have 15 and buckets 8 to 11 have 10, then index 5 is .700 -
                        ' .200 - .150 - .100 = .250. This share is a remainder, while its make
                        ' rate below uses buckets 6 and 7 directly.
                        PerGameLinearPct(5) = PerGameLinearPct(1) - PerGameLinearPct(2) - PerGameLinearPct(3) - PerGameLinearPct(4)
                        ' Three decimals with no leading zero, so 0.25 prints as .250.
                        For k As Integer = 1 To 6
                            FGLocAPct(k) = Format(PerGameLinearPct(k), ".000")
                        Next k

                        ' Two-point make rate from totals minus threes: 45 makes on 100 attempts,
                        ' with 10 of 30 threes, gives 35 / 70 = .500. Each rate checks its own
                        ' attempt count, so an empty bucket shows .000 instead of dividing by
                        ' zero.
                        If .FGA - .FG3PA > 0 Then
                            PerGameLinear(1) = (.FGM - .FG3PM) / (.FGA - .FG3PA)
                        Else
                            PerGameLinear(1) = 0
                        End If
                        If .GetFGLocA(16) > 0 Then
                            PerGameLinear(2) = .GetFGLocM(16) / .GetFGLocA(16)
                        Else
                            PerGameLinear(2) = 0
                        End If
                        If .GetFGLocA(12) + .GetFGLocA(13) + .GetFGLocA(15) > 0 Then
                            PerGameLinear(3) = (.GetFGLocM(12) + .GetFGLocM(13) + .GetFGLocM(15)) / (.GetFGLocA(12) + .GetFGLocA(13) + .GetFGLocA(15))
                        Else
                            PerGameLinear(3) = 0
                        End If
                        If .GetFGLocA(8) + .GetFGLocA(9) + .GetFGLocA(10) + .GetFGLocA(11) > 0 Then
                            PerGameLinear(4) = (.GetFGLocM(8) + .GetFGLocM(9) + .GetFGLocM(10) + .GetFGLocM(11)) / (.GetFGLocA(8) + .GetFGLocA(9) + .GetFGLocA(10) + .GetFGLocA(11))
                        Else
                            PerGameLinear(4) = 0
                        End If
                        If .GetFGLocA(6) + .GetFGLocA(7) > 0 Then
                            PerGameLinear(5) = (.GetFGLocM(6) + .GetFGLocM(7)) / (.GetFGLocA(6) + .GetFGLocA(7))
                        Else
                            PerGameLinear(5) = 0
                        End If
                        ' The three-point rate is taken from the record's FG3PPct rather than
                        ' recomputed.
                        PerGameLinear(6) = CDbl(.FG3PPct)
                        For k As Integer = 1 To 6
                            FGLocMPct(k) = Format(PerGameLinear(k), ".000")
                        Next k
                        ' The row lists all six attempt shares, then all six make rates, in
                        ' matching index order.
                        tmpString.Append("<tr><td data-sort=" & CStr(PlayerList.Item(CheckString(i)).Position) & ">" & ConvertPosition(PlayerList.Item(CheckString(i)).Position) & "</td><td><a href=" & PlayerList.Item(CheckString(i)).GetUniqueID & ".html>" & PlayerDesc & "</a></td><td>" & FGLocAPct(1) & "</td><td>" & FGLocAPct(2) & "</td><td>" & FGLocAPct(3) & "</td><td>" & FGLocAPct(4) & "</td><td>" & FGLocAPct(5) & "</td><td>" & FGLocAPct(6) & "</td><td>" & FGLocMPct(1) & "</td><td>" & FGLocMPct(2) & "</td><td>" & FGLocMPct(3) & "</td><td>" & FGLocMPct(4) & "</td><td>" & FGLocMPct(5) & "</td><td>" & FGLocMPct(6) & "</td></tr>")
                    Else
                        tmpString.Append("<tr><td data-sort=" & CStr(PlayerList.Item(CheckString(i)).Position) & ">" & ConvertPosition(PlayerList.Item(CheckString(i)).Position) & "</td><td><a href=" & PlayerList.Item(CheckString(i)).GetUniqueID & ".html>" & PlayerDesc & "</a></td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td></tr>")
                    End If
                End With
            End If
        Next i

        tmpString.Append("</tbody>")
        PrintLine(4, tmpString.ToString)
        PrintLine(4, "</table>")

        tmpString = New StringBuilder
        PrintLine(4, "<h5 class='ui header'><div class='content'>Advanced Stats</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        tmpString.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>ON</th><th>OFF</th><th>NET</th><th>PER</th><th>TS%</th><th>EFG%</th><th>ORB%</th><th>DRB%</th><th>TRB%</th><th>AST%</th><th>STL%</th><th>BLK%</th><th>TO%</th><th>A/TO</th><th>USG%</th></tr></thead>")
        tmpString.Append("<tbody>")
        ' Team possessions are worked out once, before the player loop, and every row's STL% uses
        ' that value.
        With TeamStatsList.Item(iTeam)
            dPossessions = 0
            If .TeamG > 0 Then
                ' Averages the opponent's and the team's possession estimates. Each estimate is
                ' FGA + 0.4 × FTA − 1.07 × offensive-rebound rate × missed field goals +
                ' turnovers. A team with no games keeps 0.
                dPossessions = 0.5 * (.OpponentFGA + 0.4 * .OpponentFTA - 1.07 * (.OpponentOffRebounds / (.OpponentOffRebounds + .TeamDefRebounds)) * (.OpponentFGA - .OpponentFGM) + .OpponentTurnovers + (.TeamFGA + 0.4 * .TeamFTA - 1.07 * (.TeamOffRebounds / (.TeamOffRebounds + .OpponentDefRebounds)) * (.TeamFGA - .TeamFGM) + .TeamTurnovers))
            End If
        End With
        For i = 1 To tmpNumPlayers
            If CheckString(i) > 0 Then
                With DummyStatsList.Item(CheckString(i))
                    PlayerDesc = PlayerList.Item(CheckString(i)).GetFirstName & " " & PlayerList.Item(CheckString(i)).GetLastName
                    If iTeam <= 32 And (PlayerList.Item(CheckString(i)).OnTwoWay And PlayerList.Item(CheckString(i)).Inactive) Then
                        PlayerDesc &= " (2W-DLG)"
                    ElseIf iTeam <= 32 And (Not PlayerList.Item(CheckString(i)).OnTwoWay And PlayerList.Item(CheckString(i)).Inactive) Then
                        PlayerDesc &= " (DLG)"
                    ElseIf iTeam <= 32 And PlayerList.Item(CheckString(i)).OnTwoWay Then
                        PlayerDesc &= " (2W)"
                    End If
                    If PlayerList.Item(CheckString(i)).InjuryID > 0 Then
                        tmpPlayerID = PlayerList.Item(CheckString(i)).InjuryID
                        If InjuryList.Item(tmpPlayerID).InjuryCode <= 2 Then 'PROBABLE
                            PlayerDesc = "<div data-tooltip='" & InjuryList.Item(tmpPlayerID).GetInjuryName & " (" & "PROB" & " - " & PlayerList.Item(CheckString(i)).TimeInjured & " days until " & ConvertDate(League.GameDate + PlayerList.Item(CheckString(i)).TimeInjured) & ")' data-position='right center'>" & PlayerDesc & " <i class='user injured red icon'></i></div>"
                        Else
                            PlayerDesc = "<div data-tooltip='" & InjuryList.Item(tmpPlayerID).GetInjuryName & " (" & "OUT" & " - " & PlayerList.Item(CheckString(i)).TimeInjured & " days, return " & ConvertDate(League.GameDate + PlayerList.Item(CheckString(i)).TimeInjured) & ")' data-position='right center'>" & PlayerDesc & " <i class='user injured red icon'></i></div>"
                        End If
                    End If
                    If PlayerList.Item(CheckString(i)).InNextDraft Then
                        PlayerDesc = "<div data-tooltip='" & League.GetSaveName(2) & " Select Player' data-position='right center'>" & PlayerDesc & "  <i class='money check alternate icon'></div>"
                    End If
                    ' Rows for players with games get every rate; the others get a fixed zero row.
                    If .G > 0 Then
                        ' Team minutes are games times 240 (48 minutes for each of 5 players), so
                        ' iTeamMinutes / 5 is the team's game time. For example, 10 games gives
                        ' 2400, and 2400 / 5 = 480.
                        iTeamMinutes = TeamStatsList.Item(iTeam).TeamG * 240
                        ' TS% only needs one of the two attempt types to be non-zero, while EFG%
                        ' needs FGA itself. For example, 40 makes with 10 threes on 90 attempts
                        ' gives an EFG% of (40 + 5) / 90 = .500.
                        If .FGA > 0 Or .FTA > 0 Then
                            If .FGA > 0 Then
                                EFG_Pct = Format((.FGM + (0.5 * .FG3PM)) / .FGA, ".000")
                            Else
                                EFG_Pct = ".000"
                            End If
                            ' Example: 100 points, 80 FGA and 25 FTA give 100 / (2 × (80 + 11)) =
                            ' 100 / 182 = .549.
                            TS_Pct = Format(.Points / (2 * (.FGA + (.FTA * 0.44))), ".000")
                        Else
                            EFG_Pct = ".000"
                            TS_Pct = ".000"
                        End If
                        ' The rate block runs only when the player has some attempt, assist or
                        ' turnover; otherwise every rate and PER show 0.0.
                        If .FGA > 0 Or .FTA > 0 Or .Assists > 0 Or .Turnovers > 0 Then
                            ' Several rates scale by the player's minute share, (iTeamMinutes / 5)
                            ' / Minutes. AST% divides assists by the team field goals made while
                            ' the player was on the floor, estimated as minutes fraction × team
                            ' FGM, minus the player's own makes.
                            sASTPct = Format(100 * .Assists / ((((.Minutes / (iTeamMinutes / 5)) * (TeamStatsList.Item(iTeam).TeamFGM)) - .FGM)), "0.0")
                            ' STL% compares steals with team possessions scaled to the player's
                            ' minutes. BLK% on the next line uses opponent two-point attempts (FGA
                            ' minus 3PA) as its pool.
                            sSTLPct = Format(100 * (.Steals * ((iTeamMinutes / 5))) / (.Minutes * dPossessions), "0.0")
                            sBLKPct = Format(100 * (.Blocks * (iTeamMinutes / 5)) / (.Minutes * (TeamStatsList.Item(iTeam).OpponentFGA - TeamStatsList.Item(iTeam).OpponentFG3PA)), "0.0")
                            ' TO% needs no team data: turnovers over the player's own plays, FGA +
                            ' 0.44 × FTA + turnovers.
                            sTOPct = Format((100 * .Turnovers) / (.FGA + (0.44 * .FTA) + .Turnovers), "0.0")
                            ' Example: 10 team games give 480 after the divide by 5. With 240
                            ' player minutes and 30 offensive rebounds against a pool of 300 (team
                            ' offensive plus opponent defensive rebounds), ORB% is 100 × 30 × 480
                            ' / (240 × 300) = 20.0. DRB% and TRB% use their own pools the same
                            ' way.
                            sORBPct = Format(100 * (.ORebs * (iTeamMinutes / 5)) / (.Minutes * (TeamStatsList.Item(iTeam).TeamOffRebounds + TeamStatsList.Item(iTeam).OpponentDefRebounds)), "0.0")
                            sDRBPct = Format(100 * (.DRebs * (iTeamMinutes / 5)) / (.Minutes * (TeamStatsList.Item(iTeam).TeamDefRebounds + TeamStatsList.Item(iTeam).OpponentOffRebounds)), "0.0")
                            sTRBPct = Format(100 * ((.ORebs + .DRebs) * (iTeamMinutes / 5)) / (.Minutes * (TeamStatsList.Item(iTeam).TeamOffRebounds + TeamStatsList.Item(iTeam).TeamDefRebounds + TeamStatsList.Item(iTeam).OpponentOffRebounds + TeamStatsList.Item(iTeam).OpponentDefRebounds)), "0.0")
                            ' USG% compares the player's plays, FGA + 0.44 × FTA + turnovers, with
                            ' the team's, scaled by the same minute share.
                            sUSGPct = Format(100 * ((.FGA + (0.44 * .FTA) + .Turnovers) * (iTeamMinutes / 5)) / (.Minutes * (TeamStatsList.Item(iTeam).TeamFGA + (0.44 * TeamStatsList.Item(iTeam).TeamFTA) + TeamStatsList.Item(iTeam).TeamTurnovers)), "0.0")

                            ' A/TO falls back to assists per game when there are no turnovers.
                            ' Going through Format and CDbl rounds to one decimal, and CStr later
                            ' prints whole values without a decimal, so 2.0 shows as 2.
                            If .Turnovers > 0 Then
                                BASIC_TO_AST = CDbl(Format(.Assists / .Turnovers, "0.0"))
                            Else
                                BASIC_TO_AST = CDbl(Format(.Assists / .G, "0.0"))
                            End If
                            ' PER is shown only with more than 500 minutes or at least 6.1 minutes
                            ' per game; otherwise the cell reads N/A.
                            If .Minutes > 500 Or (.Minutes / .G) >= 6.1 Then
                                ' A weighted sum of makes, steals, blocks, rebounds and assists,
                                ' minus fouls, missed free throws, missed field goals and
                                ' turnovers, divided by total minutes. No team or league
                                ' adjustment is applied.
                                sPER = Format(((((85.91 * .FGM) + (53.897 * .Steals) + (51.757 * .FG3PM) + 46.845 * .FTM + (39.19 * .Blocks) + (39.19 * .ORebs) + (14.707 * .DRebs) + (34.677 * .Assists)) - (17.174 * .Fouls) - (20.091 * (.FTA - .FTM)) - (39.19 * (.FGA - .FGM))) - (53.897 * .Turnovers)) * (1 / .Minutes), "0.0")
                            Else
                                sPER = "N/A"
                            End If
                        Else
                            ' EFG% and TS% were already set above this branch, so only the
                            ' remaining rates need zero strings here.
                            sASTPct = "0.0"
                            sSTLPct = "0.0"
                            sBLKPct = "0.0"
                            sTOPct = "0.0"
                            sORBPct = "0.0"
                            sDRBPct = "0.0"
                            sTRBPct = "0.0"
                            sPER = "0.0"
                            sUSGPct = "0.0"
                            BASIC_TO_AST = CDbl("0.0")
                        End If

                        ' The /G terms cancel, so this is total OnFloor / Minutes × 48. For
                        ' example, 50 over 300 minutes gives 8.0.
                        OnFloor = .OnFloor / .G / (.Minutes / .G) * 48
                        ' Off-floor value per game, divided by the minutes per game the player
                        ' sat, scaled to 48. For example, 40 over 10 games at 32 minutes per game
                        ' gives 4 / 16 × 48 = 12.0, which makes NET 8.0 − 12.0 = −4.0.
                        OffFloor = .OffFloor / .G / (48 - (.Minutes / .G)) * 48
                        OnOff = OnFloor - OffFloor

                        ' Cells follow the header order: ON, OFF, NET, PER, TS%, EFG%, the three
                        ' rebound rates, AST%, STL%, BLK%, TO%, A/TO and USG%.
                        tmpString.Append("<tr><td data-sort=" & CStr(PlayerList.Item(CheckString(i)).Position) & ">" & ConvertPosition(PlayerList.Item(CheckString(i)).Position) & "</td><td><a href=" & PlayerList.Item(CheckString(i)).GetUniqueID & ".html>" & PlayerDesc & "</a></td><td>" & Format(OnFloor, "0.0") & "</td><td>" & Format(OffFloor, "0.0") & "</td><td>" & Format(OnOff, "0.0") & "</td><td>" & sPER & "</td><td>" & TS_Pct & "</td><td>" & EFG_Pct & "</td><td>" & sORBPct & "</td><td>" & sDRBPct & "</td><td>" & sTRBPct & "</td><td>" & sASTPct & "</td><td>" & sSTLPct & "</td><td>" & sBLKPct & "</td><td>" & sTOPct & "</td><td>" & CStr(BASIC_TO_AST) & "</td><td>" & sUSGPct & "</td></tr>")
                    Else
                        ' Players with no games get literal zeros, with .000 in the two
                        ' shooting-percentage columns.
                        tmpString.Append("<tr><td data-sort=" & CStr(PlayerList.Item(CheckString(i)).Position) & ">" & ConvertPosition(PlayerList.Item(CheckString(i)).Position) & "</td><td><a href=" & PlayerList.Item(CheckString(i)).GetUniqueID & ".html>" & PlayerDesc & "</a></td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                    End If
                End With
            End If
        Next i

        tmpString.Append("</tbody>")
        PrintLine(4, tmpString.ToString)
        PrintLine(4, "</table>")

        tmpString = New StringBuilder
        PrintLine(4, "<h5 class='ui header'><div class='content'>Miscellaneous Stats</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        tmpString.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>DRVS</th><th>DRVF</th><th>STP%</th><th>TOFC</th><th>PTAL</th><th>SHTF</th><th>PA/SF</th><th>TCHS</th><th>TO/TCH</th><th>A/TCH</th><th>CHRG</th><th>TECH</th></tr></thead>")
        tmpString.Append("<tbody>")
        For i = 1 To tmpNumPlayers
            If CheckString(i) > 0 Then
                With DummyStatsList.Item(CheckString(i))
                    PlayerDesc = PlayerList.Item(CheckString(i)).GetFirstName & " " & PlayerList.Item(CheckString(i)).GetLastName
                    If iTeam <= 32 And (PlayerList.Item(CheckString(i)).OnTwoWay And PlayerList.Item(CheckString(i)).Inactive) Then
                        PlayerDesc &= " (2W-DLG)"
                    ElseIf iTeam <= 32 And (Not PlayerList.Item(CheckString(i)).OnTwoWay And PlayerList.Item(CheckString(i)).Inactive) Then
                        PlayerDesc &= " (DLG)"
                    ElseIf iTeam <= 32 And PlayerList.Item(CheckString(i)).OnTwoWay Then
                        PlayerDesc &= " (2W)"
                    End If
                    If PlayerList.Item(CheckString(i)).InjuryID > 0 Then
                        tmpPlayerID = PlayerList.Item(CheckString(i)).InjuryID
                        If InjuryList.Item(tmpPlayerID).InjuryCode <= 2 Then 'PROBABLE
                            PlayerDesc = "<div data-tooltip='" & InjuryList.Item(tmpPlayerID).GetInjuryName & " (" & "PROB" & " - " & PlayerList.Item(CheckString(i)).TimeInjured & " days until " & ConvertDate(League.GameDate + PlayerList.Item(CheckString(i)).TimeInjured) & ")' data-position='right center'>" & PlayerDesc & " <i class='user injured red icon'></i></div>"
                        Else
                            PlayerDesc = "<div data-tooltip='" & InjuryList.Item(tmpPlayerID).GetInjuryName & " (" & "OUT" & " - " & PlayerList.Item(CheckString(i)).TimeInjured & " days, return " & ConvertDate(League.GameDate + PlayerList.Item(CheckString(i)).TimeInjured) & ")' data-position='right center'>" & PlayerDesc & " <i class='user injured red icon'></i></div>"
                        End If
                    End If
                    If PlayerList.Item(CheckString(i)).InNextDraft Then
                        PlayerDesc = "<div data-tooltip='" & League.GetSaveName(2) & " Select Player' data-position='right center'>" & PlayerDesc & "  <i class='money check alternate icon'></div>"
                    End If
                    ' This table is gated on minutes played rather than games.
                    If .Minutes > 0 Then
                        ' Stop rate is drives stopped over drives faced: 12 of 40 gives .300, and
                        ' no drives faced shows .000.
                        If .DrivesFaced > 0 Then
                            DrivesStopped = Format(.DrivesStopped / .DrivesFaced, ".000")
                        Else
                            DrivesStopped = ".000"
                        End If
                        ' Points allowed per shot faced uses two decimals: 45 points on 50 shots
                        ' gives 0.90.
                        If .ShotsFaced > 0 Then
                            PointsAllowed = Format(.PointsAllowed / .ShotsFaced, "0.00")
                        Else
                            PointsAllowed = "0.00"
                        End If
                        ' Turnovers and assists are each divided by touches; with no touches both
                        ' show 0.0.
                        If .Touches > 0 Then
                            TouchTurnoverPct = Format(.Turnovers / .Touches, ".000")
                            TouchAssistPct = Format(.Assists / .Touches, ".000")
                        Else
                            TouchTurnoverPct = "0.0"
                            TouchAssistPct = "0.0"
                        End If
                        ' Counting stats are shown per game, and the four ratios worked out above
                        ' fill the STP%, PA/SF, TO/TCH and A/TCH columns.
                        tmpString.Append("<tr><td data-sort=" & CStr(PlayerList.Item(CheckString(i)).Position) & ">" & ConvertPosition(PlayerList.Item(CheckString(i)).Position) & "</td><td><a href=" & PlayerList.Item(CheckString(i)).GetUniqueID & ".html>" & PlayerDesc & "</a></td><td>" & Format(.DrivesStopped / .G, "0.0") & "</td><td>" & Format(.DrivesFaced / .G, "0.0") & "</td><td>" & DrivesStopped & "</td><td>" & Format(.TOForced / .G, "0.0") & "</td><td>" & Format(.PointsAllowed / .G, "0.0") & "</td><td>" & Format(.ShotsFaced / .G, "0.0") & "</td><td>" & PointsAllowed & "</td><td>" & Format(.Touches / .G, "0.0") & "</td><td>" & TouchTurnoverPct & "</td><td>" & TouchAssistPct & "</td><td>" & Format(.Charges / .G, "0.0") & "</td><td>" & Format(.Techs / .G, "0.0") & "</td></tr>")
                    Else
                        tmpString.Append("<tr><td data-sort=" & CStr(PlayerList.Item(CheckString(i)).Position) & ">" & ConvertPosition(PlayerList.Item(CheckString(i)).Position) & "</td><td><a href=" & PlayerList.Item(CheckString(i)).GetUniqueID & ".html>" & PlayerDesc & "</a></td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                    End If
                End With
            End If
        Next i

        ' Closes the last table; the routine does not close file 4.
        tmpString.Append("</tbody>")
        PrintLine(4, tmpString.ToString)
        PrintLine(4, "</table>")
    End Sub

End Module
