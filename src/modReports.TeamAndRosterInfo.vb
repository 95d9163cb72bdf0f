' Builds HTML fragments for a team page and writes them to file number 4 with PrintLine.
' OutputTeamInfo emits a three-column grid of team details, per-game statistics and a draft-pick
' table. OutputRosterInfo emits a player table followed by a coaching-staff table. Both procedures
' first collect the team's current players, plus up to two two-way players, into a 20-slot array
' and bubble-sort it by position code, so the roster is listed by position. They read the global
' collections TeamList, PlayerList, TeamStatsList, NonPlayerList, InjuryList and League, and file
' number 4 must already be open for output before either is called.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Module modReports

    ''' <summary>
    ''' Writes one HTML grid row for team iTeam: an information column whose labels use the team's
    ''' primary colour, a statistics column of per-game averages, and a draft-pick table spread over
    ''' three seasons. The whole fragment is built in strOutput and written with a single PrintLine
    ''' at the end. iTeam is passed ByRef but is not changed.
    ''' </summary>
    Public Sub OutputTeamInfo(ByRef iTeam As Integer)

        Dim strSaveColor As String
        Dim strFansPct As String
        Dim iGameNum As Integer
        ' Three pairs of arrays hold the draft picks found, one pair per season: sAR for slots
        ' 1-2, obAR for slots 3-4 and saAR for slots 5-6. Each _Round entry stores round 1 or 2
        ' within that season, and each _Owner entry stores the index of the team whose slot
        ' matched. Index 0 is unused, and an owner of 0 marks an empty entry.
        Dim sAR_Round(15) As Integer
        Dim sAR_Owner(15) As Integer
        Dim obAR_Round(15) As Integer
        Dim obAR_Owner(15) As Integer
        Dim saAR_Round(15) As Integer
        Dim saAR_Owner(15) As Integer
        ' Running count of entries for each season pair, using indexes 1 to 3. Each count is also
        ' the index of the last filled entry in its pair.
        Dim iTotalPicks(3) As Integer
        Dim iRound As Integer
        Dim jPick As Integer
        Dim iYear As Integer
        Dim sAffil As String
        Dim z As Integer
        Dim y As Integer
        Dim iTemp As Integer
        Dim iT As Integer

        Dim strFile As String
        Dim iTotal As Integer

        Dim strOutput As String

        ' Slots 1 to 20 hold player IDs, and iSortPos holds each player's position code. Unused
        ' slots keep ID 0 and position 100, so the sort pushes them to the end.
        Dim iPlayers(20) As Integer
        Dim iSortPos(20) As Integer

        'create array of player IDs and positions
        For z = 1 To 20
            iPlayers(z) = 0
            iSortPos(z) = 100
        Next z

        iTotal = TeamList.Item(iTeam).NumPlayers
        For z = 1 To 2
            If TeamList.Item(iTeam).GetTwoWayPlayers(z) > 0 Then
                iTotal = iTotal + 1
            End If
        Next

        ' Current players fill slots 1 to NumPlayers in roster order. A slot whose ID is 0 keeps
        ' the default position 100.
        For z = 1 To TeamList.Item(iTeam).NumPlayers
            iPlayers(z) = TeamList.Item(iTeam).GetCurrentPlayers(z)
            If iPlayers(z) > 0 Then iSortPos(z) = PlayerList.Item(iPlayers(z)).Position
        Next z

        ' Two-way players are placed directly after the regular players, at NumPlayers+1 and
        ' NumPlayers+2. An empty two-way slot leaves its array entry at ID 0 with position 100.
        For z = 1 To 2
            If TeamList.Item(iTeam).GetTwoWayPlayers(z) > 0 Then
                iPlayers(TeamList.Item(iTeam).NumPlayers + z) = TeamList.Item(iTeam).GetTwoWayPlayers(z)
                iSortPos(TeamList.Item(iTeam).NumPlayers + z) = PlayerList.Item(iPlayers(TeamList.Item(iTeam).NumPlayers + z)).Position
            End If
        Next

        'sort by position, each player should be in order of descending ability (from roster file)
        For z = 1 To 20
            ' Bubble sort with 20 passes of 19 adjacent comparisons, ordering by ascending
            ' position code and moving each player ID together with its code. The strict > test
            ' never swaps equal codes, so players who share a position keep their original order.
            ' Example: codes 3, 1, 100 become 1, 3, 100.
            For y = 1 To 19
                If iSortPos(y) > iSortPos(y + 1) Then
                    iTemp = iSortPos(y)
                    iSortPos(y) = iSortPos(y + 1)
                    iSortPos(y + 1) = iTemp
                    iTemp = iPlayers(y)
                    iPlayers(y) = iPlayers(y + 1)
                    iPlayers(y + 1) = iTemp
                End If
            Next
        Next z

        With TeamList.Item(iTeam)
            ' PrimeColor is an OLE colour value. Converting it to a Color and then to HTML gives
            ' the colour string used as the background of every label below.
            strSaveColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))

            strFansPct = ""
            ' Fan support bands: 65 or less is Very Low, up to 75 is Low, up to 85 is Average, up
            ' to 95 is High, and above 95 is Very High. Example: 80 fails the first two tests and
            ' gives Average.
            If .TeamFansPct <= 65 Then
                strFansPct = "Very Low"
            ElseIf .TeamFansPct <= 75 Then
                strFansPct = "Low"
            ElseIf .TeamFansPct <= 85 Then
                strFansPct = "Average"
            ElseIf .TeamFansPct <= 95 Then
                strFansPct = "High"
            ElseIf .TeamFansPct > 95 Then
                strFansPct = "Very High"
            End If

            ' iGameNum is reused here to count matching affiliate teams, so the first match starts
            ' sAffil and each later match is appended.
            iGameNum = 0
            sAffil = ""
            ' A team with ID up to 32 reads its single affiliate directly through AffilID. A team
            ' with ID 33 to 64 has no forward link, so every league team is scanned for one whose
            ' AffilID points back to it, and all matches are joined with vbCrLf. Any other ID
            ' leaves the affiliate empty.
            If .TeamID <= 32 Then
                sAffil = TeamList.Item(.AffilID).GetCityName & " " & TeamList.Item(.AffilID).GetTeamName
            ElseIf .TeamID <= 64 Then
                'have to search for the affil
                For z = 1 To League.NumTeams
                    If TeamList.Item(z).AffilID = .TeamID Then
                        iGameNum = iGameNum + 1

                        If iGameNum = 1 Then
                            sAffil = TeamList.Item(z).GetCityName & " " & TeamList.Item(z).GetTeamName
                        Else
                            sAffil = sAffil & vbCrLf & TeamList.Item(z).GetCityName & " " & TeamList.Item(z).GetTeamName
                        End If
                    End If
                Next z
            End If

            strOutput = ""
            ' This assignment replaces the empty string set just before it. The grid has two 5%
            ' spacer columns around three 30% content columns.
            strOutput = "<div class='ui five column grid'>"
            strOutput = strOutput & "<div class='ui column' style='width:5%'>"
            strOutput = strOutput & "</div>"
            strOutput = strOutput & "<div class='ui column' style='width:30%'>"
            strOutput = strOutput & "<h5 class='ui header'><i class='info circle icon'></i><div class='content'>Team Information</div></h5>"
            strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>City</div>"
            strOutput = strOutput & .GetCityName & "<br /><br />"
            strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Team Name</div>"
            strOutput = strOutput & .GetTeamName & "<br /><br />"
            strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Arena Built</div>"
            strOutput = strOutput & CStr(.YearBuilt) & "<br /><br />"
            strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Arena Name</div>"
            strOutput = strOutput & .GetArena & "<br /><br />"
            strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Affiliate Team</div>"
            strOutput = strOutput & sAffil & "<br /><br />"
            strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Abbreviation</div>"
            strOutput = strOutput & .GetTeamAbbrev & "<br /><br />"
            strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Fan Support</div>"
            strOutput = strOutput & strFansPct & "<br /><br />"
            strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Arena Capacity</div>"
            ' The "0,000" format adds thousands separators and pads to four digits. Example: 18500
            ' prints as 18,500 and 850 prints as 0,850.
            strOutput = strOutput & Format(.Capacity, "0,000")
            strOutput = strOutput & "</div>"
            strOutput = strOutput & "<div class='ui column' style='width:30%'>"
            strOutput = strOutput & "<h5 class='ui header'><i class='chart bar icon'></i><div class='content'>Team Statistics</div></h5>"

            ' Each average divides a season total by GamesPlayed, so the averages are computed
            ' only after at least one game has been played. Otherwise the same labels show fixed
            ' zero strings, so the column layout does not change. Example: 2150 points over 20
            ' games prints 107.5.
            If TeamList.Item(iTeam).GamesPlayed > 0 Then
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Points Per Game</div>"
                strOutput = strOutput & Format((TeamStatsList.Item(iTeam).TeamPoints / TeamList.Item(iTeam).GamesPlayed), "0.0") & "<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Assists Per Game</div>"
                strOutput = strOutput & Format((TeamStatsList.Item(iTeam).TeamAssists / TeamList.Item(iTeam).GamesPlayed), "0.0") & "<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Rebounds Per Game</div>"
                ' Offensive and defensive rebounds are added together before dividing.
                strOutput = strOutput & Format(((TeamStatsList.Item(iTeam).TeamOffRebounds + TeamStatsList.Item(iTeam).TeamDefRebounds) / TeamList.Item(iTeam).GamesPlayed), "0.0") & "<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Blocks Per Game</div>"
                strOutput = strOutput & Format((TeamStatsList.Item(iTeam).TeamBlocks / TeamList.Item(iTeam).GamesPlayed), "0.0") & "<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Steals Per Game</div>"
                strOutput = strOutput & Format((TeamStatsList.Item(iTeam).TeamSteals / TeamList.Item(iTeam).GamesPlayed), "0.0") & "<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Turnovers Per Game</div>"
                strOutput = strOutput & Format((TeamStatsList.Item(iTeam).TeamTurnovers / TeamList.Item(iTeam).GamesPlayed), "0.0") & "<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Field Goal %</div>"

                ' Each shooting percentage is made divided by attempted, shown with three
                ' decimals. Example: 40 of 90 prints 0.444. Zero attempts print .000 instead,
                ' which avoids dividing by zero.
                If TeamStatsList.Item(iTeam).TeamFGA > 0 Then
                    strOutput = strOutput & Format((TeamStatsList.Item(iTeam).TeamFGM / TeamStatsList.Item(iTeam).TeamFGA), "0.000") & "<br /><br />"
                Else
                    strOutput = strOutput & ".000<br /><br />"
                End If
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Three Point %</div>"
                If TeamStatsList.Item(iTeam).TeamFG3PA > 0 Then
                    strOutput = strOutput & Format((TeamStatsList.Item(iTeam).TeamFG3PM / TeamStatsList.Item(iTeam).TeamFG3PA), "0.000") & "<br /><br />"
                Else
                    strOutput = strOutput & ".000<br /><br />"
                End If
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Free Throw %</div>"
                If TeamStatsList.Item(iTeam).TeamFTA > 0 Then
                    strOutput = strOutput & Format((TeamStatsList.Item(iTeam).TeamFTM / TeamStatsList.Item(iTeam).TeamFTA), "0.000") & "<br /><br />"
                Else
                    strOutput = strOutput & ".000<br /><br />"
                End If
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Points Allowed Per Game</div>"
                strOutput = strOutput & Format((TeamStatsList.Item(iTeam).OpponentPoints / TeamList.Item(iTeam).GamesPlayed), "0.0") & "<br /><br />"

            Else
                ' No games played yet, so every statistic is written as a literal zero in the same
                ' format as the computed values.
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Points Per Game</div>"
                strOutput = strOutput & "0.0<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Assists Per Game</div>"
                strOutput = strOutput & "0.0<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Rebounds Per Game</div>"
                strOutput = strOutput & "0.0<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Blocks Per Game</div>"
                strOutput = strOutput & "0.0<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Steals Per Game</div>"
                strOutput = strOutput & "0.0<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Turnovers Per Game</div>"
                strOutput = strOutput & "0.0<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Field Goal %</div>"
                strOutput = strOutput & ".000<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Three Point %</div>"
                strOutput = strOutput & ".000<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Free Throw %</div>"
                strOutput = strOutput & ".000<br /><br />"
                strOutput = strOutput & "<div class='ui black horizontal label' style='background-color:" & strSaveColor & "; color:white'>Points Allowed Per Game</div>"
                strOutput = strOutput & "0.0<br /><br />"
            End If
            strOutput = strOutput & "</div>"
            strOutput = strOutput & "<div class='ui column' style='width:30%'>"
            strOutput = strOutput & "<h5 class='ui header'><i class='hashtag icon'></i><div class='content'>Team Draft Picks</div></h5>"

            ' The draft table has one row per pick entry: the season year, the round within that
            ' season, and the owning team's name.
            strOutput = strOutput & "<table class='ui selectable basic table' style='width:100%;'>"
            strOutput = strOutput & "<thead><tr><th>YEAR</th><th>ROUND</th><th>OWNER</th></tr></thead>"
            strOutput = strOutput & "<tbody>"

            'output format for draft picks
            For iRound = 1 To 6
                For jPick = 1 To League.NumTeams
                    If TeamList.Item(jPick).GetDraftPicks(iRound) = iTeam Then
                        If iRound = 1 Then
                            iTotalPicks(1) = iTotalPicks(1) + 1
                            sAR_Round(iTotalPicks(1)) = 1
                            sAR_Owner(iTotalPicks(1)) = jPick
                        ElseIf iRound = 2 Then
                            iTotalPicks(1) = iTotalPicks(1) + 1
                            sAR_Round(iTotalPicks(1)) = 2
                            sAR_Owner(iTotalPicks(1)) = jPick
                        ElseIf iRound = 3 Then
                            iTotalPicks(2) = iTotalPicks(2) + 1
                            obAR_Round(iTotalPicks(2)) = 1
                            obAR_Owner(iTotalPicks(2)) = jPick
                        ElseIf iRound = 4 Then
                            iTotalPicks(2) = iTotalPicks(2) + 1
                            obAR_Round(iTotalPicks(2)) = 2
                            obAR_Owner(iTotalPicks(2)) = jPick
                        ElseIf iRound = 5 Then
                            iTotalPicks(3) = iTotalPicks(3) + 1
                            saAR_Round(iTotalPicks(3)) = 1
                            saAR_Owner(iTotalPicks(3)) = jPick
                        ElseIf iRound = 6 Then
                            iTotalPicks(3) = iTotalPicks(3) + 1
                            saAR_Round(iTotalPicks(3)) = 2
                            saAR_Owner(iTotalPicks(3)) = jPick
                        End If
                    End If
                Next jPick
            Next iRound

            ' iT sets how far the first listed year is from League.SeasonID. It is 1 in general
            ' and 0 when SeasonID equals 238.
            If League.SeasonID <> 238 Then
                iT = 1
            Else
                iT = 0
            End If

            'output the first round picks owned by showing year, round, and current owner
            For z = 1 To 10
                If sAR_Owner(z) = 0 And obAR_Owner(z) = 0 And saAR_Owner(z) = 0 Then Exit For
                If sAR_Owner(z) > 0 Then 'pick owned by a team
                    iYear = League.SeasonID + iT
                    strOutput = strOutput & "<tr><td>" & iYear & "</td><td>" & sAR_Round(z) & "</td><td>" & TeamList.Item(sAR_Owner(z)).GetTeamName & "</td></tr>"

                Else 'pick does not exist because it was used or already sold
                    iYear = League.SeasonID + iT
                    strOutput = strOutput & "<tr><td>" & iYear & "</td><td>-</td><td>-</td></tr>"
                End If
            Next

            'when i find picks, I add the year, round, and display the team's name
            For z = 1 To 10
                If sAR_Owner(z) = 0 And obAR_Owner(z) = 0 And saAR_Owner(z) = 0 Then Exit For
                If obAR_Owner(z) > 0 Then 'pick owned by a team
                    iYear = League.SeasonID + iT + 1
                    strOutput = strOutput & "<tr><td>" & iYear & "</td><td>" & obAR_Round(z) & "</td><td>" & TeamList.Item(obAR_Owner(z)).GetTeamName & "</td></tr>"

                Else 'pick does not exist because it was used or already sold
                    iYear = League.SeasonID + iT + 1
                    strOutput = strOutput & "<tr><td>" & iYear & "</td><td>-</td><td>-</td></tr>"
                End If
            Next

            'when i find picks, I add the year, round, and display the team's name
            For z = 1 To 10
                If sAR_Owner(z) = 0 And obAR_Owner(z) = 0 And saAR_Owner(z) = 0 Then Exit For

                If saAR_Owner(z) > 0 Then 'pick owned by a team
                    iYear = League.SeasonID + iT + 2
                    strOutput = strOutput & "<tr><td>" & iYear & "</td><td>" & saAR_Round(z) & "</td><td>" & TeamList.Item(saAR_Owner(z)).GetTeamName & "</td></tr>"

                Else 'pick does not exist because it was used or already sold
                    iYear = League.SeasonID + iT + 2
                    strOutput = strOutput & "<tr><td>" & iYear & "</td><td>-</td><td>-</td></tr>"
                End If
            Next

            strOutput = strOutput & "</tbody>"
            strOutput = strOutput & "</table>"
            strOutput = strOutput & "</div>"
            strOutput = strOutput & "<div class='ui column' style='width:5%'>"
            strOutput = strOutput & "</div>"
            strOutput = strOutput & "</div>"

            ' The entire grid is written as a single line to file number 4, which the caller must
            ' already have opened for output.
            PrintLine(4, strOutput)

        End With


    End Sub

    ''' <summary>
    ''' Writes two tables for team iTeam to file 4: the players, sorted by position as in
    ''' OutputTeamInfo, with ratings, contract and mood columns, and then the four coaching slots.
    ''' Each heading and opening table tag is printed directly. The table's header row and body are
    ''' built in a StringBuilder and flushed just before the closing tag.
    ''' </summary>
    Public Sub OutputRosterInfo(ByRef iTeam As Integer)

        'build the roster table
        Dim i As Integer
        Dim strSalary As String
        Dim iExp As Integer
        Dim iPlayerMin As Integer
        Dim iTeamMin As Integer
        Dim iMaxTeams As Integer
        Dim strRatingStars As String
        Dim strPotentialStars As String
        Dim strRecord As String
        Dim iRating As Integer
        Dim iRatingPot As Integer
        Dim strCoachRow As String
        Dim TempStrategy As String
        Dim TempOff As String
        Dim TempDef As String
        Dim TempPot As String
        Dim TempDev As String
        Dim strOutput As New StringBuilder

        Dim strSaveColor As String
        Dim strWin5 As String
        Dim strWin6 As String
        Dim strWin7 As String
        Dim strWin8 As String
        Dim strWin9 As String
        Dim strExtension As String
        Dim strHistoryTeams As String
        Dim iGameNum As Integer
        Dim strHistoryDivision As String

        Dim iPlayers(20) As Integer
        Dim iSortPos(20) As Integer
        Dim strFile As String
        Dim iTotal As Integer
        Dim z As Integer
        Dim y As Integer
        Dim a As String
        Dim g As String
        Dim TempString As String
        Dim iTemp As Integer
        Dim strPlayerName As String
        Dim strOver As String
        Dim strPot As String
        Dim strType As String
        Dim temp As Integer
        Dim num As String
        Dim fourth As String
        Dim third As String
        Dim second As String
        Dim first As String
        Dim four As String
        Dim three As String
        Dim two As String
        Dim one As String

        ' iPlayerMin selects which career-record index is read for coaches: 1 for team IDs up to
        ' 32, and 2 otherwise. It is used only for coach wins, losses, playoffs, titles and
        ' experience.
        If iTeam <= 32 Then
            iPlayerMin = 1
        Else
            iPlayerMin = 2
        End If

        'create array of player IDs and positions
        For z = 1 To 20
            iPlayers(z) = 0
            iSortPos(z) = 100
        Next z

        ' iTotal is the number of regular roster slots plus each filled two-way slot, and it is
        ' the upper bound of the player output loop. Empty slots sort last with code 100, and the
        ' loop also skips any ID of 0.
        iTotal = TeamList.Item(iTeam).NumPlayers
        For z = 1 To 2
            If TeamList.Item(iTeam).GetTwoWayPlayers(z) > 0 Then
                iTotal = iTotal + 1
            End If
        Next

        For z = 1 To TeamList.Item(iTeam).NumPlayers
            iPlayers(z) = TeamList.Item(iTeam).GetCurrentPlayers(z)
            If iPlayers(z) > 0 Then iSortPos(z) = PlayerList.Item(iPlayers(z)).Position
        Next z

        For z = 1 To 2
            If TeamList.Item(iTeam).GetTwoWayPlayers(z) > 0 Then
                iPlayers(TeamList.Item(iTeam).NumPlayers + z) = TeamList.Item(iTeam).GetTwoWayPlayers(z)
                iSortPos(TeamList.Item(iTeam).NumPlayers + z) = PlayerList.Item(iPlayers(TeamList.Item(iTeam).NumPlayers + z)).Position
            End If
        Next

        'sort by position, each player should be in order of descending ability (from roster file)
        For z = 1 To 20
            For y = 1 To 19
                If iSortPos(y) > iSortPos(y + 1) Then
                    iTemp = iSortPos(y)
                    iSortPos(y) = iSortPos(y + 1)
                    iSortPos(y + 1) = iTemp
                    iTemp = iPlayers(y)
                    iPlayers(y) = iPlayers(y + 1)
                    iPlayers(y + 1) = iTemp
                End If
            Next y
        Next z

        ' The heading and opening table tag go straight to the file. The header row and body rows
        ' are buffered and written together later.
        PrintLine(4, "<h5 class='ui header'><i class='basketball ball icon'></i><div class='content'>Players</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        strOutput.Append("<thead><tr><th>NUM</th><th>POS</th><th>PLAYER</th><th>HT</th><th>WT</th><th>AGE</th><th>EXP</th><th>FROM</th><th>COLLEGE</th><th>SALARY</th><th>FAYR</th><th>MOOD</th><th>OVERALL</th><th>POTENTIAL</th><th>TYPE</th></tr></thead>")
        strOutput.Append("<tbody>")

        For z = 1 To iTotal
            If iPlayers(z) > 0 Then
                With PlayerList.Item(iPlayers(z))
                    'name injured player differently
                    strPlayerName = .GetFirstName & " " & .GetLastName

                    ' Name suffixes are added only for team IDs up to 32: inactive two-way players
                    ' get (2W-DLG), other inactive players get (DLG), and active two-way players
                    ' get (2W). The branch order matters, because the last test does not check
                    ' Inactive again.
                    If iTeam <= 32 And .OnTwoWay And .Inactive Then
                        'This is a affiliate player that is injured or inactive
                        strPlayerName = strPlayerName & " (2W-DLG)"
                    ElseIf iTeam <= 32 And .OnTwoWay = False And .Inactive Then
                        strPlayerName = strPlayerName & " (DLG)"
                    ElseIf iTeam <= 32 And .OnTwoWay Then
                        strPlayerName = strPlayerName & " (2W)"
                    End If

                    ' Experience index 1 is read for players whose TeamID is up to 64, and index 2
                    ' for higher IDs.
                    If .TeamID <= 64 Then
                        iExp = .GetExperience(1)
                    Else
                        iExp = .GetExperience(2)
                    End If

                    ' playerFlag fills the FROM column and playerClass fills the TYPE column.
                    Dim playerFlag As String = GetFlagCode(.PlayerID, 1)
                    Dim playerClass As String = GetTypeCode(.PlayerID, "roster", "#000000")

                    ' An injured player's name gets a tooltip with the injury name, the days
                    ' remaining and a return date equal to League.GameDate plus TimeInjured.
                    ' InjuryCode 2 or lower is labelled PROB, and higher codes are labelled OUT.
                    ' This step runs after the suffix is added, so the suffix ends up inside the
                    ' tooltip div.
                    If .InjuryID > 0 Then
                        If InjuryList.Item(.InjuryID).InjuryCode <= 2 Then
                            strPlayerName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName & " (PROB - " & .TimeInjured & " days until " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right'>" & strPlayerName & " <i class='user injured red icon'></i></div>"
                        Else
                            strPlayerName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName & " (OUT - " & .TimeInjured & " days, return " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right'>" & strPlayerName & " <i class='user injured red icon'></i></div>"
                        End If
                    End If

                    ' A player flagged for the next draft gets another tooltip wrapper around
                    ' whatever the name already contains, including any injury div.
                    If .InNextDraft = True Then
                        strPlayerName = "<div data-tooltip='" & League.GetSaveName(2) & " Select Player' data-position='right'>" & strPlayerName & "  <i class='money check alternate icon'></div>"
                    End If

                    ' A player with no amount in contract year 2 gets a green dollar icon in the
                    ' FAYR column. Any other player gets an empty cell.
                    If .GetContractYear(2) > 0 Then
                        TempString = ""
                    Else
                        TempString = "<i class='dollar sign green icon'></i>"
                    End If
                    ' Mood is set by the lowest of the three attitude values. Any value of 30 or
                    ' less gives the angry icon, any value below 75 gives the neutral icon, and
                    ' only all three at 75 or more gives the smile icon. Example: 80, 60 and 90
                    ' give the yellow meh icon.
                    If .AttitudeC <= 30 Or .AttitudeO <= 30 Or .AttitudeT <= 30 Then
                        a = "<i class='angry red icon'></i>"
                    ElseIf .AttitudeC < 75 Or .AttitudeO < 75 Or .AttitudeT < 75 Then
                        a = "<i class='meh yellow icon'></i>"
                    Else
                        a = "<i class='smile green icon'></i>"
                    End If

                    ' Star ratings are shown only when GetScoring(3) is positive. Otherwise the
                    ' OVERALL and POTENTIAL cells are left empty, but the row still has all 15
                    ' cells, so the columns stay aligned with the header.
                    If .GetScoring(3) > 0 Then
                        iRating = GetRating(.PlayerID)
                        iRatingPot = GetRatingPot(.PlayerID)
                        strRatingStars = GetRatingStarCode(iRating)
                        strPotentialStars = GetRatingStarCode(iRatingPot)


                        ' Each player's name links to a page named by GetUniqueID plus .html. The
                        ' salary is contract year 1 with thousands separators.
                        strOutput.Append("<tr><td>" & .JerseyNum & "</td><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .GetUniqueID & ".html>" & strPlayerName & "</a></td><td>" & .GetDisplayHeight & "</td><td>" & .Weight & " lbs</td><td>" & .Age & "</td><td>" & iExp & "</td><td>" & playerFlag & "</td><td>" & .GetCollege() & "</td><td>$" & Format(.GetContractYear(1), "0,000") & "</td><td>" & TempString & "</td><td>" & a & "</td><td>" & strRatingStars & "</td><td>" & strPotentialStars & "</td><td>" & playerClass & "</td></tr>")
                    Else
                        strOutput.Append("<tr><td>" & .JerseyNum & "</td><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .GetUniqueID & ".html>" & strPlayerName & "</a></td><td>" & .GetDisplayHeight & "</td><td>" & .Weight & " lbs</td><td>" & .Age & "</td><td>" & iExp & "</td><td>" & playerFlag & "</td><td>" & .GetCollege() & "</td><td>$" & Format(.GetContractYear(1), "0,000") & "</td><td>" & TempString & "</td><td>" & a & "</td><td>" & "</td><td>" & "</td><td>" & playerClass & "</td></tr>")
                    End If
                End With
            End If
        Next z

        'close the players table
        strOutput.Append("</tbody>")
        ' The buffered header row and all player rows are written as one line, followed by the
        ' closing table tag.
        PrintLine(4, strOutput.ToString)
        PrintLine(4, "</table>")

        ' A fresh builder starts the coaching table, so the player rows are not written a second
        ' time.
        strOutput = New StringBuilder

        PrintLine(4, "<h5 class='ui header'><i class='clipboard icon'></i><div class='content'>Coaching Staff</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        strOutput.Append("<thead><tr><th>JOB</th><th>COACH</th><th>RECORD</th><th>AGE</th><th>PLAYOFFS</th><th>TITLES</th><th>EXP</th><th>SALARY</th><th>STRAT</th><th>OFF</th><th>DEF</th><th>POT</th><th>DEV</th></tr></thead>")
        strOutput.Append("<tbody>")

        ' Four coaching slots: slot 1 is labelled Head Coach and slots 2 to 4 are labelled Asst.
        ' Coach. A coach ID of 0 prints a Vacant row padded to the same 13 cells.
        For i = 1 To 4
            'lets do the coaches
            If i = 1 Then
                strCoachRow = "Head Coach"
            Else
                strCoachRow = "Asst. Coach"
            End If

            If TeamList.Item(iTeam).GetCoachID(i) > 0 Then
                With NonPlayerList.Item(TeamList.Item(iTeam).GetCoachID(i))
                    ' Only the head coach shows a win-loss record. The percentage is wins divided
                    ' by wins plus losses, formatted as .000. Example: 30-20 gives .600. With no
                    ' wins the percentage is set to .000, which also avoids dividing by zero when
                    ' no games have been coached.
                    If i = 1 Then
                        If .GetWins(iPlayerMin) > 0 Then
                            strWin5 = Format(.GetWins(iPlayerMin) / (.GetWins(iPlayerMin) + .GetLosses(iPlayerMin)), ".000")
                        Else
                            strWin5 = ".000"
                        End If
                        strRecord = CStr(.GetWins(iPlayerMin)) & "-" & CStr(.GetLosses(iPlayerMin)) & " (" & strWin5 & ")"
                    Else
                        strRecord = ""
                    End If


                    ' All five evaluations below map to letter grades with the same cut-offs: 90
                    ' or more is A, 75 or more is B, 55 or more is C, 40 or more is D, and
                    ' anything lower is F. Example: 74 gives C.
                    If .GetStrategy(1) >= 90 Then
                        TempStrategy = "A"
                    ElseIf .GetStrategy(1) >= 75 Then
                        TempStrategy = "B"
                    ElseIf .GetStrategy(1) >= 55 Then
                        TempStrategy = "C"
                    ElseIf .GetStrategy(1) >= 40 Then
                        TempStrategy = "D"
                    Else
                        TempStrategy = "F"
                    End If

                    If .GetEvalOff(1) >= 90 Then
                        TempOff = "A"
                    ElseIf .GetEvalOff(1) >= 75 Then
                        TempOff = "B"
                    ElseIf .GetEvalOff(1) >= 55 Then
                        TempOff = "C"
                    ElseIf .GetEvalOff(1) >= 40 Then
                        TempOff = "D"
                    Else
                        TempOff = "F"
                    End If

                    If .GetEvalDef(1) >= 90 Then
                        TempDef = "A"
                    ElseIf .GetEvalDef(1) >= 75 Then
                        TempDef = "B"
                    ElseIf .GetEvalDef(1) >= 55 Then
                        TempDef = "C"
                    ElseIf .GetEvalDef(1) >= 40 Then
                        TempDef = "D"
                    Else
                        TempDef = "F"
                    End If

                    If .GetEvalPot(1) >= 90 Then
                        TempPot = "A"
                    ElseIf .GetEvalPot(1) >= 75 Then
                        TempPot = "B"
                    ElseIf .GetEvalPot(1) >= 55 Then
                        TempPot = "C"
                    ElseIf .GetEvalPot(1) >= 40 Then
                        TempPot = "D"
                    Else
                        TempPot = "F"
                    End If

                    If .GetDevPlayer(1) >= 90 Then
                        TempDev = "A"
                    ElseIf .GetDevPlayer(1) >= 75 Then
                        TempDev = "B"
                    ElseIf .GetDevPlayer(1) >= 55 Then
                        TempDev = "C"
                    ElseIf .GetDevPlayer(1) >= 40 Then
                        TempDev = "D"
                    Else
                        TempDev = "F"
                    End If

                    ' The salary format contains a literal dollar sign. Example: 1500000 prints as
                    ' $1,500,000.
                    strOutput.Append("<tr><td>" & strCoachRow & "</td><td>" & .GetFirstName & " " & .GetLastName & "</td><td>" & strRecord & "</td><td>" & .Age & "</td><td>" & .GetPlayoffs(iPlayerMin) & "</td><td>" & .GetTitles(iPlayerMin) & "</td><td>" & .GetExperience(iPlayerMin) & "</td><td>" & Format(.GetContractYear(1), "$0,000") & "</td><td>" & TempStrategy & "</td><td>" & TempOff & "</td><td>" & TempDef & "</td><td>" & TempPot & "</td><td>" & TempDev & "</td></tr>")
                End With
            Else
                strOutput.Append("<tr><td>" & strCoachRow & "</td><td><i>Vacant</i></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
            End If
        Next

        strOutput.Append("</tbody>")
        ' The coaching header and rows go out as one line, followed by the closing table tag.
        PrintLine(4, strOutput.ToString)
        PrintLine(4, "</table>")

    End Sub

End Module
