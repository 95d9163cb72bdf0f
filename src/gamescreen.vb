Imports RALROLIX.ModGlobals
Imports ElectricUI

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Builds the whole game screen on each load. It draws both teams' side panels, score bars,
    ''' stats panels and headers, then the clock, the opening play-by-play text, and the court with
    ''' the starting jerseys and ball. It then resets the match settings and starts the game.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        ' AwayNumber and HomeNumber have bounds 0 to 5. Slots 1 to 5 line up with depth chart
        ' positions 1 to 5 and with the ids imgAway1 to imgAway5 and imgHome1 to imgHome5.
        Dim html As String,
            teamcolor As String,
            tempcolor As Color,
            AwayJersey As String = Nothing,
            AwayNoColor As String = Nothing,
            HomeJersey As String = Nothing,
            HomeNoColor As String = Nothing,
            i As Integer,
            AwayNumber(5) As Integer,
            HomeNumber(5) As Integer

        ' CourtBack is set in each of the three branches before it is used for the court.
        Dim CourtBack As String

        ' This is only filled in the exhibition branch; other modes read team objects instead.
        Dim teamResults As New List(Of Dictionary(Of String, Object))

        webui.setCenterWindowRegion(" ")

        ' remove game data from previous game
        sGamePBP = ""

        ' There are three sources of team data. Modes 0 and 100 read ExhibitionTeams from
        ' historical.db, mode 6 reads SummerTeamList, and every other mode reads TeamList. All
        ' three write the same element ids, so the code after this If does not depend on which
        ' branch ran.
        If GamePlayType = 0 Or GamePlayType = 100 Then 'exhibition or all-star

            ' Both connections are stored in shared fields, replacing whatever they held before
            ' this page loaded.
            historicalDB = New ElectricUI.Au.DataAccess.SQLite(My.Application.Info.DirectoryPath + "/app/disk/setup_files/historical.db", True, False)
            ' Both databases open from files under the application directory with the same two
            ' flag arguments. Only historicalDB is queried in this method, for the away row and
            ' then the home row.
            sourceDB = New ElectricUI.Au.DataAccess.SQLite(My.Application.Info.DirectoryPath + "/app/data/playercreation.db", True, False)

            ' teamResults(0) below assumes the query returns a row. A TeamID with no match gives
            ' an empty list, and indexing it throws ArgumentOutOfRangeException.
            teamResults = historicalDB.loadDataListSQL("SELECT * FROM ExhibitionTeams WHERE TeamID = " & AwayTeamTemp)

            ' PrimeColor is an OLE colour whose low byte is red, so an OLE value of 255 gives R
            ' 255, G 0, B 0. teamcolor is the HTML form, used for the solid score bar. tempcolor
            ' keeps the Color so its R, G and B can go into rgba() with alpha 0.5, which the HTML
            ' string cannot carry.
            teamcolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(teamResults(0)("PrimeColor")))
            ' FromOle reads the same PrimeColor field again. The HTML string above and this Color
            ' therefore describe one colour, so the solid score bar and the half-opacity panels
            ' match.
            tempcolor = ColorTranslator.FromOle(teamResults(0)("PrimeColor"))

            ' 0 picks the home set, 1 the away set and 2 the alternate set, whichever side the
            ' team plays on. The number colour comes from the same set so it matches the jersey.
            If AwayJerseyTemp = 0 Then
                ' Any AwayJerseyTemp other than 0, 1 or 2 leaves AwayJersey and AwayNoColor at
                ' Nothing. VB's & treats Nothing as an empty string, so the jersey images and
                ' number labels below would then be built with no image path and no colour value.
                AwayJersey = "disk://graphics/jerseys/" & teamResults(0)("HomeJerseyPath")
                ' The number colour is also stored as an OLE colour. It is turned into the HTML
                ' form so it can go straight into the jersey labels' color style later in this
                ' method.
                AwayNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(teamResults(0)("HomeNoColor")))
            ElseIf AwayJerseyTemp = 1 Then
                AwayJersey = "disk://graphics/jerseys/" & teamResults(0)("AwayJerseyPath")
                AwayNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(teamResults(0)("AwayNoColor")))
            ElseIf AwayJerseyTemp = 2 Then
                AwayJersey = "disk://graphics/jerseys/" & teamResults(0)("AltJerseyPath")
                AwayNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(teamResults(0)("AltNoColor")))
            End If

            ' html is emptied before each fragment because each fragment goes to its own target
            ' element. Any text left over would be written a second time into the next target.
            html = ""
            ' The side panel is 451 px wide and 1080 px tall, tinted with the team colour at half
            ' opacity. The logo on top is drawn at 0.2 opacity.
            html &= "<div style='background-color: rgba(" & tempcolor.R & ", " & tempcolor.G & ", " & tempcolor.B & ", 0.5); width:451px; height:1080px'>"
            ' The 450 px logo is fixed at top 315, so it spans 315 to 765, leaving 315 px above
            ' and 315 px below within the 1080 px panel height. Because it is position:fixed,
            ' these numbers are window coordinates, not offsets inside the div.
            html &= "<img style='position:fixed; left:0px; top:315px; width:450px; height:450px; opacity:0.2' src=disk://graphics/logos/" & teamResults(0)("LogoPath") & ">"
            html &= "</div>"
            webui.html("#visitorside", html & "", False)

            html = ""
            ' The bar is 411 by 61 px in the solid HTML colour. Its labels are fixed-positioned,
            ' so they are placed by window coordinates, from 455 to 756 px left and at tops 640
            ' and 705, not by the div's own flow.
            html &= "<div style='background-color:" & teamcolor & "; width:411px; height:61px'>"
            ' The element ids here are fixed names repeated in all three branches, so renaming one
            ' means renaming it in each branch.
            html &= "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:471px; top:640px; margin-top:-10px'>" & UCase(teamResults(0)("TeamAbbrev")) & "</label>"
            ' The counters start as plain text: a score of 0, an empty possession label, six
            ' timeouts and zero fouls. Each has its own id so it can be found again after the page
            ' is built.
            html &= "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:756px; top:640px; margin-top:-10px' id='awayscore'>0</label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:455px; top:705px; margin-top:-2px' id='awayposs'></label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:521px; top:705px; margin-top:-2px' id='awaytimeouts'>TO : 6</label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:722px; top:705px; margin-top:-2px' id='awayfouls'>FOULS : 0</label>"
            html &= "</div>"
            ' The 150 px logo at left 575 is centred at 575 + 75 = 650 px. That places it between
            ' the abbreviation at 471 and the score at 756.
            html &= "<img style='position:fixed; left:575px; top:589px; width:150px; height:150px' src=disk://graphics/logos/" & teamResults(0)("LogoPath") & ">"
            webui.html("#visitorscorearea", html & "", False)

            html = ""
            ' tempcolor still holds the visitor colour here. The 299 by 260 px stats panel
            ' therefore gets the same half-opacity tint as the visitor side panel.
            html &= "<div style='background-color: rgba(" & tempcolor.R & ", " & tempcolor.G & ", " & tempcolor.B & ", 0.5); width:299px; height:260px'>"
            ' The title is fixed at left 453, top 823. The stat list starts 17 px lower at top 840
            ' and 65 px further right at left 518, so it sits under and indented from the title.
            html &= "<label style='font-size:18px; font-family:League Spartan; color:white; position:fixed; left:453px; top:823px'>&nbsp;&nbsp;<i class='chart bar icon'></i>TEAM STATS</label>"
            html &= "<div style='position:fixed; left:518px; top:840px'>"
            ' Suffix 1 marks the visitor's stat labels and suffix 0 the home team's, in every
            ' branch.
            html &= "<label style='color:white' id='labassists1'>Assists : 0</label><br />"
            html &= "<label style='color:white' id='laboffrebs1'>Off Rebounds : 0</label><br />"
            html &= "<label style='color:white' id='labrebs1'>Total Rebounds : 0</label><br />"
            html &= "<label style='color:white' id='labblocks1'>Blocks : 0</label><br />"
            html &= "<label style='color:white' id='labsteals1'>Steals : 0</label><br />"
            html &= "<label style='color:white' id='labturnovers1'>Turnovers : 0</label><br />"
            ' Each stat label starts at 0 and ends in a line break. The twelve labels therefore
            ' stack one per line inside the fixed-position list.
            html &= "<label style='color:white' id='labfg1'>Field Goals : 0</label><br />"
            html &= "<label style='color:white' id='labfgpct1'>Field Goal Pct : 0</label><br />"
            html &= "<label style='color:white' id='labft1'>Free Throws : 0</label><br />"
            html &= "<label style='color:white' id='labftpct1'>Free Throw Pct : 0</label><br />"
            html &= "<label style='color:white' id='lab3p1'>3 Pointers : 0</label><br />"
            html &= "<label style='color:white' id='lab3ppct1'>3 Point Pct : 0</label><br />"
            html &= "</div>"
            html &= "</div>"
            webui.html("#visitorteamstats", html & "", False)

            ' The city and team name are joined and upper-cased for the header.
            html = "<label style='font-size:12px; font-family:League Spartan; color:white'>&nbsp;&nbsp;" & UCase(teamResults(0)("CityName") & " " & teamResults(0)("TeamName")) & "</label>"
            ' The header gets only the upper-cased city and team name. It is written after the
            ' stats panel but before teamResults is replaced with the home row, which the next
            ' query does.
            webui.html("#visitorheader", html & "", False)

            ' This overwrites teamResults with the home row, so the visitor row is no longer held.
            ' Every teamResults(0) read from here to the end of the branch refers to the home
            ' team. The same empty-result rule as the away query applies.
            teamResults = historicalDB.loadDataListSQL("SELECT * FROM ExhibitionTeams WHERE TeamID = " & HomeTeamTemp)

            ' teamcolor and tempcolor are reused for the home team. All visitor markup that needs
            ' the visitor colour has to be built before these two lines run.
            teamcolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(teamResults(0)("PrimeColor")))
            tempcolor = ColorTranslator.FromOle(teamResults(0)("PrimeColor"))

            ' The home team chooses its set with the same 0, 1, 2 scheme, from HomeJerseyTemp. The
            ' two sides choose independently, so nothing here stops both from wearing the same
            ' set.
            If HomeJerseyTemp = 0 Then
                HomeJersey = "disk://graphics/jerseys/" & teamResults(0)("HomeJerseyPath")
                HomeNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(teamResults(0)("HomeNoColor")))
            ElseIf HomeJerseyTemp = 1 Then
                HomeJersey = "disk://graphics/jerseys/" & teamResults(0)("AwayJerseyPath")
                HomeNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(teamResults(0)("AwayNoColor")))
            ElseIf HomeJerseyTemp = 2 Then
                HomeJersey = "disk://graphics/jerseys/" & teamResults(0)("AltJerseyPath")
                HomeNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(teamResults(0)("AltNoColor")))
            End If

            html = ""
            html &= "<div style='background-color: rgba(" & tempcolor.R & ", " & tempcolor.G & ", " & tempcolor.B & ", 0.5); width:451px; height:1080px'>"
            ' The home logo spans 1470 to 1920 px. This mirrors the visitor logo at 0 to 450
            ' across a 1920 px wide layout.
            html &= "<img style='position:fixed; left:1470px; top:315px; width:450px; height:450px; opacity:0.2' src=disk://graphics/logos/" & teamResults(0)("LogoPath") & ">"
            html &= "</div>"
            ' The home side panel is the same 451 by 1080 tinted div as the visitor's. Only the
            ' logo offset and the target id differ.
            webui.html("#homeside", html & "", False)

            html = ""
            ' Every home offset in this score bar is the visitor's offset plus the 411 px bar
            ' width: 471 becomes 882, 756 becomes 1167, 455 becomes 866, and the logo's 575
            ' becomes 986.
            html &= "<div style='background-color:" & teamcolor & "; width:411px; height:61px'>"
            html &= "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:882px; top:640px; margin-top:-10px'>" & UCase(teamResults(0)("TeamAbbrev")) & "</label>"
            html &= "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:1167px; top:640px; margin-top:-10px' id='homescore'>0</label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:866px; top:705px; margin-top:-2px' id='homeposs'></label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:932px; top:705px; margin-top:-2px' id='hometimeouts'>TO : 6</label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:1133px; top:705px; margin-top:-2px' id='homefouls'>FOULS : 0</label>"
            html &= "</div>"
            ' The home logo at left 986 is centred at 986 + 75 = 1061 px. That is 411 px right of
            ' the visitor logo's centre at 650, matching the bar shift.
            html &= "<img style='position:fixed; left:986px; top:589px; width:150px; height:150px' src=disk://graphics/logos/" & teamResults(0)("LogoPath") & ">"
            webui.html("#homescorearea", html & "", False)

            html = ""
            ' The home stats panel is the visitor's panel moved 720 px to the right: 453 becomes
            ' 1173 and 518 becomes 1238.
            html &= "<div style='background-color: rgba(" & tempcolor.R & ", " & tempcolor.G & ", " & tempcolor.B & ", 0.5); width:299px; height:260px'>"
            html &= "<label style='font-size:18px; font-family:League Spartan; color:white; position:fixed; left:1173px; top:823px'>&nbsp;&nbsp;<i class='chart bar icon'></i>TEAM STATS</label>"
            html &= "<div style='position:fixed; left:1238px; top:840px'>"
            html &= "<label style='color:white' id='labassists0'>Assists : 0</label><br />"
            html &= "<label style='color:white' id='laboffrebs0'>Off Rebounds : 0</label><br />"
            html &= "<label style='color:white' id='labrebs0'>Total Rebounds : 0</label><br />"
            html &= "<label style='color:white' id='labblocks0'>Blocks : 0</label><br />"
            html &= "<label style='color:white' id='labsteals0'>Steals : 0</label><br />"
            html &= "<label style='color:white' id='labturnovers0'>Turnovers : 0</label><br />"
            html &= "<label style='color:white' id='labfg0'>Field Goals : 0</label><br />"
            html &= "<label style='color:white' id='labfgpct0'>Field Goal Pct : 0</label><br />"
            html &= "<label style='color:white' id='labft0'>Free Throws : 0</label><br />"
            html &= "<label style='color:white' id='labftpct0'>Free Throw Pct : 0</label><br />"
            html &= "<label style='color:white' id='lab3p0'>3 Pointers : 0</label><br />"
            html &= "<label style='color:white' id='lab3ppct0'>3 Point Pct : 0</label><br />"
            html &= "</div>"
            html &= "</div>"
            webui.html("#hometeamstats", html & "", False)

            ' The home header follows the visitor header exactly. It takes city and team name from
            ' the home row, joins them with one space and upper-cases the result.
            html = "<label style='font-size:12px; font-family:League Spartan; color:white'>&nbsp;&nbsp;" & UCase(teamResults(0)("CityName") & " " & teamResults(0)("TeamName")) & "</label>"
            webui.html("#homeheader", html & "", False)

            ' teamResults now holds the home team's row, so the court comes from the home team. If
            ' its court image is not found under app\disk\graphics\courts, court-default2.jpg is
            ' used instead.
            If fileExists(My.Application.Info.DirectoryPath & "\app\disk\graphics\courts\" & teamResults(0)("CourtPath")) Then
                CourtBack = "<img src=disk://graphics/courts/" & teamResults(0)("CourtPath") & ">"
            Else
                CourtBack = "<img src=disk://graphics/courts/court-default2.jpg>"
            End If

        ElseIf GamePlayType <> 6 Then

            ' This branch handles every GamePlayType except 0, 100 and 6. Both teams come from
            ' TeamList by AwayTeamTemp and HomeTeamTemp instead of from a database query.
            Dim Away As clsTeam = TeamList.Item(AwayTeamTemp)
            ' clsTeam gives the same colour and jersey fields as the exhibition row through
            ' properties and Get accessors. The steps below follow the exhibition branch one for
            ' one, including the OLE-to-HTML conversions.
            teamcolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Away.PrimeColor))
            tempcolor = ColorTranslator.FromOle(Away.PrimeColor)

            If AwayJerseyTemp = 0 Then
                AwayJersey = "disk://graphics/jerseys/" & Away.GetHomeJerseyPath
                AwayNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Away.HomeNoColor))
            ElseIf AwayJerseyTemp = 1 Then
                AwayJersey = "disk://graphics/jerseys/" & Away.GetAwayJerseyPath
                AwayNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Away.AwayNoColor))
            ElseIf AwayJerseyTemp = 2 Then
                AwayJersey = "disk://graphics/jerseys/" & Away.GetAltJerseyPath
                AwayNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Away.AltNoColor))
            End If

            html = ""
            ' The visitor side panel, score bar, stats panel and header below repeat the
            ' exhibition markup with the same ids and offsets. Only the data source of each value
            ' changes.
            html &= "<div style='background-color: rgba(" & tempcolor.R & ", " & tempcolor.G & ", " & tempcolor.B & ", 0.5); width:451px; height:1080px'>"
            html &= "<img style='position:fixed; left:0px; top:315px; width:450px; height:450px; opacity:0.2' src=disk://graphics/logos/" & Away.GetLogoPath & ">"
            html &= "</div>"
            webui.html("#visitorside", html & "", False)

            html = ""
            html &= "<div style='background-color:" & teamcolor & "; width:411px; height:61px'>"
            html &= "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:471px; top:640px; margin-top:-10px'>" & UCase(Away.GetTeamAbbrev) & "</label>"
            html &= "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:756px; top:640px; margin-top:-10px' id='awayscore'>0</label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:455px; top:705px; margin-top:-2px' id='awayposs'></label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:521px; top:705px; margin-top:-2px' id='awaytimeouts'>TO : 6</label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:722px; top:705px; margin-top:-2px' id='awayfouls'>FOULS : 0</label>"
            html &= "</div>"

            html &= "<img style='position:fixed; left:575px; top:589px; width:150px; height:150px' src=disk://graphics/logos/" & Away.GetLogoPath & ">"
            webui.html("#visitorscorearea", html & "", False)

            html = ""
            html &= "<div style='background-color: rgba(" & tempcolor.R & ", " & tempcolor.G & ", " & tempcolor.B & ", 0.5); width:299px; height:260px'>"
            html &= "<label style='font-size:18px; font-family:League Spartan; color:white; position:fixed; left:453px; top:823px'>&nbsp;&nbsp;<i class='chart bar icon'></i>TEAM STATS</label>"
            html &= "<div style='position:fixed; left:518px; top:840px'>"
            html &= "<label style='color:white' id='labassists1'>Assists : 0</label><br />"
            html &= "<label style='color:white' id='laboffrebs1'>Off Rebounds : 0</label><br />"
            html &= "<label style='color:white' id='labrebs1'>Total Rebounds : 0</label><br />"
            html &= "<label style='color:white' id='labblocks1'>Blocks : 0</label><br />"
            html &= "<label style='color:white' id='labsteals1'>Steals : 0</label><br />"
            html &= "<label style='color:white' id='labturnovers1'>Turnovers : 0</label><br />"
            html &= "<label style='color:white' id='labfg1'>Field Goals : 0</label><br />"
            html &= "<label style='color:white' id='labfgpct1'>Field Goal Pct : 0</label><br />"
            html &= "<label style='color:white' id='labft1'>Free Throws : 0</label><br />"
            html &= "<label style='color:white' id='labftpct1'>Free Throw Pct : 0</label><br />"
            html &= "<label style='color:white' id='lab3p1'>3 Pointers : 0</label><br />"
            html &= "<label style='color:white' id='lab3ppct1'>3 Point Pct : 0</label><br />"
            html &= "</div>"
            html &= "</div>"
            webui.html("#visitorteamstats", html & "", False)

            ' Like the exhibition header, this joins the city and team name with one space before
            ' upper-casing. The summer branch differs and uses the team name alone.
            html = "<label style='font-size:12px; font-family:League Spartan; color:white'>&nbsp;&nbsp;" & UCase(Away.GetCityName & " " & Away.GetTeamName) & "</label>"
            webui.html("#visitorheader", html & "", False)

            ' Setting this to Nothing only drops the local reference. The team object in TeamList
            ' is unchanged.
            Away = Nothing

            ' The home team is read only after all visitor markup is written, because teamcolor,
            ' tempcolor and html are reused for it.
            Dim Home As clsTeam = TeamList.Item(HomeTeamTemp)
            teamcolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Home.PrimeColor))
            tempcolor = ColorTranslator.FromOle(Home.PrimeColor)

            If HomeJerseyTemp = 0 Then
                HomeJersey = "disk://graphics/jerseys/" & Home.GetHomeJerseyPath
                HomeNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Home.HomeNoColor))
            ElseIf HomeJerseyTemp = 1 Then
                HomeJersey = "disk://graphics/jerseys/" & Home.GetAwayJerseyPath
                HomeNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Home.AwayNoColor))
            ElseIf HomeJerseyTemp = 2 Then
                HomeJersey = "disk://graphics/jerseys/" & Home.GetAltJerseyPath
                HomeNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Home.AltNoColor))
            End If

            html = ""
            html &= "<div style='background-color: rgba(" & tempcolor.R & ", " & tempcolor.G & ", " & tempcolor.B & ", 0.5); width:451px; height:1080px'>"
            html &= "<img style='position:fixed; left:1470px; top:315px; width:450px; height:450px; opacity:0.2' src=disk://graphics/logos/" & Home.GetLogoPath & ">"
            html &= "</div>"
            webui.html("#homeside", html & "", False)

            html = ""
            html &= "<div style='background-color:" & teamcolor & "; width:411px; height:61px'>"
            html &= "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:882px; top:640px; margin-top:-10px'>" & UCase(Home.GetTeamAbbrev) & "</label>"
            html &= "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:1167px; top:640px; margin-top:-10px' id='homescore'>0</label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:866px; top:705px; margin-top:-2px' id='homeposs'></label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:932px; top:705px; margin-top:-2px' id='hometimeouts'>TO : 6</label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:1133px; top:705px; margin-top:-2px' id='homefouls'>FOULS : 0</label>"
            html &= "</div>"

            html &= "<img style='position:fixed; left:986px; top:589px; width:150px; height:150px' src=disk://graphics/logos/" & Home.GetLogoPath & ">"
            webui.html("#homescorearea", html & "", False)

            html = ""
            html &= "<div style='background-color: rgba(" & tempcolor.R & ", " & tempcolor.G & ", " & tempcolor.B & ", 0.5); width:299px; height:260px'>"
            html &= "<label style='font-size:18px; font-family:League Spartan; color:white; position:fixed; left:1173px; top:823px'>&nbsp;&nbsp;<i class='chart bar icon'></i>TEAM STATS</label>"
            html &= "<div style='position:fixed; left:1238px; top:840px'>"
            html &= "<label style='color:white' id='labassists0'>Assists : 0</label><br />"
            html &= "<label style='color:white' id='laboffrebs0'>Off Rebounds : 0</label><br />"
            html &= "<label style='color:white' id='labrebs0'>Total Rebounds : 0</label><br />"
            html &= "<label style='color:white' id='labblocks0'>Blocks : 0</label><br />"
            html &= "<label style='color:white' id='labsteals0'>Steals : 0</label><br />"
            html &= "<label style='color:white' id='labturnovers0'>Turnovers : 0</label><br />"
            html &= "<label style='color:white' id='labfg0'>Field Goals : 0</label><br />"
            html &= "<label style='color:white' id='labfgpct0'>Field Goal Pct : 0</label><br />"
            html &= "<label style='color:white' id='labft0'>Free Throws : 0</label><br />"
            html &= "<label style='color:white' id='labftpct0'>Free Throw Pct : 0</label><br />"
            html &= "<label style='color:white' id='lab3p0'>3 Pointers : 0</label><br />"
            html &= "<label style='color:white' id='lab3ppct0'>3 Point Pct : 0</label><br />"
            html &= "</div>"
            html &= "</div>"
            webui.html("#hometeamstats", html & "", False)

            html = "<label style='font-size:12px; font-family:League Spartan; color:white'>&nbsp;&nbsp;" & UCase(Home.GetCityName & " " & Home.GetTeamName) & "</label>"
            webui.html("#homeheader", html & "", False)

            If fileExists(League.GetCourtPath + Home.GetCourtPath) Then
                CourtBack = "<img src=disk://graphics/courts/" & Home.GetCourtPath & ">"
            Else
                CourtBack = "<img src=disk://graphics/courts/court-default2.jpg>"
            End If

            Home = Nothing
        Else

            ' Mode 6 reads both teams from SummerTeamList by the same AwayTeamTemp and
            ' HomeTeamTemp indexes. The panel layout and every element id match the other two
            ' branches.
            Dim Away As clsTeam = SummerTeamList.Item(AwayTeamTemp)
            teamcolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Away.PrimeColor))
            tempcolor = ColorTranslator.FromOle(Away.PrimeColor)

            If AwayJerseyTemp = 0 Then
                AwayJersey = "disk://graphics/jerseys/" & Away.GetHomeJerseyPath
                AwayNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Away.HomeNoColor))
            ElseIf AwayJerseyTemp = 1 Then
                AwayJersey = "disk://graphics/jerseys/" & Away.GetAwayJerseyPath
                AwayNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Away.AwayNoColor))
            ElseIf AwayJerseyTemp = 2 Then
                AwayJersey = "disk://graphics/jerseys/" & Away.GetAltJerseyPath
                AwayNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Away.AltNoColor))
            End If

            html = ""
            html &= "<div style='background-color: rgba(" & tempcolor.R & ", " & tempcolor.G & ", " & tempcolor.B & ", 0.5); width:451px; height:1080px'>"
            html &= "<img style='position:fixed; left:0px; top:315px; width:450px; height:450px; opacity:0.2' src=disk://graphics/logos/" & Away.GetLogoPath & ">"
            html &= "</div>"
            webui.html("#visitorside", html & "", False)

            html = ""
            html &= "<div style='background-color:" & teamcolor & "; width:411px; height:61px'>"
            html &= "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:471px; top:640px; margin-top:-10px'>" & UCase(Away.GetTeamAbbrev) & "</label>"
            html &= "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:756px; top:640px; margin-top:-10px' id='awayscore'>0</label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:455px; top:705px; margin-top:-2px' id='awayposs'></label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:521px; top:705px; margin-top:-2px' id='awaytimeouts'>TO : 6</label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:722px; top:705px; margin-top:-2px' id='awayfouls'>FOULS : 0</label>"
            html &= "</div>"

            html &= "<img style='position:fixed; left:575px; top:589px; width:150px; height:150px' src=disk://graphics/logos/" & Away.GetLogoPath & ">"
            webui.html("#visitorscorearea", html & "", False)

            html = ""
            html &= "<div style='background-color: rgba(" & tempcolor.R & ", " & tempcolor.G & ", " & tempcolor.B & ", 0.5); width:299px; height:260px'>"
            html &= "<label style='font-size:18px; font-family:League Spartan; color:white; position:fixed; left:453px; top:823px'>&nbsp;&nbsp;<i class='chart bar icon'></i>TEAM STATS</label>"
            html &= "<div style='position:fixed; left:518px; top:840px'>"
            html &= "<label style='color:white' id='labassists1'>Assists : 0</label><br />"
            html &= "<label style='color:white' id='laboffrebs1'>Off Rebounds : 0</label><br />"
            html &= "<label style='color:white' id='labrebs1'>Total Rebounds : 0</label><br />"
            html &= "<label style='color:white' id='labblocks1'>Blocks : 0</label><br />"
            html &= "<label style='color:white' id='labsteals1'>Steals : 0</label><br />"
            html &= "<label style='color:white' id='labturnovers1'>Turnovers : 0</label><br />"
            html &= "<label style='color:white' id='labfg1'>Field Goals : 0</label><br />"
            html &= "<label style='color:white' id='labfgpct1'>Field Goal Pct : 0</label><br />"
            html &= "<label style='color:white' id='labft1'>Free Throws : 0</label><br />"
            html &= "<label style='color:white' id='labftpct1'>Free Throw Pct : 0</label><br />"
            html &= "<label style='color:white' id='lab3p1'>3 Pointers : 0</label><br />"
            html &= "<label style='color:white' id='lab3ppct1'>3 Point Pct : 0</label><br />"
            html &= "</div>"
            html &= "</div>"
            webui.html("#visitorteamstats", html & "", False)

            ' Summer teams are headed by team name only, with no city.
            html = "<label style='font-size:12px; font-family:League Spartan; color:white'>&nbsp;&nbsp;" & UCase(Away.GetTeamName) & "</label>"
            ' The visitor header is written before Away is released. After that point no visitor
            ' data is read again in this branch.
            webui.html("#visitorheader", html & "", False)

            Away = Nothing

            ' The home team follows the same order as in the TeamList branch: colours first, then
            ' the jersey set, then the four home fragments.
            Dim Home As clsTeam = SummerTeamList.Item(HomeTeamTemp)
            teamcolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Home.PrimeColor))
            tempcolor = ColorTranslator.FromOle(Home.PrimeColor)

            If HomeJerseyTemp = 0 Then
                HomeJersey = "disk://graphics/jerseys/" & Home.GetHomeJerseyPath
                HomeNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Home.HomeNoColor))
            ElseIf HomeJerseyTemp = 1 Then
                HomeJersey = "disk://graphics/jerseys/" & Home.GetAwayJerseyPath
                HomeNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Home.AwayNoColor))
            ElseIf HomeJerseyTemp = 2 Then
                HomeJersey = "disk://graphics/jerseys/" & Home.GetAltJerseyPath
                HomeNoColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(Home.AltNoColor))
            End If

            html = ""
            html &= "<div style='background-color: rgba(" & tempcolor.R & ", " & tempcolor.G & ", " & tempcolor.B & ", 0.5); width:451px; height:1080px'>"
            html &= "<img style='position:fixed; left:1470px; top:315px; width:450px; height:450px; opacity:0.2' src=disk://graphics/logos/" & Home.GetLogoPath & ">"
            html &= "</div>"
            webui.html("#homeside", html & "", False)

            html = ""
            html &= "<div style='background-color:" & teamcolor & "; width:411px; height:61px'>"
            html &= "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:882px; top:640px; margin-top:-10px'>" & UCase(Home.GetTeamAbbrev) & "</label>"
            html &= "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:1167px; top:640px; margin-top:-10px' id='homescore'>0</label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:866px; top:705px; margin-top:-2px' id='homeposs'></label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:932px; top:705px; margin-top:-2px' id='hometimeouts'>TO : 6</label>"
            html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:1133px; top:705px; margin-top:-2px' id='homefouls'>FOULS : 0</label>"
            html &= "</div>"

            html &= "<img style='position:fixed; left:986px; top:589px; width:150px; height:150px' src=disk://graphics/logos/" & Home.GetLogoPath & ">"
            webui.html("#homescorearea", html & "", False)

            html = ""
            html &= "<div style='background-color: rgba(" & tempcolor.R & ", " & tempcolor.G & ", " & tempcolor.B & ", 0.5); width:299px; height:260px'>"
            html &= "<label style='font-size:18px; font-family:League Spartan; color:white; position:fixed; left:1173px; top:823px'>&nbsp;&nbsp;<i class='chart bar icon'></i>TEAM STATS</label>"
            html &= "<div style='position:fixed; left:1238px; top:840px'>"
            html &= "<label style='color:white' id='labassists0'>Assists : 0</label><br />"
            html &= "<label style='color:white' id='laboffrebs0'>Off Rebounds : 0</label><br />"
            html &= "<label style='color:white' id='labrebs0'>Total Rebounds : 0</label><br />"
            html &= "<label style='color:white' id='labblocks0'>Blocks : 0</label><br />"
            html &= "<label style='color:white' id='labsteals0'>Steals : 0</label><br />"
            html &= "<label style='color:white' id='labturnovers0'>Turnovers : 0</label><br />"
            html &= "<label style='color:white' id='labfg0'>Field Goals : 0</label><br />"
            html &= "<label style='color:white' id='labfgpct0'>Field Goal Pct : 0</label><br />"
            html &= "<label style='color:white' id='labft0'>Free Throws : 0</label><br />"
            html &= "<label style='color:white' id='labftpct0'>Free Throw Pct : 0</label><br />"
            html &= "<label style='color:white' id='lab3p0'>3 Pointers : 0</label><br />"
            html &= "<label style='color:white' id='lab3ppct0'>3 Point Pct : 0</label><br />"
            html &= "</div>"
            html &= "</div>"
            webui.html("#hometeamstats", html & "", False)

            html = "<label style='font-size:12px; font-family:League Spartan; color:white'>&nbsp;&nbsp;" & UCase(Home.GetTeamName) & "</label>"
            webui.html("#homeheader", html & "", False)

            ' all star goes before seasons, so no need to check if a team logo file exists
            CourtBack = "<img src=disk://graphics/courts/court-default.jpg>"

            Home = Nothing

        End If

        ' The clock area is built once, after the team If, because its markup does not depend on
        ' the team source. Only the starting game clock depends on the mode.
        html = ""

        ' Modes 0 to 6 and 100 start the clock at 12:00, and every other mode starts at 10:00.
        If GamePlayType < 7 Or GamePlayType = 100 Then 'before asg they were all 12 min
            ' Mode 6 or 100 gives 12:00 and mode 7 gives 10:00. Any negative GamePlayType also
            ' passes the < 7 test and gets 12:00.
            html &= "<label style='font-family:Oswald; font-size:30px; color:black; position:fixed; left:1310px; top:639px; margin-top:-5px' id='gameclock'>12:00</label>"
        Else 'street, fan games, asg
            html &= "<label style='font-family:Oswald; font-size:30px; color:black; position:fixed; left:1310px; top:639px; margin-top:-5px' id='gameclock'>10:00</label>"
        End If

        ' The shot clock starts at 24 and the period label at 1ST QUARTER in every mode. Both are
        ' fixed at window offsets near the game clock at left 1310.
        html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:1435px; top:644px; margin-top:-2px' id='shotclock'>24</label>"
        html &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:1324px; top:674px; margin-top:-2px' id='quarter'>1ST QUARTER</label>"

        webui.html("#timearea", html & "", False)

        ' enter first play into game recap
        ' also needs to be carried over to in game screens
        If GamePlayType = 0 Or GamePlayType = 100 Then 'exhibition or all star
            ' Exhibition and all-star games open with this single line, with no arena and no team
            ' names.
            sGamePBP = "It's time for the opening tip"
        ElseIf GamePlayType <> 6 Then
            ' The arena comes from the home team, and the away city is named before the home city.
            sGamePBP = "Welcome to " & TeamList.Item(HomeTeamTemp).GetArena
            ' With arena A, away city B and home city C, the text reads Welcome to A, then
            ' Tonights game features, then B, then against, then C, then the opening-tip line.
            ' Each <br> starts a new line.
            sGamePBP &= "<br>" & "Tonights game features " & "<br>" & TeamList.Item(AwayTeamTemp).GetCityName() & "<br>" & " against " & "<br>" & TeamList.Item(HomeTeamTemp).GetCityName
            sGamePBP &= "<br>" & "It's time for the opening tip"
        ElseIf GamePlayType = 6 Then
            ' Summer games give no arena and name the teams by team name only, away first and home
            ' second, each on its own line.
            sGamePBP = "Welcome to tonight's game featuring the " & "<br>" & SummerTeamList.Item(AwayTeamTemp).GetTeamName() & "<br>" & " against the " & "<br>" & SummerTeamList.Item(HomeTeamTemp).GetTeamName
            sGamePBP &= "<br>" & "It's time for the opening tip"
        End If

        ' sGamePBP is written as HTML, so the <br> tags show as line breaks. It was emptied at the
        ' start of this method and is set again by one of the branches above in every mode.
        webui.html("#pbptxt", sGamePBP & "", False)

        'set jersey numbers
        If GamePlayType = 0 Or GamePlayType = 100 Then
            ' Exhibition and all-star jerseys all show 0.
            For i = 1 To 5
                AwayNumber(i) = 0
                HomeNumber(i) = 0
            Next
        ElseIf GamePlayType < 5 Or GamePlayType >= 7 Then
            ' With 0 and 100 handled first, this test sends modes 1 to 4 and 7 and above, other
            ' than 100, to TeamList. Modes 5 and 6 fall to the Else, which reads SummerTeamList.
            For i = 1 To 5
                ' GetDepthChart(i) gives an index into PlayerList for depth slot i. That player's
                ' JerseyNum becomes the number printed on jersey i for the same side.
                AwayNumber(i) = PlayerList(TeamList(AwayTeamTemp).GetDepthChart(i)).JerseyNum
                HomeNumber(i) = PlayerList(TeamList(HomeTeamTemp).GetDepthChart(i)).JerseyNum
            Next
        Else
            For i = 1 To 5
                ' PlayerList is indexed the same way here. Only the team list the depth charts
                ' come from is different.
                AwayNumber(i) = PlayerList(SummerTeamList(AwayTeamTemp).GetDepthChart(i)).JerseyNum
                HomeNumber(i) = PlayerList(SummerTeamList(HomeTeamTemp).GetDepthChart(i)).JerseyNum
            Next
        End If

        'Jerseys
        ' Since Background is slightly different, all 5 wil be save here, so AT THE END this will be set again or larger if background is larger than 1080
        html = CourtBack
        'Away
        html &= "<div class='jerseypic' style='position:absolute; top:303px; left:455px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgAway5'>"
        ' All five away jerseys use the same AwayJersey image and AwayNoColor number colour. Only
        ' the position, the ids and the printed number change from slot to slot.
        html &= "<image src='" & AwayJersey & "' style='max-width:50px; max-height:50px;'>"
        html &= "<div class='centerednumber'>"
        ' The label id labAwayNumber5 pairs with the div id imgAway5. A slot's picture and number
        ' share the same index, which is also the index into AwayNumber.
        html &= "<label style='font-family:League Spartan; font-size:15px; color:" & AwayNoColor & "' id='labAwayNumber5'>" & AwayNumber(5) & "</label>"
        html &= "</div>"
        html &= "</div>"
        ' LocationAway_L and LocationAway_T hold the same left and top values written into each
        ' away jersey's style above. If a jersey is moved in the markup, move it here too, or the
        ' stored position and the drawn one will differ.
        LocationAway_L(5) = 455
        LocationAway_T(5) = 303

        ' Slots 4 and 3 stand level with slot 5's left edge, at 455 and 456 px. Slot 4 is 78 px
        ' above slot 5 (303 - 225) and slot 3 is 77 px below it (380 - 303).
        html &= "<div class='jerseypic' style='position:absolute; top:225px; left:455px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgAway4'>"
        html &= "<image src='" & AwayJersey & "' style='max-width:50px; max-height:50px;'>"
        html &= "<div class='centerednumber'>"
        html &= "<label style='font-family:League Spartan; font-size:15px; color:" & AwayNoColor & "' id='labAwayNumber4'>" & AwayNumber(4) & "</label>"
        html &= "</div>"
        html &= "</div>"
        LocationAway_L(4) = 455
        LocationAway_T(4) = 225

        html &= "<div class='jerseypic' style='position:absolute; top:380px; left:456px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgAway3'>"
        html &= "<image src='" & AwayJersey & "' style='max-width:50px; max-height:50px;'>"
        html &= "<div class='centerednumber'>"
        html &= "<label style='font-family:League Spartan; font-size:15px; color:" & AwayNoColor & "' id='labAwayNumber3'>" & AwayNumber(3) & "</label>"
        html &= "</div>"
        html &= "</div>"
        LocationAway_L(3) = 456
        LocationAway_T(3) = 380

        ' Slot 2 at left 243 is the farthest left of the away group. Slot 1 at 330 stands between
        ' it and the three jerseys near 455.
        html &= "<div class='jerseypic' style='position:absolute; top:286px; left:243px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgAway2'>"
        html &= "<image src='" & AwayJersey & "' style='max-width:50px; max-height:50px;'>"
        html &= "<div class='centerednumber'>"
        html &= "<label style='font-family:League Spartan; font-size:15px; color:" & AwayNoColor & "' id='labAwayNumber2'>" & AwayNumber(2) & "</label>"
        html &= "</div>"
        html &= "</div>"
        LocationAway_L(2) = 243
        LocationAway_T(2) = 286

        html &= "<div class='jerseypic' style='position:absolute; top:297px; left:330px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgAway1'>"
        html &= "<image src='" & AwayJersey & "' style='max-width:50px; max-height:50px;'>"
        html &= "<div class='centerednumber'>"
        html &= "<label style='font-family:League Spartan; font-size:15px; color:" & AwayNoColor & "' id='labAwayNumber1'>" & AwayNumber(1) & "</label>"
        html &= "</div>"
        html &= "</div>"
        LocationAway_L(1) = 330
        LocationAway_T(1) = 297

        'home
        html &= "<div class='jerseypic' style='position:absolute; top:303px; left:525px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgHome5'>"
        ' The home group mirrors the away group around the ball, but slots 4 and 3 swap rows. Home
        ' 4 is at top 380 and home 3 at top 225, while away 4 is at 225 and away 3 at 380.
        html &= "<image src='" & HomeJersey & "' style='max-width:50px; max-height:50px;'>"
        html &= "<div class='centerednumber'>"
        html &= "<label style='font-family:League Spartan; font-size:15px; color:" & HomeNoColor & "' id='labHomeNumber5'>" & HomeNumber(5) & "</label>"
        html &= "</div>"
        html &= "</div>"
        ' Home jersey 5 starts at left 525, top 303, which is 70 px right of away jersey 5 at 455,
        ' 303. The ball at left 502 sits between those two for the opening tip.
        LocationHome_L(5) = 525
        LocationHome_T(5) = 303

        html &= "<div class='jerseypic' style='position:absolute; top:380px; left:526px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgHome4'>"
        html &= "<image src='" & HomeJersey & "' style='max-width:50px; max-height:50px;'>"
        html &= "<div class='centerednumber'>"
        html &= "<label style='font-family:League Spartan; font-size:15px; color:" & HomeNoColor & "' id='labHomeNumber4'>" & HomeNumber(4) & "</label>"
        html &= "</div>"
        html &= "</div>"
        LocationHome_L(4) = 526
        LocationHome_T(4) = 380

        html &= "<div class='jerseypic' style='position:absolute; top:225px; left:525px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgHome3'>"
        html &= "<image src='" & HomeJersey & "' style='max-width:50px; max-height:50px;'>"
        html &= "<div class='centerednumber'>"
        html &= "<label style='font-family:League Spartan; font-size:15px; color:" & HomeNoColor & "' id='labHomeNumber3'>" & HomeNumber(3) & "</label>"
        html &= "</div>"
        html &= "</div>"
        LocationHome_L(3) = 525
        LocationHome_T(3) = 225

        ' Slots 2 and 1 stand to the right, at 744 and 639, both at top 303, level with home slot
        ' 5. Slot 2 is the farthest right, mirroring away slot 2 on the far left.
        html &= "<div class='jerseypic' style='position:absolute; top:303px; left:744px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgHome2'>"
        html &= "<image src='" & HomeJersey & "' style='max-width:50px; max-height:50px;'>"
        html &= "<div class='centerednumber'>"
        html &= "<label style='font-family:League Spartan; font-size:15px; color:" & HomeNoColor & "' id='labHomeNumber2'>" & HomeNumber(2) & "</label>"
        html &= "</div>"
        html &= "</div>"
        LocationHome_L(2) = 744
        LocationHome_T(2) = 303

        html &= "<div class='jerseypic' style='position:absolute; top:303px; left:639px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgHome1'>"
        html &= "<image src='" & HomeJersey & "' style='max-width:50px; max-height:50px;'>"
        html &= "<div class='centerednumber'>"
        html &= "<label style='font-family:League Spartan; font-size:15px; color:" & HomeNoColor & "' id='labHomeNumber1'>" & HomeNumber(1) & "</label>"
        html &= "</div>"
        html &= "</div>"
        LocationHome_L(1) = 639
        LocationHome_T(1) = 303

        'ball
        html &= "<div class='ballpic' style='position:absolute; top:314px; left:502px; padding-left:0; padding-top:0; max-width:18px; max-height:18px;' id='imgball'>"
        html &= "<image src='app://html/images/gamescreen/ball.png'>"
        html &= "</div>"
        ' These must match the top 314 and left 502 in the ball's style, as with the jersey
        ' positions.
        LocationBall_L = 502
        LocationBall_T = 314

        'ref for intros
        html &= "<div class='refpic' style='position:absolute; top:70px; left:440px; padding-left:0; padding-top:0; max-width:90px; max-height:90px;' id='imgref'>"
        ' The referee picture is placed at left 440, top 70, above the jersey rows, and is limited
        ' to 90 px in each direction.
        html &= "<image src=''>"
        html &= "</div>"

        ' CourtBack comes first in the court markup, ahead of the jerseys, the ball and the
        ' referee.
        webui.html("#court", html & "", False)

        ' start clock
        HalftimeTimer = New System.Timers.Timer
        ' onHalftimeTimerEvent is attached to Elapsed. With AutoReset True and Interval 1000, the
        ' event repeats about once a second instead of firing once, and System.Timers.Timer raises
        ' it on a thread-pool thread. A new System.Timers.Timer is not enabled by default, and
        ' nothing in this method calls Start or sets Enabled.
        AddHandler HalftimeTimer.Elapsed, AddressOf onHalftimeTimerEvent
        HalftimeTimer.AutoReset = True
        HalftimeTimer.Interval = 1000
        ' intCount is set back to 0 before the timer can fire.
        intCount = 0

        ' Initial Settings for game, load variables/stop dialog boxes
        GameSimSpeed = 5
        ' These settings are reset on every load, so choices made during the last game do not
        ' carry into this one.
        FastForward = False
        ' sGameOver holds the text No, not a Boolean, so it is tested by comparing strings.
        sGameOver = "No"
        AutoSub = False
        ' A new game starts with stops pausing, the halftime display on and sounds on, while
        ' fast-forward and automatic substitution start off.
        PauseAtStops = True
        ShowHalf = True
        GameSounds = True

        'clear plays from last game
        GCcount = 0
        ' Only slots 1 to 20 are cleared. With GCcount at 0, the play list starts empty.
        For i = 1 To 20
            ' The four arrays are cleared together at each index i. This keeps entry i's time,
            ' team, play and score in step for the new game.
            GCtime(i) = ""
            GCteam(i) = ""
            GCplay(i) = ""
            GCscore(i) = ""
        Next

        ' This runs last, after every page element and all the reset settings above are in place.
        InitializeGame()

    End Sub

End Class
