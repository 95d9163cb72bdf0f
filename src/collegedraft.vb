Imports System.Text
Imports System.Timers
Imports ElectricUI

Partial Public Class collegedraft
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Dim ShowTimer As Timers.Timer
    Dim DraftClockTimer As Timers.Timer
    Dim CommentTimer As Timers.Timer
    Dim CurrentPickTimer As Timers.Timer
    Dim CardTimer As Timers.Timer
    Dim TradeTimer As Timers.Timer

    ' Variables and arrays used with Draft
    Dim iShowTeam As Integer
    Dim iShowCount As Integer
    Dim iCurrentCount As Integer
    Dim iTalkCount As Integer
    Dim iTradeCount As Integer
    Dim iCardCount As Integer
    Dim sSorted As String
    Dim intSorted As Integer
    Dim sTalkType As String
    Dim iSpeaker As Integer
    Dim iLastComment As Integer
    Dim iNextSpeaker As Integer
    Dim iLastPlayer As Integer
    Dim iJPPick As Integer
    Dim iCPUPickTime As Integer
    Dim iCPUPick As Integer
    Dim intPick As Integer
    Dim intNumRows As Integer               'Rows in college list
    Dim intNumTeams As Integer
    Dim intQSeconds As Integer              'Quarter seconds
    Dim intSeconds As Integer               'Game clock seconds
    Dim intMinutes As Integer               'Game clock minutes
    Dim intTotalPlayers As Integer          'Total players in draft
    Dim sTeam(33) As Object
    Dim sLogo(33) As String
    ''' <summary>
    ''' Arrays here are filled from index 1, so element 0 goes unused. The second dimension is the
    ''' round: column 1 or 2.
    ''' </summary>
    Dim iDraftPicks(33, 2) As Integer
    Dim sDraftPicks(33, 2) As String
    Dim sFullPicks(33, 2) As String
    Dim sColleges(33, 2) As String
    ''' <summary>
    ''' 64 slots cover two rounds of 32 picks, filled from index 1.
    ''' </summary>
    Dim sPicked(64) As String            'Array for top players and who signed them
    Dim bHumanTeam(33) As Boolean
    Dim Teams(33) As typTeam
    ''' <summary>
    ''' Prospects are loaded from index 1 upward. intRank uses the same 1000 bound.
    ''' </summary>
    Dim Players(1000) As typPlayer
    Dim Coaches(33) As typCoach          'Array for draft pressure of teams
    Dim sDraftOrder(32) As String
    Dim intRank(1000) As Integer
    Dim Suggested(5) As Integer
    Dim bOrigTradeBlock(6000) As Boolean
    Dim bDraftIsGoing As Boolean
    Dim bDraftIsPaused As Boolean
    Dim bCPUFinish As Boolean
    Dim bSkipping As Boolean
    Dim intPlayerChosen As Integer
    Dim bTradeable As Boolean
    Dim sTicker As String

    Dim iClockCounter As Integer    'Displays clock variables
    Dim sComment As String          'Displays the comment variable
    Dim sColor1 As String           'Fills the color 1 box variable
    Dim sColor2 As String           'Fills the color 2 box variable
    Dim sLastColor As String        'Color of previous pick

    Dim lLastPick(4) As String      'Displays last team picks label
    Dim lLastPickNum(4) As String   'Displays last team pick number label
    Dim lLastLogo(4) As String      'Displays last team logo
    Dim lNextPick(4) As String      'Displays next team picks label
    Dim lNextPickNum(4) As String   'Displays next team pick number label
    Dim lNextLogo(4) As String      'Displays next team logo
    Dim lNextAbb(2) As String       'Displays next and previous abbrevs

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)

    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)

        'This goes above the tabs in the header
        Dim sHTML As String
        webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(1) & "> " & League.GetLeagueName(1) & " Draft")
        'Load header

        sHTML = ""
        'Header goes above the round tabs
        sHTML = "<div class='ui two column grid'>"
        sHTML = sHTML & "<div class='ui column' style='width:35px'>"
        sHTML = sHTML & "<img style=vertical-align:middle height=35px witdh=35px src=disk://graphics/logos/" & League.GetLeagueLogoPath(1) & ">"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "<div class='ui column' style='width:350px'>"
        sHTML = sHTML & "<div class='vertical-center'>"
        sHTML = sHTML & "<label style='font-family:League Spartan; font-size:25px'>" & League.SeasonID & " " & League.GetSaveName(1) & "  DRAFT</label>"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</div>"
        'HTML
        webui.html("#displayboardheader", sHTML & vbNullString, False)

        sHTML = ""
        sHTML = "<img src=disk://graphics/logos/" & League.GetLeagueLogoPath(1) & " height='61px' width='61px'>"
        webui.html("#displaydesklogo", sHTML & vbNullString, False)
        webui.html("#displaytickerlogo", sHTML & vbNullString, False)

        sHTML = ""
        'Display small board on left
        sHTML = sHTML & "<marquee style = 'background-color: red; background-image:url(app://html/images/collegedraft/small_sideboards.png); width:354px; height:91px' behavior='scroll' direction='left'>"
        sHTML = sHTML & "<div style = 'margin-top:-7px'>"
        sHTML = sHTML & "<label style='font-family:Oswald; font-size:65px; color:white'><img src=disk://graphics/logos/" & League.GetLeagueLogoPath(1) & " height='60px' width='60px'> DRAFT " & League.SeasonID & "</label>"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</marquee>"
        'HTML
        webui.html("#displayleftsmallboard", sHTML & vbNullString, False)

        sHTML = ""
        'Display small board on right
        sHTML = sHTML & "<marquee style = 'background-color: blue; background-image:url(app://html/images/collegedraft/small_sideboards.png); width:354px; height:91px' behavior='scroll' direction='left'>"
        sHTML = sHTML & "<div style = 'margin-top:-7px'>"
        sHTML = sHTML & "<label style='font-family:Oswald; font-size:65px; color:white'>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<img src=disk://graphics/logos/" & League.GetLeagueLogoPath(1) & " height='60px' width='60px'> DRAFT " & League.SeasonID & "</label>"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</marquee>"
        'HTML
        webui.html("#displayrightsmallboard", sHTML & vbNullString, False)

        sHTML = ""
        'Small middle board
        sHTML = sHTML & "<div style='background-color:white; background-image:url(app://html/images/collegedraft/small_middle.png); width:147px; height:79px'>"
        sHTML = sHTML & "<div style='overflow:hidden; position:relative; width:125px; height:79px'>"
        sHTML = sHTML & "<img style='position:absolute; left:11px; top:-23px' src=disk://graphics/logos/" & League.GetLeagueLogoPath(1) & ">"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</div>"
        'HTML
        webui.html("#displaymiddlesmallboard", sHTML & vbNullString, False)

        sHTML = ""
        'Main board
        sHTML = sHTML & "<div style ='margin-top:-25px'>"
        sHTML = sHTML & "<center><img src=disk://graphics/logos/" & League.GetLeagueLogoPath(1) & "/><label style='font-family:Oswald; font-size:150px; color:#244289'>DRAFT</label><label style='font-family:Oswald; font-size:150px; color:#D0112B'>" & League.SeasonID & "</label></center>"
        sHTML = sHTML & "</div>"
        'HTML
        webui.html("#displaymainboard", sHTML & vbNullString, False)

        'LEAGUE SAVE NAME + DRAFT IS TICKER'S STARTING MESSAGE
        sHTML = "<label style='font-size:18px; color:white'>Welcome to the " & League.SeasonID & " " & League.GetSaveName(1) & " DRAFT presented by Harborline Games</label>"
        webui.html("#marqueetext", sHTML & vbNullString, False)

        'Create arrays
        ReDim sShowTeams(League.NumTeams + 1)
        ' The extra slot at NumTeams + 1 holds the "JPs" entry added after the team sort.
        ReDim iShowTeamIDs(League.NumTeams + 1)
        ' Two rounds with one pick per team each, indexed from 1. For example, 30 teams use slots
        ' 1 to 60.
        ReDim intOrder(League.NumTeams * 2 + 1)

        Dim i As Integer        'Used for loops
        Dim j As Integer        'Used as a loop
        Dim intCount As Integer 'General counter

        'Initialize draft trade offer array
        For i = 1 To 50
            ' loadPopulateTrades lists only slots with iTeam2 > 0, so clearing iTeam2 hides every
            ' old offer.
            DraftTradeOffers(i).iTeam1 = 0
            DraftTradeOffers(i).iTeam2 = 0
            DraftTradeOffers(i).sTrade = ""
            DraftTradeOffers(i).iWeTrade1 = 0
            DraftTradeOffers(i).iWeTrade2 = 0
            DraftTradeOffers(i).iWeTrade3 = 0
            DraftTradeOffers(i).iWeTrade4 = 0
            DraftTradeOffers(i).iWeTrade5 = 0
            DraftTradeOffers(i).iTheyTrade1 = 0
            DraftTradeOffers(i).iTheyTrade2 = 0
            DraftTradeOffers(i).iTheyTrade3 = 0
            DraftTradeOffers(i).iTheyTrade4 = 0
            DraftTradeOffers(i).iTheyTrade5 = 0
        Next i

        'Set all teams CPU
        For i = 1 To 32
            ' All 32 slots are reset first, so any slot above NumTeams stays CPU after the
            ' per-team pass below.
            bHumanTeam(i) = False
        Next i

        'Initializes arrays
        For i = 1 To 64
            PickValue(i) = 0        'Sets all pick values to 0
            sPicked(i) = ""         'Fills signing array with nothing
        Next i

        'Initialize drafted college player array
        For i = 1 To 33
            sDraftPicks(i, 1) = ""
            sColleges(i, 1) = ""
            sDraftPicks(i, 2) = ""
            sColleges(i, 2) = ""
            iDraftPicks(i, 1) = 0
            iDraftPicks(i, 2) = 0
        Next i

        'Get number of teams
        intNumTeams = League.NumTeams
        intTotalPlayers = 0

        'Get total number of college players
        For i = 1 To PlayerList.Count
            ' TeamID 500 marks a college prospect. The same test picks the rows copied into
            ' Players further down.
            If PlayerList.Item(i).TeamID = 500 Then
                intTotalPlayers = intTotalPlayers + 1
            End If
        Next i

        'Load draft pressure, team names and logos, and check for human gms
        For i = 1 To League.NumTeams

            'Load Draft Pressure values
            If TeamList.Item(i).GetCoachID(1) > 0 Then
                ' The team's draft pressure is its head coach's DefIntesity. With no head coach
                ' (ID 0), it falls back to 5.
                Coaches(i).DPressure = NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).DefIntesity
            Else
                'Default for unassigned head coach
                Coaches(i).DPressure = 5
            End If

            'Store team names and logos in arrays
            sTeam(i) = TeamList.Item(i).GetCityName & " " & TeamList.Item(i).GetTeamName
            sLogo(i) = TeamList.Item(i).GetLogoPath
            'Set all AI teams if they have no human gm
            If TeamList.Item(i).GMID > 0 Then
                ' Auto offseason makes every team CPU, even one with a human GM. A team with no GM
                ' (GMID 0) is also CPU.
                If NonPlayerList.Item(TeamList.Item(i).GMID).IsHuman = False Or League.AutoOffseason = True Then
                    bHumanTeam(i) = False
                Else
                    bHumanTeam(i) = True
                End If
            Else
                bHumanTeam(i) = False
            End If

        Next i

        'Get credits of every team's players, find best at each position
        For i = 1 To League.NumTeams

            Teams(i).Initialize() 'Set team defaults for each array item

            'Loop through position 1 - 5 and set number of times to zero
            For j = 1 To 5
                ' 370 is the floor for best credits at a position. Only a player above 370 raises
                ' it, and a position nobody fills still reads 370.
                Teams(i).OtherPosCred(j) = 370
                Teams(i).NumAtPos(j) = 0
            Next j

            'Loop through the player list, starting with the first player in the team's
            'Player array, and load each player's credits into the arrays
            For j = 1 To TeamList.Item(i).NumPlayers

                ' Credits are computed against this team's ID, so the same player can score
                ' differently for different teams.
                intCount = GetCredits(PlayerList.Item(TeamList.Item(i).GetCurrentPlayers(j)).PlayerID, TeamList.Item(i).TeamID)
                'Increment the number of times each position is occupied and keep the best credits at each position
                If PlayerList.Item(TeamList.Item(i).GetCurrentPlayers(j)).Position = 1 Then
                    Teams(i).NumAtPos(1) = Teams(i).NumAtPos(1) + 1
                    If intCount > Teams(i).OtherPosCred(1) Then Teams(i).OtherPosCred(1) = intCount
                ElseIf PlayerList.Item(TeamList.Item(i).GetCurrentPlayers(j)).Position = 2 Then
                    Teams(i).NumAtPos(2) = Teams(i).NumAtPos(2) + 1
                    If intCount > Teams(i).OtherPosCred(2) Then Teams(i).OtherPosCred(2) = intCount
                ElseIf PlayerList.Item(TeamList.Item(i).GetCurrentPlayers(j)).Position = 3 Then
                    Teams(i).NumAtPos(3) = Teams(i).NumAtPos(3) + 1
                    If intCount > Teams(i).OtherPosCred(3) Then Teams(i).OtherPosCred(3) = intCount
                ElseIf PlayerList.Item(TeamList.Item(i).GetCurrentPlayers(j)).Position = 4 Then
                    Teams(i).NumAtPos(4) = Teams(i).NumAtPos(4) + 1
                    If intCount > Teams(i).OtherPosCred(4) Then Teams(i).OtherPosCred(4) = intCount
                ElseIf PlayerList.Item(TeamList.Item(i).GetCurrentPlayers(j)).Position = 5 Then
                    Teams(i).NumAtPos(5) = Teams(i).NumAtPos(5) + 1
                    If intCount > Teams(i).OtherPosCred(5) Then Teams(i).OtherPosCred(5) = intCount
                End If

            Next j

            'Get free agents
            For j = 1 To PlayerList.Count
                ' A free agent whose last team was this one counts toward its depth only with
                ' attitude and loyalty of at least 40 and credits of at least 1420.
                If PlayerList.Item(j).TeamID = 0 And PlayerList.Item(j).LastTeamID = i And PlayerList.Item(j).AttitudeO >= 40 Then
                    If PlayerList.Item(j).Loyalty >= 40 And PlayerList.Item(j).Credits >= 1420 Then
                        Teams(i).NumAtPos(PlayerList.Item(j).Position) = Teams(i).NumAtPos(PlayerList.Item(j).Position) + 1
                        intCount = GetCredits(PlayerList.Item(j).PlayerID, TeamList.Item(i).TeamID)

                        If intCount > Teams(i).OtherPosCred(PlayerList.Item(j).Position) Then
                            Teams(i).OtherPosCred(PlayerList.Item(j).Position) = intCount
                        End If
                    End If
                End If
            Next j
        Next i

        'Load college players info into player array
        intCount = 1

        For i = 1 To PlayerList.Count
            If PlayerList.Item(i).TeamID = 500 Then
                Players(intCount).PID = PlayerList.Item(i).PlayerID
                Players(intCount).FirstName = PlayerList.Item(i).GetFirstName
                Players(intCount).LastName = PlayerList.Item(i).GetLastName
                Players(intCount).PositionNumber = PlayerList.Item(i).Position
                Players(intCount).College = PlayerList.Item(i).GetCollege
                If PlayerList.Item(i).Position = 1 Then
                    Players(intCount).Position = "PG"
                ElseIf PlayerList.Item(i).Position = 2 Then
                    Players(intCount).Position = "SG"
                ElseIf PlayerList.Item(i).Position = 3 Then
                    Players(intCount).Position = "SF"
                ElseIf PlayerList.Item(i).Position = 4 Then
                    Players(intCount).Position = "PF"
                ElseIf PlayerList.Item(i).Position = 5 Then
                    Players(intCount).Position = "C"
                End If
                Players(intCount).DepthPG = PlayerList.Item(i).DepthPG
                Players(intCount).DepthSG = PlayerList.Item(i).DepthSG
                Players(intCount).DepthSF = PlayerList.Item(i).DepthSF
                Players(intCount).DepthPF = PlayerList.Item(i).DepthPF
                Players(intCount).DepthC = PlayerList.Item(i).DepthC
                Players(intCount).Age = PlayerList.Item(i).Age
                Players(intCount).DisplayHeight = PlayerList.Item(i).GetDisplayHeight
                Players(intCount).Weight = PlayerList.Item(i).Weight
                Players(intCount).Height = PlayerList.Item(i).Height
                Players(intCount).WorkEthic = PlayerList.Item(i).WorkEthic
                Players(intCount).Defender = PlayerList.Item(i).GetDefender(1)
                Players(intCount).Credits = PlayerList.Item(i).Credits

                'Credits are at least 1
                If Players(intCount).Credits < 1 Then Players(intCount).Credits = 1

                'Gets coach credits
                Players(intCount).CoachCredits = GetCredits(PlayerList.Item(i).PlayerID, 0)

                Players(intCount).Drafted = False            'Set to undrafted
                Players(intCount).Team = 0              '0 teams drafted
                ' CurrentStatsList is read with the PlayerList index i, so the two lists must stay
                ' aligned row for row.
                Players(intCount).PPG = (CurrentStatsList.Item(i).PPG)
                Players(intCount).APG = (CurrentStatsList.Item(i).APG)
                Players(intCount).RPG = (CurrentStatsList.Item(i).RPG)
                Players(intCount).SPG = (CurrentStatsList.Item(i).SPG)
                Players(intCount).BPG = (CurrentStatsList.Item(i).BPG)
                ' The second argument picks the rating: 1 is stored as WSSNRank and 2 as TeamRank.
                Players(intCount).WSSNRank = GetStars(PlayerList.Item(i).PlayerID, 1)

                Players(intCount).TeamRank = GetStars(PlayerList.Item(i).PlayerID, 2)

                intCount = intCount + 1
            End If
        Next i

        ' Pick values, ranking and trade blocks all run before the name sort below, so they see
        ' Players in load order.
        SetupPickValues()

        RankRookies(intCount - 1)

        'Create trade blocks
        PrepTradeBlocks()

        'Sort players by last name
        For i = 1 To intCount - 1
            ' This is a bubble sort. j + 1 never passes intCount - 1, the last loaded prospect.
            ' With zero or one prospect, no swap runs.
            For j = 1 To intCount - 2
                If Players(j).LastName > Players(j + 1).LastName Then
                    ' The whole record is swapped, so every field moves with the last name.
                    Dim s As typPlayer = Players(j)
                    Players(j) = Players(j + 1)
                    Players(j + 1) = s
                End If
            Next j
        Next i

        iShowTeam = 1
        iShowCount = 0

        'Create show team list and id array
        For i = 1 To League.NumTeams
            sShowTeams(i) = TeamList.Item(i).GetTeamAbbrev
            iShowTeamIDs(i) = TeamList.Item(i).TeamID
        Next i

        'Sort show teams list
        For i = 1 To League.NumTeams
            ' IDs are swapped in step with the abbreviations, so iShowTeamIDs(k) always belongs to
            ' sShowTeams(k).
            For j = 1 To (League.NumTeams - 1)
                If sShowTeams(j) > sShowTeams(j + 1) Then
                    sSorted = sShowTeams(j)
                    sShowTeams(j) = sShowTeams(j + 1)
                    sShowTeams(j + 1) = sSorted
                    'Get corresponding ID index for the team to sort as well
                    intSorted = iShowTeamIDs(j)
                    iShowTeamIDs(j) = iShowTeamIDs(j + 1)
                    iShowTeamIDs(j + 1) = intSorted
                End If
            Next j
        Next i

        'Add the "JPs" item to the show teams list and value of 0 (for junior to the team ID)
        sShowTeams(League.NumTeams + 1) = "JPs"
        ' "JPs" is added after the sort, so it always sits last with ID 0.
        iShowTeamIDs(League.NumTeams + 1) = 0

        'Set up draft variables
        CollegeDraftRound = 1        'Round of the draft
        ' Pick 0 comes before the first pick. intOrder(0) is never filled, so checkWarRoom finds
        ' no team on the clock here.
        intPick = 0                                 'Pick being chosen
        ' 300 seconds equals the 5:00 set in intMinutes and intSeconds.
        intQSeconds = 300                           'Quarter timer
        intMinutes = 5                              'Full draft time in minutes
        intSeconds = 0                              'Full draft time for remaining seconds

        'Set all values to zero in array
        For i = 1 To League.NumTeams * 2
            ' The order slots are cleared before SetDraftOrder fills them.
            intOrder(i) = 0
        Next i

        SetDraftOrder()

        'Update aging prospects' draft outlook after all changes made from last season
        RefreshPlayerOutlook()

        'Clear draft order
        For i = 1 To 4
            ' Four slots each show the last and next picks, indexed 1 to 4.
            lLastPick(i) = ""
            lLastPickNum(i) = ""
            lLastLogo(i) = ""
            lNextPick(i) = ""
            lNextPickNum(i) = ""
            lNextLogo(i) = ""
        Next

        'JAVASCRIPT FOR CREATING DRAFT
        g_webUI.executeJavaScript("vbLoadDraft()")
    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://html/images/collegedraft/draftbg.png"
    End Function

    ''' <summary>
    ''' Returns "warroom" Y or N. With no user loaded (UserLoaded 0), the war room is allowed and
    ''' WarRoomTeam is left unchanged.
    ''' </summary>
    Function returnItems(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object


        'Added 3/17/2022
        'Load WarRoomTeam ID
        Dim dictWarRoom As New Dictionary(Of String, Object)

        Dim bWarRoom As Boolean = False
        If UserLoaded = 0 Then
            bWarRoom = True
        Else
            ' Otherwise the loaded person must be a GM of a team numbered 1 to 32. That team
            ' becomes WarRoomTeam.
            If NonPlayerList.Item(UserLoaded).IsGM = True AndAlso (NonPlayerList.Item(UserLoaded).TeamID > 0 And NonPlayerList.Item(UserLoaded).TeamID <= 32) Then
                'HOLDS THE ID NUMBER OF THE GM'S TEAM
                WarRoomTeam = NonPlayerList.Item(UserLoaded).TeamID
                bWarRoom = True
            End If
        End If

        If bWarRoom = True Then
            dictWarRoom.Add("warroom", "Y")
        Else
            dictWarRoom.Add("warroom", "N")
        End If

        Return dictWarRoom

    End Function

    Function loadStartDraft(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        'Load start draft
        StartDraft()
        Return Nothing
    End Function


    Function loadEndDraft(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        'Load end draft
        EndDraft()
        Return Nothing
    End Function

    ''' <summary>
    ''' The button always shows the action the next click will take, the opposite of the new state.
    ''' </summary>
    Function loadPlayPause(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        'Change button to play or pause accordingly, toggle status
        Dim sHTML As String
        If bDraftIsPaused = True Then
            bDraftIsPaused = False
            sHTML = "<i class='pause icon'></i>"
            sHTML = sHTML & "Pause Draft"
            webui.html("#btn-playpause", sHTML & vbNullString, False)
        Else
            bDraftIsPaused = True
            sHTML = "<i class='play icon'></i>"
            sHTML = sHTML & "Resume Draft"
            webui.html("#btn-playpause", sHTML & vbNullString, False)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns "warroomok" Y or N for the pick now on the clock.
    ''' </summary>
    Function checkWarRoom(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        'Added 3/17/2022
        'Check for war room
        Dim dictWarRoomOK As New Dictionary(Of String, Object)

        Dim bWarRoomOK As Boolean

        If League.GameType = pbaengine.Defined.enumGameType.gtCoach Then
            'Coach is playing
            bWarRoomOK = False
            ' In coach games, entry is allowed only when the team on the clock is human-owned.
            ' Before the first pick, intOrder(intPick) is 0 and the answer is N.
            If intOrder(intPick) > 0 Then
                'If it is a team the human owns
                If TeamList.Item(intOrder(intPick)).HumanOwned = True Then
                    bWarRoomOK = True
                End If
            End If
        Else
            'Not personal mode
            bWarRoomOK = True
            ' In other modes entry is always allowed. With no user loaded, WarRoomTeam follows
            ' whichever team is on the clock.
            If UserLoaded = 0 Then
                WarRoomTeam = intOrder(intPick)
            End If
        End If

        If bWarRoomOK = True Then
            'War room is available
            dictWarRoomOK.Add("warroomok", "Y")
        Else
            'War room is not available
            dictWarRoomOK.Add("warroomok", "N")
        End If

        Return dictWarRoomOK
    End Function

    ''' <summary>
    ''' Sets the paused state directly, whatever it was before.
    ''' </summary>
    Function loadForcePause(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        'Change button to pause
        Dim sHTML As String
        bDraftIsPaused = True
        sHTML = "<i class='play icon'></i>"
        sHTML = sHTML & "Resume Draft"
        webui.html("#btn-playpause", sHTML & vbNullString, False)
        Return Nothing
    End Function

    ''' <summary>
    ''' Resumes whatever the current state, and shows the pause action on the button.
    ''' </summary>
    Function loadForcePlay(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        'Change button to pause
        Dim sHTML As String
        bDraftIsPaused = False
        sHTML = "<i class='pause icon'></i>"
        sHTML = sHTML & "Pause Draft"
        webui.html("#btn-playpause", sHTML & vbNullString, False)
        Return Nothing
    End Function

    ''' <summary>
    ''' Selection 0 with IncomingTrade False sets up a new offer from the user. loadViewOfferedTrade
    ''' instead sets IncomingTrade True and a chosen slot.
    ''' </summary>
    Function loadOfferTrade(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        'Offer trade
        iCollegeDraftTradeSelected = 0
        TradeCameFrom = "draft"
        IncomingTrade = False
        Return Nothing
    End Function

    Function loadPopulateTrades(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        'Declares variables
        Dim intCount As Integer    'Holds values in for statements
        Dim sHTML As New StringBuilder  'StringBuilder variable to hold the html code

        'Copies all occurences into the string
        sHTML.Append("<thead><tr><th>id</th><th><i>Select a trade first and then click the View Trade button</i></th></tr></thead>")
        sHTML.Append("<tbody>")

        ' The id column is the DraftTradeOffers slot number, the index loadViewOfferedTrade looks
        ' up.
        For intCount = 1 To 50
            If DraftTradeOffers(intCount).iTeam2 > 0 Then
                sHTML.Append("<tr><td>" & intCount & "</td><td>" & DraftTradeOffers(intCount).sTrade & "</td></tr>")
            End If
        Next intCount
        sHTML.Append("</tbody>")

        Return sHTML.ToString()

    End Function

    Function loadViewOfferedTrade(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        'Declare Variables
        iCollegeDraftTradeSelected = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iTradeToView", Nothing))

        TradeCameFrom = "draft"

        'View Trade
        IncomingTrade = True

        'Loads trade into arrays
        Trading1(0) = DraftTradeOffers(iCollegeDraftTradeSelected).iTeam1
        Trading1(1) = DraftTradeOffers(iCollegeDraftTradeSelected).iWeTrade1
        Trading1(2) = DraftTradeOffers(iCollegeDraftTradeSelected).iWeTrade2
        Trading1(3) = DraftTradeOffers(iCollegeDraftTradeSelected).iWeTrade3
        Trading1(4) = DraftTradeOffers(iCollegeDraftTradeSelected).iWeTrade4
        Trading1(5) = DraftTradeOffers(iCollegeDraftTradeSelected).iWeTrade5
        Trading2(0) = DraftTradeOffers(iCollegeDraftTradeSelected).iTeam2
        Trading2(1) = DraftTradeOffers(iCollegeDraftTradeSelected).iTheyTrade1
        Trading2(2) = DraftTradeOffers(iCollegeDraftTradeSelected).iTheyTrade2
        Trading2(3) = DraftTradeOffers(iCollegeDraftTradeSelected).iTheyTrade3
        Trading2(4) = DraftTradeOffers(iCollegeDraftTradeSelected).iTheyTrade4
        Trading2(5) = DraftTradeOffers(iCollegeDraftTradeSelected).iTheyTrade5

        Return Nothing

    End Function

End Class
