' Runs the live college draft page, taking picks from page callbacks, from the draft clock and
' from bulk auto-drafting, and ending with the league's post-draft bookkeeping. StartDraft must
' run first because it resets intPick to 1 and creates the timers that the other methods later
' disable. Each pick, whether CPU, human, skipped or auto-finished, stores the chosen id in
' intPlayerChosen and then calls SelectPlayer; the single-pick paths take oPickLock so they cannot
' interleave. Trade blocks are overridden for the draft, with each player's original flag kept in
' bOrigTradeBlock so EndDraft can restore it. Candidate rankings are built by sorting prospects by
' score or credits and reading the sorted list backwards into a descending rank array.
Option Explicit On
Imports ElectricUI
Imports System.Timers
Imports ElectricUI.Au.DataAccess

Partial Public Class collegedraft
    Inherits BasePageHandler
    Implements ElectricUI.ICustomPageBackground
    '---------------------------------------------------------------------------------------------------------
    ' PURPOSE: Page Handles logic to host a college player draft
    ' USED BY - COMMISH, CAREER, PLAYIT, QUICKPLAY 
    ' All BUT TRADITIONAL PLAY (every year) HAVE 3 Year Draft Cache  Created when the GP import 
    ' Resides in the data user folder as DraftCache.cbb
    '    One table Rookies holds the combined classes of '09, '10, '11
    ' TRADIONAL works off the Rookies database in DDSData.mdb which holds only one set of rookies
    ' The import is pretty much the same except that the range of attributes will change by year
    ' Both are populated by the GP Import or create new Rookies
    '---------------------------------------------------------------------------------------------------------

    Public Function loadSkipPick(webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        ' Auto-picks for CPU teams until a human team is on the clock or the pick range ends. Each
        ' pass draws the team at intOrder(intPick), not at row, so the display only moves forward
        ' if SelectPlayer changes intPick.
        Dim row As Integer
        Dim sHTML As String
        ' The clock is stopped for the whole loop and turned back on only when a human team is
        ' reached.
        DraftClockTimer.Enabled = False
        bCPUFinish = False
        ' bSkipping stays True until the loop ends. It is set once a pick the clock is making has ended.
        SyncLock oPickLock
            bSkipping = True
        End SyncLock
        ' These page calls are undone by the matching vbCPUfinishY and vbCPUpickY calls when the
        ' loop stops at a human team.
        g_webUI.executeJavaScript("vbCPUfinishN()")
        g_webUI.executeJavaScript("vbCPUpickN()")

        ' The upper bound is two picks per team. With 30 teams the loop can run up to pick 60.
        For row = intPick To (2 * League.NumTeams)
            sHTML = ""
            sHTML = "<label style='font-family:League Spartan; font-size:18px; color:white'>RD" & CollegeDraftRound & "</label>"
            g_webUI.html("#currentround1", sHTML & "")
            sHTML = ""
            sHTML = "<label style='font-family:League Spartan; font-size:18px; color:white'>" & intPick & "</label>"
            g_webUI.html("#currentpick1", sHTML & "")
            sHTML = ""
            ' intOrder maps a pick number to an index in TeamList, sLogo and bHumanTeam, so all of
            ' these boards describe the same team.
            sHTML = "<label style='font-family:League Spartan; font-size:18px; width:156px; display:block; text-align:center'>" & UCase(TeamList(intOrder(intPick)).GetTeamName) & "</label>"
            g_webUI.html("#currentteam1", sHTML & "")
            sHTML = ""
            ' The 156px logo sits in a 43px clipped box at top -56px, so only a horizontal band of
            ' it shows.
            sHTML = "<div style ='background-color:" & sColor2 & "; width:156px; height:43px'>"
            sHTML = sHTML & "<div style='overflow:hidden; position:relative; width:156px; height:43px'>"
            sHTML = sHTML & "<img style='height:156px; width:156px; position:absolute; left:0px; top:-56px' src='disk://graphics/logos/" & sLogo(intOrder(intPick)) & "'>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</div>"
            g_webUI.html("#currentlogo1", sHTML & "")
            sHTML = ""
            sHTML = sHTML & "<marquee style = 'background-color:" & sColor1 & "; background-image:url(app://html/images/collegedraft/small_sideboards.png); width:354px; height:91px' behavior='scroll' direction='left'>"
            sHTML = sHTML & "<div style = 'margin-top:-7px'>"
            sHTML = sHTML & "<label style='font-family:Oswald; font-size:65px; color:white'>" & UCase(TeamList(intOrder(intPick)).GetCityName) & " " & UCase(TeamList(intOrder(intPick)).GetTeamName) & "</label>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</marquee>"
            g_webUI.html("#displayleftsmallboard", sHTML & "")
            sHTML = ""
            sHTML = sHTML & "<marquee style = 'background-color:" & sColor1 & "; background-image:url(app://html/images/collegedraft/small_sideboards.png); width:354px; height:91px' behavior='scroll' direction='left'>"
            sHTML = sHTML & "<div style = 'margin-top:-7px'>"
            ' The right board matches the left one except for ten leading non-breaking spaces
            ' before the name.
            sHTML = sHTML & "<label style='font-family:Oswald; font-size:65px; color:white'>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & UCase(TeamList(intOrder(intPick)).GetCityName) & " " & UCase(TeamList(intOrder(intPick)).GetTeamName) & "</label>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</marquee>"
            g_webUI.html("#displayrightsmallboard", sHTML & "")
            sHTML = ""
            ' The middle board layers a 0.3-opacity scrolling name over a clipped 125px logo.
            sHTML = sHTML & "<div style='background-color:" & sColor1 & "; background-image:url(app://html/images/collegedraft/small_middle.png); width:147px; height:79px'>"
            sHTML = sHTML & "<div style='overflow:hidden; position:relative; width:125px; height:79px'>"
            sHTML = sHTML & "<img style='position:absolute; left:11px; top:-23px; width:125px; height:125px' src=disk://graphics/logos/" & sLogo(intOrder(intPick)) & ">"
            sHTML = sHTML & "<marquee style='width:146px; height:79px' behavior='scroll' direction='left'>"
            sHTML = sHTML & "<div style = 'margin-top:-12px'>"
            sHTML = sHTML & "<label style='font-family:Oswald; font-size:65px; color:white; opacity:0.3'>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & UCase(TeamList(intOrder(intPick)).GetCityName) & " " & UCase(TeamList(intOrder(intPick)).GetTeamName) & "</label>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</marquee>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</div>"
            g_webUI.html("#displaymiddlesmallboard", sHTML & "")

            ' CPU teams take iCPUPick. DoEvents lets the UI handle pending messages before the
            ' next pick is drawn.
            If Not bHumanTeam(intOrder(intPick)) Then
                intPlayerChosen = CInt(iCPUPick)
                SelectPlayer()
                System.Windows.Forms.Application.DoEvents()
            Else
                DraftClockTimer.Enabled = True
                g_webUI.executeJavaScript("vbCPUfinishY()")
                g_webUI.executeJavaScript("vbCPUpickY()")
                ' Setting row to the bound ends the loop on the next Next. With 30 teams, row
                ' becomes 60, Next raises it to 61 and the loop exits.
                row = 2 * League.NumTeams
            End If

        Next row

        bSkipping = False

        Return Nothing

    End Function
    ''' <summary>
    ''' Makes the current CPU selection under oPickLock, so it cannot overlap a human pick or a skip
    ''' starting.
    ''' </summary>
    Public Function loadCPUPick(webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        SyncLock oPickLock
            intPlayerChosen = CInt(iCPUPick)
            SelectPlayer()
        End SyncLock

        Return Nothing

    End Function
    Public Function loadHumanPick(webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        ' The page sends the prospect the user chose. One no longer on the board (TeamID 500) counts
        ' as nobody chosen, so SelectPlayer leaves the pick on the clock.
        SyncLock oPickLock
            ' The value goes through Val before CInt, so a missing key (default 0) or non-numeric
            ' text becomes 0 rather than throwing.
            HumanPick = CInt(Val(HelperLib.getValueFromJSDataObject(jsonObj, "HumanPick", 0) & ""))
            ' Only a player whose TeamID is still 500 is accepted; any other id is replaced by 0.
            ' OrElse stops TeamID from being read on a Nothing entry.
            If PlayerList.Item(HumanPick) Is Nothing OrElse PlayerList.Item(HumanPick).TeamID <> 500 Then HumanPick = 0
            intPlayerChosen = HumanPick
            SelectPlayer()
        End SyncLock

        Return Nothing

    End Function
    ''' <summary>
    ''' Runs CPUFinish, which drafts every remaining pick for all teams at once.
    ''' </summary>
    Public Function loadCPUFinish(webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        CPUFinish()

        Return Nothing

    End Function
    ''' <summary>
    ''' Does nothing unless DraftTradeMade is set. The draft order is rebuilt before the trade grid
    ''' and the board are redrawn from it.
    ''' </summary>
    Public Function loadRefreshBoard(webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        If DraftTradeMade Then
            UpdateDraftOrder()
            UpdateTradeGrid(iCollegeDraftTradeSelected)

            ShowPostTradeDraftBoard()
        End If

        Return Nothing


    End Function

    ''' <summary>
    ''' Finishes the draft with no further human input. It turns every team into a CPU team,
    ''' auto-picks through the remaining range, then replaces the boards with the league logo and
    ''' season and clears every current and last-pick panel.
    ''' </summary>
    Public Sub CPUFinish()
        Dim picks As Integer
        Dim i As Integer
        Dim row As Integer
        Dim sHTML As String
        DraftClockTimer.Enabled = False

        sHTML = ""
        sHTML = sHTML & "<marquee style = 'background-color: red; background-image:url(app://html/images/collegedraft/small_sideboards.png); width:354px; height:91px' behavior='scroll' direction='left'>"
        sHTML = sHTML & "<div style = 'margin-top:-7px'>"
        ' The side boards show league logo 1 and League.SeasonID in place of a team.
        sHTML = sHTML & "<label style='font-family:Oswald; font-size:65px; color:white'><img src=disk://graphics/logos/" & League.GetLeagueLogoPath(1) & " height='60px' width='60px'> DRAFT " & League.SeasonID & "</label>"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</marquee>"
        g_webUI.html("#displayleftsmallboard", sHTML & "")
        sHTML = ""
        sHTML = sHTML & "<marquee style = 'background-color: blue; background-image:url(app://html/images/collegedraft/small_sideboards.png); width:354px; height:91px' behavior='scroll' direction='left'>"
        sHTML = sHTML & "<div style = 'margin-top:-7px'>"
        sHTML = sHTML & "<label style='font-family:Oswald; font-size:65px; color:white'>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<img src=disk://graphics/logos/" & League.GetLeagueLogoPath(1) & " height='60px' width='60px'> DRAFT " & League.SeasonID & "</label>"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</marquee>"
        g_webUI.html("#displayrightsmallboard", sHTML & "")
        sHTML = ""
        sHTML = sHTML & "<div style='background-color:white; background-image:url(app://html/images/collegedraft/small_middle.png); width:147px; height:79px'>"
        sHTML = sHTML & "<div style='overflow:hidden; position:relative; width:125px; height:79px'>"
        sHTML = sHTML & "<img style='position:absolute; left:11px; top:-23px' src=disk://graphics/logos/" & League.GetLeagueLogoPath(1) & ">"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</div>"
        g_webUI.html("#displaymiddlesmallboard", sHTML & "")
        ' This is set before the loop, once a pick the clock is making has ended, and left True
        ' afterwards; loadSkipPick clears it.
        SyncLock oPickLock
            bCPUFinish = True
        End SyncLock
        ' bSkipping is cleared because this path never waits at a human team.
        bSkipping = False
        ' Every bHumanTeam entry from 1 to 30 is set False, so no pick in the loop below can stop
        ' for a human.
        For i = 1 To 30
            bHumanTeam(i) = False
        Next
        ' Same per-pick drawing as loadSkipPick but with no human branch, so it always runs until
        ' row passes two picks per team.
        For row = intPick To (2 * League.NumTeams)
            sHTML = ""
            sHTML = "<label style='font-family:League Spartan; font-size:18px; color:white'>RD" & CollegeDraftRound & "</label>"
            g_webUI.html("#currentround1", sHTML & "")
            sHTML = ""
            sHTML = "<label style='font-family:League Spartan; font-size:18px; color:white'>" & intPick & "</label>"
            g_webUI.html("#currentpick1", sHTML & "")
            sHTML = ""
            sHTML = "<label style='font-family:League Spartan; font-size:18px; width:156px; display:block; text-align:center'>" & UCase(TeamList(intOrder(intPick)).GetTeamName) & "</label>"
            g_webUI.html("#currentteam1", sHTML & "")
            sHTML = ""
            sHTML = "<div style ='background-color:" & sColor2 & "; width:156px; height:43px'>"
            sHTML = sHTML & "<div style='overflow:hidden; position:relative; width:156px; height:43px'>"
            sHTML = sHTML & "<img style='height:156px; width:156px; position:absolute; left:0px; top:-56px' src='disk://graphics/logos/" & sLogo(intOrder(intPick)) & "'>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</div>"
            g_webUI.html("#currentlogo1", sHTML & "")
            g_webUI.html("#currentlogo1", sHTML & "")
            intPlayerChosen = CInt(iCPUPick)
            SelectPlayer()
            System.Windows.Forms.Application.DoEvents()

        Next row
        ' After the last pick, the main board shows the logo with DRAFT and the season in two
        ' colours, and both big side boards are emptied.
        sHTML = ""
        sHTML = sHTML & "<div style ='margin-top:-25px'>"
        sHTML = sHTML & "<center><img src=disk://graphics/logos/" & League.GetLeagueLogoPath(1) & "/><label style='font-family:Oswald; font-size:150px; color:#244289'>DRAFT</label><label style='font-family:Oswald; font-size:150px; color:#D0112B'>" & League.SeasonID & "</label></center>"
        sHTML = sHTML & "</div>"
        g_webUI.html("#displaymainboard", sHTML & "")
        sHTML = ""
        g_webUI.html("#displayleftbigboard", sHTML & "")
        sHTML = ""
        g_webUI.html("#displayrightbigboard", sHTML & "")

        sHTML = ""
        g_webUI.html("#currentteam2", sHTML & "")
        sHTML = ""
        g_webUI.html("#currentlogo2", sHTML & "")
        sHTML = ""
        g_webUI.html("#currentround2", sHTML & "")
        sHTML = ""
        g_webUI.html("#currentpick2", sHTML & "")
        sHTML = ""
        g_webUI.html("#currentteam1", sHTML & "")
        sHTML = ""
        g_webUI.html("#currentlogo1", sHTML & "")
        sHTML = ""
        g_webUI.html("#currentround1", sHTML & "")
        sHTML = ""
        g_webUI.html("#currentpick1", sHTML & "")

        ' Clears the four recent-pick slots, whose ids are built as lastpicknum1 to lastpicknum4
        ' and so on.
        For picks = 1 To 4
            sHTML = ""
            g_webUI.html("#lastpicknum" & picks, sHTML & "")
            sHTML = ""
            g_webUI.html("#lastlogo" & picks, sHTML & "")
            sHTML = ""
            g_webUI.html("#lastpick" & picks, sHTML & "")
        Next
    End Sub
    ''' <summary>
    ''' Sets up the draft: it swaps in a disabled End Draft button, builds all six timers, resets
    ''' the pick state, draws commentary and board, and starts the show and draft-clock timers.
    ''' </summary>
    Public Sub StartDraft()
        Dim sHTML As String
        sHTML = "<button type = 'button' Class='ui labeled icon ddspb-orange fluid disabled button' id='btn-end'>"
        sHTML = sHTML & "<i class='flag checkered icon'></i>"
        sHTML = sHTML & "End Draft"
        sHTML = sHTML & "</button>"
        g_webUI.html("#butstartend", sHTML & "")

        ' System.Timers.Timer raises Elapsed on thread-pool threads, so these handlers can run
        ' alongside page callbacks. Each timer repeats (AutoReset), and only ShowTimer and
        ' DraftClockTimer are enabled here.
        CommentTimer = New System.Timers.Timer()
        AddHandler CommentTimer.Elapsed, AddressOf OnCommentTimerEvent
        CommentTimer.AutoReset = True
        CommentTimer.Interval = 900

        CurrentPickTimer = New System.Timers.Timer()
        AddHandler CurrentPickTimer.Elapsed, AddressOf OnCurrentPickTimerEvent
        CurrentPickTimer.AutoReset = True
        CurrentPickTimer.Interval = 800

        CardTimer = New System.Timers.Timer()
        AddHandler CardTimer.Elapsed, AddressOf OnCardTimerEvent
        CardTimer.AutoReset = True
        CardTimer.Interval = 1800

        TradeTimer = New System.Timers.Timer()
        AddHandler TradeTimer.Elapsed, AddressOf OnTradeTimerEvent
        TradeTimer.AutoReset = True
        TradeTimer.Interval = 1800

        bDraftIsGoing = True
        bDraftIsPaused = False

        ' Speaker, talk type and pick 1 are set before ShowCommentary and ShowDraftBoard run, so
        ' both start from the opening pick.
        iSpeaker = 1

        sTalkType = "start"
        intPick = 1
        ShowCommentary()
        g_webUI.executeJavaScript("vbStartDraft()")
        RefreshPlayerOutlook()

        ShowDraftBoard()

        ShowTimer = New System.Timers.Timer()
        AddHandler ShowTimer.Elapsed, AddressOf OnShowTimerEvent
        ShowTimer.AutoReset = True
        ShowTimer.Interval = 4000
        ShowTimer.Enabled = True
        UpdateTicker()

        DraftClockTimer = New System.Timers.Timer()
        AddHandler DraftClockTimer.Elapsed, AddressOf OnDraftClockTimerEvent
        DraftClockTimer.AutoReset = True
        ' The clock ticks every 5 ms once enabled.
        DraftClockTimer.Interval = 5
        DraftClockTimer.Enabled = True

    End Sub
    ''' <summary>
    ''' Closes the draft. It writes rookie credits by pick order, restores trade blocks, adds
    ''' contracts and free agents, re-initialises rosters, shifts draft-pick slots, clears scout
    ''' regions, advances the date, tears down the timers and leaves the page. It needs StartDraft
    ''' to have created the timers, since it calls Enabled on each one.
    ''' </summary>
    Public Sub EndDraft()
        Dim i As Integer
        Dim j As Integer
        Dim dblCreditTemp As Double
        Dim intTemp As Integer
        'NEED TO SET TOTAL DRAFT PICK VALUE TO 90,000 to convert to integer
        Dim SetupRoster As New CRosterSetup
        Dim intID(League.NumTeams) As Integer
        Dim intRank(League.NumTeams) As Integer
        Dim objDB As Object = Nothing
        Dim Parameters As New List(Of Au.DataAccess.insertParameterSQLite)
        Dim dicResult As New List(Of Dictionary(Of String, Object))
        Dim sSQL As String
        ' UpdateTeamOutlook sets this to "draft". Clearing it here ends that marker.
        TradeCameFrom = ""
        'Update rookie credits

        If Not ((League.GetDDSCBPath = "none") Or (League.GetDDSCBPath = " ") Or (League.GetDDSCBPath = "")) Then
            If fileExists(League.GetDDSCBPath & "rookies.cbb") Then
                objDB = New Au.DataAccess.SQLite(League.GetDDSCBPath & "rookies.cbb", True)
                ' sPicked(i) holds the name taken at pick i. Each name found in Rookies gets a
                ' credit that falls by one per pick: pick 1 gets 10064, and pick 60 gets 10005.
                For i = 1 To (League.NumTeams * 2)
                    ' Single quotes in the name are doubled so the SQL string literal stays valid.
                    dicResult = objDB.loadDataListSQL("SELECT * FROM Rookies WHERE PlayerName = '" & Replace(sPicked(i), "'", "''") & "'")
                    If dicResult.Count > 0 Then
                        Parameters.Clear()
                        Parameters.Add(New Au.DataAccess.insertParameterSQLite() With {
                                        .name = "@Credits",
                                        .value = (10065 - i)
                                        })
                        sSQL = "UPDATE Rookies SET Credits = @Credits WHERE PlayerName = '" & Replace(sPicked(i), "'", "''") & "'"

                        ' preparedInsert is used here to run an UPDATE with the @Credits
                        ' parameter.
                        Call objDB.preparedInsert(sSQL, Parameters)
                    End If
                Next

                objDB = Nothing
            End If
        End If

        ' Trade blocks are restored before contracts, free agency and roster setup run on the
        ' players.
        ReverseTradeBlocks()
        'Add extra players to contracts
        AddContracts()
        SetupFA()

        For i = 1 To intNumTeams
            SetupRoster.Initialize(i, False)
        Next i

        'FIXES BUG WITH CREDIT DATA MANAGEMENT
        SetDisplayedRatings(False)

        ' Draft-pick slots move down by two: slots 1–4 take slots 3–6, then slots 5–6 are reset to
        ' the team's own TeamID. Ascending j reads slots 3 and 4 before they are overwritten.
        For i = 1 To League.NumTeams
            For j = 1 To 4
                TeamList(i).SetDraftPicks((TeamList(i).GetDraftPicks((j + 2))), j)
            Next j
            For j = 5 To 6
                TeamList(i).SetDraftPicks((TeamList(i).TeamID), j)
            Next j
        Next i

        ' All 12 scout regions of every team are reset to 0.
        For i = 1 To League.NumTeams
            For j = 1 To 12
                TeamList(i).SetScoutRegion(0, j)
            Next j
        Next i

        AdvanceDate(2)

        ' Each timer is disabled before its reference is dropped, so no Elapsed handler keeps
        ' firing afterwards.
        ShowTimer.Enabled = False
        DraftClockTimer.Enabled = False
        CommentTimer.Enabled = False
        CurrentPickTimer.Enabled = False
        CardTimer.Enabled = False
        TradeTimer.Enabled = False

        ShowTimer = Nothing
        DraftClockTimer = Nothing
        CommentTimer = Nothing
        CurrentPickTimer = Nothing
        CardTimer = Nothing
        TradeTimer = Nothing

        ' Users with a team go to the dashboard, users without one go to the office, and
        ' UserLoaded 0 goes to the commissioner office. A negative value navigates nowhere.
        EmptyBackStack = True
        If UserLoaded > 0 Then
            If NonPlayerList(UserLoaded).TeamID > 0 Then
                g_webUI.GoToPage("dashboard.html", True)
            Else
                g_webUI.GoToPage("office.html", True)
            End If
        ElseIf UserLoaded = 0 Then
            g_webUI.GoToPage("commishoffice.html", True)
        End If

    End Sub
    ''' <summary>
    ''' Fills PickValue(1..64) with ids of the best-scoring prospects still at TeamID 500. If fewer
    ''' than 64 remain, the extra slots stay 0 from the cleared rank array.
    ''' </summary>
    Private Sub SetupPickValues()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim intRank(1000) As Integer
        Dim sortlist As New clsSortedList
        Dim intTotalPlayers As Integer
        Dim lPlayer As clsPlayer

        For i = 1 To 64
            PickValue(i) = 0
        Next

        Array.Clear(intRank, 0, intRank.Length)

        sortlist.Clear()

        intTotalPlayers = 0

        For j = 1 To PlayerList.Count

            If PlayerList(j).TeamID = 500 Then
                intTotalPlayers = intTotalPlayers + 1

                lPlayer = PlayerList(j)

                ' The score is zero-padded to three digits, so if the list orders by this text,
                ' that matches numeric order for scores up to 999.
                sortlist.Add(lPlayer.PlayerID, Strings.Format(modCPUTradeAI.GetScore(lPlayer.PlayerID), "000"))

                lPlayer = Nothing
            End If
        Next

        System.Windows.Forms.Application.DoEvents()

        sortlist.Sort()

        For k = 1 To intTotalPlayers
            intRank(k) = 0
        Next

        ' Reading the list from its last index down puts the last sorted entry in intRank(1). The
        ' local intRank holds indices up to 1000, and CShort throws for values above 32767.
        i = sortlist.Count

        For k = 1 To sortlist.Count
            intRank(k) = CShort(CStr(sortlist.Item(i)))
            i = i - 1
        Next

        For i = 1 To 64
            PickValue(i) = intRank(i)

        Next i

    End Sub
    ''' <summary>
    ''' For each position 1–5, suggests the undrafted player with the highest CoachCredits. On a tie
    ''' the first one found wins. A position with no player above 0 credits stays 0.
    ''' </summary>
    Public Function loadSuggestions(webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        Dim i As Integer
        Dim j As Integer
        Dim intMax As Integer
        Dim intID As Integer

        For pos = 1 To 5
            DraftSuggestions(pos) = 0
        Next

        For i = 1 To 5
            intMax = 0
            intID = 0

            For j = 1 To intTotalPlayers
                If (Players(j).PositionNumber = i And (Not Players(j).Drafted)) Then
                    If Players(j).CoachCredits > intMax Then
                        intMax = Players(j).CoachCredits
                        intID = Players(j).PID
                    End If
                End If
            Next

            DraftSuggestions(i) = intID

        Next

        ' With a pick in progress, the team on the clock becomes the loaded team.
        If intPick > 0 Then
            UniverseModeTeamLoaded = TeamList(intOrder(intPick)).TeamID

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Ranks the first intNumRooks entries of Players by their Rookies credits into the class-level
    ''' intRank, highest first, using the same backward read as SetupPickValues. Each PID must have
    ''' a Rookies row, because dicResult(0) is read unchecked.
    ''' </summary>
    Private Sub RankRookies(intNumRooks As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim sortlist As New clsSortedList
        Dim dicResult As New List(Of Dictionary(Of String, Object))

        Array.Clear(intRank, 0, intRank.Length)

        sortlist.Clear()

        k = 1

        For j = 1 To intNumRooks
            dicResult = g_gameDB.loadDataListSQL("SELECT Credits FROM Rookies WHERE RookieID = " & Players(j).PID)
            ' Credits are padded to four digits so their text order follows their numeric order up
            ' to 9999.
            sortlist.Add(Players(j).PID, Strings.Format(dicResult(0)("Credits"), "0000"))

            k = k + 1
        Next

        System.Windows.Forms.Application.DoEvents()

        sortlist.Sort()

        For k = 1 To intNumRooks
            intRank(k) = 0
        Next

        i = sortlist.Count

        For k = 1 To sortlist.Count
            intRank(k) = CShort(CStr(sortlist.Item(i)))
            i = i - 1
        Next

    End Sub
    ''' <summary>
    ''' Saves every player's trade-block flag in bOrigTradeBlock, then sets draft-time flags.
    ''' Players on human-managed teams without AutoManage go on the block, players on CPU or
    ''' auto-managed teams come off it, and players outside teams 1..NumTeams are cleared and saved
    ''' as False. UpdateTeamOutlook then recomputes the CPU side.
    ''' </summary>
    Private Sub PrepTradeBlocks()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim intRand As Integer

        For i = 1 To PlayerList.Count
            If PlayerList(i).TeamID > 0 And PlayerList(i).TeamID <= League.NumTeams Then
                bOrigTradeBlock(i) = PlayerList(i).TradeBlock
                If (Not NonPlayerList(TeamList(PlayerList(i).TeamID).GMID).isHuman) Or League.AutoManage Then
                    PlayerList(i).TradeBlock = False
                Else
                    'DO THE AUTO CASE
                    If NonPlayerList(TeamList(PlayerList(i).TeamID).GMID).isHuman Then
                        PlayerList(i).TradeBlock = True
                    End If
                End If
            Else
                bOrigTradeBlock(i) = False
                PlayerList(i).TradeBlock = False
            End If
        Next
        UpdateTeamOutlook()
    End Sub
    ''' <summary>
    ''' Puts back the flags saved by PrepTradeBlocks. It relies on PlayerList indices being
    ''' unchanged since then.
    ''' </summary>
    Private Sub ReverseTradeBlocks()
        Dim j As Integer
        For j = 1 To PlayerList.Count
            PlayerList(j).TradeBlock = bOrigTradeBlock(j)
        Next
    End Sub
    ''' <summary>
    ''' For CPU or auto-managed teams, decides which veterans go on the block, then, during the
    ''' draft, clears the offer table and lets random CPU teams look for trades. Players already on
    ''' the block are left as they are.
    ''' </summary>
    Private Sub UpdateTeamOutlook()
        Dim i As Integer
        Dim j As Integer
        Dim intTemp As Integer
        Dim bAvailable As Boolean
        Dim lPlayer As clsPlayer

        ' Trade state on the page and bTradeable are reset before the blocks are rebuilt.
        bTradeable = False
        g_webUI.executeJavaScript("vbClearTrades()")
        For i = 1 To League.NumTeams

            If (Not NonPlayerList(TeamList(i).GMID).isHuman) Or League.AutoManage Then

                For j = 1 To (TeamList(i).NumPlayers)

                    lPlayer = PlayerList(TeamList(i).GetCurrentPlayers(j))

                    'CHANGED TO NOT CHECK FOR "GETTRADE VALUE" 9/19/2007
                    If Not lPlayer.TradeBlock Then
                        'FIXES IT BACK TO WHAT IT WAS
                        If bOrigTradeBlock(lPlayer.PlayerID) Then
                            lPlayer.TradeBlock = True
                        Else

                            ' Only players with Experience(1) above 0 are evaluated. Others keep
                            ' the flag they had.
                            If lPlayer.GetExperience(1) > 0 Then

                                intTemp = GetCredits(lPlayer.PlayerID, TeamList(i).TeamID)

                                bAvailable = True
                                ' A player whose credits reach any of the team's five OtherPosCred
                                ' values starts as unavailable. The checks below can only turn
                                ' availability back on.
                                For k = 1 To 5
                                    If intTemp >= Teams(i).OtherPosCred(k) Then
                                        bAvailable = False
                                    End If
                                Next
                                'IF ITS A REALLY OLD GUY (28 YRS OLD)
                                If intTemp >= 1600 And lPlayer.Age >= 28 And TeamList(i).WinPct <= 475 Then
                                    bAvailable = True
                                End If
                                'IF THEY HAVE A CREDIT HIGH ENOUGH FOR A 1ST, A NON-FREE AGENT YEAR, A BAD ATTITUDE OR BAD CHEMISTRY ... MAKE HIM AVAILABLE
                                If intTemp >= 1250 And (lPlayer.GetContractYear(2) = 0 Or lPlayer.GetOptionType(2) = 1 Or lPlayer.GetOptionType(2) = 3) And (lPlayer.AttitudeO <= 60 Or lPlayer.AttitudeT <= 60 Or lPlayer.AttitudeC <= 60) And TeamList(i).WinPct <= 550 Then
                                    bAvailable = True
                                End If
                                'IF HE'S A JERK...ON THE BLOCK!

                                If lPlayer.AttitudeO <= 30 Or lPlayer.AttitudeT <= 30 Or lPlayer.AttitudeC <= 30 Then
                                    bAvailable = True
                                End If

                                lPlayer.TradeBlock = bAvailable

                            End If

                        End If

                    End If

                    lPlayer = Nothing

                Next

            End If

        Next

        If bDraftIsGoing Then

            ' All 50 offer slots are zeroed so offers from an earlier pass cannot linger.
            For i = 1 To 50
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
            Next
            TradeCameFrom = "draft"

            ' Only CPU teams with fewer than 15 players roll. In round 1, a roll of 1 calls
            ' DoCPUTrades with False and 2–25 calls it with True. In later rounds, rolls of 1–2
            ' call it with False and 3–40 with True. The remaining rolls make no trade call.
            For i = 1 To League.NumTeams
                If Not NonPlayerList(TeamList(i).GMID).isHuman And TeamList(i).NumPlayers < 15 Then
                    intTemp = RandomRange(1, 100)
                    If CollegeDraftRound = 1 Then


                        If intTemp <= 1 Then
                            DoCPUTrades(TeamList(i).TeamID, False)
                        ElseIf intTemp <= 25 Then
                            DoCPUTrades(TeamList(i).TeamID, True)

                        End If
                    Else
                        If intTemp <= 2 Then
                            DoCPUTrades(TeamList(i).TeamID, False)
                        ElseIf intTemp <= 40 Then
                            DoCPUTrades(TeamList(i).TeamID, True)

                        End If
                    End If
                End If
            Next

        End If

    End Sub

End Class
