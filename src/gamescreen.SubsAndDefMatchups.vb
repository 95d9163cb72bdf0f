Imports System.Timers
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground
    
    Dim sGamePBP As String
    ''' <summary>
    ''' intLineup(team, slot 1-5) holds the player IDs chosen for the next five on each side, where
    ''' team 0 is home and 1 is visitor, and 0 marks an empty slot.
    ''' </summary>
    Dim intLineup(,) As Integer
    Dim bBlowoutOn As Boolean

    Public ShootingTeam As Integer
    Public ShootingPlayer As Integer



#Region "Lineup and Substitution Code"

    ' CHECK FOR SUBS ************************
    'Updates statistics for players on the court,
    'Subsitute players off when their numbers are getting called
    'Sub rotation is quarter specific

    Sub CheckForSubs()

        Dim mOnBench(1, 12) As Integer
        Dim x As Integer
        Dim o As Integer
        Dim p As Integer
        Dim lQuartStart As Integer
        Dim lstatus As Integer
        Dim lMinStart As Integer
        Dim bPlayerOut As Boolean
        Dim bChange As Boolean
        Dim lEvent As Integer = 100
        Dim bYes As Boolean
        Dim lSwap As Integer
        Dim lIsTired As Integer
        Dim bIsSubNeeded As Boolean
        Dim lSubTeam As Integer

        'update stats for standing players
        UpdateLineupStats()
        For x = 0 To 1
            ' Slots 1-5 hold the first-string player at each position, PG through C. Slots 6-12
            ' hold Depth_Bench(1) through Depth_Bench(7). Column 0 is never filled.
            mOnBench(x, 1) = mTeam(x).Depth_PG1
            mOnBench(x, 2) = mTeam(x).Depth_SG1
            mOnBench(x, 3) = mTeam(x).Depth_SF1
            mOnBench(x, 4) = mTeam(x).Depth_PF1
            mOnBench(x, 5) = mTeam(x).Depth_C1
            For p = 6 To 12
                mOnBench(x, p) = mTeam(x).Depth_Bench(p - 5)
            Next
        Next

        'INITIALIZE LINEUP
        For x = 0 To 1
            For o = 1 To 5
                ' A slot value of 0 means still unfilled. Every later pass only fills zero slots,
                ' so earlier passes take priority.
                intLineup(x, o) = 0
            Next
        Next


        'UPDATE LINEUP FROM MPLAYERS
        For x = 0 To 1
            For o = 1 To 12
                For p = 1 To 5
                    ' Live in-game player and stat records are copied back into the roster arrays
                    ' first. Passes 4 and 5 read Fouls and IsOutOfGame from mPlayers and mStats,
                    ' and would otherwise see values from before this stretch of play.
                    If mPlayers(x, o).PlayerID = mInGame(x, p).PlayerID Then
                        mPlayers(x, o) = mInGame(x, p)
                        mStats(x, o) = mInGameStats(x, p)
                    End If
                Next
            Next
        Next

        If GamePlayType < 7 Or GamePlayType = 100 Then
            'regular MIN period
            If mWorking.Minutes >= 10 Then
                lMinStart = 1
            ElseIf mWorking.Minutes >= 8 Then
                lMinStart = 2
            ElseIf mWorking.Minutes >= 6 Then
                lMinStart = 3
            ElseIf mWorking.Minutes >= 4 Then
                lMinStart = 4
            ElseIf mWorking.Minutes >= 2 Then
                lMinStart = 5
            Else
                lMinStart = 6
            End If
        Else
            'playoffs MIN period
            If mWorking.Minutes >= 8 Then
                lMinStart = 1
            ElseIf mWorking.Minutes >= 6 Then
                lMinStart = 2
            ElseIf mWorking.Minutes >= 4 Then
                lMinStart = 3
            ElseIf mWorking.Minutes >= 2 Then
                lMinStart = 4
            Else
                lMinStart = 5
            End If
        End If

        lstatus = 0
        ' Picks the SubMatrix rotation column. Each quarter has six two-minute buckets, so quarter
        ' 2 with 7 minutes left gives lMinStart 3 and lstatus (2-1)*6+3 = 9. In the playoff branch
        ' lMinStart never goes above 5, so the sixth column of each quarter is not used there.
        ' Overtime forces column 25 and blowout benching forces column 26 below.
        lstatus = ((mWorking.Quarter - 1) * 6) + lMinStart

        'blowout period
        If mWorking.Quarter > 4 Then
            'Overtime - 
            lstatus = 25
        ElseIf mWorking.Quarter = 4 And mWorking.Minutes <= 4 Then
            Dim lClose As Integer
            If mWorking.Minutes <= 1 Then
                lClose = 15
            Else
                lClose = 20
            End If

            ' bBlowoutOn is a class field, so the flag carries over to later calls. Once the late
            ' fourth-quarter margin reaches lClose, column 26 stays in use for both teams even if
            ' the lead shrinks, until something resets the flag.
            If bBlowoutOn = True Then
                lstatus = 26
                bPlayerOut = False
            ElseIf mWorking.ScoreHome - mWorking.ScoreAway >= lClose Or mWorking.ScoreAway - mWorking.ScoreHome >= lClose Then
                lstatus = 26
                bPlayerOut = False
                bBlowoutOn = True
            End If
        ElseIf mWorking.Quarter = 4 And mWorking.Minutes > 4 Then
            'PLAY NORMAL
            If mWorking.ScoreHome - mWorking.ScoreAway >= 30 Or mWorking.ScoreAway - mWorking.ScoreHome >= 30 Then
                bPlayerOut = True
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    lEvent = 0
                Else
                    lEvent = 1
                End If
            End If
        ElseIf mWorking.Quarter = 3 Then
            If mWorking.ScoreHome - mWorking.ScoreAway >= 40 Or mWorking.ScoreAway - mWorking.ScoreHome >= 40 Then
                bPlayerOut = True
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    lEvent = 0
                Else
                    lEvent = 1
                End If
            End If
        End If

        ' The current ShootingPlayer is kept on the floor. Only teams run by the computer (control
        ' 0) or under AutoSub are touched here, and ShootingPlayer 0 means there is no shooter.
        If ShootingPlayer > 0 And ((ShootingTeam = 0 And HomeControl = 0) Or (ShootingTeam = 1 And VisitorControl = 0) Or AutoSub) Then

            bChange = False
            If bPlayerOut And lEvent = ShootingTeam Then
                lstatus = 26
            ElseIf bPlayerOut And lEvent <> ShootingTeam Then
                lstatus = ((mWorking.Quarter - 1) * 6) + lMinStart
            End If
            For x = 1 To 5
                ' If the shooter appears in the target column, he takes that row. ShootingPlayer
                ' and PlayerWithBall are then renumbered to the new slot, because mInGame is
                ' rebuilt slot by slot further down.
                If mTeam(ShootingTeam).SubMatrix(x, lstatus) = mInGame(ShootingTeam, ShootingPlayer).PlayerID Then
                    bChange = True
                    intLineup(ShootingTeam, x) = mInGame(ShootingTeam, ShootingPlayer).PlayerID
                    ShootingPlayer = x
                    mWorking.PlayerWithBall = ShootingPlayer
                    x = 5
                End If
            Next
            If bChange = False Then
                ' Otherwise he holds his current slot index, which can displace the SubMatrix
                ' player planned for that slot.
                intLineup(ShootingTeam, ShootingPlayer) = mInGame(ShootingTeam, ShootingPlayer).PlayerID
            End If
        End If

        'FOUL TROUBLE SWAP - FIRST PRIORITY
        'run through all players and if a starter is in foul trouble, then replace them immediately before other things have a chance to mess up their rotations
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or AutoSub Then
                ' lstatus is recomputed per team because only the leading team in a blowout uses
                ' bench column 26; the trailing team keeps its quarter column.
                If bPlayerOut And lEvent = x Then
                    lstatus = 26 'bench guys go in
                ElseIf bPlayerOut And lEvent <> x Then
                    lstatus = ((mWorking.Quarter - 1) * 6) + lMinStart
                End If
                For o = 1 To 5
                    If intLineup(x, o) = 0 Then
                        ' Pass 1 takes the rotation player for each slot only if he is neither in
                        ' foul trouble nor tired. Otherwise the slot stays 0 for the fallback
                        ' passes.
                        If IsInFoulTrouble(x, mTeam(x).SubMatrix(o, lstatus)) = False Then
                            If IsPlayerTired(x, mTeam(x).SubMatrix(o, lstatus)) = False Then
                                intLineup(x, o) = mTeam(x).SubMatrix(o, lstatus)
                            End If
                        End If
                    End If
                Next
            End If
        Next

        'pass two - fill in any missing players just based on position 
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or AutoSub Then
                If bPlayerOut And lEvent = x Then
                    lstatus = 26
                ElseIf bPlayerOut And lEvent <> x Then
                    lstatus = ((mWorking.Quarter - 1) * 6) + lMinStart
                End If
                For o = 1 To 5
                    If intLineup(x, o) = 0 Then
                        For p = 6 To 12
                            ' Pass 2 looks only at bench slots 6-12. The first player who can play
                            ' this position and is not already on the floor, in foul trouble or
                            ' tired wins the slot.
                            If CanPlayPosition(x, mOnBench(x, p), o) = True Then
                                If IsInGameAlready(x, mOnBench(x, p)) = False Then
                                    If IsInFoulTrouble(x, mOnBench(x, p)) = False Then
                                        If IsPlayerTired(x, mOnBench(x, p)) = False Then
                                            intLineup(x, o) = mOnBench(x, p)
                                            ' Setting the loop variable to its upper bound ends
                                            ' the For after this pass. The same idiom is used
                                            ' throughout both methods.
                                            p = 12
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

        'pass 3 - fill in any missing legal players just based on position 
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or AutoSub Then
                If bPlayerOut And lEvent = x Then
                    lstatus = 26 'bench guys go in
                ElseIf bPlayerOut And lEvent <> x Then
                    lstatus = ((mWorking.Quarter - 1) * 6) + lMinStart
                End If
                For o = 1 To 5
                    If intLineup(x, o) = 0 Then
                        For p = 1 To 5
                            ' Pass 3 falls back to first-string players 1-5 by position and skips
                            ' the tiredness check, so a tired starter is preferred over an empty
                            ' slot.
                            If CanPlayPosition(x, mOnBench(x, p), o) = True Then
                                If IsInGameAlready(x, mOnBench(x, p)) = False Then 'at this point, p = 1 to 5
                                    If IsInFoulTrouble(x, mOnBench(x, p)) = False Then
                                        intLineup(x, o) = mOnBench(x, p)
                                        p = 5
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

        'pass 4 - catch anyone who might be tired at this point
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or AutoSub Then
                If bPlayerOut And lEvent = x Then
                    lstatus = 26
                ElseIf bPlayerOut And lEvent <> x Then
                    lstatus = ((mWorking.Quarter - 1) * 6) + lMinStart
                End If
                For o = 1 To 5
                    If intLineup(x, o) = 0 Then
                        For p = 6 To 12
                            If CanPlayPosition(x, mOnBench(x, p), o) = True Then
                                If IsInGameAlready(x, mOnBench(x, p)) = False Then
                                    For q = 1 To 12
                                        ' Pass 4 looks up the candidate's fouls, with 6 standing
                                        ' for disqualified. A player flagged IsOutOfGame is given
                                        ' that value, so he is treated like a fouled-out one.
                                        If mPlayers(x, q).PlayerID = mOnBench(x, p) Then
                                            lIsTired = mStats(x, q).Fouls
                                            If mPlayers(x, q).IsOutOfGame = True Then
                                                lIsTired = 6
                                            End If
                                        End If
                                    Next
                                    ' Tiredness and foul trouble are not checked here. Any bench
                                    ' player with fewer than 6 fouls who can play the position
                                    ' qualifies.
                                    If lIsTired < 6 Then
                                        intLineup(x, o) = mOnBench(x, p)
                                        p = 12
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

        'pass 5 - fill in any missing players 
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or AutoSub Then
                bIsSubNeeded = False
                For o = 1 To 5
                    If intLineup(x, o) = 0 Then
                        For p = 1 To 12
                            ' Pass 5 ignores position. It takes the first of all 12 depth slots
                            ' who is not on the floor and has fewer than 6 fouls.
                            If IsInGameAlready(x, mOnBench(x, p)) = False Then
                                For q = 1 To 12
                                    If mPlayers(x, q).PlayerID = mOnBench(x, p) Then
                                        lIsTired = mStats(x, q).Fouls
                                        If mPlayers(x, q).IsOutOfGame = True Then
                                            lIsTired = 6
                                        End If
                                    End If
                                Next
                                If lIsTired < 6 Then
                                    intLineup(x, o) = mOnBench(x, p)

                                    p = 12
                                    ' A position-blind fill can leave the slots out of position
                                    ' order, so this flag triggers the re-sort below.
                                    bIsSubNeeded = True  'set flag to re-run LP logic (reverses default state!)
                                End If
                            End If
                        Next
                    End If
                Next

                'and then resort the list once again
                If bIsSubNeeded = True And GamePlayType > 0 And GamePlayType < 100 Then
                    lSwap = 0
                    ' Five passes of adjacent swaps fully sort the five slots by PlayerList
                    ' Position in ascending order. For example, positions 3,1,2,5,4 become
                    ' 1,2,3,4,5. This runs only for GamePlayType 1 to 99.
                    For o = 1 To 5
                        For p = 1 To 4
                            If PlayerList(intLineup(x, p)).Position > PlayerList(intLineup(x, p + 1)).Position Then
                                lSwap = intLineup(x, p)
                                intLineup(x, p) = intLineup(x, p + 1)
                                intLineup(x, p + 1) = lSwap
                            End If
                        Next
                    Next
                End If
            End If
        Next

        'FINALLY - WE CAN NOW ASSUME INTLINEUP MATCHES WHO IS IN GAME AND WE CAN SUB ANYONE WHO DOESNT BELONG ON THE FLOOR
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or AutoSub Then
                bYes = False
                For o = 1 To 5
                    bIsSubNeeded = True
                    For p = 1 To 5
                        ' A slot counts as a substitution only when its chosen player is not among
                        ' the five in mInGame. A 0 slot never logs one.
                        If intLineup(x, o) = mInGame(x, p).PlayerID Or intLineup(x, o) = 0 Then
                            bIsSubNeeded = False
                        End If
                    Next
                    If bIsSubNeeded = True Then
                        PlayGameSound("buzzer")
                        ' The team header is written once per team per call, just before its first
                        ' incoming player.
                        If bYes = False Then
                            sGamePBP = sGamePBP & "<br><br>" & mTeam(x).TeamName & " Substitutions"
                            bYes = True
                        End If
                        ' Player names are listed only when GamePlayType is between 1 and 99.
                        ' Otherwise only the buzzer and the header appear.
                        If GamePlayType > 0 And GamePlayType < 100 Then
                            sGamePBP = sGamePBP & "<br>#" & PlayerList(intLineup(x, o)).JerseyNum & " " & PlayerList(intLineup(x, o)).GetFirstName & " " & PlayerList(intLineup(x, o)).GetLastName
                        End If
                    End If
                Next
            End If
        Next

        '********************** END SUB CYCLE CODE ******************************

        'UPDATE OTHER OBJECTS AND REPAINT
        g_webUI.html("#pbptxt", sGamePBP & "", False)

        'UPDATE NICKNAMES AND COLORS
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Or AutoSub Then
                For o = 1 To 5
                    For p = 1 To 12
                        ' A slot whose ID matches no roster row keeps its previous occupant.
                        If mPlayers(x, p).PlayerID = intLineup(x, o) Then
                            Dim lTemp As Integer
                            ' The defensive assignment belongs to the slot, not the player. The
                            ' incoming player inherits the slot's DefendedByOrig, and DefendedBy
                            ' is reset to the same value.
                            lTemp = mInGame(x, o).DefendedByOrig
                            mInGame(x, o) = mPlayers(x, p)
                            mInGameStats(x, o) = mStats(x, p)
                            mInGame(x, o).DefendedBy = lTemp
                            mInGame(x, o).DefendedByOrig = lTemp
                            p = 12
                        End If
                    Next
                Next
            End If
        Next

        ' Jersey tiles are redrawn only for GamePlayType 6.
        If GamePlayType = 6 Then
            Dim imgHomeHTML As String
            Dim imgAwayHTML As String

            For p = 1 To 5
                imgHomeHTML = "<image src='disk://graphics/jerseys/" & TeamList(PlayerList(mInGame(0, p).PlayerID).TeamID).GetHomeJerseyPath() & "' style='max-width:50px; max-height:50px;'>"
                imgHomeHTML = imgHomeHTML & "<div class='centerednumber'>"
                ' HomeNoColor is an OLE color integer. FromOle followed by ToHtml turns it into a
                ' CSS color string, and the away label does the same with AwayNoColor.
                imgHomeHTML = imgHomeHTML & "<label style='font-family:League Spartan; font-size:15px; color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(PlayerList(mInGame(0, p).PlayerID).TeamID).HomeNoColor)) & "' id='labHomeNumber" & CStr(p) & "'>" & CStr(mInGame(0, p).JerseyNumber) & "</label>"
                imgHomeHTML = imgHomeHTML & "</div>"
                g_webUI.html(String.Format("#imgHome{0}", p), imgHomeHTML & "", False)

                imgAwayHTML = "<image src='disk://graphics/jerseys/" & TeamList(PlayerList(mInGame(1, p).PlayerID).TeamID).GetAwayJerseyPath() & "' style='max-width:50px; max-height:50px;'>"
                imgAwayHTML = imgAwayHTML & "<div class='centerednumber'>"
                imgAwayHTML = imgAwayHTML & "<label style='font-family:League Spartan; font-size:15px; color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(PlayerList(mInGame(1, p).PlayerID).TeamID).AwayNoColor)) & "' id='labAwayNumber" & CStr(p) & "'>" & CStr(mInGame(1, p).JerseyNumber) & "</label>"
                imgAwayHTML = imgAwayHTML & "</div>"
                g_webUI.html(String.Format("#imgAway{0}", p), imgAwayHTML & "", False)
            Next
        End If

        'recheck individual defensive matchups
        CheckIndivDefMatchups()

        ' At the start of the game, the scoreboard and the JS matchup panels are not refreshed
        ' here.
        If mWorking.IsStartOfGame = False Then
            UpdateScoreboard()

            'this closes the gap between the Prepared Substitutions section on the JS renderer and what's shown on the GUI on the vb side
            g_webUI.executeJavaScript("vbUpdateFromMatchups()")

            g_webUI.executeJavaScript("vbUpdateMatchups()")
        End If

        CheckForTimeOut()
        g_webUI.executeJavaScript("vbFixText()")
    End Sub

    ''' <summary>
    ''' Reassigns which defender guards which opponent, using each team's DefDepth, DefMatchup and
    ''' DefAssign settings. Team 0 defending team 1 is handled first, then the reverse. Each side's
    ''' DefendedByOrig values are expected to form a permutation of 1-5.
    ''' </summary>
    Private Sub CheckIndivDefMatchups()
        ' Update individual defensive matchups - which player guards which player

        Dim x As Integer
        Dim y As Integer
        Dim mpnt As Integer
        Dim lPlayerPosition As Integer
        Dim lDefender(5) As Integer
        Dim lDefenderPos(5) As Integer
        Dim lIsSwapped(5) As Integer
        Dim z As Integer
        Dim lOriginalDef As Integer
        Dim lOriginalPos As Integer

        'get everyone's original defensive assignments
        For x = 1 To 5
            lDefender(x) = 0
            lDefenderPos(x) = 0
            lIsSwapped(x) = 0
        Next
        For x = 1 To 5
            ' Indexed by defender slot: lDefender(k) is the ID of the opponent guarded by defender
            ' slot k, and lDefenderPos(k) is that opponent's slot. Two opponents with the same
            ' DefendedByOrig would overwrite a single entry.
            lDefender(mInGame(1, x).DefendedByOrig) = mInGame(1, x).PlayerID
            lDefenderPos(mInGame(1, x).DefendedByOrig) = x
        Next

        'go in order from most-important to least important until you find a match
        'and if it's not your original defender, swap your defenders' rated attributes around to keep yourself on the target (no pun intended!)
        For x = 1 To 5
            ' DefDepth is a priority list of defender IDs. The first 0 entry ends the scan, so any
            ' entries after it are ignored.
            If mTeam(0).DefDepth(x) > 0 Then   'defensive assignment is "use depth chart"
                For y = 1 To 5
                    If mInGame(0, y).PlayerID = mTeam(0).DefDepth(x) Then
                        If mTeam(0).DefMatchup(x) > 0 Then   'matchup specified
                            For mpnt = 1 To 5
                                If mInGame(1, mpnt).PlayerID = mTeam(0).DefMatchup(x) Then    'this is where you want to be

                                    ' An explicit DefMatchup is handled before any DefAssign rule,
                                    ' and once a defender is locked the second phase never moves
                                    ' him.
                                    If lDefender(y) = mInGame(1, mpnt).PlayerID Then '  is he already where you want to be? skip swap routine
                                        'yes, it's already that
                                        lIsSwapped(y) = -1  'no need to look for a defender for him
                                    Else  'not already matched up with him, look for him

                                        'temporarily store original positions
                                        lOriginalDef = lDefender(y)
                                        lOriginalPos = lDefenderPos(y)

                                        'look for your ideal defender:
                                        For z = 1 To 5
                                            If lDefender(z) = mInGame(1, mpnt).PlayerID Then   'found!
                                                ' Swapping with the defender who currently has the
                                                ' target keeps the mapping one-to-one. Only defender
                                                ' y is locked with -1; the defender he swapped with
                                                ' stays unlocked and can still be moved later.
                                                lDefender(y) = lDefender(z)  'swap them
                                                lDefenderPos(y) = lDefenderPos(z)
                                                lDefender(z) = lOriginalDef
                                                lDefenderPos(z) = lOriginalPos

                                                'finish loop
                                                z = 5
                                                lIsSwapped(y) = -1  'no need to look for a defender for him
                                            End If
                                        Next
                                    End If
                                    mpnt = 5  'kill loop
                                End If
                            Next
                        End If
                        y = 5  'kill loop
                    End If
                Next
            Else
                x = 5
            End If
        Next

        'ok now we have covered all the unique value situations where you specify a specific matchup and we've switched off scorers as needed
        'now it's time to match up unassigned defenders based on type of defense specified, while always preserving scoring assignments as top priority

        'define this outside the loop!
        Dim lDepth As Integer
        Dim lHighestRating As Integer
        Dim bPlayerTaken As Boolean

        For x = 1 To 5
            If mTeam(0).DefDepth(x) > 0 Then   'defensive assignment is "use depth chart"
                For y = 1 To 5
                    ' The second phase handles only defenders not yet locked by an explicit
                    ' matchup, in DefDepth priority order.
                    If lIsSwapped(y) = 0 And mInGame(0, y).PlayerID = mTeam(0).DefDepth(x) Then
                        'this defender has not been analyzed yet or re-routed yet, let's nail him down

                        'reset these variables
                        lDepth = 0
                        lHighestRating = 0

                        ' DefAssign 1 targets the highest Rating_Scoring opponent. DefAssign 2
                        ' considers only opponents with Rating_LocPaint under 35, and DefAssign 3
                        ' only those at 35 or above.
                        If mTeam(0).DefAssign(x) = 1 Then
                            'figure out who he's covering (those that aren't already taken)
                            For mpnt = 1 To 5
                                If mInGame(1, mpnt).Rating_Scoring > lHighestRating Then
                                    'ok he's the best available, but is he taken?
                                    bPlayerTaken = True
                                    For z = 1 To 5
                                        If lDefender(z) = mInGame(1, mpnt).PlayerID And lIsSwapped(z) = -1 Then
                                            bPlayerTaken = False
                                        End If
                                    Next
                                    'if we get here then he's the best un-taken player in the market
                                    If bPlayerTaken = True Then
                                        lDepth = mInGame(1, mpnt).PlayerID
                                        lHighestRating = mInGame(1, mpnt).Rating_Scoring
                                    End If
                                End If
                            Next

                            'ok we know who he is guarding, let's switch
                            'temporarily store original positions
                            lOriginalDef = lDefender(y)
                            lOriginalPos = lDefenderPos(y)

                            'look for your ideal defender:
                            For z = 1 To 5
                                ' If no opponent qualified, lDepth stays 0, no entry normally
                                ' matches, and the defender remains unlocked on his current man.
                                If lDefender(z) = lDepth Then   'found!
                                    lDefender(y) = lDefender(z)  'swap them
                                    lDefenderPos(y) = lDefenderPos(z)
                                    lDefender(z) = lOriginalDef
                                    lDefenderPos(z) = lOriginalPos

                                    'finish loop
                                    z = 5
                                    lIsSwapped(y) = -1  'no need to look for a defender for him
                                End If
                            Next
                        ElseIf mTeam(0).DefAssign(x) = 2 Then
                            'figure out who he's covering (those that aren't already taken)
                            For mpnt = 1 To 5
                                If mInGame(1, mpnt).Rating_Scoring > lHighestRating And mInGame(1, mpnt).Rating_LocPaint < 35 Then
                                    'ok he's the best available, but is he taken?
                                    bPlayerTaken = True
                                    For z = 1 To 5
                                        If lDefender(z) = mInGame(1, mpnt).PlayerID And lIsSwapped(z) = -1 Then
                                            bPlayerTaken = False
                                        End If
                                    Next
                                    'if we get here then he's the best un-taken player in the market
                                    If bPlayerTaken = True Then
                                        lDepth = mInGame(1, mpnt).PlayerID
                                        lHighestRating = mInGame(1, mpnt).Rating_Scoring
                                    End If
                                End If
                            Next

                            'ok we know who he is guarding, let's switch
                            'temporarily store original positions
                            lOriginalDef = lDefender(y)
                            lOriginalPos = lDefenderPos(y)

                            'look for your ideal defender:
                            For z = 1 To 5
                                If lDefender(z) = lDepth Then   'found!
                                    lDefender(y) = lDefender(z)  'swap them
                                    lDefenderPos(y) = lDefenderPos(z)
                                    lDefender(z) = lOriginalDef
                                    lDefenderPos(z) = lOriginalPos

                                    'finish loop
                                    z = 5
                                    lIsSwapped(y) = -1  'no need to look for a defender for him
                                End If
                            Next
                        ElseIf mTeam(0).DefAssign(x) = 3 Then
                            'figure out who he's covering (those that aren't already taken)
                            For mpnt = 1 To 5
                                If mInGame(1, mpnt).Rating_Scoring > lHighestRating And mInGame(1, mpnt).Rating_LocPaint >= 35 Then
                                    'ok he's the best available, but is he taken?
                                    bPlayerTaken = True
                                    For z = 1 To 5
                                        If lDefender(z) = mInGame(1, mpnt).PlayerID And lIsSwapped(z) = -1 Then
                                            bPlayerTaken = False
                                        End If
                                    Next
                                    'if we get here then he's the best un-taken player in the market
                                    If bPlayerTaken = True Then
                                        lDepth = mInGame(1, mpnt).PlayerID
                                        lHighestRating = mInGame(1, mpnt).Rating_Scoring
                                    End If
                                End If
                            Next

                            'ok we know who he is guarding, let's switch
                            'temporarily store original positions
                            lOriginalDef = lDefender(y)
                            lOriginalPos = lDefenderPos(y)

                            'look for your ideal defender:
                            For z = 1 To 5
                                If lDefender(z) = lDepth Then   'found!
                                    lDefender(y) = lDefender(z)  'swap them
                                    lDefenderPos(y) = lDefenderPos(z)
                                    lDefender(z) = lOriginalDef
                                    lDefenderPos(z) = lOriginalPos

                                    'finish loop
                                    z = 5
                                    lIsSwapped(y) = -1  'no need to look for a defender for him
                                End If
                            Next
                        End If
                        y = 5
                    End If
                Next
            Else
                x = 5
            End If
        Next

        'WRITE OUT THE INTERIM DEFENDERS AS ANOTHER MILE MARKER
        For x = 1 To 5
            ' Stores the result on the guarded team-1 players: each gets the slot number of the
            ' team-0 defender now assigned to him. Both fields are set here, as in the mirrored
            ' block below.
            mInGame(1, lDefenderPos(x)).DefendedByOrig = x
            mInGame(1, lDefenderPos(x)).DefendedBy = x
        Next


        'NOW WE NEED TO RUN THIS FOR THE COMP TEAM AS WELL
        'get everyone's original defensive assignments
        For x = 1 To 5
            ' The same procedure runs with the teams swapped: team 1 defends team 0, starting from
            ' the DefendedByOrig values already on team 0's players.
            lDefender(x) = 0
            lDefenderPos(x) = 0
            lIsSwapped(x) = 0
        Next
        For x = 1 To 5
            lDefender(mInGame(0, x).DefendedByOrig) = mInGame(0, x).PlayerID
            lDefenderPos(mInGame(0, x).DefendedByOrig) = x
        Next

        'go in order from most-important to least important until you find a match
        'and if it's not your original defender, swap your defenders' rated attributes around to keep yourself on the target (no pun intended!)
        For x = 1 To 5
            If mTeam(1).DefDepth(x) > 0 Then   'defensive assignment is "use depth chart"
                For y = 1 To 5
                    If mInGame(1, y).PlayerID = mTeam(1).DefDepth(x) Then
                        If mTeam(1).DefMatchup(x) > 0 Then   'matchup specified
                            For mpnt = 1 To 5
                                If mInGame(0, mpnt).PlayerID = mTeam(1).DefMatchup(x) Then    'this is where you want to be

                                    If lDefender(y) = mInGame(0, mpnt).PlayerID Then '  is he already where you want to be? skip swap routine
                                        'yes, it's already that
                                        lIsSwapped(y) = -1  'no need to look for a defender for him
                                    Else  'not already matched up with him, look for him

                                        'temporarily store original positions
                                        lOriginalDef = lDefender(y)
                                        lOriginalPos = lDefenderPos(y)

                                        'look for your ideal defender:
                                        For z = 1 To 5
                                            If lDefender(z) = mInGame(0, mpnt).PlayerID Then   'found!
                                                lDefender(y) = lDefender(z)  'swap them
                                                lDefenderPos(y) = lDefenderPos(z)
                                                lDefender(z) = lOriginalDef
                                                lDefenderPos(z) = lOriginalPos

                                                'finish loop
                                                z = 5
                                                lIsSwapped(y) = -1  'no need to look for a defender for him
                                            End If
                                        Next
                                    End If
                                    mpnt = 5  'kill loop
                                End If
                            Next
                        End If
                        y = 5  'kill loop
                    End If
                Next
            Else
                x = 5
            End If
        Next

        'ok now we have covered all the unique value situations where you specify a specific matchup and we've switched off scorers as needed
        'now it's time to match up unassigned defenders based on type of defense specified, while always preserving scoring assignments as top priority

        For x = 1 To 5
            If mTeam(1).DefDepth(x) > 0 Then   'defensive assignment is "use depth chart"
                For y = 1 To 5
                    If lIsSwapped(y) = 0 And mInGame(1, y).PlayerID = mTeam(1).DefDepth(x) Then
                        'this defender has not been analyzed yet or re-routed yet, let's nail him down

                        'reset these variables
                        lDepth = 0
                        lHighestRating = 0

                        If mTeam(1).DefAssign(x) = 1 Then
                            'figure out who he's covering (those that aren't already taken)
                            For mpnt = 1 To 5
                                If mInGame(0, mpnt).Rating_Scoring > lHighestRating Then
                                    'ok he's the best available, but is he taken?
                                    bPlayerTaken = True
                                    For z = 1 To 5
                                        If lDefender(z) = mInGame(0, mpnt).PlayerID And lIsSwapped(z) = -1 Then
                                            bPlayerTaken = False
                                        End If
                                    Next
                                    'if we get here then he's the best un-taken player in the market
                                    If bPlayerTaken = True Then
                                        lDepth = mInGame(0, mpnt).PlayerID
                                        lHighestRating = mInGame(0, mpnt).Rating_Scoring
                                    End If
                                End If
                            Next

                            'ok we know who he is guarding, let's switch
                            'temporarily store original positions
                            lOriginalDef = lDefender(y)
                            lOriginalPos = lDefenderPos(y)

                            'look for your ideal defender:
                            For z = 1 To 5
                                If lDefender(z) = lDepth Then   'found!
                                    lDefender(y) = lDefender(z)  'swap them
                                    lDefenderPos(y) = lDefenderPos(z)
                                    lDefender(z) = lOriginalDef
                                    lDefenderPos(z) = lOriginalPos

                                    'finish loop
                                    z = 5
                                    lIsSwapped(y) = -1  'no need to look for a defender for him
                                End If
                            Next
                        ElseIf mTeam(1).DefAssign(x) = 2 Then
                            'figure out who he's covering (those that aren't already taken)
                            For mpnt = 1 To 5
                                If mInGame(0, mpnt).Rating_Scoring > lHighestRating And mInGame(0, mpnt).Rating_LocPaint < 35 Then
                                    'ok he's the best available, but is he taken?
                                    bPlayerTaken = True
                                    For z = 1 To 5
                                        If lDefender(z) = mInGame(0, mpnt).PlayerID And lIsSwapped(z) = -1 Then
                                            bPlayerTaken = False
                                        End If
                                    Next
                                    'if we get here then he's the best un-taken player in the market
                                    If bPlayerTaken = True Then
                                        lDepth = mInGame(0, mpnt).PlayerID
                                        lHighestRating = mInGame(0, mpnt).Rating_Scoring
                                    End If
                                End If
                            Next

                            'ok we know who he is guarding, let's switch
                            'temporarily store original positions
                            lOriginalDef = lDefender(y)
                            lOriginalPos = lDefenderPos(y)

                            'look for your ideal defender:
                            For z = 1 To 5
                                If lDefender(z) = lDepth Then   'found!
                                    lDefender(y) = lDefender(z)  'swap them
                                    lDefenderPos(y) = lDefenderPos(z)
                                    lDefender(z) = lOriginalDef
                                    lDefenderPos(z) = lOriginalPos

                                    'finish loop
                                    z = 5
                                    lIsSwapped(y) = -1  'no need to look for a defender for him
                                End If
                            Next
                        ElseIf mTeam(1).DefAssign(x) = 3 Then
                            'figure out who he's covering (those that aren't already taken)
                            For mpnt = 1 To 5
                                If mInGame(0, mpnt).Rating_Scoring > lHighestRating And mInGame(0, mpnt).Rating_LocPaint >= 35 Then
                                    'ok he's the best available, but is he taken?
                                    bPlayerTaken = True
                                    For z = 1 To 5
                                        If lDefender(z) = mInGame(0, mpnt).PlayerID And lIsSwapped(z) = -1 Then
                                            bPlayerTaken = False
                                        End If
                                    Next
                                    'if we get here then he's the best un-taken player in the market
                                    If bPlayerTaken = True Then
                                        lDepth = mInGame(0, mpnt).PlayerID
                                        lHighestRating = mInGame(0, mpnt).Rating_Scoring
                                    End If
                                End If
                            Next

                            'ok we know who he is guarding, let's switch
                            'temporarily store original positions
                            lOriginalDef = lDefender(y)
                            lOriginalPos = lDefenderPos(y)

                            'look for your ideal defender:
                            For z = 1 To 5
                                If lDefender(z) = lDepth Then   'found!
                                    lDefender(y) = lDefender(z)  'swap them
                                    lDefenderPos(y) = lDefenderPos(z)
                                    lDefender(z) = lOriginalDef
                                    lDefenderPos(z) = lOriginalPos

                                    'finish loop
                                    z = 5
                                    lIsSwapped(y) = -1  'no need to look for a defender for him
                                End If
                            Next
                        End If
                        y = 5
                    End If
                Next
            Else
                x = 5
            End If
        Next

        'WRITE OUT THE INTERIM DEFENDERS AS ANOTHER MILE MARKER
        For x = 1 To 5
            mInGame(0, lDefenderPos(x)).DefendedByOrig = x
            mInGame(0, lDefenderPos(x)).DefendedBy = x
        Next

        ' Pushes the updated matchups to the JS view.
        g_webUI.executeJavaScript("vbUpdateMatchups()")
    End Sub

#End Region

End Class
