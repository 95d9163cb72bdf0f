Imports ElectricUI
Imports ElectricUI.HelperLib
Imports System.Media
Imports System.Timers
Imports System.Data.SQLite
Imports System.Math
Imports Steamworks

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Private HalftimeTimer As Timers.Timer
    Private iHalftime As Integer
    Private Sub UpdateOnFloor(ByVal iSide As Integer)
        Dim I As Integer
        Dim mHtml As String
        Dim sColor As String
        ' Sized 0..5 and used 1-based, with element 0 unused.
        Dim sJersey(5) As String
        Dim sEnergy(5) As String
        Dim mEN As Integer

        ' PrimeColor is stored as an OLE color and converted to an HTML hex string for inline CSS.
        sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(iSide).PrimeColor))
        For I = 1 To 5
            ' Photos with the "fac/" prefix and default.png get the team jersey drawn over them.
            ' Any other photo gets an empty jersey source.
            If mInGame(iSide, I).Photo.Substring(0, 4) = "fac/" Or mInGame(iSide, I).Photo = "default.png" Then
                ' Falls back to FA.png when the team's jersey file is not on disk.
                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & mTeam(iSide).LogoPath) Then
                    sJersey(I) = "disk://graphics/players/jerseys/" & mTeam(iSide).LogoPath
                Else
                    sJersey(I) = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sJersey(I) = ""
            End If
            ' Int truncates the energy before scaling. For example, 96.9 becomes 96, which shows
            ' as 88 rather than 90.7.
            mEN = Int(mInGame(iSide, I).Rating_CurrentEnergy)
            mEN = AdjustEN(mEN)
            Dim sHTML As String
            ' These thresholds test the scaled value. Raw 99 already scales to 97, so the top
            ' green appears only at a full raw 100.
            If mEN >= 99 Then
                sHTML = "#21BA45"
            ElseIf mEN >= 90 Then
                sHTML = "#66DA81"
            ElseIf mEN >= 70 Then
                sHTML = "#B4D95D"
            ElseIf mEN >= 50 Then
                sHTML = "#DDC928"
            ElseIf mEN >= 30 Then
                sHTML = "#EFBC72"
            Else
                sHTML = "#D95E5E"
            End If
            sEnergy(I) = "<div class='meter' style='height:15px'>"
            sEnergy(I) = sEnergy(I) & "<span style='background-color: " & sHTML & "; width: " & mEN & "%'></span>"
            sEnergy(I) = sEnergy(I) & "</div>"
        Next I

        sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(iSide).PrimeColor))
        ' Cards are placed at fixed pixel positions over courtbg.png. The element ids map slots
        ' 1..5 to PG, SG, SF, PF and C.
        mHtml = "<img src='app://html/images/gamescreen/courtbg.png'>"

        mHtml = mHtml & "<div style='position:fixed; left:158px; top:879px' id='onfloorpg'>"
        mHtml = mHtml & "<div class='image'>"
        mHtml = mHtml & "<div class='parent'>"
        mHtml = mHtml & "<div class='imgPhoto'>"
        mHtml = mHtml & "<image src='disk://graphics/players/" & mInGame(iSide, 1).Photo & "' style='max-width:185px; max-height:135px';>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div class='imgJersey'>"
        mHtml = mHtml & "<image src='" & sJersey(1) & "' style='max-width:185px; max-height:135px'>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div style='background-color:" & sColor & "; width:185px; margin-top:-3px'>"
        mHtml = mHtml & "<label style='color:white'>#" & mInGame(iSide, 1).JerseyNumber & " " & mInGame(iSide, 1).LastName & "</label>"
        mHtml = mHtml & "<div style='height:5px'></div>"
        mHtml = mHtml & "<div class='ui two column grid' style='height:33px'>"
        mHtml = mHtml & "<div class='ui column' style='width:63%'>"
        mHtml = mHtml & sEnergy(1)
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div class='ui column' style='margin-top:-4px; width:37%'>"
        mHtml = mHtml & "<label style='color:white'><b>PF : " & mInGameStats(iSide, 1).Fouls & "</b></label>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"

        mHtml = mHtml & "<div style='position:fixed; left:518px; top:857px' id='onfloorsg'>"
        mHtml = mHtml & "<div class='image'>"
        mHtml = mHtml & "<div class='parent'>"
        mHtml = mHtml & "<div class='imgPhoto'>"
        mHtml = mHtml & "<image src='disk://graphics/players/" & mInGame(iSide, 2).Photo & "' style='max-width:185px; max-height:135px';>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div class='imgJersey'>"
        mHtml = mHtml & "<image src='" & sJersey(2) & "' style='max-width:185px; max-height:135px'>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div style='background-color:" & sColor & "; width:185px; margin-top:-3px'>"
        mHtml = mHtml & "<label style='color:white'>#" & mInGame(iSide, 2).JerseyNumber & " " & mInGame(iSide, 2).LastName & "</label>"
        mHtml = mHtml & "<div style='height:5px'></div>"
        mHtml = mHtml & "<div class='ui two column grid' style='height:33px'>"
        mHtml = mHtml & "<div class='ui column' style='width:63%'>"
        mHtml = mHtml & sEnergy(2)
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div class='ui column' style='margin-top:-4px; width:37%'>"
        mHtml = mHtml & "<label style='color:white'><b>PF : " & mInGameStats(iSide, 2).Fouls & "</b></label>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"

        mHtml = mHtml & "<div style='position:fixed; left:52px; top:626px' id='onfloorsf'>"
        mHtml = mHtml & "<div class='image'>"
        mHtml = mHtml & "<div class='parent'>"
        mHtml = mHtml & "<div class='imgPhoto'>"
        mHtml = mHtml & "<image src='disk://graphics/players/" & mInGame(iSide, 3).Photo & "' style='max-width:185px; max-height:135px';>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div class='imgJersey'>"
        mHtml = mHtml & "<image src='" & sJersey(3) & "' style='max-width:185px; max-height:135px'>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div style='background-color:" & sColor & "; width:185px; margin-top:-3px'>"
        mHtml = mHtml & "<label style='color:white'>#" & mInGame(iSide, 3).JerseyNumber & " " & mInGame(iSide, 3).LastName & "</label>"
        mHtml = mHtml & "<div style='height:5px'></div>"
        mHtml = mHtml & "<div class='ui two column grid' style='height:33px'>"
        mHtml = mHtml & "<div class='ui column' style='width:63%'>"
        mHtml = mHtml & sEnergy(3)
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div class='ui column' style='margin-top:-4px; width:37%'>"
        mHtml = mHtml & "<label style='color:white'><b>PF : " & mInGameStats(iSide, 3).Fouls & "</b></label>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"


        mHtml = mHtml & "<div style='position:fixed; left:492px; top:634px' id='onfloorpf'>"
        mHtml = mHtml & "<div class='image'>"
        mHtml = mHtml & "<div class='parent'>"
        mHtml = mHtml & "<div class='imgPhoto'>"
        mHtml = mHtml & "<image src='disk://graphics/players/" & mInGame(iSide, 4).Photo & "' style='max-width:185px; max-height:135px';>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div class='imgJersey'>"
        mHtml = mHtml & "<image src='" & sJersey(4) & "' style='max-width:185px; max-height:135px'>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div style='background-color:" & sColor & "; width:185px; margin-top:-3px'>"
        mHtml = mHtml & "<label style='color:white'>#" & mInGame(iSide, 4).JerseyNumber & " " & mInGame(iSide, 4).LastName & "</label>"
        mHtml = mHtml & "<div style='height:5px'></div>"
        mHtml = mHtml & "<div class='ui two column grid' style='height:33px'>"
        mHtml = mHtml & "<div class='ui column' style='width:63%'>"
        mHtml = mHtml & sEnergy(4)
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div class='ui column' style='margin-top:-4px; width:37%'>"
        mHtml = mHtml & "<label style='color:white'><b>PF : " & mInGameStats(iSide, 4).Fouls & "</b></label>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"

        mHtml = mHtml & "<div style='position:fixed; left:276px; top:691px' id='onfloorc'>"
        mHtml = mHtml & "<div class='image'>"
        mHtml = mHtml & "<div class='parent'>"
        mHtml = mHtml & "<div class='imgPhoto'>"
        mHtml = mHtml & "<image src='disk://graphics/players/" & mInGame(iSide, 5).Photo & "' style='max-width:185px; max-height:135px';>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div class='imgJersey'>"
        mHtml = mHtml & "<image src='" & sJersey(5) & "' style='max-width:185px; max-height:135px'>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div style='background-color:" & sColor & "; width:185px; margin-top:-3px'>"
        mHtml = mHtml & "<label style='color:white'>#" & mInGame(iSide, 5).JerseyNumber & " " & mInGame(iSide, 5).LastName & "</label>"
        mHtml = mHtml & "<div style='height:5px'></div>"
        mHtml = mHtml & "<div class='ui two column grid' style='height:33px'>"
        mHtml = mHtml & "<div class='ui column' style='width:63%'>"
        mHtml = mHtml & sEnergy(5)
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "<div class='ui column' style='margin-top:-4px; width:37%'>"
        mHtml = mHtml & "<label style='color:white'><b>PF : " & mInGameStats(iSide, 5).Fouls & "</b></label>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        mHtml = mHtml & "</div>"
        ' Replaces the whole #subarea content, so any change to the five on-floor players or their
        ' fouls needs a full redraw through this method.
        g_webUI.html("#subarea", mHtml, False)

    End Sub

    Private Function AdjustEN(ByVal iEN) As Integer
        Dim iAdjustedEN As Integer
        ' Scales the energy loss by three and clamps the result to 1..100. For example, raw 90
        ' gives 100 - 10*3 = 70, raw 67 gives 1, and anything up to about 66 is held at 1, so the
        ' meter never renders with zero width.
        iAdjustedEN = Int(100 - ((100 - iEN) * 3))
        If iAdjustedEN <= 1 Then
            iAdjustedEN = 1
        ElseIf iAdjustedEN > 100 Then
            iAdjustedEN = 100
        End If
        AdjustEN = iAdjustedEN
    End Function

    Public Function loadMakeSub(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim I As Integer
        Dim iSubTeam As Integer
        Dim iSubOut As Integer
        Dim iSubIn As Integer
        Dim mResult As New Dictionary(Of String, Object)
        Dim mPlayerSub As Boolean = False
        Dim iPlayerIndex As Integer = 0
        Dim mOKtoSub As Boolean
        Dim mEligibleSub(5) As Boolean
        Dim J As Integer
        Dim iDefendby As Integer

        iSubTeam = CInt(getValueFromJSDataObject(jsonObj, "stratdisplayteam"))
        iSubOut = CInt(getValueFromJSDataObject(jsonObj, "pos"))
        iSubIn = CInt(getValueFromJSDataObject(jsonObj, "iPlayer"))

        ' Every slot starts out eligible. Only the free-throw rule below can clear one.
        For I = 1 To 5
            mEligibleSub(I) = True
        Next

        ' A substitution is only accepted during a dead ball with a positive incoming player ID.
        ' While free throws remain, the team in possession cannot move its player with the ball,
        ' either by subbing him out or by swapping him into another slot.
        If mWorking.IsDeadball = True And iSubIn > 0 Then
            If mPossession.FoulShotsLeft > 0 Then
                If mWorking.Possession = iSubTeam Then
                    mEligibleSub(mWorking.PlayerWithBall) = False
                    If iSubOut = mWorking.PlayerWithBall Then
                        mOKtoSub = False
                    Else
                        mOKtoSub = True
                    End If
                Else
                    mOKtoSub = True
                End If
            Else
                mOKtoSub = True
            End If
        Else
            mOKtoSub = False
        End If

        ' Side 0 is the home team and side 1 the visitor. A control value of 0 refuses every
        ' manual substitution for that side, whatever the game state.
        If iSubTeam = 0 And HomeControl = 0 Then
            mOKtoSub = False
        ElseIf iSubTeam = 1 And VisitorControl = 0 Then
            mOKtoSub = False
        End If

        If mOKtoSub = True Then
            ' If the incoming ID already belongs to one of the five on the floor, this is a
            ' position swap rather than a bench substitution. The later loop then reloads that
            ' player into the target slot.
            For I = 1 To 5
                If iSubIn = mInGame(iSubTeam, I).PlayerID Then
                    mPlayerSub = True
                    iPlayerIndex = I
                End If
            Next

            ' By default the incoming player takes over the defensive matchup of the slot he
            ' enters. A swap overrides this with the matchup of the slot he came from.
            iDefendby = mInGame(iSubTeam, iSubOut).DefendedByOrig   'initialize defensematchup value going in

            If mPlayerSub = True Then
                If mEligibleSub(iPlayerIndex) = False Or mEligibleSub(iSubOut) = False Then
                    mOKtoSub = False
                Else
                    'need to perform swap if the selected replacement is one of the onfloor 5
                    J = mInGame(iSubTeam, iSubOut).DefendedByOrig
                    iDefendby = mInGame(iSubTeam, iPlayerIndex).DefendedByOrig
                    mInGame(iSubTeam, iPlayerIndex) = mInGame(iSubTeam, iSubOut)
                    mInGameStats(iSubTeam, iPlayerIndex) = mInGameStats(iSubTeam, iSubOut)
                    mInGame(iSubTeam, iPlayerIndex).DefendedBy = J
                    mInGame(iSubTeam, iPlayerIndex).DefendedByOrig = J
                End If
            End If

            If mOKtoSub = True Then
                For I = 1 To 12
                    If mPlayers(iSubTeam, I).PlayerID = iSubIn Then
                        ' The slot is refilled from the roster arrays mPlayers and mStats, not
                        ' from the on-floor entry, so its values come from the roster record for
                        ' that player.
                        mInGame(iSubTeam, iSubOut) = mPlayers(iSubTeam, I)
                        mInGameStats(iSubTeam, iSubOut) = mStats(iSubTeam, I)
                        'switch player into spot
                        mInGame(iSubTeam, iSubOut).DefendedBy = iDefendby
                        mInGame(iSubTeam, iSubOut).DefendedByOrig = iDefendby
                        I = 12
                    End If
                Next
            End If

            UpdateOnFloor(iSubTeam)
            ' The court cards are redrawn before the client rebuilds its matchup view, so both
            ' reflect the new lineup.
            g_webUI.executeJavaScript("vbUpdateMatchups()")
            mResult.Add("makesub", mOKtoSub)
        Else
            mResult.Add("makesub", False)
        End If

        Return mResult
    End Function
    Private Sub MoveLoop()
        Dim tick As Integer
        Dim I As Integer
        ' Lower GameSimSpeed means more frames and longer ticks. Speed 10 gives 2 frames of 53,
        ' speed 1 gives 20 frames of 80, and speed 11 runs no frames at all.
        tick = 50 + (11 - GameSimSpeed) * 3
        For I = 1 To (11 - GameSimSpeed) * 2
            MessagePumpSet(tick)
            MovePlayers(I)
        Next
    End Sub
    ''' <summary>
    ''' System.Timers raises this on a pool thread, not the UI thread. The halftime view appears on
    ''' the fifth elapsed event, then the timer stops. The counter is reset so a restarted timer
    ''' counts from zero again.
    ''' </summary>
    Private Sub onHalftimeTimerEvent(ByVal source As Object, ByVal e As Timers.ElapsedEventArgs)
        iHalftime = iHalftime + 1
        If iHalftime = 5 Then
            g_webUI.executeJavaScript("vbShowHalfPost('H')")
            HalftimeTimer.Enabled = False
            iHalftime = 0
        End If
    End Sub

    ''' <summary>
    ''' Only changes the in-memory options. They reach gamesettings.db when the game is left through
    ''' loadKillGame.
    ''' </summary>
    Public Function loadUpdateOptions(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        AutoSub = CBool(getValueFromJSDataObject(jsonObj, "b1"))
        PauseAtStops = CBool(getValueFromJSDataObject(jsonObj, "b2"))
        ShowHalf = CBool(getValueFromJSDataObject(jsonObj, "b3"))
        GameSounds = CBool(getValueFromJSDataObject(jsonObj, "b4"))
        Return Nothing
    End Function
    Public Function loadKillGame(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim mConString As String
        mConString = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
        Dim mConnect As New SQLiteCommand With {
        .Connection = New SQLiteConnection(mConString)
    }
        Try
        mConnect.Connection.Open()
        ' No WHERE clause, so every row in Settings takes the value. The five updates run one by
        ' one without a transaction, so an exception part-way leaves the earlier ones written.
        mConnect.CommandText = "UPDATE Settings SET Speed = @value"
        mConnect.Parameters.Clear()
        mConnect.Parameters.AddWithValue("@value", GameSimSpeed)
        mConnect.ExecuteNonQuery()
        mConnect.CommandText = "UPDATE Settings SET AutoSub = @value"
        mConnect.Parameters.Clear()
        mConnect.Parameters.AddWithValue("@value", AutoSub)
        mConnect.ExecuteNonQuery()
        mConnect.CommandText = "UPDATE Settings SET PauseAtStops = @value"
        mConnect.Parameters.Clear()
        mConnect.Parameters.AddWithValue("@value", PauseAtStops)
        mConnect.ExecuteNonQuery()
        mConnect.CommandText = "UPDATE Settings SET ShowHalf = @value"
        mConnect.Parameters.Clear()
        mConnect.Parameters.AddWithValue("@value", ShowHalf)
        mConnect.ExecuteNonQuery()
        mConnect.CommandText = "UPDATE Settings SET GameSounds = @value"
        mConnect.Parameters.Clear()
        mConnect.Parameters.AddWithValue("@value", GameSounds)
        mConnect.ExecuteNonQuery()
        Finally
        mConnect.Connection.Close()
        mConnect.Dispose()
        End Try

        ' Loop sounds are stopped only after the settings are saved. A database exception above
        ' skips both this and the page change.
        StopAllLoopSounds()

        ' Exhibition games return to the main menu when GamePlayType is below 100, and to the
        ' tournament maker otherwise. Any other game returns to the day schedule with the back
        ' stack emptied. Both non-menu routes set g_iProgress to 1 first.
        If ExhibGame = True Then
            If GamePlayType < 100 Then
                webui.GoToPage("mainmenu.html")
            Else
                g_iProgress = 1
                webui.GoToPage("tournamentmaker.html")
            End If
        Else
            EmptyBackStack = True
            g_iProgress = 1
            webui.GoToPage("dayschedule.html")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the home and visitor depth charts from the 12-player rosters. Slots 1..5 hold the
    ''' starters by position PG, SG, SF, PF, C, and slots 6..12 hold the bench. Empty slots in
    ''' DepthChart and the Used flags are not reset here. Entries already nonzero count as filled,
    ''' and players already marked Used are skipped.
    ''' </summary>
    Private Sub SetupDepthChart()
        Dim I As Integer
        Dim J As Integer
        Dim iTempDepthChart(20) As Integer
        Dim mEligible(5) As Boolean
        Dim mEligibleCounter As Integer
        Dim mBench As Boolean
        Dim iPlayerOrder(12) As Integer
        Dim iPlayerRating(12) As Long
        Dim iTempPlayerOrder As Integer
        Dim iTempPlayerRating As Long
        Dim iSlot As Integer

        For iSlot = 0 To 1                          'slot 0 is HOME, slot 1 is AWAY
            'place everyone into depth chart order
            For J = 1 To 12
                iPlayerOrder(J) = J                                         'establish locator
                iPlayerRating(J) = mPlayers(iSlot, J).Rating_Credits        'determine rating
            Next J

            'code to sort out using Bubblesort technique
            For J = 1 To 12
                For I = 1 To 11
                    If iPlayerRating(I) < iPlayerRating(I + 1) Then
                        iTempPlayerRating = iPlayerRating(I)
                        iPlayerRating(I) = iPlayerRating(I + 1)
                        iPlayerRating(I + 1) = iTempPlayerRating

                        iTempPlayerOrder = iPlayerOrder(I)
                        iPlayerOrder(I) = iPlayerOrder(I + 1)
                        iPlayerOrder(I + 1) = iTempPlayerOrder
                    End If
                Next I
            Next J

            'filling depth chart
            For J = 1 To 12
                'looping thru entire roster, first checker if the DepthChart is actually empty
                If mTeam(iSlot).DepthChart(mPlayers(iSlot, iPlayerOrder(J)).Position) = 0 Then
                    'if depth chart is open for position, then place best assignable player in their line, don't check eligibility for depthchart, always take best
                    mTeam(iSlot).DepthChart(mPlayers(iSlot, iPlayerOrder(J)).Position) = mPlayers(iSlot, iPlayerOrder(J)).PlayerID
                    mPlayers(iSlot, iPlayerOrder(J)).Used = True
                Else
                    'if depth chart is filled, then loop through "preferred" position for a given player, placing them into the depth chart of their 2nd, then maybe 3rd
                    For I = 1 To 5
                        If mTeam(iSlot).DepthChart(I) = 0 Then                      'if the the chart's position is empty then check eligibility
                            If I = 1 Then
                                If mPlayers(iSlot, iPlayerOrder(J)).DepthPG = True And mPlayers(iSlot, iPlayerOrder(J)).Used = False Then   'make sure it's a second position for PG only
                                    mTeam(iSlot).DepthChart(I) = mPlayers(iSlot, iPlayerOrder(J)).PlayerID                  'Their second position for PG only, could also be their 3rd if they were booted from 1st or 2nd
                                    mPlayers(iSlot, iPlayerOrder(J)).Used = True
                                End If
                            ElseIf I = 2 Then
                                If mPlayers(iSlot, iPlayerOrder(J)).DepthSG = True And mPlayers(iSlot, iPlayerOrder(J)).Used = False Then
                                    mTeam(iSlot).DepthChart(I) = mPlayers(iSlot, iPlayerOrder(J)).PlayerID
                                    mPlayers(iSlot, iPlayerOrder(J)).Used = True
                                End If
                            ElseIf I = 3 Then
                                If mPlayers(iSlot, iPlayerOrder(J)).DepthSF = True And mPlayers(iSlot, iPlayerOrder(J)).Used = False Then
                                    mTeam(iSlot).DepthChart(I) = mPlayers(iSlot, iPlayerOrder(J)).PlayerID
                                    mPlayers(iSlot, iPlayerOrder(J)).Used = True
                                End If
                            ElseIf I = 4 Then
                                If mPlayers(iSlot, iPlayerOrder(J)).DepthPF = True And mPlayers(iSlot, iPlayerOrder(J)).Used = False Then
                                    mTeam(iSlot).DepthChart(I) = mPlayers(iSlot, iPlayerOrder(J)).PlayerID
                                    mPlayers(iSlot, iPlayerOrder(J)).Used = True
                                End If
                            ElseIf I = 5 Then
                                If mPlayers(iSlot, iPlayerOrder(J)).DepthC = True And mPlayers(iSlot, iPlayerOrder(J)).Used = False Then
                                    mTeam(iSlot).DepthChart(I) = mPlayers(iSlot, iPlayerOrder(J)).PlayerID
                                    mPlayers(iSlot, iPlayerOrder(J)).Used = True
                                End If
                            End If
                        End If
                    Next I
                End If
            Next J

            'backfill the positions that are still empty, before moving onto the bench
            For I = 1 To 5
                If mTeam(iSlot).DepthChart(I) = 0 Then
                    If I = 1 Then                       'these positions are hard coded filler for open spots. loop through players there position is PG or SG or equal to the depthchart location
                        For J = 1 To 12
                            If mPlayers(iSlot, iPlayerOrder(J)).Position <= 2 And mPlayers(iSlot, iPlayerOrder(J)).Used = False Then
                                mTeam(iSlot).DepthChart(I) = mPlayers(iSlot, iPlayerOrder(J)).PlayerID
                                mPlayers(iSlot, iPlayerOrder(J)).Used = True                          'player is used, remove from subsequent passes
                                ' Setting J to 15 ends the search after the first fit.
                                J = 15
                            End If
                        Next J
                    ElseIf I = 2 Then
                        For J = 1 To 12
                            If mPlayers(iSlot, iPlayerOrder(J)).Position <= 3 And mPlayers(iSlot, iPlayerOrder(J)).Used = False Then
                                mTeam(iSlot).DepthChart(I) = mPlayers(iSlot, iPlayerOrder(J)).PlayerID
                                mPlayers(iSlot, iPlayerOrder(J)).Used = True                          'player is used, remove from subsequent passes
                                J = 15
                            End If
                        Next J
                    ElseIf I = 3 Then
                        For J = 1 To 12
                            If mPlayers(iSlot, iPlayerOrder(J)).Position > 1 And mPlayers(iSlot, iPlayerOrder(J)).Position <= 4 And mPlayers(iSlot, iPlayerOrder(J)).Used = False Then
                                mTeam(iSlot).DepthChart(I) = mPlayers(iSlot, iPlayerOrder(J)).PlayerID
                                mPlayers(iSlot, iPlayerOrder(J)).Used = True                          'player is used, remove from subsequent passes
                                J = 15
                            End If
                        Next J
                    ElseIf I = 4 Then
                        For J = 1 To 12
                            If mPlayers(iSlot, iPlayerOrder(J)).Position > 2 And mPlayers(iSlot, iPlayerOrder(J)).Position <= 5 And mPlayers(iSlot, iPlayerOrder(J)).Used = False Then
                                mTeam(iSlot).DepthChart(I) = mPlayers(iSlot, iPlayerOrder(J)).PlayerID
                                mPlayers(iSlot, iPlayerOrder(J)).Used = True                          'player is used, remove from subsequent passes
                                J = 15
                            End If
                        Next J
                    Else                               'only option left is the center, the player with the highest rating is already taking that spot if they are eligible and interested positionally, if not take next best player.
                        For J = 1 To 12
                            If mPlayers(iSlot, iPlayerOrder(J)).Position >= 4 And mPlayers(iSlot, iPlayerOrder(J)).Used = False Then       'if the next highest rated player is an eligible type (PF or C), then place them in the center position
                                mTeam(iSlot).DepthChart(I) = mPlayers(iSlot, iPlayerOrder(J)).PlayerID                                              'place that player at that depth chart position
                                mPlayers(iSlot, iPlayerOrder(J)).Used = True                                                                        'player is used, remove from subsequent passes
                                J = 15
                            End If
                        Next J
                    End If
                End If
            Next I

            'filling the PG, SG, SF, PF, C into the bench based order that can play them
            For J = 1 To 5
                mEligible(J) = False
            Next J

            'code to fill the bench by order, looping thru all players and adding them into the next depthchart position IF
            'they are interested in the position AND the position isn't already filled, takes best player per position.
            mEligibleCounter = 6            'loop 1 to top 5players order, 1 to 5 positions for subs
            For J = 1 To 5
                'loop thru playerorder
                For I = 1 To 12
                    ' Players with negative Rating_Credits are never put on the bench. The starter
                    ' passes above do not apply this test.
                    If mPlayers(iSlot, iPlayerOrder(I)).Used = False And mPlayers(iSlot, iPlayerOrder(I)).Position = J And mPlayers(iSlot, iPlayerOrder(I)).Rating_Credits >= 0 Then
                        mTeam(iSlot).DepthChart(mEligibleCounter) = mPlayers(iSlot, iPlayerOrder(I)).PlayerID
                        mPlayers(iSlot, iPlayerOrder(I)).Used = True
                        mEligible(J) = True
                        mEligibleCounter = mEligibleCounter + 1                                                     'increment the listing order
                        I = 20                                                                                      'exit for I
                    End If
                Next I
            Next J

            'after the loops, or depending how the loops turn out, any positions left empty needs to be filled.
            'new loop for any position not done yet for PG
            If mEligible(1) = False Then
                For I = 1 To 12   'loop if the position available
                    If mPlayers(iSlot, iPlayerOrder(I)).Used = False And mPlayers(iSlot, iPlayerOrder(I)).DepthPG = True And mPlayers(iSlot, iPlayerOrder(I)).Rating_Credits >= 0 Then
                        mTeam(iSlot).DepthChart(mEligibleCounter) = mPlayers(iSlot, iPlayerOrder(I)).PlayerID
                        mPlayers(iSlot, iPlayerOrder(I)).Used = True
                        mEligible(1) = True                                                                         'done with the PG position set the boolean
                        mEligibleCounter = mEligibleCounter + 1                                                     'increment the listing order
                        I = 20                                                                                      'exit for I
                    End If
                Next I
            End If

            'new loop for any position not done yet for SG
            If mEligible(2) = False Then
                For I = 1 To 12   'loop if the position available
                    If mPlayers(iSlot, iPlayerOrder(I)).Used = False And mPlayers(iSlot, iPlayerOrder(I)).DepthSG = True And mPlayers(iSlot, iPlayerOrder(I)).Rating_Credits >= 0 Then
                        mTeam(iSlot).DepthChart(mEligibleCounter) = mPlayers(iSlot, iPlayerOrder(I)).PlayerID
                        mPlayers(iSlot, iPlayerOrder(I)).Used = True
                        mEligible(2) = True
                        mEligibleCounter = mEligibleCounter + 1                                                     'increment the listing order
                        I = 20                                                                                      'exit for I
                    End If
                Next I
            End If

            'new loop for any position not done yet for SF
            If mEligible(3) = False Then
                For I = 1 To 12   'loop if the position available
                    If mPlayers(iSlot, iPlayerOrder(I)).Used = False And mPlayers(iSlot, iPlayerOrder(I)).DepthSF = True And mPlayers(iSlot, iPlayerOrder(I)).Rating_Credits >= 0 Then
                        mTeam(iSlot).DepthChart(mEligibleCounter) = mPlayers(iSlot, iPlayerOrder(I)).PlayerID
                        mPlayers(iSlot, iPlayerOrder(I)).Used = True
                        mEligible(3) = True
                        mEligibleCounter = mEligibleCounter + 1                                                     'increment the listing order
                        I = 20                                                                                      'exit for I
                    End If
                Next I
            End If

            'new loop for any position not done yet for PF
            If mEligible(4) = False Then
                For I = 1 To 12   'loop if the position available
                    If mPlayers(iSlot, iPlayerOrder(I)).Used = False And mPlayers(iSlot, iPlayerOrder(I)).DepthPF = True And mPlayers(iSlot, iPlayerOrder(I)).Rating_Credits >= 0 Then
                        mTeam(iSlot).DepthChart(mEligibleCounter) = mPlayers(iSlot, iPlayerOrder(I)).PlayerID
                        mPlayers(iSlot, iPlayerOrder(I)).Used = True
                        mEligible(4) = True
                        mEligibleCounter = mEligibleCounter + 1                                                     'increment the listing order
                        I = 20                                                                                      'exit for I
                    End If
                Next I
            End If

            'new loop for any position not done yet for C
            If mEligible(5) = False Then
                For I = 1 To 12   'loop if the position available
                    If mPlayers(iSlot, iPlayerOrder(I)).Used = False And mPlayers(iSlot, iPlayerOrder(I)).DepthC = True And mPlayers(iSlot, iPlayerOrder(I)).Rating_Credits >= 0 Then
                        mTeam(iSlot).DepthChart(mEligibleCounter) = mPlayers(iSlot, iPlayerOrder(I)).PlayerID
                        mPlayers(iSlot, iPlayerOrder(I)).Used = True
                        mEligible(5) = True
                        mEligibleCounter = mEligibleCounter + 1                                                     'increment the listing order
                        I = 20                                                                                      'exit for I
                    End If
                Next I
            End If

            'bug catch, if anyone else is left, like in a situation where a back court only team signed someone, just give them a mediocre role, eh whatever.
            For I = 1 To 12
                If mPlayers(iSlot, iPlayerOrder(I)).Used = False And mPlayers(iSlot, iPlayerOrder(I)).Rating_Credits >= 0 Then
                    mTeam(iSlot).DepthChart(mEligibleCounter) = mPlayers(iSlot, iPlayerOrder(I)).PlayerID
                    mPlayers(iSlot, iPlayerOrder(I)).Used = True
                    mEligibleCounter = mEligibleCounter + 1                                                     'increment the listing order
                End If
            Next I

            'now all bench players have been identified, re-order them
            mEligibleCounter = 1         'used to restart the temp while skipping the top 5 in the depth chart. reset the counter for the next team.
            For I = 1 To 12           'need to run through 12 times but starting 1
                mBench = False
                For J = 6 To 12                     'identify ONLY the active bench players then set the mBench
                    If mPlayers(iSlot, iPlayerOrder(I)).PlayerID = mTeam(iSlot).DepthChart(J) Then
                        mBench = True
                    End If
                Next J
                If mBench = True Then
                    'build an adjusted bench array if the bench player is on the active bench list.
                    iTempDepthChart(mEligibleCounter) = mPlayers(iSlot, iPlayerOrder(I)).PlayerID
                    mEligibleCounter = mEligibleCounter + 1
                End If
            Next I
            ' iTempDepthChart is 1-based, so bench entry 1 lands in DepthChart(6).
            For I = 6 To 12
                mTeam(iSlot).DepthChart(I) = iTempDepthChart(I - 5)
            Next I

            Dim mPieces As Boolean = False                                                  'don't want to start subloop unless I'm setting the remaining array after the point guard slots
            mTeam(iSlot).Depth_PG1 = mTeam(iSlot).DepthChart(1)
            mTeam(iSlot).Depth_SG1 = mTeam(iSlot).DepthChart(2)
            mTeam(iSlot).Depth_SF1 = mTeam(iSlot).DepthChart(3)
            mTeam(iSlot).Depth_PF1 = mTeam(iSlot).DepthChart(4)
            mTeam(iSlot).Depth_C1 = mTeam(iSlot).DepthChart(5)
            ' Depth_Bench(1..7) mirrors DepthChart(6..12).
            For I = 6 To 12
                mTeam(iSlot).Depth_Bench(I - 5) = mTeam(iSlot).DepthChart(I)
            Next I

            'set submatrix to be set on ALL current starters. 
            UpdateSubMatrix(iSlot, mPieces)     'pass in false since I only care about the OnFloor Players

        Next iSlot

    End Sub


End Class
