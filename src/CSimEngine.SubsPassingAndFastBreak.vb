Option Strict Off
Option Explicit On
Partial Public Class CSimEngine

#Region "Play (the live page's logic without its drawing)"

    ''' <summary>
    ''' Hands the ball to the other side: the shot clock resets, the per-play state clears and each
    ''' defender goes back to his own man.
    ''' </summary>
    Private Sub NewPossession()
        Dim i As Integer
        Dim j As Integer

        ' FatiguePlayers runs before any field below is reset or the sides are swapped, so it is
        ' called while Possession, Defenders, PlayerWithBall and the per-play record still
        ' describe the play that just ended.
        FatiguePlayers()

        ' Zero means no court spot and no passer. Clearing PotentialAssistBy matters because
        ' FastBreakShot credits an assist whenever it is above zero, so a passer from the old
        ' possession would otherwise be credited for the next basket.
        mWorking.BallPosition = 0
        mWorking.PotentialAssistBy = 0
        Call ResetShotClock(True)
        ' Swaps the two side indices (0 and 1) through i, which is then free to reuse as the loop
        ' counter; Possession 0 and Defenders 1 become 1 and 0. Everything indexed by Possession
        ' or Defenders after this point refers to the new sides, such as the mInGameStats rows in
        ' TurnoverBall, which is why callers charge the turnover before calling this.
        i = mWorking.Possession
        mWorking.Possession = mWorking.Defenders
        mWorking.Defenders = i
        mWorking.IsNewPossession = True
        mWorking.TimeOffClock = 0
        ' Only a made basket forces IsInbounds off here; after any other ending the flag keeps its
        ' old value, so a caller that needs it off sets it again after this call, as MakePass does
        ' after an offensive mistake.
        If mWorking.BasketScored Then
            mWorking.IsInbounds = False
        End If
        ' Wipes the per-play record so no decision, target, pass count or free-throw state carries
        ' into the new possession; NewPlayStarted is the one flag switched on. PlayFlag and
        ' PlayStage are not touched, so the caller sets PlayFlag straight after, as MakePass and
        ' FastBreakShot do.
        With mPossession
            .PlayerDecision = ""
            .DesiredLocation = ""
            .PlayResult = ""
            .PassTarget = 0
            .IsShootingFoul = False
            .FoulShotsLeft = 0
            .PassesNeeded = 0
            .NewPlayStarted = True
            .PassedOffDrive = False
            .PassedOffDouble = False
            .SecondChance = False
            .MadeRightPass = False
        End With
        mWorking.FoulOnPlay = False

        ' ShootingPlayer 0 switches off the free-throw shooter handling at the top of
        ' CheckForSubs, which acts only when ShootingPlayer is above zero; ShootingTeam 0 is then
        ' harmless even though 0 is also a real side index.
        ShootingTeam = 0
        ShootingPlayer = 0

        ' -1 is used because 0 and 1 are both real side indices.
        TimeOutFlag = False
        TimeOutTeam = -1

        bPutback = False

        ' Restores every matchup of both sides, slots 1 to 5, from DefendedByOrig, undoing any
        ' switch or help assignment made during the play. CheckForSubs keeps DefendedByOrig with
        ' the slot when it seats a new player, so this restore still pairs the right slots after
        ' substitutions.
        For i = 0 To 1
            For j = 1 To 5
                mInGame(i, j).DefendedBy = mInGame(i, j).DefendedByOrig
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Brings each CPU side's lineup in line with its substitution matrix for the period and
    ''' minute, keeping the free-throw shooter on the floor and replacing players in foul trouble,
    ''' tired, hurt or fouled out.
    ''' </summary>
    Sub CheckForSubs()
        ' mOnBench(side, n) is the depth chart as player IDs: entries 1 to 5 are the first choices
        ' at PG, SG, SF, PF and C, and entries 6 to 12 are Depth_Bench(1) to Depth_Bench(7); index
        ' 0 of the second dimension is never used.
        Dim mOnBench(1, 12) As Integer
        Dim x As Integer
        Dim o As Integer
        Dim p As Integer
        Dim lQuartStart As Integer
        Dim lstatus As Integer
        Dim lMinStart As Integer
        Dim bPlayerOut As Boolean
        Dim bChange As Boolean
        ' 100 matches neither side index, so no side is moved to the blowout column until a Q3 or
        ' Q4 margin sets lEvent to 0 or 1 below.
        Dim lEvent As Integer = 100
        Dim bYes As Boolean
        Dim lSwap As Integer
        Dim lIsTired As Integer
        Dim bIsSubNeeded As Boolean
        Dim lSubTeam As Integer

        ' Runs first, while mInGame still holds the outgoing fives, so the time and numbers since
        ' the last call are credited to the lineups that produced them.
        UpdateLineupStats()
        For x = 0 To 1
            mOnBench(x, 1) = mTeam(x).Depth_PG1
            mOnBench(x, 2) = mTeam(x).Depth_SG1
            mOnBench(x, 3) = mTeam(x).Depth_SF1
            mOnBench(x, 4) = mTeam(x).Depth_PF1
            mOnBench(x, 5) = mTeam(x).Depth_C1
            For p = 6 To 12
                mOnBench(x, p) = mTeam(x).Depth_Bench(p - 5)
            Next
        Next

        ' Zero marks an unfilled slot. Each fill pass below only touches slots still at zero, so
        ' earlier passes take priority and later ones act as fallbacks.
        For x = 0 To 1
            For o = 1 To 5
                intLineup(x, o) = 0
            Next
        Next

        ' Copies each on-floor player's record and stat line back into the 12-man roster arrays,
        ' matched by PlayerID, so the foul and out-of-game checks below read current numbers and
        ' the final copy into mInGame carries each player's live stats with him.
        For x = 0 To 1
            For o = 1 To 12
                For p = 1 To 5
                    If mPlayers(x, o).PlayerID = mInGame(x, p).PlayerID Then
                        mPlayers(x, o) = mInGame(x, p)
                        mStats(x, o) = mInGameStats(x, p)
                    End If
                Next
            Next
        Next

        ' Buckets the minutes left in the period into two-minute bands numbered from 1. For
        ' GameType below 7 or equal to 100 there are six bands starting at 10 minutes; otherwise
        ' five starting at 8. Example: 7 minutes left gives band 3 in the first scheme and band 2
        ' in the second.
        If GameType < 7 Or GameType = 100 Then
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
        ' lstatus is the SubMatrix column: six columns per quarter, then the band. Example:
        ' quarter 3 with 5 minutes left in the six-band scheme gives (3 - 1) * 6 + 4 = 16. Columns
        ' 25 and 26 are set directly below for play after the fourth period and for the blowout
        ' lineup.
        lstatus = ((mWorking.Quarter - 1) * 6) + lMinStart

        ' Every period after the fourth uses column 25 throughout, whatever the minute.
        If mWorking.Quarter > 4 Then
            lstatus = 25
        ElseIf mWorking.Quarter = 4 And mWorking.Minutes <= 4 Then
            ' In the last four minutes of Q4 the margin that triggers column 26 is 20, or 15 with
            ' a minute or less left. Once bBlowoutOn is set it is not cleared here, so column 26
            ' stays in use for those minutes even if the margin shrinks. bPlayerOut is kept False
            ' so the per-side steps below do not move either side back to the normal column.
            Dim lClose As Integer
            If mWorking.Minutes <= 1 Then
                lClose = 15
            Else
                lClose = 20
            End If

            If bBlowoutOn = True Then
                lstatus = 26
                bPlayerOut = False
            ElseIf mWorking.ScoreHome - mWorking.ScoreAway >= lClose Or mWorking.ScoreAway - mWorking.ScoreHome >= lClose Then
                lstatus = 26
                bPlayerOut = False
                bBlowoutOn = True
            End If
        ElseIf mWorking.Quarter = 4 And mWorking.Minutes > 4 Then
            ' Earlier in Q4 a 30-point margin, and in Q3 a 40-point margin, sets bPlayerOut with
            ' lEvent naming the leading side (0 when ScoreHome is higher). Because lstatus is one
            ' shared variable, each per-side pass below sets it again: 26 for the leader, the
            ' normal column for the trailer.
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

        ' Handles a free-throw shooter on a side whose control flag is 0: he is seated before any
        ' other slot is filled, so he stays on the floor for his shots.
        If ShootingPlayer > 0 And ((ShootingTeam = 0 And HomeControl = 0) Or (ShootingTeam = 1 And VisitorControl = 0)) Then

            bChange = False
            ' Picks the shooter's side column: 26 when that side leads a Q3/Q4 blowout, the normal
            ' column when it trails one; otherwise lstatus stays as computed above.
            If bPlayerOut And lEvent = ShootingTeam Then
                lstatus = 26
            ElseIf bPlayerOut And lEvent <> ShootingTeam Then
                lstatus = ((mWorking.Quarter - 1) * 6) + lMinStart
            End If
            ' Looks for the shooter among the five matrix entries of the column; if listed, he
            ' takes that slot and ShootingPlayer and PlayerWithBall move to that slot number,
            ' because the final copy seats him there in mInGame. Setting x to 5 ends the loop at
            ' the first match. Example: a shooter in slot 2 listed in matrix slot 4 ends in slot 4
            ' with ShootingPlayer 4.
            For x = 1 To 5
                If mTeam(ShootingTeam).SubMatrix(x, lstatus) = mInGame(ShootingTeam, ShootingPlayer).PlayerID Then
                    bChange = True
                    intLineup(ShootingTeam, x) = mInGame(ShootingTeam, ShootingPlayer).PlayerID
                    ShootingPlayer = x
                    mWorking.PlayerWithBall = ShootingPlayer
                    x = 5
                End If
            Next
            ' Not in the matrix column: he keeps his current slot.
            If bChange = False Then
                intLineup(ShootingTeam, ShootingPlayer) = mInGame(ShootingTeam, ShootingPlayer).PlayerID
            End If
        End If

        ' Pass 1: each empty slot gets the matrix player for that slot and column unless
        ' IsInFoulTrouble or IsPlayerTired rules him out; a rejected slot stays zero for the
        ' fallbacks. The column is chosen again per side for the blowout case.
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Then
                If bPlayerOut And lEvent = x Then
                    lstatus = 26 'bench guys go in
                ElseIf bPlayerOut And lEvent <> x Then
                    lstatus = ((mWorking.Quarter - 1) * 6) + lMinStart
                End If
                For o = 1 To 5
                    If intLineup(x, o) = 0 Then
                        If IsInFoulTrouble(x, mTeam(x).SubMatrix(o, lstatus)) = False Then
                            If IsPlayerTired(x, mTeam(x).SubMatrix(o, lstatus)) = False Then
                                intLineup(x, o) = mTeam(x).SubMatrix(o, lstatus)
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' Pass 2: each empty slot goes to the first bench player, depth entries 6 to 12 in order,
        ' who CanPlayPosition for that slot number, is not in the game according to
        ' IsInGameAlready, and passes the foul-trouble and fatigue checks; setting p to 12 stops
        ' at the first hit.
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Then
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
                                    If IsInFoulTrouble(x, mOnBench(x, p)) = False Then
                                        If IsPlayerTired(x, mOnBench(x, p)) = False Then
                                            intLineup(x, o) = mOnBench(x, p)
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

        ' Pass 3: the five first-choice players, depth entries 1 to 5, for slots still empty, with
        ' the same position, in-game and foul-trouble checks; fatigue is no longer checked.
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Then
                If bPlayerOut And lEvent = x Then
                    lstatus = 26 'bench guys go in
                ElseIf bPlayerOut And lEvent <> x Then
                    lstatus = ((mWorking.Quarter - 1) * 6) + lMinStart
                End If
                For o = 1 To 5
                    If intLineup(x, o) = 0 Then
                        For p = 1 To 5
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

        ' Pass 4: the bench again with only a hard limit. A candidate is taken when his foul
        ' count, found by scanning the roster for his ID, is below 6 and he is not out of the
        ' game; IsOutOfGame counts as 6 fouls. Foul trouble and fatigue are ignored.
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Then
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
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

        ' Pass 5, the last resort: any of the twelve depth entries, with no position requirement,
        ' under the same foul and out-of-game limit. bIsSubNeeded records that this pass filled a
        ' slot, so the five may now stand out of position.
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Then
                bIsSubNeeded = False
                For o = 1 To 5
                    If intLineup(x, o) = 0 Then
                        For p = 1 To 12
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
                                    bIsSubNeeded = True  'set flag to re-run LP logic (reverses default state!)
                                End If
                            End If
                        Next
                    End If
                Next

                ' After a last-resort fill, and only when GameType is from 1 to 99, a bubble sort
                ' orders the five IDs by PlayerList(...).Position, lowest in slot 1. Five passes
                ' of four neighbour comparisons are enough for five items; example: positions 3,
                ' 1, 2, 5, 4 become 1, 2, 3, 4, 5.
                If bIsSubNeeded = True And GameType > 0 And GameType < 100 Then
                    lSwap = 0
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

        ' Writes the substitution lines to the play-by-play. A slot counts as incoming when its
        ' chosen ID is not zero and matches none of the five now in mInGame; bIsSubNeeded is
        ' reused here for that test. The team header is written once per side through bYes, and
        ' the player lines only when GameType is from 1 to 99.
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Then
                bYes = False
                For o = 1 To 5
                    bIsSubNeeded = True
                    For p = 1 To 5
                        If intLineup(x, o) = mInGame(x, p).PlayerID Or intLineup(x, o) = 0 Then
                            bIsSubNeeded = False
                        End If
                    Next
                    If bIsSubNeeded = True Then
                        If bYes = False Then
                            sGamePBP = sGamePBP & "<br><br>" & mTeam(x).TeamName & " Substitutions"
                            bYes = True
                        End If
                        If GameType > 0 And GameType < 100 Then
                            sGamePBP = sGamePBP & "<br>#" & PlayerList(intLineup(x, o)).JerseyNum & " " & PlayerList(intLineup(x, o)).GetFirstName & " " & PlayerList(intLineup(x, o)).GetLastName
                        End If
                    End If
                Next
            End If
        Next

        ' Seats the chosen players: each slot gets the roster record and stat line with the chosen
        ' ID. The slot's DefendedByOrig is saved first and written into both matchup fields, so
        ' matchups belong to the slot, not the player: a new man in slot 3 is guarded by whoever
        ' guarded slot 3. When no roster entry matches, the slot keeps its previous occupant.
        For x = 0 To 1
            If (x = 0 And HomeControl = 0) Or (x = 1 And VisitorControl = 0) Then
                For o = 1 To 5
                    For p = 1 To 12
                        If mPlayers(x, p).PlayerID = intLineup(x, o) Then
                            Dim lTemp As Integer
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

        ' No scoreboard refresh at the very start of the game.
        If mWorking.IsStartOfGame = False Then
            UpdateScoreboard()
        End If
    End Sub

    ''' <summary>
    ''' Charges the turnover (to the passer on a pass) and credits intDefender with forcing it.
    ''' </summary>
    Private Sub TurnoverBall()
        ' Charges a turnover and credits intDefender, which this method never sets, so it must
        ' already name the defending slot. It indexes Possession, Defenders and PotentialAssistBy
        ' as they stood during the play, so it must run before NewPossession swaps or clears them;
        ' MakePass and FastBreakShot both call it first. Every path sets IsNewPossession.
        If mWorking.FoulOnPlay = False Then
            ' Only the exact decision "Pass" charges the passer, whom MakePass stored in
            ' PotentialAssistBy before handing the ball on; any other decision charges
            ' PlayerWithBall. The defender also gets a touch on this path.
            If mPossession.PlayerDecision = "Pass" Then
                mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Turnovers = mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Turnovers + 1
                mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
                mInGameStats(mWorking.Defenders, intDefender).Touches = mInGameStats(mWorking.Defenders, intDefender).Touches + 1
            Else
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers + 1
                mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
                mInGameStats(mWorking.Defenders, intDefender).Touches = mInGameStats(mWorking.Defenders, intDefender).Touches + 1
            End If
            mWorking.IsNewPossession = True
        Else
            ' Offensive foul path: the handler is charged, and the defender is credited with both
            ' a forced turnover and a charge but no touch.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers + 1
            mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
            mInGameStats(mWorking.Defenders, intDefender).Charges = mInGameStats(mWorking.Defenders, intDefender).Charges + 1
            mWorking.IsNewPossession = True
        End If
    End Sub

    ''' <summary>
    ''' The pass to PassTarget, with its steal, mistake, foul or stopped-ball outcomes.
    ''' </summary>
    Private Sub MakePass()
        Dim i As Integer
        Dim j As Integer
        ' Cleared first so that TurnoverBall, called in the steal and mistake branches, takes its
        ' non-foul path.
        mWorking.FoulOnPlay = False
        Dim bStolen As Boolean = False
        Dim bOB As Boolean = False

        ' One roll picks how many seconds the pass takes, 1 to 5, from a table chosen by
        ' OffensePace. Band widths on the 1-100 roll for 1 to 5 seconds: pace 1 is 5/15/25/35/20,
        ' pace 2 is 10/15/25/35/15, pace 3 is 15/25/25/25/10, pace 4 is 20/30/30/15/5, and any
        ' other pace, 0 included, is 20/40/30/7/3. Example: z2 = 30 takes 3 seconds at pace 1 and
        ' 2 seconds at pace 4 or 5.
        Dim z2 As Integer = RandomRange(1, 100)

        If mPossession.OffensePace = 1 Then
            If z2 <= 5 Then
                TakeTimeOff(1)
            ElseIf z2 <= 20 Then
                TakeTimeOff(2)
            ElseIf z2 <= 45 Then
                TakeTimeOff(3)
            ElseIf z2 <= 80 Then
                TakeTimeOff(4)
            Else
                TakeTimeOff(5)
            End If
        ElseIf mPossession.OffensePace = 2 Then
            If z2 <= 10 Then
                TakeTimeOff(1)
            ElseIf z2 <= 25 Then
                TakeTimeOff(2)
            ElseIf z2 <= 50 Then
                TakeTimeOff(3)
            ElseIf z2 <= 85 Then
                TakeTimeOff(4)
            Else
                TakeTimeOff(5)
            End If
        ElseIf mPossession.OffensePace = 3 Then
            If z2 <= 15 Then
                TakeTimeOff(1)
            ElseIf z2 <= 40 Then
                TakeTimeOff(2)
            ElseIf z2 <= 65 Then
                TakeTimeOff(3)
            ElseIf z2 <= 90 Then
                TakeTimeOff(4)
            Else
                TakeTimeOff(5)
            End If
        ElseIf mPossession.OffensePace = 4 Then
            If z2 <= 20 Then
                TakeTimeOff(1)
            ElseIf z2 <= 50 Then
                TakeTimeOff(2)
            ElseIf z2 <= 80 Then
                TakeTimeOff(3)
            ElseIf z2 <= 95 Then
                TakeTimeOff(4)
            Else
                TakeTimeOff(5)
            End If
        Else
            If z2 <= 20 Then
                TakeTimeOff(1)
            ElseIf z2 <= 60 Then
                TakeTimeOff(2)
            ElseIf z2 <= 90 Then
                TakeTimeOff(3)
            ElseIf z2 <= 97 Then
                TakeTimeOff(4)
            Else
                TakeTimeOff(5)
            End If
        End If

        ' The passer is stored as the potential assister before the ball changes hands.
        ' BallPosition is found by scanning all 16 spots for the receiver; with no match it keeps
        ' its old value, and with two matches the higher spot wins because the loop does not stop
        ' early.
        mWorking.PotentialAssistBy = mWorking.PlayerWithBall
        mWorking.PlayerWithBall = mPossession.PassTarget
        For i = 1 To 16 'get us into the right spot now
            If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then mWorking.BallPosition = i
        Next i

        ' Kick-outs from a drive or a double team skip the steal check; the offensive-mistake
        ' check runs only when the pass was not stolen.
        If mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then
            bStolen = CheckForStolenPass()
        End If

        If bStolen = False Then
            bOB = CheckForOffenseMistake()
        End If

        ' Stolen: the turnover is charged before NewPossession swaps the sides, and PlayResult is
        ' written afterwards because NewPossession clears it. Rolls of 65 or more lead to the
        ' PassStealFastBreak step; lower rolls start a half-court possession from spot 0.
        If bStolen = True Then
            TurnoverBall()
            NewPossession()
            mPossession.PlayResult = "PassStolen"
            If RandomRange(1, 100) >= 65 Then
                mPossession.PlayFlag = "PassStealFastBreak"
            Else
                mWorking.BallPosition = 0
                mPossession.PlayFlag = "ContinuePossession"
            End If
            Exit Sub
        ElseIf bStolen = False And bOB = True Then
            TurnoverBall()
            NewPossession()
            mWorking.IsInbounds = False
            mWorking.BallPosition = 0
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            Exit Sub
        ElseIf mTeam(mWorking.Defenders).IntFoul = 1 And bStolen = False Then
            mWorking.FoulOnPlay = CheckForFoul(True)
            If mWorking.FoulOnPlay = True Then
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                mWorking.IsDeadball = True
                CheckForSubs()
                If mWorking.Defenders = 0 And mWorking.BonusAway = True Then
                    mPossession.IsShootingFoul = True
                    mPossession.FoulShotsLeft = 2
                    mPossession.PlayFlag = "ShootFreeThrow"
                ElseIf mWorking.Defenders = 1 And mWorking.BonusHome = True Then
                    mPossession.IsShootingFoul = True
                    mPossession.FoulShotsLeft = 2
                    mPossession.PlayFlag = "ShootFreeThrow"
                Else
                    mPossession.IsShootingFoul = False
                    mPossession.FoulShotsLeft = 0
                    mPossession.PlayFlag = "ContinuePossession"
                    ResetShotClock(True)
                End If
            ElseIf mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then
                ' No foul on an ordinary pass: j of 1 or 2 stops play, and DefenseSet 2 forces j
                ' to 100, so passes against it are never stopped. In this branch only a completed
                ' ordinary pass advances PlayStage, and only it calls SetPlaces.
                j = RandomRange(1, 100)
                If mPossession.DefenseSet = 2 Then j = 100
                If j > 2 Then
                    mPossession.PlayStage = mPossession.PlayStage + 1
                    DisplayPBP("PassOK")
                    mPossession.PlayResult = "PassOK"
                    mPossession.PlayFlag = "DetermineAction"
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                    SetPlaces()
                Else
                    ' PassStop ends the play as a dead ball without calling NewPossession, so
                    ' Possession and Defenders are not swapped; the same side restarts with
                    ' IsNewPossession and NewPlayStarted set.
                    DisplayPBP("PassStop")
                    mWorking.IsDeadball = True
                    mWorking.IsInbounds = False
                    mWorking.IsTimeout = False
                    mWorking.IsNewPossession = True
                    mPossession.NewPlayStarted = True
                    CheckForSubs()
                    mPossession.PlayFlag = "ContinuePossession"
                End If
            ElseIf mPossession.PassedOffDrive = True Then
                ' A kick-out from a drive or a double team always completes; this spot scan
                ' repeats the one above for the same receiver. In this foul-enabled branch neither
                ' kick-out advances PlayStage.
                For i = 1 To 16 'get us into the right spot now
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then mWorking.BallPosition = i
                Next i
                DisplayPBP("PassHelp") 'the player may not like this pass
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
            ElseIf mPossession.PassedOffDouble = True Then 'the player will like this pass
                For i = 1 To 16 'get us into the right spot now
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then mWorking.BallPosition = i
                Next i
                DisplayPBP("PassOK")
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
            End If

            ' Keeps the foul-enabled branch from reaching the Else below.
            Exit Sub
        Else
            ' Same pass outcomes for a defense whose IntFoul is not 1, except that j of 1 to 3
            ' stops play and a kick-out off a drive does advance PlayStage.
            If mPossession.PassedOffDrive = False And mPossession.PassedOffDouble = False Then
                j = RandomRange(1, 100)
                If mPossession.DefenseSet = 2 Then j = 100
                If j > 3 Then
                    mPossession.PlayStage = mPossession.PlayStage + 1
                    DisplayPBP("PassOK")
                    mPossession.PlayResult = "PassOK"
                    mPossession.PlayFlag = "DetermineAction"
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                    SetPlaces()
                    Exit Sub
                Else
                    DisplayPBP("PassStop")
                    mWorking.IsDeadball = True
                    mWorking.IsInbounds = False
                    mWorking.IsTimeout = False
                    mWorking.IsNewPossession = True
                    mPossession.NewPlayStarted = True
                    CheckForSubs()
                    mPossession.PlayFlag = "ContinuePossession"
                    Exit Sub
                End If
            ElseIf mPossession.PassedOffDrive = True Then
                For i = 1 To 16 'get us into the right spot now
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then mWorking.BallPosition = i
                Next i
                mPossession.PlayStage = mPossession.PlayStage + 1
                DisplayPBP("PassHelp") 'the player may not like this pass
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
            ElseIf mPossession.PassedOffDouble = True Then 'the player will like this pass
                For i = 1 To 16 'get us into the right spot now
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then mWorking.BallPosition = i
                Next i
                DisplayPBP("PassOK")
                mPossession.PlayResult = "PassOK"
                mPossession.PlayFlag = "DetermineAction"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dribbling spends clock time and moves the play on a stage.
    ''' </summary>
    Private Sub Dribble()
        Dim i As Integer
        Dim j As Integer
        i = 1
        ' The seconds come from GetTimeOffClock(1, 2) and are taken off at once.
        ' ContinuePossession hands control to the next step, and PlayStage grows by one, the same
        ' counter MakePass advances and GetPassOption compares with 4 for sets 7 to 9.
        j = CInt(GetTimeOffClock(i, 2))
        TakeTimeOff(j)
        mPossession.PlayFlag = "ContinuePossession"
        mPossession.PlayStage = mPossession.PlayStage + 1
    End Sub

    ''' <summary>
    ''' The handler dribbles to a free spot along the lane and shoots from there.
    ''' </summary>
    Private Sub GoToPullUp()
        Dim bDetermine As Boolean
        Dim i As Integer, j As Integer, sSide As String
        ' Picks the side of the lane: from spot 1, rolls of 30 or less go left and the rest right;
        ' from any other spot odd numbers go left and even ones right, so spot 5 goes left and
        ' spot 4 right.
        If mWorking.BallPosition = 1 Then
            j = RandomRange(1, 100)
            If j <= 30 Then
                sSide = "L"
            Else
                sSide = "R"
            End If
        Else
            If mWorking.BallPosition Mod 2 = 1 Then
                sSide = "L"
            Else
                sSide = "R"
            End If
        End If
        ' j is the top of the target roll: Int((LocATB + LocCorner) / 10) + 5. Rolls 1 to 4 each
        ' try one fixed spot and anything above 4 goes to the corner or fallback branch, so higher
        ' combined ratings make the fixed spots less likely. Example: 30 + 40 = 70 gives j = 12,
        ' so 4 rolls in 12 try a fixed spot.
        j = CInt(Int((mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner) / 10) + 5)
        Dim bGoCorner As Boolean
        ' bGoCorner holds only when the combined ratings are below 5; for sums of 0 to 4, j is 5,
        ' so roll 5 tries spot 15 instead of the fallback.
        If (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocATB + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocCorner) < 5 Then
            bGoCorner = True
        Else
            bGoCorner = False
        End If

        If sSide = "L" Then 'drive to left side of lane
            ' The handler leaves his spot before the search so he is never listed on two spots.
            ' The loop rerolls whenever the chosen spot is taken and ends on a free spot or in the
            ' fallback branch. On each move his defender (DefendedBy) follows only if no defender
            ' holds that spot, and the defender's old spot is cleared before BallPosition moves,
            ' since BallPosition still names the spot being left.
            mWorking.OffenseLocation(mWorking.BallPosition) = 0 'clear the one we are coming off of
            Do Until bDetermine = True
                i = RandomRange(1, j)
                If i = 1 Then 'try to go to the FT line
                    If mWorking.OffenseLocation(7) = 0 Then
                        mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(7) = 0 Then
                            mWorking.DefenseLocation(7) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0 'clear the one we came from
                        End If
                        mWorking.BallPosition = 7
                        bDetermine = True
                    End If
                ElseIf i = 2 Then
                    If mWorking.OffenseLocation(11) = 0 Then
                        mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(11) = 0 Then
                            mWorking.DefenseLocation(11) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 11
                        bDetermine = True
                    End If
                ElseIf i = 3 Then
                    If mWorking.OffenseLocation(14) = 0 Then
                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(14) = 0 Then
                            mWorking.DefenseLocation(14) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 14
                        bDetermine = True
                    End If
                ElseIf i = 4 Then
                    If mWorking.OffenseLocation(9) = 0 Then
                        mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(9) = 0 Then
                            mWorking.DefenseLocation(9) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 9
                        bDetermine = True
                    End If
                ElseIf bGoCorner = True Then
                    If mWorking.OffenseLocation(15) = 0 Then
                        mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(15) = 0 Then
                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 15
                        bDetermine = True
                    End If
                Else
                    ' Fallback: from spot 1 the handler tries spot 3; if that is taken, or he
                    ' started anywhere but spot 1, he returns to the spot he left, which was
                    ' emptied before the loop.
                    If mWorking.BallPosition = 1 Then
                        If mWorking.OffenseLocation(3) = 0 Then
                            mWorking.OffenseLocation(3) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(3) = 0 Then
                                mWorking.DefenseLocation(3) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                            End If
                            mWorking.BallPosition = 3
                            bDetermine = True
                        Else
                            mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then
                                mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                            End If
                            bDetermine = True
                        End If
                    Else
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall 'just stay where you are - this happens when we end up on the last slot
                        If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then
                            mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        bDetermine = True
                    End If
                End If
            Loop
        Else  'right side here
            ' Right-side mirror: rolls 1 to 4 try spots 6, 10, 14 and 8, the corner is spot 15 as
            ' on the left, and the fallback from spot 1 tries spot 2.
            mWorking.OffenseLocation(mWorking.BallPosition) = 0 'clear the one we are coming off of
            Do Until bDetermine = True
                i = RandomRange(1, j)
                If i = 1 Then 'try to start at the FT line
                    If mWorking.OffenseLocation(6) = 0 Then
                        mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(6) = 0 Then
                            mWorking.DefenseLocation(6) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 6
                        bDetermine = True
                    End If
                ElseIf i = 2 Then
                    If mWorking.OffenseLocation(10) = 0 Then
                        mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(10) = 0 Then
                            mWorking.DefenseLocation(10) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 10
                        bDetermine = True
                    End If
                ElseIf i = 3 Then
                    If mWorking.OffenseLocation(14) = 0 Then
                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(14) = 0 Then
                            mWorking.DefenseLocation(14) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 14
                        bDetermine = True
                    End If
                ElseIf i = 4 Then
                    If mWorking.OffenseLocation(8) = 0 Then
                        mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(8) = 0 Then
                            mWorking.DefenseLocation(8) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 8
                        bDetermine = True
                    End If
                ElseIf bGoCorner = True Then
                    If mWorking.OffenseLocation(15) = 0 Then
                        mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(15) = 0 Then
                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        mWorking.BallPosition = 15
                        bDetermine = True
                    End If
                Else
                    If mWorking.BallPosition = 1 Then
                        If mWorking.OffenseLocation(2) = 0 Then
                            mWorking.OffenseLocation(2) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(2) = 0 Then
                                mWorking.DefenseLocation(2) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                            End If
                            mWorking.BallPosition = 2
                            bDetermine = True
                        Else
                            mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                            If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then
                                mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                            End If
                            bDetermine = True
                        End If
                    Else
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then
                            mWorking.DefenseLocation(mWorking.BallPosition) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                            mWorking.DefenseLocation(mWorking.BallPosition) = 0
                        End If
                        bDetermine = True
                    End If
                End If
            Loop
        End If
        ' Every path ends with the decision Shot and CarryOutAction, so the shot itself is carried
        ' out by later code from the new BallPosition.
        mPossession.PlayerDecision = "Shot"
        mPossession.PlayFlag = "CarryOutAction"
    End Sub

    ''' <summary>
    ''' Whether the handler shoots or passes, from his tendencies, the defense on him, the tactics
    ''' and the clock; the choice is left in PlayerDecision.
    ''' </summary>
    Function GetShotDesire() As Boolean
        Dim iShotVal As Integer

        Dim iRoll As Integer
        Dim iAdjMod_Height As Integer = 0
        Dim iAdjMod_Weight As Integer = 0
        Dim iAdjMod_Defense As Integer = 0
        Dim iFG As Integer
        Dim iTransMod As Integer
        Dim lReturn As Boolean
        Dim lPass As Boolean

        iFG = 0
        iRoll = 0

        ' iRoll, 1 to 85, is tested against a threshold iFG: a roll at or below it means shoot.
        ' Despite its name, lPass True means a shot, and the function returns True for a shot.
        iRoll = RandomRange(1, 85)
        lPass = True

        ' Base threshold from tendencies. PrefPass 75 or more: 110 - (PrefPass - 74) * 6, so 80
        ' gives 74 and 90 gives 14. PrefPass 70 to 74: 110. Below 70 it comes from scoring:
        ' Scoring 60 or more gives 120 + (Scoring - Passing), so 70 and 50 give 140; 50 to 59
        ' gives 120; lower gives 115. A threshold of 85 or more beats every roll before
        ' adjustments.
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPass >= 75 Then
            iFG = 110 - (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPass - 74) * 6
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefPass >= 70 Then
            iFG = 110
        Else
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 60 Then
                iFG = 120 + (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Passing)
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 50 Then
                iFG = 120
            Else
                iFG = 115
            End If
        End If

        ' Outside DefenseSet 2, an unguarded spot sets iTransMod to iFG, which doubles the
        ' threshold at the last stage; a guarded spot with a second defender in DefenseLocation2
        ' sets it to Int(iFG * -0.25), which floors, so 110 gives -28; otherwise it stays 0.
        If mPossession.DefenseSet <> 2 Then
            If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then
                iTransMod = iFG
            Else
                If mWorking.DefenseLocation2(mWorking.BallPosition) > 0 Then
                    iTransMod = Int(iFG * -0.25)
                End If
            End If
        Else
            ' Against DefenseSet 2 there is no iTransMod; the threshold drops by a tenth at spots
            ' 12 and up and rises by 30 percent below them, so 100 becomes 90 or 130.
            If mWorking.BallPosition >= 12 Then
                iFG = Int(iFG * 0.9)
            Else
                iFG = Int(iFG * 1.3)
            End If
        End If

        ' ShootThrees 1 favours spots below 6 (times 1.1, doubled once Minutes is 0 or less) and
        ' suppresses spots 6 and up (times 0.1, zero with a minute or less left). Example: 120 at
        ' spot 8 with 5 minutes left falls to 12.
        If mWorking.BallPosition < 6 Then
            If mTeam(mWorking.Possession).ShootThrees = 1 Then
                If mWorking.Minutes <= 0 Then
                    iFG *= 2
                Else
                    iFG = Int(iFG * 1.1)
                End If
            End If
        Else
            If mTeam(mWorking.Possession).ShootThrees = 1 Then
                If mWorking.Minutes <= 1 Then
                    iFG = 0
                Else
                    iFG = Int(iFG * 0.1)
                End If
            End If
        End If

        ' TwoForOne doubles the threshold between 30 and 45 seconds into the period's last minute.
        If mWorking.Minutes = 0 And mWorking.Seconds <= 45 And mWorking.Seconds >= 30 Then
            If mTeam(mWorking.Possession).TwoForOne = 1 Then
                iFG *= 2
            End If
        End If

        ' LastShot applies when 24 seconds or less remain and the shot clock will not expire
        ' before the period does: the threshold is cut to a tenth while more than 5 seconds
        ' remain, so the team holds the ball.
        If mWorking.Minutes = 0 And mWorking.Seconds <= 24 And mWorking.ShotClock >= mWorking.Seconds Then
            If mTeam(mWorking.Possession).LastShot = 1 Then
                If mWorking.Seconds > 5 Then
                    iFG = Int(iFG * 0.1)
                End If
            End If
        End If

        ' First decision, before any matchup adjustment.
        If iRoll > iFG Then lPass = False

        ' And binds tighter than Or, so this reads (last minute with 2 seconds or less) or shot
        ' clock 2 or less. The 50 is added after the first decision, so it only raises the
        ' threshold used by the staged checks below: 80 becomes 130, above any roll, so a shot can
        ' no longer turn into a pass and a pass turns into a shot at its first stage.
        If mWorking.Minutes = 0 And mWorking.Seconds <= 2 Or mWorking.ShotClock <= 2 Then
            iFG += 50
            lReturn = True
        Else
            lReturn = lPass
        End If

        ' Defense modifier from the on-ball defender, found through the handler's DefendedBy slot
        ' in the defending five: rated 45 or less +10, 46 to 60 +5, 61 to 70 0, 71 to 85 -5, 86 to
        ' 100 -10, and above 100 it stays 0.
        If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 45 Then
            iAdjMod_Defense = 10
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 60 Then
            iAdjMod_Defense = 5
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 70 Then
            iAdjMod_Defense = 0
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 85 Then
            iAdjMod_Defense = -5
        ElseIf mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender <= 100 Then
            iAdjMod_Defense = -10
        End If

        ' Size counts only at spots 12 and up other than 14: a height gap of 4 or more, or a
        ' weight gap of 30 or more, moves the threshold 3 percent for or against the handler.
        If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Height - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Height >= 4 Then
                iAdjMod_Height = 3
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Height - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Height <= -4 Then
                iAdjMod_Height = -3
            End If

            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Weight >= 30 Then
                iAdjMod_Weight = 3
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight - mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Weight <= -30 Then
                iAdjMod_Weight = -3
            End If
        End If

        ' Shot branch: the threshold is reshaped in four stages (defense, height, weight, then
        ' iTransMod) and checked against the same roll after each; the first stage that drops it
        ' below the roll turns the shot into a pass and names the reason. Example: base 100, roll
        ' 80, defender rated 80 gives 95, 95, 95, then with a second defender 95 - 25 = 70, so
        ' PassDoubled. These names are returned as they stand.
        If lPass = True Then
            mPossession.PlayerDecision = "Shot"
            iFG = Int(iFG * ((100 + iAdjMod_Defense) / 100))
            If iRoll > iFG Then
                lPass = False
                mPossession.PlayerDecision = "PassDef"
            End If
            If lPass = True Then
                iFG = Int(iFG * ((100 + iAdjMod_Height) / 100))
                If iRoll > iFG Then
                    lPass = False
                    mPossession.PlayerDecision = "PassHt"
                End If
            End If
            If lPass = True Then
                iFG = Int(iFG * ((100 + iAdjMod_Weight) / 100))
                If iRoll > iFG Then
                    lPass = False
                    mPossession.PlayerDecision = "PassWt"
                End If
            End If
            If lPass = True Then
                iFG = iFG + iTransMod
                If iRoll > iFG Then
                    lPass = False
                    mPossession.PlayerDecision = "PassDoubled"
                End If
            End If
            If lPass = True Then
                lReturn = lPass
            Else

                lReturn = lPass
            End If
        Else
            ' Pass branch, the mirror: each stage that lifts the threshold to the roll or above
            ' turns the pass into a shot. Example: base 40, roll 70, an unguarded handler and a
            ' defender rated 61 to 70 stay at 40 through three stages, then 40 + 40 = 80 makes it
            ' a shot. The stage name is then replaced by plain Shot or Pass.
            iFG = Int(iFG * ((100 + iAdjMod_Defense) / 100))
            If iRoll <= iFG Then
                lPass = True
                mPossession.PlayerDecision = "ShotDef"
            End If
            If lPass = False Then
                iFG = Int(iFG * ((100 + iAdjMod_Height) / 100))
                If iRoll <= iFG Then
                    lPass = True
                    mPossession.PlayerDecision = "ShotHt"
                End If
            End If
            If lPass = False Then
                iFG = Int(iFG * ((100 + iAdjMod_Weight) / 100))
                If iRoll <= iFG Then
                    lPass = True
                    mPossession.PlayerDecision = "ShotWt"
                End If
            End If
            If lPass = False Then
                iFG = iFG + iTransMod
                If iRoll <= iFG Then
                    lPass = True
                    mPossession.PlayerDecision = "ShotOpen"
                End If
            End If

            If lPass = True Then
                lReturn = lPass
                mPossession.PlayerDecision = "Shot"
            Else
                lReturn = lPass
                mPossession.PlayerDecision = "Pass"
            End If
        End If

        ' True means shoot; PlayerDecision holds the detail.
        Return lReturn
    End Function

    ''' <summary>
    ''' The player who takes the outlet or the inbound pass.
    ''' </summary>
    Function GetOutlet() As Integer
        Dim iReturn As Integer
        Dim iAdjMod(5) As Integer
        Dim iPercent(5) As Integer 'net percent
        Dim iTotal As Integer
        Dim iRoll As Integer
        Dim i As Integer
        Dim lLoopx As Boolean

        lLoopx = False
        iTotal = 0
        For i = 1 To 5
            iAdjMod(i) = 0
            iPercent(i) = 0
        Next i

        ' Weights for slots 1 to 5. With IsInbounds set, a player qualifies with Passing and
        ' Handling at least 50 and Position 4 or less; otherwise Handling must be at least 60 and
        ' Position 3 or less. A qualifier's weight is Passing + Scoring, doubled for slot 1; the
        ' others stay 0.
        If mWorking.IsInbounds = True Then

            If mInGame(mWorking.Possession, 1).Rating_Passing >= 50 And mInGame(mWorking.Possession, 1).Rating_Handling >= 50 And mInGame(mWorking.Possession, 1).Position <= 4 Then
                lLoopx = True
                iAdjMod(1) = mInGame(mWorking.Possession, 1).Rating_Passing + mInGame(mWorking.Possession, 1).Rating_Scoring
                iAdjMod(1) *= 2
                iTotal += iAdjMod(1)
            End If
            If mInGame(mWorking.Possession, 2).Rating_Passing >= 50 And mInGame(mWorking.Possession, 2).Rating_Handling >= 50 And mInGame(mWorking.Possession, 2).Position <= 4 Then
                lLoopx = True
                iAdjMod(2) = mInGame(mWorking.Possession, 2).Rating_Passing + mInGame(mWorking.Possession, 2).Rating_Scoring
                iTotal += iAdjMod(2)
            End If
            If mInGame(mWorking.Possession, 3).Rating_Passing >= 50 And mInGame(mWorking.Possession, 3).Rating_Handling >= 50 And mInGame(mWorking.Possession, 3).Position <= 4 Then
                lLoopx = True
                iAdjMod(3) = mInGame(mWorking.Possession, 3).Rating_Passing + mInGame(mWorking.Possession, 3).Rating_Scoring
                iTotal += iAdjMod(3)
            End If
            If mInGame(mWorking.Possession, 4).Rating_Passing >= 50 And mInGame(mWorking.Possession, 4).Rating_Handling >= 50 And mInGame(mWorking.Possession, 4).Position <= 4 Then
                lLoopx = True
                iAdjMod(4) = mInGame(mWorking.Possession, 4).Rating_Passing + mInGame(mWorking.Possession, 4).Rating_Scoring
                iTotal += iAdjMod(4)
            End If
            If mInGame(mWorking.Possession, 5).Rating_Passing >= 50 And mInGame(mWorking.Possession, 5).Rating_Handling >= 50 And mInGame(mWorking.Possession, 5).Position <= 4 Then
                lLoopx = True
                iAdjMod(5) = mInGame(mWorking.Possession, 5).Rating_Passing + mInGame(mWorking.Possession, 5).Rating_Scoring
                iTotal += iAdjMod(5)
            End If
        Else

            If mInGame(mWorking.Possession, 1).Rating_Passing >= 50 And mInGame(mWorking.Possession, 1).Rating_Handling >= 60 And mInGame(mWorking.Possession, 1).Position <= 3 Then
                lLoopx = True
                iAdjMod(1) = mInGame(mWorking.Possession, 1).Rating_Passing + mInGame(mWorking.Possession, 1).Rating_Scoring
                iAdjMod(1) *= 2
                iTotal += iAdjMod(1)
            End If
            If mInGame(mWorking.Possession, 2).Rating_Passing >= 50 And mInGame(mWorking.Possession, 2).Rating_Handling >= 60 And mInGame(mWorking.Possession, 2).Position <= 3 Then
                lLoopx = True
                iAdjMod(2) = mInGame(mWorking.Possession, 2).Rating_Passing + mInGame(mWorking.Possession, 2).Rating_Scoring
                iTotal += iAdjMod(2)
            End If
            If mInGame(mWorking.Possession, 3).Rating_Passing >= 50 And mInGame(mWorking.Possession, 3).Rating_Handling >= 60 And mInGame(mWorking.Possession, 3).Position <= 3 Then
                lLoopx = True
                iAdjMod(3) = mInGame(mWorking.Possession, 3).Rating_Passing + mInGame(mWorking.Possession, 3).Rating_Scoring
                iTotal += iAdjMod(3)
            End If
            If mInGame(mWorking.Possession, 4).Rating_Passing >= 50 And mInGame(mWorking.Possession, 4).Rating_Handling >= 60 And mInGame(mWorking.Possession, 4).Position <= 3 Then
                lLoopx = True
                iAdjMod(4) = mInGame(mWorking.Possession, 4).Rating_Passing + mInGame(mWorking.Possession, 4).Rating_Scoring
                iTotal += iAdjMod(4)
            End If
            If mInGame(mWorking.Possession, 5).Rating_Passing >= 50 And mInGame(mWorking.Possession, 5).Rating_Handling >= 60 And mInGame(mWorking.Possession, 5).Position <= 3 Then
                lLoopx = True
                iAdjMod(5) = mInGame(mWorking.Possession, 5).Rating_Passing + mInGame(mWorking.Possession, 5).Rating_Scoring
                iTotal += iAdjMod(5)
            End If
        End If

        ' Weights become truncated percentages of their total. Example: slot 1 at 2 * (70 + 60) =
        ' 260, slot 2 at 130 and slot 4 at 110 total 500, giving 52, 26, 0, 22, 0.
        If iTotal > 0 Then
            For i = 1 To 5
                iPercent(i) = Int(iAdjMod(i) / iTotal * 100)
            Next i
        End If

        ' No qualifier at all: slot 1 takes the ball.
        If lLoopx = False Then

            iReturn = 1
        Else

            ' The roll is read against running sums: in the example above rolls up to 52 pick slot
            ' 1, 53 to 78 slot 2, and 79 to 99 slot 4. Rolls past the running sum, which
            ' truncation can leave, fall to slot 5 whether or not it qualified.
            iRoll = RandomRange(1, 99)
            If iRoll <= iPercent(1) Then
                iReturn = 1
            ElseIf iRoll > iPercent(1) And iRoll <= iPercent(1) + iPercent(2) Then
                iReturn = 2
            ElseIf iRoll > iPercent(1) + iPercent(2) And iRoll <= iPercent(1) + iPercent(2) + iPercent(3) Then
                iReturn = 3
            ElseIf iRoll > iPercent(1) + iPercent(2) + iPercent(3) And iRoll <= iPercent(1) + iPercent(2) + iPercent(3) + iPercent(4) Then
                iReturn = 4
            Else
                iReturn = 5
            End If
        End If
        Return iReturn
    End Function

    ''' <summary>
    ''' The team-mate (slot) the ball handler passes to.
    ''' </summary>
    Public Function GetPassOption() As Integer
        Dim tmpPlayer As Integer
        Dim i As Integer
        Dim a As Integer
        Dim iOdds(5) As Integer
        Dim iPerc(5) As Integer
        Dim iTotalOdds As Integer

        iTotalOdds = 0
        tmpPlayer = 0

        ' Weighted choice for sets 6 and below, negative ones included, and for sets 7 to 9 from
        ' PlayStage 4 on; earlier stages of 7 to 9 use the called player below. Any other set
        ' leaves tmpPlayer 0, which becomes a random teammate at the end.
        If mPossession.OffenseSet <= 6 Or (mPossession.OffenseSet <= 9 And mPossession.PlayStage >= 4) Then
            For i = 1 To 5
                ' The handler's weight is 0, so the weights never pick him directly.
                If mWorking.PlayerWithBall = i Then
                    iOdds(i) = 0
                ElseIf mPossession.OffenseSet = 5 Then
                    ' Set 5 weights scoring alone with a multiplier rising by band: 95 and up
                    ' times 4, 90 times 3, 85 times 2, 80 times 1, 75 times 0.95, 65 times 0.85,
                    ' below that 0.7. Example: Scoring 92 gives 276; Scoring 70 gives Int(59.5) =
                    ' 59.
                    If mInGame(mWorking.Possession, i).Rating_Scoring >= 95 Then
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring * 4)
                    ElseIf mInGame(mWorking.Possession, i).Rating_Scoring >= 90 Then
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring * 3)
                    ElseIf mInGame(mWorking.Possession, i).Rating_Scoring >= 85 Then
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring * 2)
                    ElseIf mInGame(mWorking.Possession, i).Rating_Scoring >= 80 Then
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring * 1)
                    ElseIf mInGame(mWorking.Possession, i).Rating_Scoring >= 75 Then
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring * 0.95)
                    ElseIf mInGame(mWorking.Possession, i).Rating_Scoring >= 65 Then
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring * 0.85)
                    Else
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring * 0.7)
                    End If
                ElseIf mPossession.OffenseSet = -22 Then
                    ' Set -22: a finishing bonus of Scoring above 70 and a passing factor of
                    ' Passing - (6 - Position) * 12 - 20, both floored at 0, so higher Position
                    ' numbers keep more of their passing. The player on spot 16 counts Scoring
                    ' twice. Example: Scoring 80, Passing 80, Position 5, not on spot 16: 80 + 10
                    ' * 2 + 48 = 148.
                    Dim iScoreFinishing As Integer
                    Dim iPasserFactor As Integer

                    iScoreFinishing = mInGame(mWorking.Possession, i).Rating_Scoring - 70
                    If iScoreFinishing < 0 Then iScoreFinishing = 0

                    iPasserFactor = mInGame(mWorking.Possession, i).Rating_Passing - (6 - mInGame(mWorking.Possession, i).Position) * 12 - 20
                    If iPasserFactor < 0 Then iPasserFactor = 0

                    If mWorking.OffenseLocation(16) = i Then
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring * 2 + iScoreFinishing * 2 + iPasserFactor * 1)
                    Else
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring + iScoreFinishing * 2 + iPasserFactor * 1)
                    End If
                Else
                    ' Other sets: the finishing bonus is Scoring above 75; the passing factor is
                    ' Passing above 70 for Position 1 or 2 and above 60 otherwise, both floored at
                    ' 0, then multiplied by 5, 10 or 15 as Position rises. Example: Position 5,
                    ' Scoring 70, Passing 66: 70 + 22 + 0 + 6 * 15 = 182.
                    Dim iScoreFinishing As Integer
                    Dim iPasserFactor As Integer

                    iScoreFinishing = mInGame(mWorking.Possession, i).Rating_Scoring - 75
                    If iScoreFinishing < 0 Then iScoreFinishing = 0

                    If mInGame(mWorking.Possession, i).Position <= 2 Then
                        iPasserFactor = mInGame(mWorking.Possession, i).Rating_Passing - 70
                    Else
                        iPasserFactor = mInGame(mWorking.Possession, i).Rating_Passing - 60
                    End If

                    If iPasserFactor < 0 Then iPasserFactor = 0

                    If mInGame(mWorking.Possession, i).Position <= 2 Then
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring + mInGame(mWorking.Possession, i).Rating_Passing / 3 + iScoreFinishing * 2 + iPasserFactor * 5)
                    ElseIf mInGame(mWorking.Possession, i).Position <= 4 Then
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring + mInGame(mWorking.Possession, i).Rating_Passing / 3 + iScoreFinishing * 2 + iPasserFactor * 10)
                    Else
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring + mInGame(mWorking.Possession, i).Rating_Passing / 3 + iScoreFinishing * 2 + iPasserFactor * 15)
                    End If

                    ' The player on spot 16 adds his Scoring again.
                    If mWorking.OffenseLocation(16) = i Then
                        iOdds(i) = iOdds(i) + mInGame(mWorking.Possession, i).Rating_Scoring
                    End If

                    ' Set bonuses by the spot the player stands on: set 2 times 1.1 at spots 1 to
                    ' 11 or 14, set 3 times 1.1 at spots 1 to 9, set 4 times 2.2 at spots 12 and
                    ' up except 14, set 6 times 1.1 at spots 1 to 5 or 10 and up. The factor
                    ' applies once per spot listing the player.
                    If mPossession.OffenseSet = 2 Then
                        For a = 1 To 16
                            If mWorking.OffenseLocation(a) = i And (a <= 11 Or a = 14) Then
                                iOdds(i) = Int(iOdds(i) * 1.1)
                            End If
                        Next a
                    ElseIf mPossession.OffenseSet = 3 Then
                        For a = 1 To 16
                            If mWorking.OffenseLocation(a) = i And a <= 9 Then
                                iOdds(i) = Int(iOdds(i) * 1.1)
                            End If
                        Next a
                    ElseIf mPossession.OffenseSet = 4 Then
                        For a = 1 To 16
                            If mWorking.OffenseLocation(a) = i And a >= 12 And a <> 14 Then
                                iOdds(i) = Int(iOdds(i) * 2.2)
                            End If
                        Next a
                    ElseIf mPossession.OffenseSet = 6 Then
                        For a = 1 To 16
                            If mWorking.OffenseLocation(a) = i And (a <= 5 Or a >= 10) Then
                                iOdds(i) = Int(iOdds(i) * 1.1)
                            End If
                        Next a
                    End If
                End If

                ' All weighted sets then adjust for the defense: against DefenseSet 1 a player on
                ' a spot with no defender gets times 1.25; against any other set spots 12 and up
                ' get times 0.9, spots below 6 times 1.1, and spots 6 to 11 stay unchanged.
                If mPossession.DefenseSet = 1 Then
                    For a = 1 To 16
                        If mWorking.OffenseLocation(a) = i And mWorking.DefenseLocation(a) = 0 Then
                            iOdds(i) = Int(iOdds(i) * 1.25)
                        End If
                    Next a
                Else
                    For a = 1 To 16
                        If mWorking.OffenseLocation(a) = i Then
                            If a >= 12 Then
                                iOdds(i) = Int(iOdds(i) * 0.9)
                            ElseIf a < 6 Then
                                iOdds(i) = Int(iOdds(i) * 1.1)
                            End If
                        End If
                    Next a
                End If

                iTotalOdds = iTotalOdds + iOdds(i)
            Next i

            ' Weights become truncated percentages of the total.
            For i = 1 To 5
                iPerc(i) = Int(iOdds(i) / iTotalOdds * 100)
            Next i

            Dim bLoop As Boolean
            Dim RndNum As Integer

            bLoop = False

            ' A roll from 1 to 100 is read against running sums, rolling again whenever it lands
            ' on the handler; his 0 percent means he is reached only through the Else, when he is
            ' slot 5. Example with handler 1 and percents 0, 40, 30, 20, 9: 1 to 40 picks 2, 41 to
            ' 70 picks 3, 71 to 90 picks 4 and 91 to 100 picks 5.
            Do Until bLoop = True
                RndNum = RandomRange(1, 100)
                If RndNum <= iPerc(1) Then
                    tmpPlayer = 1
                ElseIf RndNum > iPerc(1) And RndNum <= iPerc(1) + iPerc(2) Then
                    tmpPlayer = 2
                ElseIf RndNum > iPerc(1) + iPerc(2) And RndNum <= iPerc(1) + iPerc(2) + iPerc(3) Then
                    tmpPlayer = 3
                ElseIf RndNum > iPerc(1) + iPerc(2) + iPerc(3) And RndNum <= iPerc(1) + iPerc(2) + iPerc(3) + iPerc(4) Then
                    tmpPlayer = 4
                Else
                    tmpPlayer = 5
                End If

                If tmpPlayer = mWorking.PlayerWithBall Then
                    bLoop = False
                Else
                    bLoop = True
                End If
            Loop
        ElseIf mPossession.OffenseSet = 7 Then
            ' Sets 7 to 9 before stage 4 pass to the slot whose PlayerID matches the team's
            ' PlayerCalled(2); with no match tmpPlayer stays 0.
            For i = 1 To 5 'just pass to whoever the coach calls
                If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                    tmpPlayer = i
                End If
            Next i
        ElseIf mPossession.OffenseSet = 8 Then
            For i = 1 To 5 'just pass to whoever the coach calls
                If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                    tmpPlayer = i
                End If
            Next i
        ElseIf mPossession.OffenseSet = 9 Then
            For i = 1 To 5 'just pass to whoever the coach calls
                If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                    tmpPlayer = i
                End If
            Next i
        End If

        ' Fallbacks: when the pick is the handler himself, as when the called player has the ball,
        ' or nothing was picked, a uniformly random other slot from 1 to 5 is used.
        If tmpPlayer = mWorking.PlayerWithBall Then
            Dim bLoop As Boolean

            bLoop = False

            Do Until bLoop = True
                tmpPlayer = RandomRange(1, 5)

                If tmpPlayer <> mWorking.PlayerWithBall Then
                    bLoop = True
                End If
            Loop
        ElseIf tmpPlayer = 0 Then
            Dim bLoop As Boolean

            bLoop = False

            Do Until bLoop = True
                tmpPlayer = RandomRange(1, 5)

                If tmpPlayer <> mWorking.PlayerWithBall Then
                    bLoop = True
                End If
            Loop
        End If

        Return tmpPlayer
    End Function

    ''' <summary>
    ''' Credits the five on the floor of each side with the time, score and team numbers since the
    ''' last call, in the lineup combination that matches them.
    ''' </summary>
    Private Sub UpdateLineupStats()
        ' clc and cla flag each stored lineup of side 0 and side 1 during matching: "?" untested,
        ' "Y" every on-floor player checked so far is in it, "N" one was missing. cln and clna
        ' become the first empty lineup index; 501 means all 500 are in use.
        Dim clc(500) As String
        Dim cla(500) As String
        Dim cl As Integer
        Dim cln As Integer = 501
        Dim clna As Integer = 501
        ' tmp(side, 1 to 9) holds team totals of offensive rebounds, turnovers, FGA, FGM, FTA,
        ' FTM, 3PA, 3PM and defensive rebounds, in that order.
        Dim tmp(1, 9) As Integer
        ' Elapsed time below is LastTime - QSeconds; raising LastTime to QSeconds keeps that from
        ' going negative, so if QSeconds has climbed past LastTime the stretch counts as zero
        ' seconds.
        If mWorking.LastTime < mWorking.QSeconds Then mWorking.LastTime = mWorking.QSeconds

        ' Team totals over the 12-man roster: a player on the floor is counted from his live
        ' mInGameStats line and anyone else from mStats, so each player counts once and with his
        ' current numbers.
        For t = 0 To 1
            For p = 1 To 12
                Dim plinga As Boolean = False
                For l = 1 To 5
                    If mPlayers(t, p).PlayerID = mInGame(t, l).PlayerID Then
                        plinga = True
                        tmp(t, 1) += mInGameStats(t, l).ORebs
                        tmp(t, 2) += mInGameStats(t, l).Turnovers
                        tmp(t, 3) += mInGameStats(t, l).FGA
                        tmp(t, 4) += mInGameStats(t, l).FGM
                        tmp(t, 5) += mInGameStats(t, l).FTA
                        tmp(t, 6) += mInGameStats(t, l).FTM
                        tmp(t, 7) += mInGameStats(t, l).FGA3
                        tmp(t, 8) += mInGameStats(t, l).FGM3
                        tmp(t, 9) += mInGameStats(t, l).DRebs
                    End If
                Next l
                If plinga = False Then
                    tmp(t, 1) += mStats(t, p).ORebs
                    tmp(t, 2) += mStats(t, p).Turnovers
                    tmp(t, 3) += mStats(t, p).FGA
                    tmp(t, 4) += mStats(t, p).FGM
                    tmp(t, 5) += mStats(t, p).FTA
                    tmp(t, 6) += mStats(t, p).FTM
                    tmp(t, 7) += mStats(t, p).FGA3
                    tmp(t, 8) += mStats(t, p).FGM3
                    tmp(t, 9) += mStats(t, p).DRebs
                End If
            Next p
        Next t

        ' Lineup crediting is skipped when GameType is 0, 5 or 6; the score and time baselines are
        ' then left alone, but the team-total baselines at the end are still refreshed.
        If GameType <> 0 And Not GameType = 5 And Not GameType = 6 Then
            For li = 1 To 500
                clc(li) = "?"
                cla(li) = "?"
            Next
            ' Stored lineups are contiguous from index 1, so the first whose first ID is 0 marks
            ' the end; setting li to 500 stops the scan.
            For li = 1 To 500 'TM1
                If mTeam(0).LineupCombo(1, li) = 0 Then
                    cln = li
                    li = 500
                End If
            Next
            ' A stored lineup matches when each of the five on the floor appears among its five
            ' IDs, in any order; once a player is missing, the flag stays "N". Example: stored 10,
            ' 11, 12, 13, 14 matches a floor of 14, 12, 10, 11, 13.
            For li = 1 To cln - 1

                For p = 1 To 5
                    If clc(li) = "?" Or clc(li) = "Y" Then
                        Dim nln As Boolean = False
                        For l = 1 To 5
                            If mInGame(0, p).PlayerID = mTeam(0).LineupCombo(l, li) Then nln = True
                        Next l
                        If nln Then
                            clc(li) = "Y"
                        Else
                            clc(li) = "N"
                        End If
                    End If
                Next p
            Next
            Dim lnc As Boolean = False 'Lineup Change
            Dim llf As Integer = 0
            ' llf keeps the last matching index, because the loop does not stop at the first.
            For li = 1 To cln - 1
                If clc(li) = "Y" Then
                    lnc = True
                    llf = li
                End If
            Next
            ' No match and room left: the current five are stored at the first empty index and
            ' credited there; with the table full and no match, nothing is credited. Column 1 is
            ' set to 1 rather than counted; column 2 gets elapsed time; 3 and 4 own and opposing
            ' points since the last call; 5 to 12 and 21 this side's stat deltas; 13 to 20 and 22
            ' the opponent's, all measured from the LastTm baselines.
            If lnc = False And cln <= 500 Then
                For l = 1 To 5
                    mTeam(0).LineupCombo(l, cln) = mInGame(0, l).PlayerID
                Next l
                mTeam(0).LineupStat(1, cln) = 1
                mTeam(0).LineupStat(2, cln) += mWorking.LastTime - mWorking.QSeconds
                mTeam(0).LineupStat(3, cln) += mWorking.ScoreHome - mWorking.LastHome
                mTeam(0).LineupStat(4, cln) += mWorking.ScoreAway - mWorking.LastAway
                mTeam(0).LineupStat(5, cln) += tmp(0, 1) - mTeam(0).LastTmOrb
                mTeam(0).LineupStat(6, cln) += tmp(0, 2) - mTeam(0).LastTmTo
                mTeam(0).LineupStat(7, cln) += tmp(0, 3) - mTeam(0).LastTmFGA
                mTeam(0).LineupStat(8, cln) += tmp(0, 4) - mTeam(0).LastTmFGM
                mTeam(0).LineupStat(9, cln) += tmp(0, 5) - mTeam(0).LastTmFTA
                mTeam(0).LineupStat(10, cln) += tmp(0, 6) - mTeam(0).LastTmFTM
                mTeam(0).LineupStat(11, cln) += tmp(0, 7) - mTeam(0).LastTm3PA
                mTeam(0).LineupStat(12, cln) += tmp(0, 8) - mTeam(0).LastTm3PM
                mTeam(0).LineupStat(21, cln) += tmp(0, 9) - mTeam(0).LastTmDrb
                mTeam(0).LineupStat(13, cln) += tmp(1, 1) - mTeam(1).LastTmOrb
                mTeam(0).LineupStat(14, cln) += tmp(1, 2) - mTeam(1).LastTmTo
                mTeam(0).LineupStat(15, cln) += tmp(1, 3) - mTeam(1).LastTmFGA
                mTeam(0).LineupStat(16, cln) += tmp(1, 4) - mTeam(1).LastTmFGM
                mTeam(0).LineupStat(17, cln) += tmp(1, 5) - mTeam(1).LastTmFTA
                mTeam(0).LineupStat(18, cln) += tmp(1, 6) - mTeam(1).LastTmFTM
                mTeam(0).LineupStat(19, cln) += tmp(1, 7) - mTeam(1).LastTm3PA
                mTeam(0).LineupStat(20, cln) += tmp(1, 8) - mTeam(1).LastTm3PM
                mTeam(0).LineupStat(22, cln) += tmp(1, 9) - mTeam(1).LastTmDrb
            ElseIf lnc Then
                ' A match accumulates into the existing row, using the same columns.
                mTeam(0).LineupStat(1, llf) = 1
                mTeam(0).LineupStat(2, llf) += mWorking.LastTime - mWorking.QSeconds
                mTeam(0).LineupStat(3, llf) += mWorking.ScoreHome - mWorking.LastHome
                mTeam(0).LineupStat(4, llf) += mWorking.ScoreAway - mWorking.LastAway
                mTeam(0).LineupStat(5, llf) += tmp(0, 1) - mTeam(0).LastTmOrb
                mTeam(0).LineupStat(6, llf) += tmp(0, 2) - mTeam(0).LastTmTo
                mTeam(0).LineupStat(7, llf) += tmp(0, 3) - mTeam(0).LastTmFGA
                mTeam(0).LineupStat(8, llf) += tmp(0, 4) - mTeam(0).LastTmFGM
                mTeam(0).LineupStat(9, llf) += tmp(0, 5) - mTeam(0).LastTmFTA
                mTeam(0).LineupStat(10, llf) += tmp(0, 6) - mTeam(0).LastTmFTM
                mTeam(0).LineupStat(11, llf) += tmp(0, 7) - mTeam(0).LastTm3PA
                mTeam(0).LineupStat(12, llf) += tmp(0, 8) - mTeam(0).LastTm3PM
                mTeam(0).LineupStat(21, llf) += tmp(0, 9) - mTeam(0).LastTmDrb
                mTeam(0).LineupStat(13, llf) += tmp(1, 1) - mTeam(1).LastTmOrb
                mTeam(0).LineupStat(14, llf) += tmp(1, 2) - mTeam(1).LastTmTo
                mTeam(0).LineupStat(15, llf) += tmp(1, 3) - mTeam(1).LastTmFGA
                mTeam(0).LineupStat(16, llf) += tmp(1, 4) - mTeam(1).LastTmFGM
                mTeam(0).LineupStat(17, llf) += tmp(1, 5) - mTeam(1).LastTmFTA
                mTeam(0).LineupStat(18, llf) += tmp(1, 6) - mTeam(1).LastTmFTM
                mTeam(0).LineupStat(19, llf) += tmp(1, 7) - mTeam(1).LastTm3PA
                mTeam(0).LineupStat(20, llf) += tmp(1, 8) - mTeam(1).LastTm3PM
                mTeam(0).LineupStat(22, llf) += tmp(1, 9) - mTeam(1).LastTmDrb
            End If

            ' Same steps for side 1, with the score columns swapped so column 3 is always the
            ' side's own points.
            For li = 1 To 500 'TM1
                If mTeam(1).LineupCombo(1, li) = 0 Then
                    clna = li
                    li = 500
                End If
            Next
            For li = 1 To clna - 1

                For p = 1 To 5
                    If cla(li) = "?" Or cla(li) = "Y" Then
                        Dim nln As Boolean = False
                        For l = 1 To 5
                            If mInGame(1, p).PlayerID = mTeam(1).LineupCombo(l, li) Then nln = True
                        Next l
                        If nln Then
                            cla(li) = "Y"
                        Else
                            cla(li) = "N"
                        End If
                    End If
                Next p
            Next
            lnc = False 'Lineup Change
            llf = 0
            For li = 1 To clna - 1
                If cla(li) = "Y" Then
                    lnc = True
                    llf = li
                End If
            Next
            If lnc = False And clna <= 500 Then
                For l = 1 To 5
                    mTeam(1).LineupCombo(l, clna) = mInGame(1, l).PlayerID
                Next l
                mTeam(1).LineupStat(1, clna) = 1
                mTeam(1).LineupStat(2, clna) += mWorking.LastTime - mWorking.QSeconds
                mTeam(1).LineupStat(3, clna) += mWorking.ScoreAway - mWorking.LastAway
                mTeam(1).LineupStat(4, clna) += mWorking.ScoreHome - mWorking.LastHome
                mTeam(1).LineupStat(5, clna) += tmp(1, 1) - mTeam(1).LastTmOrb
                mTeam(1).LineupStat(6, clna) += tmp(1, 2) - mTeam(1).LastTmTo
                mTeam(1).LineupStat(7, clna) += tmp(1, 3) - mTeam(1).LastTmFGA
                mTeam(1).LineupStat(8, clna) += tmp(1, 4) - mTeam(1).LastTmFGM
                mTeam(1).LineupStat(9, clna) += tmp(1, 5) - mTeam(1).LastTmFTA
                mTeam(1).LineupStat(10, clna) += tmp(1, 6) - mTeam(1).LastTmFTM
                mTeam(1).LineupStat(11, clna) += tmp(1, 7) - mTeam(1).LastTm3PA
                mTeam(1).LineupStat(12, clna) += tmp(1, 8) - mTeam(1).LastTm3PM
                mTeam(1).LineupStat(21, clna) += tmp(1, 9) - mTeam(1).LastTmDrb
                mTeam(1).LineupStat(13, clna) += tmp(0, 1) - mTeam(0).LastTmOrb
                mTeam(1).LineupStat(14, clna) += tmp(0, 2) - mTeam(0).LastTmTo
                mTeam(1).LineupStat(15, clna) += tmp(0, 3) - mTeam(0).LastTmFGA
                mTeam(1).LineupStat(16, clna) += tmp(0, 4) - mTeam(0).LastTmFGM
                mTeam(1).LineupStat(17, clna) += tmp(0, 5) - mTeam(0).LastTmFTA
                mTeam(1).LineupStat(18, clna) += tmp(0, 6) - mTeam(0).LastTmFTM
                mTeam(1).LineupStat(19, clna) += tmp(0, 7) - mTeam(0).LastTm3PA
                mTeam(1).LineupStat(20, clna) += tmp(0, 8) - mTeam(0).LastTm3PM
                mTeam(1).LineupStat(22, clna) += tmp(0, 9) - mTeam(0).LastTmDrb
            ElseIf lnc Then
                mTeam(1).LineupStat(1, llf) = 1
                mTeam(1).LineupStat(2, llf) += mWorking.LastTime - mWorking.QSeconds
                mTeam(1).LineupStat(3, llf) += mWorking.ScoreAway - mWorking.LastAway
                mTeam(1).LineupStat(4, llf) += mWorking.ScoreHome - mWorking.LastHome
                mTeam(1).LineupStat(5, llf) += tmp(1, 1) - mTeam(1).LastTmOrb
                mTeam(1).LineupStat(6, llf) += tmp(1, 2) - mTeam(1).LastTmTo
                mTeam(1).LineupStat(7, llf) += tmp(1, 3) - mTeam(1).LastTmFGA
                mTeam(1).LineupStat(8, llf) += tmp(1, 4) - mTeam(1).LastTmFGM
                mTeam(1).LineupStat(9, llf) += tmp(1, 5) - mTeam(1).LastTmFTA
                mTeam(1).LineupStat(10, llf) += tmp(1, 6) - mTeam(1).LastTmFTM
                mTeam(1).LineupStat(11, llf) += tmp(1, 7) - mTeam(1).LastTm3PA
                mTeam(1).LineupStat(12, llf) += tmp(1, 8) - mTeam(1).LastTm3PM
                mTeam(1).LineupStat(21, llf) += tmp(1, 9) - mTeam(1).LastTmDrb
                mTeam(1).LineupStat(13, llf) += tmp(0, 1) - mTeam(0).LastTmOrb
                mTeam(1).LineupStat(14, llf) += tmp(0, 2) - mTeam(0).LastTmTo
                mTeam(1).LineupStat(15, llf) += tmp(0, 3) - mTeam(0).LastTmFGA
                mTeam(1).LineupStat(16, llf) += tmp(0, 4) - mTeam(0).LastTmFGM
                mTeam(1).LineupStat(17, llf) += tmp(0, 5) - mTeam(0).LastTmFTA
                mTeam(1).LineupStat(18, llf) += tmp(0, 6) - mTeam(0).LastTmFTM
                mTeam(1).LineupStat(19, llf) += tmp(0, 7) - mTeam(0).LastTm3PA
                mTeam(1).LineupStat(20, llf) += tmp(0, 8) - mTeam(0).LastTm3PM
                mTeam(1).LineupStat(22, llf) += tmp(0, 9) - mTeam(0).LastTmDrb
            End If

            ' New baselines after crediting, so the next call measures only what happens from here
            ' on.
            mWorking.LastHome = mWorking.ScoreHome
            mWorking.LastAway = mWorking.ScoreAway
            mWorking.LastTime = mWorking.QSeconds
        End If

        ' Team totals become the baselines for the next call's deltas, whatever the GameType.
        For t = 0 To 1
            mTeam(t).LastTmOrb = tmp(t, 1)
            mTeam(t).LastTmTo = tmp(t, 2)
            mTeam(t).LastTmFGA = tmp(t, 3)
            mTeam(t).LastTmFGM = tmp(t, 4)
            mTeam(t).LastTmFTA = tmp(t, 5)
            mTeam(t).LastTmFTM = tmp(t, 6)
            mTeam(t).LastTm3PA = tmp(t, 7)
            mTeam(t).LastTm3PM = tmp(t, 8)
            mTeam(t).LastTmDrb = tmp(t, 9)
        Next
    End Sub

    ''' <summary>
    ''' Points in the paint, second-chance points, biggest lead, lead changes and ties after a basket.
    ''' </summary>
    Private Sub UpdateExtraTeamStats(ByRef intPts As Integer)
        ' Expects the score already raised by intPts, as FastBreakShot does before calling. Only a
        ' 2-point basket from spot 12 or higher counts as paint points; intPts is ByRef but never
        ' changed.
        If (mWorking.BallPosition >= 12 And intPts = 2) Then
            mTeam(mWorking.Possession).PointsInPaint = mTeam(mWorking.Possession).PointsInPaint + intPts
        End If
        If (mPossession.SecondChance = True) Then
            mTeam(mWorking.Possession).SecondChancePoints = mTeam(mWorking.Possession).SecondChancePoints + intPts
        End If
        ' Only the scoring side is checked. Its biggest lead grows when the new margin exceeds it,
        ' and a lead change counts when it was not ahead before this basket. Example: home trails
        ' 50-51 and scores 2; 52 - 2 = 50 is not above 51, so it counts. A basket from a 50-50 tie
        ' counts as a lead change too.
        If (mWorking.Possession = 0) Then
            If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                If (mWorking.ScoreHome - mWorking.ScoreAway > mTeam(0).BiggestLead) Then
                    mTeam(0).BiggestLead = mWorking.ScoreHome - mWorking.ScoreAway
                End If
                If (mWorking.ScoreHome - intPts <= mWorking.ScoreAway) Then
                    mWorking.LeadChanges = mWorking.LeadChanges + 1
                End If
            End If
        Else
            If (mWorking.ScoreAway > mWorking.ScoreHome) Then
                If (mWorking.ScoreAway - mWorking.ScoreHome > mTeam(1).BiggestLead) Then
                    mTeam(1).BiggestLead = mWorking.ScoreAway - mWorking.ScoreHome
                End If
                If (mWorking.ScoreAway - intPts <= mWorking.ScoreHome) Then
                    mWorking.LeadChanges = mWorking.LeadChanges + 1
                End If
            End If
        End If

        ' Any tie after the basket adds one, whatever the previous score.
        If (mWorking.ScoreHome = mWorking.ScoreAway) Then
            mWorking.Ties = mWorking.Ties + 1
        End If
    End Sub

    ''' <summary>
    ''' Lays out a fast break: the ball carrier at the rim with intBack back to stop him.
    ''' </summary>
    Private Sub FastBreak()
        Dim lSteels(5) As Integer
        Dim lOpps(5) As Integer
        Dim intCount As Integer
        Dim intCount2 As Integer
        Dim intNumberOfPlayers As Integer

        Dim bPlayers(5) As Boolean
        mWorking.PotentialAssistBy = 0

        ' intBack, the defender back to stop the ball: against DefenseSet 2 or below it is the
        ' value on the lowest occupied offensive spot; otherwise it is the last defending slot
        ' whose DefendedBy is the ball carrier. With none found it defaults to slot 1.
        If mPossession.DefenseSet <= 2 Then
            intBack = 0
            For intCount = 1 To 16
                If mWorking.OffenseLocation(intCount) > 0 AndAlso intBack = 0 Then
                    intBack = mWorking.OffenseLocation(intCount)
                End If
            Next intCount
        Else
            intBack = 0
            For intCount = 1 To 5
                If mInGame(mWorking.Defenders, intCount).DefendedBy = mWorking.PlayerWithBall Then
                    intBack = intCount
                End If
            Next intCount
        End If
        If intBack = 0 Then
            intBack = 1
        End If
        For intCount = 1 To 4
            lSteels(intCount) = 0
            lOpps(intCount) = 0
        Next intCount
        For intCount = 1 To 5
            bPlayers(intCount) = False
        Next intCount

        ' The outer loop only chooses which list each pass fills, by comparing the index with
        ' Defenders. When they are equal, occupied offensive spots 1 to 15 other than intBack go
        ' to lOpps; on the other pass, defensive spots 1 to 15 other than the ball carrier go to
        ' lSteels, each player once through bPlayers. lOpps is not deduplicated.
        For intCount = 0 To 1
            intNumberOfPlayers = 0
            For intCount2 = 1 To 15
                If mWorking.Defenders = intCount Then
                    If mWorking.OffenseLocation(intCount2) > 0 And mWorking.OffenseLocation(intCount2) <> intBack Then
                        intNumberOfPlayers = intNumberOfPlayers + 1
                        lOpps(intNumberOfPlayers) = mWorking.OffenseLocation(intCount2)
                    End If
                Else
                    If mWorking.DefenseLocation(intCount2) > 0 And mWorking.DefenseLocation(intCount2) <> mWorking.PlayerWithBall Then
                        If bPlayers(mWorking.DefenseLocation(intCount2)) = False Then
                            bPlayers(mWorking.DefenseLocation(intCount2)) = True
                            intNumberOfPlayers = intNumberOfPlayers + 1
                            lSteels(intNumberOfPlayers) = mWorking.DefenseLocation(intCount2)
                        End If
                    End If
                End If
            Next intCount2
        Next intCount

        ' All three spot arrays are wiped and rebuilt: the carrier on spot 16 with intBack
        ' defending it, lSteels on offensive spots 15, 6, 11 and 1, and lOpps on the matching
        ' defensive spots. The players gathered from DefenseLocation thus make up the new
        ' offensive layout. Unfilled entries stay 0, leaving that spot empty.
        For intCount = 1 To 16
            mWorking.OffenseLocation(intCount) = 0
            mWorking.DefenseLocation(intCount) = 0
            mWorking.DefenseLocation2(intCount) = 0
        Next intCount

        mWorking.BallPosition = 16
        mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
        mWorking.DefenseLocation(16) = intBack
        mWorking.OffenseLocation(15) = lSteels(1)
        mWorking.OffenseLocation(6) = lSteels(2)
        mWorking.OffenseLocation(11) = lSteels(3)
        mWorking.OffenseLocation(1) = lSteels(4)
        mWorking.DefenseLocation(15) = lOpps(1)
        mWorking.DefenseLocation(6) = lOpps(2)
        mWorking.DefenseLocation(11) = lOpps(3)
        mWorking.DefenseLocation(1) = lOpps(4)

        ' FastBreakShot is the next step.
        mPossession.PlayFlag = "FastBreakShot"
    End Sub

    ''' <summary>
    ''' The shot at the end of a fast break: an offensive foul, a foul (and one), a make, a miss or a
    ''' block.
    ''' </summary>
    Private Sub FastBreakShot()
        Dim intRoll As Integer
        Dim sResult As String

        Dim tmpAdd As Integer
        Dim iTime As Integer

        Dim intBlockChance As Integer
        Dim iTeam As Integer

        tmpAdd = 3

        ' The seconds come from GetTimeOffClock(3, 5).
        iTime = GetTimeOffClock(tmpAdd, 5)

        Call TakeTimeOff(iTime)

        ' The offensive-foul check runs on rolls of 5 to 10 out of 1 to 10, or always when intBack
        ' is above 1; with intBack 1, also the default, lower rolls skip it.
        If (RandomRange(1, 10) >= 5 Or intBack > 1) Then
            mWorking.FoulOnPlay = CheckForOffFoul()
        Else
            mWorking.FoulOnPlay = False
        End If

        Dim iHold As Integer
        iHold = 0

        ' Offensive foul: TurnoverBall, with FoulOnPlay already true, takes its charge path, and
        ' it runs before NewPossession swaps the sides.
        If mWorking.FoulOnPlay = True Then
            Call TurnoverBall()
            Call NewPossession()
            Call CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            Exit Sub
        Else
            intRoll = RandomRange(1, 100)
            ' Defensive foul when the roll is at or below the carrier's Rating_DrawFoul, so 12
            ' draws on rolls 1 to 12, and only while intBack has fewer than 5 fouls.
            If intRoll <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_DrawFoul And mInGameStats(mWorking.Defenders, intBack).Fouls < 5 Then
                mWorking.FoulOnPlay = True
                Call ResetShotClock(True)
                mWorking.IsDeadball = True
                mWorking.IsInbounds = False
                mWorking.IsTimeout = False
                mWorking.IsNewPossession = True
                mPossession.NewPlayStarted = True
                mInGameStats(mWorking.Defenders, intBack).Fouls = mInGameStats(mWorking.Defenders, intBack).Fouls + 1

                ' Team fouls of the defending side: inside a period's last two minutes a count
                ' below 4 jumps to 4, and the count is capped at 5, which puts the fouled side in
                ' the bonus and records the shooter. Example: a first foul with 1:30 left goes
                ' straight to 4. The free throws at the end are awarded for any foul here, bonus
                ' or not.
                If mWorking.Defenders = 0 Then
                    mWorking.TeamFoulsHome = mWorking.TeamFoulsHome + 1
                    If mWorking.Minutes < 2 And mWorking.TeamFoulsHome < 4 Then mWorking.TeamFoulsHome = 4
                    If mWorking.TeamFoulsHome > 5 Then mWorking.TeamFoulsHome = 5
                    If mWorking.TeamFoulsHome >= 5 Then
                        mWorking.BonusAway = True
                        ShootingPlayer = mWorking.PlayerWithBall
                        ShootingTeam = mWorking.Possession
                    End If
                Else
                    mWorking.TeamFoulsAway = mWorking.TeamFoulsAway + 1
                    If mWorking.Minutes < 2 And mWorking.TeamFoulsAway < 4 Then mWorking.TeamFoulsAway = 4
                    If mWorking.TeamFoulsAway > 5 Then mWorking.TeamFoulsAway = 5
                    If mWorking.TeamFoulsAway >= 5 Then
                        mWorking.BonusHome = True
                        ShootingPlayer = mWorking.PlayerWithBall
                        ShootingTeam = mWorking.Possession
                    End If
                End If
                ' And one: on rolls of 25 or less the basket counts with full credit, two points,
                ' fast-break points and the extra team stats; otherwise only the attempt is
                ' counted.
                intRoll = RandomRange(1, 100)
                If intRoll <= 25 Then 'they make it anyway
                    mWorking.BasketScored = True
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 2
                    If mWorking.Possession = 0 Then
                        mWorking.ScoreHome = mWorking.ScoreHome + 2
                    Else
                        mWorking.ScoreAway = mWorking.ScoreAway + 2
                    End If
                    mTeam(mWorking.Possession).FastBreakPoints = mTeam(mWorking.Possession).FastBreakPoints + 2
                    iTeam = 2

                    Call UpdateExtraTeamStats(iTeam)

                    sResult = "FBMake"
                    iHold = 2
                Else
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                    mWorking.BasketScored = False
                    mWorking.IsInbounds = False
                    sResult = "FBMiss"
                End If
            Else
                mWorking.FoulOnPlay = False
                intRoll = RandomRange(1, 100)
                ' Block chance from intBack's Rating_Block: Int((Rating_Block - 25) * 0.1), so 75
                ' gives 5 and ratings of 34 or less give 0 or less, which no roll reaches. A block
                ' moves intRoll to 500, past every make and miss band.
                intBlockChance = Int((mInGame(mWorking.Defenders, intBack).Rating_Block - 25) * 0.1)
                If RandomRange(1, 100) <= intBlockChance Then
                    intRoll = 500
                End If

                ' Unblocked: rolls 1 to 95 make, 96 to 100 miss.
                If intRoll <= 95 Then 'ball is falling

                    mWorking.BasketScored = True
                    mWorking.IsInbounds = False

                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) + 1

                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 2
                    If mWorking.Possession = 0 Then
                        mWorking.ScoreHome = mWorking.ScoreHome + 2
                    Else
                        mWorking.ScoreAway = mWorking.ScoreAway + 2
                    End If

                    mTeam(mWorking.Possession).FastBreakPoints = mTeam(mWorking.Possession).FastBreakPoints + 2

                    iTeam = 2
                    Call UpdateExtraTeamStats(iTeam)
                    sResult = "FBMake"
                    iHold = 2
                ElseIf intRoll <= 100 Then 'ball is rimming around
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                    mWorking.BasketScored = False
                    mWorking.IsInbounds = True
                    sResult = "FBMiss"
                Else 'ball is blocked
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                    mInGameStats(mWorking.Defenders, intBack).Blocks = mInGameStats(mWorking.Defenders, intBack).Blocks + 1
                    mWorking.BasketScored = False
                    mWorking.IsInbounds = True
                    ' intDefender is set to the blocker for code that runs after this step.
                    intDefender = intBack
                    sResult = "Blocked"
                End If
            End If
        End If

        ' A passer stored by PassStealFastBreak gets the assist on a make, and the result name
        ' gains wPass for the display; a block keeps its own name.
        If mWorking.PotentialAssistBy > 0 Then
            If mWorking.BasketScored Then
                mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists + 1
            End If
            If sResult = "FBMiss" Then
                sResult = "FBMisswPass"
            ElseIf sResult = "FBMake" Then
                sResult = "FBMakewPass"
            End If
        End If

        If mWorking.BasketScored = True Then
            If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 10 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 11 Then
                If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists >= 10 And ((mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs) >= 10) Then
                End If
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 20 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 21 Then
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 30 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 31 Then
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 40 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 41 Then
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 50 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 51 Then
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 60 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 61 Then
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 70 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 71 Then
            ElseIf mWorking.PotentialAssistBy > 0 Then
                If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 10 Then
                    If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists >= 10 And ((mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).DRebs + mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).ORebs) >= 10) Then
                    End If
                ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 15 Then
                ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 20 Then
                End If
            End If
        End If

        ' Shown only once the result name and the assist are settled.
        Call DisplayPBP(sResult)

        Dim intCount As Integer
        Dim intCount2 As Integer
        ' iHold is 2 only on a make. The scoring side's five gain 2 in OnFloor and the other five
        ' lose 2, and off-floor roster players gain or lose the same in OffFloor. This runs before
        ' NewPossession below, while Possession still names the scorer.
        If iHold > 0 Then
            For intCount = 1 To 5
                mInGameStats(mWorking.Possession, intCount).OnFloor = mInGameStats(mWorking.Possession, intCount).OnFloor + iHold
                mInGameStats(mWorking.Defenders, intCount).OnFloor = mInGameStats(mWorking.Defenders, intCount).OnFloor - iHold
            Next intCount

            For intCount = 1 To 12
                Dim bOnFloor As Boolean
                bOnFloor = False
                For intCount2 = 1 To 5
                    If mPlayers(mWorking.Possession, intCount).PlayerID = mInGame(mWorking.Possession, intCount2).PlayerID Then
                        bOnFloor = True
                    End If
                Next intCount2
                If bOnFloor = False Then mStats(mWorking.Possession, intCount).OffFloor = mStats(mWorking.Possession, intCount).OffFloor + iHold

                bOnFloor = False
                For intCount2 = 1 To 5
                    If mPlayers(mWorking.Defenders, intCount).PlayerID = mInGame(mWorking.Defenders, intCount2).PlayerID Then
                        bOnFloor = True
                    End If
                Next intCount2
                If bOnFloor = False Then mStats(mWorking.Defenders, intCount).OffFloor = mStats(mWorking.Defenders, intCount).OffFloor - iHold
            Next intCount
        End If

        ' Routing: a miss or block without a foul goes to the rebound; a foul records the shooter
        ' so CheckForSubs keeps him on the floor, then gives one shot after a make or two after a
        ' miss; an unfouled make hands the ball to the other side.
        If mWorking.BasketScored = False And mWorking.FoulOnPlay = False Then
            mPossession.PlayFlag = "ReboundBall"
        ElseIf mWorking.FoulOnPlay = True Then
            ShootingPlayer = mWorking.PlayerWithBall
            ShootingTeam = mWorking.Possession

            Call CheckForSubs()

            If mWorking.BasketScored = True Then
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 1
                mPossession.PlayFlag = "ShootFreeThrow"
            Else
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
            End If
        Else
            mPossession.PlayResult = "2 Points"
            Call NewPossession()
            mPossession.PlayFlag = "ContinuePossession"
        End If
    End Sub

    ''' <summary>
    ''' A fast break after a stolen pass, usually with one pass ahead.
    ''' </summary>
    Private Sub PassStealFastBreak()
        Dim lSteels(4) As Integer
        Dim lOpps(4) As Integer
        Dim intCount As Integer
        Dim intCount2 As Integer
        Dim intNumberOfPlayers As Integer

        Dim bPlayers(5) As Boolean

        mWorking.PotentialAssistBy = 0
        ' intBack is the value on the lowest occupied offensive spot, defaulting to 1; unlike
        ' FastBreak there is no DefenseSet case. BallPosition and the next step are set before the
        ' rebuild below.
        intBack = 0
        For intCount = 1 To 16
            If mWorking.OffenseLocation(intCount) > 0 AndAlso intBack = 0 Then
                intBack = mWorking.OffenseLocation(intCount)
            End If
        Next intCount
        If intBack = 0 Then
            intBack = 1
        End If
        mWorking.BallPosition = 16
        mPossession.PlayFlag = "FastBreakShot"
        Dim iRoll As Integer
        ' Rolls below 85 add a pass ahead to a random other slot: the current carrier becomes the
        ' potential assister for FastBreakShot and the receiver gets a touch. Otherwise the
        ' carrier goes alone with no assister.
        iRoll = RandomRange(1, 100)
        Dim iNewPlayer As Integer
        If iRoll < 85 Then
            Dim bOK As Boolean
            bOK = False
            Do Until bOK = True
                iNewPlayer = RandomRange(1, 5)
                If iNewPlayer <> mWorking.PlayerWithBall Then
                    bOK = True
                End If
            Loop

            mWorking.PotentialAssistBy = mWorking.PlayerWithBall
            mWorking.PlayerWithBall = iNewPlayer

            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
        End If

        For intCount = 1 To 4
            lSteels(intCount) = 0
            lOpps(intCount) = 0
        Next intCount

        ' Gathers as in FastBreak, but bPlayers is cleared for each pass so both lists are
        ' deduplicated, and the carrier excluded from lSteels is the one after any pass ahead.
        For intCount = 0 To 1
            For intCount2 = 1 To 5
                bPlayers(intCount2) = False
            Next intCount2

            intNumberOfPlayers = 0
            For intCount2 = 1 To 15
                If mWorking.Defenders = intCount Then
                    If mWorking.OffenseLocation(intCount2) > 0 And mWorking.OffenseLocation(intCount2) <> intBack Then
                        If bPlayers(mWorking.OffenseLocation(intCount2)) = False Then
                            bPlayers(mWorking.OffenseLocation(intCount2)) = True
                            intNumberOfPlayers = intNumberOfPlayers + 1
                            lOpps(intNumberOfPlayers) = mWorking.OffenseLocation(intCount2)
                        End If
                    End If
                Else
                    If mWorking.DefenseLocation(intCount2) > 0 And mWorking.DefenseLocation(intCount2) <> mWorking.PlayerWithBall Then
                        If bPlayers(mWorking.DefenseLocation(intCount2)) = False Then
                            bPlayers(mWorking.DefenseLocation(intCount2)) = True
                            intNumberOfPlayers = intNumberOfPlayers + 1
                            lSteels(intNumberOfPlayers) = mWorking.DefenseLocation(intCount2)
                        End If
                    End If
                End If
            Next intCount2
        Next intCount

        ' Rebuilds the spots the same way FastBreak does.
        For intCount = 1 To 16
            mWorking.OffenseLocation(intCount) = 0
            mWorking.DefenseLocation(intCount) = 0
            mWorking.DefenseLocation2(intCount) = 0
        Next intCount

        mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
        mWorking.DefenseLocation(16) = intBack
        mWorking.OffenseLocation(15) = lSteels(1)
        mWorking.OffenseLocation(6) = lSteels(2)
        mWorking.OffenseLocation(11) = lSteels(3)
        mWorking.OffenseLocation(1) = lSteels(4)
        mWorking.DefenseLocation(15) = lOpps(1)
        mWorking.DefenseLocation(6) = lOpps(2)
        mWorking.DefenseLocation(11) = lOpps(3)
        mWorking.DefenseLocation(1) = lOpps(4)
    End Sub

#End Region

End Class
