' Serves the draft scouting page. It builds two dropdowns, one of pro teams and one of college
' teams read from the DDSCBlink.dat database, and shows the scouting regions and point budget of
' the chosen team. It lists draft prospects, monitored college players or one college roster, lets
' regions be switched on within the budget, and adds or removes college players on the user's team
' watch list. loadTeam stores the chosen team and its budget in iTeam and iScoutPoints, which
' loadUpdateScout reads later, so loadTeam must run for a team before regions are toggled.
' loadShowRookies, when it shows a college roster, fills intPIDs in row order, and
' loadRookieWatchEdit turns a clicked table row back into a player id through that array.
Imports ElectricUI
Imports ElectricUI.Page
Imports System.Text
Imports ElectricUI.Au.DataAccess
Imports ElectricUI.Au
Imports ElectricUI.HelperLib
Imports System.Math

Public Class scoutdraft : Inherits BasePageHandler : Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Total scouting budget for iTeam, computed by loadTeam from staff evaluation ratings.
    ''' loadUpdateScout checks region costs against it, so it holds the last team's value (or zero)
    ''' until loadTeam runs again.
    ''' </summary>
    Private iScoutPoints As Integer
    ''' <summary>
    ''' Team id last passed to loadTeam; loadUpdateScout edits this team's regions and
    ''' loadRookieWatchEdit echoes it back as "teamview".
    ''' </summary>
    Private iTeam As Integer

    ''' <summary>
    ''' Player ids of the college roster last shown by loadShowRookies, in table row order from slot
    ''' 1 (slot 0 is unused). loadRookieWatchEdit maps a zero-based row to slot row + 1.
    ''' </summary>
    Dim intPIDs(15) As Integer
    ''' <summary>
    ''' Positions parallel to intPIDs; slots with no player hold 100 after each reset.
    ''' </summary>
    Dim intPos(15) As Integer

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' Marks Scout as the active form before the page finishes loading.
        sActiveForm = "Scout"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)

        Dim sState As String

        ' The header shows the league logo beside the name only when the logo file exists on disk,
        ' otherwise just the name.
        Dim leaguename = League.GetLeagueName(League.LeagueLoaded)
        If fileExists(League.GetLogoPath() & League.GetLeagueLogoPath(League.LeagueLoaded)) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & "> " & leaguename)
        Else
            webui.setCenterWindowRegion(leaguename)
        End If


        sState = GetToday()
        webui.setRightWindowRegion(sState)

        ' Both dropdowns are filled as HTML items whose data-value later arrives as iTeam in
        ' loadTeam and as viewoption in loadShowRookies.
        webui.html("#ddselectscoutteam", getScoutTeams)
        webui.html("#ddselectviewteam", getViewTeams)

        ' GameDate 9 or less is treated as the phase in which the draft pool is fixed; the same
        ' threshold picks the pool label in getViewTeams and the table layout in loadShowRookies.
        If League.GameDate <= 9 Then
            webui.html("#draftnote", "<div style='font-size:13px'>This is a full list of players in the upcoming draft.</div>")
        Else
            webui.html("#draftnote", "<div style='font-size:13px'>All current seniors will be eligible for the draft but underclassmen may or may not declare.</div>")
        End If

    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Builds the pro team dropdown: one item per team sorted by "City Name", preceded by item 0
    ''' for no team. Slots 1 to 32 of the arrays hold the teams, so the loop fills at most
    ''' League.NumTeams of them.
    ''' </summary>
    Private Function getScoutTeams()
        Dim html As New Text.StringBuilder

        Dim s(32) As String
        Dim tid(32) As Integer
        Dim temp As String
        Dim temp2 As Integer
        Dim count As Integer
        Dim sLine As String
        Dim i As Integer
        Dim j As Integer

        For i = 1 To 32
            s(i) = ""
            tid(i) = 0
        Next

        For i = 1 To League.NumTeams
            count = count + 1
            s(count) = TeamList.Item(i).GetCityName & " " & TeamList.Item(i).GetTeamName
            tid(count) = TeamList.Item(i).TeamID
        Next

        ' Bubble sort of count passes over adjacent pairs; the id is swapped with its name so each
        ' id stays with its team. Example: "Boston X" before "Atlanta Y" compares greater, so both
        ' pairs trade places.
        For j = 1 To count
            For i = 1 To (count - 1)
                If s(i) > s(i + 1) Then
                    temp = s(i)
                    s(i) = s(i + 1)
                    s(i + 1) = temp
                    temp2 = tid(i)
                    tid(i) = tid(i + 1)
                    tid(i + 1) = temp2
                End If
            Next
        Next

            ' Value 0 is what loadTeam treats as no team, which disables the regions and shows N/A
            ' for both point counts.
            html.Append("<div Class='item' data-value='" & 0 & "'> -- NO TEAM SELECTED --</div>")

            For i = 1 To count
                sLine = s(i) & " "
                ' The logo is looked up with the sorted team id as the TeamList index, while the
                ' names were read by list position, so ids and positions are expected to match.
                html.Append("<div Class='item' data-value='" & tid(i) & "'><image src='disk://graphics/logos/" & TeamList.Item(tid(i)).GetLogoPath() & "'> " & sLine & "</div>")
            Next

            Return html.ToString()

    End Function

    ''' <summary>
    ''' Builds the view dropdown: item 0 is the draft pool, labelled confirmed or probable by
    ''' GameDate. When a college database path is set, item 1000 for monitored players follows, then
    ''' every college team sorted by school and mascot with its own TeamID as the value. These
    ''' values become viewoption in loadShowRookies.
    ''' </summary>
    Private Function getViewTeams() 'get college teams and college logos with college only DB
        Dim html As New Text.StringBuilder

        Dim sTeamList(358) As String
        Dim iTeamList(358) As Integer
        Dim sLogoList(358) As String

        Dim temp As String
        Dim temp2 As Integer
        Dim count As Integer
        Dim sLine As String
        Dim i As Integer
        Dim j As Integer

        Dim results As New List(Of Dictionary(Of String, Object))

        If League.GameDate <= 9 Then
            html.Append("<div Class='item' data-value='" & 0 & "'><i class='basketball ball icon'></i> CONFIRMED DRAFT POOL</div>")
        Else
            html.Append("<div Class='item' data-value='" & 0 & "'><i class='basketball ball icon'></i> PROBABLE DRAFT POOL</div>")
        End If


        ' A path of "none", a single space or an empty string means no college database, and then
        ' only the pool item is returned; loadPageItems checks the same three values.
        If Not ((League.GetDDSCBPath = "none") Or (League.GetDDSCBPath = " ") Or (League.GetDDSCBPath = "")) Then

        results = New SQLite(League.GetDDSCBPath + "DDSCBlink.dat", True, False).loadDataListSQL("SELECT * FROM TeamList")

        ' The three parallel arrays use slots 1 to 358, one row per TeamList record.
        For i = 1 To 358
            sTeamList(i) = ""
            iTeamList(i) = 0
            sLogoList(i) = ""
        Next


        count = 0

        For Each result In results
            count = count + 1
            sTeamList(count) = result("SchoolName") & " " & result("MascotName")
            iTeamList(count) = result("TeamID")
            sLogoList(count) = result("GetLogoPath")
        Next

        ' Same bubble sort as getScoutTeams, here moving id and logo file together with the team
        ' name.
        For j = 1 To count
            For i = 1 To (count - 1)
                If sTeamList(i) > sTeamList(i + 1) Then
                    temp = sTeamList(i)
                    sTeamList(i) = sTeamList(i + 1)
                    sTeamList(i + 1) = temp
                    temp2 = iTeamList(i)
                    iTeamList(i) = iTeamList(i + 1)
                    iTeamList(i + 1) = temp2
                    temp = sLogoList(i)
                    sLogoList(i) = sLogoList(i + 1)
                    sLogoList(i + 1) = temp
                End If
            Next
        Next

            ' 1000 is the mode loadShowRookies treats as the monitored list, and 0 is the pool, so
            ' any other value is taken as a college TeamID.
            html.Append("<div Class='item' data-value='" & 1000 & "'><i class='binoculars icon'></i> MONITORED PLAYERS</div>")

            For i = 1 To count
                sLine = sTeamList(i) & " "
                html.Append("<div Class='item' data-value='" & iTeamList(i) & "'><image src='disk://graphics/logos/collegelogos/" & sLogoList(i) & "'> " & sLine & "</div>")
            Next

        End If

        Return html.ToString()

    End Function

    ''' <summary>
    ''' Returns the initial dropdown selections. With no user loaded (UserLoaded 0) team 1 is
    ''' chosen. A user whose TeamID is in 1..32 gets their own team, and anyone else, such as a
    ''' TeamID of 0, gets 0.
    ''' </summary>
    Public Function loadPageItems(ByVal webui As WebUI, jsonObj As Object) As Object

        Dim ControlValues As New Dictionary(Of String, Object)

        If UserLoaded = 0 Then
            ControlValues.Add("team", 1)
        Else
            If NonPlayerList.Item(UserLoaded).TeamID > 0 And NonPlayerList.Item(UserLoaded).TeamID <= 32 Then
                ControlValues.Add("team", NonPlayerList.Item(UserLoaded).TeamID)
            Else
                ControlValues.Add("team", 0)
            End If
        End If

        'make sure college is active
        If (League.GetDDSCBPath = "none") Or (League.GetDDSCBPath = " ") Or (League.GetDDSCBPath = "") Then CollegeView = 0

        ' The last view chosen in loadShowRookies is restored here, but it is forced to the pool
        ' when no college database path exists, since the college options are then absent from the
        ' list.
        ControlValues.Add("viewoption", CollegeView)

        Return ControlValues

    End Function

    ''' <summary>
    ''' Stores iTeam, returns an "active" flag and ten scout region values, and writes the total and
    ''' remaining scout points to the page. Real region values are returned only when no user is
    ''' loaded or the user is the team's GM. Other viewers and team 0 get "---" for every region
    ''' with "active" N.
    ''' </summary>
    Public Function loadTeam(ByVal webui As WebUI, jsonObj As Object) As Object

        Dim i As Integer
        Dim ControlValues As New Dictionary(Of String, Object)

        iTeam = getValueFromJSDataObject(jsonObj, "iTeam")

        If iTeam > 0 Then


            If (UserLoaded = 0) Or (TeamList.Item(iTeam).GMID = UserLoaded) Then 'DEMO ALL REGIONS AVAILABLE

                ' Regions are editable only while GameDate is between 10 and 120 inclusive.
                If (League.GameDate > 120) Or (League.GameDate <= 9) Then
                    ControlValues.Add("active", "N")
                Else
                    ControlValues.Add("active", "Y")
                End If

                ControlValues.Add("scout1", TeamList.Item(iTeam).GetScoutRegion(1))
                ControlValues.Add("scout2", TeamList.Item(iTeam).GetScoutRegion(2))
                ControlValues.Add("scout3", TeamList.Item(iTeam).GetScoutRegion(3))
                ControlValues.Add("scout4", TeamList.Item(iTeam).GetScoutRegion(4))
                ControlValues.Add("scout5", TeamList.Item(iTeam).GetScoutRegion(5))
                ControlValues.Add("scout6", TeamList.Item(iTeam).GetScoutRegion(6))
                ControlValues.Add("scout7", TeamList.Item(iTeam).GetScoutRegion(7))
                ControlValues.Add("scout8", TeamList.Item(iTeam).GetScoutRegion(8))
                ControlValues.Add("scout9", TeamList.Item(iTeam).GetScoutRegion(9))
                ControlValues.Add("scout10", TeamList.Item(iTeam).GetScoutRegion(10))


            Else 'DISABLE FOR USERS OF OTHER TEAMS

                ControlValues.Add("active", "N")

                ControlValues.Add("scout1", "---")
                ControlValues.Add("scout2", "---")
                ControlValues.Add("scout3", "---")
                ControlValues.Add("scout4", "---")
                ControlValues.Add("scout5", "---")
                ControlValues.Add("scout6", "---")
                ControlValues.Add("scout7", "---")
                ControlValues.Add("scout8", "---")
                ControlValues.Add("scout9", "---")
                ControlValues.Add("scout10", "---")

            End If

        Else

            ControlValues.Add("active", "N")

            ControlValues.Add("scout1", "---")
            ControlValues.Add("scout2", "---")
            ControlValues.Add("scout3", "---")
            ControlValues.Add("scout4", "---")
            ControlValues.Add("scout5", "---")
            ControlValues.Add("scout6", "---")
            ControlValues.Add("scout7", "---")
            ControlValues.Add("scout8", "---")
            ControlValues.Add("scout9", "---")
            ControlValues.Add("scout10", "---")

        End If

        ' The budget is computed for any team above 0, so a user viewing another team still sees
        ' that team's points.
        If iTeam > 0 Then

            Dim tempTeam As clsTeam
            ' Budget = GM's GetEvalPot(1) × 2 plus coach slots 0 to 3 weighted 3, 2, 1, 1,
            ' skipping empty slots (id 0). Example: GM 5, coach0 6, coach1 4, coach2 3, no coach3
            ' gives 10 + 18 + 8 + 3 = 39.
            iScoutPoints = 0

            tempTeam = TeamList.Item(iTeam)

            If tempTeam.GMID > 0 Then iScoutPoints = iScoutPoints + NonPlayerList.Item(tempTeam.GMID).GetEvalPot(1) * 2

            For i = 0 To 3
                If tempTeam.GetCoachID(i) > 0 Then
                    If i = 0 Then
                        iScoutPoints = iScoutPoints + (NonPlayerList.Item(tempTeam.GetCoachID(i)).GetEvalPot(1) * 3)
                    ElseIf i = 1 Then
                        iScoutPoints = iScoutPoints + (NonPlayerList.Item(tempTeam.GetCoachID(i)).GetEvalPot(1) * 2)
                    Else
                        iScoutPoints = iScoutPoints + (NonPlayerList.Item(tempTeam.GetCoachID(i)).GetEvalPot(1) * 1)
                    End If
                End If
            Next

            ' OwnerSpend 1, 2, 4 and 5 scale the budget by 0.9, 0.95, 1.05 and 1.1, with Int
            ' truncating; any other value, such as 3, leaves it as is. Example: 39 × 1.1 = 42.9
            ' becomes 42, and 39 × 0.9 = 35.1 becomes 35.
            If tempTeam.OwnerSpend = 1 Then
                iScoutPoints = Int(iScoutPoints * 0.9)
            ElseIf tempTeam.OwnerSpend = 2 Then
                iScoutPoints = Int(iScoutPoints * 0.95)
            ElseIf tempTeam.OwnerSpend = 4 Then
                iScoutPoints = Int(iScoutPoints * 1.05)
            ElseIf tempTeam.OwnerSpend = 5 Then
                iScoutPoints = Int(iScoutPoints * 1.1)
            End If

            tempTeam = Nothing

            webui.html("#scoutpoints", iScoutPoints & "")

            ' Remaining = budget minus GetScoutEffortPoints(i) for each region whose value is
            ' above 0; nothing clamps it, so it shows negative when the active regions cost more
            ' than the budget.
            Dim iRemainScout As Integer = iScoutPoints

            For i = 1 To 10
                If TeamList.Item(iTeam).GetScoutRegion(i) > 0 Then iRemainScout = iRemainScout - GetScoutEffortPoints(i)
            Next

            webui.html("#availpoints", iRemainScout & "")

        Else

            webui.html("#scoutpoints", "N/A")
            webui.html("#availpoints", "N/A")

        End If

        Return ControlValues

    End Function

    ''' <summary>
    ''' Returns table HTML for the view chosen by viewoption: 0 is the draft pool, 1000 the
    ''' monitored college players, and any other value the roster of that college TeamID. The mode
    ''' is saved to CollegeView for loadPageItems. CardOrder is cleared first and the pool views
    ''' refill it from slot 1 in display order.
    ''' </summary>
    Public Function loadShowRookies(ByVal webui As WebUI, jsonObj As Object) As Object

        Dim html As New Text.StringBuilder
        Dim sTemp As String
        Dim tempPlayer As clsPlayer
        Dim tempRookie As clsRookie
        Dim sFlag As String
        Dim iCount As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim sxClass As Integer

        Dim iList(800) As Integer
        Dim iRList(800) As Integer
        Dim temp As Integer
        Dim temp2 As Integer

        Dim tempDB As SQLite


        Dim results1 As New List(Of Dictionary(Of String, Object))
        Dim results2 As New List(Of Dictionary(Of String, Object))

        ClearCardOrder()

        Dim iMode As Integer

        iMode = getValueFromJSDataObject(jsonObj, "viewoption")
        CollegeView = iMode

        If iMode = 0 Then

            ' Pre-draft tables show scouted current and potential ratings; later tables show rank,
            ' last rank and school year instead.
            If League.GameDate <= 9 Then 'pre-draft
                html.append("<thead><tr><th>POS</th><th>PLAYER</th><th>HT</th><th>WT</th><th>AGE</th><th>FROM</th><th>COLLEGE</th><th>CURRENT</th><th>POTENTIAL</th><th>PPG</th><th>APG</th><th>RPG</th><th>BPG</th><th>SPG</th></tr></thead>")
            Else
                html.append("<thead><tr><th>RANK</th><th>LAST</th><th>POS</th><th>PLAYER</th><th>HT</th><th>WT</th><th>YEAR</th><th>FROM</th><th>COLLEGE</th><th>PPG</th><th>APG</th><th>RPG</th><th>BPG</th><th>SPG</th></tr></thead>")
            End If

            html.append("<tbody>")

            ' On GameDate 1 to 9 the pool is players with TeamID 500 whose first name is not
            ' "rookie"; GameDate 0 yields only the header. Stats are read from CurrentStatsList at
            ' the same index i, so that list must line up with PlayerList.
            If (League.GameDate > 0) And (League.GameDate <= 9) Then

                iCount = 0

                For i = 1 To PlayerList.Count

                    If (PlayerList.Item(i).TeamID = 500) And (PlayerList.Item(i).GetFirstName <> "rookie") Then
                        tempPlayer = PlayerList.Item(i)


                        iCount = iCount + 1
                        CardOrder(iCount) = tempPlayer.PlayerID

                        sFlag = GetFlagCode(tempPlayer.PlayerID, 1)
                        html.append("<tr><td>" & ConvertPosition(tempPlayer.Position) & "</td><td><a rookieID = " & tempPlayer.PlayerID & " class ='rookie-link'>" & tempPlayer.GetFirstName() & " " & tempPlayer.GetLastName() & "</a></td><td>" & tempPlayer.GetDisplayHeight & "</td><td>" & tempPlayer.Weight & "</td><td>" & tempPlayer.Age & "</td><td>" & sFlag & "</td><td>" & tempPlayer.GetCollege & "</td><td>" & tempPlayer.GetScoutedCredits(1) & "</td><td>" & tempPlayer.GetScoutedPotential(1) & "</td><td>" & Format(CurrentStatsList.Item(i).PPG, "0.0") & "</td><td>" & Format(CurrentStatsList.Item(i).APG, "0.0") & "</td><td>" & Format(CurrentStatsList.Item(i).RPG, "0.0") & "</td><td>" & Format(CurrentStatsList.Item(i).BPG, "0.0") & "</td><td>" & Format(CurrentStatsList.Item(i).SPG, "0.0") & "</td></tr>")
                        tempPlayer = Nothing

                    End If

                Next

            ElseIf League.GameDate >= 10 Then

                ' From GameDate 10 the rookies come first, ordered by Credits, then the players
                ' flagged InNextDraft.
                iCount = 0

                If RookieList.Count() > 0 Then

                    For i = 1 To RookieList.Count
                        iCount = iCount + 1
                        iList(iCount) = RookieList.Item(i).Credits
                        iRList(iCount) = RookieList.Item(i).RookieID
                    Next

                    'happens at end of regular season on release of pre-draft coverage

                    For j = 1 To iCount
                        For i = 1 To (iCount - 1)
                            If iList(i) < iList(i + 1) Then
                                temp = iList(i)
                                iList(i) = iList(i + 1)
                                iList(i + 1) = temp
                                temp2 = iRList(i)
                                iRList(i) = iRList(i + 1)
                                iRList(i + 1) = temp2
                            End If
                        Next
                    Next


                    iCount = 0

                    For i = 1 To RookieList.Count

                        ' The sorted RookieID is used as the RookieList index, which relies on
                        ' each id equalling the rookie's position in the list.
                        tempRookie = RookieList.Item(iRList(i))

                        iCount = iCount + 1
                        CardOrder(iCount) = tempRookie.RookieID

                        sFlag = GetFlagCode(tempRookie.RookieID, 3)

                        ' The rank is the rookie's sorted position and is written onto the rookie
                        ' object, so it persists after this table is built.
                        tempRookie.Rank = i

                        ' Country 1 rookies show their class from Experience 0 to 4 (HS to SR);
                        ' others show their age.
                        If tempRookie.Country = 1 Then
                            If tempRookie.Experience = 0 Then
                                sTemp = "HS"
                            ElseIf tempRookie.Experience = 1 Then
                                sTemp = "FR"
                            ElseIf tempRookie.Experience = 2 Then
                                sTemp = "SO"
                            ElseIf tempRookie.Experience = 3 Then
                                sTemp = "JR"
                            ElseIf tempRookie.Experience = 4 Then
                                sTemp = "SR"
                            End If
                        Else
                            sTemp = tempRookie.Age & ""
                        End If

                        html.append("<tr><td>" & tempRookie.Rank & "</td><td>" & tempRookie.LastRank & "</td><td>" & ConvertPosition(tempRookie.Position) & "</td><td>" & tempRookie.GetFirstName & " " & tempRookie.GetLastName & "</td><td>" & tempRookie.GetDisplayHeight & "</td><td>" & tempRookie.Weight & "</td><td>" & sTemp & "</td><td>" & sFlag & "</td><td>" & tempRookie.GetCollege & "</td><td>" & Format(tempRookie.PPG, "0.0") & "</td><td>" & Format(tempRookie.APG, "0.0") & "</td><td>" & Format(tempRookie.RPG, "0.0") & "</td><td>" & Format(tempRookie.BPG, "0.0") & "</td><td>" & Format(tempRookie.SPG, "0.0") & "</td></tr>")

                        tempRookie = Nothing

                    Next

                End If

                ' iCount is not reset, so these players' CardOrder entries follow the rookies'.
                ' Their rank columns print 0, stats come from DLeagueStatsList at the PlayerList
                ' index, and the school column shows the city of the player's team, or "-" when
                ' TeamID is 0.
                For i = 1 To PlayerList.Count()

                    If PlayerList.Item(i).InNextDraft = True Then

                        tempPlayer = PlayerList.Item(i)

                        iCount = iCount + 1
                        CardOrder(iCount) = tempPlayer.PlayerID

                        sFlag = GetFlagCode(tempPlayer.PlayerID, 1)
                        If tempPlayer.TeamID > 0 Then
                            sTemp = TeamList.Item(tempPlayer.TeamID).GetCityName
                        Else
                            sTemp = "-"
                        End If

                        html.append("<tr><td>" & 0 & "</td><td>0</td><td>" & ConvertPosition(tempPlayer.Position) & "</td><td><div data-tooltip='" & League.GetSaveName(2) & " Select Player' data-position='right center'>" & tempPlayer.GetFirstName() & " " & tempPlayer.GetLastName() & "  <i class='money check alternate icon'></div></td><td>" & tempPlayer.GetDisplayHeight & "</td><td>" & tempPlayer.Weight & "</td><td>" & League.GetSaveName(2) & "</td><td>" & sFlag & "</td><td>" & sTemp & "</td><td>" & Format(DLeagueStatsList.Item(i).PPG, "0.0") & "</td><td>" & Format(DLeagueStatsList.Item(i).APG, "0.0") & "</td><td>" & Format(DLeagueStatsList.Item(i).RPG, "0.0") & "</td><td>" & Format(DLeagueStatsList.Item(i).BPG, "0.0") & "</td><td>" & Format(DLeagueStatsList.Item(i).SPG, "0.0") & "</td></tr>")
                        tempPlayer = Nothing

                    End If

                Next

            End If

            html.append("</tbody>")

        ElseIf iMode = 1000 Then 'viewing monitored players, gather all the players

            html.append("<thead><tr><th>POS</th><th>PLAYER</th><th>SCHOOL</th><th>MPG</th><th>FG%</th><th>3P%</th><th>FT%</th><th>ORB</th><th>DRB</th><th>TRB</th><th>AST</th><th>STL</th><th>BLK</th><th>TOV</th><th>PF</th><th>PTS</th><th>WSSN</th></tr></thead>")
            html.append("<tbody>")
            If UserLoaded > 0 AndAlso (NonPlayerList.Item(UserLoaded).TeamID > 0 And NonPlayerList.Item(UserLoaded).TeamID <= League.NumTeams) Then
            tempDB = New SQLite(League.GetDDSCBPath() + "DDSCBlink.dat", True, False)

            For i = 1 To 100
                If TeamList.Item(League.TeamLoaded).GetRookieFollow(i) > 0 Then
                    results1 = tempDB.loadDataListSQL("SELECT * FROM PlayerList WHERE PlayerID = " & TeamList.Item(League.TeamLoaded).GetRookieFollow(i))

                    sxClass = results1(0)("Potential")

                    ' Potential maps to a star class: 2340 and up gives 10, down through 370 and
                    ' up giving 3, 0 and up giving 2, and negative giving 1. Example: 1000 is at
                    ' least 930 but under 1250, so it gets class 5. The class is also the cell's
                    ' data-sort value.
                    If sxClass >= 2340 Then
                        sxClass = 10
                    ElseIf sxClass >= 2140 Then
                        sxClass = 9
                    ElseIf sxClass >= 1950 Then
                        sxClass = 8
                    ElseIf sxClass >= 1600 Then
                        sxClass = 7
                    ElseIf sxClass >= 1250 Then
                        sxClass = 6
                    ElseIf sxClass >= 930 Then
                        sxClass = 5
                    ElseIf sxClass >= 630 Then
                        sxClass = 4
                    ElseIf sxClass >= 370 Then
                        sxClass = 3
                    ElseIf sxClass >= 0 Then
                        sxClass = 2
                    Else
                        sxClass = 1
                    End If

                    sTemp = GetRatingStarCode(sxClass)

                        iCount = results1(0)("TeamID")
                        results2 = tempDB.loadDataListSQL("SELECT * FROM TeamList WHERE TeamID = " & iCount)

                    html.Append("<tr><td data-sort=" & results1(0)("Position") & ">" & ConvertPosition(results1(0)("Position")) & "</td><td>" & results1(0)("FirstName") & " " & results1(0)("LastName") & " " & results1(0)("BioLine") & "</td><td>" & results2(0)("SchoolName") & "</td><td>" & Format(results1(0)("MPG"), "0.0") & "</td><td>" & Format(results1(0)("FGPct"), ".000") & "</td><td>" & Format(results1(0)("FG3Pct"), ".000") & "</td><td>" & Format(results1(0)("FTPct"), ".000") & "</td><td>" & Format(results1(0)("ORPG"), "0.0") & "</td><td>" & Format(results1(0)("DRPG"), "0.0") & "</td><td>" & Format(results1(0)("RPG"), "0.0") & "</td><td>" & Format(results1(0)("APG"), "0.0") & "</td><td>" & Format(results1(0)("SPG"), "0.0") & "</td><td>" & Format(results1(0)("BPG"), "0.0") & "</td><td>" & Format(results1(0)("TOPG"), "0.0") & "</td><td>" & Format(results1(0)("FPG"), "0.0") & "</td><td>" & Format(results1(0)("PPG"), "0.0") & "</td><td data-sort=" & sxClass & ">" & sTemp & "</td></td></tr>")

                End If
            Next
            End If
            html.append("</tbody>")
        Else

            ' College roster view: the first column's binoculars mark whether the user's team
            ' follows each player.
            html.append("<thead><tr><th><div data-tooltip='click to add or remove player to monitor' data-position='top left'><i class='binoculars icon'></i></div></th><th>POS</th><th>PLAYER</th><th>MPG</th><th>FG%</th><th>3P%</th><th>FT%</th><th>ORB</th><th>DRB</th><th>TRB</th><th>AST</th><th>STL</th><th>BLK</th><th>TOV</th><th>PF</th><th>PTS</th><th>WSSN</th></tr></thead>")
            html.append("<tbody>")
            tempDB = New SQLite(League.GetDDSCBPath() + "DDSCBlink.dat", True, False)
            results1 = tempDB.loadDataListSQL("SELECT * FROM PlayerList WHERE TeamID = " & iMode)

            ' All 15 slots are reset before refilling, so ids from a previously shown team cannot
            ' remain past the last row that loadRookieWatchEdit may look up.
            For i = 1 To 15
                intPIDs(i) = 0
                intPos(i) = 100
            Next

            j = 0
            For Each result In results1
                j = j + 1
                intPIDs(j) = result("PlayerID")
                intPos(j) = result("Position")
            Next

            ' Each roster player is queried again by PlayerID to build the row, in the same order
            ' as intPIDs.
            For i = 1 To j
                results1 = tempDB.loadDataListSQL("SELECT * FROM PlayerList WHERE PlayerID = " & intPIDs(i))

                sxClass = results1(0)("Potential")
                If sxClass >= 2340 Then
                    sxClass = 10
                ElseIf sxClass >= 2140 Then
                    sxClass = 9
                ElseIf sxClass >= 1950 Then
                    sxClass = 8
                ElseIf sxClass >= 1600 Then
                    sxClass = 7
                ElseIf sxClass >= 1250 Then
                    sxClass = 6
                ElseIf sxClass >= 930 Then
                    sxClass = 5
                ElseIf sxClass >= 630 Then
                    sxClass = 4
                ElseIf sxClass >= 370 Then
                    sxClass = 3
                ElseIf sxClass >= 0 Then
                    sxClass = 2
                Else
                    sxClass = 1
                End If

                sTemp = GetRatingStarCode(sxClass)

                ' A player counts as followed when his id appears in any of the 100 follow slots
                ' of the user's team; followed rows get an orange icon, others grey.
                Dim bFollowing As Boolean = False

                If (UserLoaded > 0) Then
                    If NonPlayerList.Item(UserLoaded).TeamID > 0 Then
                        For k = 1 To 100
                            If TeamList.Item(NonPlayerList.Item(UserLoaded).TeamID).GetRookieFollow(k) = intPIDs(i) Then
                                bFollowing = True
                            End If
                        Next
                    End If
                End If

                If bFollowing = False Then
                    html.Append("<tr><td><i class='binoculars icon' style='color:#CCCCCC'></i></td><td data-sort=" & results1(0)("Position") & ">" & ConvertPosition(results1(0)("Position")) & "</td><td>" & results1(0)("FirstName") & " " & results1(0)("LastName") & " " & results1(0)("BioLine") & "</td><td>" & Format(results1(0)("MPG"), "0.0") & "</td><td>" & Format(results1(0)("FGPct"), ".000") & "</td><td>" & Format(results1(0)("FG3Pct"), ".000") & "</td><td>" & Format(results1(0)("FTPct"), ".000") & "</td><td>" & Format(results1(0)("ORPG"), "0.0") & "</td><td>" & Format(results1(0)("DRPG"), "0.0") & "</td><td>" & Format(results1(0)("RPG"), "0.0") & "</td><td>" & Format(results1(0)("APG"), "0.0") & "</td><td>" & Format(results1(0)("SPG"), "0.0") & "</td><td>" & Format(results1(0)("BPG"), "0.0") & "</td><td>" & Format(results1(0)("TOPG"), "0.0") & "</td><td>" & Format(results1(0)("FPG"), "0.0") & "</td><td>" & Format(results1(0)("PPG"), "0.0") & "</td><td data-sort=" & sxClass & ">" & sTemp & "</td></tr>")
                Else
                    html.Append("<tr><td><i class='binoculars icon' style='color:#F39C12'></i></td><td data-sort=" & results1(0)("Position") & ">" & ConvertPosition(results1(0)("Position")) & "</td><td>" & results1(0)("FirstName") & " " & results1(0)("LastName") & " " & results1(0)("BioLine") & "</td><td>" & Format(results1(0)("MPG"), "0.0") & "</td><td>" & Format(results1(0)("FGPct"), ".000") & "</td><td>" & Format(results1(0)("FG3Pct"), ".000") & "</td><td>" & Format(results1(0)("FTPct"), ".000") & "</td><td>" & Format(results1(0)("ORPG"), "0.0") & "</td><td>" & Format(results1(0)("DRPG"), "0.0") & "</td><td>" & Format(results1(0)("RPG"), "0.0") & "</td><td>" & Format(results1(0)("APG"), "0.0") & "</td><td>" & Format(results1(0)("SPG"), "0.0") & "</td><td>" & Format(results1(0)("BPG"), "0.0") & "</td><td>" & Format(results1(0)("TOPG"), "0.0") & "</td><td>" & Format(results1(0)("FPG"), "0.0") & "</td><td>" & Format(results1(0)("PPG"), "0.0") & "</td><td data-sort=" & sxClass & ">" & sTemp & "</td></td></tr>")
                End If
            Next

            html.append("</tbody>")
        End If

        Return html.ToString()

    End Function

    ''' <summary>
    ''' Switches region iRegion of iTeam on or off. Switching on is allowed when the cost of the
    ''' other active regions plus this region's cost is at most iScoutPoints; then the region is set
    ''' to 1 and "ok" is Y, otherwise it is set to 0 and "ok" is N. Switching off sets 0 and adds no
    ''' "ok" key. Example: budget 42, others 30, new cost 15 gives 45 &gt; 42, so it is refused; a
    ''' cost of 12 makes exactly 42 and is accepted.
    ''' </summary>
    Public Function loadUpdateScout(ByVal webui As WebUI, jsonObj As Object) As Object
        Dim ControlValues As New Dictionary(Of String, Object)

        Dim bval As Boolean = getValueFromJSDataObject(jsonObj, "bVal")
        Dim iRegion As Integer = getValueFromJSDataObject(jsonObj, "iRegion")
        Dim iRegion2 As Integer = 0
        Dim i As Integer
        Dim j As Integer

        If bval = True Then


            Dim iCost As Integer
            iCost = GetScoutEffortPoints(iRegion)

            ' The region being toggled is left out of the sum so its own current state is not
            ' counted twice.
            For i = 1 To 10
                If i <> iRegion Then
                    If TeamList.Item(iTeam).GetScoutRegion(i) > 0 Then iRegion2 = iRegion2 + GetScoutEffortPoints(i)
                End If
            Next

            If iRegion2 + iCost > iScoutPoints Then

                TeamList.Item(iTeam).SetScoutRegion(0, iRegion)
                ControlValues.Add("ok", "N")

            Else

                TeamList.Item(iTeam).SetScoutRegion(1, iRegion)
                ControlValues.Add("ok", "Y")

            End If

        Else

            TeamList.Item(iTeam).SetScoutRegion(0, iRegion)

        End If

        ' Remaining points are recomputed after the change, as in loadTeam, so the page shows the
        ' new balance.
        Dim iRemainScout As Integer = iScoutPoints

        For j = 1 To 10
            If TeamList.Item(iTeam).GetScoutRegion(j) > 0 Then iRemainScout = iRemainScout - GetScoutEffortPoints(j)
        Next

        webui.html("#availpoints", iRemainScout & "")

        Return ControlValues

    End Function

    ''' <summary>
    ''' Adds or removes the player in the clicked roster row on the user's team watch list of 100
    ''' slots. "onblock" is Y only when the player was added; users without a team and spectators
    ''' (UserLoaded 0) get N with no change.
    ''' </summary>
    Public Function loadRookieWatchEdit(ByVal webui As WebUI, jsonObj As Object) As Object
        Dim ControlValues As New Dictionary(Of String, Object)

        ' The row index arrives zero-based while intPIDs starts at slot 1, hence the + 1.
        Dim Row As Integer = getValueFromJSDataObject(jsonObj, "row") + 1
        Dim i As Integer
        Dim bOnList As Boolean = False
        Dim bFull As Boolean = False
        Dim iSpot As Integer = 0

        If UserLoaded > 0 Then
            If NonPlayerList.Item(UserLoaded).TeamID > 0 Then

                ' The scan stops at the first slot holding this player, for removal, or the first
                ' empty slot, for adding; setting i to 100 ends the loop once Next steps past it.
                ' The list is full only when slot 100 is reached holding neither.
                For i = 1 To 100
                    If TeamList.Item(NonPlayerList.Item(UserLoaded).TeamID).GetRookieFollow(i) = intPIDs(Row) Then
                        bOnList = True
                        iSpot = i
                        i = 100
                    ElseIf TeamList.Item(NonPlayerList.Item(UserLoaded).TeamID).GetRookieFollow(i) = 0 Then
                        bOnList = False
                        iSpot = i
                        i = 100
                    ElseIf i = 100 Then
                        bFull = True
                    End If
                Next

                If bFull = False Then

                    If bOnList = True Then

                        ControlValues.Add("onblock", "N")

                        ' Removal shifts slots iSpot + 1 to 100 down by one and zeroes slot 100,
                        ' keeping the list packed so the first 0 marks its end. Example: 7, 9, 12,
                        ' 0 with 9 removed from spot 2 becomes 7, 12, 0, 0.
                        For i = iSpot To 99
                            TeamList.Item(NonPlayerList.Item(UserLoaded).TeamID).SetRookieFollow(TeamList.Item(NonPlayerList.Item(UserLoaded).TeamID).GetRookieFollow(i + 1), i)
                        Next

                        TeamList.Item(NonPlayerList.Item(UserLoaded).TeamID).SetRookieFollow(0, 100)

                    Else

                        ControlValues.Add("onblock", "Y")

                        TeamList.Item(NonPlayerList.Item(UserLoaded).TeamID).SetRookieFollow(intPIDs(Row), iSpot)

                    End If

                Else

                    ControlValues.Add("onblock", "N")
                    ' When the list is full the player is not added and a toast asks the user to
                    ' remove someone first.
                    g_webUI.executeJavaScript("_e.include.msgboxToast('You have filled up your watch list. Please remove someone to add another player')")

                End If

            Else

                ControlValues.Add("onblock", "N") 'coach or owner

            End If

        Else

            ControlValues.Add("onblock", "N") 'spectator

        End If

        ControlValues.Add("teamview", iTeam)

        Return ControlValues

    End Function

End Class
