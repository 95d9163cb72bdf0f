Imports ElectricUI

''' <summary>
''' Page handler for the league leaders screen. It keeps the page's current choices between calls:
''' iLgLeaders is league 1–3, iPageType is 1 for players and anything else for teams, iStatType is 0
''' for per game and anything else for totals, iStatChoice is 0 for regular season and 1 for
''' playoffs, and the two filters narrow the player list.
''' </summary>
Public Class leaders
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Set to League.LeagueLoaded on page load and overwritten from the request's "league" value by
    ''' loadLeagueChange and loadLeaders. It picks the team ID range (1 to NumTeams, 33–64, or
    ''' 65–136) and which players SortPlayerLeaders and GetLeagueLeaders count. It also decides
    ''' whether the league 2 stats list is used. In the range choices, any value other than 1 or 2
    ''' is handled as league 3.
    ''' </summary>
    Dim iLgLeaders As Integer
    ''' <summary>
    ''' getStatChosen reads it to choose between the player and team category lists, and
    ''' loadLeagueChange and loadLeaders read it to choose the card or table branch. Each request
    ''' handler overwrites it from "pagetype" before using it, so the stored value matters only to
    ''' getStatChosen.
    ''' </summary>
    Dim iPageType As Integer
    ''' <summary>
    ''' In player mode this is 0–19 and picks both a SortPlayerLeaders key and the matching
    ''' third-column value. A number outside that range matches no Case, so no sort runs, lTotal
    ''' stays 0 and the table body is empty. In team mode 1, 2 and 3 each choose a table, and every
    ''' other number gives the advanced table.
    ''' </summary>
    Dim iCategoryChosen As Integer
    ''' <summary>
    ''' This changes only labels, sort keys and column formatting. The category numbers are the same
    ''' in both modes, so switching between per game and totals keeps the chosen category
    ''' meaningful.
    ''' </summary>
    Dim iStatType As Integer
    ''' <summary>
    ''' SortPlayerLeaders and loadLeaders use this to choose a stats list: 0 picks the league's
    ''' regular-season list and 1 picks PlayoffStatsList. The leader cards ignore it, because
    ''' GetLeagueLeaders reads only regular-season lists.
    ''' </summary>
    Dim iStatChoice As Integer
    ''' <summary>
    ''' Only SortPlayerLeaders applies this filter, so it narrows the ranked table but never the
    ''' leader cards. 0 keeps every position.
    ''' </summary>
    Dim iPosFilter As Integer
    ''' <summary>
    ''' This is the second player filter, also applied only in SortPlayerLeaders. 0 keeps everyone,
    ''' 1 applies the 70% games rule, and any other value keeps only players with no experience at
    ''' the level.
    ''' </summary>
    Dim iPyrFilter As Integer
    ''' <summary>
    ''' The number of keys SortPlayerLeaders added in its last run, which is also how many ranked
    ''' entries sit at the top of sPlayerList. loadLeaders resets it to 0 before each sort and then
    ''' reads entries 1 to lTotal.
    ''' </summary>
    Dim lTotal As Integer
    ''' <summary>
    ''' Filled by SortPlayerLeaders from index 1, highest key first. Index 0 is never read, and
    ''' lTotal gives how many entries are ranked.
    ''' </summary>
    Dim sPlayerList(6000) As String
    Dim sTeamList(32) As String
    ''' <summary>
    ''' Slots 1–5 are points, assists, rebounds, blocks and steals; slot 0 is unused. iLeaders holds
    ''' a PlayerList or TeamList index and dLeaders the matching value.
    ''' </summary>
    Dim iLeaders(5) As Integer
    ''' <summary>
    ''' GetLeagueLeaders and GetTeamLeaders each clear both arrays at their start, and
    ''' loadLeagueChange reads them only straight after one of those calls. The slots therefore hold
    ''' either PlayerList positions or team IDs, never a mix of both.
    ''' </summary>
    Dim dLeaders(5) As Double

    ''' <summary>
    ''' Runs at the start of page loading, before OnLoadEnd. It sets sActiveForm and UseCardOrder,
    ''' which are declared outside this class, and touches none of this class's own fields.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        sActiveForm = "LeagueLeaders"
        UseCardOrder = False
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)

    End Sub

    ''' <summary>
    ''' Fills the header, resets every page choice and then builds the three dropdowns from those
    ''' choices. Fields keep their values between calls, so this reset is what makes each load start
    ''' from the loaded league, the players view and points per game instead of the previous
    ''' choices.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sRegionText As String
        Dim sLeagueName As String

        ' The name is looked up once and used by both header branches below.
        sLeagueName = League.GetLeagueName(League.LeagueLoaded)

        ' The league logo appears beside the name only when its file exists.
        If fileExists(League.GetLogoPath & League.GetLeagueLogoPath(League.LeagueLoaded)) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & "> " & sLeagueName)
        Else
            ' Without a logo file the header shows the league name alone, with no image tag.
            webui.setCenterWindowRegion(sLeagueName)
        End If
        sRegionText = GetToday()
        ' Only OnLoadEnd sets the right header region; none of the change handlers below touch it.
        webui.setRightWindowRegion(sRegionText)

        ' Starting choices: the loaded league, players view, points category (2), per game,
        ' regular season, and no filters.
        iLgLeaders = League.LeagueLoaded
        iPageType = 1
        iCategoryChosen = 2
        iStatType = 0
        iStatChoice = 0
        iPosFilter = 0
        iPyrFilter = 0

        ' The stat dropdown depends on iPageType and iStatType, so those must be set before these
        ' lists are built.
        webui.html("#ddselectleague", getLeagues, False)
        webui.html("#ddselectpage", getPageType, False)
        webui.html("#ddselectstat", getStatChosen, False)
    End Sub
    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)
    End Sub
    ''' <summary>
    ''' Implements ICustomPageBackground. The page uses this one fixed image whatever league or view
    ''' is chosen.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Leagues 1 and 2 are always listed, and league 3 only when IgnoreForeign is False. The
    ''' data-value is the league number that loadLeaders reads as "league".
    ''' </summary>
    Private Function getLeagues()
        Dim html As New Text.StringBuilder
        html.Append("<div Class='item' data-value='1'><image src='disk://graphics/logos/" & League.GetLeagueLogoPath(1) & "'> " & League.GetLeagueName(1) & "</div>")
        html.Append("<div Class='item' data-value='2'><image src='disk://graphics/logos/" & League.GetLeagueLogoPath(2) & "'> " & League.GetLeagueName(2) & "</div>")
        If League.IgnoreForeign = False Then
            html.Append("<div Class='item' data-value='3'><image src='disk://graphics/logos/" & League.GetLeagueLogoPath(3) & "'> " & League.GetLeagueName(3) & "</div>")
        End If

        Return html.ToString
    End Function

    Private Function getPageType()
        ' The list is fixed and reads no field. OnLoadEnd builds it, no method here rebuilds it,
        ' and the chosen data-value returns in requests as "pagetype".
        Dim html As New Text.StringBuilder

        html.Append("<div Class='item' data-value='1'><i class='user circle icon'></i>View Players</div>")
        html.Append("<div Class='item' data-value='2'><i class='users icon'></i>View Teams</div>")

        Return html.ToString
    End Function
    ''' <summary>
    ''' Player categories 0–19 keep the same numbers in per-game and totals wording, so a chosen
    ''' category stays valid across the switch. Team categories are 1–4.
    ''' </summary>
    Private Function getStatChosen()
        ' Reads iPageType and iStatType at call time. This is why OnLoadEnd, loadPageChange and
        ' loadStatChange each set those fields before calling it.
        Dim html As New Text.StringBuilder

        ' Only the player list has two wordings. The team list below is the same for per game and
        ' totals, because its items name whole tables and not single stats.
        If iPageType = 1 Then
            If iStatType = 0 Then
                ' Per-game wording. Items 0, 9, 12, 15, 17, 18 and 19 carry the same label in both
                ' lists: games, the three percentages, efficiency and the double and triple double
                ' counts.
                html.Append("<div Class='item' data-value='0'>Games</div>")
                html.Append("<div Class='item' data-value='1'>Minutes Per Game</div>")
                html.Append("<div Class='item' data-value='2'>Points Per Game</div>")
                html.Append("<div Class='item' data-value='3'>Assists Per Game</div>")
                html.Append("<div Class='item' data-value='4'>Rebounds Per Game</div>")
                html.Append("<div Class='item' data-value='5'>Blocks Per Game</div>")
                html.Append("<div Class='item' data-value='6'>Steals Per Game</div>")
                html.Append("<div Class='item' data-value='7'>FGA Per Game</div>")
                html.Append("<div Class='item' data-value='8'>FGM Per Game</div>")
                html.Append("<div Class='item' data-value='9'>Field Goal %</div>")
                html.Append("<div Class='item' data-value='10'>3PA Per Game</div>")
                html.Append("<div Class='item' data-value='11'>3PM Per Game</div>")
                html.Append("<div Class='item' data-value='12'>3 Point %</div>")
                html.Append("<div Class='item' data-value='13'>FTA Per Game</div>")
                html.Append("<div Class='item' data-value='14'>FTM Per Game</div>")
                html.Append("<div Class='item' data-value='15'>Free Throw %</div>")
                html.Append("<div Class='item' data-value='16'>Turnovers Per Game</div>")
                html.Append("<div Class='item' data-value='17'>Player Efficiency</div>")
                html.Append("<div Class='item' data-value='18'>Double Doubles</div>")
                html.Append("<div Class='item' data-value='19'>Triple Doubles</div>")
            Else
                ' Totals wording for the same numbers. loadLeaders maps these to total keys such
                ' as "Minutes" and "Points" instead of the per-game keys "MPG" and "PPG".
                html.Append("<div Class='item' data-value='0'>Games</div>")
                html.Append("<div Class='item' data-value='1'>Minutes</div>")
                html.Append("<div Class='item' data-value='2'>Points</div>")
                html.Append("<div Class='item' data-value='3'>Assists</div>")
                html.Append("<div Class='item' data-value='4'>Rebounds</div>")
                html.Append("<div Class='item' data-value='5'>Blocks</div>")
                html.Append("<div Class='item' data-value='6'>Steals</div>")
                html.Append("<div Class='item' data-value='7'>Field Goal Attempts</div>")
                html.Append("<div Class='item' data-value='8'>Field Goals Made</div>")
                html.Append("<div Class='item' data-value='9'>Field Goal %</div>")
                html.Append("<div Class='item' data-value='10'>3 Point Attempts</div>")
                html.Append("<div Class='item' data-value='11'>3 Pointers Made</div>")
                html.Append("<div Class='item' data-value='12'>3 Point %</div>")
                html.Append("<div Class='item' data-value='13'>Free Throw Attempts</div>")
                html.Append("<div Class='item' data-value='14'>Free Throws Made</div>")
                html.Append("<div Class='item' data-value='15'>Free Throw %</div>")
                html.Append("<div Class='item' data-value='16'>Turnovers</div>")
                html.Append("<div Class='item' data-value='17'>Player Efficiency</div>")
                html.Append("<div Class='item' data-value='18'>Double Doubles</div>")
                html.Append("<div Class='item' data-value='19'>Triple Doubles</div>")
            End If
        Else
            ' In loadLeaders, values 1–3 choose the offensive, defensive and miscellaneous tables.
            ' Value 4 has no branch of its own there and reaches the advanced table through the
            ' final Else.
            html.Append("<div Class='item' data-value='1'>Offensive Stats</div>")
            html.Append("<div Class='item' data-value='2'>Defensive Stats</div>")
            html.Append("<div Class='item' data-value='3'>Misc. Stats</div>")
            html.Append("<div Class='item' data-value='4'>Advanced Stats</div>")

        End If
        Return html.ToString
    End Function

    ''' <summary>
    ''' Sends the loaded league number to the page.
    ''' </summary>
    Public Function loadPageItems(ByVal webui As ElectricUI.WebUI, jsonObj As Object)

        ' Reports League.LeagueLoaded, not iLgLeaders. The answer is therefore the loaded league
        ' even after another league has been picked in the dropdown.
        Return New Dictionary(Of String, Object) From {{"league", League.LeagueLoaded}}
    End Function

    ''' <summary>
    ''' Fills the five leader cards (points, assists, rebounds, blocks and steals per game) with
    ''' players or teams, depending on pagetype. A card with no leader has every element emptied so
    ''' nothing from the previous league remains.
    ''' </summary>
    Public Function loadLeagueChange(ByVal webui As WebUI, ByVal jsonObj As Object)
        ' In player mode this first holds the photo URL and then, for generic faces, the team's
        ' logo file name, which is also used as the jersey file name. In team mode it holds the
        ' logo URL.
        Dim sPhotoLocation As String
        ' Used only in team mode, where it holds the HTML colour string for the block behind each
        ' card.
        Dim sStat As String

        ' Only the league and page type are read from the request, because the cards depend on
        ' nothing else. The category, stat type and filters keep their stored values.
        iLgLeaders = HelperLib.getValueFromJSDataObject(jsonObj, "league", Nothing)
        ' The page type decides which search runs and whether the five cards show players or
        ' teams.
        iPageType = HelperLib.getValueFromJSDataObject(jsonObj, "pagetype", Nothing)

        ' Player cards read iLeaders as PlayerList positions, and the team cards below read them
        ' as team IDs. Calling the matching search first keeps the two meanings from mixing.
        If iPageType = 1 Then
            GetLeagueLeaders()
            ' Zero means no player in the league had a points-per-game value above zero, and the
            ' Else branch then empties the card.
            If iLeaders(1) > 0 Then
                ' GetLeagueLeaders stores its loop position x, so the slot is used directly as the
                ' PlayerList index.
                With PlayerList.Item(iLeaders(1))
                    If fileExists(League.GetPhotoPath & .GetPhoto) Then
                        sPhotoLocation = "disk://graphics/players/" & .GetPhoto
                        ' Photos are held inside a 185 by 135 pixel box, the same box used for the
                        ' jersey image beside them.
                        webui.html("#imguserpicppg", "<img src='" & sPhotoLocation & "' style='max-width:185px; max-height:135px'>", False)
                        ' Generic faces (names starting "fac/") and default.png get the team's
                        ' jersey in the second slot. FA.png is used when the player has no team or
                        ' the team has no jersey file. GetPhoto must be at least four characters
                        ' long, because Substring(0, 4) throws on shorter strings and Or evaluates
                        ' both sides.
                        If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                            If .TeamID > 0 Then
                                sPhotoLocation = TeamList.Item(.TeamID).GetLogoPath
                                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & sPhotoLocation) Then
                                    webui.html("#imgclothespicppg", "<img src='disk://graphics/players/jerseys/" & sPhotoLocation & "' style='max-width:185px; max-height:135px'>", False)
                                Else
                                    webui.html("#imgclothespicppg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>", False)
                                End If
                            Else
                                webui.html("#imgclothespicppg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>", False)

                            End If
                        Else
                            ' A specific photo needs no jersey, so the second slot is emptied.
                            webui.html("#imgclothespicppg", "<img src=''", False)
                        End If
                    Else
                        ' When the photo file is missing, default.png is shown and the jersey slot
                        ' is emptied.
                        webui.html("#imguserpicppg", "<img src='disk://graphics/players/default.png' style='max-width:185px; max-height:135px'>", False)
                        webui.html("#imgclothespicppg", "<img src=''>", False)
                    End If

                    ' The name is an anchor with no href. It carries the player's ID in a playerID
                    ' attribute and has the player-link class.
                    webui.html("#leaderppg", "<a playerID = " & .PlayerID & " class ='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>", False)
                    ' The bio line is "#", the jersey number, a dash, and the full position name
                    ' from ConvertFullPosition in upper case.
                    webui.html("#bioppg", "#" & .JerseyNum & " - " & UCase(ConvertFullPosition(.Position)), False)
                    ' GetLeagueLeaders only picks players whose TeamID is above zero, so these
                    ' team lookups never use team 0.
                    webui.html("#logoppg", "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & " height='20px' width='20px'>", False)
                    ' The team line joins the city and team name with a space; only the small logo
                    ' above it is an image.
                    webui.html("#teamppg", TeamList.Item(.TeamID).GetCityName & " " & TeamList.Item(.TeamID).GetTeamName, False)
                    ' dLeaders(1) holds the points-per-game value from GetLeagueLeaders. Slots 1–5
                    ' are points, assists, rebounds, blocks and steals.
                    webui.html("#statppg", "<h4><b><i>" & Format(dLeaders(1), "0.0") & " POINTS PER GAME</i></b></h4>", False)
                End With
            Else
                webui.html("#imguserpicppg", "<img src=''", False)
                webui.html("#imgclothespicppg", "<img src=''>", False)
                webui.html("#leaderppg", "", False)
                webui.html("#bioppg", "", False)
                webui.html("#logoppg", "<img src=''>", False)
                webui.html("#teamppg", "", False)
                webui.html("#statppg", "", False)
            End If
            ' The assists card follows the same steps as the points card, with the apg element
            ' IDs, slot 2 and the assists-per-game value.
            If iLeaders(2) > 0 Then
                With PlayerList.Item(iLeaders(2))
                    If fileExists(League.GetPhotoPath & .GetPhoto) Then
                        sPhotoLocation = "disk://graphics/players/" & .GetPhoto
                        webui.html("#imguserpicapg", "<img src='" & sPhotoLocation & "' style='max-width:185px; max-height:135px'>", False)
                        If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                            If .TeamID > 0 Then
                                sPhotoLocation = TeamList.Item(.TeamID).GetLogoPath
                                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & sPhotoLocation) Then
                                    webui.html("#imgclothespicapg", "<img src='disk://graphics/players/jerseys/" & sPhotoLocation & "' style='max-width:185px; max-height:135px'>", False)
                                Else
                                    webui.html("#imgclothespicapg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>", False)
                                End If
                            Else
                                webui.html("#imgclothespicapg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>", False)

                            End If
                        Else
                            webui.html("#imgclothespicapg", "<img src=''>", False)
                        End If
                    Else
                        webui.html("#imguserpicapg", "<img src='disk://graphics/players/default.png' style='max-width:185px; max-height:135px'>", False)
                        webui.html("#imgclothespicapg", "<img src=''>", False)
                    End If
                    webui.html("#leaderapg", "<a playerID = " & .PlayerID & " class ='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>", False)
                    webui.html("#bioapg", "#" & .JerseyNum & " - " & UCase(ConvertFullPosition(.Position)), False)
                    webui.html("#logoapg", "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & " height='20px' width='20px'>", False)
                    webui.html("#teamapg", TeamList.Item(.TeamID).GetCityName & " " & TeamList.Item(.TeamID).GetTeamName, False)
                    ' The value comes from dLeaders(2) and is shown with one decimal, so 7.46
                    ' assists per game appears as 7.5.
                    webui.html("#statapg", "<h4><b><i>" & Format(dLeaders(2), "0.0") & " ASSISTS PER GAME</i></b></h4>", False)
                End With
            Else
                webui.html("#imguserpicapg", "<img src=''", False)
                webui.html("#imgclothespicapg", "<img src=''>", False)
                webui.html("#leaderapg", "", False)
                webui.html("#bioapg", "", False)
                webui.html("#logoapg", "<img src=''>", False)
                webui.html("#teamapg", "", False)
                webui.html("#statapg", "", False)
            End If
            ' The rebounds card follows the same steps as the points card, with the rpg element
            ' IDs and slot 3.
            If iLeaders(3) > 0 Then
                With PlayerList.Item(iLeaders(3))
                    If fileExists(League.GetPhotoPath & .GetPhoto) Then
                        sPhotoLocation = "disk://graphics/players/" & .GetPhoto
                        webui.html("#imguserpicrpg", "<img src='" & sPhotoLocation & "' style='max-width:185px; max-height:135px'>", False)
                        If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                            If .TeamID > 0 Then
                                sPhotoLocation = TeamList.Item(.TeamID).GetLogoPath
                                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & sPhotoLocation) Then
                                    webui.html("#imgclothespicrpg", "<img src='disk://graphics/players/jerseys/" & sPhotoLocation & "' style='max-width:185px; max-height:135px'>", False)
                                Else
                                    webui.html("#imgclothespicrpg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>", False)
                                End If
                            Else
                                webui.html("#imgclothespicrpg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>", False)

                            End If
                        Else
                            webui.html("#imgclothespicrpg", "<img src=''>", False)
                        End If
                    Else
                        webui.html("#imguserpicrpg", "<img src='disk://graphics/players/default.png' style='max-width:185px; max-height:135px'>", False)
                        webui.html("#imgclothespicrpg", "<img src=''>", False)
                    End If
                    webui.html("#leaderrpg", "<a playerID = " & .PlayerID & " class ='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>", False)
                    webui.html("#biorpg", "#" & .JerseyNum & " - " & UCase(ConvertFullPosition(.Position)), False)
                    webui.html("#logorpg", "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & " height='20px' width='20px'>", False)
                    webui.html("#teamrpg", TeamList.Item(.TeamID).GetCityName & " " & TeamList.Item(.TeamID).GetTeamName, False)
                    webui.html("#statrpg", "<h4><b><i>" & Format(dLeaders(3), "0.0") & " REBOUNDS PER GAME</i></b></h4>", False)
                End With
            Else
                webui.html("#imguserpicrpg", "<img src=''", False)
                webui.html("#imgclothespicrpg", "<img src=''>", False)
                webui.html("#leaderrpg", "", False)
                webui.html("#biorpg", "", False)
                webui.html("#logorpg", "<img src=''>", False)
                webui.html("#teamrpg", "", False)
                webui.html("#statrpg", "", False)
            End If
            ' The blocks card follows the same steps as the points card, with the bpg element IDs
            ' and slot 4.
            If iLeaders(4) > 0 Then
                With PlayerList.Item(iLeaders(4))
                    If fileExists(League.GetPhotoPath & .GetPhoto) Then
                        sPhotoLocation = "disk://graphics/players/" & .GetPhoto
                        webui.html("#imguserpicbpg", "<img src='" & sPhotoLocation & "' style='max-width:185px; max-height:135px'>", False)
                        If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                            If .TeamID > 0 Then
                                sPhotoLocation = TeamList.Item(.TeamID).GetLogoPath
                                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & sPhotoLocation) Then
                                    webui.html("#imgclothespicbpg", "<img src='disk://graphics/players/jerseys/" & sPhotoLocation & "' style='max-width:185px; max-height:135px'>", False)
                                Else
                                    webui.html("#imgclothespicbpg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>", False)
                                End If
                            Else
                                webui.html("#imgclothespicbpg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>", False)

                            End If
                        Else
                            webui.html("#imgclothespicbpg", "<img src=''>", False)
                        End If
                    Else
                        webui.html("#imguserpicbpg", "<img src='disk://graphics/players/default.png' style='max-width:185px; max-height:135px'>", False)
                        webui.html("#imgclothespicbpg", "<img src=''>", False)
                    End If
                    webui.html("#leaderbpg", "<a playerID = " & .PlayerID & " class ='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>", False)
                    webui.html("#biobpg", "#" & .JerseyNum & " - " & UCase(ConvertFullPosition(.Position)), False)
                    webui.html("#logobpg", "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & " height='20px' width='20px'>", False)
                    webui.html("#teambpg", TeamList.Item(.TeamID).GetCityName & " " & TeamList.Item(.TeamID).GetTeamName, False)
                    webui.html("#statbpg", "<h4><b><i>" & Format(dLeaders(4), "0.0") & " BLOCKS PER GAME</i></b></h4>", False)
                End With
            Else
                webui.html("#imguserpicbpg", "<img src=''", False)
                webui.html("#imgclothespicbpg", "<img src=''>", False)
                webui.html("#leaderbpg", "", False)
                webui.html("#biobpg", "", False)
                webui.html("#logobpg", "<img src=''>", False)
                webui.html("#teambpg", "", False)
                webui.html("#statbpg", "", False)
            End If
            ' The steals card is the last of the five, built the same way with the spg element IDs
            ' and slot 5.
            If iLeaders(5) > 0 Then
                With PlayerList.Item(iLeaders(5))
                    If fileExists(League.GetPhotoPath & .GetPhoto) Then
                        sPhotoLocation = "disk://graphics/players/" & .GetPhoto
                        webui.html("#imguserpicspg", "<img src='" & sPhotoLocation & "' style='max-width:185px; max-height:135px'>", False)
                        If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                            If .TeamID > 0 Then
                                sPhotoLocation = TeamList.Item(.TeamID).GetLogoPath
                                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & sPhotoLocation) Then
                                    webui.html("#imgclothespicspg", "<img src='disk://graphics/players/jerseys/" & sPhotoLocation & "' style='max-width:185px; max-height:135px'>", False)
                                Else
                                    webui.html("#imgclothespicspg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>", False)
                                End If
                            Else
                                webui.html("#imgclothespicspg", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>", False)

                            End If
                        Else
                            webui.html("#imgclothespicspg", "<img src=''>", False)
                        End If
                    Else
                        webui.html("#imguserpicspg", "<img src='disk://graphics/players/default.png' style='max-width:185px; max-height:135px'>", False)
                        webui.html("#imgclothespicspg", "<img src=''>", False)
                    End If
                    webui.html("#leaderspg", "<a playerID = " & .PlayerID & " class ='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>", False)
                    webui.html("#biospg", "#" & .JerseyNum & " - " & UCase(ConvertFullPosition(.Position)), False)
                    webui.html("#logospg", "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & " height='20px' width='20px'>", False)
                    webui.html("#teamspg", TeamList.Item(.TeamID).GetCityName & " " & TeamList.Item(.TeamID).GetTeamName, False)
                    webui.html("#statspg", "<h4><b><i>" & Format(dLeaders(5), "0.0") & " STEALS PER GAME</i></b></h4>", False)
                End With
            Else
                webui.html("#imguserpicspg", "<img src=''", False)
                webui.html("#imgclothespicspg", "<img src=''>", False)
                webui.html("#leaderspg", "", False)
                webui.html("#biospg", "", False)
                webui.html("#logospg", "<img src=''>", False)
                webui.html("#teamspg", "", False)
                webui.html("#statspg", "", False)
            End If
        Else
            ' In team mode GetTeamLeaders fills the same five slots with team IDs from the
            ' league's range, and with values per decided game.
            GetTeamLeaders()
            If iLeaders(1) > 0 Then
                ' Here iLeaders holds a team ID, which is used directly as the TeamList index.
                With TeamList.Item(iLeaders(1))
                    ' Unlike the player photo, the team logo URL is used without any file check.
                    sPhotoLocation = "disk://graphics/logos/" & .GetLogoPath
                    ' PrimeColor is an OLE colour value. It is converted to a colour string for
                    ' the background of the block.
                    sStat = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                    ' The team card reuses the player slots: a block in the team's primary colour,
                    ' the logo in the jersey slot, and empty bio, small-logo and team lines.
                    webui.html("#imguserpicppg", "<img height='135px' width='150px' style='background-color:" & sStat & "'>", False)
                    webui.html("#imgclothespicppg", "<img src=" & sPhotoLocation & " height='135px' width='135px' style='margin-left:8px;'>", False)
                    ' The name line is the city and team name as plain text, not a link.
                    webui.html("#leaderppg", .GetCityName & " " & .GetTeamName, False)
                    webui.html("#bioppg", "", False)
                    webui.html("#logoppg", "<img src=''>", False)
                    webui.html("#teamppg", "", False)
                    ' The value is the team's points divided by its Wins + Losses, as computed in
                    ' GetTeamLeaders.
                    webui.html("#statppg", "<h4><b><i>" & Format(dLeaders(1), "0.0") & " POINTS PER GAME</i></b></h4>", False)
                End With
            Else
                ' An empty slot here means no team in the range had a decided game with a value
                ' above zero.
                webui.html("#imguserpicppg", "<img src=''", False)
                webui.html("#imgclothespicppg", "<img src=''>", False)
                webui.html("#leaderppg", "", False)
                webui.html("#bioppg", "", False)
                webui.html("#logoppg", "<img src=''>", False)
                webui.html("#teamppg", "", False)
                webui.html("#statppg", "", False)
            End If
            ' The team assists card is built the same way, with slot 2 and the apg element IDs.
            If iLeaders(2) > 0 Then
                With TeamList.Item(iLeaders(2))
                    sPhotoLocation = "disk://graphics/logos/" & .GetLogoPath
                    ' Each team card takes its block colour from that team's own PrimeColor.
                    sStat = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                    webui.html("#imguserpicapg", "<img height='135px' width='150px' style='background-color:" & sStat & "'>", False)
                    webui.html("#imgclothespicapg", "<img src=" & sPhotoLocation & " height='135px' width='135px' style='margin-left:8px;'>", False)
                    webui.html("#leaderapg", .GetCityName & " " & .GetTeamName, False)
                    webui.html("#bioapg", "", False)
                    webui.html("#logoapg", "<img src=''>", False)
                    webui.html("#teamapg", "", False)
                    webui.html("#statapg", "<h4><b><i>" & Format(dLeaders(2), "0.0") & " ASSISTS PER GAME</i></b></h4>", False)
                End With
            Else
                webui.html("#imguserpicapg", "<img src=''", False)
                webui.html("#imgclothespicapg", "<img src=''>", False)
                webui.html("#leaderapg", "", False)
                webui.html("#bioapg", "", False)
                webui.html("#logoapg", "<img src=''>", False)
                webui.html("#teamapg", "", False)
                webui.html("#statapg", "", False)
            End If
            ' The team rebounds card uses slot 3, whose value adds offensive and defensive boards.
            If iLeaders(3) > 0 Then
                With TeamList.Item(iLeaders(3))
                    sPhotoLocation = "disk://graphics/logos/" & .GetLogoPath
                    sStat = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                    webui.html("#imguserpicrpg", "<img height='135px' width='150px' style='background-color:" & sStat & "'>", False)
                    webui.html("#imgclothespicrpg", "<img src=" & sPhotoLocation & " height='135px' width='135px' style='margin-left:8px;'>", False)
                    webui.html("#leaderrpg", .GetCityName & " " & .GetTeamName, False)
                    webui.html("#biorpg", "", False)
                    webui.html("#logorpg", "<img src=''>", False)
                    webui.html("#teamrpg", "", False)
                    webui.html("#statrpg", "<h4><b><i>" & Format(dLeaders(3), "0.0") & " REBOUNDS PER GAME</i></b></h4>", False)
                End With
            Else
                webui.html("#imguserpicrpg", "<img src=''", False)
                webui.html("#imgclothespicrpg", "<img src=''>", False)
                webui.html("#leaderrpg", "", False)
                webui.html("#biorpg", "", False)
                webui.html("#logorpg", "<img src=''>", False)
                webui.html("#teamrpg", "", False)
                webui.html("#statrpg", "", False)
            End If
            ' The team blocks card uses slot 4 and the bpg element IDs.
            If iLeaders(4) > 0 Then
                With TeamList.Item(iLeaders(4))
                    sPhotoLocation = "disk://graphics/logos/" & .GetLogoPath
                    sStat = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                    webui.html("#imguserpicbpg", "<img height='135px' width='150px' style='background-color:" & sStat & "'>", False)
                    webui.html("#imgclothespicbpg", "<img src=" & sPhotoLocation & " height='135px' width='135px' style='margin-left:8px;'>", False)
                    webui.html("#leaderbpg", .GetCityName & " " & .GetTeamName, False)
                    webui.html("#biobpg", "", False)
                    webui.html("#logobpg", "<img src=''>", False)
                    webui.html("#teambpg", "", False)
                    webui.html("#statbpg", "<h4><b><i>" & Format(dLeaders(4), "0.0") & " BLOCKS PER GAME</i></b></h4>", False)
                End With
            Else
                webui.html("#imguserpicbpg", "<img src=''", False)
                webui.html("#imgclothespicbpg", "<img src=''>", False)
                webui.html("#leaderbpg", "", False)
                webui.html("#biobpg", "", False)
                webui.html("#logobpg", "<img src=''>", False)
                webui.html("#teambpg", "", False)
                webui.html("#statbpg", "", False)
            End If
            ' The team steals card uses slot 5 and the spg element IDs.
            If iLeaders(5) > 0 Then
                With TeamList.Item(iLeaders(5))
                    sPhotoLocation = "disk://graphics/logos/" & .GetLogoPath
                    sStat = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                    webui.html("#imguserpicspg", "<img height='135px' width='150px' style='background-color:" & sStat & "'>", False)
                    webui.html("#imgclothespicspg", "<img src=" & sPhotoLocation & " height='135px' width='135px' style='margin-left:8px;'>", False)
                    webui.html("#leaderspg", .GetCityName & " " & .GetTeamName, False)
                    webui.html("#biospg", "", False)
                    webui.html("#logospg", "<img src=''>", False)
                    webui.html("#teamspg", "", False)
                    webui.html("#statspg", "<h4><b><i>" & Format(dLeaders(5), "0.0") & " STEALS PER GAME</i></b></h4>", False)
                End With
            Else
                webui.html("#imguserpicspg", "<img src=''", False)
                webui.html("#imgclothespicspg", "<img src=''>", False)
                webui.html("#leaderspg", "", False)
                webui.html("#biospg", "", False)
                webui.html("#logospg", "<img src=''>", False)
                webui.html("#teamspg", "", False)
                webui.html("#statspg", "", False)
            End If
        End If

        ' All output reaches the page through webui.html calls, so the function returns Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' When the page type changes, only the stat list is rebuilt. iStatType keeps its value, so the
    ''' player list keeps its per-game or totals wording, and the cards are not refreshed here.
    ''' </summary>
    Public Function loadPageChange(ByVal webui As WebUI, ByVal jsonObj As Object)

        iPageType = HelperLib.getValueFromJSDataObject(jsonObj, "pagetype", Nothing)

        ' The list is rebuilt from the new iPageType. It switches between the 20 player categories
        ' and the four team tables.
        webui.html("#ddselectstat", getStatChosen, False)

        Return Nothing
    End Function
    ''' <summary>
    ''' Rebuilds the stat list so the labels switch between per-game and totals wording.
    ''' </summary>
    Public Function loadStatChange(ByVal webui As WebUI, ByVal jsonObj As Object)

        ' Page type is read as well as stat type, because getStatChosen needs both and the stored
        ' page type may come from an earlier request.
        iPageType = HelperLib.getValueFromJSDataObject(jsonObj, "pagetype", Nothing)
        iStatType = HelperLib.getValueFromJSDataObject(jsonObj, "stattype", Nothing)

        webui.html("#ddselectstat", getStatChosen, False)

        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the leaders table HTML for the page's current choices. Players mode (pagetype 1)
    ''' lists sorted players with one stat column. Teams mode lists every team in the league's ID
    ''' range with offensive (1), defensive (2), miscellaneous (3) or advanced (any other) columns.
    ''' </summary>
    Public Function loadLeaders(ByVal webui As WebUI, jsonObj As Object)
        ' i and j are the first and last team ID of the chosen league. x walks the ranks in player
        ' mode and the team IDs in team mode.
        Dim i As Integer
        Dim j As Integer
        Dim x As Integer
        ' sPlayer holds the rank label for the first column, and sLastName holds the full name
        ' with position and team abbreviation.
        Dim sRank As String
        Dim sPlayer As String
        Dim dStat As Double
        Dim html As New Text.StringBuilder
        Dim sLastName As String
        ' iGames is Wins + Losses for the per-game team tables. It is set only when that sum is
        ' above zero, before any division by it.
        Dim iGames As Integer
        ' dOffEff, dDefEff and dAvgTempo are used only by the advanced table. The other variables
        ' on these two lines are shared with the offensive and defensive tables, which give some
        ' of them other meanings, as noted there.
        Dim dOffEff As Double, dDefEff As Double, dAvgTempo As Double
        Dim dOEFG As Double, dDEFG As Double, dORPct As Double, dDRPct As Double
        Dim dOTO As Double, dDTO As Double, dOFTRate As Double, dDFTRate As Double

        ' All seven choices are read from the request and stored in fields before any work starts.
        ' SortPlayerLeaders takes the league, filters and stat choice from these fields rather
        ' than from arguments, so they must be set before the sort.
        iLgLeaders = HelperLib.getValueFromJSDataObject(jsonObj, "league", Nothing)
        iPageType = HelperLib.getValueFromJSDataObject(jsonObj, "pagetype", Nothing)
        iCategoryChosen = HelperLib.getValueFromJSDataObject(jsonObj, "categorychosen", Nothing)
        iStatType = HelperLib.getValueFromJSDataObject(jsonObj, "stattype", Nothing)
        iStatChoice = HelperLib.getValueFromJSDataObject(jsonObj, "statchoice", Nothing)
        iPosFilter = HelperLib.getValueFromJSDataObject(jsonObj, "posfilter", Nothing)
        iPyrFilter = HelperLib.getValueFromJSDataObject(jsonObj, "pyrfilter", Nothing)

        If iPageType = 1 Then

            ' Player mode has three columns: the rank, the name with position and team, and the
            ' chosen stat.
            html.Append("<thead><tr><th>RANK</th><th>NAME</th><th>STAT</th></tr></thead>")
            html.Append("<tbody>")

            If iLgLeaders = 1 Then
                i = 1
                j = League.NumTeams
            ElseIf iLgLeaders = 2 Then
                i = 33
                j = 64
            Else
                i = 65
                j = 136
            End If

            ' SortPlayerLeaders only increments lTotal, so it must be zeroed before each sort.
            lTotal = 0

            ' These category numbers must match the data-values in getStatChosen. The per-game and
            ' totals lists use the same numbers.
            If iStatType = 0 Then
                ' Each string must exactly match an sType branch in SortPlayerLeaders. That is
                ' where the key format and any minimum for the category are decided.
                Select Case iCategoryChosen
                    Case 0
                        SortPlayerLeaders("Games")
                    Case 1
                        SortPlayerLeaders("MPG")
                    Case 2
                        SortPlayerLeaders("PPG")
                    Case 3
                        SortPlayerLeaders("APG")
                    Case 4
                        SortPlayerLeaders("RPG")
                    Case 5
                        SortPlayerLeaders("BPG")
                    Case 6
                        SortPlayerLeaders("SPG")
                    Case 7
                        SortPlayerLeaders("FGAPG")
                    Case 8
                        SortPlayerLeaders("FGMPG")
                    Case 9
                        ' Percentage keys are shared by both modes. In SortPlayerLeaders each
                        ' carries a minimum of made shots per team game, so players with few makes
                        ' are left out of the ranking.
                        SortPlayerLeaders("FG%")
                    Case 10
                        SortPlayerLeaders("3PAPG")
                    Case 11
                        SortPlayerLeaders("3PMPG")
                    Case 12
                        SortPlayerLeaders("3P%")
                    Case 13
                        SortPlayerLeaders("FTAPG")
                    Case 14
                        SortPlayerLeaders("FTMPG")
                    Case 15
                        SortPlayerLeaders("FT%")
                    Case 16
                        ' TOPG, like "Turnovers" in totals mode, ranks only players averaging more
                        ' than 10 minutes.
                        SortPlayerLeaders("TOPG")
                    Case 17
                        SortPlayerLeaders("EFFPG")
                    Case 18
                        ' The DD and TD keys leave out players with none. These tables can
                        ' therefore have fewer rows than the other categories.
                        SortPlayerLeaders("DD")
                    Case 19
                        SortPlayerLeaders("TD")
                End Select
            Else
                Select Case iCategoryChosen
                    Case 0
                        SortPlayerLeaders("Games")
                    Case 1
                        ' Totals keys rank by raw season counts such as minutes and points, using
                        ' four-digit keys.
                        SortPlayerLeaders("Minutes")
                    Case 2
                        SortPlayerLeaders("Points")
                    Case 3
                        SortPlayerLeaders("Assists")
                    Case 4
                        SortPlayerLeaders("Rebounds")
                    Case 5
                        SortPlayerLeaders("Blocks")
                    Case 6
                        SortPlayerLeaders("Steals")
                    Case 7
                        SortPlayerLeaders("FGA")
                    Case 8
                        SortPlayerLeaders("FGM")
                    Case 9
                        SortPlayerLeaders("FG%")
                    Case 10
                        SortPlayerLeaders("3PA")
                    Case 11
                        SortPlayerLeaders("3PM")
                    Case 12
                        SortPlayerLeaders("3P%")
                    Case 13
                        SortPlayerLeaders("FTA")
                    Case 14
                        SortPlayerLeaders("FTM")
                    Case 15
                        SortPlayerLeaders("FT%")
                    Case 16
                        SortPlayerLeaders("Turnovers")
                    ' Category 17 ranks by efficiency per game in totals mode too, and its cell
                    ' below also shows the per-game value.
                    Case 17
                        SortPlayerLeaders("EFFPG")
                    Case 18
                        SortPlayerLeaders("DD")
                    Case 19
                        SortPlayerLeaders("TD")
                End Select
            End If

            ' SortPlayerLeaders leaves DummyStatsList as Nothing, so the list has to be chosen
            ' again here, after the sort, using the same rules.
            DummyStatsList = Nothing
            If iStatChoice = 0 Then
                If iLgLeaders <> 2 Then
                    DummyStatsList = CurrentStatsList
                Else
                    DummyStatsList = DLeagueStatsList
                End If
            ElseIf iStatChoice = 1 Then
                ' Playoff rows read PlayoffStatsList for every league. Only the regular-season
                ' choice separates league 2 from leagues 1 and 3.
                DummyStatsList = PlayoffStatsList
            End If


            ' With nothing ranked, the table keeps its header and an empty body.
            If lTotal > 0 Then

                ' The rank order comes from sPlayerList. Each entry is used as the key into
                ' PlayerList and into DummyStatsList.
                For x = 1 To lTotal
                    ' CDbl of the entry acts as a truth test. Only entries whose value is non-zero
                    ' produce a row.
                    If CDbl(sPlayerList(x)) Then
                        ' Cleared for each row; the category branches below then set it.
                        sRank = ""
                        ' The rank label is the row's place in the sorted list, so equal values
                        ' still get different numbers.
                        sPlayer = x & "."
                        ' Inactive players are shown with their team's affiliate abbreviation, the
                        ' same team the league split in SortPlayerLeaders assigns them to.
                        If PlayerList.Item(sPlayerList(x)).Inactive = False Then
                            ' Active players show their own team's abbreviation.
                            sLastName = PlayerList.Item(sPlayerList(x)).GetFirstName & " " & PlayerList.Item(sPlayerList(x)).GetLastName & " (" & ConvertPosition(PlayerList.Item(sPlayerList(x)).Position) & ", " & TeamList.Item(PlayerList.Item(sPlayerList(x)).TeamID).GetTeamAbbrev & ")"
                        Else
                            ' For inactive players the abbreviation comes from the AffilID of the
                            ' team they belong to.
                            sLastName = PlayerList.Item(sPlayerList(x)).GetFirstName & " " & PlayerList.Item(sPlayerList(x)).GetLastName & " (" & ConvertPosition(PlayerList.Item(sPlayerList(x)).Position) & ", " & TeamList.Item(TeamList.Item(PlayerList.Item(sPlayerList(x)).TeamID).AffilID).GetTeamAbbrev & ")"
                        End If

                        ' DummyStatsList was chosen again after the sort by the same rules. The
                        ' shown values therefore come from the same list that produced the sort
                        ' keys.
                        With DummyStatsList.Item(sPlayerList(x))
                            ' In per-game mode, averages come from stored fields such as MPG and
                            ' PPG. The attempt and make columns for categories 7, 8, 10, 11, 13
                            ' and 14 are computed from totals over G.
                            If iStatType = 0 Then
                                If iCategoryChosen = 0 Then
                                    ' sRank holds the stat value for the third column, not the
                                    ' rank.
                                    sRank = .G
                                End If
                                If iCategoryChosen = 1 Then
                                    ' Shown with one decimal by the "0.0" mask, so 34.26 minutes
                                    ' per game appears as 34.3.
                                    sRank = Format(.MPG, "0.0")
                                End If
                                If iCategoryChosen = 2 Then
                                    sRank = Format(.PPG, "0.0")
                                End If
                                If iCategoryChosen = 3 Then
                                    sRank = Format(.APG, "0.0")
                                End If
                                If iCategoryChosen = 4 Then
                                    sRank = Format(.RPG, "0.0")
                                End If
                                If iCategoryChosen = 5 Then
                                    sRank = Format(.BPG, "0.0")
                                End If
                                If iCategoryChosen = 6 Then
                                    sRank = Format(.SPG, "0.0")
                                End If
                                If iCategoryChosen = 7 Then
                                    ' Per-game attempt and make figures are computed here. A
                                    ' player with no games shows 0.0 instead of a division.
                                    If .G > 0 Then
                                        sRank = Format(.FGA / .G, "0.0")
                                    Else
                                        sRank = "0.0"
                                    End If

                                End If
                                If iCategoryChosen = 8 Then
                                    If .G > 0 Then
                                        sRank = Format(.FGM / .G, "0.0")
                                    Else
                                        sRank = "0.0"
                                    End If

                                End If
                                If iCategoryChosen = 9 Then
                                    ' Percentages are fractions shown with three decimals, so
                                    ' 0.4567 appears as 0.457.
                                    sRank = Format(.FGPct, "0.000")
                                End If
                                If iCategoryChosen = 10 Then
                                    If .G > 0 Then
                                        sRank = Format(.FG3PA / .G, "0.0")
                                    Else
                                        sRank = "0.0"
                                    End If
                                End If
                                If iCategoryChosen = 11 Then
                                    If .G > 0 Then
                                        sRank = Format(.FG3PM / .G, "0.0")
                                    Else
                                        sRank = "0.0"
                                    End If
                                End If
                                If iCategoryChosen = 12 Then
                                    sRank = Format(.FG3PPct, "0.000")
                                End If
                                If iCategoryChosen = 13 Then
                                    If .G > 0 Then
                                        sRank = Format(.FTA / .G, "0.0")
                                    Else
                                        sRank = "0.0"
                                    End If
                                End If
                                If iCategoryChosen = 14 Then
                                    If .G > 0 Then
                                        sRank = Format(.FTM / .G, "0.0")
                                    Else
                                        sRank = "0.0"
                                    End If
                                End If
                                If iCategoryChosen = 15 Then
                                    sRank = Format(.FTPct, "0.000")
                                End If
                                If iCategoryChosen = 16 Then
                                    sRank = Format(.TOPG, "0.0")
                                End If
                                If iCategoryChosen = 17 Then
                                    ' Same efficiency formula as SortPlayerLeaders. It is divided
                                    ' by games, and zero games show 0.0.
                                    dStat = .Points + .Assists + .DRebs + .ORebs + .Steals + .Blocks - (.FGA - .FGM) - (.FTA - .FTM) - .Turnovers

                                    If .G > 0 Then
                                        dStat /= .G
                                    Else
                                        dStat = 0
                                    End If
                                    sRank = Format(dStat, "0.0")
                                End If
                                If iCategoryChosen = 18 Then
                                    ' Double and triple doubles are plain counts and are shown
                                    ' without a mask.
                                    sRank = .DoubleDoubles
                                End If
                                If iCategoryChosen = 19 Then
                                    sRank = .TripleDoubles
                                End If
                                ' Rows for the user's team are bold italic with a small logo. For
                                ' leagues 1 and 3 the player's team must equal the user's team,
                                ' and the user must have a team. For league 2 the player's team
                                ' may be the user's team or its affiliate, but only when the
                                ' user's team is 1–32.
                                If UserLoaded > 0 Then
                                    ' In per-game mode every ranked row is written, even one whose
                                    ' shown value is 0.0. Only the totals branch below drops zero
                                    ' values.
                                    If iLgLeaders <> 2 Then
                                        If PlayerList.Item(sPlayerList(x)).TeamID = NonPlayerList.Item(UserLoaded).TeamID Then
                                            If NonPlayerList.Item(UserLoaded).TeamID > 0 Then
                                                ' A highlighted row puts a 15-pixel team logo before
                                                ' the name and wraps the name in bold italic.
                                                html.Append("<tr><td>" & sPlayer & "</td><td><image src='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(sPlayerList(x)).TeamID).GetLogoPath & "' height='15px' width='15px'>" & "<a playerID = " & PlayerList.Item(sPlayerList(x)).PlayerID & " class ='player-link'><b><i>" & sLastName & "</i></b></a></td><td>" & sRank & "</td></tr>")
                                            Else
                                                html.Append("<tr><td>" & sPlayer & "</td><td><a playerID = " & PlayerList.Item(sPlayerList(x)).PlayerID & " class ='player-link'>" & sLastName & "</a></td><td>" & sRank & "</td></tr>")
                                            End If
                                        Else
                                            html.Append("<tr><td>" & sPlayer & "</td><td><a playerID = " & PlayerList.Item(sPlayerList(x)).PlayerID & " class ='player-link'>" & sLastName & "</a></td><td>" & sRank & "</td></tr>")
                                        End If
                                    ElseIf NonPlayerList.Item(UserLoaded).TeamID > 0 And NonPlayerList.Item(UserLoaded).TeamID <= 32 Then
                                        ' Both the user's own team and its AffilID team count, so
                                        ' league 2 players tied to the user's team are
                                        ' highlighted.
                                        If PlayerList.Item(sPlayerList(x)).TeamID = TeamList.Item(NonPlayerList.Item(UserLoaded).TeamID).AffilID Or PlayerList.Item(sPlayerList(x)).TeamID = NonPlayerList.Item(UserLoaded).TeamID Then
                                            html.Append("<tr><td>" & sPlayer & "</td><td><image src='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(sPlayerList(x)).TeamID).GetLogoPath & "' height='15px' width='15px'>" & "<a playerID = " & PlayerList.Item(sPlayerList(x)).PlayerID & " class ='player-link'><b><i>" & sLastName & "</i></b></a></td><td>" & sRank & "</td></tr>")
                                        Else
                                            html.Append("<tr><td>" & sPlayer & "</td><td><a playerID = " & PlayerList.Item(sPlayerList(x)).PlayerID & " class ='player-link'>" & sLastName & "</a></td><td>" & sRank & "</td></tr>")
                                        End If
                                    Else
                                        html.Append("<tr><td>" & sPlayer & "</td><td><a playerID = " & PlayerList.Item(sPlayerList(x)).PlayerID & " class ='player-link'>" & sLastName & "</a></td><td>" & sRank & "</td></tr>")
                                    End If
                                Else
                                    ' With no user loaded, every row is plain.
                                    html.Append("<tr><td>" & sPlayer & "</td><td><a playerID = " & PlayerList.Item(sPlayerList(x)).PlayerID & " class ='player-link'>" & sLastName & "</a></td><td>" & sRank & "</td></tr>")
                                End If
                            Else
                                ' In totals mode, counts are shown as stored, while percentages
                                ' and efficiency keep their masks.
                                If iCategoryChosen = 0 Then
                                    sRank = .G
                                End If
                                If iCategoryChosen = 1 Then
                                    sRank = .Minutes
                                End If
                                If iCategoryChosen = 2 Then
                                    sRank = .Points
                                End If
                                If iCategoryChosen = 3 Then
                                    sRank = .Assists
                                End If
                                If iCategoryChosen = 4 Then
                                    ' Rebounds are offensive plus defensive, the same sum the
                                    ' "Rebounds" key uses.
                                    sRank = .ORebs + .DRebs
                                End If
                                If iCategoryChosen = 5 Then
                                    sRank = .Blocks
                                End If
                                If iCategoryChosen = 6 Then
                                    sRank = .Steals
                                End If
                                If iCategoryChosen = 7 Then
                                    sRank = .FGA
                                End If
                                If iCategoryChosen = 8 Then
                                    sRank = .FGM
                                End If
                                If iCategoryChosen = 9 Then
                                    sRank = Format(.FGPct, "0.000")
                                End If
                                If iCategoryChosen = 10 Then
                                    sRank = .FG3PA
                                End If
                                If iCategoryChosen = 11 Then
                                    sRank = .FG3PM
                                End If
                                If iCategoryChosen = 12 Then
                                    sRank = Format(.FG3PPct, "0.000")
                                End If
                                If iCategoryChosen = 13 Then
                                    sRank = .FTA
                                End If
                                If iCategoryChosen = 14 Then
                                    sRank = .FTM
                                End If
                                If iCategoryChosen = 15 Then
                                    sRank = Format(.FTPct, "0.000")
                                End If
                                If iCategoryChosen = 16 Then
                                    sRank = .Turnovers
                                End If
                                If iCategoryChosen = 17 Then
                                    ' Uses the same formula and games check as the per-game
                                    ' branch, so both modes show the same efficiency figure.
                                    dStat = .Points + .Assists + .DRebs + .ORebs + .Steals + .Blocks - (.FGA - .FGM) - (.FTA - .FTM) - .Turnovers

                                    If .G > 0 Then
                                        dStat /= .G
                                    Else
                                        dStat = 0
                                    End If
                                    sRank = Format(dStat, "0.0")
                                End If
                                If iCategoryChosen = 18 Then
                                    sRank = .DoubleDoubles
                                End If
                                If iCategoryChosen = 19 Then
                                    sRank = .TripleDoubles
                                End If
                                ' In totals mode, rows whose value is zero or below are left out,
                                ' and their rank numbers are not reused.
                                If CDbl(sRank) > 0 Then
                                    ' The highlight rules here match the per-game branch.
                                    If iLgLeaders <> 2 Then
                                        If PlayerList.Item(sPlayerList(x)).TeamID = NonPlayerList.Item(UserLoaded).TeamID Then
                                            If NonPlayerList.Item(UserLoaded).TeamID > 0 Then
                                                html.Append("<tr><td>" & sPlayer & "</td><td><image src='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(sPlayerList(x)).TeamID).GetLogoPath & "' height='15px' width='15px'>" & "<a playerID = " & PlayerList.Item(sPlayerList(x)).PlayerID & " class ='player-link'><b><i>" & sLastName & "</i></b></a></td><td>" & sRank & "</td></tr>")
                                            Else
                                                html.Append("<tr><td>" & sPlayer & "</td><td><a playerID = " & PlayerList.Item(sPlayerList(x)).PlayerID & " class ='player-link'>" & sLastName & "</a></td><td>" & sRank & "</td></tr>")
                                            End If
                                        Else
                                            html.Append("<tr><td>" & sPlayer & "</td><td><a playerID = " & PlayerList.Item(sPlayerList(x)).PlayerID & " class ='player-link'>" & sLastName & "</a></td><td>" & sRank & "</td></tr>")
                                        End If
                                    ElseIf NonPlayerList.Item(UserLoaded).TeamID > 0 And NonPlayerList.Item(UserLoaded).TeamID <= 32 Then
                                        If PlayerList.Item(sPlayerList(x)).TeamID = TeamList.Item(NonPlayerList.Item(UserLoaded).TeamID).AffilID Or PlayerList.Item(sPlayerList(x)).TeamID = NonPlayerList.Item(UserLoaded).TeamID Then
                                            html.Append("<tr><td>" & sPlayer & "</td><td><image src='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(sPlayerList(x)).TeamID).GetLogoPath & "' height='15px' width='15px'>" & "<a playerID = " & PlayerList.Item(sPlayerList(x)).PlayerID & " class ='player-link'><b><i>" & sLastName & "</i></b></a></td><td>" & sRank & "</td></tr>")
                                        Else
                                            html.Append("<tr><td>" & sPlayer & "</td><td><a playerID = " & PlayerList.Item(sPlayerList(x)).PlayerID & " class ='player-link'>" & sLastName & "</a></td><td>" & sRank & "</td></tr>")
                                        End If
                                    Else
                                        html.Append("<tr><td>" & sPlayer & "</td><td><a playerID = " & PlayerList.Item(sPlayerList(x)).PlayerID & " class ='player-link'>" & sLastName & "</a></td><td>" & sRank & "</td></tr>")
                                    End If
                                End If
                            End If
                        End With
                    End If

                Next
            End If

            ' Cleared after use, as SortPlayerLeaders and GetLeagueLeaders also do.
            DummyStatsList = Nothing
            html.Append("</tbody>")

        Else
            ' Team mode uses the league's full team ID range. Every team in it gets a row in ID
            ' order, because no sort is done here.
            If iLgLeaders = 1 Then
                i = 1
                j = League.NumTeams
            ElseIf iLgLeaders = 2 Then
                i = 33
                j = 64
            Else
                i = 65
                j = 136
            End If

            ' Per-game team tables divide by Wins + Losses. A team without a decided game gets a
            ' row of zeros instead of a division by zero.
            If iCategoryChosen = 1 Then
                ' The offensive table shows the team's own shooting, either per game or as totals.
                html.Append("<thead><tr><th>TEAM</th><th>PTS</th><th>FGM</th><th>FGA</th><th>FG%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>PPS</th></tr></thead>")
                html.Append("<tbody>")
                ' Walks team IDs from i to j. With league 1, for example, that is 1 to
                ' League.NumTeams.
                For x = i To j
                    ' TeamStatsList and TeamList are both read with the same team ID x.
                    With TeamStatsList.Item(x)
                        If iStatType = 0 Then
                            If TeamList.Item(x).Wins + TeamList.Item(x).Losses > 0 Then
                                iGames = TeamList.Item(x).Wins + TeamList.Item(x).Losses
                                ' Points from field goals: threes count 3 and other makes count 2.
                                ' For example, 40 makes including 10 threes give 30 + 60 = 90.
                                dStat = .TeamFG3PM * 3 + (.TeamFGM - .TeamFG3PM) * 2
                                ' In the offensive and defensive tables, dOEFG is plain field goal
                                ' percentage, dOTO is three-point percentage, dORPct is free throw
                                ' percentage and dOFTRate is points per shot (PPS). For example,
                                ' 90 points on 80 attempts give 1.125, shown as 1.1.
                                If .TeamFGA > 0 Then
                                    dOEFG = .TeamFGM / .TeamFGA
                                    dOFTRate = dStat / .TeamFGA
                                Else
                                    dOEFG = 0
                                    dOFTRate = 0
                                End If
                                If .TeamFG3PA > 0 Then
                                    dOTO = .TeamFG3PM / .TeamFG3PA
                                Else
                                    dOTO = 0
                                End If
                                If .TeamFTA > 0 Then
                                    dORPct = .TeamFTM / .TeamFTA
                                Else
                                    dORPct = 0
                                End If
                                ' Per-game columns divide stored totals by iGames, so 1000
                                ' three-point attempts over 25 games appear as 40.0.
                                html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(x).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(x).TeamID & " class ='team-link'>" & TeamList.Item(x).GetCityName & "</a></td><td>" & Format(.TeamPoints / iGames, "0.0") &
                                            "</td><td>" & Format(.TeamFGM / iGames, "0.0") &
                                            "</td><td>" & Format(.TeamFGA / iGames, "0.0") &
                                            "</td><td>" & Format(dOEFG, ".000") &
                                            "</td><td>" & Format(.TeamFG3PM / iGames, "0.0") &
                                            "</td><td>" & Format(.TeamFG3PA / iGames, "0.0") &
                                            "</td><td>" & Format(dOTO, ".000") &
                                            "</td><td>" & Format(.TeamFTM / iGames, "0.0") &
                                            "</td><td>" & Format(.TeamFTA / iGames, "0.0") &
                                            "</td><td>" & Format(dORPct, ".000") &
                                            "</td><td>" & Format(dOFTRate, "0.0") &
                                        "</td></tr>")
                            Else
                                ' Teams without a decided game get a zero row with the same twelve
                                ' cells as the header.
                                html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(x).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(x).TeamID & " class ='team-link'>" & TeamList.Item(x).GetCityName & "</a></td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td></tr>")
                            End If
                        Else
                            ' Totals use the same ratios as the per-game branch; only the count
                            ' columns change.
                            If TeamList.Item(x).Wins + TeamList.Item(x).Losses > 0 Then
                                iGames = TeamList.Item(x).Wins + TeamList.Item(x).Losses
                                dStat = .TeamFG3PM * 3 + (.TeamFGM - .TeamFG3PM) * 2
                                If .TeamFGA > 0 Then
                                    dOEFG = .TeamFGM / .TeamFGA
                                    dOFTRate = dStat / .TeamFGA
                                Else
                                    dOEFG = 0
                                    dOFTRate = 0
                                End If
                                If .TeamFG3PA > 0 Then
                                    dOTO = .TeamFG3PM / .TeamFG3PA
                                Else
                                    dOTO = 0
                                End If
                                If .TeamFTA > 0 Then
                                    dORPct = .TeamFTM / .TeamFTA
                                Else
                                    dORPct = 0
                                End If
                                ' Counts are printed unformatted, while the three percentages and
                                ' PPS keep their masks.
                                html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(x).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(x).TeamID & " class ='team-link'>" & TeamList.Item(x).GetCityName & "</a></td><td>" & .TeamPoints &
                                            "</td><td>" & .TeamFGM &
                                            "</td><td>" & .TeamFGA &
                                            "</td><td>" & Format(dOEFG, ".000") &
                                            "</td><td>" & .TeamFG3PM &
                                            "</td><td>" & .TeamFG3PA &
                                            "</td><td>" & Format(dOTO, ".000") &
                                            "</td><td>" & .TeamFTM &
                                            "</td><td>" & .TeamFTA &
                                            "</td><td>" & Format(dORPct, ".000") &
                                            "</td><td>" & Format(dOFTRate, "0.0") &
                                        "</td></tr>")
                            Else
                                ' In totals mode a team without a decided game also shows zeros,
                                ' not its stored totals.
                                html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(x).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(x).TeamID & " class ='team-link'>" & TeamList.Item(x).GetCityName & "</a></td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td></tr>")
                            End If
                        End If
                    End With

                Next
            ElseIf iCategoryChosen = 2 Then
                ' The defensive table reuses the offensive headers, so each column reads as what
                ' opponents did against this team.
                html.Append("<thead><tr><th>TEAM</th><th>PTS</th><th>FGM</th><th>FGA</th><th>FG%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>PPS</th></tr></thead>")
                html.Append("<tbody>")
                For x = i To j
                    With TeamStatsList.Item(x)
                        If iStatType = 0 Then
                            If TeamList.Item(x).Wins + TeamList.Item(x).Losses > 0 Then
                                iGames = TeamList.Item(x).Wins + TeamList.Item(x).Losses
                                ' The same figures computed from opponents' shooting, so this
                                ' table shows what each team allowed.
                                dStat = .OpponentFG3PM * 3 + (.OpponentFGM - .OpponentFG3PM) * 2
                                ' Guards against opponents with no field goal attempts, as the
                                ' offensive table does.
                                If .OpponentFGA > 0 Then
                                    dOEFG = .OpponentFGM / .OpponentFGA
                                    dOFTRate = dStat / .OpponentFGA
                                Else
                                    dOEFG = 0
                                    dOFTRate = 0
                                End If
                                If .OpponentFG3PA > 0 Then
                                    dOTO = .OpponentFG3PM / .OpponentFG3PA
                                Else
                                    dOTO = 0
                                End If
                                If .OpponentFTA > 0 Then
                                    dORPct = .OpponentFTM / .OpponentFTA
                                Else
                                    dORPct = 0
                                End If
                                ' Opponent totals divided by the team's own iGames give what the
                                ' team allowed per game.
                                html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(x).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(x).TeamID & " class ='team-link'>" & TeamList.Item(x).GetCityName & "</a></td><td>" & Format(.OpponentPoints / iGames, "0.0") &
                                            "</td><td>" & Format(.OpponentFGM / iGames, "0.0") &
                                            "</td><td>" & Format(.OpponentFGA / iGames, "0.0") &
                                            "</td><td>" & Format(dOEFG, ".000") &
                                            "</td><td>" & Format(.OpponentFG3PM / iGames, "0.0") &
                                            "</td><td>" & Format(.OpponentFG3PA / iGames, "0.0") &
                                            "</td><td>" & Format(dOTO, ".000") &
                                            "</td><td>" & Format(.OpponentFTM / iGames, "0.0") &
                                            "</td><td>" & Format(.OpponentFTA / iGames, "0.0") &
                                            "</td><td>" & Format(dORPct, ".000") &
                                            "</td><td>" & Format(dOFTRate, "0.0") &
                                        "</td></tr>")
                            Else
                                html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(x).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(x).TeamID & " class ='team-link'>" & TeamList.Item(x).GetCityName & "</a></td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td></tr>")
                            End If
                        Else
                            If TeamList.Item(x).Wins + TeamList.Item(x).Losses > 0 Then
                                iGames = TeamList.Item(x).Wins + TeamList.Item(x).Losses
                                dStat = .OpponentFG3PM * 3 + (.OpponentFGM - .OpponentFG3PM) * 2
                                If .OpponentFGA > 0 Then
                                    dOEFG = .OpponentFGM / .OpponentFGA
                                    dOFTRate = dStat / .OpponentFGA
                                Else
                                    dOEFG = 0
                                    dOFTRate = 0
                                End If
                                If .OpponentFG3PA > 0 Then
                                    dOTO = .OpponentFG3PM / .OpponentFG3PA
                                Else
                                    dOTO = 0
                                End If
                                If .OpponentFTA > 0 Then
                                    dORPct = .OpponentFTM / .OpponentFTA
                                Else
                                    dORPct = 0
                                End If
                                ' Opponent totals are printed unformatted, with the ratio columns
                                ' formatted as above.
                                html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(x).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(x).TeamID & " class ='team-link'>" & TeamList.Item(x).GetCityName & "</a></td><td>" & .OpponentPoints &
                                            "</td><td>" & .OpponentFGM &
                                            "</td><td>" & .OpponentFGA &
                                            "</td><td>" & Format(dOEFG, ".000") &
                                            "</td><td>" & .OpponentFG3PM &
                                            "</td><td>" & .OpponentFG3PA &
                                            "</td><td>" & Format(dOTO, ".000") &
                                            "</td><td>" & .OpponentFTM &
                                            "</td><td>" & .OpponentFTA &
                                            "</td><td>" & Format(dORPct, ".000") &
                                            "</td><td>" & Format(dOFTRate, "0.0") &
                                        "</td></tr>")
                            Else
                                html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(x).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(x).TeamID & " class ='team-link'>" & TeamList.Item(x).GetCityName & "</a></td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td></tr>")
                            End If
                        End If
                    End With
                Next
            ElseIf iCategoryChosen = 3 Then
                ' The miscellaneous table sets team and opponent columns side by side for each
                ' stat.
                html.Append("<thead><tr><th>TEAM</th><th>TEAM AST</th><th>OPP AST</th><th>TEAM ORB</th><th>OPP ORB</th><th>TEAM REB</th><th>OPP REB</th><th>TEAM STL</th><th>OPP STL</th><th>TEAM BLK</th><th>OPP BLK</th><th>TEAM TOV</th><th>OPP TOV</th></tr></thead>")
                html.Append("<tbody>")
                For x = i To j
                    With TeamStatsList.Item(x)
                        If iStatType = 0 Then
                            ' Per-game division happens only for teams with a decided game; the
                            ' others get the zero row.
                            If TeamList.Item(x).Wins + TeamList.Item(x).Losses > 0 Then
                                iGames = TeamList.Item(x).Wins + TeamList.Item(x).Losses
                                ' Rebound columns add offensive and defensive boards, for both the
                                ' team and its opponents.
                                html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(x).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(x).TeamID & " class ='team-link'>" & TeamList.Item(x).GetCityName & "</a></td><td>" & Format(.TeamAssists / iGames, "0.0") &
                                            "</td><td>" & Format(.OpponentAssists / iGames, "0.0") &
                                            "</td><td>" & Format(.TeamOffRebounds / iGames, "0.0") &
                                            "</td><td>" & Format(.OpponentOffRebounds / iGames, "0.0") &
                                            "</td><td>" & Format((.TeamOffRebounds + .TeamDefRebounds) / iGames, "0.0") &
                                            "</td><td>" & Format((.OpponentOffRebounds + .OpponentDefRebounds) / iGames, "0.0") &
                                            "</td><td>" & Format(.TeamSteals / iGames, "0.0") &
                                            "</td><td>" & Format(.OpponentSteals / iGames, "0.0") &
                                            "</td><td>" & Format(.TeamBlocks / iGames, "0.0") &
                                            "</td><td>" & Format(.OpponentBlocks / iGames, "0.0") &
                                            "</td><td>" & Format(.TeamTurnovers / iGames, "0.0") &
                                            "</td><td>" & Format(.OpponentTurnovers / iGames, "0.0") &
                                        "</td></tr>")
                            Else
                                ' The zero row has twelve stat cells, matching the thirteen-column
                                ' header together with the team cell.
                                html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(x).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(x).TeamID & " class ='team-link'>" & TeamList.Item(x).GetCityName & "</a></td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                            End If
                        Else
                            ' The totals branch has no games check. A team without games shows its
                            ' stored totals.
                            html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(x).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(x).TeamID & " class ='team-link'>" & TeamList.Item(x).GetCityName & "</a></td><td>" & .TeamAssists &
                                            "</td><td>" & .OpponentAssists &
                                            "</td><td>" & .TeamOffRebounds &
                                            "</td><td>" & .OpponentOffRebounds &
                                            "</td><td>" & .TeamOffRebounds + .TeamDefRebounds &
                                            "</td><td>" & .OpponentOffRebounds + .OpponentDefRebounds &
                                            "</td><td>" & .TeamSteals &
                                            "</td><td>" & .OpponentSteals &
                                            "</td><td>" & .TeamBlocks &
                                            "</td><td>" & .OpponentBlocks &
                                            "</td><td>" & .TeamTurnovers &
                                            "</td><td>" & .OpponentTurnovers &
                                        "</td></tr>")
                        End If
                    End With
                Next
            Else
                ' The advanced table shows tempo, then five offensive figures, then five defensive
                ' figures.
                html.Append("<thead><tr><th>TEAM</th><th>TEMPO</th><th>OEFF</th><th>OEFG%</th><th>OTO%</th><th>OR%</th><th>OFTRATE</th><th>DEFF</th><th>DEFG%</th><th>DTO%</th><th>DR%</th><th>DFTRATE</th></tr></thead>")
                html.Append("<tbody>")
                ' Every team in the range gets a row, including teams with no games, which show
                ' zeros.
                For x = i To j
                    With TeamStatsList.Item(x)
                        ' The advanced table divides by TeamG. The other team tables count games
                        ' as Wins + Losses. A team with TeamG of zero shows zeros in every column.
                        If .TeamG > 0 Then
                            ' Advanced stats first put possessions per game into dOEFG and dDEFG:
                            ' FGA minus offensive rebounds plus turnovers plus 0.4 × FTA, divided
                            ' by TeamG. Example: 850 FGA, 100 ORB, 140 TO and 200 FTA over 10
                            ' games give (850 - 100 + 140 + 80) / 10 = 97.0.
                            dOEFG = ((.TeamFGA - .TeamOffRebounds + .TeamTurnovers) + (.TeamFTA * 0.4)) / .TeamG
                            ' Opponent possessions use the same formula and the same TeamG divisor
                            ' as the team's own.
                            dDEFG = ((.OpponentFGA - .OpponentOffRebounds + .OpponentTurnovers) + (.OpponentFTA * 0.4)) / .TeamG
                            ' Tempo is the mean of the team's and the opponents' possessions per
                            ' game.
                            dAvgTempo = (dOEFG + dDEFG) / 2
                            ' Points per 100 possessions. This must run before the next line
                            ' overwrites dOEFG. With 1050 points in those 10 games the value is
                            ' 105 / 97 × 100 = 108.2.
                            dOffEff = (.TeamPoints / .TeamG) / dOEFG * 100
                            ' From here on, dOEFG holds effective field goal percentage, where a
                            ' three counts as 1.5 makes. Example: 400 FGM including 100 threes on
                            ' 850 FGA give (400 + 50) / 850 × 100 = 52.9.
                            dOEFG = (.TeamFGM + (0.5 * .TeamFG3PM)) / .TeamFGA * 100
                            ' Turnovers per 100 plays. A play here is a field goal attempt, 0.44
                            ' of a free throw attempt, or a turnover.
                            dOTO = .TeamTurnovers / (.TeamFGA + (.TeamFTA * 0.44) + .TeamTurnovers) * 100
                            ' Share of available offensive rebounds taken: own offensive boards
                            ' over own offensive boards plus opponent defensive boards, as a
                            ' percentage.
                            dORPct = .TeamOffRebounds / (.TeamOffRebounds + .OpponentDefRebounds) * 100
                            ' Free throw rate is FTA per 100 field goal attempts. With the example
                            ' above, 200 FTA on 850 FGA gives 23.5.
                            dOFTRate = .TeamFTA / .TeamFGA * 100

                            ' Same order rule as the offense. Opponent points per possession must
                            ' be taken while dDEFG still holds opponent possessions, before the
                            ' next line reuses it.
                            dDefEff = (.OpponentPoints / .TeamG) / dDEFG * 100
                            ' Opponent effective field goal percentage, with the same 1.5 weight
                            ' for threes.
                            dDEFG = (.OpponentFGM + (0.5 * .OpponentFG3PM)) / .OpponentFGA * 100
                            ' Turnovers forced per 100 opponent plays, with the same 0.44 weight
                            ' for free throw attempts.
                            dDTO = .OpponentTurnovers / (.OpponentFGA + (.OpponentFTA * 0.44) + .OpponentTurnovers) * 100
                            ' Share of available defensive rebounds taken: own defensive boards
                            ' over own defensive boards plus opponent offensive boards.
                            dDRPct = .TeamDefRebounds / (.TeamDefRebounds + .OpponentOffRebounds) * 100
                            ' Opponent free throw attempts per 100 opponent field goal attempts.
                            dDFTRate = .OpponentFTA / .OpponentFGA * 100
                        Else
                            ' Every column is zeroed so no value from the previous team's row
                            ' carries into this one.
                            dAvgTempo = 0
                            dOffEff = 0
                            dDefEff = 0
                            dOEFG = 0
                            dDEFG = 0
                            dOTO = 0
                            dDTO = 0
                            dORPct = 0
                            dDRPct = 0
                            dOFTRate = 0
                            dDFTRate = 0
                        End If
                        ' All eleven figures are shown with one decimal.
                        html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(x).GetLogoPath & "' height='15px' width='15px'>" & " <a teamID = " & TeamList.Item(x).TeamID & " class ='team-link'>" & TeamList.Item(x).GetCityName & "</a></td><td>" & Format(dAvgTempo, "0.0") &
                                    "</td><td>" & Format(dOffEff, "0.0") &
                                    "</td><td>" & Format(dOEFG, "0.0") &
                                    "</td><td>" & Format(dOTO, "0.0") &
                                    "</td><td>" & Format(dORPct, "0.0") &
                                    "</td><td>" & Format(dOFTRate, "0.0") &
                                    "</td><td>" & Format(dDefEff, "0.0") &
                                    "</td><td>" & Format(dDEFG, "0.0") &
                                    "</td><td>" & Format(dDTO, "0.0") &
                                    "</td><td>" & Format(dDRPct, "0.0") &
                                    "</td><td>" & Format(dDFTRate, "0.0") &
                                "</td></tr>")

                    End With
                Next
            End If

            html.Append("</tbody>")

        End If

        ' Returns only the thead and tbody markup; no table tag is written here.
        Return html.ToString

    End Function
    ''' <summary>
    ''' Builds sPlayerList for one category. It filters the chosen league's players by position,
    ''' qualification and games played, then adds each one to lSort with a zero-padded text key. It
    ''' sorts and copies the result highest first. lTotal counts the players added; callers must
    ''' zero it beforehand because this only increments it.
    ''' </summary>
    Public Sub SortPlayerLeaders(ByRef sType As String)
        ' x walks PlayerList positions and later the output slots, while y walks the sorted list
        ' down from its end.
        Dim x As Integer
        Dim y As Integer
        ' A new sorted list is made on each call. It holds a player ID and a text key for each
        ' ranked player.
        Dim lSort As New clsSortedList
        ' iLg and iLgLdrs always get the same league number. iLg drives the stats-list checks and
        ' iLgLdrs the league match.
        Dim iLg As Integer
        Dim iLgLdrs As Integer
        Dim iLvlLdrs As Integer
        ' Reused first for the games ratio in the qualification filter and then for the efficiency
        ' total.
        Dim dBuild As Double

        ' Clears the previous category's entries so none carry into this ranking.
        Array.Clear(sPlayerList, 0, sPlayerList.Length)
        lSort.Clear()

        ' The same position x is used to read PlayerList, CurrentStatsList, DLeagueStatsList,
        ' PlayoffStatsList and the chosen DummyStatsList.
        For x = 1 To PlayerList.Count
            ' Players with TeamID 0 are not ranked in any league.
            If PlayerList.Item(x).TeamID <> 0 Then
                ' Inactive players on teams 1–32 fail this test and fall into the next branch, so
                ' they count in league 2. loadLeaders labels them with their team's affiliate
                ' abbreviation.
                If PlayerList.Item(x).TeamID <= 32 And PlayerList.Item(x).Inactive = False Then
                    iLg = 1
                    iLgLdrs = 1
                    iLvlLdrs = 1
                ElseIf PlayerList.Item(x).TeamID <= 64 Then
                    iLg = 2
                    iLgLdrs = 2
                    iLvlLdrs = 1
                Else
                    iLg = 3
                    iLgLdrs = 3
                    ' iLvlLdrs is the level passed to GetExperience: 1 for leagues 1 and 2, 2 for
                    ' league 3.
                    iLvlLdrs = 2
                End If
                ' Players from other leagues skip every filter and key, and do not count toward
                ' lTotal.
                If iLgLeaders = iLgLdrs Then
                    ' Position filter 1 keeps positions 1–2. Filter 2 keeps positions 3–4. Any
                    ' other non-zero value keeps positions 5 and up.
                    If iPosFilter <> 0 Then
                        If iPosFilter = 1 Then
                            If PlayerList.Item(x).Position > 2 Then
                                GoTo nextPlayer
                            End If
                        ElseIf iPosFilter = 2 Then
                            If Not (PlayerList.Item(x).Position >= 3 And PlayerList.Item(x).Position <= 4) Then
                                GoTo nextPlayer
                            End If
                        Else
                            If PlayerList.Item(x).Position < 5 Then
                                GoTo nextPlayer
                            End If
                        End If
                    End If

                    If iPyrFilter <> 0 Then
                        If iPyrFilter = 1 Then
                            ' For leagues 1 and 3 the games come from CurrentStatsList; for league
                            ' 2 they come from DLeagueStatsList.
                            If (iLg = 1 Or iLg = 3) Then
                                ' Qualification filter 1 keeps players who appeared in at least
                                ' 70% of their team's games. For example, 28 of 40 (0.70) passes
                                ' and 27 of 40 fails. Games come from the regular-season list even
                                ' when playoff stats are chosen.
                                dBuild = CurrentStatsList.Item(x).G / TeamStatsList.Item(PlayerList.Item(x).TeamID).TeamG
                                If dBuild < 0.7 Then
                                    GoTo nextPlayer
                                End If
                            Else
                                ' Divides by TeamG from the TeamStatsList entry of the player's
                                ' own team.
                                dBuild = DLeagueStatsList.Item(x).G / TeamStatsList.Item(PlayerList.Item(x).TeamID).TeamG
                                If dBuild < 0.7 Then
                                    GoTo nextPlayer
                                End If
                            End If
                        Else
                            ' Any other non-zero filter value keeps only players with no
                            ' experience at this level.
                            If PlayerList.Item(x).GetExperience(iLvlLdrs) > 0 Then
                                GoTo nextPlayer
                            End If
                        End If

                    End If

                    ' Players with no games in the chosen stats list are left out, so no ranked
                    ' row has zero games.
                    If iStatChoice = 0 Then
                        ' Leagues 1 and 3 check regular-season games in CurrentStatsList, and
                        ' league 2 checks them in DLeagueStatsList.
                        If iLg = 1 Or iLg = 3 Then
                            If CurrentStatsList.Item(x).G = 0 Then
                                GoTo nextPlayer
                            End If
                        Else
                            If DLeagueStatsList.Item(x).G = 0 Then
                                GoTo nextPlayer
                            End If
                        End If
                    ElseIf iStatChoice = 1 Then
                        ' Playoff ranking checks playoff games for every league.
                        If PlayoffStatsList.Item(x).G = 0 Then
                            GoTo nextPlayer
                        End If
                    End If

                    ' Picks the list the keys below read from. Leagues 1 and 3 use the regular
                    ' season list, league 2 uses its own list, and iStatChoice 1 uses the playoff
                    ' list. The same rules are applied again in loadLeaders after the sort.
                    DummyStatsList = Nothing
                    If iStatChoice = 0 Then
                        If iLgLeaders <> 2 Then
                            DummyStatsList = CurrentStatsList
                        Else
                            DummyStatsList = DLeagueStatsList
                        End If
                    ElseIf iStatChoice = 1 Then
                        DummyStatsList = PlayoffStatsList
                    End If
                    ' The stats entry is read by position x, while the ID stored with each key is
                    ' .PlayerID.
                    With DummyStatsList.Item(x)

                        ' Keys are zero-padded so that, compared as text, 7 games ("07") orders
                        ' below 12 ("12"). A value wider than its mask, such as 1234 formatted
                        ' with "000", gives a longer key that no longer orders by size. Masks must
                        ' cover the largest expected value.
                        If sType = "Games" Then
                            ' Games use two digits, so counts up to 99 order correctly as text.
                            lSort.Add(.PlayerID, Format(.G, "00"))
                        ElseIf sType = "Minutes" Then
                            ' Minutes and the other season totals use four digits, which covers
                            ' values up to 9999.
                            lSort.Add(.PlayerID, Format(.Minutes, "0000"))
                        ElseIf sType = "Points" Then
                            lSort.Add(.PlayerID, Format(.Points, "0000"))
                        ElseIf sType = "Assists" Then
                            lSort.Add(.PlayerID, Format(.Assists, "0000"))
                        ElseIf sType = "Rebounds" Then
                            lSort.Add(.PlayerID, Format(.ORebs + .DRebs, "0000"))
                        ElseIf sType = "Blocks" Then
                            ' Blocks and steals use three digits, which covers values up to 999.
                            lSort.Add(.PlayerID, Format(.Blocks, "000"))
                        ElseIf sType = "Steals" Then
                            lSort.Add(.PlayerID, Format(.Steals, "000"))
                        ElseIf sType = "FGA" Then
                            lSort.Add(.PlayerID, Format(.FGA, "0000"))
                        ElseIf sType = "FGM" Then
                            lSort.Add(.PlayerID, Format(.FGM, "0000"))
                        ElseIf sType = "3PA" Then
                            lSort.Add(.PlayerID, Format(.FG3PA, "0000"))
                        ElseIf sType = "3PM" Then
                            lSort.Add(.PlayerID, Format(.FG3PM, "0000"))
                        ElseIf sType = "FTA" Then
                            lSort.Add(.PlayerID, Format(.FTA, "0000"))
                        ElseIf sType = "FTM" Then
                            lSort.Add(.PlayerID, Format(.FTM, "0000"))
                        ElseIf sType = "Turnovers" Then
                            ' Turnover rankings only include players averaging more than 10
                            ' minutes.
                            If .MPG > 10 Then
                                ' Turnover totals also use three digits.
                                lSort.Add(.PlayerID, Format(.Turnovers, "000"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "EFF" Then
                            ' loadLeaders never passes "EFF". Both of its modes rank efficiency
                            ' through "EFFPG".
                            dBuild = .Points + .Assists + .DRebs + .ORebs + .Steals + .Blocks - (.FGA - .FGM) - (.FTA - .FTM) - .Turnovers
                            If dBuild > 0 Then
                                lSort.Add(.PlayerID, Format(dBuild, "0000"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "DD" Then
                            If .DoubleDoubles > 0 Then
                                ' Double and triple doubles use two digits, and only counts above
                                ' zero are added.
                                lSort.Add(.PlayerID, Format(.DoubleDoubles, "00"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "TD" Then
                            If .TripleDoubles > 0 Then
                                lSort.Add(.PlayerID, Format(.TripleDoubles, "00"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "MPG" Then
                            ' Per-game keys use "00.0", so 7.2 becomes "07.2" and sorts below
                            ' "12.4".
                            lSort.Add(.PlayerID, Format(.MPG, "00.0"))
                        ElseIf sType = "PPG" Then
                            lSort.Add(.PlayerID, Format(.PPG, "00.0"))
                        ElseIf sType = "APG" Then
                            lSort.Add(.PlayerID, Format(.APG, "00.0"))
                        ElseIf sType = "RPG" Then
                            lSort.Add(.PlayerID, Format(.RPG, "00.0"))
                        ElseIf sType = "BPG" Then
                            lSort.Add(.PlayerID, Format(.BPG, "00.0"))
                        ElseIf sType = "SPG" Then
                            lSort.Add(.PlayerID, Format(.SPG, "00.0"))
                        ElseIf sType = "FG%" Then
                            ' FG% qualifier: at least 3.5 made field goals per team game (Wins +
                            ' Losses). Over 40 games that means 140 makes.
                            If .FGM >= (3.5 * (TeamList.Item(CStr(PlayerList.Item(x).TeamID)).Wins + TeamList.Item(CStr(PlayerList.Item(x).TeamID)).Losses)) Then
                                ' Percentage keys are fractions with three decimals, such as
                                ' "0.512", so they share one width and order by size.
                                lSort.Add(.PlayerID, Format(.FGPct, "0.000"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "3P%" Then
                            ' 3P% qualifier: at least one made three per team game.
                            If .FG3PM >= (TeamList.Item(CStr(PlayerList.Item(x).TeamID)).Wins + TeamList.Item(CStr(PlayerList.Item(x).TeamID)).Losses) Then
                                lSort.Add(.PlayerID, Format(.FG3PPct, "0.000"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "FT%" Then
                            ' FT% qualifier: at least two made free throws per team game. Over 40
                            ' games that means 80 makes.
                            If .FTM >= (2 * (TeamList.Item(CStr(PlayerList.Item(x).TeamID)).Wins + TeamList.Item(CStr(PlayerList.Item(x).TeamID)).Losses)) Then
                                lSort.Add(.PlayerID, Format(.FTPct, "0.000"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "TOPG" Then
                            If .MPG > 10 Then
                                ' Turnovers per game follow the same 10-minute rule as the totals
                                ' key.
                                lSort.Add(.PlayerID, Format(.TOPG, "00.0"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "FGAPG" Then
                            If .G > 0 Then
                                ' Attempts and makes per game are computed from totals over G, and
                                ' players with no games are skipped.
                                lSort.Add(.PlayerID, Format(.FGA / .G, "00.0"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "FGMPG" Then
                            If .G > 0 Then
                                lSort.Add(.PlayerID, Format(.FGM / .G, "00.0"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "3PAPG" Then
                            If .G > 0 Then
                                lSort.Add(.PlayerID, Format(.FG3PA / .G, "00.0"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "3PMPG" Then
                            If .G > 0 Then
                                lSort.Add(.PlayerID, Format(.FG3PM / .G, "00.0"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "FTAPG" Then
                            If .G > 0 Then
                                lSort.Add(.PlayerID, Format(.FTA / .G, "00.0"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "FTMPG" Then
                            If .G > 0 Then
                                lSort.Add(.PlayerID, Format(.FTM / .G, "00.0"))
                            Else
                                GoTo nextPlayer
                            End If
                        ElseIf sType = "EFFPG" Then
                            ' Efficiency is points, assists, rebounds, steals and blocks, minus
                            ' missed field goals, missed free throws and turnovers. Example: 20
                            ' points, 5 assists, 8 rebounds, 1 steal, 1 block, 8 of 16 FG, 4 of 5
                            ' FT and 3 turnovers give 35 - 8 - 1 - 3 = 23.
                            dBuild = .Points + .Assists + .DRebs + .ORebs + .Steals + .Blocks - (.FGA - .FGM) - (.FTA - .FTM) - .Turnovers
                            If .G > 0 Then
                                ' The key is efficiency per game, so 23 over one game gives
                                ' "23.0".
                                lSort.Add(.PlayerID, Format(dBuild / .G, "00.0"))
                            Else
                                GoTo nextPlayer
                            End If
                        End If
                    End With
                    ' Every GoTo nextPlayer jumps past this line. lTotal therefore rises only for
                    ' players whose key was added.
                    lTotal += 1
                End If
nextPlayer:
            End If

        Next
        ' Cleared after the pass, as at the end of the other helpers.
        DummyStatsList = Nothing

        ' Lets pending window messages be processed after the pass over every player and before
        ' the sort.
        System.Windows.Forms.Application.DoEvents()

        ' Sorts by key. The copy below then reads from the end of the list.
        lSort.Sort()

        ' Reads from the last sorted entry downward, so sPlayerList(1) gets the highest key and
        ' rank 1 is the top value.
        y = lSort.Count

        ' All 6000 slots are written. loadLeaders reads only 1 to lTotal.
        For x = 1 To 6000
            ' Each slot gets whatever lSort.Item returns for that position. loadLeaders uses slots
            ' 1 to lTotal as PlayerList and DummyStatsList keys.
            sPlayerList(x) = lSort.Item(y)
            y -= 1
        Next
    End Sub
    ''' <summary>
    ''' Finds the leader in each of the five card stats for the chosen league. Because the
    ''' comparison is strict, the earliest player in PlayerList order wins a tie. A slot stays 0
    ''' when no player has a value above zero, which empties that card.
    ''' </summary>
    Private Sub GetLeagueLeaders()
        Dim x As Integer
        ' True only when the player belongs to the league being searched.
        Dim iLeaguePlayer As Boolean


        ' The slots are reset so that a league with no qualifying players leaves its cards empty.
        For x = 1 To 5
            iLeaders(x) = 0
            dLeaders(x) = 0
        Next

        ' Only regular-season lists are used here, so the playoff choice never affects the cards.
        DummyStatsList = Nothing

        If iLgLeaders <> 2 Then
            DummyStatsList = CurrentStatsList
        Else
            DummyStatsList = DLeagueStatsList
        End If

        ' Every player is checked, with no position, games or percentage filters, unlike the
        ' ranked table.
        For x = 1 To PlayerList.Count
            iLeaguePlayer = False
            ' Only a TeamID above zero counts here.
            If PlayerList.Item(x).TeamID > 0 Then
                ' Same league split as SortPlayerLeaders: inactive players on teams 1–32 count in
                ' league 2, and teams above 64 count in league 3.
                If PlayerList.Item(x).TeamID <= 32 And PlayerList.Item(x).Inactive = False Then
                    If iLgLeaders = 1 Then
                        iLeaguePlayer = True
                    End If
                ElseIf PlayerList.Item(x).TeamID <= 64 Then
                    If iLgLeaders = 2 Then
                        iLeaguePlayer = True
                    End If
                ElseIf iLgLeaders = 3 Then
                    iLeaguePlayer = True
                End If
            End If
            If iLeaguePlayer = True Then
                ' Per-game values are read directly from the stored PPG, APG, RPG, BPG and SPG
                ' fields. Starting from 0, only values above zero can win a slot.
                If DummyStatsList.Item(x).PPG > dLeaders(1) Then
                    dLeaders(1) = DummyStatsList.Item(x).PPG
                    iLeaders(1) = x
                End If
                If DummyStatsList.Item(x).APG > dLeaders(2) Then
                    dLeaders(2) = DummyStatsList.Item(x).APG
                    iLeaders(2) = x
                End If
                If DummyStatsList.Item(x).RPG > dLeaders(3) Then
                    dLeaders(3) = DummyStatsList.Item(x).RPG
                    iLeaders(3) = x
                End If
                If DummyStatsList.Item(x).BPG > dLeaders(4) Then
                    dLeaders(4) = DummyStatsList.Item(x).BPG
                    iLeaders(4) = x
                End If
                If DummyStatsList.Item(x).SPG > dLeaders(5) Then
                    dLeaders(5) = DummyStatsList.Item(x).SPG
                    iLeaders(5) = x
                End If
            End If
        Next
        ' Cleared once the search is done.
        DummyStatsList = Nothing
    End Sub
    ''' <summary>
    ''' Team card leaders, per game over Wins + Losses. Teams with no decided game are skipped. For
    ''' example, 2300 points over 25 games give 92.0.
    ''' </summary>
    Private Sub GetTeamLeaders()
        Dim x As Integer
        Dim j As Integer
        Dim iGames As Integer
        Dim i As Integer

        ' The slots are reset so that a range without decided games leaves every card empty.
        For x = 1 To 5
            iLeaders(x) = 0
            dLeaders(x) = 0
        Next

        ' Team ID range for each league: league 1 runs from 1 to NumTeams, league 2 from 33 to 64,
        ' and league 3 from 65 to 136. loadLeaders uses the same ranges.
        If iLgLeaders = 1 Then
            i = 1
            j = League.NumTeams
        ElseIf iLgLeaders = 2 Then
            i = 33
            j = 64
        Else
            i = 65
            j = 136
        End If

        ' Teams are scanned in ID order. Because the comparisons are strict, the lowest ID wins a
        ' tie.
        For x = i To j
            ' Teams without a decided game are skipped before any division by their games.
            If TeamList.Item(x).Wins + TeamList.Item(x).Losses > 0 Then
                With TeamStatsList.Item(x)
                    iGames = TeamList.Item(x).Wins + TeamList.Item(x).Losses

                    ' Each of the five stats is compared as a per-game value, and the winning slot
                    ' keeps the team ID x.
                    If (.TeamPoints / iGames) > dLeaders(1) Then
                        dLeaders(1) = .TeamPoints / iGames
                        iLeaders(1) = x
                    End If
                    If (.TeamAssists / iGames) > dLeaders(2) Then
                        dLeaders(2) = .TeamAssists / iGames
                        iLeaders(2) = x
                    End If
                    ' Rebounds per game add defensive and offensive boards.
                    If ((.TeamDefRebounds + .TeamOffRebounds) / iGames) > dLeaders(3) Then
                        dLeaders(3) = (.TeamDefRebounds + .TeamOffRebounds) / iGames
                        iLeaders(3) = x
                    End If
                    If (.TeamBlocks / iGames) > dLeaders(4) Then
                        dLeaders(4) = .TeamBlocks / iGames
                        iLeaders(4) = x
                    End If
                    If (.TeamSteals / iGames) > dLeaders(5) Then
                        dLeaders(5) = .TeamSteals / iGames
                        iLeaders(5) = x
                    End If
                End With
            End If
        Next

        DummyStatsList = Nothing
    End Sub
End Class
