' Builds and edits a team's depth chart and its substitution matrix on the depth page. The matrix
' has five position rows (PG, SG, SF, PF, C) and 26 two-minute slots. OnLoadEnd draws the team
' banner, works out GM and coach rights, and fills the team-switch dropdown. The browser then
' calls returnItems, loadShowDepth and the load* handlers, which read and write the depth chart
' and matrix of either TeamList or SummerTeamList. The fields bAllowGM, bAllowCoach, bSummer,
' iLeague and sColor carry state between these calls, so returnItems must run before loadShowDepth
' and loadSwapMatrix can see the right iLeague.
Imports ElectricUI
Imports Steamworks

Public Class depth
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' HTML colour string made from the team's primary colour in OnLoadEnd; returnItems and
    ''' loadPlayerEdit reuse it, so it is empty until OnLoadEnd has run.
    ''' </summary>
    Private sColor As String
    ''' <summary>
    ''' True when the loaded user may act as general manager of the loaded team; getOptions reads it
    ''' to decide whether to offer the affiliate-management toggle.
    ''' </summary>
    Private bAllowGM As Boolean
    ''' <summary>
    ''' True when the loaded user may edit lineups; loadShowDepth, loadSwapDepth, loadSwapMatrix,
    ''' loadPlayerEdit and the player update handlers all check it before doing anything.
    ''' </summary>
    Private bAllowCoach As Boolean
    ''' <summary>
    ''' Chooses which list is shown and edited: False uses TeamList, True uses SummerTeamList.
    ''' OnLoadEnd resets it to False, and loadChangeView sets it from the client.
    ''' </summary>
    Private bSummer As Boolean
    ''' <summary>
    ''' Tier of the loaded team, set only by returnItems: 1 for team ids 1-32, 2 for 33-64, 3 for
    ''' anything higher. The field starts at 0, and loadShowDepth treats 0 like tiers 1 and 2.
    ''' </summary>
    Private iLeague As Integer
    Private iDepthSwap1 As Integer
    Private iDepthSwap2 As Integer
    Private intPIDs(20) As Integer
    Private intPos(20) As Integer
    Private CurrentID As Integer

    ''' <summary>
    ''' Runs before the page loads and marks this page as the active form. It also turns on card
    ''' ordering, which loadShowDepth fills in depth-chart order.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        sActiveForm = "Depth"
        UseCardOrder = True
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub

    ''' <summary>
    ''' Fills the fixed page parts once the page has loaded: the league title, today's date, the
    ''' team banner, the access flags and the team dropdown. Every later handler relies on the flags
    ''' and the colour set here.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim strLgName As String = League.GetLeagueName(League.LeagueLoaded)
        Dim strToday As String

        ' Shows the league logo beside the name only when the logo file exists on disk; otherwise
        ' the title is plain text.
        If fileExists(League.GetLogoPath() & League.GetLeagueLogoPath(League.LeagueLoaded)) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & ">" & " " & strLgName)
        Else
            webui.setCenterWindowRegion(strLgName)
        End If

        strToday = GetToday()
        webui.setRightWindowRegion(strToday)

        ' A team id of 0 or less falls back to team 1, so every TeamList lookup below has a valid
        ' key.
        If League.TeamLoaded <= 0 Then
            League.TeamLoaded = 1
        End If

        ' Team Info
        With TeamList.Item(League.TeamLoaded)
            ' Set primary color
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))

            ' Record
            Dim strRecord As String = .Wins & "-" & .Losses

            ' Team Salary and Cap Status
            Dim strSalary As String
            Dim strCap As String

            ' Teams with an id above 32 show "N/A" for cap status and still show their salary.
            If .TeamID <= 32 Then
                strSalary = "$" & Format$(.TeamSalary, "0,000")
                strCap = "$" & Format$(.CapStatus, "0,000")
            Else
                strSalary = "$" & Format$(.TeamSalary, "0,000")
                strCap = "N/A"
            End If

            ' PPG and OPPG
            Dim strPPG As Double
            Dim strOPPG As Double
            Dim strAPG As Double
            Dim strRPG As Double
            Dim strStreak As String

            ' Averages are totals divided by games played. With no games played, all averages are
            ' 0 and the streak is "-", which avoids dividing by zero; for example 2200 points in
            ' 20 games gives 110.0 PPG.
            If TeamStatsList.Item(.TeamID).TeamG > 0 Then
                strPPG = TeamStatsList.Item(.TeamID).TeamPoints / TeamStatsList.Item(.TeamID).TeamG
                strOPPG = TeamStatsList.Item(.TeamID).OpponentPoints / TeamStatsList.Item(.TeamID).TeamG
                strAPG = TeamStatsList.Item(.TeamID).TeamAssists / TeamStatsList.Item(.TeamID).TeamG
                strRPG = (TeamStatsList.Item(.TeamID).TeamOffRebounds + TeamStatsList.Item(.TeamID).TeamDefRebounds) / TeamStatsList.Item(.TeamID).TeamG
                strStreak = GetStreak(.TeamID)
            Else
                strPPG = 0
                strOPPG = 0
                strAPG = 0
                strRPG = 0
                strStreak = "-"
            End If

            ' Update Team Banner
            Dim strBanner As String

            ' The banner is one HTML string: a gradient in the team colour, a faded large logo,
            ' the small logo, the city and team name in capitals, and an eight-column strip of
            ' record, streak, averages, salary and cap.
            strBanner = "<div class='column' style='height:114px; width:100%; background-color:" & sColor & "; background-image: linear-gradient(to right, " & sColor & " , rgba(0,0,0,0.5));'>"
            strBanner = strBanner & "<div style='overflow:hidden; position:relative; left:720px; top:-15px; width:300px; height:114px'>"
            strBanner = strBanner & "<img style='position:absolute; opacity:0.3; left:0px; top:-110px; width:300px' src=disk://graphics/logos/" & .GetLogoPath() & ">"
            strBanner = strBanner & "</div>"
            strBanner = strBanner & "<div class='ui two column grid' style='margin-top:-118px'>"
            strBanner = strBanner & "<div class='column' style='width:120px'><img class='ui image' style='margin-top:-13px' src='disk://graphics/logos/" & .GetLogoPath() & "'></div>"
            strBanner = strBanner & "<div class='column' style='width:1600px; margin-top:-22px'>"
            strBanner = strBanner & "<font style='color:#ffffff; font-family:Sessions; font-size:80px; letter-spacing: 1px'><b>" & UCase(.GetCityName()) & "</b> " & UCase(.GetTeamName()) & "</font>"
            strBanner = strBanner & "<div class='ui divider' style='margin-top:-15px'></div>"
            strBanner = strBanner & "<div class='ui eight column grid' style='margin-top:-22px'>"
            strBanner = strBanner & "<div class='column' style='width:12%'>"
            strBanner = strBanner & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & strRecord & "</div><div class='label' style='color:white'>Record</div></div></div>"
            strBanner = strBanner & "<div class='column' style='width:12%'>"
            strBanner = strBanner & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & strStreak & "</div><div class='label' style='color:white'>Streak</div></div></div>"
            strBanner = strBanner & "<div class='column' style='width:9%'>"
            strBanner = strBanner & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format$(strPPG, "0.0") & "</div><div class='label' style='color:white'>PPG</div></div></div>"
            strBanner = strBanner & "<div class='column' style='width:9%'>"
            strBanner = strBanner & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format$(strOPPG, "0.0") & "</div><div class='label' style='color:white'>OPPG</div></div></div>"
            strBanner = strBanner & "<div class='column' style='width:9%'>"
            strBanner = strBanner & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format$(strAPG, "0.0") & "</div><div class='label' style='color:white'>APG</div></div></div>"
            strBanner = strBanner & "<div class='column' style='width:9%'>"
            strBanner = strBanner & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format$(strRPG, "0.0") & "</div><div class='label' style='color:white'>RPG</div></div></div>"
            strBanner = strBanner & "<div class='column' style='width:20%'>"
            strBanner = strBanner & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & strSalary & "</div><div class='label' style='color:white'>Team Salary</div></div></div>"
            strBanner = strBanner & "<div class='column' style='width:20%'>"
            strBanner = strBanner & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & strCap & "</div><div class='label' style='color:white'>Cap Status</div></div></div>"
            strBanner = strBanner & "</div></div></div></div></div>"
            ' Replaces the contents of the #teambanner element with the finished banner.
            webui.html("#teambanner", strBanner & "", False)
        End With

        ' Summer League Switch
        bSummer = False

        ' Check access as GM
        If UserLoaded = 0 Then
            ' User 0 gets both GM and coach rights, whatever team is loaded.
            bAllowGM = True
            bAllowCoach = True
        ElseIf (TeamList.Item(League.TeamLoaded).GMID = UserLoaded) And League.LocalMode = False Then
            bAllowGM = True
            bAllowCoach = True
        ElseIf (TeamList.Item(League.TeamLoaded).GMID = UserLoaded) And League.LocalMode = True Then
            bAllowGM = True
            If TeamList.Item(League.TeamLoaded).GetCoachID(1) > 0 Then
                If TeamList.Item(League.TeamLoaded).GetCoachID(1) = UserLoaded Then
                    bAllowCoach = True
                Else
                    bAllowCoach = False
                End If
            Else
                bAllowCoach = False
            End If
        ElseIf TeamList.Item(League.TeamLoaded).GetCoachID(1) > 0 Then
            If TeamList.Item(League.TeamLoaded).GetCoachID(1) = UserLoaded Then
                bAllowGM = False
                bAllowCoach = True
            Else
                bAllowGM = False
                bAllowCoach = False
            End If
        Else
            bAllowGM = False
            bAllowCoach = False
        End If

        ' Check Parent Team
        Dim intParentTeam As Integer

        ' Teams 33-64 can also gain coach rights from a parent team, which is any team whose
        ' AffilID points at the loaded team.
        If League.TeamLoaded > 32 And League.TeamLoaded <= 64 Then
            intParentTeam = 0

            ' Scans every team; when more than one team names this affiliate, the last match in id
            ' order wins.
            For a = 1 To League.NumTeams
                If TeamList.Item(a).AffilID = League.TeamLoaded Then
                    intParentTeam = a
                End If
            Next a

            If intParentTeam > 0 Then
                ' If the parent has switched on affiliate lineup management, coach rights are
                ' granted. This can turn on coach rights denied above, but never turns them off.
                If TeamList.Item(intParentTeam).ManageDLLineup = True Then
                    bAllowCoach = True
                End If
            End If
        End If

        ' Populate combobox
        webui.html("#ddselectteamoption", CStr(getOptions()), False)
    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    ''' <summary>
    ''' Supplies the fixed background image for this page.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

#Region "Get Options"
    ' Generate Options Function
    Private Function getOptions()
        ' Team Selection
        Dim s As New System.Text.StringBuilder

        ' Builds the HTML items for the team-switch dropdown; each item's data-value tells the
        ' client which action was picked. Teams 1-32 always get a link to their affiliate (value
        ' 1), and teams 33-64 get a link to every parent team (value 2).
        If League.TeamLoaded <= 32 Then
            s.Append("<div Class='item' data-value='1'> <image src='disk://graphics/logos/" & TeamList.Item(TeamList.Item(League.TeamLoaded).AffilID).GetLogoPath() & "'>View " & TeamList.Item(TeamList.Item(League.TeamLoaded).AffilID).GetTeamName() & " Depth (D-Lg Affiliate)</div>")

            ' The summer/main toggle appears only while GameDate is between 13 and 106 inclusive.
            ' Value 3 switches to the summer view and value 4 switches back, depending on bSummer.
            If League.GameDate >= 13 And League.GameDate <= 106 Then
                If bSummer = False Then
                    s.Append("<div Class='item' data-value='3'><i class='sun icon'></i> View Summer League Depth</div>")
                Else
                    s.Append("<div Class='item' data-value='4'><i class='basketball ball icon'></i> View Main Depth</div>")
                End If
            End If

            ' Only a GM sees the affiliate-management toggle: value 5 turns management on and
            ' value 6 turns it off, matching the team's current ManageDLLineup.
            If bAllowGM = True Then
                If TeamList.Item(League.TeamLoaded).ManageDLLineup = True Then
                    s.Append("<div Class='item' data-value='6'><i class='window close icon'></i>Stop Managing D-Lg Affiliate Depth</div>")
                Else
                    s.Append("<div Class='item' data-value='5'><i class='tasks icon'></i>Manage D-Lg Affiliate Depth</div>")
                End If
            End If
        ElseIf League.TeamLoaded <= 64 Then
            ' Lists each team whose AffilID equals the loaded team, so an affiliate with no parent
            ' gets no parent link.
            For a = 1 To League.NumTeams
                If TeamList.Item(a).AffilID = League.TeamLoaded Then
                    s.Append("<div Class='item' data-value='2'> <image src='disk://graphics/logos/" & TeamList.Item(a).GetLogoPath() & "'>View " & TeamList.Item(a).GetTeamName() & " Roster (Parent Team)</div>")
                End If
            Next a
        End If

        ' Teams above 64 match neither branch and get an empty string.
        Return s.ToString()
    End Function

    ''' <summary>
    ''' Returns the access flags, tier and colour to the client as a dictionary. Setting iLeague
    ''' here is what tells loadShowDepth and loadSwapMatrix which layout and slot rules to use.
    ''' </summary>
    Public Function returnItems(webui As WebUI, jsonObj As Object)
        Dim values As New Dictionary(Of String, Object) From {
            {"allowgm", bAllowGM},
            {"allowcoach", bAllowCoach}
        }

        ' 1-32 Standard
        ' 33-64 Affiliate (D-League Depth)
        ' 65-66 Summer League
        If League.TeamLoaded <= 32 Then
            ' Same id ranges as the comment above: for example team 40 gives tier 2 and team 65
            ' gives tier 3.
            iLeague = 1
        ElseIf League.TeamLoaded <= 64 Then
            iLeague = 2
        Else
            iLeague = 3
        End If
        ' Keys added after the initial ones are "league" and "color"; the client reads the same
        ' key names.
        values.Add("league", iLeague)

        ' Color
        values.Add("color", sColor)

        Return values
    End Function
#End Region

#Region "Load DataTable"
    ''' <summary>
    ''' Builds the body of the depth table as HTML: a header, one row for each of the 15 depth
    ''' positions, and a footer row that marks which matrix slots are fully staffed. Tiers 0-2 use
    ''' the 12-minute-quarter layout; tier 3 uses a layout whose 6th, 12th, 18th and 24th slots are
    ''' greyed out. Cells are marked selectable only when the user has coach rights.
    ''' </summary>
    Public Function loadShowDepth(webui As WebUI, jsonObj As Object)
        Dim strTable As New System.Text.StringBuilder
        Dim strName As String
        Dim strBench As String
        Dim strSub As String
        Dim intMPG As Integer

        ' Card order is rebuilt from scratch so it matches the rows built below, in depth order 1
        ' to 15.
        ClearCardOrder()

        ' Both swap markers go back to 0 every time the table is rebuilt.
        iDepthSwap1 = 0
        iDepthSwap2 = 0

        DummyTeamList = Nothing

        ' The table reads from the summer list or the main list according to bSummer, so a
        ' loadChangeView call must come before this one for a toggle to show.
        If bSummer = False Then
            DummyTeamList = TeamList
        Else
            DummyTeamList = SummerTeamList
        End If

        ' Main League Version
        If iLeague <= 2 Then
            ' Each quarter has six two-minute columns (2 to 12), followed by an OT column and a
            ' trash-icon column. Together these make the 26 matrix slots, then MP. The row cells
            ' built below must keep the same count of 3 + 26 + 1.
            strTable.Append("<thead><tr align='center'>" &
                            "<th colspan='1'></th>" &
                            "<th colspan='1'></th>" &
                            "<th colspan='1'></th>" &
                            "<th colspan='6'>1st Quarter</th>" &
                            "<th colspan='6'>2nd Quarter</th>" &
                            "<th colspan='6'>3rd Quarter</th>" &
                            "<th colspan='6'>4th Quarter</th>" &
                            "<th colspan='2'>Extra</th>" &
                            "<th colspan='1'></th>" &
                            "</tr>" &
                            "<tr align='center'>" &
                            "<th>pid</th>" &
                            "<th></th>" &
                            "<th style='text-align:left'>PLAYER</th>" &
                            "<th>2</th><th>4</th><th>6</th><th>8</th><th>10</th><th>12</th>" &
                            "<th>2</th><th>4</th><th>6</th><th>8</th><th>10</th><th>12</th>" &
                            "<th>2</th><th>4</th><th>6</th><th>8</th><th>10</th><th>12</th>" &
                            "<th>2</th><th>4</th><th>6</th><th>8</th><th>10</th><th>12</th>" &
                            "<th>OT</th>" &
                            "<th><i class='trash alternate icon'></i></th>" &
                            "<th>MP</th>" &
                            "</tr></thead>")
            strTable.Append("<tbody>")

            ' Depth positions 1 to 15; a value of 0 from GetDepthChart means the position is empty
            ' and gets a placeholder row.
            For a = 1 To 15
                If DummyTeamList.Item(League.TeamLoaded).GetDepthChart(a) > 0 Then
                    Dim p As clsPlayer

                    strBench = "<i class='arrows alternate icon'></i>"
                    p = PlayerList.Item(DummyTeamList.Item(League.TeamLoaded).GetDepthChart(a))
                    ' CardOrder is indexed by depth position, so CardOrder(3) holds the player at
                    ' depth 3.
                    CardOrder(a) = p.PlayerID

                    strSub = ""

                    ' In the main view, inactive players are greyed out with a "(DLG)" tag. Tier 2
                    ' (affiliate) teams show inactive players normally.
                    If p.Inactive = False Or iLeague = 2 Then
                        strName = Trim$(Mid(p.GetFirstName(), 1, 1)) & " " & p.GetLastName()

                        If p.InjuryID > 0 Then
                            ' Injury codes of 2 or less get the "PROB" tooltip and higher codes
                            ' get "OUT". Both show the return date as GameDate plus days injured,
                            ' converted by ConvertDate.
                            If InjuryList.Item(p.InjuryID).InjuryCode <= 2 Then
                                strName = "<div data-tooltip='" & InjuryList.Item(p.InjuryID).GetInjuryName & " (PROB - " & p.TimeInjured & " days until " & ConvertDate(League.GameDate + p.TimeInjured) & ")' data-position='top left' data-inverted=''>" & strName & "<i> (#" & p.JerseyNum & " - " & ConvertPosition(p.Position) & ")</i> <i class='user injured red icon'></i></div>"
                            Else
                                strName = "<div data-tooltip='" & InjuryList.Item(p.InjuryID).GetInjuryName & " (OUT - " & p.TimeInjured & " days, return " & ConvertDate(League.GameDate + p.TimeInjured) & ")' data-position='top left' data-inverted=''>" & strName & "<i> (#" & p.JerseyNum & " - " & ConvertPosition(p.Position) & ")</i> <i class='user injured red icon'></i></div>"
                            End If
                        Else
                            strName = strName & "<i> (#" & p.JerseyNum & " - " & ConvertPosition(p.Position) & ")</i>"
                        End If

                        ' MP is the minutes this player fills in slots 1-24 of the current view's
                        ' matrix.
                        intMPG = GetMatrixMinutes(p.PlayerID)

                        ' The two branches build the same cells; the coach branch also marks the
                        ' depth handle cell selectable so the client can make it draggable.
                        If bAllowCoach = True Then
                            ' Builds one cell per slot. The row checks run from PG down to C, so a
                            ' player listed in two rows of the same slot shows only the first
                            ' label.
                            For b = 1 To 26
                                If DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(1, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable'><div class='ui tiny red label'>PG</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(2, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable'><div class='ui tiny orange label'>SG</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(3, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable'><div class='ui tiny green label'>SF</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(4, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable'><div class='ui tiny blue label'>PF</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(5, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable'><div class='ui tiny violet label'>C</div></td>"
                                Else
                                    strSub = strSub & "<td class='selectable'></td>"
                                End If
                            Next

                            ' The first cell holds the raw player id, and data-sort holds the
                            ' depth position; the client reads both when rows are reordered.
                            strTable.Append("<tr align='center'>" &
                                            "<td>" & p.PlayerID & "</td>" &
                                            "<td class='selectable' data-sort=" & a & ">" & strBench & "</td>" &
                                            "<td style='text-align:left'><a playerID=" & p.PlayerID & " class='player-link'>" & strName & "</a></td>" &
                                            strSub &
                                            "<td>" & intMPG & "</td>" &
                                            "</tr>")
                        Else
                            ' Read-only version of the same 26 cells for users without coach
                            ' rights.
                            For b = 1 To 26
                                If DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(1, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable'><div class='ui tiny red label'>PG</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(2, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable'><div class='ui tiny orange label'>SG</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(3, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable'><div class='ui tiny green label'>SF</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(4, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable'><div class='ui tiny blue label'>PF</div></td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(5, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable'><div class='ui tiny violet label'>C</div></td>"
                                Else
                                    strSub = strSub & "<td class='selectable'></td>"
                                End If
                            Next

                            strTable.Append("<tr align='center'>" &
                                            "<td>" & p.PlayerID & "</td>" &
                                            "<td data-sort=" & a & ">" & strBench & "</td>" &
                                            "<td style='text-align:left'><a playerID=" & p.PlayerID & " class='player-link'>" & strName & "</a></td>" &
                                            strSub &
                                            "<td>" & intMPG & "</td>" &
                                            "</tr>")
                        End If
                    Else
                        ' Inactive rows show the name in italics with an injury icon when injured,
                        ' but no jersey or position.
                        strName = "<i>" & Trim$(Mid(p.GetFirstName(), 1, 1)) & " " & p.GetLastName()

                        If p.InjuryID > 0 Then
                            strName = strName & " <i class='user injured red icon'></i>"
                        End If

                        strName = strName & " (DLG)</i>"

                        ' An inactive player's slot cells are all disabled and the MP cell shows
                        ' "---".
                        For b = 1 To 26
                            strSub = strSub & "<td class='disabled'></td>"
                        Next b

                        strTable.Append("<tr align='center'>" &
                                        "<td>" & p.PlayerID & "</td>" &
                                        "<td class='disabled' data-sort=" & a & ">" & strBench & "</td>" &
                                        "<td class='disabled' style='text-align:left'><a playerID=" & p.PlayerID & " class='player-link'>" & strName & "</a></td>" &
                                        strSub &
                                        "<td class='disabled'>" & "---" & "</td>" &
                                        "</tr>")
                    End If

                    p = Nothing
                Else
                    ' An empty depth position gets id -1, a disabled handle, "empty", 26 disabled
                    ' cells and "---" for minutes.
                    strBench = "<i class='arrows alternate disabled icon'></i>"
                    strSub = ""

                    For b = 1 To 26
                        strSub = strSub & "<td class='disabled'></td>"
                    Next b

                    strTable.Append("<tr align='center'>" &
                                    "<td>-1</td>" &
                                    "<td class='disabled' data-sort=" & a & ">" & strBench & "</td>" &
                                    "<td class='disabled' style='text-align:left'><i>empty</i></td>" &
                                    strSub &
                                    "<td class='disabled'>" & "---" & "</td>" &
                                    "</tr>")
                End If
            Next a

            Dim bValid As Boolean

            ' Footer row: each slot gets a green check when all five rows hold a non-zero id,
            ' otherwise a red warning. For example, a slot with no centre set shows red.
            strBench = "<i class='clock disabled icon'></i>"
            strSub = ""

            For b = 1 To 26
                bValid = True

                For a = 1 To 5
                    If DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(a, b) = 0 Then
                        bValid = False
                    End If
                Next

                If bValid = True Then
                    strSub = strSub & "<td><i class='green check circle icon'></i></td>"
                Else
                    strSub = strSub & "<td><i class='red exclamation circle icon'></i></td>"
                End If
            Next

            ' data-sort 16 keeps this row after the 15 depth rows when sorted.
            strTable.Append("<tr align='center'>" &
                            "<td>-1</td>" &
                            "<td class='disabled' data-sort=16>" & strBench & "</td>" &
                            "<td class='disabled' style='text-align:left'></td>" &
                            strSub &
                            "<td></td>" &
                            "</tr>")
        Else
            ' The tier-3 header leaves the sixth column of each quarter blank, matching the greyed
            ' slots 6, 12, 18 and 24 below.
            strTable.Append("<thead><tr align='center'>" &
                            "<th colspan='1'></th>" &
                            "<th colspan='1'></th>" &
                            "<th colspan='1'></th>" &
                            "<th colspan='6'>1st Quarter</th>" &
                            "<th colspan='6'>2nd Quarter</th>" &
                            "<th colspan='6'>3rd Quarter</th>" &
                            "<th colspan='6'>4th Quarter</th>" &
                            "<th colspan='2'>Extra</th>" &
                            "<th colspan='1'></th>" &
                            "</tr>" &
                            "<tr align='center'>" &
                            "<th>pid</th>" &
                            "<th></th>" &
                            "<th style='text-align:left'>PLAYER</th>" &
                            "<th>2</th><th>4</th><th>6</th><th>8</th><th>10</th><th></th>" &
                            "<th>2</th><th>4</th><th>6</th><th>8</th><th>10</th><th></th>" &
                            "<th>2</th><th>4</th><th>6</th><th>8</th><th>10</th><th></th>" &
                            "<th>2</th><th>4</th><th>6</th><th>8</th><th>10</th><th></th>" &
                            "<th>OT</th>" &
                            "<th><i class='trash alternate icon'></i></th>" &
                            "<th>MP</th>" &
                            "</tr></thead>")
            strTable.Append("<tbody>")

            For a = 1 To 15
                If DummyTeamList.Item(League.TeamLoaded).GetDepthChart(a) > 0 Then
                    Dim p As clsPlayer

                    strBench = "<i class='arrows alternate icon'></i>"
                    p = PlayerList.Item(DummyTeamList.Item(League.TeamLoaded).GetDepthChart(a))
                    CardOrder(a) = p.PlayerID

                    strSub = ""

                    strName = Trim$(Mid(p.GetFirstName(), 1, 1)) & " " & p.GetLastName()

                    If p.InjuryID > 0 Then
                        strName = strName & " <i class='user injured red icon'></i>"
                    End If

                    strName = strName & "<i> (#" & p.JerseyNum & " - " & ConvertPosition(p.Position) & ")</i>"

                    intMPG = GetMatrixMinutes(p.PlayerID)

                    If bAllowCoach = True Then
                        For b = 1 To 26
                            ' Slots 6, 12, 18 and 24 are drawn grey and never selectable in this
                            ' layout; loadSwapMatrix rejects these slots for tier 3.
                            If b = 6 Or b = 12 Or b = 18 Or b = 24 Then
                                strSub = strSub & "<td class='grey'></td>"
                            Else
                                If DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(1, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable red'>PG</td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(2, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable orange'>SG</td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(3, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable green'>SF</td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(4, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable blue'>PF</td>"
                                ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(5, b) = p.PlayerID Then
                                    strSub = strSub & "<td class='selectable violet'>C</td>"
                                Else
                                    strSub = strSub & "<td class='selectable'></td>"
                                End If
                            End If
                        Next

                        strTable.Append("<tr align='center'>" &
                                        "<td>" & p.PlayerID & "</td>" &
                                        "<td class='selectable' data-sort=" & a & ">" & strBench & "</td>" &
                                        "<td style='text-align:left'><a playerID=" & p.PlayerID & " class='player-link'>" & strName & "</a></td>" &
                                        strSub &
                                        "<td>" & intMPG & "</td>" &
                                        "</tr>")
                    Else
                        For b = 1 To 26
                            If b = 6 Or b = 12 Or b = 18 Or b = 24 Then
                                strSub = strSub & "<td class='grey'></td>"
                            ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(1, b) = p.PlayerID Then
                                strSub = strSub & "<td class='red'>PG</td>"
                            ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(2, b) = p.PlayerID Then
                                strSub = strSub & "<td class='orange'>SG</td>"
                            ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(3, b) = p.PlayerID Then
                                strSub = strSub & "<td class='green'>SF</td>"
                            ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(4, b) = p.PlayerID Then
                                strSub = strSub & "<td class='blue'>PF</td>"
                            ElseIf DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(5, b) = p.PlayerID Then
                                strSub = strSub & "<td class='violet'>C</td>"
                            Else
                                strSub = strSub & "<td></td>"
                            End If
                        Next

                        strTable.Append("<tr align='center'>" &
                                        "<td>" & p.PlayerID & "</td>" &
                                        "<td data-sort=" & a & ">" & strBench & "</td>" &
                                        "<td style='text-align:left'><a playerID=" & p.PlayerID & " class='player-link'>" & strName & "</a></td>" &
                                        strSub &
                                        "<td>" & intMPG & "</td>" &
                                        "</tr>")
                    End If

                    p = Nothing
                Else
                    strBench = "<i class='arrows alternate disabled icon'></i>"
                    strSub = ""

                    For b = 1 To 26
                        strSub = strSub & "<td class='grey'></td>"
                    Next

                    strTable.Append("<tr align='center'>" &
                                    "<td>-1</td>" &
                                    "<td class='grey' data-sort=" & a & ">" & strBench & "</td>" &
                                    "<td class='grey' style='text-align:left'><i>empty</i></td>" &
                                    strSub &
                                    "<td class='grey'>" & "---" & "</td>" &
                                    "</tr>")
                End If
            Next a

            Dim bValid As Boolean

            strBench = "<i class='clock disabled icon'></i>"
            strSub = ""

            For b = 1 To 26
                bValid = True

                For a = 1 To 5
                    If DummyTeamList.Item(League.TeamLoaded).GetSubMatrix(a, b) = 0 Then
                        bValid = False
                    End If
                Next

                If bValid = True Then
                    strSub = strSub & "<td><i class='green check circle icon'></i></td>"
                Else
                    strSub = strSub & "<td><i class='red exclamation circle icon'></i></td>"
                End If
            Next

            strTable.Append("<tr align='center'>" &
                            "<td>-1</td>" &
                            "<td class='grey' data-sort=16>" & strBench & "</td>" &
                            "<td class='grey' style='text-align:left'></td>" &
                            strSub &
                            "<td></td>" &
                            "</tr>")
        End If

        strTable.Append("</tbody>")
        ' The caller receives only the thead/tbody markup; the client places it into the table
        ' element.
        Return strTable.ToString
    End Function
#End Region

#Region "Managing D-League Affiliate Depth"
    ''' <summary>
    ''' Sets the loaded team's affiliate lineup management flag from the client's "manage" value. It
    ''' then rebuilds the dropdown so the on/off item matches. OnLoadEnd reads this flag on the
    ''' affiliate's next load.
    ''' </summary>
    Public Function loadMngAffiliate(webui As WebUI, jsonObj As Object)
        TeamList.Item(League.TeamLoaded).ManageDLLineup = HelperLib.getValueFromJSDataObject(jsonObj, "manage", Nothing)

        ' Repopulate combobox
        webui.html("#ddselectteamoption", CStr(getOptions()), False)

        Return Nothing
    End Function

    ''' <summary>
    ''' Switches between the summer and main views. From here on, loadShowDepth, GetMatrixMinutes,
    ''' loadSetupMatrixGen, loadGenerateMatrix and the clear/lock/restore handlers use the list this
    ''' flag picks.
    ''' </summary>
    Public Function loadChangeView(webui As WebUI, jsonObj As Object)
        bSummer = HelperLib.getValueFromJSDataObject(jsonObj, "summer", Nothing)

        ' Repopulate combobox
        webui.html("#ddselectteamoption", CStr(getOptions()), False)

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the team id the client should open next. Level 1 means the loaded team's affiliate;
    ''' any other level means a parent team, found by scanning AffilID.
    ''' </summary>
    Public Function loadChangeTeam(webui As WebUI, jsonObj As Object)
        Dim vals As New Dictionary(Of String, Object)
        Dim intLevel As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "level", Nothing)

        ' Level 1 matches dropdown value 1 from getOptions.
        If intLevel = 1 Then
            vals.Add("team", TeamList.Item(League.TeamLoaded).AffilID)

        Else
            ' When no team names the loaded team as its affiliate, the dictionary comes back
            ' without a "team" key.
            For a = 1 To League.NumTeams
                If TeamList.Item(a).AffilID = League.TeamLoaded Then
                    vals.Add("team", TeamList.Item(a).TeamID)
                End If
            Next a

        End If

        Return vals
    End Function
#End Region

    ''' <summary>
    ''' Swaps two players' places in the depth chart, and can also swap them in the matrix. It
    ''' reports success through "madeswap". Each player is written to the other's depth position, so
    ''' iDepthSwap1 and iDepthSwap2 must be the positions the two players held before the swap.
    ''' </summary>
    Public Function loadSwapDepth(webui As WebUI, jsonObj As Object)
        Dim intPlayer As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iPlayer", Nothing)
        Dim intSwapPlayer As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iPlayer2", Nothing)
        Dim intDepthSwap1 As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iDepthSwap1", Nothing)
        Dim intDepthSwap2 As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iDepthSwap2", Nothing)
        Dim bSwapBoth As Boolean = HelperLib.getValueFromJSDataObject(jsonObj, "swapboth", Nothing)
        Dim vals As New Dictionary(Of String, Object)

        ' No coach rights, or either player id 0, ends the call with madeswap False and nothing
        ' changed.
        If bAllowCoach = False Or intPlayer = 0 Or intSwapPlayer = 0 Then
            vals.Add("madeswap", False)
            Return vals
        End If

        ' Picks the list to edit from the team id and date, not from bSummer: teams above 32, or
        ' any team outside GameDate 14-26, edit TeamList. Teams 1-32 within 14-26 edit
        ' SummerTeamList.
        If League.TeamLoaded > 32 Or (League.GameDate < 14 Or League.GameDate > 26) Then
            Dim bSwap As Boolean = True

            ' In the main list of a team 1-32, the swap is refused if either player is inactive.
            If League.TeamLoaded <= 32 Then
                If intPlayer > 0 Then
                    If PlayerList.Item(intPlayer).Inactive = True Then
                        bSwap = False
                    End If
                End If

                If intSwapPlayer > 0 Then
                    If PlayerList.Item(intSwapPlayer).Inactive = True Then
                        bSwap = False
                    End If
                End If
            End If

            If bSwap = True Then
                ' For example, with player 10 at depth 2 and player 20 at depth 7, player 10 is
                ' written to 7 and player 20 to 2.
                TeamList.Item(League.TeamLoaded).SetDepthChart(intPlayer, intDepthSwap2)
                TeamList.Item(League.TeamLoaded).SetDepthChart(intSwapPlayer, intDepthSwap1)

                ' Update Matrix Swap
                If bSwapBoth = True Then
                    ' With swapboth, every cell of all five rows and 26 slots holding one of the
                    ' two ids gets the other. The ElseIf makes sure a cell is switched only once
                    ' per pass.
                    For h = 1 To 5
                        For ii = 1 To 26
                            If TeamList.Item(League.TeamLoaded).GetSubMatrix(h, ii) = intPlayer Then
                                TeamList.Item(League.TeamLoaded).SetSubMatrix(intSwapPlayer, h, ii)
                            ElseIf TeamList.Item(League.TeamLoaded).GetSubMatrix(h, ii) = intSwapPlayer Then
                                TeamList.Item(League.TeamLoaded).SetSubMatrix(intPlayer, h, ii)
                            End If
                        Next ii
                    Next h
                End If

                vals.Add("madeswap", True)
            Else
                vals.Add("madeswap", False)
            End If
        Else
            ' The summer path applies no inactive check and always reports success.
            SummerTeamList.Item(League.TeamLoaded).SetDepthChart(intPlayer, intDepthSwap2)
            SummerTeamList.Item(League.TeamLoaded).SetDepthChart(intSwapPlayer, intDepthSwap1)

            ' Update Matrix Swap
            If bSwapBoth = True Then
                For h = 1 To 5
                    For ii = 1 To 26
                        If SummerTeamList.Item(League.TeamLoaded).GetSubMatrix(h, ii) = intPlayer Then
                            SummerTeamList.Item(League.TeamLoaded).SetSubMatrix(intSwapPlayer, h, ii)
                        ElseIf SummerTeamList.Item(League.TeamLoaded).GetSubMatrix(h, ii) = intSwapPlayer Then
                            SummerTeamList.Item(League.TeamLoaded).SetSubMatrix(intPlayer, h, ii)
                        End If
                    Next ii
                Next h
            End If

            vals.Add("madeswap", True)
        End If

        Return vals
    End Function

    ''' <summary>
    ''' Puts a player into one row and slot of the matrix. If the player already sat in another row
    ''' of that slot, the player there and the row's former occupant trade places, so the player
    ''' appears only once in that slot.
    ''' </summary>
    Public Function loadSwapMatrix(webui As WebUI, jsonObj As Object)
        Dim intMatrixPos As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iMatrixPos", Nothing)
        Dim intMatrixSpace As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iMatrixSpace", Nothing)
        Dim intPlayer As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iPlayer", Nothing)

        ' For tier 3, slots 6, 12, 18 and 24 are refused; all other tiers accept any slot.
        If iLeague <> 3 Or (intMatrixSpace <> 6 And intMatrixSpace <> 12 And intMatrixSpace <> 18 And intMatrixSpace <> 24) Then
            If bAllowCoach = True And intPlayer <> 0 Then
                Dim bFound As Boolean = False
                Dim intMatrixPos2 As Integer = 0
                Dim intSwap As Integer

                ' Same list choice as loadSwapDepth, based on team id and date rather than
                ' bSummer.
                If League.TeamLoaded > 32 Or (League.GameDate < 14 Or League.GameDate > 26) Then
                    ' Looks for the player in all five rows of the target slot; if found more than
                    ' once, the last row found is used.
                    For b = 1 To 5
                        If intPlayer = TeamList.Item(League.TeamLoaded).GetSubMatrix(b, intMatrixSpace) Then
                            bFound = True
                            intMatrixPos2 = b
                        End If
                    Next b

                    If bFound = True Then
                        intSwap = TeamList.Item(League.TeamLoaded).GetSubMatrix(intMatrixPos, intMatrixSpace)

                        ' The target row's current occupant moves into the row the player came
                        ' from. For example, with player 5 at SF and player 9 at PG in slot 3,
                        ' putting 5 at PG moves 9 to SF.
                        TeamList.Item(League.TeamLoaded).SetSubMatrix(intSwap, intMatrixPos2, intMatrixSpace)
                    End If

                    ' The player is written to the target row whether or not a trade happened; if
                    ' the player was already in that row, the trade writes the same id back.
                    TeamList.Item(League.TeamLoaded).SetSubMatrix(intPlayer, intMatrixPos, intMatrixSpace)
                Else
                    For b = 1 To 5
                        If intPlayer = SummerTeamList.Item(League.TeamLoaded).GetSubMatrix(b, intMatrixSpace) Then
                            bFound = True
                            intMatrixPos2 = b
                        End If
                    Next b

                    If bFound = True Then
                        intSwap = SummerTeamList.Item(League.TeamLoaded).GetSubMatrix(intMatrixPos, intMatrixSpace)

                        SummerTeamList.Item(League.TeamLoaded).SetSubMatrix(intSwap, intMatrixPos2, intMatrixSpace)
                    End If

                    SummerTeamList.Item(League.TeamLoaded).SetSubMatrix(intPlayer, intMatrixPos, intMatrixSpace)
                End If
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Asks the roster setup classes to rebuild the full setup for the loaded team. Teams 1-32 with
    ''' GameDate 13-26 use the summer setup. Otherwise the team must have no more than 15 players,
    ''' or a toast is shown and nothing changes.
    ''' </summary>
    Public Function loadFullAISuggest(webui As WebUI, jsonObj As Object)
        Dim RosterSS As New CRosterSummerSetup
        Dim RosterNS As New CRosterSetup

        ' Both setup objects are created on every call, but each branch uses only one of them.
        If League.GameDate >= 13 And League.GameDate <= 26 And League.TeamLoaded <= 32 Then
            RosterSS.Initialize(League.TeamLoaded, False)
        Else
            If TeamList.Item(League.TeamLoaded).NumPlayers > 15 Then
                g_webUI.executeJavaScript("_e.include.msgboxToast('Your team has more than 15 players on the active roster - please take the necessary steps to bring the roster back to 15 before performing this task')")
            Else
                RosterNS.Initialize(League.TeamLoaded, False)
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Same date and roster-size checks as loadFullAISuggest, but asks only for the matrix to be
    ''' rebuilt through UpdateSubMatrix.
    ''' </summary>
    Public Function loadAISuggest(webui As WebUI, jsonObj As Object)
        Dim RosterSS As New CRosterSummerSetup
        Dim RosterNS As New CRosterSetup

        If League.GameDate >= 13 And League.GameDate <= 26 And League.TeamLoaded <= 32 Then
            RosterSS.UpdateSubMatrix(League.TeamLoaded)
        Else
            If TeamList.Item(League.TeamLoaded).NumPlayers > 15 Then
                g_webUI.executeJavaScript("_e.include.msgboxToast('Your team has more than 15 players on the active roster - please take the necessary steps to bring the roster back to 15 before performing this task')")
            Else
                RosterNS.UpdateSubMatrix(League.TeamLoaded)
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Sets every cell to 0, which loadShowDepth shows as empty and marks red in the footer row.
    ''' </summary>
    Public Function loadClearMatrix(webui As WebUI, jsonObj As Object)
        ' Clears all 26 slots of all five positions in the list of the view that is shown.
        For b = 1 To 5
            For a = 1 To 26
                If bSummer = True Then
                    SummerTeamList.Item(League.TeamLoaded).SetSubMatrix(0, b, a)
                Else
                    TeamList.Item(League.TeamLoaded).SetSubMatrix(0, b, a)
                End If
            Next a
        Next b

        Return Nothing
    End Function

    ''' <summary>
    ''' Copies every cell of the shown view's matrix into its locked matrix, so loadRestoreMatrix
    ''' can bring this state back later.
    ''' </summary>
    Public Function loadLockMatrix(webui As WebUI, jsonObj As Object)
        For b = 1 To 5
            For a = 1 To 26
                If bSummer = True Then
                    SummerTeamList.Item(League.TeamLoaded).SetLockedMatrix(SummerTeamList.Item(League.TeamLoaded).GetSubMatrix(b, a), b, a)
                Else
                    TeamList.Item(League.TeamLoaded).SetLockedMatrix(TeamList.Item(League.TeamLoaded).GetSubMatrix(b, a), b, a)
                End If
            Next a
        Next b

        Return Nothing
    End Function

    ''' <summary>
    ''' Writes the locked matrix back over the live one cell by cell. Without an earlier
    ''' loadLockMatrix, it copies whatever the locked matrix already holds.
    ''' </summary>
    Public Function loadRestoreMatrix(webui As WebUI, jsonObj As Object)
        For b = 1 To 5
            For a = 1 To 26
                If bSummer = True Then
                    SummerTeamList.Item(League.TeamLoaded).SetSubMatrix(SummerTeamList.Item(League.TeamLoaded).GetLockedMatrix(b, a), b, a)
                Else
                    TeamList.Item(League.TeamLoaded).SetSubMatrix(TeamList.Item(League.TeamLoaded).GetLockedMatrix(b, a), b, a)
                End If
            Next a
        Next b

        Return Nothing
    End Function

    ''' <summary>
    ''' Counts how often an id appears in slots 1-24 across all five rows of the current view's
    ''' matrix. Each appearance is two minutes; for example, 18 appearances give 36. Slots 25 and 26
    ''' are not counted, and ids of 0 or below return 0.
    ''' </summary>
    Private Function GetMatrixMinutes(ByVal intID As Integer)
        Dim intMinutes As Integer = 0

        If intID > 0 Then
            Dim intCount As Integer = 0

            If bSummer = True Then
                intCount = 0

                ' A player listed in two rows of the same slot is counted twice.
                For a = 1 To 24
                    For b = 1 To 5
                        If SummerTeamList.Item(League.TeamLoaded).GetSubMatrix(b, a) = intID Then
                            intCount += 1
                        End If
                    Next b
                Next a

                intMinutes = intCount * 2
            Else
                intCount = 0

                For a = 1 To 24
                    For b = 1 To 5
                        If TeamList.Item(League.TeamLoaded).GetSubMatrix(b, a) = intID Then
                            intCount += 1
                        End If
                    Next b
                Next a

                intMinutes = intCount * 2
            End If
        End If

        Return intMinutes
    End Function

