' Resolves a missed shot or free throw into a rebound for the game simulation, working on shared
' state held in mWorking, mPossession, mInGame, mInGameStats and mCoach. ReboundBall first moves
' eligible players toward rebounding spots. It then scores each player's chance from his rating
' and his spot relative to the ball, and tilts those weights by the coaches' crash settings. A
' team and then a player are drawn with weighted random rolls. After that it either records the
' rebound and hands off through PlayFlag, NewPossession and MoveLoop, or turns the play into a
' team rebound with an out-of-bounds restart. sShotResult is read to treat blocked shots
' differently, and bPutback marks an offensive rebound that became an immediate shot.
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ElectricUI.ICustomPageBackground


    ''' <summary>
    ''' Result label of the shot being rebounded. Only "Block" and "Block2" change behaviour here:
    ''' both alter shot-clock handling, and "Block" alone suppresses the rebound popup.
    ''' </summary>
    Dim sShotResult As String
    ''' <summary>
    ''' Set True only when an offensive rebound is turned straight into a shot. It is cleared at
    ''' every recorded rebound and left untouched by team rebounds.
    ''' </summary>
    Dim bPutback As Boolean

#Region "Rebounding"
    ''' <summary>
    ''' Decides who gets a missed ball and what happens next. mWorking.Possession (0 home, 1 away)
    ''' decides which team's weights count as offensive, and mWorking.Defenders indexes the
    ''' defenders' ratings in mInGame. Location arrays are indexed by court spot 1 to 16 and hold a
    ''' player slot 1 to 5, or 0 when the spot is empty.
    ''' </summary>
    Private Sub ReboundBall()
        Dim b As Integer
        Dim i As Integer
        Dim j As Integer
        Dim o As Integer
        ' Rebound weights per player slot 1 to 5; index 0 is unused. sRebWeight always holds team
        ' 0 (home) and dRebWeight team 1 (away), because the possession branch below swaps which
        ' loop writes which array.
        Dim sRebWeight(5) As Integer
        Dim dRebWeight(5) As Integer
        Dim tHomeWeight As Integer
        Dim tAwayWeight As Integer
        Dim tTotalWeight As Integer
        Dim tRoll As Integer
        Dim tTeam As String
        Dim tRC As String
        Dim sReason As String
        Dim Offset As Integer
        Dim Seconds As Integer
        Dim bPlayTurnover As Boolean
        Dim bPlayPossChange As Boolean

        tHomeWeight = 0
        tAwayWeight = 0
        j = 0
        ' A miss means no basket and no pending assist, so both are cleared before anything else
        ' reads them.
        mWorking.BasketScored = False
        mWorking.PotentialAssistBy = 0
        tTeam = ""
        tRC = ""
        bPlayPossChange = False
        sReason = ""

        'Sort our initial players into rebounding position
        For b = 1 To 5
            ' Weights are reset here. A player who fails the eligibility checks, or who is found
            ' at no spot, ends with zero weight and can never be drawn.
            sRebWeight(b) = 0
            dRebWeight(b) = 0
            'Defense
            If mInGame(mWorking.Defenders, b).Rating_DReb < (mInGame(mWorking.Defenders, b).Position * 5) + 60 Then
                'Can't rebound
            Else
                ' Moves an eligible defender toward the basket into an empty spot using a fixed
                ' map: 1→14, 2→6, 3→7, 4→8, 5→9, 6→10, 7→11, 8→12, 9→13, and 10 and 11→15. The
                ' scan keeps ascending after a move, so a player can chain several steps in one
                ' pass: from 2, with 6, 10 and 15 empty, he goes 2→6→10→15. An occupied target
                ' leaves him in place. Eligibility needs Rating_DReb of at least Position*5+60,
                ' e.g. 75 for Position 3.
                For i = 1 To 11
                    If mWorking.DefenseLocation(i) = b Then
                        If i = 1 And mWorking.DefenseLocation(14) = 0 Then
                            mWorking.DefenseLocation(i) = 0
                            mWorking.DefenseLocation(14) = b
                        ElseIf i = 2 And mWorking.DefenseLocation(6) = 0 Then
                            mWorking.DefenseLocation(i) = 0
                            mWorking.DefenseLocation(6) = b
                        ElseIf i = 3 And mWorking.DefenseLocation(7) = 0 Then
                            mWorking.DefenseLocation(i) = 0
                            mWorking.DefenseLocation(7) = b
                        ElseIf i = 4 And mWorking.DefenseLocation(8) = 0 Then
                            mWorking.DefenseLocation(i) = 0
                            mWorking.DefenseLocation(8) = b
                        ElseIf i = 5 And mWorking.DefenseLocation(9) = 0 Then
                            mWorking.DefenseLocation(i) = 0
                            mWorking.DefenseLocation(9) = b
                        ElseIf i = 6 And mWorking.DefenseLocation(10) = 0 Then
                            mWorking.DefenseLocation(i) = 0
                            mWorking.DefenseLocation(10) = b
                        ElseIf i = 7 And mWorking.DefenseLocation(11) = 0 Then
                            mWorking.DefenseLocation(i) = 0
                            mWorking.DefenseLocation(11) = b
                        ElseIf i = 8 And mWorking.DefenseLocation(12) = 0 Then
                            mWorking.DefenseLocation(i) = 0
                            mWorking.DefenseLocation(12) = b
                        ElseIf i = 9 And mWorking.DefenseLocation(13) = 0 Then
                            mWorking.DefenseLocation(i) = 0
                            mWorking.DefenseLocation(13) = b
                        ElseIf i = 10 And mWorking.DefenseLocation(15) = 0 Then
                            mWorking.DefenseLocation(i) = 0
                            mWorking.DefenseLocation(15) = b
                        ElseIf i = 11 And mWorking.DefenseLocation(15) = 0 Then
                            mWorking.DefenseLocation(i) = 0
                            mWorking.DefenseLocation(15) = b
                        End If
                    End If
                Next i
            End If

            'Offense
            If mInGame(mWorking.Possession, b).Rating_OReb < 90 Then
                'Can't rebound
            Else
                ' Same chained move for the offense, but eligibility is a flat Rating_OReb of 90
                ' or more, whatever the position.
                For i = 1 To 11
                    If mWorking.OffenseLocation(i) = b Then
                        If i = 1 And mWorking.OffenseLocation(14) = 0 Then
                            mWorking.OffenseLocation(i) = 0
                            mWorking.OffenseLocation(14) = b
                        ElseIf i = 2 And mWorking.OffenseLocation(6) = 0 Then
                            mWorking.OffenseLocation(i) = 0
                            mWorking.OffenseLocation(6) = b
                        ElseIf i = 3 And mWorking.OffenseLocation(7) = 0 Then
                            mWorking.OffenseLocation(i) = 0
                            mWorking.OffenseLocation(7) = b
                        ElseIf i = 4 And mWorking.OffenseLocation(8) = 0 Then
                            mWorking.OffenseLocation(i) = 0
                            mWorking.OffenseLocation(8) = b
                        ElseIf i = 5 And mWorking.OffenseLocation(9) = 0 Then
                            mWorking.OffenseLocation(i) = 0
                            mWorking.OffenseLocation(9) = b
                        ElseIf i = 6 And mWorking.OffenseLocation(10) = 0 Then
                            mWorking.OffenseLocation(i) = 0
                            mWorking.OffenseLocation(10) = b
                        ElseIf i = 7 And mWorking.OffenseLocation(11) = 0 Then
                            mWorking.OffenseLocation(i) = 0
                            mWorking.OffenseLocation(11) = b
                        ElseIf i = 8 And mWorking.OffenseLocation(12) = 0 Then
                            mWorking.OffenseLocation(i) = 0
                            mWorking.OffenseLocation(12) = b
                        ElseIf i = 9 And mWorking.OffenseLocation(13) = 0 Then
                            mWorking.OffenseLocation(i) = 0
                            mWorking.OffenseLocation(13) = b
                        ElseIf i = 10 And mWorking.OffenseLocation(15) = 0 Then
                            mWorking.OffenseLocation(i) = 0
                            mWorking.OffenseLocation(15) = b
                        ElseIf i = 11 And mWorking.OffenseLocation(15) = 0 Then
                            mWorking.OffenseLocation(i) = 0
                            mWorking.OffenseLocation(15) = b
                        End If
                    End If
                Next i
            End If
        Next b

        'Add weight to players
        For b = 1 To 5
            'Home Team!
            If mWorking.Possession = 0 Then
                'Add Ball Position Modifiers to Active Players Rebound Weight
                If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                    ' Ball deep, at 12, 13 or 15 and up. Setting i = 16 inside each search makes
                    ' Next end the For, so only the lowest-numbered spot holding the player
                    ' counts. Offense gets full OReb only for the player at 16 when the ball is
                    ' also at 16. Spots 12, 13, 15 and 16 otherwise get OReb/2.3 (92 gives 40),
                    ' and anywhere else gets 0.
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) = b Then
                            If i = 16 And mWorking.BallPosition = 16 Then
                                sRebWeight(b) = Int(mInGame(mWorking.Possession, b).Rating_OReb * 1)
                            ElseIf i = 12 Or i = 13 Or i > 14 Then
                                sRebWeight(b) = Int(mInGame(mWorking.Possession, b).Rating_OReb / 2.3)
                            Else
                                sRebWeight(b) = 0
                            End If
                            ' In this band slot 1 keeps only three quarters of its weight, e.g. 40
                            ' becomes 30.
                            If b = 1 Then sRebWeight(b) = Int(sRebWeight(b) * 0.75)
                            i = 16
                        End If
                    Next i
                    For i = 1 To 16
                        ' Defenders are found in either DefenseLocation or DefenseLocation2. In
                        ' this band any defender at spot 10 or higher gets his full DReb; the
                        ' separate test for spot 16 gives the same value.
                        If mWorking.DefenseLocation(i) = b Or mWorking.DefenseLocation2(i) = b Then
                            If i = 16 And mWorking.BallPosition = 16 Then
                                dRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb * 1)
                            ElseIf i >= 10 Then
                                dRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb)
                            Else
                                dRebWeight(b) = 0
                            End If
                            If b = 1 Then dRebWeight(b) = Int(dRebWeight(b) * 0.75)
                            i = 16
                        End If
                    Next i
                ElseIf mWorking.BallPosition >= 10 Then
                    ' Ball at 10, 11 or 14: offense scores only from 12, 13, 15 or 16, at
                    ' OReb/2.3. Any defender at spot 6 or higher gets full DReb, and there is no
                    ' slot-1 penalty in this band.
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) = b Then
                            If i >= 12 And i <> 14 Then
                                sRebWeight(b) = Int(mInGame(mWorking.Possession, b).Rating_OReb / 2.3)
                            Else
                                sRebWeight(b) = 0
                            End If
                            i = 16
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) = b Or mWorking.DefenseLocation2(i) = b Then
                            If i >= 6 Then
                                dRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb)
                            Else
                                dRebWeight(b) = 0
                            End If
                            i = 16
                        End If
                    Next i
                ElseIf mWorking.BallPosition > 5 Then
                    ' Ball at 6 to 9: both sides count anyone beyond spot 5, offense at OReb/2.3
                    ' and defense at full DReb.
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) = b Then
                            If i > 5 Then
                                sRebWeight(b) = Int(mInGame(mWorking.Possession, b).Rating_OReb / 2.3)
                            Else
                                sRebWeight(b) = 0
                            End If
                            i = 16
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) = b Or mWorking.DefenseLocation2(i) = b Then
                            If i > 5 Then
                                dRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb)
                            Else
                                dRebWeight(b) = 0
                            End If
                            i = 16
                        End If
                    Next i
                Else
                    ' Ball at 5 or below: offense gets OReb/1.25 at 12 and 13 (92 gives 73),
                    ' OReb/2.3 at 6 to 11 and at 14, and nothing elsewhere.
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) = b Then
                            If (i > 5 And i < 12) Or i = 14 Then
                                sRebWeight(b) = Int(mInGame(mWorking.Possession, b).Rating_OReb / 2.3)
                            ElseIf i = 12 Or i = 13 Then
                                sRebWeight(b) = Int(mInGame(mWorking.Possession, b).Rating_OReb / 1.25)
                            Else
                                sRebWeight(b) = 0
                            End If
                            i = 16
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) = b Or mWorking.DefenseLocation2(i) = b Then
                            ' Defense in this band gets full DReb at 6 to 11 and at 14, DReb/1.25
                            ' at 5 or below, and DReb/1.1 at 12, 13, 15 and 16 (90 gives 81 after
                            ' truncation).
                            If (i > 5 And i <> 12 And i <> 13 And i <> 15 And i <> 16) Then
                                dRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb)
                            ElseIf i <= 5 Then
                                dRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb / 1.25)
                            Else
                                dRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb / 1.1)
                            End If
                            i = 16
                        End If
                    Next i
                End If
            ElseIf mWorking.Possession = 1 Then
                'Add Ball Position Modifiers to Active Players Rebound Weight
                If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                    ' Away team has the ball: the bands are identical, but offensive weights go
                    ' into dRebWeight and defensive ones into sRebWeight, which keeps s for home
                    ' and d for away.
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) = b Then
                            If i = 16 And mWorking.BallPosition = 16 Then
                                dRebWeight(b) = Int(mInGame(mWorking.Possession, b).Rating_OReb * 1)
                            ElseIf i = 12 Or i = 13 Or i > 14 Then
                                dRebWeight(b) = Int(mInGame(mWorking.Possession, b).Rating_OReb / 2.3)
                            Else
                                dRebWeight(b) = 0
                            End If
                            If b = 1 Then dRebWeight(b) = Int(dRebWeight(b) * 0.75)
                            i = 16
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) = b Or mWorking.DefenseLocation2(i) = b Then
                            If i = 16 And mWorking.BallPosition = 16 Then
                                sRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb * 1)
                            ElseIf i >= 10 Then
                                sRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb)
                            Else
                                sRebWeight(b) = 0
                            End If
                            If b = 1 Then sRebWeight(b) = Int(sRebWeight(b) * 0.75)
                            i = 16
                        End If
                    Next i
                ElseIf mWorking.BallPosition >= 10 Then
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) = b Then
                            If i >= 12 And i <> 14 Then
                                dRebWeight(b) = Int(mInGame(mWorking.Possession, b).Rating_OReb / 2.3)
                            Else
                                dRebWeight(b) = 0
                            End If
                            i = 16
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) = b Or mWorking.DefenseLocation2(i) = b Then
                            If i >= 6 Then
                                sRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb)
                            Else
                                sRebWeight(b) = 0
                            End If
                            i = 16
                        End If
                    Next i
                ElseIf mWorking.BallPosition > 5 Then
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) = b Then
                            If i > 5 Then
                                dRebWeight(b) = Int(mInGame(mWorking.Possession, b).Rating_OReb / 2.3)
                            Else
                                dRebWeight(b) = 0
                            End If
                            i = 16
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) = b Or mWorking.DefenseLocation2(i) = b Then
                            If i > 5 Then
                                sRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb)
                            Else
                                sRebWeight(b) = 0
                            End If
                            i = 16
                        End If
                    Next i
                Else
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) = b Then
                            If (i > 5 And i < 12) Or i = 14 Then
                                dRebWeight(b) = Int(mInGame(mWorking.Possession, b).Rating_OReb / 2.3)
                            ElseIf i = 12 Or i = 13 Then
                                dRebWeight(b) = Int(mInGame(mWorking.Possession, b).Rating_OReb / 1.25)
                            Else
                                dRebWeight(b) = 0
                            End If
                            i = 16
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) = b Or mWorking.DefenseLocation2(i) = b Then
                            If (i > 5 And i <> 12 And i <> 13 And i <> 15 And i <> 16) Then
                                sRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb)
                            ElseIf i <= 5 Then
                                sRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb / 1.25)
                            Else
                                sRebWeight(b) = Int(mInGame(mWorking.Defenders, b).Rating_DReb / 1.1)
                            End If
                            i = 16
                        End If
                    Next i
                End If
            End If
        Next b
        'Each team's rebounding boost
        If mWorking.Possession = 0 Then
            ' The boost goes to whichever side's crash setting is higher. Every weight on that
            ' side grows by 5% per point of difference, truncated: a gap of 2 turns 60 into 66.
            ' Equal settings change nothing, and zero weights stay zero.
            If mCoach(1).CrashDefReb > mCoach(0).CrashOffReb Then
                For b = 1 To 5
                    dRebWeight(b) = dRebWeight(b) + Int(((mCoach(1).CrashDefReb - mCoach(0).CrashOffReb) * 5 / 100) * dRebWeight(b))
                Next b
            ElseIf mCoach(0).CrashOffReb > mCoach(1).CrashDefReb Then
                For b = 1 To 5
                    sRebWeight(b) = sRebWeight(b) + Int(((mCoach(0).CrashOffReb - mCoach(1).CrashDefReb) * 5 / 100) * sRebWeight(b))
                Next b
            End If
        Else
            ' With the away team shooting, home's defensive crash is weighed against away's
            ' offensive crash, and the boost goes into the home (s) or away (d) array accordingly.
            If mCoach(0).CrashDefReb > mCoach(1).CrashOffReb Then
                For b = 1 To 5
                    sRebWeight(b) = sRebWeight(b) + Int(((mCoach(0).CrashDefReb - mCoach(1).CrashOffReb) * 5 / 100) * sRebWeight(b))
                Next b
            ElseIf mCoach(1).CrashOffReb > mCoach(0).CrashDefReb Then
                For b = 1 To 5
                    dRebWeight(b) = dRebWeight(b) + Int(((mCoach(1).CrashOffReb - mCoach(0).CrashDefReb) * 5 / 100) * dRebWeight(b))
                Next b
            End If
        End If
        'Add Weights up
        For b = 1 To 5
            ' Team totals feed the draw. The team roll is compared against tHomeWeight alone, so
            ' home wins on any roll up to its total and away on anything above it.
            tHomeWeight = tHomeWeight + sRebWeight(b)
            tAwayWeight = tAwayWeight + dRebWeight(b)
        Next b
        tTotalWeight = tHomeWeight + tAwayWeight

        'Determine if a Home Team Rebounds or an Away Team Rebounds
        tRoll = RandomRange(1, tTotalWeight)
        ' The rebound is offensive when the winning team is the one named by mWorking.Possession,
        ' and defensive otherwise.
        If tRoll <= tHomeWeight Then
            tTeam = "Home"
            If mWorking.Possession = 0 Then
                tRC = "Offensive"
            Else
                tRC = "Defensive"
            End If
        ElseIf tRoll > tHomeWeight Then
            tTeam = "Away"
            If mWorking.Possession = 1 Then
                tRC = "Offensive"
            Else
                tRC = "Defensive"
            End If
        End If
        'Now we know if Home or Away Has the ball, we need to find which player has it
        If tTeam = "Home" Then
            ' The player is picked by cumulative weight. With home weights 30, 40, 0, 73, 20, an o
            ' of 1 to 30 gives slot 1, 31 to 70 slot 2, 71 to 143 slot 4, and anything above that
            ' slot 5. A zero-weight slot such as 3 has an empty range and is skipped.
            o = RandomRange(1, tHomeWeight)
            If o <= sRebWeight(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf o > sRebWeight(1) And o <= sRebWeight(1) + sRebWeight(2) Then
                mWorking.PlayerWithBall = 2
            ElseIf o > sRebWeight(1) + sRebWeight(2) And o <= sRebWeight(1) + sRebWeight(2) + sRebWeight(3) Then
                mWorking.PlayerWithBall = 3
            ElseIf o > sRebWeight(1) + sRebWeight(2) + sRebWeight(3) And o <= sRebWeight(1) + sRebWeight(2) + sRebWeight(3) + sRebWeight(4) Then
                mWorking.PlayerWithBall = 4
            Else : mWorking.PlayerWithBall = 5
            End If
        ElseIf tTeam = "Away" Then
            ' Away pick uses the same cumulative thresholds over dRebWeight and tAwayWeight.
            o = RandomRange(1, tAwayWeight)
            If o <= dRebWeight(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf o > dRebWeight(1) And o <= dRebWeight(1) + dRebWeight(2) Then
                mWorking.PlayerWithBall = 2
            ElseIf o > dRebWeight(1) + dRebWeight(2) And o <= dRebWeight(1) + dRebWeight(2) + dRebWeight(3) Then
                mWorking.PlayerWithBall = 3
            ElseIf o > dRebWeight(1) + dRebWeight(2) + dRebWeight(3) And o <= dRebWeight(1) + dRebWeight(2) + dRebWeight(3) + dRebWeight(4) Then
                mWorking.PlayerWithBall = 4
            Else : mWorking.PlayerWithBall = 5
            End If
        End If
        'Determine the Ball Position from whichever player has it
        For b = 1 To 16
            ' Sets BallPosition to the rebounder's spot. The loop runs through all 16 spots
            ' without stopping, so if he appears at more than one spot the highest wins. Offensive
            ' rebounders are looked up in OffenseLocation, defensive ones in both defense arrays.
            If tRC = "Offensive" Then
                If mWorking.OffenseLocation(b) = mWorking.PlayerWithBall Then
                    mWorking.BallPosition = b
                End If
            Else
                If mWorking.DefenseLocation(b) = mWorking.PlayerWithBall Or mWorking.DefenseLocation2(b) = mWorking.PlayerWithBall Then
                    mWorking.BallPosition = b
                End If
            End If
        Next b

        'Determine if it becomes a team rebound
        Dim bTRebound As Boolean = False
        ' A drawn rebound can become a team rebound instead. The chance is 5% for a defensive
        ' rebound near the basket (12, 13, 15 or 16), 2% for a defensive one elsewhere, 5% for an
        ' offensive one near the basket, and zero for an offensive one farther out. The new tRC
        ' label skips the stat line and selects the branch below.
        If tRC = "Defensive" And mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
            If RandomRange(1, 100) <= 5 Then
                bTRebound = True
                tRC = "TeamReb1"
            End If
        ElseIf tRC = "Defensive" Then
            If RandomRange(1, 100) <= 2 Then
                bTRebound = True
                tRC = "TeamReb2"
            End If
        ElseIf tRC = "Offensive" And mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
            If RandomRange(1, 100) <= 5 Then
                bTRebound = True
                tRC = "TeamReb3"
            End If
        End If

        ' tHomeWeight is no longer needed after the draw, so it is reused to hold the time
        ' GetTimeOffClock returns for these two arguments before that time is taken off.
        Offset = 2 : Seconds = 3
        tHomeWeight = GetTimeOffClock(Offset, Seconds)
        TakeTimeOff(tHomeWeight)

        If bTRebound = False Then
            ' Stats are credited only when no foul was called on the play, or when a fouled play
            ' ended in "FT Miss". Otherwise the player still has the ball but his counts are
            ' unchanged.
            If mWorking.FoulOnPlay = False Or (mPossession.PlayResult = "FT Miss" And mWorking.FoulOnPlay = True) Then
                'Log the Rebound to the Game
                If tTeam = "Home" And tRC = "Defensive" Then
                    mInGameStats(0, mWorking.PlayerWithBall).DRebs = mInGameStats(0, mWorking.PlayerWithBall).DRebs + 1
                ElseIf tTeam = "Home" And tRC = "Offensive" Then
                    mInGameStats(0, mWorking.PlayerWithBall).ORebs = mInGameStats(0, mWorking.PlayerWithBall).ORebs + 1
                ElseIf tTeam = "Away" And tRC = "Defensive" Then
                    mInGameStats(1, mWorking.PlayerWithBall).DRebs = mInGameStats(1, mWorking.PlayerWithBall).DRebs + 1
                ElseIf tTeam = "Away" And tRC = "Offensive" Then
                    mInGameStats(1, mWorking.PlayerWithBall).ORebs = mInGameStats(1, mWorking.PlayerWithBall).ORebs + 1
                End If
            End If

            'Check for Triple-Double/Rebound milestones
            If tTeam = "Home" Then
                ' Milestones use exact totals, so each fires on the rebound that reaches 10, 15,
                ' 20 or 25. At 10 the popup also needs 10 points and 10 assists; the repeated
                ' rebound test in that condition is always true there.
                If mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 10 Then
                    If mInGameStats(0, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(0, mWorking.PlayerWithBall).Assists >= 10 And mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs >= 10 Then
                        'Triple Double!
                        SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                    End If
                ElseIf mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 15 Then
                    SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "15rebounds")
                ElseIf mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 20 Then
                    SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "20rebounds")
                ElseIf mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 25 Then
                    SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "25rebounds")
                End If
            Else
                If mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 10 Then
                    If mInGameStats(1, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(1, mWorking.PlayerWithBall).Assists >= 10 And mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs >= 10 Then
                        'Triple Double!
                        SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                    End If
                ElseIf mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 15 Then
                    SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "15rebounds")
                ElseIf mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 20 Then
                    SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "20rebounds")
                ElseIf mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 25 Then
                    SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "25rebounds")
                End If
            End If

            ' After a blocked shot an offensive rebound leaves the shot clock alone. Otherwise a
            ' defensive rebound calls ResetShotClock(True) and an offensive one
            ' ResetShotClock(False).
            If sShotResult = "Block" Or sShotResult = "Block2" Then
                If tRC = "Defensive" Then ResetShotClock(True)
            Else
                If tRC = "Defensive" Then ResetShotClock(True) Else ResetShotClock(False)
            End If

            ' The foul flag and putback flag are cleared so they don't carry into the follow-up
            ' play.
            mWorking.FoulOnPlay = False
            bPutback = False

            'Now we have to figure out what happens after the Rebound!
            If tRC = "Defensive" Then
                ' NewPossession runs before the touch, play-by-play and popup, so the touch is
                ' indexed by mWorking.Possession as that call leaves it.
                NewPossession()
                mPossession.PlayFlag = "ContinuePossession"
                DisplayPBP("DefRebound")
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                ' Only "Block" suppresses the popup; "Block2" still shows it.
                If sShotResult <> "Block" Then ShowPopup("DReb")
                ' Movement is played out only when FastForward is False; the state changes above
                ' happen either way.
                If FastForward = False Then
                    sMoveType = "DefReb"
                    MoveLoop()
                End If
            Else
                ' With DefenseSet = 1 the defense is rebuilt from the offense. Each occupied
                ' offensive spot gets the defender listed in that player's DefendedBy, and
                ' DefenseLocation2 is emptied.
                If mPossession.DefenseSet = 1 Then
                    For b = 1 To 16
                        If mWorking.OffenseLocation(b) > 0 Then mWorking.DefenseLocation(b) = mInGame(mWorking.Possession, mWorking.OffenseLocation(b)).DefendedBy
                    Next b
                    For b = 1 To 16
                        mWorking.DefenseLocation2(b) = 0
                    Next b
                    ' Other players may crash the boards only when the ball is at 10 or deeper.
                    ' Spots run from 9 down to 2, so a player moved up by 4 (e.g. 5→9) lands on a
                    ' spot already processed and cannot crash twice in one pass. Each try succeeds
                    ' when RandomRange(1, 10) is at most the coach's crash setting; with a setting
                    ' of 3, rolls 1 to 3 succeed. If spot b+4 is taken, 15 and then 14 are tried.
                    If mWorking.BallPosition >= 10 Then
                        For b = 9 To 2 Step -1
                            If mWorking.OffenseLocation(b) > 0 Then
                                If mWorking.OffenseLocation(b + 4) = 0 Then
                                    'Crash the Block
                                    If RandomRange(1, 10) <= mCoach(mWorking.Possession).CrashOffReb Then
                                        mWorking.OffenseLocation(b + 4) = mWorking.OffenseLocation(b)
                                        mWorking.OffenseLocation(b) = 0
                                    End If
                                ElseIf mWorking.OffenseLocation(15) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Possession).CrashOffReb Then
                                        mWorking.OffenseLocation(15) = mWorking.OffenseLocation(b)
                                        mWorking.OffenseLocation(b) = 0
                                    End If
                                ElseIf mWorking.OffenseLocation(14) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Possession).CrashOffReb Then
                                        mWorking.OffenseLocation(14) = mWorking.OffenseLocation(b)
                                        mWorking.OffenseLocation(b) = 0
                                    End If
                                End If
                            End If
                            ' Defenders get the same chance at the same spot, using the defending
                            ' coach's CrashDefReb. The offensive player at b always moves before
                            ' the defender at b.
                            If mWorking.DefenseLocation(b) > 0 Then
                                If mWorking.DefenseLocation(b + 4) = 0 Then
                                    'Crash the Block
                                    If RandomRange(1, 10) <= mCoach(mWorking.Defenders).CrashDefReb Then
                                        mWorking.DefenseLocation(b + 4) = mWorking.DefenseLocation(b)
                                        mWorking.DefenseLocation(b) = 0
                                    End If
                                ElseIf mWorking.DefenseLocation(15) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Defenders).CrashDefReb Then
                                        mWorking.DefenseLocation(15) = mWorking.DefenseLocation(b)
                                        mWorking.DefenseLocation(b) = 0
                                    End If
                                ElseIf mWorking.DefenseLocation(14) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Defenders).CrashDefReb Then
                                        mWorking.DefenseLocation(14) = mWorking.DefenseLocation(b)
                                        mWorking.DefenseLocation(b) = 0
                                    End If
                                End If
                            End If

                        Next b
                    End If
                End If
                ' A putback is possible only when the rebound is near the basket (12, 13, 15 or
                ' 16). The first roll must reach 25 minus a quarter of Rating_Scoring: Scoring 60
                ' gives a threshold of 10, and at Scoring 100 and up any roll passes.
                If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition >= 15 Then
                    'Putback chance
                    If RandomRange(1, 100) >= 25 - Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring * 0.25) Then
                        ' If a second roll is within Rating_PrefRA and spot 16 is free, the
                        ' rebounder moves to 16 before shooting. Otherwise he shoots from where he
                        ' rebounded. Either way the possession is set to carry out a shot.
                        If RandomRange(1, 100) <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefRA And mWorking.OffenseLocation(16) = 0 Then
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0
                            mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
                            mWorking.BallPosition = 16
                        End If
                        mPossession.PlayerDecision = "Shot"
                        mPossession.PlayFlag = "CarryOutAction"
                        bPutback = True
                    Else
                        mPossession.PlayFlag = "ContinuePossession"
                    End If
                Else
                    mPossession.PlayFlag = "ContinuePossession"
                End If
                ' SecondChance is set for every recorded offensive rebound, whether or not it
                ' became a putback.
                mPossession.SecondChance = True

                ' No NewPossession runs in this branch, so mWorking.Possession is still the
                ' rebounder's team when his touch is credited.
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                DisplayPBP("OffRebound")
                If sShotResult <> "Block" Then ShowPopup("OReb")

                If FastForward = False Then
                    sMoveType = "HC"
                    MoveLoop()
                End If
            End If
        ElseIf tRC = "TeamReb3" Then
            ' TeamReb3: the offense keeps the ball with no NewPossession, no shot-clock reset and
            ' no rebound stat. Play restarts dead from out of bounds at ball position 1 after a
            ' substitution check.
            mWorking.FoulOnPlay = False
            mWorking.IsDeadball = True
            mWorking.BallPosition = 1
            DisplayPBP("TeamReb3")
            mWorking.IsInbounds = False
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            If FastForward = False Then
                sMoveType = "ShotOB"
                MoveLoop()
            End If
        Else
            ' TeamReb1 and TeamReb2: the defense gets the ball dead with ResetShotClock(True) and
            ' NewPossession, restarting out of bounds from ball position 0. tRC itself names the
            ' play-by-play entry.
            ResetShotClock(True)
            mWorking.FoulOnPlay = False
            mWorking.IsDeadball = True
            NewPossession()
            mWorking.BallPosition = 0
            DisplayPBP(tRC)
            mWorking.IsInbounds = False
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            If FastForward = False Then
                sMoveType = "ShotOB"
                MoveLoop()
            End If
        End If
    End Sub

#End Region

End Class
