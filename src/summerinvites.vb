' Lets one team fill its summer roster by inviting young unsigned players, then ends the invite
' phase for the whole league. OnLoadEnd works out which team is shown and stores it in iTeam. The
' invite flags, available list, roster list and add invite all read iTeam, so OnLoadEnd must set
' it before they give team results. loadShowAvailable refills CardOrder in table row order, which
' OnLoadStart enables through UseCardOrder. loadAddInvite writes straight into SummerTeamList and
' PlayerList, and loadAdvance runs the league-wide end of invites.
Imports ElectricUI
Imports System.Collections.Specialized
Imports System.Drawing

Public Class summerinvites
    Inherits BasePageHandler
    Implements ICustomPageBackground
    ''' <summary>
    ''' Player ID from the latest add request; set back to 0 on load and after a successful add.
    ''' </summary>
    Dim intPlayerChosen As Integer
    ''' <summary>
    ''' Team shown on this page, or 0 for none; set only in OnLoadEnd.
    ''' </summary>
    Dim iTeam As Integer
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As NameValueCollection)
        ' Update form
        ' Set surface page.
        sActiveForm = "Invites"
        UseCardOrder = True

    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As NameValueCollection)
        Dim clsTeamData As New Generic.List(Of Dictionary(Of String, Object))
        Dim s As String

        ' No loaded user gives no team; a non-player with a TeamID above 0 gets that team; anyone
        ' else falls back to League.TeamLoaded. For example, a user whose TeamID is 7 gets iTeam
        ' 7.
        If UserLoaded = 0 Then
            iTeam = 0
        ElseIf NonPlayerList(UserLoaded).TeamID > 0 Then
            iTeam = NonPlayerList(UserLoaded).TeamID
        Else
            iTeam = League.TeamLoaded
        End If

        If iTeam > 0 Then

            'PB4.2
            Dim hex As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(iTeam).PrimeColor))
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & TeamList(iTeam).GetLogoPath() & "> Summer Roster Invites")
            s = "<image src='disk://graphics/logos/" & TeamList(iTeam).GetLogoPath() & "' height='50px' width='50px'>"
            webui.html("#invteamlogo", s, False)
            s = "<div class='ui huge label' style='background-color:" & hex & "; color:white;margin-top:3px'>" & UCase(TeamList(iTeam).GetCityName() & " " & TeamList(iTeam).GetTeamName()) & "</div>"
            webui.html("#invteamname", s, False)
        Else
            ' With no team the header shows the league logo, and both team placeholders are
            ' emptied so no earlier team's logo or name stays on screen.
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(1) & "> Summer Roster Invites")
            s = ""
            webui.html("#invteamlogo", s, False)
            webui.html("#invteamname", s, False)

        End If
        intPlayerChosen = 0

    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)
        ' The page is about to shut down. 
        ' Not required but a good place to do any clean-up actions.
        ' i.e. clean up any resources that are used and will not be deallocated automatically.
    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        ' Return the URL of the background image
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns two Y/N flags. "active" is N only in a multiplayer league with a user loaded.
    ''' "allowinvite" is Y only when iTeam is 1 to 32, the viewer may edit (no user, or the team's
    ''' GM outside multiplayer) and the summer roster holds fewer than 12, so 11 players gives Y and
    ''' 12 gives N.
    ''' </summary>
    Function returnItems(webui As WebUI, jsonObj As Object)
        Dim clsData As New Generic.Dictionary(Of String, Object)

        If League.IsMPLeague And UserLoaded > 0 Then
            clsData.Add("active", "N")
        Else
            clsData.Add("active", "Y")
        End If
        If iTeam > 0 And iTeam <= 32 Then
            If UserLoaded = 0 Or (TeamList(iTeam).GMID = UserLoaded And Not League.IsMPLeague) Then
                If SummerTeamList(iTeam).NumPlayers < 12 Then
                    clsData.Add("allowinvite", "Y")
                Else
                    clsData.Add("allowinvite", "N")
                End If
            Else
                clsData.Add("allowinvite", "N")

            End If
        Else
            clsData.Add("allowinvite", "N")

        End If

        Return clsData

    End Function

    ''' <summary>
    ''' Builds the table of players a team may invite, filtered by the five position checkboxes;
    ''' bolPos slot 0 is unused. A missing key converts Nothing to False, which hides that position.
    ''' </summary>
    Function loadShowAvailable(webui As WebUI, jsonObj As Object)
        Dim sb As New System.Text.StringBuilder
        Dim d, i As Integer
        Dim bOK As Boolean
        Dim thisrating As String

        Dim bolPos(5) As Boolean
        Dim sRating As Integer


        bolPos(1) = CType(HelperLib.getValueFromJSDataObject(jsonObj, "pos1", Nothing), Boolean)
        bolPos(2) = CType(HelperLib.getValueFromJSDataObject(jsonObj, "pos2", Nothing), Boolean)
        bolPos(3) = CType(HelperLib.getValueFromJSDataObject(jsonObj, "pos3", Nothing), Boolean)
        bolPos(4) = CType(HelperLib.getValueFromJSDataObject(jsonObj, "pos4", Nothing), Boolean)
        bolPos(5) = CType(HelperLib.getValueFromJSDataObject(jsonObj, "pos5", Nothing), Boolean)

        ' CardOrder is cleared first so that entries 1 to i match the table rows exactly; i counts
        ' the rows written.
        ClearCardOrder()
        'PB4.2 Table format
        sb.Append("<thead><tr><th>pid</th><th>Pos</th><th>Name</th><th>Age</th><th>HT</th><th>WT</th><th>FGI</th><th>FGJ</th><th>FT</th><th>SCR</th><th>PAS</th><th>HDL</th><th>ORB</th><th>DRB</th><th>DEF</th><th>BLK</th><th>STL</th><th>DRFL</th><th>DI</th><th>IQ</th><th>OVR</th></tr></thead>")
        sb.Append("<tbody>")

        i = 0

        For d = 1 To PlayerList.Count()
            With PlayerList(d)
                ' Eligible means: no team, age 27 or under, experience 3 or under, credits under
                ' 930 unless experience is 0, not already invited, not an RFA, no rights held, and
                ' Country 1, experience or a draft round. A drafted rookie with 0 experience
                ' passes whatever his credits are.
                If PlayerList(d).TeamID = 0 And PlayerList(d).Age <= 27 And PlayerList(d).GetExperience(1) <= 3 And (PlayerList(d).Credits < 930 Or PlayerList(d).GetExperience(1) = 0) And PlayerList(d).OwnedBy = 0 And Not PlayerList(d).IsRFA And (PlayerList(d).Country = 1 Or PlayerList(d).GetExperience(1) > 0 Or PlayerList(d).DraftRound > 0) And PlayerList(d).RightsHeld = 0 Then
                    bOK = True
                    ' Position indexes bolPos directly, so an unchecked position drops the player.
                    If bolPos(.Position) = False Then bOK = False
                    If bOK Then
                        i = i + 1
                        CardOrder(i) = .PlayerID

                        ' The numeric rating goes into data-sort so the OVR column sorts by number
                        ' while showing star markup; height uses the same trick.
                        sRating = GetRating(.PlayerID)
                        thisrating = GetRatingSmallStarCode(sRating)

                        'PB4.2 New Table format
                        sb.Append("<tr><td>" & .PlayerID & "</td><td>" & ConvertPosition(.Position) & "</td><td><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName() & " " & .GetLastName() & "</a></td><td>" & .Age & "</td><td data-sort=" & .Height & ">" & .GetDisplayHeight() & "</td><td>" & .Weight & "</td><td>" & DisplayFGRating(.PlayerID, "I") & "</td><td>" & DisplayFGRating(.PlayerID, "O") & "</td><td>" & .GetFT(3) & "</td><td>" & .GetScoring(3) & "</td><td>" & .GetPassing(3) & "</td><td>" & .GetHandling(3) & "</td><td>" & .GetOReb(3) & "</td><td> " & .GetDReb(3) & "</td><td>" & .GetDefender(3) & "</td><td>" & .GetBlock(3) & "</td><td>" & .GetSteal(3) & "</td><td>" & .GetDrawFoul(3) & "</td><td>" & .GetDiscipline(3) & "</td><td>" & .GetBballIQ(3) & "</td><td data-sort=" & sRating & ">" & thisrating & "</td></tr>")

                    End If
                End If
            End With
        Next
        sb.Append("</tbody>")

        Return sb.ToString()

    End Function


    ''' <summary>
    ''' Lists roster slots 1 to 12 and skips empty slots (0). Each row keeps its slot number, so
    ''' gaps keep their numbering.
    ''' </summary>
    Function loadShowRoster(webui As WebUI, jsonObj As Object)
        Dim stringb As New System.Text.StringBuilder
        Dim s As String
        Dim j, p As Integer
        stringb.Append("<thead><tr><th>Player</th></tr></thead>")
        stringb.Append("<tbody>")
        If iTeam > 0 And iTeam <= 32 Then
            For j = 1 To 12
                If SummerTeamList(iTeam).GetCurrentPlayers(j) > 0 Then
                    p = SummerTeamList(iTeam).GetCurrentPlayers(j)
                    stringb.Append("<tr><td>" & j & ". <a playerID=" & p & " class='player-link'>" & ConvertPosition(PlayerList(p).Position) & " " & PlayerList(p).GetFirstName() & " " & PlayerList(p).GetLastName() & "</a></td></tr>")


                End If
            Next
        End If
        stringb.Append("</tbody>")
        s = stringb.ToString()
        Return s
    End Function

    ''' <summary>
    ''' Puts the requested player into the next roster slot when a team is set, the roster has room
    ''' and the player is not already owned. With 4 players the new one lands in slot 5. If any
    ''' guard fails, the dictionary comes back without an allowinvite key.
    ''' </summary>
    Function loadAddInvite(webui As WebUI, jsonObj As Object)
        Dim clsData As New Generic.Dictionary(Of String, Object)

        intPlayerChosen = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iPlayer", Nothing))
        If intPlayerChosen > 0 AndAlso iTeam > 0 AndAlso SummerTeamList.Item(iTeam).NumPlayers < 12 AndAlso PlayerList.Item(intPlayerChosen).OwnedBy = 0 Then
            SummerTeamList.Item(iTeam).NumPlayers += 1
            SummerTeamList.Item(iTeam).SetCurrentPlayers(intPlayerChosen, SummerTeamList.Item(iTeam).NumPlayers)
            ' Marking the player owned makes loadShowAvailable leave him out and blocks a second
            ' invite of the same player.
            PlayerList.Item(intPlayerChosen).OwnedBy = iTeam
            intPlayerChosen = 0

            If Not League.IsMPLeague Then
                ' Runs only outside multiplayer leagues, after every successful invite.
                SignSummerLeague(False, False, True)
            End If

            ' Recomputes allowinvite with the same rules as returnItems, using the new player
            ' count.
            If UserLoaded = 0 Or (TeamList(iTeam).GMID = UserLoaded And Not League.IsMPLeague) Then
                If SummerTeamList(iTeam).NumPlayers < 12 Then
                    clsData.Add("allowinvite", "Y")
                Else
                    clsData.Add("allowinvite", "N")
                End If
            Else
                clsData.Add("allowinvite", "N")

            End If
        End If

        Return clsData
    End Function

    ''' <summary>
    ''' Works only through EndInvites' side effects and always returns Nothing.
    ''' </summary>
    Function loadAdvance(webui As WebUI, jsonObj As Object)


        EndInvites()


        Return Nothing
    End Function

    ''' <summary>
    ''' Order matters: check the summer end, sign players, initialise every team's summer roster,
    ''' set up summer stats, advance one day, then reset player counters.
    ''' </summary>
    Public Sub EndInvites()
        Dim i As Integer
        Dim tempRoster As New CRosterSummerSetup
        SummerCheckEnd()

        'Sign summer players
        SignSummerLeague(True, True, True)

        For i = 1 To League.NumTeams
            tempRoster.Initialize(i, False)
        Next

        'Add Leader, summer League
        SetupSummerStats()

        'call processdate to setup game days so correct number of games played are processed
        AdvanceDate(1)


        ' Drops each player's game stats list and zeroes the monthly and weekly games and scores,
        ' so the summer tallies start from nothing.
        For i = 1 To PlayerList.Count
            PlayerList(i).clsGameStatsList = Nothing
            PlayerList(i).MonthG = 0
            PlayerList(i).MonthScore = 0
            PlayerList(i).WeekG = 0
            PlayerList(i).WeekScore = 0
        Next


    End Sub



End Class
