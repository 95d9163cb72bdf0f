' Builds the Milestones page. The page shows a fixed background and a header with the loaded
' league's logo, its name and today's date. It also builds five HTML table bodies that list
' players close to a round career total in points, assists, rebounds, steals or blocks. Each
' loadShow function loads the shared lStatTotal and iPID arrays from PlayerList and sorts them
' together in descending order. It then walks fixed milestone steps from the highest down, writing
' a heading row for each step that has players just below it. Each loadShow function clears the
' arrays before filling them, so no call depends on what an earlier one left behind.
Imports RALROLIX.ModGlobals
Imports ElectricUI

Public Class milestones
    Inherits BasePageHandler
    Implements ICustomPageBackground
    ''' <summary>
    ''' Career totals for the stat being built, used from slot 1 in step with iPID. Slot 0 is never
    ''' read or written, and every loadShow function zeroes slots 1 to 2000 before filling it.
    ''' </summary>
    Private lStatTotal(2000) As Long
    ''' <summary>
    ''' Player IDs paired slot for slot with lStatTotal. Every swap in the sort moves both arrays
    ''' together, so the ID in a slot always belongs to the total in that slot.
    ''' </summary>
    Private iPID(2000) As Integer
    ''' <summary>
    ''' Swap temporaries for the bubble sort: lSorted holds a total and iSorted holds an ID during
    ''' each exchange.
    ''' </summary>
    Private lSorted As Long
    Private iSorted As Integer

    ''' <summary>
    ''' Runs before the page content loads. It records this page as the active form in the shared
    ''' global and turns off UseCardOrder.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As Specialized.NameValueCollection)
        sActiveForm = "Milestones"
        UseCardOrder = False
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)
    End Sub

    ''' <summary>
    ''' The centre region shows the loaded league's name, with its logo in front only when the logo
    ''' file exists on disk. The right region gets today's date, and #leagueheading always shows
    ''' league 1's logo and name.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As Specialized.NameValueCollection)
        Dim sMainToolbar As String
        Dim sLeague As String = League.GetLeagueName(League.LeagueLoaded)
        If fileExists(League.GetLogoPath & League.GetLeagueLogoPath(League.LeagueLoaded)) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & "> " & sLeague)
        Else
            webui.setCenterWindowRegion(sLeague)
        End If

        sMainToolbar = ModGlobals.GetToday()
        webui.setRightWindowRegion(sMainToolbar)

        Dim sPFL As String = "<image src='disk://graphics/logos/" & League.GetLeagueLogoPath(1) & "' height='40px' width='40px'>" & _
            "<font style='font-family: Oswald; font-size: 26pt; color:white'>" & League.GetLeagueName(1) & "</font>"
        ModGlobals.g_webUI.html("#leagueheading", sPFL & "", False)
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub

    ''' <summary>
    ''' Always returns the same background image, whatever league is loaded.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns the thead and tbody markup for the points table. Milestones run from 40,000 down to
    ''' 10,000 in steps of 1,000. A player is listed under a milestone only when the career total is
    ''' strictly inside the 500 below it. So 29,700 appears under 30,000 with 300 to go, while
    ''' 29,500 and 30,000 appear under no milestone.
    ''' </summary>
    Function loadShowPoints(ByVal webui As WebUI, ByVal jsonObj As [Object]) As [Object]
        Dim sb As New Text.StringBuilder

        Const sStatTitle As String = "POINTS"
        Dim bAnyShown As Boolean = False
        Dim j As Integer
        Dim bNotFirst As Boolean
        Dim p As clsPlayer

        sb.Append("<thead>" & _
            "<tr>" & _
            "<th style='width:40%'><b>" & sStatTitle & "</b></th>" & _
            "<th style='width:35%'></th>" & _
            "<th style='width:25%'></th>" & _
            "</tr>" & _
            "</thead>")
        sb.Append("<tbody>")

        ' Resets slots 1 to 2000 before loading, because the arrays are shared with the other
        ' loadShow functions.
        For i As Integer = 1 To 2000
            lStatTotal(i) = 0
            iPID(i) = 0
        Next i

        ' Copies each player's ID and career points into the same slot, walking PlayerList from
        ' position 1.
        For i As Integer = 1 To PlayerList.Count
            iPID(i) = PlayerList.Item(i).PlayerID
            lStatTotal(i) = PlayerList.Item(i).CareerPoints
        Next i

        ' Descending bubble sort: Count passes, each comparing neighbours 1 to Count-1 and
        ' swapping when the lower slot holds less. Equal totals keep their order because the test
        ' is strict. For example, totals 5, 9, 7 become 9, 7, 5 after the first pass.
        For i As Integer = 1 To PlayerList.Count
            For j = 1 To PlayerList.Count - 1
                If lStatTotal(j) < lStatTotal(j + 1) Then
                    lSorted = lStatTotal(j)
                    lStatTotal(j) = lStatTotal(j + 1)
                    lStatTotal(j + 1) = lSorted
                    iSorted = iPID(j)
                    iPID(j) = iPID(j + 1)
                    iPID(j + 1) = iSorted
                End If
            Next j
        Next i

        ' After the sort, slot 1 holds the highest total. If it is under 9,500, no player can
        ' reach the lowest window (9,501 to 9,999 for the 10,000 milestone), so the scan is
        ' skipped.
        If lStatTotal(1) < 9500 Then
            sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><i>NONE IN RANGE</i></td><td></td><td></td></tr>")
        Else
            ' Walks milestones from highest to lowest. Within one milestone, players come out in
            ' sorted order, highest total first.
            For i = 40000 To 10000 Step -1000
                bNotFirst = False
                For j = 1 To PlayerList.Count
                    If lStatTotal(j) < i And lStatTotal(j) > i - 500 Then
                        ' bNotFirst makes the milestone heading appear once, above the first
                        ' player found for that step. It is reset for each step, so steps with no
                        ' players get no heading.
                        If bNotFirst = False Then
                            sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><b>" & Format(i, "0,000") & " Points</b></td><td></td><td></td></tr>")
                        End If
                        bNotFirst = True
                        bAnyShown = True
                        p = PlayerList.Item(iPID(j))
                        ' The "to go" figure is the milestone minus the player's total, which the
                        ' window test keeps between 1 and 499. Totals shown here are all above
                        ' 9,500, so the "0,000" pattern never adds a leading zero.
                        sb.Append("<tr><td style='font-size:11px'><a playerID = " & p.PlayerID & " class='player-link'>" & p.GetFirstName & " " & p.GetLastName & "</a></td><td style='font-size:11px'>" & Format(p.CareerPoints, "0,000") & " points</td><td style='font-size:11px'>" & i - p.CareerPoints & " to go</td></tr>")
                        p = Nothing
                    End If
                Next j
            Next i
            ' Reached when the top total is at least 9,500 but nobody sits in any window. Examples
            ' are a leader at exactly 9,500, or at 12,400, which is 600 below 13,000 and past
            ' 12,000.
            If Not bAnyShown Then
                sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><i>NONE IN RANGE</i></td><td></td><td></td></tr>")
            End If
        End If

        sb.Append("</tbody>")
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Same build as the points table but on career assists, with milestones from 16,000 down to
    ''' 2,000 in steps of 1,000 and the same 500-wide window. For example, 7,850 assists is listed
    ''' under 8,000 with 150 to go.
    ''' </summary>
    Function loadShowAssists(ByVal webui As WebUI, ByVal jsonObj As [Object]) As [Object]
        Dim sb As New Text.StringBuilder

        Const sStatTitle As String = "ASSISTS"
        Dim bAnyShown As Boolean = False
        Dim j As Integer
        Dim bNotFirst As Boolean
        Dim p As clsPlayer

        sb.Append("<thead>" & _
            "<tr>" & _
            "<th style='width:40%'><b>" & sStatTitle & "</b></th>" & _
            "<th style='width:35%'></th>" & _
            "<th style='width:25%'></th>" & _
            "</tr>" & _
            "</thead>")
        sb.Append("<tbody>")

        For i As Integer = 1 To 2000
            lStatTotal(i) = 0
            iPID(i) = 0
        Next i

        For i As Integer = 1 To PlayerList.Count
            iPID(i) = PlayerList.Item(i).PlayerID
            lStatTotal(i) = PlayerList.Item(i).CareerAssists
        Next i

        ' Same parallel descending sort, keeping each assist total paired with its player ID.
        For i As Integer = 1 To PlayerList.Count
            For j = 1 To PlayerList.Count - 1
                If lStatTotal(j) < lStatTotal(j + 1) Then
                    lSorted = lStatTotal(j)
                    lStatTotal(j) = lStatTotal(j + 1)
                    lStatTotal(j + 1) = lSorted
                    iSorted = iPID(j)
                    iPID(j) = iPID(j + 1)
                    iPID(j + 1) = iSorted
                End If
            Next j
        Next i

        ' 1,500 is the bottom of the lowest window (1,501 to 1,999 for the 2,000 milestone), so a
        ' smaller leading total cannot match any step.
        If lStatTotal(1) < 1500 Then
            sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><i>NONE IN RANGE</i></td><td></td><td></td></tr>")
        Else
            For i = 16000 To 2000 Step -1000
                bNotFirst = False
                For j = 1 To PlayerList.Count
                    If lStatTotal(j) < i And lStatTotal(j) > i - 500 Then
                        If bNotFirst = False Then
                            sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><b>" & Format(i, "0,000") & " Assists</b></td><td></td><td></td></tr>")
                        End If
                        bNotFirst = True
                        bAnyShown = True
                        p = PlayerList.Item(iPID(j))
                        sb.Append("<tr><td style='font-size:11px'><a playerID = " & p.PlayerID & " class='player-link'>" & p.GetFirstName & " " & p.GetLastName & "</a></td><td style='font-size:11px'>" & Format(p.CareerAssists, "0,000") & " assists</td><td style='font-size:11px'>" & i - p.CareerAssists & " to go</td></tr>")
                        p = Nothing
                    End If
                Next j
            Next i
            ' Covers a top total of 1,500 or more that still misses every window, such as 2,300,
            ' which is 700 below 3,000 and already past 2,000.
            If Not bAnyShown Then
                sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><i>NONE IN RANGE</i></td><td></td><td></td></tr>")
            End If
        End If

        sb.Append("</tbody>")
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Same build on career rebounds, with milestones from 24,000 down to 3,000 in steps of 1,000
    ''' and a 500-wide window. For example, 14,620 rebounds is listed under 15,000 with 380 to go.
    ''' </summary>
    Function loadShowRebounds(ByVal webui As WebUI, ByVal jsonObj As [Object]) As [Object]
        Dim sb As New Text.StringBuilder

        Const sStatTitle As String = "REBOUNDS"
        Dim bAnyShown As Boolean = False
        Dim j As Integer
        Dim bNotFirst As Boolean
        Dim p As clsPlayer

        sb.Append("<thead>" & _
            "<tr>" & _
            "<th style='width:40%'><b>" & sStatTitle & "</b></th>" & _
            "<th style='width:35%'></th>" & _
            "<th style='width:25%'></th>" & _
            "</tr>" & _
            "</thead>")
        sb.Append("<tbody>")

        For i As Integer = 1 To 2000
            lStatTotal(i) = 0
            iPID(i) = 0
        Next i

        For i As Integer = 1 To PlayerList.Count
            iPID(i) = PlayerList.Item(i).PlayerID
            lStatTotal(i) = PlayerList.Item(i).CareerRebounds
        Next i

        For i As Integer = 1 To PlayerList.Count
            For j = 1 To PlayerList.Count - 1
                If lStatTotal(j) < lStatTotal(j + 1) Then
                    lSorted = lStatTotal(j)
                    lStatTotal(j) = lStatTotal(j + 1)
                    lStatTotal(j + 1) = lSorted
                    iSorted = iPID(j)
                    iPID(j) = iPID(j + 1)
                    iPID(j + 1) = iSorted
                End If
            Next j
        Next i

        ' 2,500 is the bottom of the window below the lowest milestone of 3,000.
        If lStatTotal(1) < 2500 Then
            sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><i>NONE IN RANGE</i></td><td></td><td></td></tr>")
        Else
            For i = 24000 To 3000 Step -1000
                bNotFirst = False
                For j = 1 To PlayerList.Count
                    If lStatTotal(j) < i And lStatTotal(j) > i - 500 Then
                        If bNotFirst = False Then
                            sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><b>" & Format(i, "0,000") & " Rebounds</b></td><td></td><td></td></tr>")
                        End If
                        bNotFirst = True
                        bAnyShown = True
                        p = PlayerList.Item(iPID(j))
                        ' Every total that reaches this row is above 2,500, so formatting with
                        ' "0,000" always gives a normal grouped number.
                        sb.Append("<tr><td style='font-size:11px'><a playerID = " & p.PlayerID & " class='player-link'>" & p.GetFirstName & " " & p.GetLastName & "</a></td><td style='font-size:11px'>" & Format(p.CareerRebounds, "0,000") & " rebounds</td><td style='font-size:11px'>" & i - p.CareerRebounds & " to go</td></tr>")
                        p = Nothing
                    End If
                Next j
            Next i
            If Not bAnyShown Then
                sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><i>NONE IN RANGE</i></td><td></td><td></td></tr>")
            End If
        End If
        sb.Append("</tbody>")
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Steals use a finer scale: milestones every 100 from 3,300 down to 500, and a player counts
    ''' only when 1 to 49 short. For example, 1,163 steals is listed under 1,200 with 37 to go,
    ''' while 1,140 is too far from both 1,200 and 1,100 to appear.
    ''' </summary>
    Function loadShowSteals(ByVal webui As WebUI, ByVal jsonObj As [Object]) As [Object]
        Dim sb As New Text.StringBuilder

        Const sStatTitle As String = "STEALS"
        Dim bAnyShown As Boolean = False
        Dim j As Integer
        Dim bNotFirst As Boolean
        Dim p As clsPlayer

        sb.Append("<thead>" & _
            "<tr>" & _
            "<th style='width:40%'><b>" & sStatTitle & "</b></th>" & _
            "<th style='width:35%'></th>" & _
            "<th style='width:25%'></th>" & _
            "</tr>" & _
            "</thead>")
        sb.Append("<tbody>")

        For i As Integer = 1 To 2000
            lStatTotal(i) = 0
            iPID(i) = 0
        Next i

        For i As Integer = 1 To PlayerList.Count
            iPID(i) = PlayerList.Item(i).PlayerID
            lStatTotal(i) = PlayerList.Item(i).CareerSteals
        Next i

        For i As Integer = 1 To PlayerList.Count
            For j = 1 To PlayerList.Count - 1
                If lStatTotal(j) < lStatTotal(j + 1) Then
                    lSorted = lStatTotal(j)
                    lStatTotal(j) = lStatTotal(j + 1)
                    lStatTotal(j + 1) = lSorted
                    iSorted = iPID(j)
                    iPID(j) = iPID(j + 1)
                    iPID(j + 1) = iSorted
                End If
            Next j
        Next i

        ' 450 is the bottom of the lowest window (451 to 499 for the 500 milestone).
        If lStatTotal(1) < 450 Then
            sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><i>NONE IN RANGE</i></td><td></td><td></td></tr>")
        Else
            For i = 3300 To 500 Step -100
                bNotFirst = False
                For j = 1 To PlayerList.Count
                    If lStatTotal(j) < i And lStatTotal(j) > i - 50 Then
                        ' Milestones below 1,000 are written as plain numbers, because the "0,000"
                        ' pattern would pad them, turning 500 into 0,500.
                        If i >= 1000 Then
                            If bNotFirst = False Then
                                sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><b>" & Format(i, "0,000") & " Steals</b></td><td></td><td></td></tr>")
                            End If
                        Else
                            If bNotFirst = False Then
                                sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><b>" & i & " Steals</b></td><td></td><td></td></tr>")
                            End If

                        End If
                        bNotFirst = True
                        bAnyShown = True
                        p = PlayerList.Item(iPID(j))
                        ' The total is tested separately from the milestone because they can fall
                        ' on different sides of 1,000. A total of 995 sits under the 1,000 heading
                        ' but is printed as plain 995.
                        If p.CareerSteals >= 1000 Then
                            sb.Append("<tr><td style='font-size:11px'><a playerID = " & p.PlayerID & " class='player-link'>" & p.GetFirstName & " " & p.GetLastName & "</a></td><td style='font-size:11px'>" & Format(p.CareerSteals, "0,000") & " steals</td><td style='font-size:11px'>" & i - p.CareerSteals & " to go</td></tr>")
                        Else
                            sb.Append("<tr><td style='font-size:11px'><a playerID = " & p.PlayerID & " class='player-link'>" & p.GetFirstName & " " & p.GetLastName & "</a></td><td style='font-size:11px'>" & p.CareerSteals & " steals</td><td style='font-size:11px'>" & i - p.CareerSteals & " to go</td></tr>")
                        End If
                        p = Nothing
                    End If
                Next j
            Next i
            ' Totals of 3,300 or more never match a window, since the top milestone needs a total
            ' under 3,300. So a leader there, or totals that only sit in the gaps between windows,
            ' end with this row.
            If Not bAnyShown Then
                sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><i>NONE IN RANGE</i></td><td></td><td></td></tr>")
            End If
        End If
        sb.Append("</tbody>")
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Same scale and rules as the steals table, applied to career blocks, with milestones starting
    ''' higher at 4,000 and still stepping down by 100 to 500.
    ''' </summary>
    Function loadShowBlocks(ByVal webui As WebUI, ByVal jsonObj As [Object]) As [Object]
        Dim sb As New Text.StringBuilder

        Const sStatTitle As String = "BLOCKS"
        Dim bAnyShown As Boolean = False
        Dim j As Integer
        Dim bNotFirst As Boolean
        Dim p As clsPlayer

        sb.Append("<thead>" & _
            "<tr>" & _
            "<th style='width:40%'><b>" & sStatTitle & "</b></th>" & _
            "<th style='width:35%'></th>" & _
            "<th style='width:25%'></th>" & _
            "</tr>" & _
            "</thead>")
        sb.Append("<tbody>")

        For i As Integer = 1 To 2000
            lStatTotal(i) = 0
            iPID(i) = 0
        Next i

        For i As Integer = 1 To PlayerList.Count
            iPID(i) = PlayerList.Item(i).PlayerID
            lStatTotal(i) = PlayerList.Item(i).CareerBlocks
        Next i

        For i As Integer = 1 To PlayerList.Count
            For j = 1 To PlayerList.Count - 1
                If lStatTotal(j) < lStatTotal(j + 1) Then
                    lSorted = lStatTotal(j)
                    lStatTotal(j) = lStatTotal(j + 1)
                    lStatTotal(j + 1) = lSorted
                    iSorted = iPID(j)
                    iPID(j) = iPID(j + 1)
                    iPID(j + 1) = iSorted
                End If
            Next j
        Next i

        ' As with steals, 450 marks the bottom of the window under the 500 milestone.
        If lStatTotal(1) < 450 Then
            sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><i>NONE IN RANGE</i></td><td></td><td></td></tr>")
        Else
            For i = 4000 To 500 Step -100
                bNotFirst = False
                For j = 1 To PlayerList.Count
                    ' A total is taken when it is 1 to 49 below the step. For example, 2,480
                    ' blocks is below 2,500 and above 2,450, so it is listed there with 20 to go.
                    If lStatTotal(j) < i And lStatTotal(j) > i - 50 Then
                        If i >= 1000 Then
                            If bNotFirst = False Then
                                sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><b>" & Format(i, "0,000") & " Blocks</b></td><td></td><td></td></tr>")
                            End If
                        Else
                            If bNotFirst = False Then
                                sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><b>" & i & " Blocks</b></td><td></td><td></td></tr>")
                            End If

                        End If
                        bNotFirst = True
                        bAnyShown = True
                        p = PlayerList.Item(iPID(j))
                        ' Picks grouped or plain formatting from the block total itself, so a
                        ' total just under 1,000 shown under the 1,000 heading prints without
                        ' padding.
                        If p.CareerBlocks >= 1000 Then
                            sb.Append("<tr><td style='font-size:11px'><a playerID = " & p.PlayerID & " class='player-link'>" & p.GetFirstName & " " & p.GetLastName & "</a></td><td style='font-size:11px'>" & Format(p.CareerBlocks, "0,000") & " blocks</td><td style='font-size:11px'>" & i - p.CareerBlocks & " to go</td></tr>")
                        Else
                            sb.Append("<tr><td style='font-size:11px'><a playerID = " & p.PlayerID & " class='player-link'>" & p.GetFirstName & " " & p.GetLastName & "</a></td><td style='font-size:11px'>" & p.CareerBlocks & " blocks</td><td style='font-size:11px'>" & i - p.CareerBlocks & " to go</td></tr>")
                        End If
                        p = Nothing
                    End If
                Next j
            Next i
            ' Totals of 4,000 or more never match, because the top milestone needs a total under
            ' 4,000. A leader at or above that level with no one else in a window produces this
            ' row.
            If Not bAnyShown Then
                sb.Append("<tr style='background-color:#666666;'><td style='font-size:12px'><i>NONE IN RANGE</i></td><td></td><td></td></tr>")
            End If
        End If
        sb.Append("</tbody>")
        Return sb.ToString

    End Function


End Class