#Region "Generate Matrix"
    ''' <summary>
    ''' Builds the minutes-entry form for the generator: one input for each of depth positions 1-5,
    ''' labelled by position, and one for 6-10, labelled "6th" to "10th". Inputs are named
    ''' txtminutes1 to txtminutes10 and start at 0. Empty depth positions get a disabled input.
    ''' </summary>
    Public Function loadSetupMatrixGen(webui As WebUI, jsonObj As Object)
        Dim strString As String = ""

        If bSummer = True Then
            For a = 1 To 5
                ' Starters go into #startermins; the label shows the first initial and last name
                ' from PlayerList.
                If SummerTeamList.Item(League.TeamLoaded).GetDepthChart(a) > 0 Then
                    strString = strString & "<div class='ui right labeled fluid input'><label class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><b>" & ConvertPosition(a) & "</b> " & Trim$(Mid(PlayerList.Item(SummerTeamList.Item(League.TeamLoaded).GetDepthChart(a)).GetFirstName(), 1, 1)) & ". " & PlayerList.Item(SummerTeamList.Item(League.TeamLoaded).GetDepthChart(a)).GetLastName() & "</label><input type='text' placeholder='Min' value=0 id='txtminutes" & a & "' style='background-color:#333333; color:white'><div class='ui basic inverted label'>minutes</div></div><br /><br />"
                Else
                    strString = strString & "<div class='ui right labeled fluid disabled input'><label class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><b>" & ConvertPosition(a) & "</b> <i>empty</i></label><input type='text' placeholder='Min' value=0 id='txtminutes" & a & "' style='background-color:#333333; color:white'><div class='ui basic inverted label'>minutes</div></div><br /><br />"
                End If
            Next a

            webui.html("#startermins", strString & "", False)

            strString = ""

            ' Bench inputs go into #benchmins. The label shows the depth number followed by "th",
            ' for example "7th".
            For a = 6 To 10
                If SummerTeamList.Item(League.TeamLoaded).GetDepthChart(a) > 0 Then
                    strString = strString & "<div class='ui right labeled fluid input'><label class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><b>" & a & "th</b> " & Trim$(Mid(PlayerList.Item(SummerTeamList.Item(League.TeamLoaded).GetDepthChart(a)).GetFirstName(), 1, 1)) & ". " & PlayerList.Item(SummerTeamList.Item(League.TeamLoaded).GetDepthChart(a)).GetLastName() & "</label><input type='text' placeholder='Min' value=0 id='txtminutes" & a & "' style='background-color:#333333; color:white'><div class='ui basic inverted label'>minutes</div></div><br /><br />"
                Else
                    strString = strString & "<div class='ui right labeled fluid disabled input'><label class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><b>" & a & "th</b> <i>empty</i></label><input type='text' placeholder='Min' value=0 id='txtminutes" & a & "' style='background-color:#333333; color:white'><div class='ui basic inverted label'>minutes</div></div><br /><br />"
                End If
            Next a

            webui.html("#benchmins", strString & "", False)
        Else
            For a = 1 To 5
                If TeamList.Item(League.TeamLoaded).GetDepthChart(a) > 0 Then
                    strString = strString & "<div class='ui right labeled fluid input'><label class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><b>" & ConvertPosition(a) & "</b> " & Trim$(Mid(PlayerList.Item(TeamList.Item(League.TeamLoaded).GetDepthChart(a)).GetFirstName(), 1, 1)) & ". " & PlayerList.Item(TeamList.Item(League.TeamLoaded).GetDepthChart(a)).GetLastName() & "</label><input type='text' placeholder='Min' value=0 id='txtminutes" & a & "' style='background-color:#333333; color:white'><div class='ui basic inverted label'>minutes</div></div><br /><br />"
                Else
                    strString = strString & "<div class='ui right labeled fluid disabled input'><label class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><b>" & ConvertPosition(a) & "</b> <i>empty</i></label><input type='text' placeholder='Min' value=0 id='txtminutes" & a & "' style='background-color:#333333; color:white'><div class='ui basic inverted label'>minutes</div></div><br /><br />"
                End If
            Next a

            webui.html("#startermins", strString & "", False)

            strString = ""

            For a = 6 To 10
                If TeamList.Item(League.TeamLoaded).GetDepthChart(a) > 0 Then
                    strString = strString & "<div class='ui right labeled fluid input'><label class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><b>" & a & "th</b> " & Trim$(Mid(PlayerList.Item(TeamList.Item(League.TeamLoaded).GetDepthChart(a)).GetFirstName(), 1, 1)) & ". " & PlayerList.Item(TeamList.Item(League.TeamLoaded).GetDepthChart(a)).GetLastName() & "</label><input type='text' placeholder='Min' value=0 id='txtminutes" & a & "' style='background-color:#333333; color:white'><div class='ui basic inverted label'>minutes</div></div><br /><br />"
                Else
                    strString = strString & "<div class='ui right labeled fluid disabled input'><label class='ui label' style='background-color:#1B1C1D; color:#F3F4F4'><b>" & a & "th</b> <i>empty</i></label><input type='text' placeholder='Min' value=0 id='txtminutes" & a & "' style='background-color:#333333; color:white'><div class='ui basic inverted label'>minutes</div></div><br /><br />"
                End If
            Next a

            webui.html("#benchmins", strString & "", False)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Fills slots 1-24 of the shown view's matrix from the minutes asked for each of the top ten
    ''' depth positions. Starters get fixed slot patterns in their own row; bench players then fill
    ''' free slots, first in their main position, then in rows they are eligible for. It finishes by
    ''' reloading the page so the new matrix is drawn.
    ''' </summary>
    Public Function loadGenerateMatrix(webui As WebUI, jsonObj As Object)
        Dim arrMins(10) As Integer

        ' Reads ten values, under keys i1 to i10, that match the ten inputs built by
        ' loadSetupMatrixGen.
        For a = 1 To 10
            arrMins(a) = HelperLib.getValueFromJSDataObject(jsonObj, "i" & a, Nothing)
        Next a

        ' Get team
        DummyTeamList = Nothing

        If bSummer = True Then
            DummyTeamList = SummerTeamList
        Else
            DummyTeamList = TeamList
        End If

        With DummyTeamList.Item(League.TeamLoaded)
            Dim intMinutes As Integer
            Dim intPlayer As Integer

            For a = 1 To 10
                ' Every entry ends between 14 and 48 for teams up to 64, or between 14 and 40 for
                ' higher teams. Values are rounded down to even numbers, since each slot is two
                ' minutes; for example, 33 becomes 32 and 60 becomes 48.
                If arrMins(a) < 14 Then
                    arrMins(a) = "14"
                Else
                    If League.TeamLoaded <= 64 Then
                        If arrMins(a) > 48 Then
                            arrMins(a) = "48"
                        End If
                    Else
                        If arrMins(a) > 40 Then
                            arrMins(a) = "40"
                        End If
                    End If

                    ' Int of half times two drops an odd minute: 45 gives Int(22.5) = 22, which
                    ' becomes 44.
                    arrMins(a) = Int(arrMins(a) / 2) * 2
                End If
            Next a

            ' Clear lineups first
            For a = 1 To 5
                ' Only slots 1-24 are cleared, so slots 25 and 26 keep their old contents.
                For b = 1 To 24
                    .SetSubMatrix(0, a, b)
                Next b
            Next a

            ' For teams above 64, slots 6, 12, 18 and 24 of every row are set to 1000. Every
            ' placement below needs an empty cell (0), so these slots are never filled.
            If League.TeamLoaded > 64 Then
                For a = 1 To 5
                    .SetSubMatrix(1000, a, 6)
                    .SetSubMatrix(1000, a, 12)
                    .SetSubMatrix(1000, a, 18)
                    .SetSubMatrix(1000, a, 24)
                Next a
            End If

            ' Loop through all players
            For a = 1 To 5
                ' Starter at depth position a goes into row a, so depth 1 fills the PG row and
                ' depth 5 the C row.
                intMinutes = arrMins(a)
                intPlayer = .GetDepthChart(a)

                ' An empty depth position leaves its row at 0, which shows red in the footer row.
                If intMinutes <> 0 And intPlayer <> 0 Then
                    If League.TeamLoaded <= 64 Then
                        ' Each minutes value has its own fixed list of slots left out, and the
                        ' number left out is (48 - minutes) / 2. For example, 46 leaves out slot 8
                        ' and 44 leaves out slots 8 and 20.
                        If intMinutes = 48 Then
                            For b = 1 To 24
                                If .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 46 Then
                            For b = 1 To 24
                                If b <> 8 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 44 Then
                            For b = 1 To 24
                                If b <> 8 And b <> 20 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 42 Then
                            For b = 1 To 24
                                ' 42 minutes leaves out three slots (6, 12, 18), which gives 21
                                ' slots.
                                If b <> 6 And b <> 12 And b <> 18 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 40 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 12 And b <> 17 And b <> 18 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 38 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 7 And b <> 12 And b <> 17 And b <> 18 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 36 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 7 And b <> 8 And b <> 17 And b <> 18 And b <> 19 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 34 Then
                            For b = 1 To 24
                                If b <> 5 And b <> 6 And b <> 12 And b <> 17 And b <> 18 And b <> 19 And b <> 20 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 32 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 7 And b <> 11 And b <> 12 And b <> 16 And b <> 17 And b <> 21 And b <> 22 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 30 Then
                            For b = 1 To 24
                                If b <> 4 And b <> 5 And b <> 6 And b <> 7 And b <> 8 And b <> 9 And b <> 18 And b <> 19 And b <> 20 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 28 Then
                            For b = 1 To 24
                                If b <> 5 And b <> 6 And b <> 7 And b <> 10 And b <> 11 And b <> 12 And b <> 16 And b <> 17 And b <> 21 And b <> 22 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 26 Then
                            For b = 1 To 24
                                If b <> 5 And b <> 6 And b <> 7 And b <> 10 And b <> 11 And b <> 12 And b <> 16 And b <> 17 And b <> 18 And b <> 21 And b <> 22 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 24 Then
                            For b = 1 To 24
                                If b <> 4 And b <> 5 And b <> 6 And b <> 7 And b <> 8 And b <> 9 And b <> 16 And b <> 17 And b <> 18 And b <> 19 And b <> 20 And b <> 21 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 22 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 7 And b <> 8 And b <> 9 And b <> 10 And b <> 11 And b <> 15 And b <> 16 And b <> 17 And b <> 18 And b <> 19 And b <> 20 And b <> 21 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 20 Then
                            For b = 1 To 24
                                If b <> 5 And b <> 6 And b <> 7 And b <> 8 And b <> 9 And b <> 10 And b <> 11 And b <> 15 And b <> 16 And b <> 17 And b <> 18 And b <> 19 And b <> 20 And b <> 21 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 18 Then
                            For b = 1 To 24
                                ' From 18 minutes down, the pattern lists the slots used rather
                                ' than those left out: 18 uses nine slots (1-4, 13-15, 19, 20).
                                If ((b = 1 Or b = 2 Or b = 3 Or b = 4) Or (b = 13 Or b = 14 Or b = 15) Or b = 19 Or b = 20) And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 16 Then
                            For b = 1 To 24
                                If ((b = 1 Or b = 2 Or b = 3 Or b = 4) Or (b = 13 Or b = 14 Or b = 15 Or b = 16)) And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 14 Then
                            For b = 1 To 24
                                ' 14 minutes uses seven slots: 1, 2, 7, 13, 14, 23 and 24.
                                If ((b = 1 Or b = 2 Or b = 7) Or (b = 13 Or b = 14) Or b = 23 Or b = 24) And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        End If
                    Else
                        ' For teams above 64, each pattern leaves out 6, 12, 18 and 24 plus extra
                        ' slots. For example, 40 gives 20 slots and 36 leaves out 8 and 19 as
                        ' well. Even values without a branch here, such as 26, 22, 18 or 16, place
                        ' the starter in no slot.
                        If intMinutes = 40 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 12 And b <> 18 And b <> 24 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 38 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 12 And b <> 18 And b <> 24 And b <> 7 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 36 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 12 And b <> 18 And b <> 24 And b <> 8 And b <> 19 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 34 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 12 And b <> 18 And b <> 24 And b <> 5 And b <> 7 And b <> 17 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 32 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 12 And b <> 18 And b <> 24 And b <> 7 And b <> 8 And b <> 17 And b <> 19 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 30 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 12 And b <> 18 And b <> 24 And b <> 4 And b <> 5 And b <> 11 And b <> 19 And b <> 20 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 28 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 12 And b <> 18 And b <> 24 And b <> 7 And b <> 8 And b <> 9 And b <> 17 And b <> 19 And b <> 20 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 24 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 12 And b <> 18 And b <> 24 And b <> 4 And b <> 5 And b <> 10 And b <> 11 And b <> 16 And b <> 17 And b <> 19 And b <> 20 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 20 Then
                            For b = 1 To 24
                                If b <> 6 And b <> 12 And b <> 18 And b <> 24 And b <> 4 And b <> 5 And b <> 7 And b <> 8 And b <> 9 And b <> 16 And b <> 17 And b <> 19 And b <> 20 And b <> 21 And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 14 Then
                            For b = 1 To 24
                                If ((b = 1 Or b = 2 Or b = 3) Or (b = 13 Or b = 14) Or (b = 22 Or b = 23)) And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 8 Then
                            For b = 1 To 24
                                If (b = 1 Or b = 2 Or b = 22 Or b = 23) And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        ElseIf intMinutes = 4 Then
                            For b = 1 To 24
                                If (b = 1 Or b = 23) And .GetSubMatrix(a, b) = 0 Then
                                    .SetSubMatrix(intPlayer, a, b)
                                End If
                            Next b
                        End If
                    End If
                End If
            Next a

            ' Bench Rotation
            Dim bSkip As Boolean

            ' Bench players are handled in depth order 6 to 10, so earlier bench players take the
            ' free slots first. Each placement takes one two-minute slot off their remaining
            ' minutes.
            For a = 6 To 10
                If .GetDepthChart(a) > 0 Then
                    ' Determine number of minutes
                    intMinutes = arrMins(a)

                    ' Find preferred position
                    For b = 1 To 24
                        ' First pass: fills empty cells in the row given by the player's Position
                        ' value, in slot order, until the minutes run out. For example, 14 minutes
                        ' takes the first seven empty slots in that row.
                        If .GetSubMatrix(PlayerList.Item(.GetDepthChart(a)).Position, b) = 0 And intMinutes > 0 Then
                            .SetSubMatrix(PlayerList.Item(.GetDepthChart(a)).PlayerID, PlayerList.Item(.GetDepthChart(a)).Position, b)
                            intMinutes -= 2
                        End If
                    Next b

                    ' Check for secondary positions
                    ' Try to place in PG depth
                    If PlayerList.Item(.GetDepthChart(a)).DepthPG = True Then
                        ' Secondary passes, tried in PG, SG, SF, PF, C order, are used only when
                        ' the player's matching eligibility flag is set. Each fills empty cells in
                        ' that row for slots where the player is not already in any row.
                        For b = 1 To 24
                            If .GetSubMatrix(1, b) = 0 And intMinutes > 0 Then
                                bSkip = True

                                ' bSkip ends up True only when none of the five rows of this slot
                                ' holds the player already.
                                For c = 1 To 5
                                    If .GetSubMatrix(c, b) = PlayerList.Item(.GetDepthChart(a)).PlayerID Then
                                        bSkip = False
                                    End If
                                Next c

                                If bSkip = True Then
                                    .SetSubMatrix(PlayerList.Item(.GetDepthChart(a)).PlayerID, 1, b)
                                    intMinutes -= 2
                                End If
                            End If
                        Next b
                    End If

                    ' Try to place in SG depth
                    If PlayerList.Item(.GetDepthChart(a)).DepthSG = True Then
                        For b = 1 To 24
                            If .GetSubMatrix(2, b) = 0 And intMinutes > 0 Then
                                bSkip = True

                                For c = 1 To 5
                                    If .GetSubMatrix(c, b) = PlayerList.Item(.GetDepthChart(a)).PlayerID Then
                                        bSkip = False
                                    End If
                                Next c

                                If bSkip = True Then
                                    .SetSubMatrix(PlayerList.Item(.GetDepthChart(a)).PlayerID, 2, b)
                                    intMinutes -= 2
                                End If
                            End If
                        Next b
                    End If

                    ' Try to place in SF depth
                    If PlayerList.Item(.GetDepthChart(a)).DepthSF = True Then
                        For b = 1 To 24
                            If .GetSubMatrix(3, b) = 0 And intMinutes > 0 Then
                                bSkip = True

                                For c = 1 To 5
                                    If .GetSubMatrix(c, b) = PlayerList.Item(.GetDepthChart(a)).PlayerID Then
                                        bSkip = False
                                    End If
                                Next c

                                If bSkip = True Then
                                    .SetSubMatrix(PlayerList.Item(.GetDepthChart(a)).PlayerID, 3, b)
                                    intMinutes -= 2
                                End If
                            End If
                        Next b
                    End If

                    ' Try to place in PF depth
                    If PlayerList.Item(.GetDepthChart(a)).DepthPF = True Then
                        For b = 1 To 24
                            If .GetSubMatrix(4, b) = 0 And intMinutes > 0 Then
                                bSkip = True

                                For c = 1 To 5
                                    If .GetSubMatrix(c, b) = PlayerList.Item(.GetDepthChart(a)).PlayerID Then
                                        bSkip = False
                                    End If
                                Next c

                                If bSkip = True Then
                                    .SetSubMatrix(PlayerList.Item(.GetDepthChart(a)).PlayerID, 4, b)
                                    intMinutes -= 2
                                End If
                            End If
                        Next b
                    End If

                    ' Try to place in C depth
                    If PlayerList.Item(.GetDepthChart(a)).DepthC = True Then
                        For b = 1 To 24
                            If .GetSubMatrix(5, b) = 0 And intMinutes > 0 Then
                                bSkip = True

                                For c = 1 To 5
                                    If .GetSubMatrix(c, b) = PlayerList.Item(.GetDepthChart(a)).PlayerID Then
                                        bSkip = False
                                    End If
                                Next c

                                If bSkip = True Then
                                    .SetSubMatrix(PlayerList.Item(.GetDepthChart(a)).PlayerID, 5, b)
                                    intMinutes -= 2
                                End If
                            End If
                        Next b
                    End If

                    ' Try to place anywhere in the matrix
                    If intMinutes > 0 Then
                        ' Last pass: for each slot where the player is not yet placed, the
                        ' player's own-position row is checked.
                        Dim intLoc As Integer

                        ' intLoc is the player's main position row, reused as the row to take
                        ' over.
                        intLoc = PlayerList.Item(.GetDepthChart(a)).Position

                        For b = 1 To 24
                            If intMinutes > 0 Then
                                bSkip = True

                                For c = 1 To 5
                                    If .GetSubMatrix(c, b) = PlayerList.Item(.GetDepthChart(a)).PlayerID Then
                                        bSkip = False
                                    End If
                                Next c

                                If bSkip = True Then
                                    ' If the player now in that row may also play another position
                                    ' whose row is empty in this slot, that player moves over and
                                    ' the bench player takes the freed row. Positions are tried PG
                                    ' to C, and only one move is made per slot.
                                    If PlayerList.Item(.GetSubMatrix(intLoc, b)).DepthPG = True And intLoc <> 1 And .GetSubMatrix(1, b) = 0 Then
                                        .SetSubMatrix(.GetSubMatrix(intLoc, b), 1, b)
                                        .SetSubMatrix(PlayerList.Item(.GetDepthChart(a)).PlayerID, intLoc, b)
                                        intMinutes -= 2
                                    ElseIf PlayerList.Item(.GetSubMatrix(intLoc, b)).DepthSG = True And intLoc <> 2 And .GetSubMatrix(2, b) = 0 Then
                                        .SetSubMatrix(.GetSubMatrix(intLoc, b), 2, b)
                                        .SetSubMatrix(PlayerList.Item(.GetDepthChart(a)).PlayerID, intLoc, b)
                                        intMinutes -= 2
                                    ElseIf PlayerList.Item(.GetSubMatrix(intLoc, b)).DepthSF = True And intLoc <> 3 And .GetSubMatrix(3, b) = 0 Then
                                        .SetSubMatrix(.GetSubMatrix(intLoc, b), 3, b)
                                        .SetSubMatrix(PlayerList.Item(.GetDepthChart(a)).PlayerID, intLoc, b)
                                        intMinutes -= 2
                                    ElseIf PlayerList.Item(.GetSubMatrix(intLoc, b)).DepthPF = True And intLoc <> 4 And .GetSubMatrix(4, b) = 0 Then
                                        .SetSubMatrix(.GetSubMatrix(intLoc, b), 4, b)
                                        .SetSubMatrix(PlayerList.Item(.GetDepthChart(a)).PlayerID, intLoc, b)
                                        intMinutes -= 2
                                    ElseIf PlayerList.Item(.GetSubMatrix(intLoc, b)).DepthC = True And intLoc <> 5 And .GetSubMatrix(5, b) = 0 Then
                                        .SetSubMatrix(.GetSubMatrix(intLoc, b), 5, b)
                                        .SetSubMatrix(PlayerList.Item(.GetDepthChart(a)).PlayerID, intLoc, b)
                                        intMinutes -= 2
                                    End If
                                End If
                            End If

                        Next b
                    End If

                End If

            Next a
        End With

        ' Load New Matrix
        webui.GoToPage("depth.html", True)
        Return Nothing
    End Function
#End Region

#Region "Player Select"
    ''' <summary>
    ''' Fills the player panel for the player picked in the table: a bio block in #playerbio and a
    ''' stats strip in #playerstat. It returns the five position-eligibility flags and the sub-out
    ''' value for the client's controls. Nothing happens without coach rights or with player id 0,
    ''' and an empty dictionary comes back.
    ''' </summary>
    Public Function loadPlayerEdit(webui As WebUI, jsonObj As Object)
        Dim intPlayer As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iEditPlayer", Nothing)
        Dim vals As New Dictionary(Of String, Object)

        If bAllowCoach = True And intPlayer <> 0 Then
            Dim strString As New System.Text.StringBuilder

            With PlayerList.Item(intPlayer)
                ' Set Rating
                Dim strRatingStars As String = GetRatingStarCode(GetRating(.PlayerID))

                Dim strMPG As String
                Dim strPPG As String
                Dim strAPG As String
                Dim strRPG As String
                Dim strSPG As String
                Dim strBPG As String

                ' Teams 33-64 show stats from DLeagueStatsList; all other teams show stats from
                ' CurrentStatsList.
                If League.TeamLoaded <= 32 Or League.TeamLoaded > 64 Then
                    strMPG = Format$(CurrentStatsList.Item(intPlayer).MPG, "0.0")
                    strPPG = Format$(CurrentStatsList.Item(intPlayer).PPG, "0.0")
                    strAPG = Format$(CurrentStatsList.Item(intPlayer).APG, "0.0")
                    strRPG = Format$(CurrentStatsList.Item(intPlayer).RPG, "0.0")
                    strSPG = Format$(CurrentStatsList.Item(intPlayer).SPG, "0.0")
                    strBPG = Format$(CurrentStatsList.Item(intPlayer).BPG, "0.0")
                Else ' Load from D-League if team is 33-64
                    strMPG = Format$(DLeagueStatsList.Item(intPlayer).MPG, "0.0")
                    strPPG = Format$(DLeagueStatsList.Item(intPlayer).PPG, "0.0")
                    strAPG = Format$(DLeagueStatsList.Item(intPlayer).APG, "0.0")
                    strRPG = Format$(DLeagueStatsList.Item(intPlayer).RPG, "0.0")
                    strSPG = Format$(DLeagueStatsList.Item(intPlayer).SPG, "0.0")
                    strBPG = Format$(DLeagueStatsList.Item(intPlayer).BPG, "0.0")
                End If

                Dim strJersey As String

                ' A jersey image for the loaded team's logo is layered over the photo only when
                ' the photo path starts with "fac/" or is the default image; otherwise the jersey
                ' source is left empty.
                If .GetPhoto().Substring(0, 4) = "fac/" Or .GetPhoto() = "default.png" Then
                    strJersey = "disk://graphics/players/jerseys/" & TeamList.Item(League.TeamLoaded).GetLogoPath()
                Else
                    strJersey = ""
                End If

                Dim strBio As String

                strBio = "<img style='position:fixed; left:235px; top:970px; width:125px; height:125px; opacity:0.1' src='disk://graphics/logos/" & TeamList.Item(League.TeamLoaded).GetLogoPath() & "'>"
                strBio = strBio & "<div class='ui two column grid'>"
                strBio = strBio & "<div class='ui column' style='width:28%; margin-top:-15px; margin-left:-20px'>"
                strBio = strBio & "<div class='image'>"
                strBio = strBio & "<div class='parent'>"
                strBio = strBio & "<div class='imgPhoto'>"
                strBio = strBio & "<image src='disk://graphics/players/" & .GetPhoto() & "' style='max-width:150px; max-height:110px';>"
                strBio = strBio & "</div>"
                strBio = strBio & "<div class='imgJersey'>"
                strBio = strBio & "<image src='" & strJersey & "' style='max-width:150px; max-height:110px'>"
                strBio = strBio & "</div>"
                strBio = strBio & "</div>"
                strBio = strBio & "</div>"
                strBio = strBio & "</div>"
                strBio = strBio & "<div class='ui column' style='width:72%'>"
                strBio = strBio & "<h2>#" & .JerseyNum & " " & .GetFirstName() & " " & .GetLastName() & "</h2>"
                strBio = strBio & "<div Class='ui divider'></div>"
                strBio = strBio & "<h3 style='margin-left:30px; margin-top:-10px'>" & ConvertPosition(.Position) & " | " & .GetDisplayHeight() & " | " & .Weight & "lbs.</h3>"
                strBio = strBio & "</div>"
                strBio = strBio & "</div>"

                ' The bio block holds a faint team logo, the photo and jersey layers, the number
                ' and full name, and position, height and weight.
                webui.html("#playerbio", strBio & "", False)

                strString.Append("<div class='ui statistics'>")
                strString.Append("<div class='statistic'>")
                strString.Append("<div class='value' style='color:" & sColor & "'>")
                strString.Append(strMPG & "")
                strString.Append("</div>")
                strString.Append("<div class='label' style='color:white'>")
                strString.Append("MPG")
                strString.Append("</div>")
                strString.Append("</div>")
                strString.Append("<div class='statistic'>")
                strString.Append("<div class='value' style='color:" & sColor & "'>")
                strString.Append(strPPG & "")
                strString.Append("</div>")
                strString.Append("<div class='label' style='color:white'>")
                strString.Append("PPG")
                strString.Append("</div>")
                strString.Append("</div>")
                strString.Append("<div class='statistic'>")
                strString.Append("<div class='value' style='color:" & sColor & "'>")
                strString.Append(strAPG & "")
                strString.Append("</div>")
                strString.Append("<div class='label' style='color:white'>")
                strString.Append("APG")
                strString.Append("</div>")
                strString.Append("</div>")
                strString.Append("<div class='statistic'>")
                strString.Append("<div class='value' style='color:" & sColor & "'>")
                strString.Append(strRPG & "")
                strString.Append("</div>")
                strString.Append("<div class='label' style='color:white'>")
                strString.Append("RPG")
                strString.Append("</div>")
                strString.Append("</div>")
                strString.Append("<div class='statistic'>")
                strString.Append("<div class='value' style='color:" & sColor & "'>")
                strString.Append(strSPG & "")
                strString.Append("</div>")
                strString.Append("<div class='label' style='color:white'>")
                strString.Append("SPG")
                strString.Append("</div>")
                strString.Append("</div>")
                strString.Append("<div class='statistic'>")
                strString.Append("<div class='value' style='color:" & sColor & "'>")
                strString.Append(strBPG & "")
                strString.Append("</div>")
                strString.Append("<div class='label' style='color:white'>")
                strString.Append("BPG")
                strString.Append("</div>")
                strString.Append("</div>")
                strString.Append("<div class='statistic'>")
                strString.Append("<div class='value'>")
                strString.Append(strRatingStars & "")
                strString.Append("</div>")
                strString.Append("<div class='label' style='color:white'>")
                strString.Append("Overall Rating")
                strString.Append("</div>")
                strString.Append("</div>")
                strString.Append("</div>")

                webui.html("#playerstat", strString.ToString, False)

                ' These flags are the ones loadGenerateMatrix reads when placing bench players in
                ' secondary rows.
                vals.Add("depthpg", .DepthPG)
                vals.Add("depthsg", .DepthSG)
                vals.Add("depthsf", .DepthSF)
                vals.Add("depthpf", .DepthPF)
                vals.Add("depthc", .DepthC)

                ' A stored sub-out value under 50 is raised to 50 on the player itself before
                ' being returned. For example, 35 is saved as 50.
                If .SubOut < 50 Then
                    .SubOut = 50
                End If

                vals.Add("subout", .SubOut)
            End With
        End If

        Return vals
    End Function

    ''' <summary>
    ''' Empties the two panels that loadPlayerEdit fills.
    ''' </summary>
    Public Function loadClearPlayerEdit(webui As WebUI, jsonObj As Object)
        webui.html("#playerbio", "", False)
        webui.html("#playerstat", "", False)

        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the five eligibility flags d1 to d5 as PG, SG, SF, PF and C on the player, when the
    ''' user has coach rights and the id is not 0. The flags only take effect the next time
    ''' loadGenerateMatrix runs.
    ''' </summary>
    Public Function loadUpdatePlayerPos(webui As WebUI, jsonObj As Object)
        Dim intPlayer As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iEditPlayer", Nothing)
        Dim d1 As Boolean = HelperLib.getValueFromJSDataObject(jsonObj, "d1", Nothing)
        Dim d2 As Boolean = HelperLib.getValueFromJSDataObject(jsonObj, "d2", Nothing)
        Dim d3 As Boolean = HelperLib.getValueFromJSDataObject(jsonObj, "d3", Nothing)
        Dim d4 As Boolean = HelperLib.getValueFromJSDataObject(jsonObj, "d4", Nothing)
        Dim d5 As Boolean = HelperLib.getValueFromJSDataObject(jsonObj, "d5", Nothing)

        If bAllowCoach = True And intPlayer <> 0 Then
            With PlayerList.Item(intPlayer)
                .DepthPG = d1
                .DepthSG = d2
                .DepthSF = d3
                .DepthPF = d4
                .DepthC = d5
            End With
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the client's sub-out value on the player as sent, when the user has coach rights and
    ''' the id is not 0; the floor of 50 is applied only when loadPlayerEdit reads it.
    ''' </summary>
    Public Function loadUpdatePlayerSubOut(webui As WebUI, jsonObj As Object)
        Dim intPlayer As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iEditPlayer", Nothing)
        Dim intSub As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iSub", Nothing)

        If bAllowCoach = True And intPlayer <> 0 Then
            PlayerList.Item(intPlayer).SubOut = intSub
        End If

        Return Nothing
    End Function
#End Region
End Class
