' Builds the HTML box score for one scheduled game and writes it as a single line to an output
' file that is already open. DoBoxScore reads the home and visitor IDs from ScheduleList, then
' scans every player in PlayerList for a stats entry keyed by the game ID. Each player found is
' filed into a per-team slot array: slots 1 to 5 hold starters and slots 6 to 15 hold the bench,
' which is then ordered by minutes. It then emits a two-column grid with the visitor first and the
' home team second, each with a starters table, a bench table, a totals row and a
' shooting-percentage row. A home ID of 500 or more switches player matching to the summer
' numbering, and either team's ID at 500 or more switches that team's lookup to SummerTeamList,
' offset by 468.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports System.Math
Imports System.IO.Directory
Imports System.IO.Path

Partial Module modReports
    ''' <summary>
    ''' GameDate and intScheduleChosen select the game in ScheduleList, and GameID keys each
    ''' player's clsGameStatsList. The result is not returned; it is written through PrintLine at
    ''' the end.
    ''' </summary>
    Private Sub DoBoxScore(ByRef GameDate As Integer, ByRef GameID As String, ByRef intScheduleChosen As Integer)
        Dim i, j, intTeam1, intTeam2 As Integer
        Dim strTemp As String
        Dim blnIsSummer As Boolean
        ' Each entry holds a PlayerList index, and 0 means the slot is empty. Slots 1 to 5 are
        ' starters and 6 to 15 are bench; index 0 is never used.
        Dim intStarterList(0 To 15) As Integer
        Dim intTeam2StarterList(0 To 15) As Integer
        ' Runs parallel to the bench slots of the starter lists. A value of -1 marks an unused
        ' slot so that it sorts below a player who logged 0 minutes.
        Dim intMinuteList(0 To 15) As Integer
        Dim intTeam2MinuteList(0 To 15) As Integer
        Dim intAtBat, intComp, intTemp As Integer
        Dim blnIsOnList As Boolean
        Dim strName As String
        Dim strPlusMinus As String
        Dim intTeam1FGM As Integer
        Dim intTeam1FGA As Integer
        Dim intTeam1FG3PM As Integer
        Dim intTeam1FG3PA As Integer
        Dim intTeam1FTM As Integer
        Dim intTeam1FTA As Integer
        Dim intTeam1ORebs As Integer
        Dim intTeam1DRebs As Integer
        Dim intTeam1Assists As Integer
        Dim intTeam1Fouls As Integer
        Dim intTeam1Steals As Integer
        Dim intTeam1Turnovers As Integer
        Dim intTeam1Blocks As Integer
        Dim intTeam1Points As Integer
        Dim intTeam2FGM As Integer
        Dim intTeam2FGA As Integer
        Dim intTeam2FG3PM As Integer
        Dim intTeam2FG3PA As Integer
        Dim intTeam2FTM As Integer
        Dim intTeam2FTA As Integer
        Dim intTeam2ORebs As Integer
        Dim intTeam2DRebs As Integer
        Dim intTeam2Assists As Integer
        Dim intTeam2Fouls As Integer
        Dim intTeam2Steals As Integer
        Dim intTeam2Turnovers As Integer
        Dim intTeam2Blocks As Integer
        Dim intTeam2Points As Integer
        Dim strTeam1FGP As String
        Dim strTeam1FG3P As String
        Dim strTeam1FTP As String
        Dim strTeam2FGP As String
        Dim strTeam2FG3P As String
        Dim strTeam2FTP As String

        ' Relative prefix placed before each team's logo path in the img src.
        Dim strBaseDir As String = "images/"

        intTeam1 = ScheduleList(GameDate).Item(intScheduleChosen).Home
        intTeam2 = ScheduleList(GameDate).Item(intScheduleChosen).Visitor

        ' Only the home ID decides which matching branch runs below. Each team's header label
        ' tests its own ID separately.
        If intTeam1 >= 500 Then
            blnIsSummer = True
        Else
            blnIsSummer = False
        End If

        ' Resets slots 1 to 15 for every call; index 0 is left at its default.
        For i = 1 To 15
            intStarterList(i) = 0
            intTeam2StarterList(i) = 0
            intMinuteList(i) = -1
            intTeam2MinuteList(i) = -1
        Next i

        ' Bench insertion cursors start at the first bench slot and advance once per non-starter.
        ' Each team can therefore place at most ten non-starters, because an eleventh would index
        ' slot 16, past the array bound of 15.
        intAtBat = 6
        intComp = 6

        If blnIsSummer = False Then
            ' Regular branch: the stats entry's TeamID is compared directly with the schedule's
            ' home and visitor IDs.
            For i = 1 To PlayerList.Count
                With PlayerList.Item(i)
                    blnIsOnList = False
                    ' This scan only confirms that an entry exists before the keyed Item(GameID)
                    ' lookups below. Setting j to Count lets Next end the loop right after the
                    ' match.
                    For j = 1 To .clsGameStatsList.Count 'Lookup by game ID and see if they have an entry for this game
                        If .clsGameStatsList.Item(j).GetGameID = GameID Then
                            blnIsOnList = True
                            j = .clsGameStatsList.Count 'Jump out of for loop
                        End If
                    Next j
                    If blnIsOnList = True Then 'if the player was not found on the list, do not try to get an entry
                        ' An entry whose team matches neither side of this game is ignored.
                        If .clsGameStatsList.Item(GameID).TeamID = ScheduleList(GameDate).Item(intScheduleChosen).Home Then
                            ' Positions are remapped so the starters table prints in position
                            ' order 4, 3, 5, 1, 2 (slot 1 gets position 4, slot 4 gets position 1,
                            ' and so on). If two players share a position, the one later in
                            ' PlayerList overwrites the earlier one.
                            If .clsGameStatsList.Item(GameID).StartingPosition = 1 Then
                                intStarterList(4) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 2 Then
                                intStarterList(5) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 3 Then
                                intStarterList(2) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 4 Then
                                intStarterList(1) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 5 Then
                                intStarterList(3) = i
                            Else
                                ' Any StartingPosition outside 1 to 5 counts as bench. The minutes
                                ' are stored at the same slot so the sort below can keep each
                                ' player paired with their minutes.
                                intStarterList(intAtBat) = i
                                intMinuteList(intAtBat) = .clsGameStatsList.Item(GameID).Minutes
                                intAtBat += 1
                            End If
                        ' The visitor uses the same remapping, written into the team 2 arrays.
                        ElseIf .clsGameStatsList.Item(GameID).TeamID = ScheduleList(GameDate).Item(intScheduleChosen).Visitor Then
                            If .clsGameStatsList.Item(GameID).StartingPosition = 1 Then
                                intTeam2StarterList(4) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 2 Then
                                intTeam2StarterList(5) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 3 Then
                                intTeam2StarterList(2) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 4 Then
                                intTeam2StarterList(1) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 5 Then
                                intTeam2StarterList(3) = i
                            Else
                                intTeam2StarterList(intComp) = i
                                intTeam2MinuteList(intComp) = .clsGameStatsList.Item(GameID).Minutes
                                intComp += 1
                            End If
                        End If
                    End If
                End With
            Next i
        Else
            ' Summer branch: identical to the regular branch except that team IDs are compared
            ' with the 468 offset applied.
            For i = 1 To PlayerList.Count
                With PlayerList.Item(i)
                    blnIsOnList = False
                    For j = 1 To .clsGameStatsList.Count 'Lookup by game ID and see if they have an entry for this game
                        If .clsGameStatsList.Item(j).GetGameID = GameID Then
                            blnIsOnList = True
                            j = .clsGameStatsList.Count 'Jump out of for loop
                        End If
                    Next j
                    If blnIsOnList = True Then 'if the player was not found on the list, do not try to get an entry
                        ' Summer schedule IDs equal the stats TeamID plus 468. For example, a
                        ' stats TeamID of 40 matches a schedule ID of 508.
                        If .clsGameStatsList.Item(GameID).TeamID + 468 = ScheduleList(GameDate).Item(intScheduleChosen).Home Then
                            If .clsGameStatsList.Item(GameID).StartingPosition = 1 Then
                                intStarterList(4) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 2 Then
                                intStarterList(5) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 3 Then
                                intStarterList(2) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 4 Then
                                intStarterList(1) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 5 Then
                                intStarterList(3) = i
                            Else
                                intStarterList(intAtBat) = i
                                intMinuteList(intAtBat) = .clsGameStatsList.Item(GameID).Minutes
                                intAtBat += 1
                            End If
                        ElseIf .clsGameStatsList.Item(GameID).TeamID + 468 = ScheduleList(GameDate).Item(intScheduleChosen).Visitor Then
                            If .clsGameStatsList.Item(GameID).StartingPosition = 1 Then
                                intTeam2StarterList(4) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 2 Then
                                intTeam2StarterList(5) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 3 Then
                                intTeam2StarterList(2) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 4 Then
                                intTeam2StarterList(1) = i
                            ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 5 Then
                                intTeam2StarterList(3) = i
                            Else
                                intTeam2StarterList(intComp) = i
                                intTeam2MinuteList(intComp) = .clsGameStatsList.Item(GameID).Minutes
                                intComp += 1
                            End If
                        End If
                    End If
                End With
            Next i
        End If

        'Sort the minute list
        For i = 6 To 15
            ' Descending bubble sort over bench slots 6 to 15; ten passes are enough for ten
            ' entries. Each swap moves minutes and player index together. For example, minutes 12,
            ' 30, -1 become 30, 12, -1, so empty slots (player 0) settle at the end and 0-minute
            ' players stay above them.
            For j = 6 To 14
                If intMinuteList(j) < intMinuteList(j + 1) Then
                    intTemp = intMinuteList(j)
                    intMinuteList(j) = intMinuteList(j + 1)
                    intMinuteList(j + 1) = intTemp
                    intTemp = intStarterList(j)
                    intStarterList(j) = intStarterList(j + 1)
                    intStarterList(j + 1) = intTemp
                End If
                ' Both teams are sorted independently within the same passes.
                If intTeam2MinuteList(j) < intTeam2MinuteList(j + 1) Then
                    intTemp = intTeam2MinuteList(j)
                    intTeam2MinuteList(j) = intTeam2MinuteList(j + 1)
                    intTeam2MinuteList(j + 1) = intTemp
                    intTemp = intTeam2StarterList(j)
                    intTeam2StarterList(j) = intTeam2StarterList(j + 1)
                    intTeam2StarterList(j + 1) = intTemp
                End If
            Next j
        Next i

        ' Outer two-column grid. The visitor column is built first and the home column second.
        strTemp = "<div class='ui stackable two column grid'>"
        strTemp += "<div class='column'>"

        ' Below 500 the visitor ID indexes TeamList directly. Otherwise SummerTeamList is indexed
        ' at ID minus 468, so 508 reads entry 40.
        If intTeam2 < 500 Then
            strTemp += "<label><img src=" & strBaseDir & TeamList.Item(intTeam2).GetLogoPath & " width=20px height=20px><b>&nbsp;&nbsp;" & TeamList.Item(intTeam2).GetCityName & " " & TeamList.Item(intTeam2).GetTeamName & "</b><label>"
        Else
            strTemp += "<label><img src=" & strBaseDir & SummerTeamList.Item(intTeam2 - 468).GetLogoPath & " width=20px height=20px><b>&nbsp;&nbsp;" & SummerTeamList.Item(intTeam2 - 468).GetCityName & " " & SummerTeamList.Item(intTeam2 - 468).GetTeamName & "</b><label>"
        End If

        strTemp += "<table class='ui basic selectable table' style='width: 100%;'>"
        strTemp += "<thead><tr align='right'><th><div class='bsleft'>STARTERS</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"
        strTemp += "<tbody>"

        ' Starter rows have no zero check, so every starting position from 1 to 5 is expected to
        ' have been assigned above.
        For i = 1 To 5
            ' The display name is the first initial, a period and a space, then the last name.
            ' Substring(0, 1) needs a first name of at least one character.
            strName = PlayerList.Item(intTeam2StarterList(i)).GetFirstName.Substring(0, 1) & ". " & PlayerList.Item(intTeam2StarterList(i)).GetLastName
            With PlayerList.Item(intTeam2StarterList(i)).clsGameStatsList.Item(GameID)
                ' Zero and positive values get a leading plus, so 0 shows as "+0". A negative
                ' value such as -7 is assigned as-is and converts implicitly to "-7" under Option
                ' Strict Off.
                If .PlusMinus >= 0 Then
                    strPlusMinus = "+" & .PlusMinus
                Else
                    strPlusMinus = .PlusMinus
                End If
                ' The link target comes from the stats entry's PlayerID, not the slot index. In
                ' the REB cell, + binds tighter than &, so ORebs 2 and DRebs 5 print "7", not
                ' "25".
                strTemp += "<tr align='right'><td><div class='bsleft'><a href=" & PlayerList.Item(.PlayerID).GetUniqueID & ".html>" & strName & "</a></div></td><td>" & .Minutes & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FG3PM & "-" & .FG3PA & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & .ORebs + .DRebs & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & strPlusMinus & "</td></tr>"
                ' Starter stats always go into the team totals, whatever their minutes.
                intTeam2FGM = intTeam2FGM + .FGM
                intTeam2FGA = intTeam2FGA + .FGA
                intTeam2FG3PM = intTeam2FG3PM + .FG3PM
                intTeam2FG3PA = intTeam2FG3PA + .FG3PA
                intTeam2FTM = intTeam2FTM + .FTM
                intTeam2FTA = intTeam2FTA + .FTA
                intTeam2ORebs = intTeam2ORebs + .ORebs
                intTeam2DRebs = intTeam2DRebs + .DRebs
                intTeam2Assists = intTeam2Assists + .Assists
                intTeam2Fouls = intTeam2Fouls + .Fouls
                intTeam2Steals = intTeam2Steals + .Steals
                intTeam2Turnovers = intTeam2Turnovers + .Turnovers
                intTeam2Blocks = intTeam2Blocks + .Blocks
                intTeam2Points = intTeam2Points + .Points
            End With
        Next i

        strTemp += "</tbody>"
        strTemp += "</table>"

        strTemp += "<table class='ui basic selectable table' style='width: 100%;'>"
        strTemp += "<thead><tr align='right'><th><div class='bsleft'>BENCH</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"
        strTemp += "<tbody>"

        ' Empty bench slots hold 0 and are skipped; after the sort they sit at the end of the
        ' list.
        For i = 6 To 15
            If intTeam2StarterList(i) > 0 Then
                strName = PlayerList.Item(intTeam2StarterList(i)).GetFirstName.Substring(0, 1) & ". " & PlayerList.Item(intTeam2StarterList(i)).GetLastName
                With PlayerList.Item(intTeam2StarterList(i)).clsGameStatsList.Item(GameID)
                    ' Only positive minutes produce a stat row and add to the totals. Otherwise a
                    ' single cell spanning the 14 stat columns shows the DNP note, and the player
                    ' adds nothing to the totals.
                    If .Minutes > 0 Then
                        If .PlusMinus >= 0 Then
                            strPlusMinus = "+" & .PlusMinus
                        Else
                            strPlusMinus = .PlusMinus
                        End If
                        strTemp += "<tr align='right'><td><div class='bsleft'><a href=" & PlayerList.Item(.PlayerID).GetUniqueID & ".html>" & strName & "</a></div></td><td>" & .Minutes & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FG3PM & "-" & .FG3PA & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & .ORebs + .DRebs & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & strPlusMinus & "</td></tr>"
                        intTeam2FGM = intTeam2FGM + .FGM
                        intTeam2FGA = intTeam2FGA + .FGA
                        intTeam2FG3PM = intTeam2FG3PM + .FG3PM
                        intTeam2FG3PA = intTeam2FG3PA + .FG3PA
                        intTeam2FTM = intTeam2FTM + .FTM
                        intTeam2FTA = intTeam2FTA + .FTA
                        intTeam2ORebs = intTeam2ORebs + .ORebs
                        intTeam2DRebs = intTeam2DRebs + .DRebs
                        intTeam2Assists = intTeam2Assists + .Assists
                        intTeam2Fouls = intTeam2Fouls + .Fouls
                        intTeam2Steals = intTeam2Steals + .Steals
                        intTeam2Turnovers = intTeam2Turnovers + .Turnovers
                        intTeam2Blocks = intTeam2Blocks + .Blocks
                        intTeam2Points = intTeam2Points + .Points
                    Else
                        strTemp = strTemp & "<tr align='center'><td><div class='bsleft'><a href=" & PlayerList.Item(.PlayerID).GetUniqueID & ".html>" & strName & "</a></div></td><td colspan='14'>DNP - Coach's Decision</td></tr>"
                    End If
                End With
            End If
        Next i

        ' Team totals row: the MIN and +/- cells are left blank, and REB is again the numeric sum
        ' of the two rebound totals.
        strTemp = strTemp & "<tr style='font-weight:bold' align='right'><td><div class='bsleft'>TEAM</div></td><td>" & "</td><td>" & intTeam2FGM & "-" & intTeam2FGA & "</td><td>" & intTeam2FG3PM & "-" & intTeam2FG3PA & "</td><td>" & intTeam2FTM & "-" & intTeam2FTA & "</td><td>" & intTeam2ORebs & "</td><td>" & intTeam2DRebs & "</td><td>" & intTeam2ORebs + intTeam2DRebs & "</td><td>" & intTeam2Assists & "</td><td>" & intTeam2Steals & "</td><td>" & intTeam2Blocks & "</td><td>" & intTeam2Turnovers & "</td><td>" & intTeam2Fouls & "</td><td>" & intTeam2Points & "</td><td>" & "</td></tr>"

        ' Dividing with / yields a Double, so 0 of 0 would give NaN; zero attempts show "-"
        ' instead.
        If intTeam2FGA = 0 Then
            strTeam2FGP = "-"
        Else
            ' For example, 38 of 80 gives 47.5 and shows "47.5%". The "00.0" pattern forces two
            ' integer digits, so 5 of 100 shows "05.0%" and 1 of 3 shows "33.3%".
            strTeam2FGP = Format(intTeam2FGM / intTeam2FGA * 100, "00.0") & "%"
        End If

        If intTeam2FG3PA = 0 Then
            strTeam2FG3P = "-"
        Else
            strTeam2FG3P = Format(intTeam2FG3PM / intTeam2FG3PA * 100, "00.0") & "%"
        End If

        If intTeam2FTA = 0 Then
            strTeam2FTP = "-"
        Else
            strTeam2FTP = Format(intTeam2FTM / intTeam2FTA * 100, "00.0") & "%"
        End If

        ' The percentages row sits under the totals, with FG%, 3PT% and FT% aligned to the FG, 3PT
        ' and FT columns.
        strTemp = strTemp & "<tr style='font-weight:bold' align='right'><td>" & "</td><td>" & "</td><td>" & strTeam2FGP & "</td><td>" & strTeam2FG3P & "</td><td>" & strTeam2FTP & "</td><td colspan='11'>" & "</td></tr>"

        strTemp = strTemp + "</tbody>"
        strTemp = strTemp + "</table>"
        strTemp = strTemp + "</div>" 'end of first column

        ' The home column mirrors the visitor column, using the intStarterList and intMinuteList
        ' arrays and the team 1 totals.
        strTemp = strTemp + "<div class='column'>"
        ' The same TeamList or SummerTeamList rule applies as for the visitor, here tested on the
        ' home ID.
        If intTeam1 < 500 Then
            strTemp += "<label><img src=" & strBaseDir & TeamList.Item(intTeam1).GetLogoPath & " width=20px height=20px><b>&nbsp;&nbsp;" & TeamList.Item(intTeam1).GetCityName & " " & TeamList.Item(intTeam1).GetTeamName & "</b><label>"
        Else
            strTemp += "<label><img src=" & strBaseDir & SummerTeamList.Item(intTeam1 - 468).GetLogoPath & " width=20px height=20px><b>&nbsp;&nbsp;" & SummerTeamList.Item(intTeam1 - 468).GetCityName & " " & SummerTeamList.Item(intTeam1 - 468).GetTeamName & "</b><label>"
        End If

        strTemp += "<table class='ui basic selectable table' style='width: 100%;'>"
        strTemp += "<thead><tr align='right'><th><div class='bsleft'>STARTERS</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"
        strTemp += "<tbody>"

        ' As with the visitor, slots 1 to 5 are read without a zero check.
        For i = 1 To 5
            strName = PlayerList.Item(intStarterList(i)).GetFirstName.Substring(0, 1) & ". " & PlayerList.Item(intStarterList(i)).GetLastName
            With PlayerList.Item(intStarterList(i)).clsGameStatsList.Item(GameID)
                If .PlusMinus >= 0 Then
                    strPlusMinus = "+" & .PlusMinus
                Else
                    strPlusMinus = .PlusMinus
                End If
                strTemp += "<tr align='right'><td><div class='bsleft'><a href=" & PlayerList.Item(.PlayerID).GetUniqueID & ".html>" & strName & "</a></div></td><td>" & .Minutes & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FG3PM & "-" & .FG3PA & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & .ORebs + .DRebs & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & strPlusMinus & "</td></tr>"
                intTeam1FGM = intTeam1FGM + .FGM
                intTeam1FGA = intTeam1FGA + .FGA
                intTeam1FG3PM = intTeam1FG3PM + .FG3PM
                intTeam1FG3PA = intTeam1FG3PA + .FG3PA
                intTeam1FTM = intTeam1FTM + .FTM
                intTeam1FTA = intTeam1FTA + .FTA
                intTeam1ORebs = intTeam1ORebs + .ORebs
                intTeam1DRebs = intTeam1DRebs + .DRebs
                intTeam1Assists = intTeam1Assists + .Assists
                intTeam1Fouls = intTeam1Fouls + .Fouls
                intTeam1Steals = intTeam1Steals + .Steals
                intTeam1Turnovers = intTeam1Turnovers + .Turnovers
                intTeam1Blocks = intTeam1Blocks + .Blocks
                intTeam1Points = intTeam1Points + .Points
            End With
        Next i

        strTemp += "</tbody>"
        strTemp += "</table>"

        strTemp += " <table class='ui basic selectable table' style='width: 100%;'>"
        strTemp += "<thead><tr align='right'><th><div class='bsleft'>BENCH</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"
        strTemp += "<tbody>"

        ' Home bench rows: empty slots are skipped, and players with no minutes get the DNP row
        ' without adding to the totals.
        For i = 6 To 15
            If intStarterList(i) > 0 Then
                strName = PlayerList.Item(intStarterList(i)).GetFirstName.Substring(0, 1) & ". " & PlayerList.Item(intStarterList(i)).GetLastName
                With PlayerList.Item(intStarterList(i)).clsGameStatsList.Item(GameID)
                    If .Minutes > 0 Then
                        If .PlusMinus >= 0 Then
                            strPlusMinus = "+" & .PlusMinus
                        Else
                            strPlusMinus = .PlusMinus
                        End If
                        strTemp += "<tr align='right'><td><div class='bsleft'><a href=" & PlayerList.Item(.PlayerID).GetUniqueID & ".html>" & strName & "</a></div></td><td>" & .Minutes & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FG3PM & "-" & .FG3PA & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & .ORebs + .DRebs & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & strPlusMinus & "</td></tr>"
                        intTeam1FGM = intTeam1FGM + .FGM
                        intTeam1FGA = intTeam1FGA + .FGA
                        intTeam1FG3PM = intTeam1FG3PM + .FG3PM
                        intTeam1FG3PA = intTeam1FG3PA + .FG3PA
                        intTeam1FTM = intTeam1FTM + .FTM
                        intTeam1FTA = intTeam1FTA + .FTA
                        intTeam1ORebs = intTeam1ORebs + .ORebs
                        intTeam1DRebs = intTeam1DRebs + .DRebs
                        intTeam1Assists = intTeam1Assists + .Assists
                        intTeam1Fouls = intTeam1Fouls + .Fouls
                        intTeam1Steals = intTeam1Steals + .Steals
                        intTeam1Turnovers = intTeam1Turnovers + .Turnovers
                        intTeam1Blocks = intTeam1Blocks + .Blocks
                        intTeam1Points = intTeam1Points + .Points
                    Else
                        strTemp = strTemp & "<tr align='center'><td><div class='bsleft'><a href=" & PlayerList.Item(.PlayerID).GetUniqueID & ".html>" & strName & "</a></div></td><td colspan='14'>DNP - Coach's Decision</td></tr>"
                    End If
                End With
            End If
        Next i

        ' Home totals come only from starters and bench players with positive minutes.
        strTemp = strTemp & "<tr style='font-weight:bold' align='right'><td><div class='bsleft'>TEAM</div></td><td>" & "</td><td>" & intTeam1FGM & "-" & intTeam1FGA & "</td><td>" & intTeam1FG3PM & "-" & intTeam1FG3PA & "</td><td>" & intTeam1FTM & "-" & intTeam1FTA & "</td><td>" & intTeam1ORebs & "</td><td>" & intTeam1DRebs & "</td><td>" & intTeam1ORebs + intTeam1DRebs & "</td><td>" & intTeam1Assists & "</td><td>" & intTeam1Steals & "</td><td>" & intTeam1Blocks & "</td><td>" & intTeam1Turnovers & "</td><td>" & intTeam1Fouls & "</td><td>" & intTeam1Points & "</td><td>" & "</td></tr>"

        ' The same zero-attempt guards and "00.0" formatting apply as in the visitor column.
        If intTeam1FGA = 0 Then
            strTeam1FGP = "-"
        Else
            strTeam1FGP = Format(intTeam1FGM / intTeam1FGA * 100, "00.0") & "%"
        End If

        If intTeam1FG3PA = 0 Then
            strTeam1FG3P = "-"
        Else
            strTeam1FG3P = Format(intTeam1FG3PM / intTeam1FG3PA * 100, "00.0") & "%"
        End If

        If intTeam1FTA = 0 Then
            strTeam1FTP = "-"
        Else
            strTeam1FTP = Format(intTeam1FTM / intTeam1FTA * 100, "00.0") & "%"
        End If

        strTemp = strTemp & "<tr style='font-weight:bold' align='right'><td>" & "</td><td>" & "</td><td>" & strTeam1FGP & "</td><td>" & strTeam1FG3P & "</td><td>" & strTeam1FTP & "</td><td colspan='11'>" & "</td></tr>"

        strTemp = strTemp + "</tbody>"
        strTemp = strTemp + "</table>"
        strTemp = strTemp + "</div>" 'end of second column

        ' Closes the outer grid opened before both columns.
        strTemp = strTemp + "</div>" 'end of new grid

        ' File number 5 must already be open for output when this runs. The whole box score goes
        ' out as one line followed by a line break.
        PrintLine(5, strTemp)
    End Sub
End Module
