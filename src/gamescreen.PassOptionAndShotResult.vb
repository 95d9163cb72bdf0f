' Works out who gets the next pass and whether a shot goes in, and looks up a court coordinate for
' one of sixteen spots. All three methods work on the shared game state: mWorking (ball position,
' possession, player with the ball, court locations, score), mPossession (offensive and defensive
' set, play stage, foul-shot fields), mInGame and mTeam ratings, and mCoach settings.
' GetPassOption only reads this state and returns a player slot from 1 to 5. GetShotResult builds
' a success rating from the shooter's ratings and the game situation, subtracts block penalties,
' and compares it to a random roll. It then writes the outcome back into mWorking and mPossession:
' basket scored, inbounds flag, foul on play and the number of foul shots.
Option Strict Off
Option Explicit On

Imports ElectricUI
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    '*********************************************************************************
    ' All Shooting-specific sub-rountines for gamescreen go in this class file
    '*********************************************************************************

    Dim PlayTarget() As Integer

    ' Global Variables for Shooting Player and Team

    Public Function GetPassOption() As Integer
        ' Returns the player slot (1..5) that receives the pass, on the team in
        ' mWorking.Possession. The weighted branch builds a score per slot, turns the scores into
        ' whole-number percentages and picks a slot with a random roll. The scripted branches look
        ' up a fixed target instead. A final check makes sure the returned slot is not the player
        ' who already has the ball.
        Dim tmpPlayer As Integer
        Dim i As Integer
        Dim a As Integer
        ' Sized 0..5 so that slots 1..5 index directly; element 0 is never written or read.
        Dim iOdds(5) As Integer
        Dim iPerc(5) As Integer
        Dim iTotalOdds As Integer

        iTotalOdds = 0
        tmpPlayer = 0

        ' **** Initial Offense Script ****
        ' If the OffensiveSet = 5 then it has special rules
        ' If not OffensiveSet then it uses general rules = all plays passing to all 5 players

        If mPossession.OffenseSet <= 6 Or (mPossession.OffenseSet <= 9 And mPossession.PlayStage >= 4) Then
            ' Weighted passing covers every OffenseSet up to 6, negative sets such as -22
            ' included. It also covers sets 7 to 9 once PlayStage reaches 4, so those scripted
            ' sets switch to weighted passing late in a play.
            For i = 1 To 5
                ' Pick player based upon player involvement and a RNG%
                If mWorking.PlayerWithBall = i Then
                    ' The ball handler gets weight 0, so his percentage is 0 and the roll below
                    ' rarely lands on him.
                    iOdds(i) = 0
                ElseIf mPossession.OffenseSet = 5 Then
                    ' In set 5 the weight depends only on scoring, and higher tiers get steeper
                    ' multipliers. For example, scoring 92 gives Int(92 * 3) = 276, while scoring
                    ' 70 gives Int(70 * 0.85) = 59.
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
                    Dim iScoreFinishing As Integer
                    Dim iPasserFactor As Integer

                    ' Feed the Big Man Pass
                    iScoreFinishing = mInGame(mWorking.Possession, i).Rating_Scoring - 70
                    If iScoreFinishing < 0 Then iScoreFinishing = 0

                    ' The passing penalty shrinks as the Position number rises. With passing 70,
                    ' Position 5 gives 70 - 12 - 20 = 38, and Position 1 gives 70 - 60 - 20 = -10,
                    ' which is clamped to 0.
                    iPasserFactor = mInGame(mWorking.Possession, i).Rating_Passing - (6 - mInGame(mWorking.Possession, i).Position) * 12 - 20
                    If iPasserFactor < 0 Then iPasserFactor = 0

                    ' The slot listed at OffenseLocation(16) counts its scoring twice instead of
                    ' once.
                    If mWorking.OffenseLocation(16) = i Then
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring * 2 + iScoreFinishing * 2 + iPasserFactor * 1)
                    Else
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring + iScoreFinishing * 2 + iPasserFactor * 1)
                    End If

                Else
                    Dim iScoreFinishing As Integer
                    Dim iPasserFactor As Integer

                    ' In the general sets the finishing bonus starts above 75. Slots at Position 1
                    ' or 2 start their passing bonus at 70, and everyone else starts at 60.
                    iScoreFinishing = mInGame(mWorking.Possession, i).Rating_Scoring - 75
                    If iScoreFinishing < 0 Then iScoreFinishing = 0

                    If mInGame(mWorking.Possession, i).Position <= 2 Then
                        iPasserFactor = mInGame(mWorking.Possession, i).Rating_Passing - 70
                    Else
                        iPasserFactor = mInGame(mWorking.Possession, i).Rating_Passing - 60
                    End If

                    If iPasserFactor < 0 Then iPasserFactor = 0

                    ' Handles Big 2 Guard Sets
                    If mInGame(mWorking.Possession, i).Position <= 2 Then
                        ' Example for Position 1 with scoring 85 and passing 80: finishing 10 and
                        ' passer factor 10 give Int(85 + 26.67 + 20 + 50) = 181. Positions 3-4 and
                        ' 5 use the same terms but weight the passer factor by 10 and 15.
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring + mInGame(mWorking.Possession, i).Rating_Passing / 3 + iScoreFinishing * 2 + iPasserFactor * 5)
                    ElseIf mInGame(mWorking.Possession, i).Position <= 4 Then
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring + mInGame(mWorking.Possession, i).Rating_Passing / 3 + iScoreFinishing * 2 + iPasserFactor * 10)
                    Else
                        iOdds(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring + mInGame(mWorking.Possession, i).Rating_Passing / 3 + iScoreFinishing * 2 + iPasserFactor * 15)
                    End If

                    ' Whoever stands at OffenseLocation(16) gets his scoring added once more.
                    If mWorking.OffenseLocation(16) = i Then
                        iOdds(i) = iOdds(i) + mInGame(mWorking.Possession, i).Rating_Scoring
                    End If

                    'Handles Big 2 Guard Sets

                    If mPossession.OffenseSet = 2 Then
                        ' Each set-specific loop checks all 16 spots. The multiplier is applied
                        ' once for every qualifying spot that lists this slot, so two matching
                        ' spots compound it.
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
                            ' Set 4 favours spots 12 and up, except 14, with a much larger 2.2
                            ' multiplier.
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


                ' The defense adjustment runs for every weighted branch, set 5 and set -22
                ' included. It comes after the offense weights, so it scales their final value.
                If mPossession.DefenseSet = 1 Then
                    For a = 1 To 16
                        ' Against DefenseSet 1, every spot where this player stands with no
                        ' defender assigned raises his weight by 25%. For example, 181 becomes
                        ' Int(226.25) = 226.
                        If mWorking.OffenseLocation(a) = i And mWorking.DefenseLocation(a) = 0 Then
                            iOdds(i) = Int(iOdds(i) * 1.25)
                        End If
                    Next a
                Else
                    For a = 1 To 16
                        If mWorking.OffenseLocation(a) = i Then
                            ' Against other defenses, spots 12 and up cut the weight by 10% and
                            ' spots 1-5 raise it by 10%. Spots 6-11 leave it unchanged.
                            If a >= 12 Then
                                iOdds(i) = Int(iOdds(i) * 0.9)
                            ElseIf a < 6 Then
                                iOdds(i) = Int(iOdds(i) * 1.1)
                            End If
                        End If
                    Next a
                End If

                ' The running total is the denominator for the percentages below.
                iTotalOdds = iTotalOdds + iOdds(i)
            Next i

            For i = 1 To 5
                ' Int truncates each share, so the shares can sum to less than 100. For example,
                ' weights 181, 0, 200, 150 and 120 total 651 and give 27, 0, 30, 23 and 18, which
                ' sum to 98.
                iPerc(i) = Int(iOdds(i) / iTotalOdds * 100)
            Next i

            Dim bLoop As Boolean
            Dim RndNum As Integer

            bLoop = False

            Do Until bLoop = True
                ' The slots are walked as cumulative bands 1 to 4. Any roll above the first four
                ' summed shares falls to slot 5, so slot 5 also picks up the truncation remainder.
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

                ' If the roll lands on the ball handler, for example through the remainder going
                ' to slot 5 while he holds the ball, the loop rolls again.
                If tmpPlayer = mWorking.PlayerWithBall Then
                    bLoop = False
                Else
                    bLoop = True
                End If

            Loop

            ' **** BIG 3 Script ****
        ElseIf mPossession.OffenseSet = 7 Then
            ' The coach's called player is matched by PlayerID against the five slots on the
            ' floor. If nobody matches, tmpPlayer stays 0 and the fallback below picks a random
            ' slot.
            For i = 1 To 5 'just pass to whoever the coach calls
                If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                    tmpPlayer = i
                End If
            Next i

            ' **** Isolation Script ****
        ElseIf mPossession.OffenseSet = 8 Then
            For i = 1 To 5 'just pass to whoever the coach calls
                If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                    tmpPlayer = i
                End If
            Next i

            ' **** Post-Up Script ****
        ElseIf mPossession.OffenseSet = 9 Then
            For i = 1 To 5 'just pass to whoever the coach calls
                If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                    tmpPlayer = i
                End If
            Next i

        ElseIf mPossession.OffenseSet = &H63 Then ' Special Play
            ' Special plays read their target from PlayTarget, indexed by the current PlayStage.
            ' The array must already be allocated and hold an entry for that stage when this runs.
            tmpPlayer = PlayTarget(mPossession.PlayStage)
        End If

        ' Failsafe - Pass to random player if player has ball or there is no active player
        If tmpPlayer = mWorking.PlayerWithBall Then
            ' This fallback re-rolls a random slot until it differs from the ball handler. After
            ' the weighted loop this cannot trigger, so it only matters for the scripted branches.
            Dim bLoop As Boolean

            bLoop = False

            Do Until bLoop = True
                tmpPlayer = RandomRange(1, 5)

                If tmpPlayer <> mWorking.PlayerWithBall Then
                    bLoop = True
                End If
            Loop
        ElseIf tmpPlayer = 0 Then
            ' A target of 0 comes from an unmatched called player, a zero PlayTarget entry, or an
            ' OffenseSet that no branch above handles. It is replaced the same way.
            Dim bLoop As Boolean

            bLoop = False

            Do Until bLoop = True
                tmpPlayer = RandomRange(1, 5)

                If tmpPlayer <> mWorking.PlayerWithBall Then
                    bLoop = True
                End If
            Loop
        End If

        ' The result is a slot index into the second dimension of mInGame, not a PlayerID.
        Return tmpPlayer

    End Function

    ''' <summary>
    ''' Resolves the current shot and returns "3 Points", "2 Points", "Miss", "Block" or "Block2".
    ''' The shot succeeds when CalcRoll &lt;= tmpRating. tmpRating starts from a shooting rating
    ''' chosen by ball position and is then adjusted for team, score, energy, passer, blocks,
    ''' rebounding settings and fouls. The method also sets mWorking.BasketScored and IsInbounds,
    ''' sets FoulOnPlay when there is a primary defender, and fills the foul-shot fields on a foul.
    ''' </summary>
    Public Function GetShotResult() As String
        ' SecondsOff is taken from the shot clock before any of the clock resets below happen.
        mWorking.SecondsOff = mWorking.ShotClock
        Dim tmpRating As Integer
        Dim CalcRoll As Integer
        Dim iDefenderBlk As Integer
        Dim i As Integer
        Dim tmpModifier As Integer
        Dim iDefenderBlk2 As Integer
        Dim iBlockChance As Integer
        Dim iBlockChance2 As Integer

        ' Determine Shot Shot
        ' Get Shooting Ability

        tmpRating = 0

        CalcRoll = 0

        ' The roll ceiling sets how hard a shot is. A rating of 50 needs a roll of at most 50: out
        ' of 100 at spot 16, out of 99 at spots 1-5, and out of 94 elsewhere. GamePlayType 6 uses
        ' a ceiling of 80, so the same rating converts far more often.
        If GamePlayType <> 6 Then
            If mWorking.BallPosition = 16 Then
                CalcRoll = RandomRange(1, 100)
            ElseIf mWorking.BallPosition <= 5 Then
                CalcRoll = RandomRange(1, 99)
            Else
                CalcRoll = RandomRange(1, 94)
            End If
        Else
            CalcRoll = RandomRange(1, 80)
        End If

        ' Putbacks use only the dunk and inside ratings and skip all of the situational modifiers
        ' in the Else branch. Blocks, rebounding settings and fouls still apply to them.
        If bPutback = True Then
            If mWorking.BallPosition = 16 Then
                tmpRating = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD
            Else
                ' For example, FGI 60 and FGD 80 give Int(12 + 64) = 76.
                tmpRating = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI * 0.2 + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD * 0.8)
            End If
        Else
            ' Standard Shot
            ' Determine accuracy %
            ' Half Court
            If mWorking.BallPosition <= 3 Then
                ' Beyond the Arc
                tmpRating = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_3ATB
            ElseIf mWorking.BallPosition <= 5 Then
                ' Corner 3

                tmpRating = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_3COR

            ElseIf mWorking.BallPosition <= 9 Then
                ' Spots 6-9 use the plain jump-shot rating.
                tmpRating = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGJ
                ' Bottom of Key
            ElseIf mWorking.BallPosition <= 15 Then
                ' Five positions...Baseline, Base-L, Base-R, Paint-L, Paint-R

                If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Then
                    ' At spots 12, 13 and 15, a shooter with LocPaint of 80 or more uses an inside
                    ' and dunk blend; otherwise he uses his jump rating.
                    If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_LocPaint >= 80 Then
                        tmpRating = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI * 0.3 + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD * 0.7)
                    Else
                        tmpRating = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGJ
                    End If
                Else
                    ' Spots 10, 11 and 14 blend jump and inside shooting. For example, FGJ 50 and
                    ' FGI 60 give Int(15 + 42) = 57.
                    tmpRating = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGJ * 0.3 + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI * 0.7)
                End If


            ElseIf mWorking.BallPosition = 16 Then
                ' Dunk
                tmpRating = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD

            End If

            ' Spots below 15 get the full set of situational modifiers, applied in order. Spots 15
            ' and 16 only get the energy and passer steps in the Else branch.
            If mWorking.BallPosition < 15 Then
                If GamePlayType <> 6 Then
                    ' A TeamOffense of 65 or more adds 2.5%, and below 45 it removes 5%. A rating
                    ' of 80 becomes 82 or 76.
                    If mTeam(mWorking.Possession).TeamOffense >= 65 Then
                        tmpRating = Int(tmpRating * 1.025)
                    ElseIf mTeam(mWorking.Possession).TeamOffense < 45 Then
                        tmpRating = Int(tmpRating * 0.95)
                    End If
                End If

                ' Apply Ability and/or Team Defense

                ' Determine if the defense plays better with 20 pt lead
                If GamePlayType <> 6 Then
                    ' Defender index 0 is paired with ScoreHome and index 1 with ScoreAway. When
                    ' the defending side leads by 20 or more, every tier raises the shooter's
                    ' rating, and weaker defenses raise it more. For example, TeamDefense 50 turns
                    ' 60 into Int(78) = 78.
                    If mWorking.Defenders = 0 And (mWorking.ScoreHome - mWorking.ScoreAway) >= 20 Then

                        If mTeam(mWorking.Defenders).TeamDefense >= 85 Then
                            tmpRating = Int(tmpRating * 1.05)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 80 Then
                            tmpRating = Int(tmpRating * 1.07)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 75 Then
                            tmpRating = Int(tmpRating * 1.09)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 70 Then
                            tmpRating = Int(tmpRating * 1.11)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 65 Then
                            tmpRating = Int(tmpRating * 1.13)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 60 Then
                            tmpRating = Int(tmpRating * 1.15)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 55 Then
                            tmpRating = Int(tmpRating * 1.2)
                        Else
                            tmpRating = Int(tmpRating * 1.3)
                        End If
                    ElseIf mWorking.Defenders = 1 And (mWorking.ScoreAway - mWorking.ScoreHome) >= 20 Then

                        If mTeam(mWorking.Defenders).TeamDefense >= 85 Then
                            tmpRating = Int(tmpRating * 1.05)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 80 Then
                            tmpRating = Int(tmpRating * 1.07)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 75 Then
                            tmpRating = Int(tmpRating * 1.09)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 70 Then
                            tmpRating = Int(tmpRating * 1.11)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 65 Then
                            tmpRating = Int(tmpRating * 1.13)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 60 Then
                            tmpRating = Int(tmpRating * 1.15)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 55 Then
                            tmpRating = Int(tmpRating * 1.2)
                        Else
                            tmpRating = Int(tmpRating * 1.3)
                        End If
                    Else
                        ' In ordinary score situations, TeamDefense of 85 or more cuts the rating
                        ' by 5%, and defense below 55 raises it by 10%. A rating of 60 becomes 57
                        ' or 66.
                        If mTeam(mWorking.Defenders).TeamDefense >= 85 Then
                            tmpRating = Int(tmpRating * 0.95)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 80 Then
                            tmpRating = Int(tmpRating * 0.97)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 75 Then
                            tmpRating = Int(tmpRating * 0.99)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 70 Then
                            tmpRating = Int(tmpRating * 1)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 65 Then
                            tmpRating = Int(tmpRating * 1.025)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 60 Then
                            tmpRating = Int(tmpRating * 1.05)
                        ElseIf mTeam(mWorking.Defenders).TeamDefense >= 55 Then
                            tmpRating = Int(tmpRating * 1.075)
                        Else
                            tmpRating = Int(tmpRating * 1.1)
                        End If
                    End If
                Else
                    ' GamePlayType 6 skips the defense tiers and applies a flat 20% boost.
                    tmpRating = Int(tmpRating * 1.2)
                End If

                If GamePlayType <> 6 Then
                    ' An offense leading by 15 or more loses 2.5%: 80 becomes 78.
                    If mWorking.Possession = 0 And (mWorking.ScoreHome - mWorking.ScoreAway) >= 15 Then
                        ' Team is Ahead
                        tmpRating = Int(tmpRating * 0.975)
                    ElseIf mWorking.Possession = 1 And (mWorking.ScoreAway - mWorking.ScoreHome) >= 15 Then
                        ' Team is Ahead
                        tmpRating = Int(tmpRating * 0.975)
                    End If
                End If


                ' Apply Energy Drain
                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy < 85 Then
                    ' Energy below 85 costs one point per full 10 missing. Energy 60 gives
                    ' Int(2.5) = 2, and energy 80 costs nothing.
                    tmpModifier = Int((85 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10)
                    tmpRating = tmpRating - tmpModifier
                End If

                ' Apply Pass Ability

                If mWorking.PotentialAssistBy <> 0 Then
                    ' The passer is looked up in mPlayers rather than mInGame. A passer with
                    ' passing of 90 or more adds one point.
                    If mPlayers(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 90 Then
                        tmpRating = tmpRating + 1
                    End If
                End If

                Dim OffHighScore As Integer
                Dim DefHighScore As Integer

                OffHighScore = 0
                DefHighScore = 0

                ' This finds the highest scoring rating among the five on each side for the
                ' mismatch check below.
                For i = 1 To 5
                    If mInGame(mWorking.Possession, i).Rating_Scoring > OffHighScore Then
                        OffHighScore = mInGame(mWorking.Possession, i).Rating_Scoring
                    End If

                    If mInGame(mWorking.Defenders, i).Rating_Scoring > DefHighScore Then
                        DefHighScore = mInGame(mWorking.Defenders, i).Rating_Scoring
                    End If
                Next i

                If OffHighScore < 45 And DefHighScore >= 75 Then
                    Dim RndNum As Integer
                    ' When the best scorer on offense is below 45 and the defense has a scorer of
                    ' 75 or more, the rating loses a random 1 to 3 percent. For example, 60
                    ' becomes Int(60 * 0.98) = 58 with a roll of 2.
                    RndNum = RandomRange(1, 3)
                    tmpRating = Int(tmpRating * ((100 - RndNum) / 100))
                End If

            Else ' Free Throws
                ' Apply Energy Drain
                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy < 85 Then
                    ' This branch handles spots 15 and 16. It applies only the energy and passer
                    ' adjustments, and no team, score or mismatch modifiers.
                    tmpModifier = Int((85 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10)
                    tmpRating = tmpRating - tmpModifier
                End If

                If mWorking.PotentialAssistBy <> 0 Then
                    If mPlayers(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 90 Then
                        tmpRating = tmpRating + 1
                    End If
                End If

            End If

        End If

        ' Get Defenders chances to block shot
        intDefender = mWorking.DefenseLocation(mWorking.BallPosition)

        ' Block penalties come from the defender standing at the ball's spot; 0 means nobody is
        ' there, which gives no block chance and no penalty.
        If intDefender = 0 Then
            iDefenderBlk = 0
            iBlockChance = 0
        Else
            ' iDefenderBlk is a base penalty, and Int rounds down, so Block 92 gives 2 and Block
            ' 70 gives Int(-1.67) = -2. iBlockChance is the percent chance of an outright block:
            ' Block 92 gives Int(31.825) + 3 = 34.
            iDefenderBlk = Int((mInGame(mWorking.Defenders, intDefender).Rating_Block - 80) / 6)
            iBlockChance = CInt(Int((mInGame(mWorking.Defenders, intDefender).Rating_Block - 25) * 0.475) + 3)

            ' The branch order matters. Spot 16 gets x1.2 only when the shooter's PrefDunk is 0;
            ' otherwise it falls into the >= 15 case at x1. Spots 1-5 get x0.35, which turns 34
            ' into 11. Spots 10-14 get x0.95 and spots 6-9 get x0.75.
            If (mWorking.BallPosition = 16 And (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk = 0)) Then
                iBlockChance = Int(iBlockChance * 1.2)
            ElseIf mWorking.BallPosition <= 5 Then
                iBlockChance = Int(iBlockChance * 0.35)
            ElseIf mWorking.BallPosition >= 15 Then
                iBlockChance = Int(iBlockChance * 1)
            ElseIf mWorking.BallPosition >= 10 Then
                iBlockChance = Int(iBlockChance * 0.95)
            ElseIf mWorking.BallPosition > 5 Then
                iBlockChance = Int(iBlockChance * 0.75)
            End If
        End If

        ' A second defender listed in DefenseLocation2 is scored with exactly the same formulas.
        intDefender2 = mWorking.DefenseLocation2(mWorking.BallPosition)

        If intDefender2 = 0 Then
            iDefenderBlk2 = 0
            iBlockChance2 = 0
        Else
            iDefenderBlk2 = Int((mInGame(mWorking.Defenders, intDefender2).Rating_Block - 80) / 6)
            iBlockChance2 = CInt(Int((mInGame(mWorking.Defenders, intDefender2).Rating_Block - 25) * 0.475) + 3)
            If (mWorking.BallPosition = 16 And (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk = 0)) Then
                iBlockChance2 = Int(iBlockChance2 * 1.2)
            ElseIf mWorking.BallPosition <= 5 Then
                iBlockChance2 = Int(iBlockChance2 * 0.35)
            ElseIf mWorking.BallPosition >= 15 Then
                iBlockChance2 = Int(iBlockChance2 * 1)
            ElseIf mWorking.BallPosition >= 10 Then
                iBlockChance2 = Int(iBlockChance2 * 0.95)
            ElseIf mWorking.BallPosition > 5 Then
                iBlockChance2 = Int(iBlockChance2 * 0.75)
            End If

        End If

        Dim bBlock As Boolean
        bBlock = False

        ' The first defender rolls first. The second defender only gets a roll if the first one
        ' fails, so at most one block happens per shot.
        If RandomRange(1, 100) <= iBlockChance Then
            ' On a block, 1000 works as a marker. It is later copied into the penalty, which drops
            ' the rating far below any roll, and it tells Block apart from Block2 in the result.
            iBlockChance = 1000
            iBlockChance2 = 0
            bBlock = True
        Else
            iBlockChance = 0

            If RandomRange(1, 100) <= iBlockChance2 Then
                iBlockChance2 = 1000
                bBlock = True
            Else
                iBlockChance2 = 0
            End If

        End If


        If bBlock = False Then

            ' Without a block, both chances have already been set to 0, so this step just clamps
            ' the base penalties at 0 for spots 12, 13, 15 and 16. All other spots carry no block
            ' penalty.
            If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                iDefenderBlk = iDefenderBlk + iBlockChance
                iDefenderBlk2 = iDefenderBlk2 + iBlockChance2
                If iDefenderBlk < 0 Then iDefenderBlk = 0
                If iDefenderBlk2 < 0 Then iDefenderBlk2 = 0
            Else
                iDefenderBlk = 0
                iDefenderBlk2 = 0
            End If
        Else

            ' On a block, the penalties become 1000 for the blocker and 0 for the other defender.
            iDefenderBlk = iBlockChance
            iDefenderBlk2 = iBlockChance2


        End If

        ' A negative base penalty has already been clamped or discarded above, so this subtraction
        ' never raises the rating.
        tmpRating = tmpRating - iDefenderBlk - iDefenderBlk2

        ' This only applies while more than 16 remains on the shot clock. For possession 0, coach
        ' 0's CrashDefReb above 6 subtracts and coach 1's CrashOffReb above 6 adds; possession 1
        ' mirrors this. For example, CrashDefReb 9 costs 3 points.
        If mWorking.ShotClock > 16 Then
            If mWorking.Possession = 0 Then
                If mCoach(0).CrashDefReb > 6 Then
                    tmpRating = tmpRating - (mCoach(0).CrashDefReb - 6)
                End If

                If mCoach(1).CrashOffReb > 6 Then
                    tmpRating = tmpRating + (mCoach(1).CrashOffReb - 6)
                End If
            Else
                If mCoach(1).CrashDefReb > 6 Then
                    tmpRating = tmpRating - (mCoach(1).CrashDefReb - 6)
                End If

                If mCoach(0).CrashOffReb > 6 Then
                    tmpRating = tmpRating + (mCoach(0).CrashOffReb - 6)
                End If
            End If
        End If

        ' The foul check only runs when a primary defender is at the spot. Otherwise FoulOnPlay
        ' keeps whatever value it already had in mWorking.
        If intDefender > 0 Then
            mWorking.FoulOnPlay = CheckForFoul(False)

            ' If you have a foul, half odds.
            If mWorking.FoulOnPlay = True Then
                ' A foul halves the chance and caps it at 20. A rating of 70 becomes 35 and is
                ' then capped to 20.
                tmpRating = Int(tmpRating * 0.5)
                If tmpRating > 20 Then
                    tmpRating = 20
                End If
            End If

        End If

        ' Random Number for actual shot

        If mWorking.BallPosition <= 5 Then
            ' Three Pointer
            If CalcRoll <= tmpRating Then
                ' A make at spots 1-5 resets the shot clock. It is scored as three only when
                ' ThreeFactor is positive; otherwise it counts as two.
                ResetShotClock(True)

                If ThreeFactor > 0 Then
                    GetShotResult = "3 Points"
                Else
                    GetShotResult = "2 Points"
                End If

                mWorking.BasketScored = True
                mWorking.IsInbounds = False
            Else
                ' A miss leaves the ball in play by setting IsInbounds, and a make clears it.
                GetShotResult = "Miss"
                mWorking.BasketScored = False
                mWorking.IsInbounds = True
            End If

        Else
            ' Two Point Field Goal Attempt
            If CalcRoll <= tmpRating Then
                ResetShotClock(True)
                GetShotResult = "2 Points"
                mWorking.BasketScored = True
                mWorking.IsInbounds = False
            Else
                GetShotResult = "Miss"
                mWorking.BasketScored = False
                mWorking.IsInbounds = True
            End If

        End If

        ' A miss is relabelled as Block or Block2 only when there was no foul, using the 1000
        ' marker to tell which defender blocked. With a foul, a blocked shot keeps the label Miss.
        If GetShotResult = "Miss" And mWorking.FoulOnPlay = False Then
            If bBlock = True And iDefenderBlk >= 1000 Then
                GetShotResult = "Block"
            ElseIf bBlock = True And iDefenderBlk2 >= 1000 Then
                GetShotResult = "Block2"
            Else
                GetShotResult = "Miss"
            End If
        End If

        If mWorking.FoulOnPlay = True Then
            mPossession.IsShootingFoul = True

            ' Check the Ball Position and Shot % (Missed Shot = Two Shots, Made Shot =

            If mWorking.BallPosition <= 5 And (GetShotResult = "Miss" Or GetShotResult = "Block" Or GetShotResult = "Block2") Then
                ' A missed shot at spots 1-5 earns three free throws, a missed shot elsewhere
                ' earns two, and a made shot earns one with an "And1" play-by-play entry.
                mPossession.FoulShotsLeft = 3
                DisplayPBP("Foul")
            ElseIf (mWorking.BallPosition > 5) And (GetShotResult = "Miss" Or GetShotResult = "Block" Or GetShotResult = "Block2") Then
                mPossession.FoulShotsLeft = 2
                DisplayPBP("Foul")
            Else
                mPossession.FoulShotsLeft = 1
                DisplayPBP("And1")
            End If

            ' The shooter's slot and team are stored for the free-throw sequence that follows.
            ShootingPlayer = mWorking.PlayerWithBall
            ShootingTeam = mWorking.Possession

        End If

    End Function


    ''' <summary>
    ''' Maps a spot from 1 to 16 to one of two fixed coordinate tables, chosen by Half and
    ''' Possession. The function has no As clause, so it returns Object holding an Integer. Its
    ''' ByRef arguments are only read.
    ''' </summary>
    Public Function GetLeftBallCord(ByRef Half As Integer, ByRef spot As Integer, ByRef Possession As Integer)

        ' A spot outside 1..16 matches no branch and returns 0.
        GetLeftBallCord = 0

        ' Half 2 with possession 0 uses the first table, and so does any other Half with
        ' possession 1; the remaining cases use the second table. Each matching pair of entries
        ' sums to 1031 (632 + 399, 886 + 145), so the two tables mirror each other around the same
        ' width.
        If Half = 2 Then
            If Possession = 0 Then
                If spot = 1 Then
                    GetLeftBallCord = 632
                ElseIf spot = 2 Then
                    GetLeftBallCord = 674
                ElseIf spot = 3 Then
                    GetLeftBallCord = 671
                ElseIf spot = 4 Then
                    GetLeftBallCord = 862
                ElseIf spot = 5 Then
                    GetLeftBallCord = 846
                ElseIf spot = 6 Then
                    GetLeftBallCord = 788
                ElseIf spot = 7 Then
                    GetLeftBallCord = 778
                ElseIf spot = 8 Then
                    GetLeftBallCord = 900
                ElseIf spot = 9 Then
                    GetLeftBallCord = 894
                ElseIf spot = 10 Then
                    GetLeftBallCord = 752
                ElseIf spot = 11 Then
                    GetLeftBallCord = 756
                ElseIf spot = 12 Then
                    GetLeftBallCord = 866
                ElseIf spot = 13 Then
                    GetLeftBallCord = 862
                ElseIf spot = 14 Then
                    GetLeftBallCord = 738
                ElseIf spot = 15 Then
                    GetLeftBallCord = 815
                ElseIf spot = 16 Then
                    GetLeftBallCord = 886
                End If
            Else
                ' Right Basket
                If spot = 1 Then
                    GetLeftBallCord = 399
                ElseIf spot = 2 Then
                    GetLeftBallCord = 357
                ElseIf spot = 3 Then
                    GetLeftBallCord = 360
                ElseIf spot = 4 Then
                    GetLeftBallCord = 169
                ElseIf spot = 5 Then
                    GetLeftBallCord = 185
                ElseIf spot = 6 Then
                    GetLeftBallCord = 243
                ElseIf spot = 7 Then
                    GetLeftBallCord = 253
                ElseIf spot = 8 Then
                    GetLeftBallCord = 131
                ElseIf spot = 9 Then
                    GetLeftBallCord = 137
                ElseIf spot = 10 Then
                    GetLeftBallCord = 279
                ElseIf spot = 11 Then
                    GetLeftBallCord = 275
                ElseIf spot = 12 Then
                    GetLeftBallCord = 165
                ElseIf spot = 13 Then
                    GetLeftBallCord = 169
                ElseIf spot = 14 Then
                    GetLeftBallCord = 293
                ElseIf spot = 15 Then
                    GetLeftBallCord = 216
                ElseIf spot = 16 Then
                    GetLeftBallCord = 145
                End If

            End If
        Else
            If Possession = 0 Then
                ' Right Basket
                If spot = 1 Then
                    GetLeftBallCord = 399
                ElseIf spot = 2 Then
                    GetLeftBallCord = 357
                ElseIf spot = 3 Then
                    GetLeftBallCord = 360
                ElseIf spot = 4 Then
                    GetLeftBallCord = 169
                ElseIf spot = 5 Then
                    GetLeftBallCord = 185
                ElseIf spot = 6 Then
                    GetLeftBallCord = 243
                ElseIf spot = 7 Then
                    GetLeftBallCord = 253
                ElseIf spot = 8 Then
                    GetLeftBallCord = 131
                ElseIf spot = 9 Then
                    GetLeftBallCord = 137
                ElseIf spot = 10 Then
                    GetLeftBallCord = 279
                ElseIf spot = 11 Then
                    GetLeftBallCord = 275
                ElseIf spot = 12 Then
                    GetLeftBallCord = 165
                ElseIf spot = 13 Then
                    GetLeftBallCord = 169
                ElseIf spot = 14 Then
                    GetLeftBallCord = 293
                ElseIf spot = 15 Then
                    GetLeftBallCord = 216
                ElseIf spot = 16 Then
                    GetLeftBallCord = 145
                End If
            Else
                If spot = 1 Then
                    GetLeftBallCord = 632
                ElseIf spot = 2 Then
                    GetLeftBallCord = 674
                ElseIf spot = 3 Then
                    GetLeftBallCord = 671
                ElseIf spot = 4 Then
                    GetLeftBallCord = 862
                ElseIf spot = 5 Then
                    GetLeftBallCord = 846
                ElseIf spot = 6 Then
                    GetLeftBallCord = 788
                ElseIf spot = 7 Then
                    GetLeftBallCord = 778
                ElseIf spot = 8 Then
                    GetLeftBallCord = 900
                ElseIf spot = 9 Then
                    GetLeftBallCord = 894
                ElseIf spot = 10 Then
                    GetLeftBallCord = 752
                ElseIf spot = 11 Then
                    GetLeftBallCord = 756
                ElseIf spot = 12 Then
                    GetLeftBallCord = 866
                ElseIf spot = 13 Then
                    GetLeftBallCord = 862
                ElseIf spot = 14 Then
                    GetLeftBallCord = 738
                ElseIf spot = 15 Then
                    GetLeftBallCord = 815
                ElseIf spot = 16 Then
                    GetLeftBallCord = 886
                End If

            End If
        End If
    End Function

End Class
