' Drives a team strategy page. When the page loads, it draws a banner for the loaded team and
' fills the player dropdowns. It uses that team's roster and, when one is scheduled, the roster of
' its next opponent. Both rosters are sorted by last name, then first name. The remaining public
' functions are called from the page's JavaScript with a JSON object. They read or write strategy
' values, defensive slots and per-player instructions on `TeamList.Item(League.TeamLoaded)`, and
' their dictionaries go back to the script. Every one of them indexes by `League.TeamLoaded`,
' which `OnLoadEnd` raises to 1 when it is zero or less. `Option Strict Off` is what lets the
' functions omit a return type and lets results of `getValueFromJSDataObject` be assigned straight
' to `Integer` and `Boolean` variables.
Option Strict Off
Option Explicit On

Public Class strategy

    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground
  
    ''' <summary>
    ''' HTML colour string built from the team's primary colour in `OnLoadEnd` and used only for the
    ''' banner background there.
    ''' </summary>
    Dim sColor As String
  

    ''' <summary>
    ''' Sets the shared `sActiveForm` marker to "Strategy" as soon as the page begins loading,
    ''' before `OnLoadEnd` runs.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        sActiveForm = "Strategy"
    End Sub
    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)
      
    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)

        Dim strToday As String
        Dim sTempStr As String
        Dim sWinLoss As String
        Dim sSalary As String
        Dim nCS As String
        Dim sName(20) As String
        Dim sListName(20) As String
        Dim lPlayerID(20) As Integer
        Dim nPlayer As Integer
        Dim lTemp As Integer
        Dim ii As Integer
        Dim iDone As Boolean
        Dim sTemp As String
        Dim nTemp2 As Integer
        Dim lSwap As Integer
        Dim nTeam As Integer
        Dim dPPG As Double
        Dim dOPPG As Double
        Dim dAPG As Double
        Dim dRPG As Double
        Dim strStreak As String
        Dim sb As New System.Text.StringBuilder
        Dim sd As New System.Text.StringBuilder
        Dim sd2 As New System.Text.StringBuilder

        ' The centre header shows the league name, preceded by its logo only when the logo file is
        ' found under the logo path.
        sTemp = League.GetLeagueName(League.LeagueLoaded)
        If FileExists(League.GetLogoPath() & League.GetLeagueLogoPath(League.LeagueLoaded)) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & "> " & sTemp)
        Else
            webui.setCenterWindowRegion(sTemp)
        End If

        strToday = GetToday()
        webui.setRightWindowRegion(strToday)

        ' A team index of zero or less is written back as 1, so this and every later `TeamList`
        ' lookup on this page gets an index from 1 up.
        If League.TeamLoaded <= 0 Then
            League.TeamLoaded = 1
        End If
        With TeamList.Item(League.TeamLoaded)

            ' `PrimeColor` is an OLE colour integer; `FromOle` turns it into a `Color` and
            ' `ToHtml` gives the string used in the CSS below.
            sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.PrimeColor))

            sWinLoss = CStr(.Wins) & "-" & CStr(.Losses)

            ' Only team IDs up to 32 show a cap figure; higher IDs show "N/A", while salary is
            ' shown either way. Format "0,000" pads small values, so 5 becomes "0,005".
            If .TeamID <= 32 Then
                sSalary = "$" & Format(.TeamSalary, "0,000")
                nCS = "$" & Format(.CapStatus, "0,000")
            Else
                sSalary = "$" & Format(.TeamSalary, "0,000")
                nCS = "N/A"
            End If

            ' The per-game averages are only divided out when at least one game has been played,
            ' so a team with no games shows 0.0 and "-" instead of dividing by zero. For example,
            ' 820 points over 10 games gives a PPG of 82.0, and RPG adds offensive and defensive
            ' rebounds before dividing.
            If TeamStatsList.Item(.TeamID).TeamG > 0 Then
                dPPG = TeamStatsList.Item(.TeamID).TeamPoints / TeamStatsList.Item(.TeamID).TeamG
                dOPPG = TeamStatsList.Item(.TeamID).OpponentPoints / TeamStatsList.Item(.TeamID).TeamG
                dAPG = TeamStatsList.Item(.TeamID).TeamAssists / TeamStatsList.Item(.TeamID).TeamG
                dRPG = (TeamStatsList.Item(.TeamID).TeamOffRebounds + TeamStatsList.Item(.TeamID).TeamDefRebounds) / TeamStatsList.Item(.TeamID).TeamG
                strStreak = GetStreak(.TeamID)
            Else
                dPPG = 0
                dOPPG = 0
                dAPG = 0
                dRPG = 0
                strStreak = "-"
            End If

            ' The banner is a gradient from the team colour to half-transparent black. It has a
            ' faded copy of the logo clipped into a box at the right, and a grid pulled back up
            ' over it with negative margins. That grid holds the logo, the city and team name, and
            ' eight statistic columns whose widths add up to 100% (12+12+9+9+9+9+20+20).
            sTempStr = "<div class='column' style='height:114px; width:100%; background-color:" & sColor & "; background-image: linear-gradient(to right, " & sColor & " , rgba(0,0,0,0.5));'>"

            sTempStr = sTempStr & "<div style='overflow:hidden; position:relative; left:720px; top:-15px; width:300px; height:114px'>"
            sTempStr = sTempStr & "<img style='position:absolute; opacity:0.3; left:0px; top:-110px; width:300px' src=disk://graphics/logos/" & .GetLogoPath() & ">"
            sTempStr = sTempStr & "</div>"

            sTempStr = sTempStr & "<div class='ui two column grid' style='margin-top:-118px'>"
            sTempStr = sTempStr & "<div class='column' style='width:120px'><img class='ui image' style='margin-top:-13px' src='disk://graphics/logos/" & .GetLogoPath() & "'></div>" 'image fixed to 120 wide
            sTempStr = sTempStr & "<div class='column' style='width:1600px; margin-top:-22px'>"
            sTempStr = sTempStr & "<font style='color:#ffffff; font-family:Sessions; font-size:80px; letter-spacing: 1px'><b>" & UCase(.GetCityName) & "</b> " & UCase(.GetTeamName) & "</font>"
            sTempStr = sTempStr & "<div class='ui divider' style='margin-top:-15px'></div>"
            sTempStr = sTempStr & "<div class='ui eight column grid' style='margin-top:-22px'>"
            sTempStr = sTempStr & "<div class='column' style='width:12%'>"
            sTempStr = sTempStr & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sWinLoss & "</div><div class='label' style='color:white'>Record</div></div></div>"
            sTempStr = sTempStr & "<div class='column' style='width:12%'>"
            sTempStr = sTempStr & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & strStreak & "</div><div class='label' style='color:white'>Streak</div></div></div>"
            sTempStr = sTempStr & "<div class='column' style='width:9%'>"
            sTempStr = sTempStr & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(dPPG, "0.0") & "</div><div class='label' style='color:white'>PPG</div></div></div>"
            sTempStr = sTempStr & "<div class='column' style='width:9%'>"
            sTempStr = sTempStr & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(dOPPG, "0.0") & "</div><div class='label' style='color:white'>OPPG</div></div></div>"
            sTempStr = sTempStr & "<div class='column' style='width:9%'>"
            sTempStr = sTempStr & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(dAPG, "0.0") & "</div><div class='label' style='color:white'>APG</div></div></div>"
            sTempStr = sTempStr & "<div class='column' style='width:9%'>"
            sTempStr = sTempStr & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(dRPG, "0.0") & "</div><div class='label' style='color:white'>RPG</div></div></div>"
            sTempStr = sTempStr & "<div class='column' style='width:20%'>"
            sTempStr = sTempStr & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sSalary & "</div><div class='label' style='color:white'>Team Salary</div></div></div>"
            sTempStr = sTempStr & "<div class='column' style='width:20%'>"
            sTempStr = sTempStr & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & nCS & "</div><div class='label' style='color:white'>Cap Status</div></div></div>"
            sTempStr = sTempStr & "</div></div></div></div></div>"

            ' `If(sTempStr, "")` substitutes an empty string if the banner string were `Nothing`.
            webui.html("#teambanner", If(sTempStr, ""))

        End With

        ' The arrays are declared with an upper bound of 20, and only slots 1 to 20 are used, so
        ' slot 0 is left empty.
        For ii = 1 To 20
            sName(ii) = ""
            sListName(ii) = ""
            lPlayerID(ii) = 0
        Next ii

        nPlayer = 0

        ' Every player on the roster is kept when the team ID is above 32; otherwise only players
        ' whose `Inactive` flag is False are kept. `sName` joins last and first name with no space
        ' and serves only as the sort key, while `sListName` is the "First Last" text shown in the
        ' list.
        For ii = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
            If League.TeamLoaded > 32 Or PlayerList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(ii)).Inactive = False Then
                nPlayer = nPlayer + 1
                sName(nPlayer) = PlayerList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(ii)).GetLastName & PlayerList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(ii)).GetFirstName
                sListName(nPlayer) = PlayerList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(ii)).GetFirstName & " " & PlayerList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(ii)).GetLastName
                lPlayerID(nPlayer) = PlayerList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(ii)).PlayerID
            End If
        Next ii

        ' This is a bubble sort over slots 1..nPlayer. Each pass moves the largest key to the end,
        ' so the upper bound `nTemp2` shrinks by one, and the loop stops after a pass with no
        ' swap. The three arrays are swapped together so each name stays with its player ID. With
        ' zero or one player, the inner loop does not run and the first pass ends it. For example,
        ' keys "SmithAl", "JonesBo" are swapped on the first pass.
        nTemp2 = nPlayer
        Do
            iDone = True
            For ii = 1 To nTemp2 - 1
                If sName(ii) > sName(ii + 1) Then
                    sTemp = sName(ii)
                    sName(ii) = sName(ii + 1)
                    sName(ii + 1) = sTemp
                    sTemp = sListName(ii)
                    sListName(ii) = sListName(ii + 1)
                    sListName(ii + 1) = sTemp
                    lSwap = lPlayerID(ii)
                    lPlayerID(ii) = lPlayerID(ii + 1)
                    lPlayerID(ii + 1) = lSwap
                    iDone = False
                End If
            Next ii
            nTemp2 = nTemp2 - 1
        Loop Until iDone = True

        ' `sb` starts with a "--no selection--" item whose value is 0 and goes to the five
        ' defensive player dropdowns. `sd` gets the same player items without that entry and goes
        ' to `#ddselectplayer`, which holds the player list used for instructions. Each item's
        ' `data-value` is the player ID.
        sb.Append("<div Class='item' data-value='0'><i>--no selection--</i></div>")
        For ii = 1 To nPlayer
            sd.Append("<div Class='item' data-value=" & lPlayerID(ii) & ">" & sListName(ii) & "</div>")
            sb.Append("<div Class='item' data-value=" & lPlayerID(ii) & ">" & sListName(ii) & "</div>")
        Next ii

        webui.html("#ddselectdefplayer1", sb.ToString())
        webui.html("#ddselectdefplayer2", sb.ToString())
        webui.html("#ddselectdefplayer3", sb.ToString())
        webui.html("#ddselectdefplayer4", sb.ToString())
        webui.html("#ddselectdefplayer5", sb.ToString())
        webui.html("#ddselectplayer", sd.ToString())

        ' The opponent is found by scanning schedule days from the current game date through day
        ' 365 and checking every game on each day. When the loaded team is home or visitor,
        ' `nTeam` takes the other side, and if a day has several matches the last one wins.
        ' Setting `ii` to 365 makes the `Next` step end the loop right after the first day that
        ' yields an opponent. A game date of 0 skips all of this and leaves only the empty choice.
        If League.TeamLoaded > 0 And League.GameDate <> 0 Then
            nTeam = 0
            For ii = League.GameDate To 365
                For lTemp = 1 To ScheduleList(ii).Count()
                    If ScheduleList(ii).Item(lTemp).Home = League.TeamLoaded Then
                        nTeam = ScheduleList(ii).Item(lTemp).Visitor
                    ElseIf ScheduleList(ii).Item(lTemp).Visitor = League.TeamLoaded Then
                        nTeam = ScheduleList(ii).Item(lTemp).Home
                    End If
                Next lTemp
                If nTeam > 0 Then
                    ii = 365
                End If
            Next ii

            ' The same arrays are cleared and reused for the opponent's roster, which is filtered
            ' and sorted exactly as above.
            For ii = 1 To 20
                sName(ii) = ""
                sListName(ii) = ""
                lPlayerID(ii) = 0
            Next ii

            nPlayer = 0

            ' When no game is found, `nTeam` stays 0, `nPlayer` stays 0, and the matchup lists get
            ' only the no-selection item.
            If nTeam > 0 Then
                For ii = 1 To TeamList.Item(nTeam).NumPlayers
                    If nTeam > 32 Or PlayerList.Item(TeamList.Item(nTeam).GetCurrentPlayers(ii)).Inactive = False Then
                        nPlayer = nPlayer + 1
                        sName(nPlayer) = PlayerList.Item(TeamList.Item(nTeam).GetCurrentPlayers(ii)).GetLastName & PlayerList.Item(TeamList.Item(nTeam).GetCurrentPlayers(ii)).GetFirstName
                        sListName(nPlayer) = PlayerList.Item(TeamList.Item(nTeam).GetCurrentPlayers(ii)).GetFirstName & " " & PlayerList.Item(TeamList.Item(nTeam).GetCurrentPlayers(ii)).GetLastName
                        lPlayerID(nPlayer) = PlayerList.Item(TeamList.Item(nTeam).GetCurrentPlayers(ii)).PlayerID
                    End If
                Next ii

                nTemp2 = nPlayer
                Do
                    iDone = True
                    For ii = 1 To nTemp2 - 1
                        If sName(ii) > sName(ii + 1) Then
                            sTemp = sName(ii)
                            sName(ii) = sName(ii + 1)
                            sName(ii + 1) = sTemp
                            sTemp = sListName(ii)
                            sListName(ii) = sListName(ii + 1)
                            sListName(ii + 1) = sTemp
                            lSwap = lPlayerID(ii)
                            lPlayerID(ii) = lPlayerID(ii + 1)
                            lPlayerID(ii + 1) = lSwap
                            iDone = False
                        End If
                    Next ii
                    nTemp2 = nTemp2 - 1
                Loop Until iDone = True
            End If

            sd2.Append("<div Class='item' data-value='0'><i>--no selection--</i></div>")
            For ii = 1 To nPlayer
                sd2.Append("<div Class='item' data-value=" & lPlayerID(ii) & ">" & sListName(ii) & "</div>")
            Next ii

            webui.html("#ddselectdefmatchup1", sd2.ToString())
            webui.html("#ddselectdefmatchup2", sd2.ToString())
            webui.html("#ddselectdefmatchup3", sd2.ToString())
            webui.html("#ddselectdefmatchup4", sd2.ToString())
            webui.html("#ddselectdefmatchup5", sd2.ToString())
        Else
            ' Without a current game date, the five matchup dropdowns still get a single "--no
            ' selection--" item so they are never left empty.
            sd2.Append("<div Class='item' data-value='0'><i>--no selection--</i></div>")

            webui.html("#ddselectdefmatchup1", sd2.ToString())
            webui.html("#ddselectdefmatchup2", sd2.ToString())
            webui.html("#ddselectdefmatchup3", sd2.ToString())
            webui.html("#ddselectdefmatchup4", sd2.ToString())
            webui.html("#ddselectdefmatchup5", sd2.ToString())
        End If

    End Sub
    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI)
      
    End Sub
    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub

    ''' <summary>
    ''' Supplies the fixed page background image through the custom background interface.
    ''' </summary>
    Public Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Called from the page script to load the current settings. Edit rights are checked first. In
    ''' local mode, the user must be the team's coach in slot 1; otherwise the user must be its GM.
    ''' A `UserLoaded` of 0 is always allowed. Without rights, the use-coach flag is reported as
    ''' False, the matchup dropdowns are replaced by one blank item, and the matchups sent back are
    ''' zeroed. The depth and assignment values are still reported. The returned keys are active,
    ''' usecoach, offstrat, defstrat, def1-5, da1-5 and dm1-5.
    ''' </summary>
    Public Function returnItems(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim D As New Dictionary(Of String, Object)
        Dim nTemp As Integer
        Dim blnActive As Boolean
        Dim blnUseCoach As Boolean
        Dim nOff As Integer
        Dim nDef1 As Integer
        Dim nDefAssign(5) As Integer
        Dim nDefMatchup(5) As Integer
        Dim nDefDepth(5) As Integer
        Dim sb As New System.Text.StringBuilder

        blnActive = False

        If League.LocalMode = True Then
            If TeamList.Item(League.TeamLoaded).GetCoachID(1) = UserLoaded Or UserLoaded = 0 Then
                blnActive = True
                blnUseCoach = TeamList.Item(League.TeamLoaded).UseCoachSetting
            Else
                blnActive = False
                blnUseCoach = False
            End If
        Else
            If (TeamList.Item(League.TeamLoaded).GMID = UserLoaded Or UserLoaded = 0) Then
                blnActive = True
                blnUseCoach = TeamList.Item(League.TeamLoaded).UseCoachSetting
            Else
                blnActive = False
                blnUseCoach = False
            End If
        End If

        ' Offensive and man-to-man defensive strategy numbers are read as stored; this page sets
        ' them through `loadSetOffense` and `loadSetDefense`.
        nOff = TeamList.Item(League.TeamLoaded).OffStrat
        nDef1 = TeamList.Item(League.TeamLoaded).DefM2MStrat

        ' Each of the five defensive slots carries a depth, an assignment and a matchup value,
        ' read here by slot number 1 to 5.
        For nTemp = 1 To 5
            nDefDepth(nTemp) = TeamList.Item(League.TeamLoaded).GetDefDepth(nTemp)
            nDefAssign(nTemp) = TeamList.Item(League.TeamLoaded).GetDefAssign(nTemp)
            nDefMatchup(nTemp) = TeamList.Item(League.TeamLoaded).GetDefMatchup(nTemp)
        Next nTemp

        ' Clearing the matchup dropdowns and zeroing their values here overrides what `OnLoadEnd`
        ' put in those lists, so a user without rights sees no opponent choices.
        If blnActive = False Then
            sb.Append("<div Class='item' data-value='0'></div>")
            webui.html("#ddselectdefmatchup1", sb.ToString())
            webui.html("#ddselectdefmatchup2", sb.ToString())
            webui.html("#ddselectdefmatchup3", sb.ToString())
            webui.html("#ddselectdefmatchup4", sb.ToString())
            webui.html("#ddselectdefmatchup5", sb.ToString())

            For nTemp = 1 To 5
                nDefMatchup(nTemp) = 0
            Next nTemp
        End If

        D.Add("active", blnActive)
        D.Add("usecoach", blnUseCoach)
        D.Add("offstrat", nOff)
        D.Add("defstrat", nDef1)

        D.Add("def1", nDefDepth(1))
        D.Add("def2", nDefDepth(2))
        D.Add("def3", nDefDepth(3))
        D.Add("def4", nDefDepth(4))
        D.Add("def5", nDefDepth(5))

        D.Add("da1", nDefAssign(1))
        D.Add("da2", nDefAssign(2))
        D.Add("da3", nDefAssign(3))
        D.Add("da4", nDefAssign(4))
        D.Add("da5", nDefAssign(5))

        D.Add("dm1", nDefMatchup(1))
        D.Add("dm2", nDefMatchup(2))
        D.Add("dm3", nDefMatchup(3))
        D.Add("dm4", nDefMatchup(4))
        D.Add("dm5", nDefMatchup(5))

        Return D

    End Function

    ''' <summary>
    ''' Stores the chosen offensive strategy, then returns twelve bar values from a fixed table for
    ''' that strategy, keyed offbar1 to offbar12. Each table entry lies between 20 and 100. An
    ''' option outside 1 to 6 is still stored, but all twelve bars come back as 0, the array
    ''' default.
    ''' </summary>
    Public Function loadSetOffense(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim D As New Dictionary(Of String, Object)
        Dim nOff As Integer
        Dim nOffBar(12) As Integer

        nOff = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "option")

        TeamList.Item(League.TeamLoaded).OffStrat = nOff

        If nOff = 1 Then
            nOffBar(1) = 60
            nOffBar(2) = 60
            nOffBar(3) = 60
            nOffBar(4) = 60
            nOffBar(5) = 60
            nOffBar(6) = 80
            nOffBar(7) = 65
            nOffBar(8) = 60
            nOffBar(9) = 80
            nOffBar(10) = 80
            nOffBar(11) = 80
            nOffBar(12) = 80
        ElseIf nOff = 2 Then
            nOffBar(1) = 80
            nOffBar(2) = 60
            nOffBar(3) = 20
            nOffBar(4) = 100
            nOffBar(5) = 100
            nOffBar(6) = 80
            nOffBar(7) = 50
            nOffBar(8) = 65
            nOffBar(9) = 20
            nOffBar(10) = 80
            nOffBar(11) = 80
            nOffBar(12) = 80
        ElseIf nOff = 3 Then
            nOffBar(1) = 100
            nOffBar(2) = 80
            nOffBar(3) = 40
            nOffBar(4) = 60
            nOffBar(5) = 60
            nOffBar(6) = 60
            nOffBar(7) = 100
            nOffBar(8) = 40
            nOffBar(9) = 40
            nOffBar(10) = 60
            nOffBar(11) = 100
            nOffBar(12) = 80
        ElseIf nOff = 4 Then
            nOffBar(1) = 40
            nOffBar(2) = 40
            nOffBar(3) = 100
            nOffBar(4) = 40
            nOffBar(5) = 80
            nOffBar(6) = 80
            nOffBar(7) = 20
            nOffBar(8) = 40
            nOffBar(9) = 100
            nOffBar(10) = 60
            nOffBar(11) = 40
            nOffBar(12) = 60
        ElseIf nOff = 5 Then
            nOffBar(1) = 60
            nOffBar(2) = 80
            nOffBar(3) = 80
            nOffBar(4) = 60
            nOffBar(5) = 60
            nOffBar(6) = 100
            nOffBar(7) = 35
            nOffBar(8) = 20
            nOffBar(9) = 80
            nOffBar(10) = 80
            nOffBar(11) = 80
            nOffBar(12) = 80
        ElseIf nOff = 6 Then
            nOffBar(1) = 80
            nOffBar(2) = 60
            nOffBar(3) = 20
            nOffBar(4) = 100
            nOffBar(5) = 80
            nOffBar(6) = 40
            nOffBar(7) = 85
            nOffBar(8) = 100
            nOffBar(9) = 20
            nOffBar(10) = 40
            nOffBar(11) = 100
            nOffBar(12) = 100
        End If

        D.Add("offbar1", nOffBar(1))
        D.Add("offbar2", nOffBar(2))
        D.Add("offbar3", nOffBar(3))
        D.Add("offbar4", nOffBar(4))
        D.Add("offbar5", nOffBar(5))
        D.Add("offbar6", nOffBar(6))
        D.Add("offbar7", nOffBar(7))
        D.Add("offbar8", nOffBar(8))
        D.Add("offbar9", nOffBar(9))
        D.Add("offbar10", nOffBar(10))
        D.Add("offbar11", nOffBar(11))
        D.Add("offbar12", nOffBar(12))

        Return D

    End Function

    ''' <summary>
    ''' Stores the chosen man-to-man defensive strategy, with no check on the value. It returns
    ''' `Nothing`, so the page gets no data back.
    ''' </summary>
    Public Function loadSetDefense(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim nDef As Integer

        nDef = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "option")

        TeamList.Item(League.TeamLoaded).DefM2MStrat = nDef

        Return Nothing

    End Function

    ''' <summary>
    ''' Stores the "coach" flag from the page as the team's use-coach setting, converted to
    ''' `Boolean` under `Option Strict Off`.
    ''' </summary>
    Public Function loadUpdateUseCoach(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)

        Dim blnUseCoach As Boolean

        blnUseCoach = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "coach")

        TeamList.Item(League.TeamLoaded).UseCoachSetting = blnUseCoach

        Return Nothing

    End Function

    ''' <summary>
    ''' Saves all five defensive slots from one call. The depth values are read from keys d1 to d5,
    ''' unlike the def1 to def5 keys that `returnItems` sends out, while assignments and matchups
    ''' use da1-5 and dm1-5 both ways. The setters take the value first and the slot number second.
    ''' </summary>
    Public Function loadUpdateMatchups(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim nTemp As Integer
        Dim nDepth(5) As Integer
        Dim nAssign(5) As Integer
        Dim nMatchup(5) As Integer

        nDepth(1) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "d1")
        nDepth(2) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "d2")
        nDepth(3) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "d3")
        nDepth(4) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "d4")
        nDepth(5) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "d5")

        nAssign(1) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "da1")
        nAssign(2) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "da2")
        nAssign(3) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "da3")
        nAssign(4) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "da4")
        nAssign(5) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "da5")

        nMatchup(1) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "dm1")
        nMatchup(2) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "dm2")
        nMatchup(3) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "dm3")
        nMatchup(4) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "dm4")
        nMatchup(5) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "dm5")

        For nTemp = 1 To 5
            TeamList.Item(League.TeamLoaded).SetDefDepth(nDepth(nTemp), nTemp)
            TeamList.Item(League.TeamLoaded).SetDefAssign(nAssign(nTemp), nTemp)
            TeamList.Item(League.TeamLoaded).SetDefMatchup(nMatchup(nTemp), nTemp)
        Next nTemp

        Return Nothing

    End Function

    ''' <summary>
    ''' Lists the player's current instructions into `#instructionlist`. An instruction counts as
    ''' current while its `Length` is greater than `TimeExpired`. All current ones are counted but
    ''' only the first four are shown, and the italic placeholder appears only when none are
    ''' current. The end date is the game date plus the days left. For example, game date 100 with
    ''' Length 14 and TimeExpired 5 gives `ConvertDate(109)`.
    ''' </summary>
    Public Function loadShowPlayer(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim ii As Integer
        Dim sb As New System.Text.StringBuilder
        Dim nPlayer As Integer
        Dim nCntr As Integer

        nPlayer = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "player")

        nCntr = 0
        For ii = 1 To SuggestionList.Count
            If SuggestionList(ii).Player = nPlayer And SuggestionList(ii).Length > SuggestionList(ii).TimeExpired Then
                nCntr = nCntr + 1
                If nCntr <= 4 Then
                    sb.Append("<li>" & GetSuggestionName(SuggestionList(ii).SuggestionID) & " - ends " & ConvertDate(League.GameDate + SuggestionList(ii).Length - SuggestionList(ii).TimeExpired) & "</li>")
                End If
            End If
        Next ii

        If nCntr = 0 Then
            sb.Append("<li><i>No Current Instructions</i></li>")
        End If
        webui.html("#instructionlist", sb.ToString())

        Return Nothing

    End Function

    ''' <summary>
    ''' Adds a training instruction for a player. `SuggestionID` is built as focus × 10 + expense,
    ''' for example focus 3 and expense 2 give 32.
    ''' </summary>
    Public Function loadAddInstruction(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim nPlayer As Integer
        Dim nDuration As Integer
        Dim nFocus As Integer
        Dim nExpense As Integer
        Dim nTemp As Integer
        Dim nSuggestionID As Integer
        Dim blnDoneEarlier As Boolean
        Dim sugOut As clsSuggestion

        nPlayer = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "player")
        nDuration = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "length")
        nFocus = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "instruct")
        nExpense = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "expense")

        blnDoneEarlier = True
        For nTemp = 1 To SuggestionList.Count
            ' A player already holding a current instruction with the same focus is refused.
            ' `Int(SuggestionID / 10)` recovers the focus, for example Int(32 / 10) = 3, whatever
            ' expense was chosen.
            If SuggestionList(nTemp).Player = nPlayer And SuggestionList(nTemp).Length > SuggestionList(nTemp).TimeExpired And Int(SuggestionList(nTemp).SuggestionID / 10) = nFocus Then
                blnDoneEarlier = False
            End If
        Next nTemp

        If blnDoneEarlier = True Then
            ' In a multiplayer league with game type 2, the instruction goes through
            ' `CreateMPSuggestion`, and only when the user is a GM attached to a team. Otherwise
            ' nothing is stored and no message is shown, and the player's preferences are not
            ' changed here.
            If League.IsMPLeague = True And League.GameType = 2 Then
                If NonPlayerList.Item(UserLoaded).TeamID > 0 And NonPlayerList.Item(UserLoaded).IsGM Then
                    CreateMPSuggestion(nDuration * 7, nPlayer, 3, 3, (nFocus * 10) + nExpense, League.TeamLoaded, 0, nExpense, nFocus)
                End If
            Else
                sugOut = New clsSuggestion
                ' The stored length is seven times the requested duration, so a duration of 2
                ' becomes 14.
                sugOut.Length = nDuration * 7
                sugOut.Player = nPlayer
                sugOut.SuggestedBy = 3
                sugOut.SuggestedTo = 3
                sugOut.SuggestionID = (nFocus * 10) + nExpense
                sugOut.TeamID = League.TeamLoaded
                sugOut.TimeExpired = 0
                SuggestionList.Add(sugOut)

                ' In local play, the player's preferences change at once. The amount is 5, lowered
                ' to the expense preference's current value when that is below 5, so the expense
                ' value is not taken below zero when it starts at zero or more. The focus
                ' preference gains the amount and the expense preference loses it. For example, CS
                ' at 3 with focus 1 and expense 2 moves 3 points: post-up goes up by 3 and CS goes
                ' to 0. If focus and expense are the same, the two steps cancel.
                With PlayerList.Item(nPlayer)
                    nSuggestionID = 5
                    If nExpense = 1 Then
                        If .GetPrefPostUp(2) < 5 Then
                            nSuggestionID = .GetPrefPostUp(2)
                        End If
                    ElseIf nExpense = 2 Then
                        If .GetPrefCS(2) < 5 Then
                            nSuggestionID = .GetPrefCS(2)
                        End If
                    ElseIf nExpense = 3 Then
                        If .GetPrefPullUp(2) < 5 Then
                            nSuggestionID = .GetPrefPullUp(2)
                        End If
                    ElseIf nExpense = 4 Then
                        If .GetPrefDriveShot(2) < 5 Then
                            nSuggestionID = .GetPrefDriveShot(2)
                        End If
                    ElseIf nExpense = 5 Then
                        If .GetPrefDriveKick(2) < 5 Then
                            nSuggestionID = .GetPrefDriveKick(2)
                        End If
                    End If
                    If nFocus = 1 Then
                        .SetPrefPostUp(.GetPrefPostUp(2) + nSuggestionID, 2)
                    ElseIf nFocus = 2 Then
                        .SetPrefCS(.GetPrefCS(2) + nSuggestionID, 2)
                    ElseIf nFocus = 3 Then
                        .SetPrefPullUp(.GetPrefPullUp(2) + nSuggestionID, 2)
                    ElseIf nFocus = 4 Then
                        .SetPrefDriveShot(.GetPrefDriveShot(2) + nSuggestionID, 2)
                    ElseIf nFocus = 5 Then
                        .SetPrefDriveKick(.GetPrefDriveKick(2) + nSuggestionID, 2)
                    End If
                    If nExpense = 1 Then
                        .SetPrefPostUp(.GetPrefPostUp(2) - nSuggestionID, 2)
                    ElseIf nExpense = 2 Then
                        .SetPrefCS(.GetPrefCS(2) - nSuggestionID, 2)
                    ElseIf nExpense = 3 Then
                        .SetPrefPullUp(.GetPrefPullUp(2) - nSuggestionID, 2)
                    ElseIf nExpense = 4 Then
                        .SetPrefDriveShot(.GetPrefDriveShot(2) - nSuggestionID, 2)
                    ElseIf nExpense = 5 Then
                        .SetPrefDriveKick(.GetPrefDriveKick(2) - nSuggestionID, 2)
                    End If
                    ' Instructions longer than one unit may cost attitude. When `RandomRange(1,
                    ' 90)` exceeds the player's `Personality`, `AttitudeC` drops by duration minus
                    ' one, so a duration of 3 costs 2. A higher `Personality` leaves fewer draws
                    ' above it.
                    If nDuration > 1 Then
                        If RandomRange(1, 90) > .Personality Then
                            .AttitudeC = .AttitudeC - (nDuration - 1)
                        End If
                    End If
                End With
            End If
        Else
            ' The duplicate warning goes through the global `g_webUI` rather than the `webui`
            ' argument, and nothing is added.
            g_webUI.executeJavaScript("_e.include.msgboxToast('You have already assigned this instruction to this player!')")
        End If

        Return Nothing

    End Function

End Class
