' Drives the player search page. When loading starts, it marks Search as the active form. When
' loading ends, it fills the title bar with the loaded league's name (and logo), sets today's date
' on the right and builds the league dropdown. The page script then calls loadPageItems to learn
' which league is loaded, and loadSearch to get the filtered player table as HTML. The dropdown,
' loadPageItems and loadSearch all use the same league codes (0 to 3). All player, team and league
' data comes from shared state in ModGlobals.
Imports System
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.Text
Imports ElectricUI

Public Class search
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As NameValueCollection)

        ' Stored in shared global state, so code outside this page can see that the search form is
        ' the active one.
        ModGlobals.sActiveForm = "Search"
    End Sub
    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As NameValueCollection)

        Dim sLName As String = ModGlobals.League.GetLeagueName(ModGlobals.League.LeagueLoaded)
        ' The logo file is checked on disk before it is used. If the file is missing, only the
        ' league name is shown, so no broken image appears in the title bar.
        If ModGlobals.fileExists(ModGlobals.League.GetLogoPath & ModGlobals.League.GetLeagueLogoPath(ModGlobals.League.LeagueLoaded)) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & ModGlobals.League.GetLeagueLogoPath(ModGlobals.League.LeagueLoaded) & "> " & sLName)
        Else
            webui.setCenterWindowRegion(sLName)
        End If
        Dim sToday As String = ModGlobals.GetToday()
        webui.setRightWindowRegion(sToday)
        ' Replaces the dropdown's contents with the item divs from getLeagues. Each item's
        ' data-value is the league code that the page later sends back to loadSearch.
        webui.html("#ddselectleague", getLeagues(), False)
    End Sub
    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub
    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub
    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Builds the league choices as HTML and returns them as a string. Value 0 means free agents
    ''' only, and 1 and 2 are the first two leagues. The item with value 3 is added only when
    ''' IgnoreForeign is False. These values must match the TeamID ranges tested in loadSearch.
    ''' </summary>
    Private Function getLeagues()

        Dim sb As New StringBuilder
        sb.Append("<div Class='item' data-value='0'><i class='dollar sign icon'></i>Free Agents Only</div>")
        sb.Append("<div Class='item' data-value='1'><image src='disk://graphics/logos/" & ModGlobals.League.GetLeagueLogoPath(1) & "'> " & ModGlobals.League.GetLeagueName(1) & "</div>")
        sb.Append("<div Class='item' data-value='2'><image src='disk://graphics/logos/" & ModGlobals.League.GetLeagueLogoPath(2) & "'> " & ModGlobals.League.GetLeagueName(2) & "</div>")
        If ModGlobals.League.IgnoreForeign = False Then
            sb.Append("<div Class='item' data-value='3'><image src='disk://graphics/logos/" & ModGlobals.League.GetLeagueLogoPath(3) & "'> " & ModGlobals.League.GetLeagueName(3) & "</div>")
        End If
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Gives the page the loaded league's number under the key league. The number uses the same
    ''' codes as the dropdown's data-value attributes.
    ''' </summary>
    Public Function loadPageItems(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)

        Dim ResultObj As New Dictionary(Of String, Object)
        ResultObj.Add("league", ModGlobals.League.LeagueLoaded)
        Return ResultObj
    End Function
    Public Function loadSearch(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim sb As New StringBuilder
        Dim iLeague As Integer = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "league", Nothing)
        ' The array has slots 0 to 5, but only slots 1 to 5 are filled from pos1 to pos5. A player
        ' whose Position is 0 always fails the position filter. A Position above 5 would fall
        ' outside the array.
        Dim bPosition(5) As Boolean
        bPosition(1) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "pos1", Nothing)
        bPosition(2) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "pos2", Nothing)
        bPosition(3) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "pos3", Nothing)
        bPosition(4) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "pos4", Nothing)
        bPosition(5) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "pos5", Nothing)
        ' There are 22 header columns. Each row built below must output the same number of cells,
        ' in this same order, or the table columns will not line up.
        sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>TEAM</th><th>AGE</th><th>EXP</th><th>HT</th><th>FGI</th><th>FGJ</th><th>SCR</th><th>PAS</th><th>HDL</th><th>ORB</th><th>DRB</th><th>DEF</th><th>BLK</th><th>STL</th><th>DRFL</th><th>DI</th><th>IQ</th><th>OVR</th><th>FAYR</th><th><i class='cubes icon'></i></th></tr></thead>")
        sb.Append("<tbody>")

        ' PlayerList is read by index from 1 to Count, so its items are taken as numbered from 1.
        For i = 1 To ModGlobals.PlayerList.Count()
            Dim bKeep As Boolean = True
            With ModGlobals.PlayerList.Item(i)
                ' The league code is turned into a TeamID range. Code 1 keeps TeamID 32 and below,
                ' which includes unsigned players with TeamID 0. Code 2 keeps 33 to 64, code 3
                ' keeps anything above 64, and code 0 keeps only TeamID 0 or below. For example,
                ' TeamID 40 is kept for code 2 and dropped for codes 1, 3 and 0. Any other code
                ' keeps every player.
                If iLeague = 1 And .TeamID > 32 Then
                    bKeep = False
                ElseIf iLeague = 2 And (.TeamID <= 32 Or .TeamID > 64) Then
                    bKeep = False
                ElseIf iLeague = 3 And .TeamID <= 64 Then
                    bKeep = False
                ElseIf iLeague = 0 And .TeamID > 0 Then
                    bKeep = False
                End If
                ' The position filter is applied on top of the league filter. A player must pass
                ' both to be listed.
                If bPosition(.Position) = False Then
                    bKeep = False
                End If
                Dim iRating As Integer = ModGlobals.GetRating(.PlayerID)
                Dim sStars As String = ModGlobals.GetRatingTinyStarCode(iRating)
                Dim sTrade As String
                If .TradeBlock = True Then
                    sTrade = "<i class='cubes icon'></i>"
                Else
                    sTrade = ""
                End If
                If bKeep = True Then


                    Dim sTeam As String
                    ' TeamIDs 1 to 136 are named from TeamList, and 500 is shown as Draft Pool.
                    ' Every other value, such as 0, shows as Free Agent.
                    If .TeamID > 0 And .TeamID <= 136 Then
                        sTeam = ModGlobals.TeamList.Item(.TeamID).GetTeamName
                    ElseIf .TeamID = 500 Then
                        sTeam = "Draft Pool"
                    Else
                        sTeam = "Free Agent"
                    End If
                    Dim sfa As String
                    ' If GetContractYear(2) is not positive, a green dollar icon is shown in the
                    ' FAYR column. Otherwise that cell is empty.
                    If .GetContractYear(2) > 0 Then
                        sfa = ""
                    Else
                        sfa = "<i class='dollar sign green icon'></i>"
                    End If
                    ' The data-sort attributes give numeric sort keys for columns whose visible
                    ' text does not sort well: the converted position, the display height and the
                    ' star icons (the raw rating). In the EXP cell, + binds tighter than &, so
                    ' GetExperience(1) and GetExperience(2) are added as numbers before the text
                    ' is joined.
                    sb.Append("<tr><td data-sort=" & .Position & ">" & ModGlobals.ConvertPosition(.Position) & "</td><td><a playerID=" & .PlayerID & " class='player-link'> " & .GetFirstName & " " & .GetLastName & "</a></td><td>" & sTeam & "</td><td>" & .Age & "</td><td>" & .GetExperience(1) + .GetExperience(2) & "</td>" &
                              "<td data-sort=" & .Height & "> " & .GetDisplayHeight & "</td>" &
                              "<td>" & ModGlobals.DisplayFGRating(.PlayerID, "I") & "</td>" &
                              "<td> " & ModGlobals.DisplayFGRating(.PlayerID, "O") & "</td>" &
                              "<td>" & .GetScoring(3) & "</td>" &
                              "<td>" & .GetPassing(3) & "</td>" &
                              "<td>" & .GetHandling(3) & "</td>" &
                              "<td>" & .GetOReb(3) & "</td>" &
                              "<td>" & .GetDReb(3) & "</td>" &
                              "<td>" & .GetDefender(3) & "</td>" &
                              "<td>" & .GetBlock(3) & "</td>" &
                              "<td>" & .GetSteal(3) & "</td>" &
                              "<td>" & .GetDrawFoul(3) & "</td>" &
                              "<td>" & .GetDiscipline(3) & "</td>" &
                              "<td>" & .GetBballIQ(3) & "</td>" &
                              "<td data-sort=" & iRating & ">" & sStars & "</td>" &
                              "<td>" & sfa & "</td>" &
                              "<td>" & sTrade & "</td></tr>")
                End If
            End With

        Next
        sb.Append("</tbody>")
        Return sb.ToString

    End Function


End Class
