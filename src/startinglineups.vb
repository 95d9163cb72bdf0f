' Builds a pre-game starting lineups page for the away and home teams by assembling HTML strings
' and writing them into page elements through the ElectricUI WebUI. When the page finishes
' loading, OnLoadEnd fills the header, both wide logo banners and both team cards, taking team
' data from TeamList or SummerTeamList depending on GamePlayType. It then calls ShowStarters,
' which places each side's five depth-chart starters at fixed pixel positions with photo, jersey
' number, position, name and a stat line. Everything shown comes from shared module-level state
' (HomeTeamTemp, AwayTeamTemp, GamePlayType, League.GameDate and the team, player and stat lists),
' which must be set before the page loads. loadTipOff resets ExhibGame and moves on to the game
' screen when PlayType is "2D".
Imports ElectricUI

''' <summary>
''' Page handler for the lineup screen; it declares no fields, so every value it renders is read
''' from shared state at the moment OnLoadEnd runs.
''' </summary>
Public Class startinglineups
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' No setup is needed because the handler holds no state of its own.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Nothing is prepared before load; all rendering is deferred to OnLoadEnd.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)

    End Sub

    ''' <summary>
    ''' Nothing is done when the script context is created.
    ''' </summary>
    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub

    ''' <summary>
    ''' Fills the header, both logo banners and both team cards, then the starter rows. GamePlayType
    ''' 6 sends every team lookup to SummerTeamList and drops the win-loss line; any other value
    ''' reads names, logos and colors from TeamList. Away is always written before home, and the
    ''' single Team variable is reused, so each half reassigns Team and strBGColor before building
    ''' its markup.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim strHTML As String
        Dim strBGColor As String
        Dim Team As clsTeam

        ' Every play type except 6 takes this branch; type 6 is handled further down with
        ' SummerTeamList entries and no record line.
        If GamePlayType <> 6 Then
            ' Header reads "Away City Name @ Home City Name" with a 25-pixel-high logo on each
            ' end. The logo file name from GetLogoPath is appended to an unquoted src attribute,
            ' and unquoted HTML attribute values end at whitespace, so the name must contain no
            ' spaces.
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=25 src=disk://graphics/logos/" + TeamList(AwayTeamTemp).GetLogoPath() + "> " + TeamList(AwayTeamTemp).GetCityName + " " + TeamList(AwayTeamTemp).GetTeamName + " @ " + TeamList(HomeTeamTemp).GetCityName + " " + TeamList(HomeTeamTemp).GetTeamName + " <img style=vertical-align:middle height=25 src=disk://graphics/logos/" + TeamList(HomeTeamTemp).GetLogoPath() + ">")

            ' Team points at the away entry in TeamList; the name, logo, color and, from game date
            ' 120 on, the record are all read through it.
            Team = TeamList(AwayTeamTemp)
            ' PrimeColor holds an OLE color integer; FromOle turns it into a Color and ToHtml into
            ' a CSS color string used as the background of both away blocks. OLE order keeps red
            ' in the low byte, so the value 255 is pure red.
            strBGColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(Team.PrimeColor))

            ' strHTML is cleared before each fragment because each fragment replaces the content
            ' of a different element.
            strHTML = ""

            ' Wide banner: the team color shows beneath the gradient2.png overlay across a fixed
            ' 1650 by 260 pixel block.
            strHTML = strHTML & "<div style='background-color:" & strBGColor & "; background-image:url(app://html/images/startinglineups/gradient2.png); width:1650px; height:260px'>"

            ' The relatively positioned inner box anchors the absolutely positioned logo, which
            ' sits 24 pixels in and 10 pixels down at 240 by 240 pixels.
            strHTML = strHTML & "<div style='position:relative; width:240px; height:240px'>"
            strHTML = strHTML & "<img style='position:absolute; left:24px; top:10px; width:240px; height:240px' src=disk://graphics/logos/" + Team.GetLogoPath() + ">"
            strHTML = strHTML & "</div>"

            strHTML = strHTML & "</div>"

            ' Replaces the content of #visitorlineup; the type 6 branch writes the same four
            ' selectors, so both paths fill the same page elements.
            webui.html("#visitorlineup", strHTML + "", False)

            strHTML = ""

            ' Smaller 288 by 127 team card, using the same team color under gradient.png.
            strHTML = strHTML & "<div style='background-color:" & strBGColor & "; background-image:url(app://html/images/startinglineups/gradient.png); width:288px; height:127px'>"

            strHTML = strHTML & "<div class='center'>"
            ' The record source switches on the game date: at GameDate 119 the card shows
            ' SummerTeamList(AwayTeamTemp) wins and losses, at 120 it shows Team.Wins and
            ' Team.Losses. Names and color still come from TeamList in both cases.
            If League.GameDate < 120 Then
                ' UCase prints city and team name in capitals; the record appears in parentheses
                ' as wins-losses, e.g. (10-4).
                strHTML = strHTML & "<div style='text-align:center; margin-top:5px'><font style='color:white' size='6'>" + UCase(Team.GetCityName) + "</font><br><font style='color:white' size='6'><b>" + UCase(Team.GetTeamName) + "</b></font><br><font style='color:white' size='4'>(" & SummerTeamList(AwayTeamTemp).Wins & "-" & SummerTeamList(AwayTeamTemp).Losses & ")</font></div>"
            Else
                strHTML = strHTML & "<div style='text-align:center; margin-top:5px'><font style='color:white' size='6'>" + UCase(Team.GetCityName) + "</font><br><font style='color:white' size='6'><b>" + UCase(Team.GetTeamName) + "</b></font><br><font style='color:white' size='4'>(" & Team.Wins & "-" & Team.Losses & ")</font></div>"
            End If
            strHTML = strHTML & "</div>"

            strHTML = strHTML & "</div>"

            webui.html("#visitorteam", strHTML + "", False)

            ' Team is released here and reassigned below, so the home half reads only home data.
            Team = Nothing

            ' Home half repeats the away layout with HomeTeamTemp and writes to #homelineup and
            ' #hometeam.
            Team = TeamList(HomeTeamTemp)
            ' The home team's PrimeColor replaces the away color for both home blocks.
            strBGColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(Team.PrimeColor))

            strHTML = ""

            strHTML = strHTML & "<div style='background-color:" & strBGColor & "; background-image:url(app://html/images/startinglineups/gradient2.png); width:1650px; height:260px'>"

            strHTML = strHTML & "<div style='position:relative; width:240px; height:240px'>"
            strHTML = strHTML & "<img style='position:absolute; left:24px; top:10px; width:240px; height:240px' src=disk://graphics/logos/" + Team.GetLogoPath() + ">"
            strHTML = strHTML & "</div>"

            strHTML = strHTML & "</div>"

            webui.html("#homelineup", strHTML + "", False)

            strHTML = ""

            strHTML = strHTML & "<div style='background-color:" & strBGColor & "; background-image:url(app://html/images/startinglineups/gradient.png); width:288px; height:127px'>"

            strHTML = strHTML & "<div class='center'>"
            ' Same date rule as the away card: below 120 the record comes from
            ' SummerTeamList(HomeTeamTemp).
            If League.GameDate < 120 Then
                strHTML = strHTML & "<div style='text-align:center; margin-top:5px'><font style='color:white' size='6'>" + UCase(Team.GetCityName) + "</font><br><font style='color:white' size='6'><b>" + UCase(Team.GetTeamName) + "</b></font><br><font style='color:white' size='4'>(" & SummerTeamList(HomeTeamTemp).Wins & "-" & SummerTeamList(HomeTeamTemp).Losses & ")</font></div>"
            Else
                strHTML = strHTML & "<div style='text-align:center; margin-top:5px'><font style='color:white' size='6'>" + UCase(Team.GetCityName) + "</font><br><font style='color:white' size='6'><b>" + UCase(Team.GetTeamName) + "</b></font><br><font style='color:white' size='4'>(" & Team.Wins & "-" & Team.Losses & ")</font></div>"
            End If
            strHTML = strHTML & "</div>"

            strHTML = strHTML & "</div>"

            webui.html("#hometeam", strHTML + "", False)

            Team = Nothing
        Else
            ' Type 6: the header, including both logos, uses SummerTeamList with the same
            ' AwayTeamTemp and HomeTeamTemp indexes.
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=25 src=disk://graphics/logos/" + SummerTeamList(AwayTeamTemp).GetLogoPath() + "> " + SummerTeamList(AwayTeamTemp).GetCityName + " " + SummerTeamList(AwayTeamTemp).GetTeamName + " @ " + SummerTeamList(HomeTeamTemp).GetCityName + " " + SummerTeamList(HomeTeamTemp).GetTeamName + " <img style=vertical-align:middle height=25 src=disk://graphics/logos/" + SummerTeamList(HomeTeamTemp).GetLogoPath() + ">")

            ' The away entry now comes from SummerTeamList; the markup that follows matches the
            ' first branch apart from the missing record.
            Team = SummerTeamList(AwayTeamTemp)
            strBGColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(Team.PrimeColor))

            strHTML = ""

            strHTML = strHTML & "<div style='background-color:" & strBGColor & "; background-image:url(app://html/images/startinglineups/gradient2.png); width:1650px; height:260px'>"

            strHTML = strHTML & "<div style='position:relative; width:240px; height:240px'>"
            strHTML = strHTML & "<img style='position:absolute; left:24px; top:10px; width:240px; height:240px' src=disk://graphics/logos/" + Team.GetLogoPath() + ">"
            strHTML = strHTML & "</div>"

            strHTML = strHTML & "</div>"

            webui.html("#visitorlineup", strHTML + "", False)

            strHTML = ""

            strHTML = strHTML & "<div style='background-color:" & strBGColor & "; background-image:url(app://html/images/startinglineups/gradient.png); width:288px; height:127px'>"

            strHTML = strHTML & "<div class='center'>"
            ' No win-loss line in this branch; the card ends after the uppercase team name with a
            ' trailing line break.
            strHTML = strHTML & "<div style='text-align:center; margin-top:5px'><font style='color:white' size='6'>" + UCase(Team.GetCityName) + "</font><br><font style='color:white' size='6'><b>" + UCase(Team.GetTeamName) + "</b></font><br></div>"
            strHTML = strHTML & "</div>"

            strHTML = strHTML & "</div>"

            webui.html("#visitorteam", strHTML + "", False)

            Team = Nothing

            ' Home entry for type 6, also from SummerTeamList.
            Team = SummerTeamList(HomeTeamTemp)
            strBGColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(Team.PrimeColor))

            strHTML = ""

            strHTML = strHTML & "<div style='background-color:" & strBGColor & "; background-image:url(app://html/images/startinglineups/gradient2.png); width:1650px; height:260px'>"

            strHTML = strHTML & "<div style='position:relative; width:240px; height:240px'>"
            strHTML = strHTML & "<img style='position:absolute; left:24px; top:10px; width:240px; height:240px' src=disk://graphics/logos/" + Team.GetLogoPath() + ">"
            strHTML = strHTML & "</div>"

            strHTML = strHTML & "</div>"

            webui.html("#homelineup", strHTML + "", False)

            strHTML = ""

            strHTML = strHTML & "<div style='background-color:" & strBGColor & "; background-image:url(app://html/images/startinglineups/gradient.png); width:288px; height:127px'>"

            strHTML = strHTML & "<div class='center'>"
            ' Same record-free card as the away side.
            strHTML = strHTML & "<div style='text-align:center; margin-top:5px'><font style='color:white' size='6'>" + UCase(Team.GetCityName) + "</font><br><font style='color:white' size='6'><b>" + UCase(Team.GetTeamName) + "</b></font><br></div>"

            strHTML = strHTML & "</div>"

            strHTML = strHTML & "</div>"

            webui.html("#hometeam", strHTML + "", False)

            Team = Nothing
        End If

        ' Starters are drawn last, after both team cards. ShowStarters writes through g_webUI
        ' rather than the webui argument, so that global has to refer to this page for the rows to
        ' appear here.
        Call ShowStarters()
    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub

    ''' <summary>
    ''' cancel is left as passed in, so this page never blocks its own unload.
    ''' </summary>
    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    ''' <summary>
    ''' Returns the app-relative path of this page's full background image.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String
        Return "app://html/images/startinglineups/lineup.png"
    End Function

    ''' <summary>
    ''' Builds two rows of five starter tiles from depth-chart slots 1 to 5: visitors in the upper
    ''' row, home in the lower. The first branch, taken through game date 26 or for play type 6,
    ''' reads SummerTeamList depth charts and prints white jersey numbers. Otherwise TeamList depth
    ''' charts are used and the numbers take each team's SecondColor. Each row is collected in one
    ''' string and written with a single html call.
    ''' </summary>
    Private Sub ShowStarters()
        Dim x As Integer
        Dim strHTML As String
        Dim strPhoto As String
        Dim Player As clsPlayer
        Dim strColor As String

        ' Or evaluates both sides. GameDate 30 with GamePlayType 6 still takes this branch, while
        ' GameDate 30 with any other type goes to the TeamList branch.
        If League.GameDate <= 26 Or GamePlayType = 6 Then
            strHTML = ""
            For x = 1 To 5
                ' GetDepthChart(x) gives a PlayerList index. Slot x also picks the screen column,
                ' so slot 1 is the leftmost tile.
                Player = PlayerList(SummerTeamList(HomeTeamTemp).GetDepthChart(x))
                ' Players whose photo path starts with fac/ or equals default.png get a jersey
                ' image in the imgClothes layer. Substring(0, 4) needs a photo path at least four
                ' characters long. Or does not short-circuit, so both tests always run.
                If Player.GetPhoto.Substring(0, 4) = "fac/" Or Player.GetPhoto = "default.png" Then
                    If GamePlayType = 6 Then
                        ' In type 6 the jersey follows the player's own TeamID in TeamList, not
                        ' the SummerTeamList entry being shown.
                        strPhoto = "disk://graphics/players/jerseys/" & TeamList(Player.TeamID).GetLogoPath
                    Else
                        ' Otherwise the jersey uses the shown home team's logo path from
                        ' SummerTeamList.
                        strPhoto = "disk://graphics/players/jerseys/" & SummerTeamList(HomeTeamTemp).GetLogoPath
                    End If
                Else
                    ' With strPhoto Nothing, the & concatenation below treats it as an empty
                    ' string, so the clothes layer gets src=''.
                    strPhoto = Nothing
                End If
                ' Columns are 273 pixels apart, with photo left edges at 446, 719, 992, 1265 and
                ' 1538; slot 3 is 446 + 2 × 273 = 992. Photo tops in this home row sit at 705.
                If x = 1 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:705px; left:446px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 2 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:705px; left:719px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 3 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:705px; left:992px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 4 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:705px; left:1265px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 5 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:705px; left:1538px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                End If
                ' The parent box stacks the player photo (imgPhoto) and the jersey layer
                ' (imgClothes), and both images share the 260 by 190 size cap.
                strHTML = strHTML & "<div class='parent'>"
                strHTML = strHTML & "<div class='imgPhoto'>"
                strHTML = strHTML & "<image src='disk://graphics/players/" + Player.GetPhoto() + "' style='max-width:260px; max-height:190px;'>"
                strHTML = strHTML & "</div>"
                strHTML = strHTML & "<div class='imgClothes'>"
                strHTML = strHTML & "<image src='" & strPhoto & "' style='max-width:260px; max-height:190px;'>"
                strHTML = strHTML & "</div>"
                strHTML = strHTML & "</div>"
                strHTML = strHTML & "</div>"
                ' The jersey-number block sits 61 pixels above the photo (644 against 705) and 17
                ' pixels to its left, e.g. slot 1 at 429 against 446.
                If x = 1 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:644px; left:429px'>"
                ElseIf x = 2 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:644px; left:702px'>"
                ElseIf x = 3 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:644px; left:975px'>"
                ElseIf x = 4 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:644px; left:1248px'>"
                ElseIf x = 5 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:644px; left:1521px'>"
                End If
                ' The jersey number is printed large with ConvertShortPosition's result for
                ' Position beneath it, both in white in this branch.
                strHTML = strHTML & "<div style='text-align:center'><font style='color:white' size='9' family='League Spartan'><b>" & Player.JerseyNum & "</b></font><br><font style='color:white' size='6' family='League Spartan'>" & ConvertShortPosition(Player.Position) & "</font></div>"
                strHTML = strHTML & "</div>"
                ' The name and stat block starts at top 897, just below the photo's 190-pixel cap
                ' (705 + 190 = 895), and 19 pixels left of the photo column.
                If x = 1 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:897px; left:427px'>"
                ElseIf x = 2 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:897px; left:700px'>"
                ElseIf x = 3 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:897px; left:973px'>"
                ElseIf x = 4 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:897px; left:1246px'>"
                ElseIf x = 5 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:897px; left:1519px'>"
                End If
                ' Within this branch, GameDate up to 26 reads DLeagueStatsList; a later date,
                ' reachable only with type 6, reads CurrentStatsList. Format with "0.0" gives one
                ' decimal, so 7 prints as 7.0 and 12.36 as 12.4.
                If League.GameDate <= 26 Then
                    strHTML = strHTML & "<div style='text-align:center; margin-top:15px'><font style='color:white' size='5'>" + UCase(Player.GetFirstName) + "</font><br><font style='color:white' size='5'>" + UCase(Player.GetLastName) + "</font><br><br><font style='color:white' size='4'>" & Format(DLeagueStatsList(Player.PlayerID).PPG, "0.0") & " PPG / " & Format(DLeagueStatsList(Player.PlayerID).APG, "0.0") & " APG / " & Format(DLeagueStatsList(Player.PlayerID).RPG, "0.0") & " RPG</font></div>"
                Else
                    strHTML = strHTML & "<div style='text-align:center; margin-top:15px'><font style='color:white' size='5'>" + UCase(Player.GetFirstName) + "</font><br><font style='color:white' size='5'>" + UCase(Player.GetLastName) + "</font><br><br><font style='color:white' size='4'>" & Format(CurrentStatsList(Player.PlayerID).PPG, "0.0") & " PPG / " & Format(CurrentStatsList(Player.PlayerID).APG, "0.0") & " APG / " & Format(CurrentStatsList(Player.PlayerID).RPG, "0.0") & " RPG</font></div>"
                End If
                strHTML = strHTML & "</div>"
                Player = Nothing
            Next x

            ' All five home tiles are written in one call, replacing whatever #homeplayers held.
            Call g_webUI.html("#homeplayers", strHTML + "", False)

            ' The visitor row repeats the home loop with AwayTeamTemp. Only the vertical offsets
            ' differ, each 392 pixels higher: 313, 252 and 506 against 705, 644 and 897.
            strHTML = ""
            For x = 1 To 5
                ' Visitor starters come from the SummerTeamList depth chart for AwayTeamTemp, the
                ' same index the header used.
                Player = PlayerList(SummerTeamList(AwayTeamTemp).GetDepthChart(x))
                If Player.GetPhoto.Substring(0, 4) = "fac/" Or Player.GetPhoto = "default.png" Then
                    ' The same jersey rule applies: for type 6 it follows the player's TeamID,
                    ' otherwise the away team's SummerTeamList logo.
                    If GamePlayType = 6 Then
                        strPhoto = "disk://graphics/players/jerseys/" & TeamList(Player.TeamID).GetLogoPath
                    Else
                        strPhoto = "disk://graphics/players/jerseys/" & SummerTeamList(AwayTeamTemp).GetLogoPath
                    End If
                Else
                    strPhoto = Nothing
                End If
                If x = 1 Then
                    ' Visitor photos sit at top 313 with the same five column offsets as the home
                    ' row.
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:313px; left:446px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 2 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:313px; left:719px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 3 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:313px; left:992px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 4 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:313px; left:1265px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 5 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:313px; left:1538px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                End If
                strHTML = strHTML & "<div class='parent'>"
                strHTML = strHTML & "<div class='imgPhoto'>"
                strHTML = strHTML & "<image src='disk://graphics/players/" + Player.GetPhoto() + "' style='max-width:260px; max-height:190px;'>"
                strHTML = strHTML & "</div>"
                strHTML = strHTML & "<div class='imgClothes'>"
                strHTML = strHTML & "<image src='" & strPhoto & "' style='max-width:260px; max-height:190px;'>"
                strHTML = strHTML & "</div>"
                strHTML = strHTML & "</div>"
                strHTML = strHTML & "</div>"
                If x = 1 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:252px; left:429px'>"
                ElseIf x = 2 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:252px; left:702px'>"
                ElseIf x = 3 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:252px; left:975px'>"
                ElseIf x = 4 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:252px; left:1248px'>"
                ElseIf x = 5 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:252px; left:1521px'>"
                End If
                strHTML = strHTML & "<div style='text-align:center'><font style='color:white' size='9' family='League Spartan'><b>" & Player.JerseyNum & "</b></font><br><font style='color:white' size='6' family='League Spartan'>" & ConvertShortPosition(Player.Position) & "</font></div>"
                strHTML = strHTML & "</div>"
                If x = 1 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:506px; left:427px'>"
                ElseIf x = 2 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:506px; left:700px'>"
                ElseIf x = 3 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:506px; left:973px'>"
                ElseIf x = 4 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:506px; left:1246px'>"
                ElseIf x = 5 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:506px; left:1519px'>"
                End If
                ' Same date rule as the home row picks between DLeagueStatsList and
                ' CurrentStatsList.
                If League.GameDate <= 26 Then
                    strHTML = strHTML & "<div style='text-align:center; margin-top:15px'><font style='color:white' size='5'>" + UCase(Player.GetFirstName) + "</font><br><font style='color:white' size='5'>" + UCase(Player.GetLastName) + "</font><br><br><font style='color:white' size='4'>" & Format(DLeagueStatsList(Player.PlayerID).PPG, "0.0") & " PPG / " & Format(DLeagueStatsList(Player.PlayerID).APG, "0.0") & " APG / " & Format(DLeagueStatsList(Player.PlayerID).RPG, "0.0") & " RPG</font></div>"
                Else
                    strHTML = strHTML & "<div style='text-align:center; margin-top:15px'><font style='color:white' size='5'>" + UCase(Player.GetFirstName) + "</font><br><font style='color:white' size='5'>" + UCase(Player.GetLastName) + "</font><br><br><font style='color:white' size='4'>" & Format(CurrentStatsList(Player.PlayerID).PPG, "0.0") & " PPG / " & Format(CurrentStatsList(Player.PlayerID).APG, "0.0") & " APG / " & Format(CurrentStatsList(Player.PlayerID).RPG, "0.0") & " RPG</font></div>"
                End If
                strHTML = strHTML & "</div>"
                Player = Nothing
            Next x

            ' Writes the upper, visitor row in one call.
            Call g_webUI.html("#visitorplayers", strHTML + "", False)
        Else
            ' TeamList branch: game date 27 or later with any play type other than 6.
            strHTML = ""
            ' SecondColor is converted the same way as PrimeColor and tints the home row's jersey
            ' numbers.
            strColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(HomeTeamTemp).SecondColor))
            For x = 1 To 5
                ' Depth charts here come from TeamList instead of SummerTeamList.
                Player = PlayerList(TeamList(HomeTeamTemp).GetDepthChart(x))
                ' The jersey overlay always uses the home team's own logo path in this branch.
                If Player.GetPhoto.Substring(0, 4) = "fac/" Or Player.GetPhoto = "default.png" Then
                    strPhoto = "disk://graphics/players/jerseys/" & TeamList(HomeTeamTemp).GetLogoPath
                Else
                    strPhoto = Nothing
                End If
                If x = 1 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:705px; left:446px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 2 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:705px; left:719px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 3 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:705px; left:992px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 4 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:705px; left:1265px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 5 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:705px; left:1538px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                End If
                strHTML = strHTML & "<div class='parent'>"
                strHTML = strHTML & "<div class='imgPhoto'>"
                strHTML = strHTML & "<image src='disk://graphics/players/" + Player.GetPhoto() + "' style='max-width:260px; max-height:190px;'>"
                strHTML = strHTML & "</div>"
                strHTML = strHTML & "<div class='imgClothes'>"
                strHTML = strHTML & "<image src='" & strPhoto & "' style='max-width:260px; max-height:190px;'>"
                strHTML = strHTML & "</div>"
                strHTML = strHTML & "</div>"
                strHTML = strHTML & "</div>"
                If x = 1 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:644px; left:429px'>"
                ElseIf x = 2 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:644px; left:702px'>"
                ElseIf x = 3 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:644px; left:975px'>"
                ElseIf x = 4 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:644px; left:1248px'>"
                ElseIf x = 5 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:644px; left:1521px'>"
                End If
                ' Only the jersey number takes strColor; the position label below it stays white.
                strHTML = strHTML & "<div style='text-align:center'><font style='color:" & strColor & "' size='9' family='League Spartan'><b>" & Player.JerseyNum & "</b></font><br><font style='color:white' size='6' family='League Spartan'>" & ConvertShortPosition(Player.Position) & "</font></div>"
                strHTML = strHTML & "</div>"
                If x = 1 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:897px; left:427px'>"
                ElseIf x = 2 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:897px; left:700px'>"
                ElseIf x = 3 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:897px; left:973px'>"
                ElseIf x = 4 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:897px; left:1246px'>"
                ElseIf x = 5 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:897px; left:1519px'>"
                End If
                ' The stat source here is chosen by team index rather than date. Indexes up to 32
                ' or above 64 read CurrentStatsList, and 33 through 64 read DLeagueStatsList;
                ' HomeTeamTemp 40 shows DLeagueStatsList, while 12 or 70 shows CurrentStatsList.
                If HomeTeamTemp <= 32 Or HomeTeamTemp > 64 Then
                    strHTML = strHTML & "<div style='text-align:center; margin-top:15px'><font style='color:white' size='5'>" + UCase(Player.GetFirstName) + "</font><br><font style='color:white' size='5'>" + UCase(Player.GetLastName) + "</font><br><br><font style='color:white' size='4'>" & Format(CurrentStatsList(Player.PlayerID).PPG, "0.0") & " PPG / " & Format(CurrentStatsList(Player.PlayerID).APG, "0.0") & " APG / " & Format(CurrentStatsList(Player.PlayerID).RPG, "0.0") & " RPG</font></div>"
                Else
                    strHTML = strHTML & "<div style='text-align:center; margin-top:15px'><font style='color:white' size='5'>" + UCase(Player.GetFirstName) + "</font><br><font style='color:white' size='5'>" + UCase(Player.GetLastName) + "</font><br><br><font style='color:white' size='4'>" & Format(DLeagueStatsList(Player.PlayerID).PPG, "0.0") & " PPG / " & Format(DLeagueStatsList(Player.PlayerID).APG, "0.0") & " APG / " & Format(DLeagueStatsList(Player.PlayerID).RPG, "0.0") & " RPG</font></div>"
                End If
                strHTML = strHTML & "</div>"
                Player = Nothing
            Next x

            Call g_webUI.html("#homeplayers", strHTML + "", False)

            strHTML = ""
            ' The visitor row's jersey numbers use the away team's SecondColor.
            strColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(AwayTeamTemp).SecondColor))
            For x = 1 To 5
                ' Visitor starters come from the TeamList depth chart for AwayTeamTemp.
                Player = PlayerList(TeamList(AwayTeamTemp).GetDepthChart(x))
                If Player.GetPhoto.Substring(0, 4) = "fac/" Or Player.GetPhoto = "default.png" Then
                    strPhoto = "disk://graphics/players/jerseys/" & TeamList(AwayTeamTemp).GetLogoPath
                Else
                    strPhoto = Nothing
                End If
                If x = 1 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:313px; left:446px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 2 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:313px; left:719px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 3 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:313px; left:992px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 4 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:313px; left:1265px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf x = 5 Then
                    strHTML = strHTML & "<div class='image' style='position:fixed; top:313px; left:1538px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                End If
                strHTML = strHTML & "<div class='parent'>"
                strHTML = strHTML & "<div class='imgPhoto'>"
                strHTML = strHTML & "<image src='disk://graphics/players/" + Player.GetPhoto() + "' style='max-width:260px; max-height:190px;'>"
                strHTML = strHTML & "</div>"
                strHTML = strHTML & "<div class='imgClothes'>"
                strHTML = strHTML & "<image src='" & strPhoto & "' style='max-width:260px; max-height:190px;'>"
                strHTML = strHTML & "</div>"
                strHTML = strHTML & "</div>"
                strHTML = strHTML & "</div>"
                If x = 1 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:252px; left:429px'>"
                ElseIf x = 2 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:252px; left:702px'>"
                ElseIf x = 3 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:252px; left:975px'>"
                ElseIf x = 4 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:252px; left:1248px'>"
                ElseIf x = 5 Then
                    strHTML = strHTML & "<div style='position:fixed; width:100px; top:252px; left:1521px'>"
                End If
                strHTML = strHTML & "<div style='text-align:center'><font style='color:" & strColor & "' size='9' family='League Spartan'><b>" & Player.JerseyNum & "</b></font><br><font style='color:white' size='6' family='League Spartan'>" & ConvertShortPosition(Player.Position) & "</font></div>"
                strHTML = strHTML & "</div>"
                If x = 1 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:506px; left:427px'>"
                ElseIf x = 2 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:506px; left:700px'>"
                ElseIf x = 3 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:506px; left:973px'>"
                ElseIf x = 4 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:506px; left:1246px'>"
                ElseIf x = 5 Then
                    strHTML = strHTML & "<div style='position:fixed; width:270px; top:506px; left:1519px'>"
                End If
                ' The same index rule is applied separately to the away team, so the two rows can
                ' use different lists, e.g. home 5 reads CurrentStatsList while away 40 reads
                ' DLeagueStatsList.
                If AwayTeamTemp <= 32 Or AwayTeamTemp > 64 Then
                    strHTML = strHTML & "<div style='text-align:center; margin-top:15px'><font style='color:white' size='5'>" + UCase(Player.GetFirstName) + "</font><br><font style='color:white' size='5'>" + UCase(Player.GetLastName) + "</font><br><br><font style='color:white' size='4'>" & Format(CurrentStatsList(Player.PlayerID).PPG, "0.0") & " PPG / " & Format(CurrentStatsList(Player.PlayerID).APG, "0.0") & " APG / " & Format(CurrentStatsList(Player.PlayerID).RPG, "0.0") & " RPG</font></div>"
                Else
                    strHTML = strHTML & "<div style='text-align:center; margin-top:15px'><font style='color:white' size='5'>" + UCase(Player.GetFirstName) + "</font><br><font style='color:white' size='5'>" + UCase(Player.GetLastName) + "</font><br><br><font style='color:white' size='4'>" & Format(DLeagueStatsList(Player.PlayerID).PPG, "0.0") & " PPG / " & Format(DLeagueStatsList(Player.PlayerID).APG, "0.0") & " APG / " & Format(DLeagueStatsList(Player.PlayerID).RPG, "0.0") & " RPG</font></div>"
                End If
                strHTML = strHTML & "</div>"
                Player = Nothing
            Next x

            ' Writes the visitor row, completing the page.
            Call g_webUI.html("#visitorplayers", strHTML + "", False)
        End If
    End Sub

    ''' <summary>
    ''' Clears ExhibGame, then with PlayType "2D" sends the window to gamescreen.html. "GC" and any
    ''' other PlayType leave the page where it is. With no As clause the return type is Object, and
    ''' the function returns Nothing.
    ''' </summary>
    Public Function loadTipOff(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)

        'set bool to exhib game
        ExhibGame = False

        ' The "GC" branch is empty, so that play type only gets the ExhibGame reset.
        If PlayType = "2D" Then
            'go to game screen
            webui.GoToPage("gamescreen.html", True)
        ElseIf PlayType = "GC" Then

        End If

        ' Assigning to the function name sets its return value, so callers always receive Nothing.
        loadTipOff = Nothing

    End Function

End Class
