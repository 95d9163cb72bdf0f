' Handles the browser-side callbacks for the live game screen and for the play designer used
' during timeouts. The game is driven by flags shared with the simulation loop: loadPlay sets
' ContinueOn, pauseGame sets GamePaused, and loadCallTimeOut sets TimeOutFlag, so these handlers
' only change state that ContinueGame reads. The designer keeps per-stage arrays (PlayLocation,
' PlayerAction, PlayTarget, PlayBallLoc) indexed 1 to 5. loadDesignPlay must run first: it resets
' those arrays to -1 (unset) and draws the board, and then PlayStage and loadUpdateSpot redraw the
' jerseys and ball through the page's vbSetDesign function.
Imports ElectricUI
Imports ElectricUI.HelperLib

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Set from the designing team and quarter in loadDesignPlay: team 0 is flipped in quarters 1
    ''' and 2, team 1 in quarter 3 and later.
    ''' </summary>
    Dim bFlipPlay As Boolean

    ''' <summary>
    ''' Stage (1 to 5) the designer is showing. loadUpdateHandler, loadUpdateTarget and
    ''' loadUpdateSpot write into this stage, so PlayStage must have run before them.
    ''' </summary>
    Dim StageLoaded As Integer

    'Now game video area variables
    Dim PlayBallLoc() As Integer

    ''' <summary>
    ''' Pixel left and top of the five jersey chips for the stage being drawn. Rebuilt on each
    ''' redraw from the bench column (left 1415, tops 200 to 440 in steps of 60) plus any spots
    ''' placed.
    ''' </summary>
    Dim iJerseyL() As Integer
    Dim iJerseyT() As Integer


    ''' <summary>
    ''' Callback for the coach yelling at the referee; the page passes the team as iTeam (0 home, 1
    ''' visitor).
    ''' </summary>
    Public Function loadYellRef(webui As WebUI, jsonObj As Object) As Object
        Dim iTeam As Integer = getValueFromJSDataObject(jsonObj, "iTeam")

        YellRef(iTeam)

        Return Nothing
    End Function

    ''' <summary>
    ''' Rolls the referee's reaction to a coach's complaint, adjusts the referee's favor and
    ''' tolerance, and may set a pending technical flag on mWorking.
    ''' </summary>
    Private Sub YellRef(ByRef intTeam As Integer)

        ' Yelling has no effect at all when GamePlayType is 6.
        If GamePlayType = 6 Then Exit Sub

        ' A team already leading by 20 or more cannot work the referee, e.g. home 80 and away 60
        ' exits here for team 0.
        If intTeam = 0 And (mWorking.ScoreHome - mWorking.ScoreAway >= 20) Then Exit Sub
        If intTeam = 1 And (mWorking.ScoreAway - mWorking.ScoreHome >= 20) Then Exit Sub

        Dim iWarnLevel As Integer
        Dim bTech As Boolean
        Dim strText As String

        If intTeam = 0 Then
            ' Each complaint adds 10, so every second complaint reaches 20, which lowers Tolerance
            ' by 5 and restarts the count. Lower tolerance lowers the warning threshold below.
            mRef.HomeTimesWorked += 10

            If mRef.HomeTimesWorked = 20 Then
                mRef.Tolerance -= 5
                mRef.HomeTimesWorked = 0
            End If

            iWarnLevel = RandomRange(1, 100)

            ' Three outcomes from one roll. Below half the tolerance the coach is warned and loses
            ' favor. From there up to 98 the referee threatens, shifts favor by RandomRange(0, 7)
            ' minus 3, and marks a possible technical. A roll of 99 or more is ignored. With
            ' Tolerance 40 the threshold is 20, so rolls of 1 to 19 warn.
            If iWarnLevel < Int(mRef.Tolerance / 2) Then
                mRef.HomeFavor -= 2
                strText = mTeam(0).TeamName & " - The referee sternly warns the coach."
                ' Backslashes are escaped before single quotes so the added escapes are not
                ' doubled and a team name with an apostrophe cannot end the JavaScript string
                ' literal. Toasts are skipped while fast-forwarding.
                If Not FastForward Then g_webUI.executeJavaScript($"showToastbad('{strText.Replace("\", "\\").Replace("'", "\'")}')")

                bTech = False
            ElseIf iWarnLevel < 99 Then
                mRef.HomeFavor += RandomRange(0, 7) - 3
                strText = mTeam(0).TeamName & " - The referee threatens the coach!"
                If Not FastForward Then g_webUI.executeJavaScript($"showToastbad('{strText.Replace("\", "\\").Replace("'", "\'")}')")

                bTech = True
            Else
                strText = mTeam(0).TeamName & " - The referee ignores the coach."
                If Not FastForward Then g_webUI.executeJavaScript($"showToastmeh('{strText.Replace("\", "\\").Replace("'", "\'")}')")

                bTech = False
            End If

            ' A threat only becomes a pending technical while the team has two or fewer technicals
            ' recorded on the referee.
            If bTech = True And mRef.HomeTechs <= 2 Then
                mWorking.HomeTech = True
            End If
        Else

            mRef.VisitorTimesWorked += 10

            If mRef.VisitorTimesWorked = 20 Then
                mRef.Tolerance -= 5
                mRef.VisitorTimesWorked = 0
            End If

            ' The visitor roll goes up to 130 instead of 100 against the same cut-offs, so every
            ' roll from 99 upward is ignored. A visiting coach is therefore ignored more often
            ' than a home coach.
            iWarnLevel = RandomRange(1, 130)

            If iWarnLevel < Int(mRef.Tolerance / 2) Then
                mRef.VisitorFavor -= 2
                strText = mTeam(1).TeamName & " - The referee sternly warns the coach."
                If Not FastForward Then g_webUI.executeJavaScript($"showToastbad('{strText.Replace("\", "\\").Replace("'", "\'")}')")
                bTech = False
            ElseIf iWarnLevel < 99 Then
                mRef.VisitorFavor += RandomRange(0, 7) - 3
                strText = mTeam(1).TeamName & " - The referee threatens the coach!"
                If Not FastForward Then g_webUI.executeJavaScript($"showToastbad('{strText.Replace("\", "\\").Replace("'", "\'")}')")
                bTech = True
            Else
                strText = mTeam(1).TeamName & " - The referee ignores the coach."
                If Not FastForward Then g_webUI.executeJavaScript($"showToastmeh('{strText.Replace("\", "\\").Replace("'", "\'")}')")
                bTech = False
            End If

            If bTech = True And mRef.VisitorTechs <= 2 Then
                mWorking.VisitorTech = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only records the request. The timeout is taken wherever TimeOutFlag and TimeOutTeam are read
    ''' in the game loop.
    ''' </summary>
    Public Function loadCallTimeOut(webui As WebUI, jsonObj As Object) As Object
        Dim iTeam As Integer = getValueFromJSDataObject(jsonObj, "iTeam")

        'Call the time and flag it.
        TimeOutFlag = True
        TimeOutTeam = iTeam

        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the page's chosen speed in GameSimSpeed for the simulation to use.
    ''' </summary>
    Public Function loadChangeSpeed(webui As WebUI, jsonObj As Object) As Object
        GameSimSpeed = getValueFromJSDataObject(jsonObj, "iSpeed")

        Return Nothing
    End Function

    ''' <summary>
    ''' Starts or resumes the simulation. bFF selects fast-forward, which also suppresses the
    ''' ambience loop and the referee toasts.
    ''' </summary>
    Public Function loadPlay(webui As WebUI, jsonObj As Object) As Object
        Dim jsResponse As New Dictionary(Of String, Object)

        FastForward = getValueFromJSDataObject(jsonObj, "bFF")

        If GameSounds = True And FastForward = False Then
            g_webUI.Audio.play("ingame\ambience.wav", True)
        End If

        ' ContinueOn must be true before ResumeGame, or its loop body never runs; GamePaused is
        ' cleared so the first pass does not stop at once.
        ContinueOn = True
        GamePaused = False
        ResumeGame()

        Return jsResponse
    End Function

    ''' <summary>
    ''' Stops the loop from the next pass of ResumeGame's loop, which clears ContinueOn when it sees
    ''' GamePaused.
    ''' </summary>
    Public Sub pauseGame()
        GamePaused = True
        StopAllLoopSounds()
    End Sub

    ''' <summary>
    ''' Runs the game on the UI thread by calling ContinueGame repeatedly until a pass finds
    ''' GamePaused set. MessagePumpSet(20) is called on every pass while fast-forwarding.
    ''' </summary>
    Private Sub ResumeGame()
        g_webUI.runOnUIThread(
        Sub()
            Do While ContinueOn
                If GamePaused = True Then
                    ContinueOn = False
                Else
                    ContinueGame()
                End If

                If FastForward Then
                    MessagePumpSet(20)
                End If
            Loop
        End Sub)

    End Sub

    ''' <summary>
    ''' Reports which team's strategy screen to show: the visitor side (1) when VisitorControl is 1,
    ''' otherwise home (0).
    ''' </summary>
    Public Function loadUpdateCoaching(webui As WebUI, jsonObj As Object) As Object
        Dim jsResponse As New Dictionary(Of String, Object)

        If VisitorControl = 1 Then
            jsResponse.Add("stratdisplayteam", 1)
        Else
            jsResponse.Add("stratdisplayteam", 0)
        End If

        'Reread the values back to track changes with the coach strat
        Dim iTeam As Integer
        Dim iPlayer As Integer

        ' Copies each on-court record and its stats back over the matching roster slot (1 to 12).
        ' Matching is by PlayerID, and ID 0 is skipped so empty roster slots are never overwritten
        ' by empty court slots.
        For iTeam = 0 To 1
            For iPlayer = 1 To 12
                For iCounter = 1 To 5
                    If mPlayers(iTeam, iPlayer).PlayerID = mInGame(iTeam, iCounter).PlayerID And mPlayers(iTeam, iPlayer).PlayerID > 0 Then
                        mPlayers(iTeam, iPlayer) = mInGame(iTeam, iCounter)
                        mStats(iTeam, iPlayer) = mInGameStats(iTeam, iCounter)
                    End If
                Next
            Next
        Next

        Return jsResponse
    End Function

    ''' <summary>
    ''' Decides whether the timeout play-call controls apply and, when they do, fills both player
    ''' pickers.
    ''' </summary>
    Public Function loadUpdateTimeout(webui As WebUI, jsonObj As Object) As Object
        Dim jsResponse As New Dictionary(Of String, Object)

        Dim iTeam As Integer
        Dim iPlayer As Integer
        Dim bTimeOut As Boolean
        Dim sbText As New Text.StringBuilder

        iTeam = getValueFromJSDataObject(jsonObj, "stratdisplayteam")

        ' Controls are offered only during a timeout, only to the team in possession, and only
        ' when that team's control value is 1. Any other combination gives false.
        If mWorking.IsTimeout = True Then
            If mWorking.Possession = iTeam Then
                If (iTeam = 0 And HomeControl = 1) Or (iTeam = 1 And VisitorControl = 1) Then
                    bTimeOut = True
                Else
                    bTimeOut = False
                End If
            Else
                bTimeOut = False
            End If
        Else
            bTimeOut = False
        End If

        jsResponse.Add("timeout", bTimeOut)

        If bTimeOut = True Then

            ' Item values here are PlayerIDs with 0 meaning no player. The designer's target list
            ' instead uses court slot numbers 1 to 5.
            sbText.Append("<div Class='item' data-value='0'>No Player</div>")
            For iPlayer = 1 To 5
                sbText.Append("<div Class='item' data-value='" & mInGame(iTeam, iPlayer).PlayerID & "'>" &
                               mInGame(iTeam, iPlayer).FirstName & " " & mInGame(iTeam, iPlayer).LastName &
                               "</div>")
            Next

            webui.html("#ddplayer1select", sbText.ToString)
            webui.html("#ddplayer2select", sbText.ToString)

        End If

        Return jsResponse
    End Function

    ''' <summary>
    ''' Saves the play and the two chosen players (from the timeout pickers) on the displayed team,
    ''' then regenerates sets for a user-controlled side that still needs one.
    ''' </summary>
    Public Function loadCallPlay(webui As WebUI, jsonObj As Object) As Object
        Dim iTeam As Integer = getValueFromJSDataObject(jsonObj, "stratdisplayteam")
        Dim iPlay As Integer = getValueFromJSDataObject(jsonObj, "playcall")
        Dim iPlayer1 As Integer = getValueFromJSDataObject(jsonObj, "p1")
        Dim iPlayer2 As Integer = getValueFromJSDataObject(jsonObj, "p2")

        'Play call on the coach strat screen
        mTeam(iTeam).PlayCalled = iPlay
        mTeam(iTeam).PlayerCalled(1) = iPlayer1
        mTeam(iTeam).PlayerCalled(2) = iPlayer2

        'Default one of the computer plays back to offense or defense
        If HomeControl = 1 Then
            If mWorking.Possession = 0 Then
                If mTeam(0).PlayCalled = 0 Then
                    mPossession.OffenseSet = GetOffenseSet()
                End If
            Else
                If mWorking.Defenders = 0 And mPossession.DefenseSet <= 5 Then
                    mPossession.DefenseSet = GetDefenseSet()
                End If
            End If
        End If

        If VisitorControl = 1 Then
            If mWorking.Possession = 1 Then
                If mTeam(1).PlayCalled = 0 Then
                    mPossession.OffenseSet = GetOffenseSet()
                End If
            Else
                If mWorking.Defenders = 1 And mPossession.DefenseSet <= 5 Then
                    mPossession.DefenseSet = GetDefenseSet()
                End If
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Called when the user accepts the play from the designer.
    ''' </summary>
    Public Function loadAcceptPlay(webui As WebUI, jsonObj As Object) As Object
        'Reset the computers play if the user accepts the play.
        Dim bNotSet As Boolean
        Dim iStage As Integer

        bNotSet = False

        ' Looks only at stage 1 and sets bNotSet if any of the five players stands on spot 0.
        For iStage = 1 To 5
            If PlayLocation(1, iStage) = 0 Then
                bNotSet = True
            End If
        Next

        ' With no stage-1 player on spot 0, a new offense set is drawn. Otherwise the first pass
        ' target from stage 1 becomes the possession team's first called player.
        If bNotSet = False Then
            mPossession.OffenseSet = GetOffenseSet()
        Else
            mTeam(mWorking.Possession).PlayerCalled(1) = PlayTarget(1)
        End If

        ' Same side-by-side regeneration of offense and defense sets as in loadCallPlay.
        If HomeControl = 1 Then
            If mWorking.Possession = 0 Then
                If mTeam(0).PlayCalled = 0 Then
                    mPossession.OffenseSet = GetOffenseSet()
                End If
            Else
                If mWorking.Defenders = 0 And mPossession.DefenseSet <= 5 Then
                    mPossession.DefenseSet = GetDefenseSet()
                End If
            End If
        End If

        If VisitorControl = 1 Then
            If mWorking.Possession = 1 Then
                If mTeam(1).PlayCalled = 0 Then
                    mPossession.OffenseSet = GetOffenseSet()
                End If
            Else
                If mWorking.Defenders = 1 And mPossession.DefenseSet <= 5 Then
                    mPossession.DefenseSet = GetDefenseSet()
                End If
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens the play designer for the team on the strategy screen. It clears all stage data, draws
    ''' the board, the five jersey chips, the ball and the dropdowns, then shows stage 1.
    ''' </summary>
    Public Function loadDesignPlay(webui As WebUI, jsonObj As Object) As Object
        Dim iTeam As Integer
        Dim strHTML As String
        Dim iPlayer As Integer
        Dim strColor As String
        Dim sbText As New Text.StringBuilder

        iTeam = getValueFromJSDataObject(jsonObj, "stratdisplayteam")

        ' Team colors are stored as OLE color values and are converted to an HTML color string for
        ' the chip backgrounds.
        strColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(iTeam).PrimeColor))

        If iTeam = 0 Then
            If mWorking.Quarter <= 2 Then
                bFlipPlay = True
            Else
                bFlipPlay = False
            End If
        Else
            If mWorking.Quarter > 2 Then
                bFlipPlay = True
            Else
                bFlipPlay = False
            End If
        End If

        ' Marks the team in possession, not necessarily the designing team, as running a designed
        ' play (99).
        mTeam(mWorking.Possession).PlayCalled = 99
        '-------------------------------------------

        For iCounter = 1 To 5
            ' -1 marks every action, target, spot and ball location as unset. PlayStage and
            ' loadUpdateSpot test for values above -1.
            PlayerAction(iCounter) = -1
            PlayTarget(iCounter) = -1
            For iCounter2 = 1 To 5
                PlayLocation(iCounter, iCounter2) = -1
            Next
            PlayBallLoc(iCounter) = -1
        Next

        strHTML = "<img src='app://html/images/gamescreen/boardcourt.png'>"

        ' Draws sixteen drop targets, spot0 to spot15, at the pixel positions from the two spot
        ' lookups. The page identifies a drop by these ids.
        For iPlayer = 0 To 15
            strHTML = strHTML & "<div style='position:fixed; top:" & GetTopDesignSpot(iPlayer) & "px; left:" & GetLeftDesignSpot(iPlayer) & "px; height:40px; width:40px' id='spot" & iPlayer & "'>"
            strHTML = strHTML & "</div>"
        Next

        ' The chips start in a bench column at left 1415 with tops 200, 260, 320, 380 and 440.
        ' PlayStage resets to these same numbers, so the two must be changed together.
        strHTML = strHTML & "<div style='position:fixed; top:200px; left:1415px' id='design1'>"
        strHTML = strHTML & "<div class='ui huge circular label' style='background-color:" & strColor & "; color:white'>" & mInGame(iTeam, 1).JerseyNumber & "</div>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "<div style='position:fixed; top:260px; left:1415px' id='design2'>"
        strHTML = strHTML & "<div class='ui huge circular label' style='background-color:" & strColor & "; color:white'>" & mInGame(iTeam, 2).JerseyNumber & "</div>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "<div style='position:fixed; top:320px; left:1415px' id='design3'>"
        strHTML = strHTML & "<div class='ui huge circular label' style='background-color:" & strColor & "; color:white'>" & mInGame(iTeam, 3).JerseyNumber & "</div>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "<div style='position:fixed; top:380px; left:1415px' id='design4'>"
        strHTML = strHTML & "<div class='ui huge circular label' style='background-color:" & strColor & "; color:white'>" & mInGame(iTeam, 4).JerseyNumber & "</div>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "<div style='position:fixed; top:440px; left:1415px' id='design5'>"
        strHTML = strHTML & "<div class='ui huge circular label' style='background-color:" & strColor & "; color:white'>" & mInGame(iTeam, 5).JerseyNumber & "</div>"
        strHTML = strHTML & "</div>"

        ' The ball starts at top 671, left 1525, which is spot 0 (top 663, left 1493) plus the +8
        ' and +32 ball offsets used in PlayStage.
        strHTML = strHTML & "<div class='ballpic' style='position:fixed; top:671px; left:1525px; padding-left:0; padding-top:0; max-width:18px; max-height:18px;' id='designball'>"
        strHTML = strHTML & "<image src='app://html/images/gamescreen/ball.png'>"
        strHTML = strHTML & "</div>"

        g_webUI.html("#boardarea", strHTML)

        sbText.Append("<div class='item' data-value='0'>Not Chosen</div>")
        ' Target values are court slots 1 to 5 with 0 for none. PlayStage uses the stored target
        ' as the player index into PlayLocation.
        For iPlayer = 1 To 5
            sbText.Append("<div Class='item' data-value='" & iPlayer & "'>" &
                           "#" & mInGame(iTeam, iPlayer).JerseyNumber & " " &
                           mInGame(iTeam, iPlayer).FirstName & " " & mInGame(iTeam, iPlayer).LastName &
                           "</div>")
        Next

        webui.html("#ddtargetingselect", sbText.ToString)

        ' Shows a header column plus the five players on the floor in a six-column grid.
        strHTML = "<div class='ui six column grid'>"
        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "<div class='ui grey big fluid label'>ON THE FLOOR</div>"
        strHTML = strHTML & "</div>"

        For iPlayer = 1 To 5
            strHTML = strHTML & "<div class='ui column'>"
            strHTML = strHTML & "<div class='ui big fluid label' style='background-color:" & strColor & "; color:white'>" &
                            mInGame(iTeam, iPlayer).FirstName & " " & mInGame(iTeam, iPlayer).LastName &
                            "<div class='detail'>#" & mInGame(iTeam, iPlayer).JerseyNumber & "</div></div>"
            strHTML = strHTML & "</div>"
        Next

        strHTML = strHTML & "</div>"

        webui.html("#onthefloor", strHTML)

        PlayStage(1)

        Return Nothing
    End Function

    ''' <summary>
    ''' Shows one stage of the designed play. It rebuilds the action list, places each jersey at its
    ''' spot for this stage, positions the ball, and sends everything to vbSetDesign as quoted
    ''' strings in a fixed order: action, target, ball left and top, then five left/top pairs.
    ''' </summary>
    Public Sub PlayStage(iStage As Integer)
        Dim strScript As String
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim iCounter% = 1
        Dim sbText As New Text.StringBuilder

        StageLoaded = iStage

        sbText.Append("<div class='item' data-value='0'>Not Chosen</div>")
        sbText.Append("<div class='item' data-value='1'>Pass</div>")
        ' Stage 1 offers only Pass. Dribble, drive and shoot appear from stage 2 on.
        If StageLoaded > 1 Then
            sbText.Append("<div class='item' data-value='2'>Dribble - Move</div>")
            sbText.Append("<div class='item' data-value='3'>Dribble - Wait</div>")
            sbText.Append("<div class='item' data-value='4'>Drive</div>")
            sbText.Append("<div class='item' data-value='5'>Shoot</div>")
        End If

        g_webUI.html("#ddhandleractionselect", sbText.ToString)

        '----------------------------------------------------------
        For iCounter% = 1 To 5
            iJerseyL(iCounter) = 1415
        Next
        iJerseyT(1) = 200
        iJerseyT(2) = 260
        iJerseyT(3) = 320
        iJerseyT(4) = 380
        iJerseyT(5) = 440

        'Flush out the locations of the players
        For iCounter = 1 To 5
            If PlayLocation(StageLoaded, iCounter) > -1 Then 'Player is in location, set location.
                iJerseyL(iCounter) = GetLeftDesignSpot(PlayLocation(StageLoaded, iCounter))
                iJerseyT(iCounter) = GetTopDesignSpot(PlayLocation(StageLoaded, iCounter))
            ElseIf StageLoaded > 1 Then 'If player is not in a location, is there a previous location.
                If PlayLocation((StageLoaded - 1), iCounter) > -1 Then
                    PlayLocation(StageLoaded, iCounter) = PlayLocation((StageLoaded - 1), iCounter) 'Player was in a location, so set current stage to follow.
                    iJerseyL(iCounter) = GetLeftDesignSpot(PlayLocation(StageLoaded, iCounter))
                    iJerseyT(iCounter) = GetTopDesignSpot(PlayLocation(StageLoaded, iCounter))
                End If
            End If
        Next

        'How do you get the ball to show up in the right spot.
        If StageLoaded = 1 Then
            PlayBallLoc(1) = 0
            iLeft = 1525
            iTop = 671

            PlayerAction(StageLoaded) = 1
        ElseIf PlayTarget(StageLoaded - 1) > -1 Then
            If PlayLocation(StageLoaded, PlayTarget(StageLoaded - 1)) > -1 Then
                PlayBallLoc(StageLoaded) = PlayLocation(StageLoaded, PlayTarget(StageLoaded - 1))
                iLeft = GetLeftDesignSpot(PlayBallLoc(StageLoaded)) + 32
                iTop = GetTopDesignSpot(PlayBallLoc(StageLoaded)) + 8
            End If
        End If

        strScript = "vbSetDesign('" & PlayerAction(StageLoaded) & "', '" & PlayTarget(StageLoaded) & "', '" & iLeft & "', '" & iTop & "', " &
                    "'" & iJerseyL(1) & "', '" & iJerseyT(1) & "', " &
                    "'" & iJerseyL(2) & "', '" & iJerseyT(2) & "', " &
                    "'" & iJerseyL(3) & "', '" & iJerseyT(3) & "', " &
                    "'" & iJerseyL(4) & "', '" & iJerseyT(4) & "', " &
                    "'" & iJerseyL(5) & "', '" & iJerseyT(5) & "')"

        g_webUI.executeJavaScript(strScript)
    End Sub

    ''' <summary>
    ''' Switches the designer to the stage chosen on the page.
    ''' </summary>
    Public Function loadShowStage(webui As WebUI, jsonObj As Object) As Object
        Dim iStage As Integer

        iStage = getValueFromJSDataObject(jsonObj, "stage")

        Call PlayStage(iStage)

        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the chosen handler action (0 to 5 from the action list) for the stage currently
    ''' shown.
    ''' </summary>
    Public Function loadUpdateHandler(webui As WebUI, jsonObj As Object) As Object
        Dim iHandler As Integer

        iHandler = getValueFromJSDataObject(jsonObj, "handler")
        PlayerAction(StageLoaded) = iHandler

        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the chosen pass target slot for the stage currently shown. It takes effect on the
    ''' ball position when the next stage is drawn.
    ''' </summary>
    Public Function loadUpdateTarget(webui As WebUI, jsonObj As Object) As Object
        Dim iTarget As Integer

        iTarget = getValueFromJSDataObject(jsonObj, "target")
        PlayTarget(StageLoaded) = iTarget

        Return Nothing
    End Function

    ''' <summary>
    ''' Records that a design player was dropped on a spot in the current stage, then redraws. This
    ''' repeats PlayStage's layout and ball logic without rebuilding the action list, so changes to
    ''' one must be mirrored in the other.
    ''' </summary>
    Public Function loadUpdateSpot(webui As WebUI, jsonObj As Object) As Object
        Dim iSpot As Integer
        Dim iDesignPlayer As Integer
        Dim iCounter1 As Integer
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim strScript As String

        iSpot = getValueFromJSDataObject(jsonObj, "ispot")
        iDesignPlayer = getValueFromJSDataObject(jsonObj, "iDesignPlayer")

        PlayLocation(StageLoaded, iDesignPlayer) = iSpot


        For iCounter1 = 1 To 5
            If PlayLocation(StageLoaded, iCounter1) > -1 Then 'Player is in location, set location.
                iJerseyL(iCounter1) = GetLeftDesignSpot(PlayLocation(StageLoaded, iCounter1))
                iJerseyT(iCounter1) = GetTopDesignSpot(PlayLocation(StageLoaded, iCounter1))
            ElseIf StageLoaded > 1 Then 'If player is not in a location, is there a previous location.
                If PlayLocation((StageLoaded - 1), iCounter1) > -1 Then
                    PlayLocation(StageLoaded, iCounter1) = PlayLocation((StageLoaded - 1), iCounter1) 'Player was in a location, so set current stage to follow.
                    iJerseyL(iCounter1) = GetLeftDesignSpot(PlayLocation(StageLoaded, iCounter1))
                    iJerseyT(iCounter1) = GetTopDesignSpot(PlayLocation(StageLoaded, iCounter1))
                End If
            End If
        Next

        'How do you get the ball to show up in the right spot.
        If StageLoaded = 1 Then
            PlayBallLoc(1) = 0
            iLeft = 1525
            iTop = 671

            PlayerAction(StageLoaded) = 1
        ElseIf PlayTarget(StageLoaded - 1) > -1 Then
            If PlayLocation(StageLoaded, PlayTarget(StageLoaded - 1)) > -1 Then
                PlayBallLoc(StageLoaded) = PlayLocation(StageLoaded, PlayTarget(StageLoaded - 1))
                iLeft = GetLeftDesignSpot(PlayBallLoc(StageLoaded)) + 32
                iTop = GetTopDesignSpot(PlayBallLoc(StageLoaded)) + 8
            End If
        End If

        strScript = "vbSetDesign('" & PlayerAction(StageLoaded) & "', '" & PlayTarget(StageLoaded) & "', '" & iLeft & "', '" & iTop & "', " &
                    "'" & iJerseyL(1) & "', '" & iJerseyT(1) & "', " &
                    "'" & iJerseyL(2) & "', '" & iJerseyT(2) & "', " &
                    "'" & iJerseyL(3) & "', '" & iJerseyT(3) & "', " &
                    "'" & iJerseyL(4) & "', '" & iJerseyT(4) & "', " &
                    "'" & iJerseyL(5) & "', '" & iJerseyT(5) & "')"

        g_webUI.executeJavaScript(strScript)

        Return Nothing
    End Function

    ''' <summary>
    ''' Maps a designer spot (0 to 15) to its left pixel. Any other value falls through and returns
    ''' 0. iSpot is an Object, so the comparisons are made late-bound.
    ''' </summary>
    Private Function GetLeftDesignSpot(iSpot As Object) As Integer

        If iSpot = 0 Then
            GetLeftDesignSpot = 1493
        ElseIf iSpot = 1 Then
            GetLeftDesignSpot = 1476
        ElseIf iSpot = 2 Then
            GetLeftDesignSpot = 1532
        ElseIf iSpot = 3 Then
            GetLeftDesignSpot = 1532
        ElseIf iSpot = 4 Then
            GetLeftDesignSpot = 1759
        ElseIf iSpot = 5 Then
            GetLeftDesignSpot = 1759
        ElseIf iSpot = 6 Then
            GetLeftDesignSpot = 1661
        ElseIf iSpot = 7 Then
            GetLeftDesignSpot = 1661
        ElseIf iSpot = 8 Then
            GetLeftDesignSpot = 1784
        ElseIf iSpot = 9 Then
            GetLeftDesignSpot = 1784
        ElseIf iSpot = 10 Then
            GetLeftDesignSpot = 1627
        ElseIf iSpot = 11 Then
            GetLeftDesignSpot = 1627
        ElseIf iSpot = 12 Then
            GetLeftDesignSpot = 1795
        ElseIf iSpot = 13 Then
            GetLeftDesignSpot = 1795
        ElseIf iSpot = 14 Then
            GetLeftDesignSpot = 1601
        ElseIf iSpot = 15 Then
            GetLeftDesignSpot = 1713
        End If

    End Function

    ''' <summary>
    ''' Maps a designer spot (0 to 15) to its top pixel, returning 0 for any other value. Paired
    ''' spots share a left value from GetLeftDesignSpot and take two different tops here, e.g. spots
    ''' 2 and 3 at left 1532 with tops 572 and 227.
    ''' </summary>
    Private Function GetTopDesignSpot(iSpot As Object) As Integer

        If iSpot = 0 Then
            GetTopDesignSpot = 663
        ElseIf iSpot = 1 Then
            GetTopDesignSpot = 410
        ElseIf iSpot = 2 Then
            GetTopDesignSpot = 572
        ElseIf iSpot = 3 Then
            GetTopDesignSpot = 227
        ElseIf iSpot = 4 Then
            GetTopDesignSpot = 638
        ElseIf iSpot = 5 Then
            GetTopDesignSpot = 185
        ElseIf iSpot = 6 Then
            GetTopDesignSpot = 557
        ElseIf iSpot = 7 Then
            GetTopDesignSpot = 262
        ElseIf iSpot = 8 Then
            GetTopDesignSpot = 557
        ElseIf iSpot = 9 Then
            GetTopDesignSpot = 262
        ElseIf iSpot = 10 Then
            GetTopDesignSpot = 483
        ElseIf iSpot = 11 Then
            GetTopDesignSpot = 339
        ElseIf iSpot = 12 Then
            GetTopDesignSpot = 476
        ElseIf iSpot = 13 Then
            GetTopDesignSpot = 347
        ElseIf iSpot = 14 Then
            GetTopDesignSpot = 413
        ElseIf iSpot = 15 Then
            GetTopDesignSpot = 411
        End If

    End Function


End Class
