' Renders one game's box score page into the WebUI and serves the data behind its chart and
' game-log actions. OnShowFromLink stores the chosen game id in g_SelectedBox. OnLoadEnd then
' finds that game in ScheduleList, records its position in gameLoc1 and gameLoc2, and writes HTML
' for the score banner, player-of-the-game box, info line and four player tables into page
' elements by selector. returnCharts and loadGameLog read fields that OnLoadEnd set, so they give
' correct results only after OnLoadEnd has run for the same game. Schedule entries whose Home
' value is 500 or more take an All-Star path, which reads teams from SummerTeamList with an offset
' of 468 instead of from TeamList.
Imports System.IO
Imports ElectricUI

''' <summary>
''' Page handler for the box score view. It implements ICustomPageBackground so the page supplies
''' its own background image through GetBackgroundURL.
''' </summary>
Public Class boxscore
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Outer ScheduleList index found by OnLoadEnd's search. returnCharts reuses it instead of
    ''' searching again.
    ''' </summary>
    Private gameLoc1 As Integer
    ''' <summary>
    ''' Position of the game inside the ScheduleList entry at gameLoc1; always used together with
    ''' gameLoc1.
    ''' </summary>
    Private gameLoc2 As Integer
    ''' <summary>
    ''' HTML color strings for the visitor's and home team's primary colors, used as backgrounds for
    ''' the banner columns.
    ''' </summary>
    Private sColorA As String
    Private sColorH As String
    ''' <summary>
    ''' Color of the player of the game's team, used as the background of the stat labels in that
    ''' box.
    ''' </summary>
    Private sColorPOG As String
    ''' <summary>
    ''' True when the game's Home value is 500 or more. It decides whether lineup matching adds 468
    ''' to each player's TeamID.
    ''' </summary>
    Private bAllStar As Boolean
    ''' <summary>
    ''' Full path of this game's HTML log. OnLoadEnd builds it whether or not the file exists, and
    ''' loadGameLog opens it later.
    ''' </summary>
    Private sGameLog As String

    ''' <summary>
    ''' Only sets shared flags before the page content exists; all markup is produced in OnLoadEnd.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)

        'Track the Active Form
        sActiveForm = "BoxScore"

        'Don't use +/- to sort the player stats so toggling columns works
        UseCardOrder = False

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

    End Sub

    ''' <summary>
    ''' Stores the game identifier from the link's boxscoreID parameter. OnLoadEnd reads
    ''' g_SelectedBox to choose the game and also uses it as the key into each player's game stats.
    ''' CStr converts the boxed dictionary value.
    ''' </summary>
    Public Sub OnShowFromLink(webui As WebUI, activePageHandler As IPageHandler, queryStringParams As Dictionary(Of String, Object))
        g_SelectedBox = CStr(queryStringParams("boxscoreID"))
    End Sub

    ''' <summary>
    ''' Builds the whole page in one pass. It finds the game, renders the banner, player-of-the-game
    ''' box and info line from the schedule entry, then scans every player for stats of this game.
    ''' It sorts those players into home and visitor lineups and renders starter and bench tables
    ''' with team totals. The steps must stay in this order because later ones depend on gameLoc1,
    ''' gameLoc2 and bAllStar, which the earlier ones set.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)

        Dim myDate As String
        Dim myDate2 As String
        Dim sText As String
        Dim g_i As Integer
        Dim str As String
        Dim iPOG As Integer

        'Assign the location in the array
        Dim StartingLineup1(15) As Integer
        ' Indexes run 0 to 15, but only 1 to 15 are used. Slots 1 to 5 hold the PlayerList index
        ' of each starter and slots 6 to 15 hold bench players. Array 1 belongs to the home team
        ' and array 2 to the visitor.
        Dim StartingLineup2(15) As Integer
        ' Minutes for bench slots only, used as the sort key. Empty slots keep -1, so they sort
        ' after any bench player with zero or more minutes.
        Dim startingMinutes1(15) As Integer
        Dim startingMinutes2(15) As Integer
        ' Next free bench slot for each team; both counters start at 6.
        Dim count1 As Integer
        Dim count2 As Integer
        Dim g_j As Integer = 1
        Dim g_ii As Integer
        Dim foundbox As Boolean
        Dim tempint As Integer
        Dim sLogo As String
        Dim sPosition As String
        Dim sPlayerName As String
        Dim sPlusMinus As String
        ' Home team running totals. They are never reset, so they start at zero from their
        ' declaration and sum every home row that adds its stats.
        Dim FGM As Integer, FGA As Integer, FG3PM As Integer, FG3PA As Integer, FTM As Integer, FTA As Integer, OReb As Integer, DReb As Integer, Ast As Integer, Fouls As Integer, Steals As Integer, Blocks As Integer, TOS As Integer, Points As Integer
        ' Visitor running totals, built the same way from the visitor rows.
        Dim vFGM As Integer, vFGA As Integer, vFG3PM As Integer, vFG3PA As Integer, vFTM As Integer, vFTA As Integer, vOReb As Integer, vDReb As Integer, vAst As Integer, vFouls As Integer, vSteals As Integer, vBlocks As Integer, vTOS As Integer, vPoints As Integer
        Dim sFG As String, sFG3 As String, sFT As String
        Dim ot2 As String
        Dim ot1 As String
        Dim quarter As Integer
        Dim logopath As String
        Dim aChartLoc As Boolean

        'Find the location of the game for retrieval later
        For g_j = 1 To 365
            ' Scans outer indexes 1 to 365 and every game inside each for a GameNo equal to
            ' g_SelectedBox. On a match, both loop counters are pushed to their upper bounds so
            ' both loops end after this pass. If nothing matches, gameLoc1 and gameLoc2 keep
            ' whatever values they held from an earlier load of this handler.
            For g_ii = 1 To ScheduleList.Item(g_j).Count
                If ScheduleList.Item(g_j).Item(g_ii).GameNo = g_SelectedBox Then
                    gameLoc1 = g_j
                    gameLoc2 = g_ii
                    g_ii = ScheduleList.Item(g_j).Count
                    g_j = 365
                End If
            Next g_ii
        Next g_j

        'Load the team information from the schedule file
        With ScheduleList.Item(gameLoc1).Item(gameLoc2)

            ' ConvertFullDate takes the outer index gameLoc1, not a date value. The matchup text
            ' is appended below to form the center status text.
            myDate = ConvertFullDate(gameLoc1)

            ' A Home value below 500 means a regular game whose Visitor and Home index TeamList
            ' directly.
            If .Home < 500 Then
                bAllStar = False
                ' Produces text of the form date - visitor city @ home city.
                myDate = myDate & " - " & TeamList.Item(.Visitor).GetCityName & " @ " & TeamList.Item(.Home).GetCityName

                'Pass in the Team information
                webui.html("#awayteam", "<img src=disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath & " width=20px height=20px><b> " & _
                    TeamList.Item(.Visitor).GetCityName() & " " & TeamList.Item(.Visitor).GetTeamName() & "</b>")
                webui.html("#hometeam", "<img src=disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath & " width=20px height=20px><b> " & _
                    TeamList.Item(.Home).GetCityName() & " " & TeamList.Item(.Home).GetTeamName() & "</b>")

                ' PrimeColor is an OLE color value. FromOle turns it into a Color, and ToHtml
                ' turns that into text usable in a CSS background-color, either a hex code or a
                ' known color name.
                sColorA = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(.Visitor).PrimeColor))
                sColorH = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(.Home).PrimeColor))

            Else
                ' All-Star path: Visitor and Home are reduced by 468 before indexing
                ' SummerTeamList, so a Visitor value of 470 reads SummerTeamList item 2.
                bAllStar = True
                myDate = myDate & " - " & "All Star Game"

                'Pass in the All Star Team information
                webui.html("#awayteam", "<img src=disk://graphics/logos/" & SummerTeamList.Item(.Visitor - 468).GetLogoPath & " width=20px height=20px><b> " & _
                    SummerTeamList.Item(.Visitor - 468).GetCityName() & " " & SummerTeamList.Item(.Visitor - 468).GetTeamName() & "</b>")
                webui.html("#hometeam", "<img src=disk://graphics/logos/" & SummerTeamList.Item(.Home - 468).GetLogoPath & " width=20px height=20px><b> " & _
                    SummerTeamList.Item(.Home - 468).GetCityName() & " " & SummerTeamList.Item(.Home - 468).GetTeamName() & "</b>")

                sColorA = ColorTranslator.ToHtml(ColorTranslator.FromOle(SummerTeamList.Item(CInt(.Visitor - 468)).PrimeColor))
                sColorH = ColorTranslator.ToHtml(ColorTranslator.FromOle(SummerTeamList.Item(CInt(.Home - 468)).PrimeColor))

            End If

            'Create the bottom right status box
            webui.setCenterWindowRegion(myDate)
            ' The right status region shows the current date from GetToday, while the center shows
            ' this game's date and matchup.
            myDate2 = GetToday()
            webui.setRightWindowRegion(myDate2)

            'Load the variables
            'Check for OT quarters
            If .VisitorQOT = 0 Then
                ' OT cells show '-' when no overtime total is stored.
                ot1 = "-"
            Else
                ' Quarter fields hold cumulative scores, so overtime points are the OT total minus
                ' the fourth-quarter total. A visitor with 98 after Q4 and 106 after OT shows 8.
                ' The integer result is converted to text when assigned to the string.
                ot1 = .VisitorQOT - .VisitorQ4
            End If

            ' The same rule applies to the home team's OT cell.
            If .HomeQOT = 0 Then
                ot2 = "-"
            Else
                ot2 = .HomeQOT - .HomeQ4
            End If

            'Pack everything into the score banner
            sText = ""

            'Look for the chart file
            aChartLoc = False
            ' The same Home test chooses the banner layout. Each branch computes the log path
            ' first, so aChartLoc is known before the label is written.
            If .Home < 500 Then
                ' The log path is built from the save name, ConvertLogDate of the outer index and
                ' both team abbreviations, visitor first. It is stored in sGameLog for loadGameLog
                ' even when the file is missing.
                sGameLog = My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\gamelogs\" & ConvertLogDate(gameLoc1) & "_" & TeamList.Item(.Visitor).GetTeamAbbrev() & "_" & TeamList.Item(.Home).GetTeamAbbrev() & ".html"
                ' aChartLoc only decides whether the banner offers the View Game Log text.
                If fileExists(sGameLog) Then
                    aChartLoc = True
                End If
                ' Visitor logo column: a 300 by 132 pixel clipping box holds the logo shifted up
                ' 84 pixels, so only a horizontal band of the image shows over the team color.
                sText = sText & "<div class='ui column' style='width:300px; background-color:" & sColorA & "; padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
                sText = sText & "<div style='overflow:hidden; position:relative; width:300px; height:132px'>"
                sText = sText & "<img style='position:absolute; left:0px; top:-84px' src=disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath & ">"
                sText = sText & "</div>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' style='width:340px; background-color:" & sColorA & "'>"
                ' Visitor name and final score align right, toward the center scoreboard. The home
                ' column mirrors this with left alignment.
                sText = sText & "<div align='right'><font size='5' color='white'>" & TeamList.Item(.Visitor).GetCityName() & " " & TeamList.Item(.Visitor).GetTeamName() & "</font><br><br>" & _
                    "<font size='10' color='white' face='League Spartan'>" & .VisitorScore & "</font></div>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' style='width:440px'>"
                sText = sText & "<div class='ui column' style='color:white' align='center'>"
                ' Only when the log file exists does the label get the id viewgamelog and the
                ' underlined link text; otherwise its id is empty.
                If aChartLoc Then
                    sText = sText & "<label id='viewgamelog'>Final Score &nbsp;&nbsp; - &nbsp;&nbsp; <u>View Game Log</u></label>"
                Else
                    sText = sText & "<label id= ''>Final Score</label>"
                End If
                sText = sText & "</div>"
                ' Nine-column scoreboard: an empty spacer, the abbreviation column, four quarter
                ' columns, OT, final and another spacer. Each cell stacks a header, the visitor
                ' value and the home value, separated by line breaks.
                sText = sText & "<div class='ui nine column grid' style='padding-top:20px; color:white'>"
                sText = sText & "<div class='ui column'>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column'>"
                sText = sText & "<font size='2' face='League Spartan'> <br>" & UCase(TeamList.Item(.Visitor).GetTeamAbbrev()) & "<br>" & UCase(TeamList.Item(.Home).GetTeamAbbrev()) & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' align='center'>"
                sText = sText & "<font size='2' face='League Spartan'>1<br>" & .VisitorQ1 & "<br>" & .HomeQ1 & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' align='center'>"
                ' Quarter points are differences of cumulative totals. Subtraction binds tighter
                ' than &, so each number is computed before it is concatenated. A Q1 of 25 and a
                ' Q2 of 51 show 26 for the second quarter.
                sText = sText & "<font size='2' face='League Spartan'>2<br>" & .VisitorQ2 - .VisitorQ1 & "<br>" & .HomeQ2 - .HomeQ1 & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' align='center'>"
                sText = sText & "<font size='2' face='League Spartan'>3<br>" & .VisitorQ3 - .VisitorQ2 & "<br>" & .HomeQ3 - .HomeQ2 & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' align='center'>"
                sText = sText & "<font size='2' face='League Spartan'>4<br>" & .VisitorQ4 - .VisitorQ3 & "<br>" & .HomeQ4 - .HomeQ3 & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' align='center'>"
                sText = sText & "<font size='2' face='League Spartan'>OT<br>" & ot1 & "<br>" & ot2 & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' align='center'>"
                sText = sText & "<font size='2' face='League Spartan'>F<br>" & .VisitorScore & "<br>" & .HomeScore & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column'>"
                sText = sText & "</div>"
                sText = sText & "</div>"
                sText = sText & "</div>"

                ' Home columns mirror the visitor's in reverse order, so both logos sit at the
                ' outer edges of the banner.
                sText = sText & "<div class='ui column' style='width:340px; background-color:" & sColorH & "'>"
                sText = sText & "<div align='left'><font size='5' color='white'>" & TeamList.Item(.Home).GetCityName() & " " & TeamList.Item(.Home).GetTeamName() & "</font><br><br>" & _
                    "<font size='10' color='white' face='League Spartan'>" & .HomeScore & "</font></div>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' style='width:300px; background-color:" & sColorH & ";  padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
                sText = sText & "<div style='overflow:hidden; position:relative; width:300px; height:132px'>"
                sText = sText & "<img style='position:absolute; left:0px; top:-84px' src=disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath & ">"
                sText = sText & "</div>"
                sText = sText & "</div>"
            Else
                ' All-Star version of the same log path, using SummerTeamList abbreviations with
                ' the 468 offset.
                sGameLog = My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\gamelogs\" & ConvertLogDate(gameLoc1) & "_" & SummerTeamList.Item(.Visitor - 468).GetTeamAbbrev() & "_" & SummerTeamList.Item(.Home - 468).GetTeamAbbrev() & ".html"
                If fileExists(sGameLog) Then
                    aChartLoc = True
                End If
                sText = sText & "<div class='ui column' style='width:300px; background-color:" & sColorA & "; padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
                sText = sText & "<div style='overflow:hidden; position:relative; width:300px; height:132px'>"
                sText = sText & "<img style='position:absolute; left:0px; top:-84px' src=disk://graphics/logos/" & SummerTeamList(CInt(.Visitor - 468)).GetLogoPath & ">"
                sText = sText & "</div>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' style='width:340px; background-color:" & sColorA & "'>"
                ' The All-Star banner shows the team name only, without a city.
                sText = sText & "<div align='right'><font size='5' color='white'>" & SummerTeamList(CInt(.Visitor - 468)).GetTeamName & "</font><br><br>" & _
                    "<font size='10' color='white' face='League Spartan'>" & .VisitorScore & "</font></div>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' style='width:440px'>"
                sText = sText & "<div class='ui column' style='color:white' align='center'>"
                If aChartLoc Then
                    sText = sText & "<label id='viewgamelog'>Final Score &nbsp;&nbsp; - &nbsp;&nbsp; <u>View Game Log</u></label>"
                Else
                    sText = sText & "<label id= ''>Final Score</label>"
                End If
                sText = sText & "</div>"
                sText = sText & "<div class='ui nine column grid' style='padding-top:20px; color:white'>"
                sText = sText & "<div class='ui column'>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column'>"
                sText = sText & "<font size='2' face='League Spartan'> <br>" & UCase(SummerTeamList(CInt(.Visitor - 468)).GetTeamAbbrev()) & "<br>" & _
                    UCase(SummerTeamList(CInt(.Home - 468)).GetTeamAbbrev()) & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' align='center'>"
                sText = sText & "<font size='2' face='League Spartan'>1<br>" & .VisitorQ1 & "<br>" & .HomeQ1 & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' align='center'>"
                sText = sText & "<font size='2' face='League Spartan'>2<br>" & .VisitorQ2 - .VisitorQ1 & "<br>" & .HomeQ2 - .HomeQ1 & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' align='center'>"
                sText = sText & "<font size='2' face='League Spartan'>3<br>" & .VisitorQ3 - .VisitorQ2 & "<br>" & .HomeQ3 - .HomeQ2 & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' align='center'>"
                sText = sText & "<font size='2' face='League Spartan'>4<br>" & .VisitorQ4 - .VisitorQ3 & "<br>" & .HomeQ4 - .HomeQ3 & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' align='center'>"
                sText = sText & "<font size='2' face='League Spartan'>OT<br>" & ot1 & "<br>" & ot2 & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' align='center'>"
                sText = sText & "<font size='2' face='League Spartan'>F<br>" & .VisitorScore & "<br>" & .HomeScore & "</font>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column'>"
                sText = sText & "</div>"
                sText = sText & "</div>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' style='width:340px; background-color:" & sColorH & "'>"
                sText = sText & "<div align='left'><font size='5' color='white'>" & SummerTeamList(CInt(.Home - 468)).GetTeamName & "</font><br><br>" & _
                    "<font size='10' color='white' face='League Spartan'>" & .HomeScore & "</font></div>"
                sText = sText & "</div>"
                sText = sText & "<div class='ui column' style='width:300px; background-color:" & sColorH & ";  padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
                sText = sText & "<div style='overflow:hidden; position:relative; width:300px; height:132px'>"
                sText = sText & "<img style='position:absolute; left:0px; top:-84px' src=disk://graphics/logos/" & SummerTeamList(CInt(.Home - 468)).GetLogoPath & ">"
                sText = sText & "</div>"
                sText = sText & "</div>"
            End If

            'Send to the screen
            webui.html("#boxscorebanner", sText)

            'Pack everything into the Player of the Game Box
            iPOG = .POTG

            'Load the logo for the clothes display and tint
            If .Home < 500 Then
                ' Photos under fac/, or the default image, get a jersey overlay. It uses the logo
                ' of the team the player was on for this game, taken from the stats entry keyed by
                ' g_SelectedBox. Other photos leave logopath as Nothing, which concatenates as an
                ' empty src for the clothes image.
                If PlayerList.Item(iPOG).GetPhoto().Substring(0, 4) = "fac/" Or PlayerList.Item(iPOG).GetPhoto() = "default.png" Then
                    logopath = "disk://graphics/players/jerseys/" & TeamList.Item(PlayerList.Item(iPOG).clsGameStatsList.Item(g_SelectedBox).TeamID).GetLogoPath()
                Else
                    logopath = Nothing
                End If
                ' The label color also follows the team recorded in this game's stats, not the
                ' player's current team.
                sColorPOG = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(PlayerList.Item(iPOG).clsGameStatsList.Item(g_SelectedBox).TeamID).PrimeColor))
            Else
                ' In the All-Star branch, the overlay and color come from the player's current
                ' TeamID in TeamList rather than from the game's stats.
                If PlayerList.Item(iPOG).GetPhoto().Substring(0, 4) = "fac/" Or PlayerList.Item(iPOG).GetPhoto() = "default.png" Then
                    logopath = "disk://graphics/players/jerseys/" & TeamList.Item(PlayerList.Item(iPOG).TeamID).GetLogoPath()
                Else
                    logopath = Nothing
                End If
                sColorPOG = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(PlayerList.Item(iPOG).TeamID).PrimeColor))
            End If

            ' Rebuilds sText from scratch for the player-of-the-game box, which goes to
            ' #playerofgame.
            sText = "<h2 style='color:#D5D6D7'>Player of the Game</h2>"

            sText = sText & "<div class='ui two column grid'>"
            sText = sText & "<div class='ui column' style='width:155px'>"

            'Load the photo
            sText = sText & "<div class='image' style='max-width:185px; max-height:135px;'>"
            sText = sText & "<div class='parent'>"
            sText = sText & "<div class='imgPhoto'>"
            sText = sText & "<image src='disk://graphics/players/" & PlayerList.Item(iPOG).GetPhoto() & "' style='max-width:185px; max-height:135p';>"
            sText = sText & "</div>"
            sText = sText & "<div class='imgClothes'>"
            sText = sText & "<image src='" & logopath & "' style='max-width:185px; max-height:135px'>"
            sText = sText & "</div>"
            sText = sText & "</div>"
            sText = sText & "</div>"
            sText = sText & "</div>"

            'Load the player name information
            sText = sText & "<div class='ui column' style='width:350px; color:#D5D6D7'>"
            sText = sText & "<font size='4'><b>" & PlayerList.Item(iPOG).GetFirstName() & " " & PlayerList.Item(iPOG).GetLastName() & "</b></font><br>"
            sText = sText & "<font size='3'>" & ConvertFullPosition(PlayerList.Item(iPOG).Position) & "</font><br><br>"

            'Load the box score stats of importance

            sText = sText & "<b class='item'><div class='ui horizontal label' style='background-color:" & sColorPOG & "; color:white'>Points</div>" & _
                PlayerList.Item(iPOG).clsGameStatsList.Item(g_SelectedBox).Points & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;"
            sText = sText & "<b class='item'><div class='ui horizontal label' style='background-color:" & sColorPOG & "; color:white'>Assists</div>" & _
                PlayerList.Item(iPOG).clsGameStatsList.Item(g_SelectedBox).Assists & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;"
            ' Rebounds are DRebs plus ORebs. Because + binds tighter than &, the sum is shown: 3
            ' and 7 display as 10 rather than 37.
            sText = sText & "<b class='item'><div class='ui horizontal label' style='background-color:" & sColorPOG & "; color:white'>Rebounds</div>" & _
                PlayerList.Item(iPOG).clsGameStatsList.Item(g_SelectedBox).DRebs + PlayerList.Item(iPOG).clsGameStatsList.Item(g_SelectedBox).ORebs & "</b>" & "<br><br>"
            ' A run of non-breaking spaces indents the second row of labels.
            sText = sText & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
            sText = sText & "<b class='item'><div class='ui horizontal label' style='background-color:" & sColorPOG & "; color:white'>Blocks</div>" & _
                PlayerList.Item(iPOG).clsGameStatsList.Item(g_SelectedBox).Blocks & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;"
            sText = sText & "<b class='item'><div class='ui horizontal label' style='background-color:" & sColorPOG & "; color:white'>Steals</div>" & _
                PlayerList.Item(iPOG).clsGameStatsList.Item(g_SelectedBox).Steals & "</b>"
            sText = sText & "</div>"
            sText = sText & "</div>"

            'Add in the team logo at 10% transparent
            If .Home < 500 Then
                ' A faint copy of the player's team logo is clipped into a fixed-position 300 by
                ' 170 box. Both branches open this div, and the shared line after them closes it.
                sText = sText & "<div style='overflow:hidden; position:fixed; top:836px; left:335px; width:300px; height:170px'>"
                sText = sText & "<img style='position:absolute; opacity:0.1; left:0px; top:-65px' src=disk://graphics/logos/" & TeamList.Item(PlayerList.Item(iPOG).clsGameStatsList.Item(g_SelectedBox).TeamID).GetLogoPath & ">"
            Else
                sText = sText & "<div style='overflow:hidden; position:fixed; top:836px; left:335px; width:300px; height:170px'>"
                sText = sText & "<img style='position:absolute; opacity:0.1; left:0px; top:-65px' src=disk://graphics/logos/" & TeamList.Item(PlayerList.Item(iPOG).TeamID).GetLogoPath & ">"
            End If
            ' Closes the logo box opened in either branch above.
            sText = sText & "</div>"

            'Display the summary box in the bottom line
            webui.html("#playerofgame", sText)

            'Start assembling the mid line information
            If .Home < 500 Then
                ' Regular games list the date, the home team's arena and the attendance, followed
                ' by lead changes, ties and each team's largest lead.
                sText = "<b Class='item'><div class='ui ddspb-orange horizontal label'>Date</div>" & ConvertFullDate(gameLoc1) & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                sText = sText & "<b class='item'><div class='ui ddspb-orange horizontal label'>Location</div>" & TeamList.Item(.Home).GetArena() & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                ' Format with 0,000 adds a thousands separator and pads to four digits, so 18500
                ' shows as 18,500 and 850 as 0,850.
                sText = sText & "<b class='item'><div class='ui ddspb-orange horizontal label'>Attendance</div>" & Format(.Attendance, "0,000") & "</b>"
                sText = sText & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                sText = sText & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                sText = sText & "<b class='item'><div class='ui black horizontal label'>Lead Changes</div>" & .LeadChanges & "</b>"
                sText = sText & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                sText = sText & "<b class='item'><div class='ui black horizontal label'>Times Tied</div>" & .Ties & "</b>"
                sText = sText & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                sText = sText & "<b class='item'><div class='ui black horizontal label'>Largest Leads</div>" & TeamList.Item(.Visitor).GetTeamAbbrev & " : " & .VisitorBiggestLead & " / " & TeamList.Item(.Home).GetTeamAbbrev & " : " & .HomeBiggestLead & "</b>"
                sText = sText & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                sText = sText & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                sText = sText & "<button class='ui ddspb-orange labeled icon tiny button' id='btngamechart'><i class='chart line icon'></i>View Game Chart</button>"
            Else
                ' The All-Star line omits arena and attendance and takes abbreviations from
                ' SummerTeamList.
                sText = "<b Class='item'><div class='ui ddspb-orange horizontal label'>Date</div>" & ConvertFullDate(gameLoc1) & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                sText = sText & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                sText = sText & "<b class='item'><div class='ui black horizontal label'>Lead Changes</div>" & .LeadChanges & "</b>"
                sText = sText & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                sText = sText & "<b class='item'><div class='ui black horizontal label'>Times Tied</div>" & .Ties & "</b>"
                sText = sText & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                sText = sText & "<b class='item'><div class='ui black horizontal label'>Largest Leads</div>" & SummerTeamList.Item(.Visitor - 468).GetTeamAbbrev & " : " & .VisitorBiggestLead & " / " & SummerTeamList.Item(.Home - 468).GetTeamAbbrev & " : " & .HomeBiggestLead & "</b>"
                sText = sText & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                sText = sText & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                sText = sText & "<button class='ui ddspb-orange labeled icon tiny button' id='btngamechart'><i class='chart line icon'></i>View Game Chart</button>"
            End If
            'Send to the screen
            webui.html("#bottomline", sText)

        End With

        'Clear the starting lineups
        For g_j = 1 To 15
            ' Zero marks an empty lineup slot, which the bench tables skip. Minutes of -1 keep
            ' empty bench slots last after the descending sort.
            StartingLineup1(g_j) = 0
            StartingLineup2(g_j) = 0
            startingMinutes1(g_j) = -1
            startingMinutes2(g_j) = -1
        Next g_j

        ' Bench players fill slots from 6 upward, because slots 1 to 5 are reserved for starters.
        count1 = 6
        count2 = 6

        ' The two scans differ only in how a stats TeamID is compared with the schedule: directly
        ' for regular games, and plus 468 for All-Star games.
        If Not bAllStar Then
            ' Visits every player in PlayerList. The inner loop checks whether any stats entry has
            ' this game's id and ends early by setting its counter to Count. Later lookups then
            ' fetch that entry by the g_SelectedBox key.
            For g_j = 1 To PlayerList.Count
                With PlayerList.Item(g_j)
                    foundbox = False
                    For g_ii = 1 To .clsGameStatsList.Count
                        If .clsGameStatsList.Item(g_ii).GetGameID = g_SelectedBox Then
                            foundbox = True
                            g_ii = .clsGameStatsList.Count
                        End If
                    Next g_ii

                    'Load the player information and numbers into the array
                    If foundbox Then

                        ' A player whose game TeamID equals the schedule's Home goes into array 1,
                        ' and one matching Visitor goes into array 2. A player matching neither is
                        ' left out.
                        If .clsGameStatsList.Item(g_SelectedBox).TeamID = ScheduleList.Item(gameLoc1).Item(gameLoc2).Home Then

                            ' StartingPosition values 1 to 5 map to fixed slots 4, 5, 2, 1 and 3,
                            ' which sets the row order of the starters table. Any other value
                            ' marks a bench player.
                            If .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 1 Then
                                StartingLineup1(4) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 2 Then
                                StartingLineup1(5) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 3 Then
                                StartingLineup1(2) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 4 Then
                                StartingLineup1(1) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 5 Then
                                StartingLineup1(3) = g_j
                            Else
                                ' A bench player takes the next free slot and records their
                                ' minutes for sorting. Slots 6 to 15 hold at most ten bench
                                ' players per team.
                                StartingLineup1(count1) = g_j
                                startingMinutes1(count1) = .clsGameStatsList.Item(g_SelectedBox).Minutes
                                count1 = count1 + 1
                            End If

                        ElseIf .clsGameStatsList.Item(g_SelectedBox).TeamID = ScheduleList.Item(gameLoc1).Item(gameLoc2).Visitor Then

                            If .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 1 Then
                                StartingLineup2(4) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 2 Then
                                StartingLineup2(5) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 3 Then
                                StartingLineup2(2) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 4 Then
                                StartingLineup2(1) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 5 Then
                                StartingLineup2(3) = g_j
                            Else
                                StartingLineup2(count2) = g_j
                                startingMinutes2(count2) = .clsGameStatsList.Item(g_SelectedBox).Minutes
                                count2 = count2 + 1
                            End If

                        End If
                    End If

                End With

            Next g_j
        Else
            For g_j = 1 To PlayerList.Count
                With PlayerList.Item(g_j)
                    foundbox = False
                    For g_ii = 1 To .clsGameStatsList.Count
                        If .clsGameStatsList.Item(g_ii).GetGameID = g_SelectedBox Then
                            foundbox = True
                            g_ii = .clsGameStatsList.Count
                        End If
                    Next g_ii

                    'Load the player information and numbers into the array
                    If foundbox Then

                        ' Adding 468 to the stats TeamID lets it match the schedule's offset Home
                        ' and Visitor values, so a TeamID of 2 matches 470.
                        If .clsGameStatsList.Item(g_SelectedBox).TeamID + 468 = ScheduleList.Item(gameLoc1).Item(gameLoc2).Home Then

                            If .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 1 Then
                                StartingLineup1(4) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 2 Then
                                StartingLineup1(5) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 3 Then
                                StartingLineup1(2) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 4 Then
                                StartingLineup1(1) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 5 Then
                                StartingLineup1(3) = g_j
                            Else
                                StartingLineup1(count1) = g_j
                                startingMinutes1(count1) = .clsGameStatsList.Item(g_SelectedBox).Minutes
                                count1 = count1 + 1
                            End If

                        ElseIf .clsGameStatsList.Item(g_SelectedBox).TeamID + 468 = ScheduleList.Item(gameLoc1).Item(gameLoc2).Visitor Then

                            If .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 1 Then
                                StartingLineup2(4) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 2 Then
                                StartingLineup2(5) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 3 Then
                                StartingLineup2(2) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 4 Then
                                StartingLineup2(1) = g_j
                            ElseIf .clsGameStatsList.Item(g_SelectedBox).StartingPosition = 5 Then
                                StartingLineup2(3) = g_j
                            Else
                                StartingLineup2(count2) = g_j
                                startingMinutes2(count2) = .clsGameStatsList.Item(g_SelectedBox).Minutes
                                count2 = count2 + 1
                            End If

                        End If
                    End If

                End With

            Next g_j
        End If

        'Sort the bench players by minutes played
        For g_j = 6 To 15
            ' Bubble sort of bench slots 6 to 15 by minutes, descending, for both teams at once.
            ' Ten passes over nine adjacent pairs are enough for ten items, and player indexes
            ' move with their minutes. Example: minutes 12, -1 and 30 in slots 6 to 8 end as 30,
            ' 12 and -1, leaving the empty slot last.
            For g_ii = 6 To 14
                If startingMinutes1(g_ii) < startingMinutes1(g_ii + 1) Then
                    tempint = startingMinutes1(g_ii)
                    startingMinutes1(g_ii) = startingMinutes1(g_ii + 1)
                    startingMinutes1(g_ii + 1) = tempint
                    tempint = StartingLineup1(g_ii)
                    StartingLineup1(g_ii) = StartingLineup1(g_ii + 1)
                    StartingLineup1(g_ii + 1) = tempint
                End If
                If startingMinutes2(g_ii) < startingMinutes2(g_ii + 1) Then
                    tempint = startingMinutes2(g_ii)
                    startingMinutes2(g_ii) = startingMinutes2(g_ii + 1)
                    startingMinutes2(g_ii + 1) = tempint
                    tempint = StartingLineup2(g_ii)
                    StartingLineup2(g_ii) = StartingLineup2(g_ii + 1)
                    StartingLineup2(g_ii + 1) = tempint
                End If
            Next g_ii
        Next g_j

        'Create the Visitor's Boxscore Table
        sText = "<thead><tr align='right'><th><div class='bsleft'>STARTERS</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th>" & _
                "<th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"

        sText = sText & "<tbody>"
        For g_j = 1 To 5
            ' Visitor starters come from slots 1 to 5 of array 2 and are rendered without an
            ' empty-slot or minutes check, so the scan must have filled all five. The name is the
            ' first name's initial, a period and the last name.
            sPlayerName = PlayerList.Item(StartingLineup2(g_j)).GetFirstName.Substring(0, 1) & ". " & PlayerList.Item(StartingLineup2(g_j)).GetLastName
            With PlayerList.Item(StartingLineup2(g_j)).clsGameStatsList.Item(g_SelectedBox)
                ' Zero and positive plus-minus values get a leading +, so 0 shows as +0.
                If .PlusMinus >= 0 Then
                    sPlusMinus = "+" & .PlusMinus
                Else
                    sPlusMinus = .PlusMinus
                End If

                'Add the player's row to the table
                sText = sText & "<tr align='right'><td><div class='bsleft'><a playerID=" & .PlayerID & " class='player-link'>" & sPlayerName & "</a></div></td>" & _
                    "<td>" & .Minutes & "</td>" & _
                    "<td>" & .FGM & "-" & .FGA & "</td>" & _
                    "<td>" & .FG3PM & "-" & .FG3PA & "</td>" & _
                    "<td>" & .FTM & "-" & .FTA & "</td>" & _
                    "<td>" & .ORebs & "</td>" & _
                    "<td>" & .DRebs & "</td>" & _
                    "<td>" & .ORebs + .DRebs & "</td>" & _
                    "<td>" & .Assists & "</td>" & _
                    "<td>" & .Steals & "</td>" & _
                    "<td>" & .Blocks & "</td>" & _
                    "<td>" & .Turnovers & "</td>" & _
                    "<td>" & .Fouls & "</td>" & _
                    "<td>" & .Points & "</td>" & _
                    "<td>" & sPlusMinus & "</td></tr>"

                ' Starter stats feed the visitor totals shown in the TEAM row under the bench
                ' table.
                vFGM += .FGM : vFGA += .FGA : vFG3PM += .FG3PM : vFG3PA += .FG3PA : vFTM += .FTM : vFTA += .FTA
                vOReb += .ORebs : vDReb += .DRebs : vAst += .Assists : vFouls += .Fouls : vSteals += .Steals : vTOS += .Turnovers : vBlocks += .Blocks : vPoints += .Points

            End With

        Next g_j

        sText = sText & "</tbody>"
        ' Starters go to their own grid; the team totals appear only in the bench grid.
        webui.html("#awaysboxgrid", sText)

        'Create the Visitor's Bench Boxscore Table
        sText = "<thead><tr align='right'><th><div class='bsleft'>BENCH</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th>" & _
                "<th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"

        sText = sText & "<tbody>"
        For g_j = 6 To 15
            ' A slot value of 0 means no player, so unused bench slots produce no row.
            If StartingLineup2(g_j) > 0 Then

                'Generate the shortened player name for the table.
                sPlayerName = PlayerList.Item(StartingLineup2(g_j)).GetFirstName.Substring(0, 1) & ". " & PlayerList.Item(StartingLineup2(g_j)).GetLastName

                With PlayerList.Item(StartingLineup2(g_j)).clsGameStatsList.Item(g_SelectedBox)

                    ' Bench players with zero minutes get a DNP row and add nothing to the team
                    ' totals. Players with minutes get a full row and add their stats.
                    If .Minutes > 0 Then

                        If .PlusMinus >= 0 Then
                            sPlusMinus = "+" & .PlusMinus
                        Else
                            sPlusMinus = .PlusMinus
                        End If

                        'Add the player's row to the table
                        sText = sText & "<tr align='right'><td><div class='bsleft'><a playerID=" & .PlayerID & " class='player-link'>" & sPlayerName & "</a></div></td>" & _
                            "<td>" & .Minutes & "</td>" & _
                            "<td>" & .FGM & "-" & .FGA & "</td>" & _
                            "<td>" & .FG3PM & "-" & .FG3PA & "</td>" & _
                            "<td>" & .FTM & "-" & .FTA & "</td>" & _
                            "<td>" & .ORebs & "</td>" & _
                            "<td>" & .DRebs & "</td>" & _
                            "<td>" & .ORebs + .DRebs & "</td>" & _
                            "<td>" & .Assists & "</td>" & _
                            "<td>" & .Steals & "</td>" & _
                            "<td>" & .Blocks & "</td>" & _
                            "<td>" & .Turnovers & "</td>" & _
                            "<td>" & .Fouls & "</td>" & _
                            "<td>" & .Points & "</td>" & _
                            "<td>" & sPlusMinus & "</td></tr>"

                        vFGM += .FGM : vFGA += .FGA : vFG3PM += .FG3PM : vFG3PA += .FG3PA : vFTM += .FTM : vFTA += .FTA
                        vOReb += .ORebs : vDReb += .DRebs : vAst += .Assists : vFouls += .Fouls : vSteals += .Steals : vTOS += .Turnovers : vBlocks += .Blocks : vPoints += .Points

                    Else
                        sText = sText & "<tr align='center'><td><div class='bsleft'><a playerID=" & .PlayerID & " class='player-link'>" & sPlayerName & "</a></div></td><td colspan='14'>DNP - Coach's Decision</td></tr>"
                    End If

                End With

            End If

        Next g_j
        ' The TEAM row sums the starters and the bench players who played. Its minutes and
        ' plus-minus cells stay blank, and rebounds are offensive plus defensive.
        sText = sText & "<tr style='font-weight:bold' align='right'><td><div class='bsleft'>TEAM</div></td>" & _
            "<td></td>" & _
            "<td>" & vFGM & "-" & vFGA & "</td>" & _
            "<td>" & vFG3PM & "-" & vFG3PA & "</td>" & _
            "<td>" & vFTM & "-" & vFTA & "</td>" & _
            "<td>" & vOReb & "</td>" & _
            "<td>" & vDReb & "</td>" & _
            "<td>" & vOReb + vDReb & "</td>" & _
            "<td>" & vAst & "</td>" & _
            "<td>" & vSteals & "</td>" & _
            "<td>" & vBlocks & "</td>" & _
            "<td>" & vTOS & "</td>" & _
            "<td>" & vFouls & "</td>" & _
            "<td>" & vPoints & "</td>" & _
            "<td>" & "</td></tr>"

        ' Each percentage shows '-' when there are no attempts, which avoids dividing by zero.
        ' Otherwise makes over attempts times 100 is formatted with 00.0, so 38 of 85 gives 44.7%
        ' and 4 of 50 gives 08.0%.
        If vFGA = 0 Then
            sFG = "-"
        Else
            sFG = Format((vFGM / vFGA) * 100, "00.0") & "%"
        End If

        If vFG3PA = 0 Then
            sFG3 = "-"
        Else
            sFG3 = Format((vFG3PM / vFG3PA) * 100, "00.0") & "%"
        End If

        If vFTA = 0 Then
            sFT = "-"
        Else
            sFT = Format((vFTM / vFTA) * 100, "00.0") & "%"
        End If

        ' A second bold row holds only the three shooting percentages, under the FG, 3PT and FT
        ' columns.
        sText = sText & "<tr style='font-weight:bold' align='right'><td>" & "</td>" & _
            "<td>" & "</td>" & _
            "<td>" & sFG & "</td>" & _
            "<td>" & sFG3 & "</td>" & _
            "<td>" & sFT & "</td>" & _
            "<td colspan='11'>" & "</td></tr>"

        sText = sText & "</tbody>"
        ' Bench rows, the TEAM totals and the percentage row all go to the visitor bench grid.
        webui.html("#awaybboxgrid", sText)

        'Create the Home Starters Boxscore Table
        sText = "<thead><tr align='right'><th><div class='bsleft'>STARTERS</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th>" & _
                "<th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"

        sText = sText & "<tbody>"
        For g_j = 1 To 5
            ' Home starters come from array 1 and follow the same rules as the visitor table.
            ' Their stats go into the unprefixed home totals.
            sPlayerName = PlayerList.Item(StartingLineup1(g_j)).GetFirstName.Substring(0, 1) & ". " & PlayerList.Item(StartingLineup1(g_j)).GetLastName
            With PlayerList.Item(StartingLineup1(g_j)).clsGameStatsList.Item(g_SelectedBox)
                If .PlusMinus >= 0 Then
                    sPlusMinus = "+" & .PlusMinus
                Else
                    sPlusMinus = .PlusMinus
                End If

                'Add the player's row to the table
                sText = sText & "<tr align='right'><td><div class='bsleft'><a playerID=" & .PlayerID & " class='player-link'>" & sPlayerName & "</a></div></td>" & _
                    "<td>" & .Minutes & "</td>" & _
                    "<td>" & .FGM & "-" & .FGA & "</td>" & _
                    "<td>" & .FG3PM & "-" & .FG3PA & "</td>" & _
                    "<td>" & .FTM & "-" & .FTA & "</td>" & _
                    "<td>" & .ORebs & "</td>" & _
                    "<td>" & .DRebs & "</td>" & _
                    "<td>" & .ORebs + .DRebs & "</td>" & _
                    "<td>" & .Assists & "</td>" & _
                    "<td>" & .Steals & "</td>" & _
                    "<td>" & .Blocks & "</td>" & _
                    "<td>" & .Turnovers & "</td>" & _
                    "<td>" & .Fouls & "</td>" & _
                    "<td>" & .Points & "</td>" & _
                    "<td>" & sPlusMinus & "</td></tr>"

                FGM += .FGM : FGA += .FGA : FG3PM += .FG3PM : FG3PA += .FG3PA : FTM += .FTM : FTA += .FTA
                OReb += .ORebs : DReb += .DRebs : Ast += .Assists : Fouls += .Fouls : Steals += .Steals : TOS += .Turnovers : Blocks += .Blocks : Points += .Points

            End With

        Next g_j

        sText = sText & "</tbody>"
        webui.html("#homesboxgrid", sText)

        'Create the Home Bench Boxscore Table
        sText = "<thead><tr align='right'><th><div class='bsleft'>BENCH</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th>" & _
                "<th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"

        sText = sText & "<tbody>"
        For g_j = 6 To 15
            ' The home bench follows the same empty-slot and DNP rules as the visitor bench.
            If StartingLineup1(g_j) > 0 Then

                'Generate the shortened player name for the table.
                sPlayerName = PlayerList.Item(StartingLineup1(g_j)).GetFirstName.Substring(0, 1) & ". " & PlayerList.Item(StartingLineup1(g_j)).GetLastName

                With PlayerList.Item(StartingLineup1(g_j)).clsGameStatsList.Item(g_SelectedBox)

                    If .Minutes > 0 Then

                        If .PlusMinus >= 0 Then
                            sPlusMinus = "+" & .PlusMinus
                        Else
                            sPlusMinus = .PlusMinus
                        End If

                        'Add the player's row to the table
                        sText = sText & "<tr align='right'><td><div class='bsleft'><a playerID=" & .PlayerID & " class='player-link'>" & sPlayerName & "</a></div></td>" & _
                            "<td>" & .Minutes & "</td>" & _
                            "<td>" & .FGM & "-" & .FGA & "</td>" & _
                            "<td>" & .FG3PM & "-" & .FG3PA & "</td>" & _
                            "<td>" & .FTM & "-" & .FTA & "</td>" & _
                            "<td>" & .ORebs & "</td>" & _
                            "<td>" & .DRebs & "</td>" & _
                            "<td>" & .ORebs + .DRebs & "</td>" & _
                            "<td>" & .Assists & "</td>" & _
                            "<td>" & .Steals & "</td>" & _
                            "<td>" & .Blocks & "</td>" & _
                            "<td>" & .Turnovers & "</td>" & _
                            "<td>" & .Fouls & "</td>" & _
                            "<td>" & .Points & "</td>" & _
                            "<td>" & sPlusMinus & "</td></tr>"

                        FGM += .FGM : FGA += .FGA : FG3PM += .FG3PM : FG3PA += .FG3PA : FTM += .FTM : FTA += .FTA
                        OReb += .ORebs : DReb += .DRebs : Ast += .Assists : Fouls += .Fouls : Steals += .Steals : TOS += .Turnovers : Blocks += .Blocks : Points += .Points

                    Else
                        sText = sText & "<tr align='center'><td><div class='bsleft'><a playerID=" & .PlayerID & " class='player-link'>" & sPlayerName & "</a></div></td><td colspan='14'>DNP - Coach's Decision</td></tr>"
                    End If

                End With

            End If

        Next g_j
        ' The home TEAM row and percentage row are built exactly like the visitor's, from the home
        ' totals.
        sText = sText & "<tr style='font-weight:bold' align='right'><td><div class='bsleft'>TEAM</div></td>" & _
            "<td></td>" & _
            "<td>" & FGM & "-" & FGA & "</td>" & _
            "<td>" & FG3PM & "-" & FG3PA & "</td>" & _
            "<td>" & FTM & "-" & FTA & "</td>" & _
            "<td>" & OReb & "</td>" & _
            "<td>" & DReb & "</td>" & _
            "<td>" & OReb + DReb & "</td>" & _
            "<td>" & Ast & "</td>" & _
            "<td>" & Steals & "</td>" & _
            "<td>" & Blocks & "</td>" & _
            "<td>" & TOS & "</td>" & _
            "<td>" & Fouls & "</td>" & _
            "<td>" & Points & "</td>" & _
            "<td>" & "</td></tr>"

        If FGA = 0 Then
            sFG = "-"
        Else
            sFG = Format((FGM / FGA) * 100, "00.0") & "%"
        End If

        If FG3PA = 0 Then
            sFG3 = "-"
        Else
            sFG3 = Format((FG3PM / FG3PA) * 100, "00.0") & "%"
        End If

        If FTA = 0 Then
            sFT = "-"
        Else
            sFT = Format((FTM / FTA) * 100, "00.0") & "%"
        End If

        sText = sText & "<tr style='font-weight:bold' align='right'><td>" & "</td>" & _
            "<td>" & "</td>" & _
            "<td>" & sFG & "</td>" & _
            "<td>" & sFG3 & "</td>" & _
            "<td>" & sFT & "</td>" & _
            "<td colspan='11'>" & "</td></tr>"

        sText = sText & "</tbody>"
        webui.html("#homebboxgrid", sText)

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)

        'Nothing to do here

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
        'this method is called when the view is about to close or reload. Set the cancel
        'argument to true if you want to show a confirmation prompt to the user like "Are you
        'sure you want to close this view. You have unsaved data on this view".
    End Sub

    ''' <summary>
    ''' Supplies the page's background image URL through the ICustomPageBackground interface; the
    ''' value is fixed.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL

        Return "app://backgrounds/bg.png"

    End Function

    ''' <summary>
    ''' Builds a dictionary of chart data for the game at gameLoc1 and gameLoc2: team abbreviations,
    ''' points-in-paint, second-chance and fast-break totals, colors, per-period series and a y-axis
    ''' maximum. It relies on OnLoadEnd having set those fields and uses the same 468 offset rule
    ''' for All-Star team lookups. The team1 keys and the xaway series belong to the visitor; the
    ''' team2 keys and xhome belong to the home team.
    ''' </summary>
    Public Function returnCharts(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim data As New Dictionary(Of String, Object)

        Dim i As Integer, j As Integer
        ' Index 0 is unused. Labels and values fill indexes 1 to 20, and myY's first index is 1
        ' for the visitor and 2 for home.
        Dim myX(20) As String
        Dim myY(2, 20) As Integer
        Dim test1, test2 As Integer

        Dim maxlen As Integer

        With ScheduleList.Item(gameLoc1).Item(gameLoc2)

            ' Team abbreviations follow the same regular versus All-Star rule as OnLoadEnd.
            If .Home < 500 Then
                data.Add("team1", TeamList.Item(.Visitor).GetTeamAbbrev)
                data.Add("team2", TeamList.Item(.Home).GetTeamAbbrev)
            Else
                data.Add("team1", SummerTeamList.Item(.Visitor - 468).GetTeamAbbrev)
                data.Add("team2", SummerTeamList.Item(.Home - 468).GetTeamAbbrev)
            End If

            data.Add("team1pip", .VisitorPointsInPaint)
            data.Add("team2pip", .HomePointsInPaint)
            data.Add("team1scp", .VisitorSecondChancePoints)
            data.Add("team2scp", .HomeSecondChancePoints)
            data.Add("team1fbp", .VisitorFastBreakPoints)
            data.Add("team2fbp", .HomeFastBreakPoints)

            If .Home < 500 Then
                ' When ToHtml returns the name Black instead of a hex code, dark grey #222222 is
                ' sent in its place. Any other color passes through as ToHtml gives it.
                If ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(.Visitor).PrimeColor)) = "Black" Then
                    data.Add("team1color", "#222222")
                Else
                    data.Add("team1color", ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(.Visitor).PrimeColor)))
                End If
                If ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(.Home).PrimeColor)) = "Black" Then
                    data.Add("team2color", "#222222")
                Else
                    data.Add("team2color", ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(.Home).PrimeColor)))
                End If
            Else
                If ColorTranslator.ToHtml(ColorTranslator.FromOle(SummerTeamList.Item(.Visitor - 468).PrimeColor)) = "Black" Then
                    data.Add("team1color", "#222222")
                Else
                    data.Add("team1color", ColorTranslator.ToHtml(ColorTranslator.FromOle(SummerTeamList.Item(.Visitor - 468).PrimeColor)))
                End If
                If ColorTranslator.ToHtml(ColorTranslator.FromOle(SummerTeamList.Item(.Home - 468).PrimeColor)) = "Black" Then
                    data.Add("team2color", "#222222")
                Else
                    data.Add("team2color", ColorTranslator.ToHtml(ColorTranslator.FromOle(SummerTeamList.Item(.Home - 468).PrimeColor)))
                End If
            End If

            'Initalize the x axis labels
            For i = 1 To 20
                myX(i) = ""
                For j = 1 To 2
                    myY(j, i) = 0
                Next j
            Next i

            test2 = 0
            ' Keeps only periods whose GetHomeInc value is above zero, packing them in order into
            ' positions 1 to test2. The visitor value for the same period is kept with it even
            ' when it is zero. If periods 1 to 16 have home values and 17 to 20 do not, test2 ends
            ' at 16.
            For i = 1 To 20
                If .GetHomeInc(i) > 0 Then
                    test2 = test2 + 1
                    myY(1, test2) = .GetVisitorInc(i)
                    myY(2, test2) = .GetHomeInc(i)
                End If
            Next i
            ' Labels sit at fixed positions 1, 4, 8, 12 and 16 to 20; the other positions stay
            ' empty. F marks position 16 only when period 17 has neither a home nor a visitor
            ' value. When there is overtime, position 16 stays blank and 17 reads OT.
            myX(1) = "1Q"
            myX(4) = "2Q"
            myX(8) = "3Q"
            myX(12) = "4Q"
            If .GetHomeInc(17) = 0 And .GetVisitorInc(17) = 0 Then
                myX(16) = "F"
            End If
            myX(17) = "OT"
            myX(18) = "2OT"
            myX(19) = "3OT"
            myX(20) = "4OT"

            ' These arrays have upper bound test2, which gives test2 + 1 elements. Index 0 keeps
            ' its default, Nothing for labels and 0 for values, and indexes 1 to test2 receive the
            ' packed data.
            Dim mynewX(test2) As String
            Dim newY1(test2) As Integer
            Dim newY2(test2) As Integer
            For i = 1 To test2
                mynewX(i) = myX(i)
                newY1(i) = myY(1, i)
                newY2(i) = myY(2, i)
            Next i
            data.Add("xlabels", mynewX)
            data.Add("xaway", newY1)
            data.Add("xhome", newY2)

            ' test1 becomes the higher final score; on a tie both branches give the same value.
            If .HomeScore > .VisitorScore Then
                test1 = CInt(.HomeScore)
            Else
                test1 = CInt(.VisitorScore)
            End If

            'Tidy the max values
            If test1 > 180 And test1 <= 200 Then
                maxlen = 200
            ElseIf test1 > 160 And test1 <= 180 Then
                maxlen = 180
            ElseIf test1 > 140 And test1 <= 160 Then
                maxlen = 160
            ElseIf test1 > 120 And test1 <= 140 Then
                maxlen = 140
            ElseIf test1 > 100 And test1 <= 120 Then
                maxlen = 120
            Else
                maxlen = 100
            End If

            data.Add("maxlength", maxlen)

        End With

        Return data
    End Function

    ''' <summary>
    ''' Opens the file at sGameLog by passing the path to Process.Start, and always returns Nothing.
    ''' It depends on OnLoadEnd having built the path. OnLoadEnd sets sGameLog whether or not the
    ''' file exists, but the banner offers the View Game Log text only when it does.
    ''' </summary>
    Function loadGameLog(ByVal webui As WebUI, ByVal jsonObj As Object)
        'Open the game log file
        System.Diagnostics.Process.Start(sGameLog)

        Return Nothing
    End Function

End Class
