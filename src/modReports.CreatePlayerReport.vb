' Writes one HTML player card for each entry in PlayerList into a folder under the current save.
' For each player the loop opens file number 4 and prints the page head. It then builds almost the
' whole body as one string in Name, prints it in a single call and closes the file before the next
' player. Each card mixes in-memory player, team, injury and stats lists with rows read through
' g_gameDB: scouting text, awards, transactions, and stored season and playoff stats. Both stats
' tables list live current-season rows, then stored rows, then career totals kept in HighOne (PRO)
' and HighTwo (DL) by column position. Locals such as Contract, Exp, sPER, sTS, sEFF and Results
' are reused from section to section, so the order of the blocks matters.
Partial Module modReports

    ''' <summary>
    ''' All four parameters are ByRef, so when a caller passes a variable holding an empty string,
    ''' the default picked below is written back into that variable. sPath is joined directly
    ''' between the save folder name and the page file name, so it needs a leading and a trailing
    ''' backslash. sLogo is joined directly in front of each logo file name, so it must end with its
    ''' own separator.
    ''' </summary>
    Public Sub CreatePlayerReport(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")
        Dim x As Integer
        ' Holds the rows of whichever query ran last. Each g_gameDB.loadDataListSQL call replaces
        ' it, so the scouting, all-star count, transaction, award, season and playoff loops each
        ' walk their own result set. Items are Dictionary(Of String, Object), so every column
        ' value used below is an Object.
        Dim nRow As New List(Of Dictionary(Of String, Object))

        Dim TeamLink As String
        Dim Flag As String
        Dim TeamColor As String
        Dim Position As String
        ' Declared with bounds 0 to 9, of which slots 1 to 9 are used. They first hold the nine
        ' personality labels. Later slots 1 to 5 are overwritten with the five contract-year
        ' strings, after the personality lists have already been appended to Name.
        Dim Contract(9) As String
        Dim Value As String
        ' Exp serves two roles. It first holds the injury badge HTML (empty for a healthy player),
        ' which is appended into the header. Afterwards it is overwritten with the Bird Years text
        ' for the contract block.
        Dim Exp As String
        Dim Draft As String
        Dim Name As String
        Dim TeamID2 As Integer
        Dim rRating As Integer
        Dim pRating As Integer
        Dim sRating As String
        Dim sPRating As String
        Dim TeamName As String
        Dim allstartcount As Integer
        Dim sPlayerID As String
        Dim awardcheck As Boolean
        ' HighOne (PRO) and HighTwo (DL) are career accumulators. Each slot number is the
        ' zero-based column position in the stats table: 2 = G, 3 = GS, 4 = total minutes, 13 =
        ' points, 14/15 = FGM/FGA, 17/18 = FTM/FTA, 20/21 = 3PM/3PA, 23 to 29 = assists through
        ' DQ. Slots for derived columns stay zero. Both arrays are cleared before the
        ' regular-season table and again before the playoff table, so the two sets of totals never
        ' mix.
        Dim HighOne(32) As Integer
        Dim HighTwo(32) As Integer
        ' Holds the formatted derived columns of a career row, numbered by the same column
        ' positions. Slot 4 is minutes per game, slots 5 to 12 are the per-game figures, and slots
        ' 16, 19 and 22 are the FG, FT and 3P percentages. It is refilled for every career row
        ' before that row is concatenated.
        Dim Results(32) As String
        Dim fileReader As String
        Dim x2 As Integer
        Dim y As Integer
        Dim sExtension As String
        Dim sOption As String
        Dim sPER As String
        Dim sTS As String
        Dim sEFF As String

        ' Each empty argument falls back to its own default: the HTML report folder, the league
        ' logo path from League.GetLogoPath, or a relative image folder. Because the parameters
        ' are ByRef, these defaults remain in the caller's variables after the call.
        If sPath = "" Then sPath = "\HTML\"
        If sLogo = "" Then sLogo = League.GetLogoPath()
        If sImage = "" Then sImage = "../../../HTML/images/"
        ' Dir with FileAttribute.Directory returns an empty string when the target folder is
        ' absent, and MkDir then creates it. FileOpen in Output mode below cannot create a file
        ' inside a folder that does not exist.
        If Dir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath, FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath)
        ' Walks PlayerList from index 1 to Count, so the list is addressed from 1. Every player
        ' gets a page, whether rostered, inactive or a free agent.
        For x = 1 To PlayerList.Count
            ' Each page is named after the player's GetUniqueID plus ".html". Output mode replaces
            ' any page of the same name left by an earlier run. File number 4 is reused on every
            ' pass, which works only because FileClose(4) runs at the end of each iteration.
            FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath & PlayerList(x).GetUniqueID & ".html", OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)

            ' TeamID2 is the team whose logo, colour, header stats box and experience wording the
            ' card uses. An inactive player on a team numbered 1 to 32 is shown under that team's
            ' AffilID. For example, an inactive player with TeamID 7 uses TeamList(7).AffilID,
            ' while an inactive player with TeamID 40 keeps 40.
            If PlayerList(x).TeamID <= 32 And PlayerList(x).Inactive Then
                TeamID2 = TeamList(PlayerList(x).TeamID).AffilID
            Else
                TeamID2 = PlayerList(x).TeamID
            End If
            'Create html and print to file
            If (TeamID2 > 0) And (TeamID2 < 500) Then
                TeamLink = sLogo & TeamList(TeamID2).GetLogoPath()
                ' FromOle decodes the team's stored OLE colour integer, and ToHtml turns it into
                ' CSS colour text. When the colour matches a named colour, ToHtml can return the
                ' name instead of a hex code.
                TeamColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(TeamID2).PrimeColor))
            Else
                TeamLink = sLogo & "DDSPB.png"
                TeamColor = "#000000"
            End If
            ' Only the name "Black" is rewritten to hex. Any other named colour that ToHtml
            ' returns passes through unchanged; CSS accepts colour names in the style attributes
            ' that use TeamColor.
            If TeamColor = "Black" Then TeamColor = "#000000"

            ' A positive InjuryID builds a red Fomantic UI label with an injured-user icon.
            ' Otherwise Exp is empty, and the badge slot in the header renders an empty div.
            If PlayerList(x).InjuryID > 0 Then
                Exp = "<div class='ui red mini label' style='margin-left:20px'><i class='user injured white icon'></i>"

                ' InjuryCode 2 or lower gets the PROB wording and higher codes get OUT. Both
                ' compute the return day as League.GameDate plus TimeInjured before ConvertDate
                ' formats it; for example, GameDate 100 with 5 days injured passes 105. UCase is
                ' applied to the whole string, closing tag included.
                If InjuryList(PlayerList(x).InjuryID).InjuryCode <= 2 Then
                    Exp = Exp & UCase(InjuryList(PlayerList(x).InjuryID).GetInjuryName() & " (PROB - " & PlayerList(x).TimeInjured & " days until " & ConvertDate(League.GameDate + PlayerList(x).TimeInjured) & ")</div>")
                Else
                    Exp = Exp & UCase(InjuryList(PlayerList(x).InjuryID).GetInjuryName() & " (OUT - " & PlayerList(x).TimeInjured & " days, return " & ConvertDate(League.GameDate + PlayerList(x).TimeInjured) & ")</div>")
                End If
            Else
                Exp = ""
            End If

            ' TeamID2 up to League.NumTeams reads GetExperience(1) and shows "ROOKIE" for zero.
            ' TeamID2 above NumTeams but at most 64 adds GetSaveName(1) and "EXP", so zero reads
            ' "0 YEARS ... EXP". Above 64, GetExperience(2) is used. With NumTeams 30, TeamID2 12
            ' with 3 years gives "3 YEARS", and TeamID2 45 gives "3 YEARS <name> EXP". TeamID2 0
            ' takes the first branch.
            If TeamID2 <= 64 Then
                If TeamID2 <= League.NumTeams Then
                    If PlayerList(x).GetExperience(1) = 0 Then
                        Value = "ROOKIE"
                    Else
                        Value = PlayerList(x).GetExperience(1) & " YEARS"
                    End If
                Else
                    If PlayerList(x).GetExperience(1) = 0 Then
                        Value = "0 YEARS " & League.GetSaveName(1) & " EXP"
                    Else
                        Value = PlayerList(x).GetExperience(1) & " YEARS " & League.GetSaveName(1) & " EXP"
                    End If
                End If
            ElseIf PlayerList(x).GetExperience(2) = 0 Then
                Value = "ROOKIE"
            Else
                Value = PlayerList(x).GetExperience(2) & " YEARS"
            End If

            ' A DraftRound of zero or less counts as undrafted. Otherwise round 2, pick 14 reads
            ' "ROUND 2 - PICK 14".
            If PlayerList(x).DraftRound > 0 Then
                Draft = "ROUND " & CStr(PlayerList(x).DraftRound) & " - PICK " & PlayerList(x).DraftPick
            Else
                Draft = "UNDRAFTED"
            End If

            ' Jersey number and team name come from the player's own TeamID rather than TeamID2.
            ' An inactive player on team 7 therefore shows team 7's city and name beside the
            ' affiliate's logo and colour.
            If PlayerList(x).TeamID > 0 And PlayerList(x).TeamID < 500 Then
                Position = " #" & CStr(PlayerList(x).JerseyNum) & " - " & UCase(ConvertFullPosition(PlayerList(x).Position))
                ' City and team name are joined with a space and upper-cased as a whole. A free
                ' agent, or any TeamID outside 1 to 499, gets "FREE AGENT" and a position with no
                ' jersey number.
                TeamName = UCase(TeamList(PlayerList(x).TeamID).GetCityName() & " " & TeamList(PlayerList(x).TeamID).GetTeamName())
            Else
                Position = UCase(ConvertFullPosition(PlayerList(x).Position))
                TeamName = "FREE AGENT"
            End If
            ' When RightsHeld is positive, the holding team's city is upper-cased and appended
            ' directly to TeamName. This also applies to a free agent, whose text then begins with
            ' "FREE AGENT".
            If PlayerList(x).RightsHeld > 0 Then TeamName = TeamName & UCase("Rights Held by " + TeamList(PlayerList(x).RightsHeld).GetCityName)

            ' The flag text returned for this PlayerID is placed after the position in the header
            ' line, separated by two non-breaking spaces.
            Flag = GetFlagCode(PlayerList(x).PlayerID, 1)

            ' Both ratings are looked up by PlayerID.
            rRating = GetRating(PlayerList(x).PlayerID)
            pRating = GetRatingPot(PlayerList(x).PlayerID)
            ' Raises potential to at least the current rating, so the potential stars are never
            ' fewer than the current stars. For example, current 72 with potential 68 shows 72 in
            ' both places.
            If rRating > pRating Then pRating = rRating

            ' The same star helper renders both ratings; only the colour argument differs, pure
            ' white for current and off-white for potential.
            sRating = GetPCRatingStarCodeMed(rRating, "#FFFFFF")
            sPRating = GetPCRatingStarCodeMed(pRating, "#F8F8F8")

            ' The page is written as plain lines. Name stays untouched until the body's main block
            ' is ready, and only the head, body opener, custom text and outer div go out directly.
            PrintLine(4, "<html>")
            PrintLine(4, "<head>")
            ' The head pulls jQuery and the Fomantic UI stylesheet and script from a public CDN.
            ' The ui grid, statistic, label, list and table classes used throughout only take
            ' effect when the browser can reach those files.
            PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
            PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
            PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
            ' The title uses the unmodified first and last names, while the visible header
            ' upper-cases them.
            PrintLine(4, "<title> Player Card - " + PlayerList(x).GetFirstName() + " " + PlayerList(x).GetLastName() + "</title>")
            PrintLine(4, "<style>")
            ' Link colours are forced for the whole page, which also covers links inside any
            ' custom text or transaction text inserted later.
            PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
            PrintLine(4, "a:hover {color:#999999; !important;}")
            PrintLine(4, "</style>")
            PrintLine(4, "</head>")

            'print body - font type
            PrintLine(4, "<body style='background-color:#F6F6F6'>")
            PrintLine(4, "<font face='Roboto'>")

            ' A custom.txt file in the save's Website\custom folder is copied verbatim into every
            ' card, right after the body opens. It is re-read for each player rather than once
            ' before the loop.
            If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt") = True Then
                fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt")
                PrintLine(4, fileReader)
            End If

            ' This outer white column wraps all remaining content. It is closed only after the
            ' credit table at the very end of the page.
            PrintLine(4, "<div class='ui column' style='width:100%; background-color:white'>")

            ' build top table
            Name = "<div style='width:100%; background-color:" & TeamColor & "; background-image: linear-gradient(to bottom, " & TeamColor & " , rgba(0,0,0,0.5));'>"
            ' The header band uses five columns whose widths are 12, 29, 13, 11 and 35 percent,
            ' adding up to 100. Its background fades from TeamColor to half-transparent black.
            Name = Name & "<div class='ui five column grid'>"
            ' column 1
            Name = Name & "<div class='ui column' style='width:12%'>"
            ' Column 1 holds the team logo, scaled to the column width and capped at 200 pixels.
            Name = Name & "<image src='" & TeamLink & "' style='height:auto; width:100%; max-width:200px';>"
            Name = Name & "</div>"

            'column 2
            Name = Name & "<div class='ui column' style='width:29%'>"
            ' The first name is printed, and the last name then uses a negative top margin to sit
            ' close beneath it, both in white Oswald type.
            Name = Name & "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:20px'>" & UCase(PlayerList(x).GetFirstName() & " ") & "</p>"
            ' Last names of up to 13 characters use 50px type. A 14-character name drops to 45px
            ' with a slightly smaller upward shift so it fits the 29 percent column.
            If PlayerList(x).GetLastName.Length <= 13 Then
                Name = Name & "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:-70px'><b>" & UCase(PlayerList(x).GetLastName()) & "</b></p>"
            Else
                Name = Name & "<p style='font-family:Oswald; font-size:45px; color:#FFFFFF; margin-top:-67px'><b>" & UCase(PlayerList(x).GetLastName()) & "</b></p>"
            End If
            ' The small header line repeats the logo next to TeamName, Position and Flag as built
            ' above. Position already begins with a space and the jersey number for rostered
            ' players.
            Name = Name & "<div class='ui header' style='margin-top:-60px'><img class='ui image' style='width:25px; height:25px' src=" & TeamLink & "><div class='content' style='font-size:15px; color:#FFFFFF; margin-left:-5px; margin-top:5px'>" & TeamName & " - " & Position & "&nbsp;&nbsp;" & Flag & "</div></div>"

            ' Here Exp is still the injury badge. It must be appended before the contract block
            ' reuses Exp for Bird Years.
            Name = Name & "<div style='margin-top:-15px;'>" & Exp & "</div>"
            Name = Name & "</div>"

            'column 3
            Name = Name & "<div class='ui column' style='width:13%; margin-top:10px'>"
            ' Column 3 is a white Fomantic list of five items: height and weight, age, college,
            ' draft slot and experience, each with its own icon header.
            Name = Name & "<div class ='ui list' style='color:white'>"
            Name = Name & "<div class='item'>"
            Name = Name & "<div class='header' style='color:white'><i class='ruler white icon'></i>HEIGHT / WEIGHT</div>"
            ' Height comes preformatted from GetDisplayHeight, and weight is shown in pounds.
            Name = Name & PlayerList(x).GetDisplayHeight() & " / " & CStr(PlayerList(x).Weight) & " LBS"
            Name = Name & "</div>"

            Name = Name & "<div class='item'>"
            Name = Name & "<div class='header' style='color:white'><i class='birthday cake white icon'></i>AGE</div>"
            Name = Name & CStr(PlayerList(x).Age) & " YEARS OLD"
            Name = Name & "</div>"

            Name = Name & "<div class='item'>"
            Name = Name & "<div class='header' style='color:white'><i class='school white icon'></i>FROM</div>"
            Name = Name & UCase(PlayerList(x).GetCollege())
            Name = Name & "</div>"

            Name = Name & "<div class='item'>"
            Name = Name & "<div class='header' style='color:white'><i class='hashtag white icon'></i>DRAFT</div>"
            ' Draft and Value were computed near the top of the loop: "UNDRAFTED" or round and
            ' pick, and "ROOKIE" or years.
            Name = Name & Draft
            Name = Name & "</div>"

            Name = Name & "<div class='item'>"
            Name = Name & "<div class='header' style='color:white'><i class='user clock white icon'></i>EXPERIENCE</div>"
            Name = Name & Value
            Name = Name & "</div>"

            Name = Name & "</div>"
            Name = Name & "</div>"

            'column 4
            Name = Name & "<div class='ui column' style='width:11%'>"
            ' Column 4 stacks the current and potential star markup produced by
            ' GetPCRatingStarCodeMed.
            Name = Name & "<div style='margin-top:50px; color:white'>"
            Name = Name & "CURRENT RATING<br>"
            Name = Name & sRating & "<br><br>"
            Name = Name & "POTENTIAL RATING<br>"
            Name = Name & sPRating
            Name = Name & "</div>"
            Name = Name & "</div>"

            'column 5 - print stats box
            Name = Name & "<div class='ui column' style='width:35%; margin-top:60px'>"
            ' TeamID2 up to 32 or above 64 reads CurrentStatsList, and 33 to 64 reads
            ' DLeagueStatsList. A free agent with TeamID2 0 therefore shows CurrentStatsList
            ' figures. Both lists are indexed here by the loop position x, while the career tables
            ' below index them by PlayerID.
            If (TeamID2 <= 32) Or (TeamID2 > 64) Then
                'universal - print pro/pbl stats
                Name = Name & "<div class='ui five column grid'>"

                Name = Name & "<div class='ui column'>"
                Name = Name & "<div class='ui small statistic'>"
                Name = Name & "<div class='value' style='color:#FFFFFF'>"
                ' Each per-game figure is formatted with one decimal place, so 12.34 prints as
                ' "12.3". The five boxes show points, assists, rebounds, blocks and steals in that
                ' order.
                Name = Name & Format(CurrentStatsList(x).PPG, "0.0")
                Name = Name & "</div>"
                Name = Name & "<div class='label' style='color:#F8F8F8'>"
                Name = Name & "Points<br />"
                Name = Name & "Per Game"
                Name = Name & "</div>"
                Name = Name & "</div>"
                Name = Name & "</div>"

                Name = Name & "<div class='ui column'>"
                Name = Name & "<div class='ui small statistic'>"
                Name = Name & "<div class='value' style='color:#FFFFFF'>"
                Name = Name & Format(CurrentStatsList(x).APG, "0.0")
                Name = Name & "</div>"
                Name = Name & "<div class='label' style='color:#F8F8F8'>"
                Name = Name & "Assists<br />"
                Name = Name & "Per Game"
                Name = Name & "</div>"
                Name = Name & "</div>"
                Name = Name & "</div>"

                Name = Name & "<div class='ui column'>"
                Name = Name & "<div class='ui small statistic'>"
                Name = Name & "<div class='value' style='color:#FFFFFF'>"
                Name = Name & Format(CurrentStatsList(x).RPG, "0.0")
                Name = Name & "</div>"
                Name = Name & "<div class='label' style='color:#F8F8F8'>"
                Name = Name & "Rebounds<br />"
                Name = Name & "Per Game"
                Name = Name & "</div>"
                Name = Name & "</div>"
                Name = Name & "</div>"

                Name = Name & "<div class='ui column'>"
                Name = Name & "<div class='ui small statistic'>"
                Name = Name & "<div class='value' style='color:#FFFFFF'>"
                Name = Name & Format(CurrentStatsList(x).BPG, "0.0")
                Name = Name & "</div>"
                Name = Name & "<div class='label' style='color:#F8F8F8'>"
                Name = Name & "Blocks<br />"
                Name = Name & "Per Game"
                Name = Name & "</div>"
                Name = Name & "</div>"
                Name = Name & "</div>"

                Name = Name & "<div class='ui column'>"
                Name = Name & "<div class='ui small statistic'>"
                Name = Name & "<div class='value' style='color:#FFFFFF'>"
                Name = Name & Format(CurrentStatsList(x).SPG, "0.0")
                Name = Name & "</div>"
                Name = Name & "<div class='label' style='color:#F8F8F8'>"
                Name = Name & "Steals<br />"
                Name = Name & "Per Game"
                Name = Name & "</div>"
                Name = Name & "</div>"
                Name = Name & "</div>"

                Name = Name & "</div>"
            Else
                ' Shows the same five per-game figures in the same layout, taken from
                ' DLeagueStatsList.
                Name = Name & "<div class='ui five column grid'>"
                Name = Name & "<div class='ui column'>"
                Name = Name & "<div class='ui small statistic'>"
                Name = Name & "<div class='value' style='color:#FFFFFF'>"
                Name = Name & Format(DLeagueStatsList(x).PPG, "0.0")
                Name = Name & "</div>"
                Name = Name & "<div class='label' style='color:#F8F8F8'>"
                Name = Name & "Points<br />"
                Name = Name & "Per Game"
                Name = Name & "</div>"
                Name = Name & "</div>"
                Name = Name & "</div>"

                Name = Name & "<div class='ui column'>"
                Name = Name & "<div class='ui small statistic'>"
                Name = Name & "<div class='value' style='color:#FFFFFF'>"
                Name = Name & Format(DLeagueStatsList(x).APG, "0.0")
                Name = Name & "</div>"
                Name = Name & "<div class='label' style='color:#F8F8F8'>"
                Name = Name & "Assists<br />"
                Name = Name & "Per Game"
                Name = Name & "</div>"
                Name = Name & "</div>"
                Name = Name & "</div>"

                Name = Name & "<div class='ui column'>"
                Name = Name & "<div class='ui small statistic'>"
                Name = Name & "<div class='value' style='color:#FFFFFF'>"
                Name = Name & Format(DLeagueStatsList(x).RPG, "0.0")
                Name = Name & "</div>"
                Name = Name & "<div class='label' style='color:#F8F8F8'>"
                Name = Name & "Rebounds<br />"
                Name = Name & "Per Game"
                Name = Name & "</div>"
                Name = Name & "</div>"
                Name = Name & "</div>"

                Name = Name & "<div class='ui column'>"
                Name = Name & "<div class='ui small statistic'>"
                Name = Name & "<div class='value' style='color:#FFFFFF'>"
                Name = Name & Format(DLeagueStatsList(x).BPG, "0.0")
                Name = Name & "</div>"
                Name = Name & "<div class='label' style='color:#F8F8F8'>"
                Name = Name & "Blocks<br />"
                Name = Name & "Per Game"
                Name = Name & "</div>"
                Name = Name & "</div>"
                Name = Name & "</div>"

                Name = Name & "<div class='ui column'>"
                Name = Name & "<div class='ui small statistic'>"
                Name = Name & "<div class='value' style='color:#FFFFFF'>"
                Name = Name & Format(DLeagueStatsList(x).SPG, "0.0")
                Name = Name & "</div>"
                Name = Name & "<div class='label' style='color:#F8F8F8'>"
                Name = Name & "Steals<br />"
                Name = Name & "Per Game"
                Name = Name & "</div>"
                Name = Name & "</div>"
                Name = Name & "</div>"

                Name = Name & "</div>"

            End If
            ' These three closings end column 5, the five-column grid and the coloured header
            ' band. A line break then separates the band from the lower grid.
            Name = Name & "</div>"
            Name = Name & "</div>"
            Name = Name & "</div><br>"

            'start here with the grid
            Name = Name & "<div class='ui stackable two column grid'>"

            'block for scouting report
            Name = Name & "<div class='column'>"
            ' The scouting report is the first of the six cells in the stackable two-column grid
            ' that follows the header.
            Name = Name & "<h5 class='ui header'><i class='comment alternate icon'></i><div class='content'>Scouting Report</div></h5>"
            ' Matches Players.RookieID against the numeric PlayerID, which is concatenated without
            ' quotes. Only the first returned row is read. When no row matches, the placeholder
            ' text is shown.
            nRow = g_gameDB.loadDataListSQL("SELECT * FROM Players WHERE RookieID = " & PlayerList(x).PlayerID)
            If nRow.Count > 0 Then
                ' Strengths and Weaknesses are each skipped when empty. If only Weaknesses has
                ' text, the cell begins with the two line breaks meant to separate them.
                If nRow.Item(0)("Strengths") <> "" Then Name = Name & nRow.Item(0)("Strengths")
                If nRow.Item(0)("Weaknesses") <> "" Then Name = Name & "<br><br>" & nRow.Item(0)("Weaknesses")
            Else
                Name = Name & "No report at this time"
            End If
            Name = Name & "</div>"

            'block for player personality
            'get tendencies
            Name = Name & "<div class='column'>"
            ' Eight of the nine traits use 20-point bands (80 and up, 60, 40, 20, below 20) with
            ' their own wording; Motivation has its own bands. For example, Loyalty 59 shows
            ' "Average" and Loyalty 60 shows "High".
            Name = Name & "<h5 class='ui header'><i class='portrait icon'></i><div class='content'>Player Personality</div></h5>"
            If PlayerList(x).Loyalty >= 80 Then
                Contract(1) = "Very High"
            ElseIf PlayerList(x).Loyalty >= 60 Then
                Contract(1) = "High"
            ElseIf PlayerList(x).Loyalty >= 40 Then
                Contract(1) = "Average"
            ElseIf PlayerList(x).Loyalty >= 20 Then
                Contract(1) = "Low"
            Else
                Contract(1) = "Very Low"
            End If

            ' Motivation uses its own bands: 95 or more is "Very High", then 90/80/70. For
            ' example, Motivation 85 shows "Average", and Motivation 99 shows "Very High".
            If PlayerList(x).Motivation >= 95 Then
                Contract(2) = "Very High"
            ElseIf PlayerList(x).Motivation >= 90 Then
                Contract(2) = "High"
            ElseIf PlayerList(x).Motivation >= 80 Then
                Contract(2) = "Average"
            ElseIf PlayerList(x).Motivation >= 70 Then
                Contract(2) = "Low"
            Else
                Contract(2) = "Very Low"
            End If

            ' Consistency 20 shows "Low" and 19 shows "Very Low", since each test is inclusive at
            ' its lower bound.
            If PlayerList(x).Consistency >= 80 Then
                Contract(3) = "Very High"
            ElseIf PlayerList(x).Consistency >= 60 Then
                Contract(3) = "High"
            ElseIf PlayerList(x).Consistency >= 40 Then
                Contract(3) = "Average"
            ElseIf PlayerList(x).Consistency >= 20 Then
                Contract(3) = "Low"
            Else
                Contract(3) = "Very Low"
            End If

            ' Greed and PlayForWinner share the Very High to Very Low wording with Loyalty and
            ' Consistency.
            If PlayerList(x).Greed >= 80 Then
                Contract(4) = "Very High"
            ElseIf PlayerList(x).Greed >= 60 Then
                Contract(4) = "High"
            ElseIf PlayerList(x).Greed >= 40 Then
                Contract(4) = "Average"
            ElseIf PlayerList(x).Greed >= 20 Then
                Contract(4) = "Low"
            Else
                Contract(4) = "Very Low"
            End If

            If PlayerList(x).PlayForWinner >= 80 Then
                Contract(5) = "Very High"
            ElseIf PlayerList(x).PlayForWinner >= 60 Then
                Contract(5) = "High"
            ElseIf PlayerList(x).PlayForWinner >= 40 Then
                Contract(5) = "Average"
            ElseIf PlayerList(x).PlayForWinner >= 20 Then
                Contract(5) = "Low"
            Else
                Contract(5) = "Very Low"
            End If

            ' Durability keeps the 20-point bands but uses injury wording. For example, 45 shows
            ' "Normal" and 15 shows "Injures Easily".
            If PlayerList(x).Durability >= 80 Then
                Contract(6) = "Very Durable"
            ElseIf PlayerList(x).Durability >= 60 Then
                Contract(6) = "Tough"
            ElseIf PlayerList(x).Durability >= 40 Then
                Contract(6) = "Normal"
            ElseIf PlayerList(x).Durability >= 20 Then
                Contract(6) = "Injury Prone"
            Else
                Contract(6) = "Injures Easily"
            End If

            ' Work ethic 80 or more reads "Excellent", while anything under 20 reads "Pathetic".
            If PlayerList(x).WorkEthic >= 80 Then
                Contract(7) = "Excellent"
            ElseIf PlayerList(x).WorkEthic >= 60 Then
                Contract(7) = "Good"
            ElseIf PlayerList(x).WorkEthic >= 40 Then
                Contract(7) = "Average"
            ElseIf PlayerList(x).WorkEthic >= 20 Then
                Contract(7) = "Questionable"
            Else
                Contract(7) = "Pathetic"
            End If

            ' Personality bands run from "Very Likeable" at 80 or more down to "Disruptive Force"
            ' below 20.
            If PlayerList(x).Personality >= 80 Then
                Contract(8) = "Very Likeable"
            ElseIf PlayerList(x).Personality >= 60 Then
                Contract(8) = "Good Guy"
            ElseIf PlayerList(x).Personality >= 40 Then
                Contract(8) = "Average"
            ElseIf PlayerList(x).Personality >= 20 Then
                Contract(8) = "Not Friendly"
            Else
                Contract(8) = "Disruptive Force"
            End If

            ' The playing-time trait expresses the minutes a player wants. For example, 65 shows
            ' "Wants Solid Minutes".
            If PlayerList(x).PlayingTime >= 80 Then
                Contract(9) = "Expects Starters Minutes"
            ElseIf PlayerList(x).PlayingTime >= 60 Then
                Contract(9) = "Wants Solid Minutes"
            ElseIf PlayerList(x).PlayingTime >= 40 Then
                Contract(9) = "Wants To Play"
            ElseIf PlayerList(x).PlayingTime >= 20 Then
                Contract(9) = "Not Too Concerned"
            Else
                Contract(9) = "Doesn't Care"
            End If

            ' Renders the labels in two columns: Contract(1) to Contract(5) on the left and
            ' Contract(6) to Contract(9) on the right. Every label badge is filled with TeamColor.
            ' This block must come before the contract loop, which overwrites Contract(1) to
            ' Contract(5).
            Name = Name & "<div class='ui two column grid'>"
            Name = Name & "<div class='ui column'>"
            Name = Name & "<div class='ui list'>"
            Name = Name & "<div class='item'>"
            Name = Name & "<div class='ui horizontal large label' style='background-color:" & TeamColor & "; color:white; width:130px'>Loyalty</div>"
            Name = Name & Contract(1)
            Name = Name & "</div><br>"
            Name = Name & "<div class='item'>"
            Name = Name & "<div class='ui horizontal large label' style='background-color:" & TeamColor & "; color:white; width:130px'>Motivation</div>"
            Name = Name & Contract(2)
            Name = Name & "</div><br>"
            Name = Name & "<div class='item'>"
            Name = Name & "<div class='ui horizontal large label' style='background-color:" & TeamColor & "; color:white; width:130px'>Consistency</div>"
            Name = Name & Contract(3)
            Name = Name & "</div><br>"
            Name = Name & "<div class='item'>"
            Name = Name & "<div class='ui horizontal large label' style='background-color:" & TeamColor & "; color:white; width:130px'>Greed</div>"
            Name = Name & Contract(4)
            Name = Name & "</div><br>"
            Name = Name & "<div class='item'>"
            Name = Name & "<div class='ui horizontal large label' style='background-color:" & TeamColor & "; color:white; width:130px'>Play For Winner</div>"
            Name = Name & Contract(5)
            Name = Name & "</div><br>"
            Name = Name & "</div>"
            Name = Name & "</div>"
            Name = Name & "<div class='ui column'>"
            Name = Name & "<div class='ui list'>"
            Name = Name & "<div class='item'>"
            Name = Name & "<div class='ui horizontal large label' style='background-color:" & TeamColor & "; color:white; width:130px'>Durability</div>"
            Name = Name & Contract(6)
            Name = Name & "</div><br>"
            Name = Name & "<div class='item'>"
            Name = Name & "<div class='ui horizontal large label' style='background-color:" & TeamColor & "; color:white; width:130px'>Work Ethic</div>"
            Name = Name & Contract(7)
            Name = Name & "</div><br>"
            Name = Name & "<div class='item'>"
            Name = Name & "<div class='ui horizontal large label' style='background-color:" & TeamColor & "; color:white; width:130px'>Personality</div>"
            Name = Name & Contract(8)
            Name = Name & "</div><br>"
            Name = Name & "<div class='item'>"
            Name = Name & "<div class='ui horizontal large label' style='background-color:" & TeamColor & "; color:white; width:130px'>Playing Time</div>"
            Name = Name & Contract(9)
            Name = Name & "</div><br>"
            Name = Name & "</div>"
            Name = Name & "</div>"
            Name = Name & "</div>"
            Name = Name & "</div>"

            'block for contracts
            Name = Name & "<div class='column'>"
            Name = Name & "<h5 class='ui header'><i class='money bill icon'></i><div class='content'>Contract Information</div></h5>"
            ' x2 runs from 1 to 5, one pass per upcoming season, refilling Contract(1) to
            ' Contract(5). Their personality text is already in Name, so the page still shows
            ' both.
            For x2 = 1 To 5
                'get salary for current lg yr
                If PlayerList(x).GetContractYear(x2) > 0 Then
                    If PlayerList(x).ContractYearsLeft > 0 Then
                        Contract(x2) = "$" & Format(PlayerList(x).GetContractYear(x2), "0,000")
                        ' GetOptionType(1) is read on every pass, so every year with a positive
                        ' amount gets the same marker: 1 adds "(p)", 2 adds "(t)" and 3 adds
                        ' "(x)". Any other value adds nothing.
                        If PlayerList(x).GetOptionType(1) = 1 Then
                            Contract(x2) = Contract(x2) & " (p)"
                        ElseIf PlayerList(x).GetOptionType(1) = 2 Then
                            Contract(x2) = Contract(x2) & " (t)"
                        ElseIf PlayerList(x).GetOptionType(1) = 3 Then
                            Contract(x2) = Contract(x2) & " (x)"
                        End If
                    Else
                        ' This branch applies only to a positive amount when ContractYearsLeft is
                        ' zero or less. No option marker is added here.
                        If PlayerList(x).IsRFA Then
                            Contract(x2) = "$" & Format(PlayerList(x).GetContractYear(x2), "0,000") & " [RFA tender]"
                        Else
                            Contract(x2) = "$" & Format(PlayerList(x).GetContractYear(x2), "0,000") & " [BRFA cap hold]"
                        End If
                    End If
                Else
                    Contract(x2) = "N/A"
                End If
            Next

            ' Bird Years appear only when League.FinanceModel is 0 and TeamID is at most 32, which
            ' includes TeamID 0. From here on, Exp holds this value instead of the injury badge.
            If League.FinanceModel = 0 And PlayerList(x).TeamID <= 32 Then
                Exp = PlayerList(x).BirdYears
            Else
                Exp = "N/A"
            End If

            ' Single-line If/Else sets sExtension from CanBeExtended.
            If PlayerList(x).CanBeExtended Then sExtension = "YES" Else sExtension = "NO"
            ' The option shows "YES" only when a rookie option is available and has not yet been
            ' taken.
            If PlayerList(x).RookieOptionAvailable And Not PlayerList(x).RookieOptionTaken Then sOption = "YES" Else sOption = "NO"

            Name = Name & "<div class='ui list'>"
            Name = Name & "<div class='item'>"
            Name = Name & "<i class='money check alternate icon'></i>"
            Name = Name & "<div class='content'>"
            ' Season labels count up from League.SeasonID. With SeasonID 10, the rows read "10-11"
            ' with Contract(1) through "14-15" with Contract(5).
            Name = Name & "<b>" & CStr(League.SeasonID) & "-" & CStr(League.SeasonID + 1) & " : </b>" & Contract(1)
            Name = Name & "</div>"
            Name = Name & "</div>"
            Name = Name & "<div class='item'>"
            Name = Name & "<i class='money check alternate icon'></i>"
            Name = Name & "<div class='content'>"
            Name = Name & "<b>" & CStr(League.SeasonID + 1) & "-" & CStr(League.SeasonID + 2) & " : </b>" & Contract(2)
            Name = Name & "</div>"
            Name = Name & "</div>"
            Name = Name & "<div class='item'>"
            Name = Name & "<i class='money check alternate icon'></i>"
            Name = Name & "<div class='content'>"
            Name = Name & "<b>" & CStr(League.SeasonID + 2) & "-" & CStr(League.SeasonID + 3) & " : </b>" & Contract(3)
            Name = Name & "</div>"
            Name = Name & "</div>"
            Name = Name & "<div class='item'>"
            Name = Name & "<i class='money check alternate icon'></i>"
            Name = Name & "<div class='content'>"
            Name = Name & "<b>" & CStr(League.SeasonID + 3) & "-" & CStr(League.SeasonID + 4) & " : </b>" & Contract(4)
            Name = Name & "</div>"
            Name = Name & "</div>"
            Name = Name & "<div class='item'>"
            Name = Name & "<i class='money check alternate icon'></i>"
            Name = Name & "<div class='content'>"
            Name = Name & "<b>" & CStr(League.SeasonID + 4) & "-" & CStr(League.SeasonID + 5) & " : </b>" & Contract(5)
            Name = Name & "</div>"
            Name = Name & "</div>"
            Name = Name & "<div class='item'>"
            Name = Name & "<i class='feather alternate icon'></i>"
            Name = Name & "<div class='content'>"
            Name = Name & "<b>Bird Years : </b>" & Exp
            Name = Name & "</div>"
            Name = Name & "</div>"
            Name = Name & "<div class='item'>"
            Name = Name & "<i class='external alternate icon'></i>"
            Name = Name & "<div class='content'>"
            Name = Name & "<b>Extension Eligible : </b>" & sExtension
            Name = Name & "</div>"
            Name = Name & "</div>"
            Name = Name & "<div class='item'>"
            Name = Name & "<i class='thumbs up icon'></i>"
            Name = Name & "<div class='content'>"
            Name = Name & "<b>Option Eligible : </b>" & sOption
            Name = Name & "</div>"
            Name = Name & "</div>"
            Name = Name & "</div>"
            Name = Name & "</div>"

            'block for career bests
            Name = Name & "<div class='column'>"
            Name = Name & "<h5 class='ui header'><i class='award icon'></i><div class='content'>Career Bests</div></h5>"

            ' The awards query embeds the unique ID as a quoted SQL string. Replace doubles any
            ' apostrophe so the literal stays closed, and rows come newest season first.
            sPlayerID = PlayerList(x).GetUniqueID
            allstartcount = 0
            nRow = g_gameDB.loadDataListSQL("SELECT Season, PlayerName, AwardName FROM Awards Where PlayerID = '" & Replace(sPlayerID, "'", "''") & "' ORDER BY Season Desc")
            For Each awardRow In nRow
                'confirmed, so now increment and add to the list
                awardcheck = True
                ' A row counts only when its stored PlayerName equals the current first and last
                ' name joined by one space. Awards stored under an earlier or differently spelled
                ' name are left out of both the all-star count and the awards table.
                If awardRow("PlayerName") <> (PlayerList(x).GetFirstName & " " & PlayerList(x).GetLastName) Then
                    awardcheck = False
                End If
                If awardcheck = True Then
                    ' Starter and reserve entries each add one. A season holding both rows would
                    ' count twice.
                    If awardRow("AwardName") = "All-Star Game Starter" Or awardRow("AwardName") = "All-Star Game Reserve" Then
                        allstartcount = allstartcount + 1
                    End If
                End If
            Next
            Name = Name & "<div class='ui bulleted list'>"
            ' The career highs, double-doubles, titles and weekly and monthly honours come
            ' straight from player properties. Only the All Star Games count is computed in this
            ' method.
            Name = Name & "<div class='item'><b>Points : </b>" & PlayerList(x).HighPoints & "</div>"
            Name = Name & "<div class='item'><b>Assists : </b>" & PlayerList(x).HighAssists & "</div>"
            Name = Name & "<div class='item'><b>Rebounds : </b>" & PlayerList(x).HighRebounds & "</div>"
            Name = Name & "<div class='item'><b>Blocks : </b>" & PlayerList(x).HighBlocks & "</div>"
            Name = Name & "<div class='item'><b>Steals : </b>" & PlayerList(x).HighSteals & "</div>"
            Name = Name & "<div class='item'><b>Double Doubles : </b>" & PlayerList(x).DoubleDoubles & "</div>"
            Name = Name & "<div class='item'><b>Triple Doubles : </b>" & PlayerList(x).TripleDoubles & "</div>"
            Name = Name & "<div class='item'><b>All Star Games : </b>" & allstartcount & "</div>"
            Name = Name & "<div class='item'><b>Titles Won : </b>" & PlayerList(x).TitlesWon & "</div>"
            Name = Name & "<div class='item'><b>Player of the Game : </b>" & PlayerList(x).PlayerOfGame & "</div>"
            Name = Name & "<div class='item'><b>Player of the Week : </b>" & PlayerList(x).PlayerOfWeek & "</div>"
            Name = Name & "<div class='item'><b>Player of the Month : </b>" & PlayerList(x).PlayerOfMonth & "</div>"
            Name = Name & "<div class='item'><b>Rookie of the Month : </b>" & PlayerList(x).RookieOfMonth & "</div>"
            Name = Name & "</div>"
            Name = Name & "</div>"

            'block for transactions
            Name = Name & "<div class='column'>"
            Name = Name & "<h5 class='ui header'><i class='portrait icon'></i><div class='content'>Transaction History</div></h5>"
            'Print Transactions
            Name = Name & "<table class='ui selectable basic table' style='width: 100%;'>"
            ' Transactions are ordered by Season and then Day, both descending, so the newest is
            ' listed first. Each stored Transaction text is inserted into its cell without
            ' escaping.
            sPlayerID = PlayerList(x).GetUniqueID
            ' The header row has a single empty cell, so the table shows no column title.
            Name = Name & "<thead><tr><th></th></tr></thead>"
            Name = Name & "<tbody>"
            nRow = g_gameDB.loadDataListSQL("SELECT [Transaction] FROM Transactions Where PlayerID = '" & Replace(sPlayerID, "'", "''") & "' ORDER BY Season DESC, Day DESC")
            For Each trnsRow In nRow
                Name = Name & "<tr><td>" & trnsRow.Item("Transaction") & "</td></tr>"
            Next
            Name = Name & "</tbody>"
            Name = Name & "</table>"
            Name = Name & "</div>"

            'block for career awards
            Name = Name & "<div class='column'>"
            Name = Name & "<h5 class='ui header'><i class='trophy icon'></i><div class='content'>Career Awards</div></h5>"

            'Print Awards
            Name = Name & "<table class='ui selectable basic table' style='width: 100%;'>"
            sPlayerID = PlayerList(x).GetUniqueID
            Name = Name & "<thead><tr><th></th></tr></thead>"
            Name = Name & "<tbody>"
            ' Reruns the same awards query instead of reusing the earlier rows, applies the same
            ' name filter, and lists each award as "Season - AwardName".
            nRow = g_gameDB.loadDataListSQL("SELECT Season, PlayerName, AwardName FROM Awards Where PlayerID = '" & Replace(sPlayerID, "'", "''") & "' ORDER BY Season Desc")
            For Each awardRow In nRow
                awardcheck = True
                If awardRow("PlayerName") <> (PlayerList(x).GetFirstName & " " & PlayerList(x).GetLastName) Then
                    awardcheck = False
                End If
                If awardcheck = True Then
                    Name = Name & "<tr><td>" & awardRow("Season") & " - " & awardRow("AwardName") & "</td></tr>"
                End If
            Next
            Name = Name & "</tbody>"
            Name = Name & "</table>"
            Name = Name & "</div>"
            ' Closes the stackable two-column grid that holds the six blocks, from scouting
            ' through awards.
            Name = Name & "</div>"

            'done with grid
            'stats section
            Name = Name & "<h5 class='ui header'><i class='chart bar icon'></i><div class='content'>Career Stats</div></h5>"

            'BEGIN HTML TABLE PORTION
            'Table Header + Table Row
            Name = Name & "<table class='ui selectable basic table' style='width: 100%;'>"
            ' Thirty-three columns. The zero-based position of each header is the index HighOne,
            ' HighTwo and Results use for that stat.
            Name = Name & "<thead><tr><th>Season</th><th>Team</th><th>G</th><th>GS</th><th>MPG</th><th>PPG</th><th>APG</th><th>RPG</th><th>DRPG</th><th>ORPG</th><th>SPG</th><th>BPG</th><th>TOPG</th><th>Points</th><th>FGM</th><th>FGA</th><th>FG%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>Assists</th><th>DRebs</th><th>ORebs</th><th>Steals</th><th>Blocks</th><th>TOs</th><th>DQ</th><th>PER</th><th>TS%</th><th>EFF</th></tr></thead>"
            Name = Name & "<tbody>"
            ' Clears slots 1 to 32 before any regular-season totals are added. Slot 0 is never
            ' written.
            For x2 = 1 To 32
                HighOne(x2) = 0
                HighTwo(x2) = 0
            Next

            'find and out current season stats
            If League.GameDate >= 120 Then
                ' Here CurrentStatsList is indexed by PlayerID, unlike the header box.
                With CurrentStatsList(PlayerList(x).PlayerID)
                    'Check if there are enough stats for PER calculation
                    If .FGA > 0 Or .FTA > 0 Or .Assists > 0 Or .Turnovers > 0 Then
                        ' PER is the weighted sum of made field goals, steals, threes, free
                        ' throws, blocks, rebounds and assists, minus fouls, missed free throws,
                        ' missed field goals and turnovers, divided by minutes. For example, one
                        ' made field goal and nothing else in 10 minutes gives 85.91 / 10, shown
                        ' as "8.6".
                        If .Minutes > 500 Or .Minutes / .G >= 6.1 Then
                            'Use a formula(http://www.wagerlab.com/nba/player-efficiency-rating-nba-calculations) and only show if minutes > 500, or average of 6.1 minutes per game
                            sPER = Format(((.FGM * 85.91 + .Steals * 53.897 + .FG3PM * 51.757 + .FTM * 46.845 + .Blocks * 39.19 + .ORebs * 39.19 + .DRebs * 14.707 + .Assists * 34.677 - .Fouls * 17.174 - (.FTA - .FTM) * 20.091 - (.FGA - .FGM) * 39.19) - .Turnovers * 53.897) * (1 / .Minutes), "0.0")
                        Else
                            sPER = "N/A"
                        End If
                    Else
                        sPER = "0.0"
                    End If
                    ' EFF adds points, assists, both rebound types, steals and blocks, subtracts
                    ' misses and turnovers, and divides by games. For example, 20+5+4+2+1+1 = 33,
                    ' minus 7 missed FG, 1 missed FT and 3 turnovers, gives 22 over one game,
                    ' shown as "22.0".
                    If .G > 0 Then
                        sEFF = Format(((.Points + .Assists + .DRebs + .ORebs + .Steals + .Blocks - (.FGA - .FGM) - (.FTA - .FTM) - .Turnovers) / .G), "0.0")
                    Else
                        sEFF = "0.0"
                    End If
                    ' TS is points over twice the sum of FGA and 0.44 times FTA. For example, 20
                    ' points on 15 FGA and 5 FTA gives 20 / (2 × 17.2) = 0.581, shown as ".581".
                    If .FGA > 0 Or .FTA > 0 Then
                        sTS = Format((.Points * 1 / (2 * (.FGA + .FTA * 0.44))), ".000")
                    Else
                        sTS = ".000"
                    End If

                    ' The row label is GetSaveName(1) for TeamID up to 64 and GetSaveName(3) above
                    ' 64. The numbers come from CurrentStatsList in both cases.
                    If PlayerList(x).TeamID <= 64 Then
                        Name = Name & "<tr><td>" & League.SeasonID & "</td><td>" & League.GetSaveName(1) & " Season</td><td>" & .G & "</td><td>" & .GS & "</td><td>" & Format(.MPG, "0.0") & "</td><td>" & Format(.PPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.dRPG, "0.0") & "</td><td>" & Format(.ORPG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.TOPG, "0.0") & "</td><td>" & .Points & "</td><td>" & .FGM & "</td><td>" & .FGA & "</td><td>" & Format(.FGPct, ".000") & "</td><td>" & .FTM & "</td><td>" & .FTA & "</td><td>" & Format(.FTPct, ".000") & "</td><td>" & .FG3PM & "</td><td>" & .FG3PA & "</td><td>" & Format(.FG3PPct, ".000") & "</td><td>" & .Assists & "</td><td>" & .DRebs & "</td><td>" & .ORebs & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .DQ & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFF & "</td></tr>"
                    Else
                        Name = Name & "<tr><td>" & League.SeasonID & "</td><td>" & League.GetSaveName(3) & " Season</td><td>" & .G & "</td><td>" & .GS & "</td><td>" & Format(.MPG, "0.0") & "</td><td>" & Format(.PPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.dRPG, "0.0") & "</td><td>" & Format(.ORPG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.TOPG, "0.0") & "</td><td>" & .Points & "</td><td>" & .FGM & "</td><td>" & .FGA & "</td><td>" & Format(.FGPct, ".000") & "</td><td>" & .FTM & "</td><td>" & .FTA & "</td><td>" & Format(.FTPct, ".000") & "</td><td>" & .FG3PM & "</td><td>" & .FG3PA & "</td><td>" & Format(.FG3PPct, ".000") & "</td><td>" & .Assists & "</td><td>" & .DRebs & "</td><td>" & .ORebs & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .DQ & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFF & "</td></tr>"

                    End If
                    ' Live regular-season figures are always added to the PRO accumulator,
                    ' whatever the player's team.
                    HighOne(2) = HighOne(2) + .G
                    HighOne(3) = HighOne(3) + .GS
                    HighOne(4) = HighOne(4) + .Minutes
                    HighOne(13) = HighOne(13) + .Points
                    HighOne(14) = HighOne(14) + .FGM
                    HighOne(15) = HighOne(15) + .FGA
                    HighOne(17) = HighOne(17) + .FTM
                    HighOne(18) = HighOne(18) + .FTA
                    HighOne(20) = HighOne(20) + .FG3PM
                    HighOne(21) = HighOne(21) + .FG3PA
                    HighOne(23) = HighOne(23) + .Assists
                    HighOne(24) = HighOne(24) + .DRebs
                    HighOne(25) = HighOne(25) + .ORebs
                    HighOne(26) = HighOne(26) + .Steals
                    HighOne(27) = HighOne(27) + .Blocks
                    HighOne(28) = HighOne(28) + .Turnovers
                    HighOne(29) = HighOne(29) + .DQ
                End With

                ' A second live row appears only when the player has DLeagueStatsList games this
                ' season. It is labelled with GetSaveName(2) and added to HighTwo.
                If DLeagueStatsList(PlayerList(x).PlayerID).G > 0 Then
                    With DLeagueStatsList(PlayerList(x).PlayerID)
                        'Check if there are enough stats for PER calculation
                        If .FGA > 0 Or .FTA > 0 Or .Assists > 0 Or .Turnovers > 0 Then
                            ' G is already known to be positive here, so the minutes-per-game test
                            ' divides by a nonzero count.
                            If .Minutes > 500 Or .Minutes / .G >= 6.1 Then
                                'Use a formula(http://www.wagerlab.com/nba/player-efficiency-rating-nba-calculations) and only show if minutes > 500, or average of 6.1 minutes per game
                                sPER = Format(((.FGM * 85.91 + .Steals * 53.897 + .FG3PM * 51.757 + .FTM * 46.845 + .Blocks * 39.19 + .ORebs * 39.19 + .DRebs * 14.707 + .Assists * 34.677 - .Fouls * 17.174 - (.FTA - .FTM) * 20.091 - (.FGA - .FGM) * 39.19) - .Turnovers * 53.897) * (1 / .Minutes), "0.0")
                            Else
                                sPER = "N/A"
                            End If
                        Else
                            sPER = "0.0"
                        End If

                        If .G > 0 Then
                            sEFF = Format(((.Points + .Assists + .DRebs + .ORebs + .Steals + .Blocks - (.FGA - .FGM) - (.FTA - .FTM) - .Turnovers) / .G), "0.0")
                        Else
                            sEFF = "0.0"
                        End If
                        If .FGA > 0 Or .FTA > 0 Then
                            sTS = Format((.Points * 1 / (2 * (.FGA + .FTA * 0.44))), ".000")
                        Else
                            sTS = ".000"
                        End If

                        Name = Name & "<tr><td>" & League.SeasonID & "</td><td>" & League.GetSaveName(2) & " Season</td><td>" & .G & "</td><td>" & .GS & "</td><td>" & Format(.MPG, "0.0") & "</td><td>" & Format(.PPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.dRPG, "0.0") & "</td><td>" & Format(.ORPG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.TOPG, "0.0") & "</td><td>" & .Points & "</td><td>" & .FGM & "</td><td>" & .FGA & "</td><td>" & Format(.FGPct, ".000") & "</td><td>" & .FTM & "</td><td>" & .FTA & "</td><td>" & Format(.FTPct, ".000") & "</td><td>" & .FG3PM & "</td><td>" & .FG3PA & "</td><td>" & Format(.FG3PPct, ".000") & "</td><td>" & .Assists & "</td><td>" & .DRebs & "</td><td>" & .ORebs & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .DQ & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFF & "</td></tr>"

                        HighTwo(2) = HighTwo(2) + .G
                        HighTwo(3) = HighTwo(3) + .GS
                        HighTwo(4) = HighTwo(4) + .Minutes
                        HighTwo(13) = HighTwo(13) + .Points
                        HighTwo(14) = HighTwo(14) + .FGM
                        HighTwo(15) = HighTwo(15) + .FGA
                        HighTwo(17) = HighTwo(17) + .FTM
                        HighTwo(18) = HighTwo(18) + .FTA
                        HighTwo(20) = HighTwo(20) + .FG3PM
                        HighTwo(21) = HighTwo(21) + .FG3PA
                        HighTwo(23) = HighTwo(23) + .Assists
                        HighTwo(24) = HighTwo(24) + .DRebs
                        HighTwo(25) = HighTwo(25) + .ORebs
                        HighTwo(26) = HighTwo(26) + .Steals
                        HighTwo(27) = HighTwo(27) + .Blocks
                        HighTwo(28) = HighTwo(28) + .Turnovers
                        HighTwo(29) = HighTwo(29) + .DQ
                    End With
                End If
            End If

            'add stats
            nRow = g_gameDB.loadDataListSQL("SELECT * FROM SeasonStats Where PlayerID = '" & Replace(PlayerList(x).GetUniqueID, "'", "''") & "' ORDER BY SeasonID Desc, Key Desc")
            ' Stored season rows arrive newest SeasonID first and, within a season, by Key
            ' descending. Rows whose Team is "FA" are neither shown nor added to totals.
            For Each tempRow In nRow
                If tempRow.Item("Team") <> "FA" Then    'Don't show FA stats
                    'PER, 3P% and TS%
                    If tempRow.Item("FGA") > 0 Or tempRow.Item("FTA") > 0 Or tempRow.Item("Assists") > 0 Or tempRow.Item("Turnovers") > 0 Then
                        ' The stored-row PER uses the same weights, except the foul term is
                        ' Minutes × 0.1 × 17.174, about 1.72 per minute, instead of a foul count.
                        ' Arithmetic on these Object values is late-bound, which requires Option
                        ' Strict Off.
                        If tempRow.Item("Minutes") > 500 Or (tempRow.Item("Minutes") / tempRow.Item("G")) >= 6.1 Then
                            'Use a formula(http://www.wagerlab.com/nba/player-efficiency-rating-nba-calculations) and only show if minutes > 500, or average of 6.1 minutes per game
                            sPER = Format(((tempRow.Item("FGM") * 85.91 + tempRow.Item("Steals") * 53.897 + tempRow.Item("FG3PM") * 51.757 + tempRow.Item("FTM") * 46.845 + tempRow.Item("Blocks") * 39.19 + tempRow.Item("ORebs") * 39.19 + tempRow.Item("DRebs") * 14.707 + tempRow.Item("Assists") * 34.677 - tempRow.Item("Minutes") * 0.1 * 17.174 - (tempRow.Item("FTA") - tempRow.Item("FTM")) * 20.091 - (tempRow.Item("FGA") - tempRow.Item("FGM")) * 39.19) - tempRow.Item("Turnovers") * 53.897) * (1 / tempRow.Item("Minutes")), "0.0")
                        Else
                            sPER = "N/A"
                        End If
                    Else
                        sPER = "0.0"
                    End If
                    ' Stored rows use the same EFF rule as the live rows, with a zero-game row
                    ' shown as "0.0".
                    If tempRow.Item("G") > 0 Then
                        sEFF = Format(((tempRow.Item("Points") + tempRow.Item("Assists") + tempRow.Item("DRebs") + tempRow.Item("ORebs") + tempRow.Item("Steals") + tempRow.Item("Blocks") - (tempRow.Item("FGA") - tempRow.Item("FGM")) - (tempRow.Item("FTA") - tempRow.Item("FTM")) - tempRow.Item("Turnovers")) / tempRow.Item("G")), "0.0")
                    Else
                        sEFF = "0.0"
                    End If
                    ' TS uses the same points-over-true-attempts rule; a row with no FGA or FTA
                    ' prints ".000".
                    If tempRow.Item("FGA") > 0 Or tempRow.Item("FTA") > 0 Then
                        sTS = Format((tempRow.Item("Points") * 1 / (2 * (tempRow.Item("FGA") + tempRow.Item("FTA") * 0.44))), ".000")
                    Else
                        sTS = ".000"
                    End If

                    ' Counting stats print as stored. Per-game columns use one decimal, and
                    ' percentages use ".000", so 0.456 prints as ".456".
                    Name = Name & "<tr>"
                    Name = Name & "<td>" & tempRow.Item("SeasonID") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("Team") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("G") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("GS") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("MPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("PPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("APG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("RPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("DRPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("ORPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("SPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("BPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("TOPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("Points") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("FGM") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("FGA") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("FGPct"), ".000") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("FTM") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("FTA") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("FTPct"), ".000") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("FG3PM") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("FG3PA") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("FG3PPct"), ".000") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("Assists") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("DRebs") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("ORebs") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("Steals") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("Blocks") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("Turnovers") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("DQ") & "</td>"
                    Name = Name & "<td>" & sPER & "</td>"
                    Name = Name & "<td>" & sTS & "</td>"
                    Name = Name & "<td>" & sEFF & "</td>"
                    Name = Name & "</tr>"

                    ' A stored row counts toward career totals only when LeagueID is positive and
                    ' SeasonID differs from the current season. That keeps the current season from
                    ' being added twice, since it comes only through the live lists. LeagueID 2
                    ' goes to HighTwo, and any other positive LeagueID goes to HighOne.
                    If tempRow.Item("LeagueID") > 0 Then
                        If tempRow.Item("SeasonID") <> League.SeasonID Then
                            If tempRow.Item("LeagueID") <> 2 Then    'If Pro or PBL
                                HighOne(2) = HighOne(2) + tempRow.Item("G")
                                HighOne(3) = HighOne(3) + tempRow.Item("GS")
                                HighOne(4) = HighOne(4) + tempRow.Item("Minutes")
                                HighOne(13) = HighOne(13) + tempRow.Item("Points")
                                HighOne(14) = HighOne(14) + tempRow.Item("FGM")
                                HighOne(15) = HighOne(15) + tempRow.Item("FGA")
                                HighOne(17) = HighOne(17) + tempRow.Item("FTM")
                                HighOne(18) = HighOne(18) + tempRow.Item("FTA")
                                HighOne(20) = HighOne(20) + tempRow.Item("FG3PM")
                                HighOne(21) = HighOne(21) + tempRow.Item("FG3PA")
                                HighOne(23) = HighOne(23) + tempRow.Item("Assists")
                                HighOne(24) = HighOne(24) + tempRow.Item("DRebs")
                                HighOne(25) = HighOne(25) + tempRow.Item("ORebs")
                                HighOne(26) = HighOne(26) + tempRow.Item("Steals")
                                HighOne(27) = HighOne(27) + tempRow.Item("Blocks")
                                HighOne(28) = HighOne(28) + tempRow.Item("Turnovers")
                                HighOne(29) = HighOne(29) + tempRow.Item("DQ")
                            Else
                                HighTwo(2) = HighTwo(2) + tempRow.Item("G")
                                HighTwo(3) = HighTwo(3) + tempRow.Item("GS")
                                HighTwo(4) = HighTwo(4) + tempRow.Item("Minutes")
                                HighTwo(13) = HighTwo(13) + tempRow.Item("Points")
                                HighTwo(14) = HighTwo(14) + tempRow.Item("FGM")
                                HighTwo(15) = HighTwo(15) + tempRow.Item("FGA")
                                HighTwo(17) = HighTwo(17) + tempRow.Item("FTM")
                                HighTwo(18) = HighTwo(18) + tempRow.Item("FTA")
                                HighTwo(20) = HighTwo(20) + tempRow.Item("FG3PM")
                                HighTwo(21) = HighTwo(21) + tempRow.Item("FG3PA")
                                HighTwo(23) = HighTwo(23) + tempRow.Item("Assists")
                                HighTwo(24) = HighTwo(24) + tempRow.Item("DRebs")
                                HighTwo(25) = HighTwo(25) + tempRow.Item("ORebs")
                                HighTwo(26) = HighTwo(26) + tempRow.Item("Steals")
                                HighTwo(27) = HighTwo(27) + tempRow.Item("Blocks")
                                HighTwo(28) = HighTwo(28) + tempRow.Item("Turnovers")
                                HighTwo(29) = HighTwo(29) + tempRow.Item("DQ")
                            End If
                        End If
                    End If
                End If
            Next

            'PER, 3P% and TS% for totals
            If HighOne(15) > 0 Or HighOne(18) > 0 Or HighOne(23) > 0 Or HighOne(28) > 0 Then
                'Check if there are enough stats for PER calculation
                'Use a formula(http://www.wagerlab.com/nba/player-efficiency-rating-nba-calculations) and only show if minutes > 500, or average of 6.1 minutes per game
                If HighOne(4) > 500 Or HighOne(4) / HighOne(2) >= 6.1 Then
                    ' Career PER uses the minutes-based foul term. For example, 1000 minutes with
                    ' only 100 FGM on 200 FGA gives (8591 − 1717.4 − 3919) / 1000 = 2.95, shown as
                    ' "3.0".
                    sPER = Format(((HighOne(14) * 85.91 + HighOne(26) * 53.897 + HighOne(20) * 51.757 + HighOne(17) * 46.845 + HighOne(27) * 39.19 + HighOne(25) * 39.19 + HighOne(24) * 14.707 + HighOne(23) * 34.677 - HighOne(4) * 0.1 * 17.174 - (HighOne(18) - HighOne(17)) * 20.091 - (HighOne(15) - HighOne(14)) * 39.19) - HighOne(28) * 53.897) * (1 / HighOne(4)), "0.0")
                Else
                    sPER = "N/A"
                End If
            Else
                sPER = "0.0"
            End If
            ' Career EFF divides the summed totals by total games, so it is a per-game average
            ' over the whole career, not a mean of seasonal EFF values.
            If HighOne(2) > 0 Then
                sEFF = Format(((HighOne(13) + HighOne(23) + HighOne(24) + HighOne(25) + HighOne(26) + HighOne(27) - (HighOne(15) - HighOne(14)) - (HighOne(18) - HighOne(17)) - HighOne(28)) / HighOne(2)), "0.0")
            Else
                sEFF = "0.0"
            End If
            ' Career TS is computed from summed points and attempts, so high-volume seasons weigh
            ' more than low-volume ones.
            If HighOne(15) > 0 Or HighOne(18) > 0 Then
                sTS = Format((HighOne(13) * 1 / (2 * (HighOne(15) + HighOne(18) * 0.44))), ".000")
            Else
                sTS = ".000"
            End If

            If HighOne(2) > 0 Then
                ' Per-game averages divide totals by career games. For example, 2000 minutes over
                ' 80 games gives MPG "25.0". RPG sums defensive and offensive rebounds before
                ' dividing.
                Results(4) = Format((HighOne(4) / HighOne(2)), "0.0")
                Results(5) = Format((HighOne(13) / HighOne(2)), "0.0")
                Results(6) = Format((HighOne(23) / HighOne(2)), "0.0")
                Results(7) = Format(((HighOne(24) + HighOne(25)) / HighOne(2)), "0.0")
                Results(8) = Format((HighOne(24) / HighOne(2)), "0.0")
                Results(9) = Format((HighOne(25) / HighOne(2)), "0.0")
                Results(10) = Format((HighOne(26) / HighOne(2)), "0.0")
                Results(11) = Format((HighOne(27) / HighOne(2)), "0.0")
                Results(12) = Format((HighOne(28) / HighOne(2)), "0.0")
                ' Each shooting percentage is guarded by its own attempt count, so zero attempts
                ' print ".000" instead of dividing by zero.
                If HighOne(15) > 0 Then
                    Results(16) = Format((HighOne(14) / HighOne(15)), ".000")
                Else
                    Results(16) = ".000"
                End If
                If HighOne(18) > 0 Then
                    Results(19) = Format((HighOne(17) / HighOne(18)), ".000")
                Else
                    Results(19) = ".000"
                End If
                If HighOne(21) > 0 Then
                    Results(22) = Format((HighOne(20) / HighOne(21)), ".000")
                Else
                    Results(22) = ".000"
                End If
            Else
                ' With no games accumulated, every derived cell gets a zero string, so the row
                ' still has all 33 columns filled.
                Results(4) = "0.0"
                Results(5) = "0.0"
                Results(6) = "0.0"
                Results(7) = "0.0"
                Results(8) = "0.0"
                Results(9) = "0.0"
                Results(10) = "0.0"
                Results(11) = "0.0"
                Results(12) = "0.0"
                Results(16) = ".000"
                Results(19) = ".000"
                Results(22) = ".000"
            End If

            ' The PRO career row is always printed, even when every total is zero, for example for
            ' a player whose only stats are DL seasons.
            Name = Name & "<tr><td>CAREER</td><td>PRO</td><td>" & HighOne(2) & "</td><td>" & HighOne(3) & "</td><td>" & Results(4) & "</td><td>" & Results(5) & "</td><td>" & Results(6) & "</td><td>" & Results(7) & "</td><td>" & Results(8) & "</td><td>" & Results(9) & "</td><td>" & Results(10) & "</td><td>" & Results(11) & "</td><td>" & Results(12) & "</td><td>" & HighOne(13) & "</td><td>" & HighOne(14) & "</td><td>" & HighOne(15) & "</td><td>" & Results(16) & "</td><td>" & HighOne(17) & "</td><td>" & HighOne(18) & "</td><td>" & Results(19) & "</td><td>" & HighOne(20) & "</td><td>" & HighOne(21) & "</td><td>" & Results(22) & "</td><td>" & HighOne(23) & "</td><td>" & HighOne(24) & "</td><td>" & HighOne(25) & "</td><td>" & HighOne(26) & "</td><td>" & HighOne(27) & "</td><td>" & HighOne(28) & "</td><td>" & HighOne(29) & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFF & "</td></tr>"

            'PER, 3P% and TS% for totals
            If HighTwo(2) > 0 Then
                ' The DL career row is built and printed only when HighTwo has accumulated at
                ' least one game.
                If HighTwo(15) > 0 Or HighTwo(18) > 0 Or HighTwo(23) > 0 Or HighTwo(28) > 0 Then
                    'Check if there are enough stats for PER calculation
                    'Use a formula(http://www.wagerlab.com/nba/player-efficiency-rating-nba-calculations) and only show if minutes > 500, or average of 6.1 minutes per game
                    If HighTwo(4) > 500 Or HighTwo(4) / HighTwo(2) >= 6.1 Then
                        ' The DL totals go through the same PER, EFF and TS rules as the PRO
                        ' totals, including the minutes-based foul term.
                        sPER = Format(((HighTwo(14) * 85.91 + HighTwo(26) * 53.897 + HighTwo(20) * 51.757 + HighTwo(17) * 46.845 + HighTwo(27) * 39.19 + HighTwo(25) * 39.19 + HighTwo(24) * 14.707 + HighTwo(23) * 34.677 - HighTwo(4) * 0.1 * 17.174 - (HighTwo(18) - HighTwo(17)) * 20.091 - (HighTwo(15) - HighTwo(14)) * 39.19) - HighTwo(28) * 53.897) * (1 / HighTwo(4)), "0.0")
                    Else
                        sPER = "N/A"
                    End If
                Else
                    sPER = "0.0"
                End If
                If HighTwo(2) > 0 Then
                    sEFF = Format(((HighTwo(13) + HighTwo(23) + HighTwo(24) + HighTwo(25) + HighTwo(26) + HighTwo(27) - (HighTwo(15) - HighTwo(14)) - (HighTwo(18) - HighTwo(17)) - HighTwo(28)) / HighTwo(2)), "0.0")
                Else
                    sEFF = "0.0"
                End If
                If HighTwo(15) > 0 Or HighTwo(18) > 0 Then
                    sTS = Format((HighTwo(13) * 1 / (2 * (HighTwo(15) + HighTwo(18) * 0.44))), ".000")
                Else
                    sTS = ".000"
                End If

                If HighTwo(2) > 0 Then
                    ' Results is overwritten here, which is fine because the PRO row has already
                    ' been concatenated into Name.
                    Results(4) = Format((HighTwo(4) / HighTwo(2)), "0.0")
                    Results(5) = Format((HighTwo(13) / HighTwo(2)), "0.0")
                    Results(6) = Format((HighTwo(23) / HighTwo(2)), "0.0")
                    Results(7) = Format(((HighTwo(24) + HighTwo(25)) / HighTwo(2)), "0.0")
                    Results(8) = Format((HighTwo(24) / HighTwo(2)), "0.0")
                    Results(9) = Format((HighTwo(25) / HighTwo(2)), "0.0")
                    Results(10) = Format((HighTwo(26) / HighTwo(2)), "0.0")
                    Results(11) = Format((HighTwo(27) / HighTwo(2)), "0.0")
                    Results(12) = Format((HighTwo(28) / HighTwo(2)), "0.0")
                    If HighTwo(15) > 0 Then
                        Results(16) = Format((HighTwo(14) / HighTwo(15)), ".000")
                    Else
                        Results(16) = ".000"
                    End If
                    If HighTwo(18) > 0 Then
                        Results(19) = Format((HighTwo(17) / HighTwo(18)), ".000")
                    Else
                        Results(19) = ".000"
                    End If
                    If HighTwo(21) > 0 Then
                        Results(22) = Format((HighTwo(20) / HighTwo(21)), ".000")
                    Else
                        Results(22) = ".000"
                    End If
                Else
                    Results(4) = "0.0"
                    Results(5) = "0.0"
                    Results(6) = "0.0"
                    Results(7) = "0.0"
                    Results(8) = "0.0"
                    Results(9) = "0.0"
                    Results(10) = "0.0"
                    Results(11) = "0.0"
                    Results(12) = "0.0"
                    Results(16) = ".000"
                    Results(19) = ".000"
                    Results(22) = ".000"
                End If

                ' Labelled "DL" and laid out with the same 33 columns as the PRO row.
                Name = Name & "<tr><td>CAREER</td><td>DL</td><td>" & HighTwo(2) & "</td><td>" & HighTwo(3) & "</td><td>" & Results(4) & "</td><td>" & Results(5) & "</td><td>" & Results(6) & "</td><td>" & Results(7) & "</td><td>" & Results(8) & "</td><td>" & Results(9) & "</td><td>" & Results(10) & "</td><td>" & Results(11) & "</td><td>" & Results(12) & "</td><td>" & HighTwo(13) & "</td><td>" & HighTwo(14) & "</td><td>" & HighTwo(15) & "</td><td>" & Results(16) & "</td><td>" & HighTwo(17) & "</td><td>" & HighTwo(18) & "</td><td>" & Results(19) & "</td><td>" & HighTwo(20) & "</td><td>" & HighTwo(21) & "</td><td>" & Results(22) & "</td><td>" & HighTwo(23) & "</td><td>" & HighTwo(24) & "</td><td>" & HighTwo(25) & "</td><td>" & HighTwo(26) & "</td><td>" & HighTwo(27) & "</td><td>" & HighTwo(28) & "</td><td>" & HighTwo(29) & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFF & "</td></tr>"
            End If

            Name = Name & "</tbody>"
            Name = Name & "</table>"

            ' The playoff table repeats the regular-season structure, using PlayoffStatsList and
            ' the PlayoffStats table.
            Name = Name & "<h5 class='ui header'><i class='chart bar icon'></i><div class='content'>Career Stats - Playoffs</div></h5>"
            Name = Name & "<table class='ui selectable basic table' style='width: 100%;'>"
            Name = Name & "<thead><tr><th>Season</th><th>Team</th><th>G</th><th>GS</th><th>MPG</th><th>PPG</th><th>APG</th><th>RPG</th><th>DRPG</th><th>ORPG</th><th>SPG</th><th>BPG</th><th>TOPG</th><th>Points</th><th>FGM</th><th>FGA</th><th>FG%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>Assists</th><th>DRebs</th><th>ORebs</th><th>Steals</th><th>Blocks</th><th>TOs</th><th>DQ</th><th>PER</th><th>TS%</th><th>EFF</th></tr></thead>"
            Name = Name & "<tbody>"


            ' Clears both accumulators again so the playoff totals start from zero rather than
            ' from the regular-season totals.
            For y = 1 To 32
                HighOne(y) = 0
                HighTwo(y) = 0
            Next

            'find and out current season stats
            If League.GameDate >= 299 Then
                ' A live playoff row appears only once League.GameDate reaches 299. There is a
                ' single PlayoffStatsList entry per player, and its league is judged from the
                ' player's team.
                With PlayoffStatsList(PlayerList(x).PlayerID)
                    'Check if there are enough stats for PER calculation
                    If .FGA > 0 Or .FTA > 0 Or .Assists > 0 Or .Turnovers > 0 Then
                        ' This uses the same gates as the regular season. A player with zero games
                        ' but some attempts divides minutes by zero here rather than being
                        ' screened out first.
                        If .Minutes > 500 Or .Minutes / .G >= 6.1 Then
                            'Use a formula(http://www.wagerlab.com/nba/player-efficiency-rating-nba-calculations) and only show if minutes > 500, or average of 6.1 minutes per game
                            sPER = Format(((.FGM * 85.91 + .Steals * 53.897 + .FG3PM * 51.757 + .FTM * 46.845 + .Blocks * 39.19 + .ORebs * 39.19 + .DRebs * 14.707 + .Assists * 34.677 - .Fouls * 17.174 - (.FTA - .FTM) * 20.091 - (.FGA - .FGM) * 39.19) - .Turnovers * 53.897) * (1 / .Minutes), "0.0")
                        Else
                            sPER = "N/A"
                        End If
                    Else
                        sPER = "0.0"
                    End If
                    If .G > 0 Then
                        sEFF = Format(((.Points + .Assists + .DRebs + .ORebs + .Steals + .Blocks - (.FGA - .FGM) - (.FTA - .FTM) - .Turnovers) / .G), "0.0")
                    Else
                        sEFF = "0.0"
                    End If
                    If .FGA > 0 Or .FTA > 0 Then
                        sTS = Format((.Points * 1 / (2 * (.FGA + .FTA * 0.44))), ".000")
                    Else
                        sTS = ".000"
                    End If

                    ' Label choice: TeamID up to 32 and active uses GetSaveName(1). TeamID up to
                    ' 32 and inactive, or TeamID 33 to 64, uses GetSaveName(2). Above 64 uses
                    ' GetSaveName(3).
                    If PlayerList(x).TeamID <= 64 Then
                        If PlayerList(x).TeamID <= 32 And Not PlayerList(x).Inactive Then
                            Name = Name & "<tr><td>" & League.SeasonID & "</td><td>" & League.GetSaveName(1) & " Season</td><td>" & .G & "</td><td>" & .GS & "</td><td>" & Format(.MPG, "0.0") & "</td><td>" & Format(.PPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.dRPG, "0.0") & "</td><td>" & Format(.ORPG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.TOPG, "0.0") & "</td><td>" & .Points & "</td><td>" & .FGM & "</td><td>" & .FGA & "</td><td>" & Format(.FGPct, ".000") & "</td><td>" & .FTM & "</td><td>" & .FTA & "</td><td>" & Format(.FTPct, ".000") & "</td><td>" & .FG3PM & "</td><td>" & .FG3PA & "</td><td>" & Format(.FG3PPct, ".000") & "</td><td>" & .Assists & "</td><td>" & .DRebs & "</td><td>" & .ORebs & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .DQ & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFF & "</td></tr>"
                        Else
                            Name = Name & "<tr><td>" & League.SeasonID & "</td><td>" & League.GetSaveName(2) & " Season</td><td>" & .G & "</td><td>" & .GS & "</td><td>" & Format(.MPG, "0.0") & "</td><td>" & Format(.PPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.dRPG, "0.0") & "</td><td>" & Format(.ORPG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.TOPG, "0.0") & "</td><td>" & .Points & "</td><td>" & .FGM & "</td><td>" & .FGA & "</td><td>" & Format(.FGPct, ".000") & "</td><td>" & .FTM & "</td><td>" & .FTA & "</td><td>" & Format(.FTPct, ".000") & "</td><td>" & .FG3PM & "</td><td>" & .FG3PA & "</td><td>" & Format(.FG3PPct, ".000") & "</td><td>" & .Assists & "</td><td>" & .DRebs & "</td><td>" & .ORebs & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .DQ & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFF & "</td></tr>"
                        End If
                    Else
                        Name = Name & "<tr><td>" & League.SeasonID & "</td><td>" & League.GetSaveName(3) & " Season</td><td>" & .G & "</td><td>" & .GS & "</td><td>" & Format(.MPG, "0.0") & "</td><td>" & Format(.PPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.dRPG, "0.0") & "</td><td>" & Format(.ORPG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.TOPG, "0.0") & "</td><td>" & .Points & "</td><td>" & .FGM & "</td><td>" & .FGA & "</td><td>" & Format(.FGPct, ".000") & "</td><td>" & .FTM & "</td><td>" & .FTA & "</td><td>" & Format(.FTPct, ".000") & "</td><td>" & .FG3PM & "</td><td>" & .FG3PA & "</td><td>" & Format(.FG3PPct, ".000") & "</td><td>" & .Assists & "</td><td>" & .DRebs & "</td><td>" & .ORebs & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .DQ & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFF & "</td></tr>"
                    End If
                    ' VB's And binds tighter than Or, so this reads TeamID > 64 Or (TeamID <= 32
                    ' And Not Inactive). PRO totals get teams above 64 plus active players on
                    ' teams 1–32. DL totals get teams 33–64 and inactive players on 1–32, matching
                    ' the GetSaveName(2) label above.
                    If PlayerList(x).TeamID > 64 Or PlayerList(x).TeamID <= 32 And Not PlayerList(x).Inactive Then
                        HighOne(2) = HighOne(2) + .G
                        HighOne(3) = HighOne(3) + .GS
                        HighOne(4) = HighOne(4) + .Minutes
                        HighOne(13) = HighOne(13) + .Points
                        HighOne(14) = HighOne(14) + .FGM
                        HighOne(15) = HighOne(15) + .FGA
                        HighOne(17) = HighOne(17) + .FTM
                        HighOne(18) = HighOne(18) + .FTA
                        HighOne(20) = HighOne(20) + .FG3PM
                        HighOne(21) = HighOne(21) + .FG3PA
                        HighOne(23) = HighOne(23) + .Assists
                        HighOne(24) = HighOne(24) + .DRebs
                        HighOne(25) = HighOne(25) + .ORebs
                        HighOne(26) = HighOne(26) + .Steals
                        HighOne(27) = HighOne(27) + .Blocks
                        HighOne(28) = HighOne(28) + .Turnovers
                        HighOne(29) = HighOne(29) + .DQ
                    Else
                        HighTwo(2) = HighTwo(2) + .G
                        HighTwo(3) = HighTwo(3) + .GS
                        HighTwo(4) = HighTwo(4) + .Minutes
                        HighTwo(13) = HighTwo(13) + .Points
                        HighTwo(14) = HighTwo(14) + .FGM
                        HighTwo(15) = HighTwo(15) + .FGA
                        HighTwo(17) = HighTwo(17) + .FTM
                        HighTwo(18) = HighTwo(18) + .FTA
                        HighTwo(20) = HighTwo(20) + .FG3PM
                        HighTwo(21) = HighTwo(21) + .FG3PA
                        HighTwo(23) = HighTwo(23) + .Assists
                        HighTwo(24) = HighTwo(24) + .DRebs
                        HighTwo(25) = HighTwo(25) + .ORebs
                        HighTwo(26) = HighTwo(26) + .Steals
                        HighTwo(27) = HighTwo(27) + .Blocks
                        HighTwo(28) = HighTwo(28) + .Turnovers
                        HighTwo(29) = HighTwo(29) + .DQ
                    End If
                End With
            End If

            'add stats
            nRow = g_gameDB.loadDataListSQL("SELECT * FROM PlayoffStats Where PlayerID = '" & Replace(PlayerList(x).GetUniqueID, "'", "''") & "' ORDER BY SeasonID Desc, Key Desc")
            ' Stored playoff rows come newest first and skip the "FA" team, as in the
            ' regular-season table.
            For Each tempRow In nRow
                If tempRow.Item("Team") <> "FA" Then    'Don't show FA stats
                    'PER, 3P% and TS%
                    If tempRow.Item("FGA") > 0 Or tempRow.Item("FTA") > 0 Or tempRow.Item("Assists") > 0 Or tempRow.Item("Turnovers") > 0 Then
                        ' Stored playoff PER uses the same minutes-based foul term as the stored
                        ' regular-season rows.
                        If tempRow.Item("Minutes") > 500 Or (tempRow.Item("Minutes") / tempRow.Item("G")) >= 6.1 Then
                            'Use a formula(http://www.wagerlab.com/nba/player-efficiency-rating-nba-calculations) and only show if minutes > 500, or average of 6.1 minutes per game
                            sPER = Format(((tempRow.Item("FGM") * 85.91 + tempRow.Item("Steals") * 53.897 + tempRow.Item("FG3PM") * 51.757 + tempRow.Item("FTM") * 46.845 + tempRow.Item("Blocks") * 39.19 + tempRow.Item("ORebs") * 39.19 + tempRow.Item("DRebs") * 14.707 + tempRow.Item("Assists") * 34.677 - tempRow.Item("Minutes") * 0.1 * 17.174 - (tempRow.Item("FTA") - tempRow.Item("FTM")) * 20.091 - (tempRow.Item("FGA") - tempRow.Item("FGM")) * 39.19) - tempRow.Item("Turnovers") * 53.897) * (1 / tempRow.Item("Minutes")), "0.0")
                        Else
                            sPER = "N/A"
                        End If
                    Else
                        sPER = "0.0"
                    End If

                    If tempRow.Item("G") > 0 Then
                        sEFF = Format(((tempRow.Item("Points") + tempRow.Item("Assists") + tempRow.Item("DRebs") + tempRow.Item("ORebs") + tempRow.Item("Steals") + tempRow.Item("Blocks") - (tempRow.Item("FGA") - tempRow.Item("FGM")) - (tempRow.Item("FTA") - tempRow.Item("FTM")) - tempRow.Item("Turnovers")) / tempRow.Item("G")), "0.0")
                    Else
                        sEFF = "0.0"
                    End If

                    If tempRow.Item("FGA") > 0 Or tempRow.Item("FTA") > 0 Then
                        sTS = Format((tempRow.Item("Points") * 1 / (2 * (tempRow.Item("FGA") + tempRow.Item("FTA") * 0.44))), ".000")
                    Else
                        sTS = ".000"
                    End If

                    ' Each stored playoff row prints the same 33 cells in the same order as the
                    ' header.
                    Name = Name & "<tr>"
                    Name = Name & "<td>" & tempRow.Item("SeasonID") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("Team") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("G") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("GS") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("MPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("PPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("APG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("RPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("DRPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("ORPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("SPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("BPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("TOPG"), "0.0") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("Points") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("FGM") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("FGA") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("FGPct"), ".000") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("FTM") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("FTA") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("FTPct"), ".000") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("FG3PM") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("FG3PA") & "</td>"
                    Name = Name & "<td>" & Format(tempRow.Item("FG3PPct"), ".000") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("Assists") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("DRebs") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("ORebs") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("Steals") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("Blocks") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("Turnovers") & "</td>"
                    Name = Name & "<td>" & tempRow.Item("DQ") & "</td>"
                    Name = Name & "<td>" & sPER & "</td>"
                    Name = Name & "<td>" & sTS & "</td>"
                    Name = Name & "<td>" & sEFF & "</td>"
                    Name = Name & "</tr>"

                    ' Playoff rows from past seasons are totalled without the positive-LeagueID
                    ' check used for the regular season. A LeagueID of 0 therefore lands in
                    ' HighOne with the PRO totals.
                    If tempRow.Item("SeasonID") <> League.SeasonID Then
                        If tempRow.Item("LeagueID") <> 2 Then    'If Pro or PBL
                            HighOne(2) = HighOne(2) + tempRow.Item("G")
                            HighOne(3) = HighOne(3) + tempRow.Item("GS")
                            HighOne(4) = HighOne(4) + tempRow.Item("Minutes")
                            HighOne(13) = HighOne(13) + tempRow.Item("Points")
                            HighOne(14) = HighOne(14) + tempRow.Item("FGM")
                            HighOne(15) = HighOne(15) + tempRow.Item("FGA")
                            HighOne(17) = HighOne(17) + tempRow.Item("FTM")
                            HighOne(18) = HighOne(18) + tempRow.Item("FTA")
                            HighOne(20) = HighOne(20) + tempRow.Item("FG3PM")
                            HighOne(21) = HighOne(21) + tempRow.Item("FG3PA")
                            HighOne(23) = HighOne(23) + tempRow.Item("Assists")
                            HighOne(24) = HighOne(24) + tempRow.Item("DRebs")
                            HighOne(25) = HighOne(25) + tempRow.Item("ORebs")
                            HighOne(26) = HighOne(26) + tempRow.Item("Steals")
                            HighOne(27) = HighOne(27) + tempRow.Item("Blocks")
                            HighOne(28) = HighOne(28) + tempRow.Item("Turnovers")
                            HighOne(29) = HighOne(29) + tempRow.Item("DQ")
                        Else
                            HighTwo(2) = HighTwo(2) + tempRow.Item("G")
                            HighTwo(3) = HighTwo(3) + tempRow.Item("GS")
                            HighTwo(4) = HighTwo(4) + tempRow.Item("Minutes")
                            HighTwo(13) = HighTwo(13) + tempRow.Item("Points")
                            HighTwo(14) = HighTwo(14) + tempRow.Item("FGM")
                            HighTwo(15) = HighTwo(15) + tempRow.Item("FGA")
                            HighTwo(17) = HighTwo(17) + tempRow.Item("FTM")
                            HighTwo(18) = HighTwo(18) + tempRow.Item("FTA")
                            HighTwo(20) = HighTwo(20) + tempRow.Item("FG3PM")
                            HighTwo(21) = HighTwo(21) + tempRow.Item("FG3PA")
                            HighTwo(23) = HighTwo(23) + tempRow.Item("Assists")
                            HighTwo(24) = HighTwo(24) + tempRow.Item("DRebs")
                            HighTwo(25) = HighTwo(25) + tempRow.Item("ORebs")
                            HighTwo(26) = HighTwo(26) + tempRow.Item("Steals")
                            HighTwo(27) = HighTwo(27) + tempRow.Item("Blocks")
                            HighTwo(28) = HighTwo(28) + tempRow.Item("Turnovers")
                            HighTwo(29) = HighTwo(29) + tempRow.Item("DQ")
                        End If
                    End If
                End If
            Next

            'PER, 3P% and TS% for totals
            If HighOne(15) > 0 Or HighOne(18) > 0 Or HighOne(23) > 0 Or HighOne(28) > 0 Then
                'Check if there are enough stats for PER calculation
                'Use a formula(http://www.wagerlab.com/nba/player-efficiency-rating-nba-calculations) and only show if minutes > 500, or average of 6.1 minutes per game
                If HighOne(4) > 500 Or HighOne(4) / HighOne(2) >= 6.1 Then
                    ' Career playoff PER follows the same formula and minute gates as the
                    ' regular-season career row.
                    sPER = Format(((HighOne(14) * 85.91 + HighOne(26) * 53.897 + HighOne(20) * 51.757 + HighOne(17) * 46.845 + HighOne(27) * 39.19 + HighOne(25) * 39.19 + HighOne(24) * 14.707 + HighOne(23) * 34.677 - HighOne(4) * 0.1 * 17.174 - (HighOne(18) - HighOne(17)) * 20.091 - (HighOne(15) - HighOne(14)) * 39.19) - HighOne(28) * 53.897) * (1 / HighOne(4)), "0.0")
                Else
                    sPER = "N/A"
                End If
            Else
                sPER = "0.0"
            End If

            If HighOne(2) > 0 Then
                ' Career playoff EFF is the per-game average over all accumulated PRO playoff
                ' games.
                sEFF = Format(((HighOne(13) + HighOne(23) + HighOne(24) + HighOne(25) + HighOne(26) + HighOne(27) - (HighOne(15) - HighOne(14)) - (HighOne(18) - HighOne(17)) - HighOne(28)) / HighOne(2)), "0.0")
            Else
                sEFF = "0.0"
            End If

            If HighOne(15) > 0 Or HighOne(18) > 0 Then
                ' Career playoff TS is computed from the summed points and attempts.
                sTS = Format((HighOne(13) * 1 / (2 * (HighOne(15) + HighOne(18) * 0.44))), ".000")
            Else
                sTS = ".000"
            End If

            If HighOne(2) > 0 Then
                ' Averages divide by accumulated playoff games. For example, 120 playoff minutes
                ' over 6 games gives MPG "20.0".
                Results(4) = Format((HighOne(4) / HighOne(2)), "0.0")
                Results(5) = Format((HighOne(13) / HighOne(2)), "0.0")
                Results(6) = Format((HighOne(23) / HighOne(2)), "0.0")
                Results(7) = Format(((HighOne(24) + HighOne(25)) / HighOne(2)), "0.0")
                Results(8) = Format((HighOne(24) / HighOne(2)), "0.0")
                Results(9) = Format((HighOne(25) / HighOne(2)), "0.0")
                Results(10) = Format((HighOne(26) / HighOne(2)), "0.0")
                Results(11) = Format((HighOne(27) / HighOne(2)), "0.0")
                Results(12) = Format((HighOne(28) / HighOne(2)), "0.0")
                If HighOne(15) > 0 Then
                    Results(16) = Format((HighOne(14) / HighOne(15)), ".000")
                Else
                    Results(16) = ".000"
                End If
                If HighOne(18) > 0 Then
                    Results(19) = Format((HighOne(17) / HighOne(18)), ".000")
                Else
                    Results(19) = ".000"
                End If
                If HighOne(21) > 0 Then
                    Results(22) = Format((HighOne(20) / HighOne(21)), ".000")
                Else
                    Results(22) = ".000"
                End If
            Else
                Results(4) = "0.0"
                Results(5) = "0.0"
                Results(6) = "0.0"
                Results(7) = "0.0"
                Results(8) = "0.0"
                Results(9) = "0.0"
                Results(10) = "0.0"
                Results(11) = "0.0"
                Results(12) = "0.0"
                Results(16) = ".000"
                Results(19) = ".000"
                Results(22) = ".000"
            End If

            ' The PRO playoff career row is always printed, even for a player who has never
            ' appeared in a playoff game.
            Name = Name & "<tr><td>CAREER</td><td>PRO</td><td>" & HighOne(2) & "</td><td>" & HighOne(3) & "</td><td>" & Results(4) & "</td><td>" & Results(5) & "</td><td>" & Results(6) & "</td><td>" & Results(7) & "</td><td>" & Results(8) & "</td><td>" & Results(9) & "</td><td>" & Results(10) & "</td><td>" & Results(11) & "</td><td>" & Results(12) & "</td><td>" & HighOne(13) & "</td><td>" & HighOne(14) & "</td><td>" & HighOne(15) & "</td><td>" & Results(16) & "</td><td>" & HighOne(17) & "</td><td>" & HighOne(18) & "</td><td>" & Results(19) & "</td><td>" & HighOne(20) & "</td><td>" & HighOne(21) & "</td><td>" & Results(22) & "</td><td>" & HighOne(23) & "</td><td>" & HighOne(24) & "</td><td>" & HighOne(25) & "</td><td>" & HighOne(26) & "</td><td>" & HighOne(27) & "</td><td>" & HighOne(28) & "</td><td>" & HighOne(29) & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFF & "</td></tr>"

            'PER, 3P% and TS% for totals
            If HighTwo(2) > 0 Then
                ' The DL playoff career row appears only when HighTwo has at least one accumulated
                ' playoff game.
                If HighTwo(15) > 0 Or HighTwo(18) > 0 Or HighTwo(23) > 0 Or HighTwo(28) > 0 Then
                    'Check if there are enough stats for PER calculation
                    'Use a formula(http://www.wagerlab.com/nba/player-efficiency-rating-nba-calculations) and only show if minutes > 500, or average of 6.1 minutes per game
                    If HighTwo(4) > 500 Or HighTwo(4) / HighTwo(2) >= 6.1 Then
                        sPER = Format(((HighTwo(14) * 85.91 + HighTwo(26) * 53.897 + HighTwo(20) * 51.757 + HighTwo(17) * 46.845 + HighTwo(27) * 39.19 + HighTwo(25) * 39.19 + HighTwo(24) * 14.707 + HighTwo(23) * 34.677 - HighTwo(4) * 0.1 * 17.174 - (HighTwo(18) - HighTwo(17)) * 20.091 - (HighTwo(15) - HighTwo(14)) * 39.19) - HighTwo(28) * 53.897) * (1 / HighTwo(4)), "0.0")
                    Else
                        sPER = "N/A"
                    End If
                Else
                    sPER = "0.0"
                End If

                If HighTwo(2) > 0 Then
                    sEFF = Format(((HighTwo(13) + HighTwo(23) + HighTwo(24) + HighTwo(25) + HighTwo(26) + HighTwo(27) - (HighTwo(15) - HighTwo(14)) - (HighTwo(18) - HighTwo(17)) - HighTwo(28)) / HighTwo(2)), "0.0")
                Else
                    sEFF = "0.0"
                End If

                If HighTwo(15) > 0 Or HighTwo(18) > 0 Then
                    sTS = Format((HighTwo(13) * 1 / (2 * (HighTwo(15) + HighTwo(18) * 0.44))), ".000")
                Else
                    sTS = ".000"
                End If

                If HighTwo(2) > 0 Then
                    ' Results is overwritten for the DL row after the PRO playoff row has already
                    ' been appended.
                    Results(4) = Format((HighTwo(4) / HighTwo(2)), "0.0")
                    Results(5) = Format((HighTwo(13) / HighTwo(2)), "0.0")
                    Results(6) = Format((HighTwo(23) / HighTwo(2)), "0.0")
                    Results(7) = Format(((HighTwo(24) + HighTwo(25)) / HighTwo(2)), "0.0")
                    Results(8) = Format((HighTwo(24) / HighTwo(2)), "0.0")
                    Results(9) = Format((HighTwo(25) / HighTwo(2)), "0.0")
                    Results(10) = Format((HighTwo(26) / HighTwo(2)), "0.0")
                    Results(11) = Format((HighTwo(27) / HighTwo(2)), "0.0")
                    Results(12) = Format((HighTwo(28) / HighTwo(2)), "0.0")
                    If HighTwo(15) > 0 Then
                        Results(16) = Format((HighTwo(14) / HighTwo(15)), ".000")
                    Else
                        Results(16) = ".000"
                    End If
                    If HighTwo(18) > 0 Then
                        Results(19) = Format((HighTwo(17) / HighTwo(18)), ".000")
                    Else
                        Results(19) = ".000"
                    End If
                    If HighTwo(21) > 0 Then
                        Results(22) = Format((HighTwo(20) / HighTwo(21)), ".000")
                    Else
                        Results(22) = ".000"
                    End If
                Else
                    Results(4) = "0.0"
                    Results(5) = "0.0"
                    Results(6) = "0.0"
                    Results(7) = "0.0"
                    Results(8) = "0.0"
                    Results(9) = "0.0"
                    Results(10) = "0.0"
                    Results(11) = "0.0"
                    Results(12) = "0.0"
                    Results(16) = ".000"
                    Results(19) = ".000"
                    Results(22) = ".000"
                End If

                ' Printed in the same 33-column layout as the PRO playoff career row.
                Name = Name & "<tr><td>CAREER</td><td>DL</td><td>" & HighTwo(2) & "</td><td>" & HighTwo(3) & "</td><td>" & Results(4) & "</td><td>" & Results(5) & "</td><td>" & Results(6) & "</td><td>" & Results(7) & "</td><td>" & Results(8) & "</td><td>" & Results(9) & "</td><td>" & Results(10) & "</td><td>" & Results(11) & "</td><td>" & Results(12) & "</td><td>" & HighTwo(13) & "</td><td>" & HighTwo(14) & "</td><td>" & HighTwo(15) & "</td><td>" & Results(16) & "</td><td>" & HighTwo(17) & "</td><td>" & HighTwo(18) & "</td><td>" & Results(19) & "</td><td>" & HighTwo(20) & "</td><td>" & HighTwo(21) & "</td><td>" & Results(22) & "</td><td>" & HighTwo(23) & "</td><td>" & HighTwo(24) & "</td><td>" & HighTwo(25) & "</td><td>" & HighTwo(26) & "</td><td>" & HighTwo(27) & "</td><td>" & HighTwo(28) & "</td><td>" & HighTwo(29) & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFF & "</td></tr>"
            End If

            Name = Name & "</tbody>"
            Name = Name & "</table>"

            ' The whole body built since the header band goes out as a single PrintLine, so a
            ' failure while building Name leaves only the head and opening markup in the file.
            PrintLine(4, Name)

            ' A one-row table holds the centred credit line with its external link.
            PrintLine(4, "<br><table width='100%'>")
            'credit
            PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: Pro Basketball | " & "<a alt='CynoNo' href='http://www.cynono.com'>http: //www.cynono.com</a></td></tr>")
            PrintLine(4, "</table>")
            ' Closes the outer white column opened after the custom text. The body and html tags
            ' follow, with empty PrintLine calls writing blank lines between them.
            PrintLine(4, "</div>")
            PrintLine(4)
            PrintLine(4, "</body>")
            PrintLine(4)
            PrintLine(4, "</html>")
            ' Closing file number 4 here finishes the page and frees that number for the next
            ' player's FileOpen.
            FileClose(4)
        Next
    End Sub

End Module
