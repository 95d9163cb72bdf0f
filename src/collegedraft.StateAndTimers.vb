Partial Public Class collegedraft
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Team list the show board cycles through (abbreviations sorted, "JPs" last with ID 0), the
    ''' ticker lines by pick + 1, each team's own round-one slot, and the 64 best prospects' IDs.
    ''' </summary>
    Dim sShowTeams() As String
    Dim iShowTeamIDs() As Integer
    Dim TickerList3(65) As String
    Dim TickerList4(65) As String
    Dim iOrigTeamPicks(33) As Integer
    Dim PickValue(64) As Integer
    ' Held by the clock's computer pick and by the page's pick calls, so one pick ends before another starts.
    Dim oPickLock As New Object

    ''' <summary>
    ''' A prospect as the draft sees him, copied from PlayerList in OnLoadEnd.
    ''' </summary>
    Structure typPlayer
        Dim PID As Integer
        Dim FirstName As String
        Dim LastName As String
        Dim Position As String
        Dim PositionNumber As Integer
        Dim College As String
        Dim DepthPG As Integer
        Dim DepthSG As Integer
        Dim DepthSF As Integer
        Dim DepthPF As Integer
        Dim DepthC As Integer
        Dim Age As Integer
        Dim DisplayHeight As String
        Dim Weight As Integer
        Dim Height As Integer
        Dim WorkEthic As Integer
        Dim Defender As Integer
        Dim Credits As Integer
        Dim CoachCredits As Integer
        Dim Drafted As Boolean
        Dim Team As Integer
        Dim PPG As Double
        Dim APG As Double
        Dim RPG As Double
        Dim SPG As Double
        Dim BPG As Double
        Dim WSSNRank As Integer
        Dim TeamRank As Integer
    End Structure

    ''' <summary>
    ''' Best credits and number of players a team holds at each position 1 to 5.
    ''' </summary>
    Structure typTeam
        Dim OtherPosCred() As Integer
        Dim NumAtPos() As Integer

        Sub Initialize()
            ReDim OtherPosCred(5)
            ReDim NumAtPos(5)
        End Sub
    End Structure

    Structure typCoach
        Dim DPressure As Integer
    End Structure

    ''' <summary>
    ''' One tick is one second of the pick clock. A computer team picks once its thinking time
    ''' (iCPUPickTime) has passed; for a human team the clock stops at 0:00 and waits for his pick.
    ''' The tick runs on a pool thread, so it picks only while no pick from the page is under way.
    ''' </summary>
    Private Sub OnDraftClockTimerEvent(ByVal source As Object, ByVal e As Timers.ElapsedEventArgs)
        Dim sClock As String
        Dim iRoundTime As Integer

        ' A tick that comes while a pick made from the page holds the lock waits for the next one.
        If Not Threading.Monitor.TryEnter(oPickLock) Then Exit Sub
        Try
            If bDraftIsPaused Or Not bDraftIsGoing Or bCPUFinish Or bSkipping Then Exit Sub
            If intPick < 1 Or intPick > League.NumTeams * 2 Then Exit Sub

            DraftClockTimer.Enabled = False
            If CollegeDraftRound = 1 Then iRoundTime = 300 Else iRoundTime = 120
            If intQSeconds > 0 Then intQSeconds = intQSeconds - 1
            intMinutes = Int(intQSeconds / 60)
            intSeconds = intQSeconds - intMinutes * 60
            iClockCounter = intQSeconds

            sClock = "<label style='font-family:League Spartan; font-size:40px; color:white'>" & intMinutes & ":" & Format(intSeconds, "00") & "</label>"
            g_webUI.html("#displayboardclock", sClock, False)
            g_webUI.html("#displaybottomclock", sClock, False)

            If Not bHumanTeam(intOrder(intPick)) And (iRoundTime - intQSeconds >= iCPUPickTime Or intQSeconds = 0) Then
                intPlayerChosen = CInt(iCPUPick)
                SelectPlayer()
            End If

            If bDraftIsGoing Then DraftClockTimer.Enabled = True
        Finally
            Threading.Monitor.Exit(oPickLock)
        End Try
    End Sub

    ''' <summary>
    ''' After SelectPlayer the selecting team's banner and the commissioner stay up for three ticks.
    ''' </summary>
    Private Sub OnCurrentPickTimerEvent(ByVal source As Object, ByVal e As Timers.ElapsedEventArgs)
        iCurrentCount = iCurrentCount + 1
        If iCurrentCount >= 3 Then
            CurrentPickTimer.Enabled = False
            iCurrentCount = 0
            g_webUI.html("#selectingteamtext", "", False)
            g_webUI.html("#displaycommissioner", "", False)
        End If
    End Sub

    ''' <summary>
    ''' The card of the last pick (ShowCard) stays up for three ticks, then the commentary resumes.
    ''' </summary>
    Private Sub OnCardTimerEvent(ByVal source As Object, ByVal e As Timers.ElapsedEventArgs)
        iCardCount = iCardCount + 1
        If iCardCount >= 3 Then
            CardTimer.Enabled = False
            iCardCount = 0
            g_webUI.html("#displaymainboard_selection", "", False)
            ShowCommentary()
        End If
    End Sub

    ''' <summary>
    ''' The trade popup closes at count 8 (loadCloseTrade raises the count to 8 to close it at once).
    ''' </summary>
    Private Sub OnTradeTimerEvent(ByVal source As Object, ByVal e As Timers.ElapsedEventArgs)
        iTradeCount = iTradeCount + 1
        If iTradeCount >= 8 Then
            TradeTimer.Enabled = False
            g_webUI.html("#displaytradepopup", "", False)
            ShowCommentary()
        End If
    End Sub

    ''' <summary>
    ''' A new comment every fifth tick.
    ''' </summary>
    Private Sub OnCommentTimerEvent(ByVal source As Object, ByVal e As Timers.ElapsedEventArgs)
        iTalkCount = iTalkCount + 1
        If iTalkCount >= 5 Then
            iTalkCount = 0
            ShowCommentary()
        End If
    End Sub

    ''' <summary>
    ''' The main board shows, in turn, each team's picks so far (sShowTeams order) and last the best
    ''' prospects still on the board ("JPs", ID 0).
    ''' </summary>
    Private Sub OnShowTimerEvent(ByVal source As Object, ByVal e As Timers.ElapsedEventArgs)
        Dim i As Integer, iCount As Integer
        Dim sHTML As String

        If bDraftIsPaused Or Not bDraftIsGoing Then Exit Sub
        iShowCount = iShowCount + 1
        iShowTeam = iShowTeam + 1
        If iShowTeam > League.NumTeams + 1 Then iShowTeam = 1

        sHTML = "<label style='font-family:Oswald; font-size:40px; color:white'>" & sShowTeams(iShowTeam) & "</label><br>"
        If iShowTeamIDs(iShowTeam) = 0 Then
            For i = 1 To intTotalPlayers
                If intRank(i) > 0 AndAlso PlayerList.Item(intRank(i)).TeamID = 500 Then
                    iCount = iCount + 1
                    sHTML = sHTML & "<label style='color:white'>" & iCount & ". " & ConvertPosition(PlayerList.Item(intRank(i)).Position) & " " & PlayerList.Item(intRank(i)).GetFirstName & " " & PlayerList.Item(intRank(i)).GetLastName & " - " & PlayerList.Item(intRank(i)).GetCollege & "</label><br>"
                    If iCount >= 5 Then Exit For
                End If
            Next i
        Else
            For i = 1 To intTotalPlayers
                If Players(i).Drafted And Players(i).Team = iShowTeamIDs(iShowTeam) Then
                    sHTML = sHTML & "<label style='color:white'>" & Players(i).Position & " " & Players(i).FirstName & " " & Players(i).LastName & " - " & Players(i).College & "</label><br>"
                End If
            Next i
        End If
        g_webUI.html("#displaymainboard", sHTML, False)
    End Sub

    ''' <summary>
    ''' Writes the analysts' comment (#headertext, #facttext). "start" opens the draft; after that
    ''' the speakers take turns on the team on the clock: its record, its thinnest position and the
    ''' last pick made.
    ''' </summary>
    Private Sub ShowCommentary()
        Dim sHeader As String = ""
        Dim sFact As String = ""
        Dim iTeam As Integer
        Dim i As Integer, iPos As Integer

        If intPick >= 1 And intPick <= League.NumTeams * 2 Then iTeam = intOrder(intPick)

        If sTalkType = "start" Then
            sHeader = "WELCOME TO THE " & League.SeasonID & " " & UCase(League.GetSaveName(1)) & " DRAFT"
            sFact = intTotalPlayers & " prospects are available for " & League.NumTeams * 2 & " picks in two rounds."
            sTalkType = "team"
        ElseIf iTeam > 0 Then
            sHeader = "ON THE CLOCK: " & UCase(TeamList.Item(iTeam).GetCityName & " " & TeamList.Item(iTeam).GetTeamName)
            If iSpeaker = 1 Then
                sFact = "They finished the season " & TeamList.Item(iTeam).Wins & "-" & TeamList.Item(iTeam).Losses & "."
            ElseIf iSpeaker = 2 Then
                iPos = 1
                For i = 2 To 5
                    If Teams(iTeam).OtherPosCred(i) < Teams(iTeam).OtherPosCred(iPos) Then iPos = i
                Next i
                sFact = "Their biggest need is at " & ConvertFullPosition(iPos) & "."
            ElseIf iLastPlayer > 0 Then
                sFact = "The last pick was " & PlayerList.Item(iLastPlayer).GetFirstName & " " & PlayerList.Item(iLastPlayer).GetLastName & " from " & PlayerList.Item(iLastPlayer).GetCollege & "."
            End If
            iLastComment = iSpeaker
            iNextSpeaker = iSpeaker Mod 3 + 1
            iSpeaker = iNextSpeaker
        End If

        g_webUI.html("#headertext", "<label style='font-size:20px; color:white'><b>" & sHeader & "</b></label>", False)
        g_webUI.html("#facttext", "<label style='font-size:16px; color:white'>" & sFact & "</label>", False)
        CommentTimer.Enabled = True
    End Sub

End Class
