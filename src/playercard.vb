' Builds and shows a modal player card for the player whose ID is held in the global
' g_SelectedPID. OnShowFromLink sets that ID from a link's query string, and, when card ordering
' is on, it also records the player's position in CardOrder. OnShow then fills the window's centre
' region with the league logo and name and the right region with the current date. It calls
' ShowPlayerCard, which assembles one HTML string from the player, team, injury and stats lists
' and writes it into the #playercardheader element. The JavaScript hook vbDisplayPlayerCard runs
' last, once that markup is in place.
Imports ElectricUI

Partial Public Class playercard
    Implements IPageModal

    ''' <summary>
    ''' Set on every ShowPlayerCard call to the chosen team's primary colour as an HTML colour
    ''' string, or to #000000 when there is no team; this value drives the card's background colour
    ''' and gradient.
    ''' </summary>
    Dim sColor As String
    Dim sColor2 As String
    Dim sColor3 As String
    Dim sColor4 As String
    Dim sColor5 As String
    Dim sColor6 As String

    ''' <summary>
    ''' The playerID query value goes through CInt, so it must be numeric. Array.IndexOf returns -1
    ''' when the ID is not in CardOrder, so CardLocation becomes -1 for a player outside the ordered
    ''' list.
    ''' </summary>
    Public Sub OnShowFromLink(webui As WebUI, activePageHandler As IPageHandler, quueryStringParams As Dictionary(Of String, Object))
        g_SelectedPID = CInt(quueryStringParams("playerID"))
        If UseCardOrder Then CardLocation = Array.IndexOf(CardOrder, g_SelectedPID)
    End Sub
    Public Sub OnHostPageLoad(webui As WebUI, activePageHandler As IPageHandler)
    End Sub
    Public Sub OnHostPageCloseDown(webui As WebUI)
    End Sub
    ''' <summary>
    ''' The logo is shown only if its file exists under the league logo path; otherwise only the
    ''' league name appears. ShowPlayerCard must finish before the JavaScript call so that the
    ''' script finds the new markup.
    ''' </summary>
    Public Sub OnShow(webui As WebUI, activePageHandler As IPageHandler, params As Object) Implements IPageModal.OnShow
        Dim LeagueName As String = ModGlobals.League.GetLeagueName(ModGlobals.League.LeagueLoaded)

        If ModGlobals.fileExists(ModGlobals.League.GetLogoPath() & ModGlobals.League.GetLeagueLogoPath(ModGlobals.League.LeagueLoaded)) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & ModGlobals.League.GetLeagueLogoPath(ModGlobals.League.LeagueLoaded) & "> " & LeagueName)
        Else
            webui.setCenterWindowRegion(LeagueName)
        End If

        Dim sDate As String = ModGlobals.GetToday()
        webui.setRightWindowRegion(sDate)

        ShowPlayerCard()

        g_webUI.executeJavaScript("vbDisplayPlayerCard()")
    End Sub
    Public Sub OnClose(webui As WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnClose
    End Sub
    ''' <summary>
    ''' Works inside a With block on the selected player and builds each display fragment first:
    ''' background, colours, jersey, injury, experience, draft, position and team name, then
    ''' ratings. It then concatenates the fixed layout around those fragments. Nothing is assigned
    ''' as a return value; the output is the HTML written to the page.
    ''' </summary>
    Private Function ShowPlayerCard()
        Dim sHTML As String
        With PlayerList.Item(g_SelectedPID)
        .GetUniqueID()

        Dim iTeam As Integer
        ' An inactive player on one of teams 1 to 32 is drawn with his team's affiliate. For
        ' example, TeamID 5 with AffilID 40 gives iTeam 40, which then picks the logo, colours,
        ' jersey, experience type and stats list below. Because And does not short-circuit, both
        ' conditions are always evaluated.
        If .TeamID <= 32 And .Inactive Then
            iTeam = TeamList.Item(.TeamID).AffilID
        Else
            iTeam = .TeamID
        End If

        Dim BG As String
        ' An iTeam of 0 or less means no team, so the card falls back to a country flag or the
        ' default league logo with a black and white colour pair.
        If iTeam > 0 Then
            BG = "disk://graphics/logos/" + TeamList.Item(iTeam).GetLogoPath
            sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iTeam).PrimeColor))
            sColor2 = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iTeam).SecondColor))
        Else
            ' A country flag is used only when Country is above 1 and experience index 1 is zero;
            ' if the flag file is missing, BG is left empty and the background image gets an empty
            ' src.
            If .Country > 1 And .GetExperience(1) = 0 Then
                If fileExists(My.Application.Info.DirectoryPath + "/app/disk/graphics/flags/" + ModGlobals.CountryList.Item(.Country).GetCollegeLogo) = True Then
                    BG = "disk://graphics/flags/" + ModGlobals.CountryList.Item(.Country).GetCollegeLogo
                Else
                    BG = ""
                End If
            Else
                BG = "disk://graphics/logos/DDSPB.png"
            End If

            sColor = "#000000"
            sColor2 = "#FFFFFF"
        End If

        ' When the translated primary colour comes back as the name Black rather than a hex code,
        ' it is replaced with the same hex black and white pair that is used for players without a
        ' team.
        If sColor = "Black" Then
            sColor = "#000000"
            sColor2 = "#FFFFFF"
        End If

        Dim Jersey As String
        ' A jersey overlay is added only for generated faces (photo path starting "fac/") or the
        ' default photo. Real photos get an empty jersey src. The team jersey file shares its name
        ' with the team's logo file, and FA.png is used when that file is missing or there is no
        ' team.
        If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
            If iTeam > 0 Then
                If fileExists(My.Application.Info.DirectoryPath + "/app/disk/graphics/players/jerseys/" + TeamList.Item(iTeam).GetLogoPath()) Then
                    Jersey = "disk://graphics/players/jerseys/" + TeamList.Item(iTeam).GetLogoPath()
                Else
                    Jersey = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                Jersey = "disk://graphics/players/jerseys/FA.png"
            End If
        Else
            Jersey = ""
        End If

        Dim Injury As String
        ' InjuryCode 2 or below is labelled PROB and anything higher OUT. The return date is
        ' GameDate plus TimeInjured, so 5 days shows as "(PROB - 5 DAYS UNTIL <date>)". UCase also
        ' uppercases the closing tag, which HTML accepts.
        If .InjuryID > 0 Then
            Injury = "<div class='ui red mini label' style='margin-left:20px'><i class='user injured white icon'></i>"
            If InjuryList.Item(.InjuryID).InjuryCode <= 2 Then
                Injury = Injury + UCase(InjuryList.Item(.InjuryID).GetInjuryName() + " (PROB - " + CStr(.TimeInjured) + " days until " + ConvertDate(League.GameDate + .TimeInjured) + ")</div>")
            Else
                Injury = Injury + UCase(InjuryList.Item(.InjuryID).GetInjuryName() + " (OUT - " + CStr(.TimeInjured) + " days, return " + ConvertDate(League.GameDate + .TimeInjured) + ")</div>")
            End If
        Else
            Injury = ""
        End If

        Dim SaveExp As String
        ' Teams up to NumTeams show plain experience from index 1. Teams above NumTeams but at
        ' most 64 add the save name, so with NumTeams 30 and iTeam 40, a 3 gives "3 YEARS <name>
        ' EXP". Teams above 64 read experience index 2 instead.
        If iTeam <= 64 Then
            If iTeam <= League.NumTeams Then
                If .GetExperience(1) = 0 Then
                    SaveExp = "ROOKIE"
                Else
                    SaveExp = CStr(.GetExperience(1)) + " YEARS"
                End If
            Else
                If .GetExperience(1) = 0 Then
                    SaveExp = "0 YEARS " & League.GetSaveName(1) & " EXP"
                Else
                    SaveExp = CStr(.GetExperience(1)) + " YEARS " & League.GetSaveName(1) & " EXP"
                End If
            End If
        Else
            If .GetExperience(2) = 0 Then
                SaveExp = "ROOKIE"
            Else
                SaveExp = CStr(.GetExperience(2)) + " YEARS"
            End If
        End If
        Dim DraftPick As String
        ' A DraftRound of 0 or less is shown as UNDRAFTED whatever DraftPick holds.
        If .DraftRound > 0 Then
            DraftPick = "ROUND " + CStr(.DraftRound) + " - PICK " + CStr(.DraftPick)
        Else
            DraftPick = "UNDRAFTED"
        End If
        Dim Pos As String
        Dim TeamFullName As String
        ' This uses the player's own TeamID, not iTeam, so an inactive player shows his own team's
        ' name while the colours and logo come from the affiliate. Free agents get no jersey
        ' number.
        If .TeamID > 0 Then
            Pos = " #" + CStr(.JerseyNum) + " - " + UCase(ConvertFullPosition(.Position))
            TeamFullName = UCase(TeamList.Item(.TeamID).GetCityName + " " + TeamList.Item(.TeamID).GetTeamName())
        Else
            Pos = UCase(ConvertFullPosition(.Position))
            TeamFullName = "FREE AGENT"
        End If
        ' The rights-holder city is appended directly after the team name with no separator, so
        ' any spacing has to come from the appended text itself.
        If .RightsHeld > 0 Then
            TeamFullName = TeamFullName + UCase("Rights Held by " + TeamList.Item(.RightsHeld).GetCityName)
        End If
        Dim flagCode As String
        flagCode = GetFlagCode(.PlayerID, 1)

        Dim PlayerRating As Integer
        PlayerRating = GetRating(.PlayerID)
        Dim PlayerPotential As Integer
        PlayerPotential = GetRatingPot(.PlayerID)
        ' Potential is raised to at least the current rating, so the potential stars never show
        ' fewer than the current ones; for example, rating 70 with potential 65 displays 70 for
        ' both.
        If PlayerRating > PlayerPotential Then
            PlayerPotential = PlayerRating
        End If

        Dim strRating As String
        strRating = GetPCRatingStarCodeMed(PlayerRating, "#FFFFFF")

        Dim strPot As String
        strPot = GetPCRatingStarCodeMed(PlayerPotential, "#F8F8F8")

        ' The outer div is opened here and closed only after the With block. Its fixed 1720px
        ' width and negative margins offset the modal's padding, and the gradient fades the team
        ' colour towards half-transparent black.
        sHTML = "<div style='width:1720px; margin-top:-17px; margin-left:-17px; background-color:" + sColor + "; background-image: linear-gradient(to bottom, " + sColor + " , rgba(0,0,0,0.5));'>"
        sHTML = sHTML + "<div class='ui six column grid' style='height:200px; overflow:hidden; position:relative;'>"
        sHTML = sHTML + "<div class='ui column' style='width:3%'>"
        ' The background logo or flag is drawn large and at 0.2 opacity behind the grid; the same
        ' BG path is reused as the small icon in the team header line.
        sHTML = sHTML + "<img style='position:absolute; left:75px; top:-100px; width:400px; height:400px; opacity:0.2' src=" + BG + ">"
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "<div class='ui column' style='width:12%'>"
        sHTML = sHTML + "<div class='image' style='margin-top:17px'>"
        sHTML = sHTML + "<div class='parent'>"
        sHTML = sHTML + "<div class='imgPhoto'>"
        ' The photo and jersey images sit in the same parent container, so the jersey (when not
        ' empty) can be layered with a generated face by the page's CSS classes.
        sHTML = sHTML + "<image src='disk://graphics/players/" + .GetPhoto() + "' style='max-width:231px; max-height:169px';>"
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "<div class='imgJersey'>"
        sHTML = sHTML + "<image src='" + Jersey + "' style='max-width:231px; max-height:169px'>"
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "<div class='ui column' style='width:26%'>"
        sHTML = sHTML + "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:20px'>" + UCase(.GetFirstName) + " </p>"
        'Longer last names get a smaller font
        If .GetLastName.Length <= 13 Then
            sHTML = sHTML + "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:-70px'><b>" + UCase(.GetLastName) + "</b></p>"
        Else
            sHTML = sHTML + "<p style='font-family:Oswald; font-size:45px; color:#FFFFFF; margin-top:-67px'><b>" + UCase(.GetLastName) + "</b></p>"
        End If
        ' flagCode comes from GetFlagCode with the player's ID and the argument 1, and it is
        ' placed after the position with two non-breaking spaces.
        sHTML = sHTML + "<div class='ui header' style='margin-top:-60px'><img class='ui image' style='width:25px; height:25px' src=" + BG + "><div class='content' style='font-size:15px; color:#FFFFFF; margin-left:-5px; margin-top:5px'>" + TeamFullName + " - " + Pos + "&nbsp;&nbsp;" + flagCode + "</div></div>"
        sHTML = sHTML + "<div style='margin-top:-15px;'>" + Injury + "</div>"
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "<div class='ui column' style='width:13%'>"
        sHTML = sHTML + "<div class ='ui tiny list' style='color:white'>"
        sHTML = sHTML + "<div class='item'>"
        sHTML = sHTML + "<div class='header' style='color:white'><i class='ruler white icon'></i>HEIGHT / WEIGHT</div>"
        sHTML = sHTML + .GetDisplayHeight + " / " + CStr(.Weight) + " LBS"
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "<div class='item'>"
        sHTML = sHTML + "<div class='header' style='color:white'><i class='birthday cake white icon'></i>AGE</div>"
        sHTML = sHTML + CStr(.Age) + " YEARS OLD"
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "<div class='item'>"
        sHTML = sHTML + "<div class='header' style='color:white'><i class='school white icon'></i>FROM</div>"
        sHTML = sHTML + UCase(.GetCollege)
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "<div class='item'>"
        sHTML = sHTML + "<div class='header' style='color:white'><i class='hashtag white icon'></i>DRAFT</div>"
        sHTML = sHTML + DraftPick
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "<div class='item'>"
        sHTML = sHTML + "<div class='header' style='color:white'><i class='user clock white icon'></i>EXPERIENCE</div>"
        sHTML = sHTML + SaveExp
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "<div class='ui column' style='width:11%'>"
        sHTML = sHTML + "<div style='margin-top:40px; color:white'>"
        sHTML = sHTML + "CURRENT RATING<br>"
        sHTML = sHTML + strRating + "<br><br>"
        sHTML = sHTML + "POTENTIAL RATING<br>"
        sHTML = sHTML + strPot
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "<div class='ui column' style='width:35%; margin-top:45px'>"
        ' Stats come from CurrentStatsList for teams 32 and below (including no team) or above 64,
        ' and from DLeagueStatsList for teams 33 to 64. Both are keyed by g_SelectedPID, and each
        ' average is formatted to one decimal, so 12.345 shows as 12.3.
        If iTeam <= 32 Or iTeam > 64 Then
            sHTML = sHTML + "<div class='ui five column grid'>"
            sHTML = sHTML + "<div class='ui column'>"
            sHTML = sHTML + "<div class='ui small statistic'>"
            sHTML = sHTML + "<div class='value' style='color:#FFFFFF'>"
            sHTML = sHTML + Format(CurrentStatsList.Item(g_SelectedPID).PPG, "0.0")
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='label' style='color:#F8F8F8'>"
            sHTML = sHTML + "Points<br />"
            sHTML = sHTML + "Per Game"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='ui column'>"
            sHTML = sHTML + "<div class='ui small statistic'>"
            sHTML = sHTML + "<div class='value' style='color:#FFFFFF'>"
            sHTML = sHTML + Format(CurrentStatsList.Item(g_SelectedPID).APG, "0.0")
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='label' style='color:#F8F8F8'>"
            sHTML = sHTML + "Assists<br />"
            sHTML = sHTML + "Per Game"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='ui column'>"
            sHTML = sHTML + "<div class='ui small statistic'>"
            sHTML = sHTML + "<div class='value' style='color:#FFFFFF'>"
            sHTML = sHTML + Format(CurrentStatsList.Item(g_SelectedPID).RPG, "0.0")
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='label' style='color:#F8F8F8'>"
            sHTML = sHTML + "Rebounds<br />"
            sHTML = sHTML + "Per Game"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='ui column'>"
            sHTML = sHTML + "<div class='ui small statistic'>"
            sHTML = sHTML + "<div class='value' style='color:#FFFFFF'>"
            sHTML = sHTML + Format(CurrentStatsList.Item(g_SelectedPID).BPG, "0.0")
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='label' style='color:#F8F8F8'>"
            sHTML = sHTML + "Blocks<br />"
            sHTML = sHTML + "Per Game"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='ui column'>"
            sHTML = sHTML + "<div class='ui small statistic'>"
            sHTML = sHTML + "<div class='value' style='color:#FFFFFF'>"
            sHTML = sHTML + Format(CurrentStatsList.Item(g_SelectedPID).SPG, "0.0")
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='label' style='color:#F8F8F8'>"
            sHTML = sHTML + "Steals<br />"
            sHTML = sHTML + "Per Game"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
        Else
            ' This mirrors the block above field for field; only the source list differs, so any
            ' layout change must be made in both branches.
            sHTML = sHTML + "<div class='ui five column grid'>"
            sHTML = sHTML + "<div class='ui column'>"
            sHTML = sHTML + "<div class='ui small statistic'>"
            sHTML = sHTML + "<div class='value' style='color:#FFFFFF'>"
            sHTML = sHTML + Format(DLeagueStatsList.Item(g_SelectedPID).PPG, "0.0")
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='label' style='color:#F8F8F8'>"
            sHTML = sHTML + "Points<br />"
            sHTML = sHTML + "Per Game"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='ui column'>"
            sHTML = sHTML + "<div class='ui small statistic'>"
            sHTML = sHTML + "<div class='value' style='color:#FFFFFF'>"
            sHTML = sHTML + Format(DLeagueStatsList.Item(g_SelectedPID).APG, "0.0")
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='label' style='color:#F8F8F8'>"
            sHTML = sHTML + "Assists<br />"
            sHTML = sHTML + "Per Game"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='ui column'>"
            sHTML = sHTML + "<div class='ui small statistic'>"
            sHTML = sHTML + "<div class='value' style='color:#FFFFFF'>"
            sHTML = sHTML + Format(DLeagueStatsList.Item(g_SelectedPID).RPG, "0.0")
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='label' style='color:#F8F8F8'>"
            sHTML = sHTML + "Rebounds<br />"
            sHTML = sHTML + "Per Game"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='ui column'>"
            sHTML = sHTML + "<div class='ui small statistic'>"
            sHTML = sHTML + "<div class='value' style='color:#FFFFFF'>"
            sHTML = sHTML + Format(DLeagueStatsList.Item(g_SelectedPID).BPG, "0.0")
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='label' style='color:#F8F8F8'>"
            sHTML = sHTML + "Blocks<br />"
            sHTML = sHTML + "Per Game"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='ui column'>"
            sHTML = sHTML + "<div class='ui small statistic'>"
            sHTML = sHTML + "<div class='value' style='color:#FFFFFF'>"
            sHTML = sHTML + Format(DLeagueStatsList.Item(g_SelectedPID).SPG, "0.0")
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "<div class='label' style='color:#F8F8F8'>"
            sHTML = sHTML + "Steals<br />"
            sHTML = sHTML + "Per Game"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
            sHTML = sHTML + "</div>"
        End If
        sHTML = sHTML + "</div>"
        sHTML = sHTML + "</div>"

        End With
        ' Closes the outer background div opened before the grid, after the With block has ended.
        sHTML = sHTML + "</div>"
        ' Writes the finished markup into the #playercardheader element. Each call builds the
        ' whole card again from current data.
        g_webUI.html("#playercardheader", sHTML & "", False)
    End Function
End Class
