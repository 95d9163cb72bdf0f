' Resolves one shot attempt by the team with the ball. It first checks for an offensive mistake
' that ends the possession with no shot. Otherwise it runs time off the clock and takes a result
' string from GetShotResult. From that string it updates the shooter, assister, defender and team
' stats, the score, on-floor and off-floor point totals, milestone popups and play-by-play.
' Everything is shared state indexed by team (Possession, Defenders) and player slot, and
' FoulOnPlay, cleared at entry, steers the later branches. It ends by setting mPossession.PlayFlag
' to ContinuePossession, ReboundBall or ShootFreeThrow, then plays animation and sound unless
' fast-forwarding.
Option Explicit On
Imports Steamworks

Imports QlmLicenseLib

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Defender credited with the block when the result is Block2; a plain Block result credits
    ''' intDefender instead.
    ''' </summary>
    Private intDefender2 As Integer
    ''' <summary>
    ''' Read only after a made two-pointer, where it picks the dunk sound ahead of the layup and
    ''' generic make sounds.
    ''' </summary>
    Private bDunkMade As Boolean
    Private bLayupMade As Boolean

    ''' <summary>
    ''' The shot code only tests whether this is above zero, when deciding if a missed or blocked
    ''' long shot adds a three-point attempt.
    ''' </summary>
    Public ThreeFactor As Integer


    ''' <summary>
    ''' Every stat update indexes by mWorking.Possession, Defenders, PlayerWithBall and
    ''' PotentialAssistBy, so these must be set before the call; PotentialAssistBy gets an assist on
    ''' every make with no check here.
    ''' </summary>
    Private Sub TakeShot()

        ' Cleared first so that a foul flag left from an earlier play cannot send this shot into
        ' the free-throw or and-one branches below.
        mWorking.FoulOnPlay = False

        ' Mistake path: the ball changes hands before any time comes off the clock and before any
        ' shot stats are touched.
        If CheckForOffenseMistake() = True Then
            TurnoverBall()
            Call NewPossession()
            ' Not inbounded, with the ball placed at position 0, before the substitution check and
            ' the hand-back to the play loop.
            mWorking.IsInbounds = False
            mWorking.BallPosition = 0
            Call CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            Exit Sub
        End If

        ' The ball pulse is purely visual, so it is skipped in fast-forward; the message pump call
        ' below still runs either way.
        If FastForward = False Then
            g_webUI.executeJavaScript("vbPulseBall()")
        End If

        MessagePumpSet(100)

        Dim sShotResult As String
        Dim intTimeOffClock As Integer

        ' Clock bounds depend on position: 12, 13 and 15 upward use (1, 2); 14 skips the first
        ' test and falls to (1, 3); below 6 uses (2, 3). For example, BallPosition 5 gives
        ' GetTimeOffClock(2, 3).
        If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
            intTimeOffClock = GetTimeOffClock(1, 2)
        ElseIf mWorking.BallPosition < 6 Then
            intTimeOffClock = GetTimeOffClock(2, 3)
        Else
            intTimeOffClock = GetTimeOffClock(1, 3)
        End If

        TakeTimeOff(intTimeOffClock)

        ' FoulOnPlay is read only after this call, so whatever state the call leaves in it decides
        ' every fouled branch that follows.
        sShotResult = GetShotResult()

        'Tabulate stats for player---

        If Not mWorking.FoulOnPlay Or (mWorking.FoulOnPlay And (sShotResult = "2 Points" Or
                sShotResult = "3 Points")) Then
            ' An attempt counts unless the shooter was fouled and missed. A fouled make (and-one)
            ' still counts, while a fouled miss leaves FGA unchanged.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(mWorking.BallPosition) +=
                1
            ' A defender index of zero means no defender is charged with the shot faced, and later
            ' with points allowed.
            If intDefender > 0 Then mInGameStats(mWorking.Defenders, intDefender).ShotsFaced += 1
        End If

        If sShotResult = "2 Points" Then
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM += 1
            ' Points go up before the milestone checks below, so those checks see the new total.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points += 2
            mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists += 1

            ' Possession 0 scores for the home side and 1 for the away side; any other value
            ' changes no score.
            If mWorking.Possession = 0 Then
                mWorking.ScoreHome += 2
            ElseIf mWorking.Possession = 1 Then
                mWorking.ScoreAway += 2
            End If

            ' Baskets scored when SecondsOff is 19 or more are also added to the team's fast-break
            ' points.
            If mWorking.SecondsOff >= 19 Then mTeam(mWorking.Possession).FastBreakPoints += 2

            Call UpdateExtraTeamStats(2)
            Call ShowPopup(sShotResult)

            ' After a two, a total of 10 or 11 means the scorer just crossed 10 (from 8 or 9). For
            ' example, 9 + 2 = 11 enters this branch, and the triple-double popup needs 10 assists
            ' and 10 combined rebounds as well.
            If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 10 Or
                        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 11 Then
                If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points >= 10 And
                            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists >= 10 And
                            (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs +
                            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs) >= 10 Then
                    Call SpecialPopup(mWorking.Possession,
                                              mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID,
                                              "tripledouble")
                End If
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 20 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 21 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "20pointcheck")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 30 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 31 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "30points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 40 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 41 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "40points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 50 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 51 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "50points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 60 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 61 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "60points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 70 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 71 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "70points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 10 Then
                ' Assister milestones are reached only when no scorer window matched. When the
                ' scorer enters the 10-point window but misses the triple-double, the assister's
                ' check is skipped for that make.
                If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Points >= 10 And
                            mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists >= 10 And
                            (mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).DRebs +
                            mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).ORebs) >= 10 Then
                    Call SpecialPopup(mWorking.Possession,
                                              mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID,
                                              "tripledouble")
                End If
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 15 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID,
                                          "15assists")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 20 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID,
                                          "20assists")
            End If
        ElseIf sShotResult = "3 Points" Then
            ' A made three adds FGA3 here because the attempt block above only adds FGA; missed
            ' threes get FGA3 in the branch further down.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM3 += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points += 3
            mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists += 1

            If mWorking.Possession = 0 Then
                mWorking.ScoreHome += 3
            ElseIf mWorking.Possession = 1 Then
                mWorking.ScoreAway += 3
            End If

            If mWorking.SecondsOff >= 19 Then mTeam(mWorking.Possession).FastBreakPoints += 3

            Call UpdateExtraTeamStats(3)
            Call ShowPopup(sShotResult)

            ' Threes use windows of three values, since a single make can jump up to three. For
            ' example, 7 + 3 = 10 and 9 + 3 = 12 both land in the 10–12 window.
            If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 10 Or
                        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 11 Or
                        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 12 Then
                If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points >= 10 And
                            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists >= 10 And
                            (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs +
                            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs) >= 10 Then
                    Call SpecialPopup(mWorking.Possession,
                                              mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID,
                                              "tripledouble")
                End If
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 20 Or
                        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 21 Or
                        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 22 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "20pointcheck")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 30 Or
                        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 31 Or
                        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 32 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "30points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 40 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 41 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 42 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "40points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 50 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 51 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 52 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "50points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 60 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 61 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 62 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "60points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 70 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 71 _
                        Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 72 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "70points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 10 Then
                If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Points >= 10 And
                            mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists >= 10 And
                            (mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).DRebs +
                            mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).ORebs) >= 10 Then
                    Call SpecialPopup(mWorking.Possession,
                                              mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID,
                                              "tripledouble")
                End If
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 15 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID,
                                          "15assists")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 20 Then
                Call SpecialPopup(mWorking.Possession,
                                          mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID,
                                          "20assists")
            End If
        ElseIf (sShotResult = "Miss" Or sShotResult = "Block" Or sShotResult = "Block2") And mWorking.BallPosition <= 5 And
                Not mWorking.FoulOnPlay And ThreeFactor > 0 Then
            ' Made threes add FGA3 above. A missed or blocked shot from positions 0 to 5 counts as
            ' a three-point attempt only with no foul and a positive ThreeFactor.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 += 1
        End If

        ' Stays zero for misses and blocks, which skips the made-shot location stat, points
        ' allowed and the on/off-floor totals.
        Dim nPoints As Integer = 0

        If sShotResult = "2 Points" Or sShotResult = "3 Points" Then
            If sShotResult = "2 Points" Then
                nPoints = 2
            Else
                nPoints = 3
            End If
            ' Uses the same position index as FGLocA, so makes and attempts per location line up
            ' for percentages.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(mWorking.BallPosition) +=
                1
            If intDefender > 0 Then mInGameStats(mWorking.Defenders, intDefender).PointsAllowed += nPoints
        End If

        If nPoints > 0 Then
            Dim intCounter As Integer
            Dim intCounter2 As Integer
            Dim blnFound As Boolean

            ' Slots 1 to 5 are the players on the court. On a made three, each of the five scorers
            ' gains 3 OnFloor and each of the five defenders loses 3.
            For intCounter = 1 To 5
                mInGameStats(mWorking.Possession, intCounter).OnFloor += nPoints
                mInGameStats(mWorking.Defenders, intCounter).OnFloor -= nPoints
            Next

            ' Each of the 12 roster slots is matched by PlayerID against the five in-game slots.
            ' Players not found are on the bench and get the same total in mStats OffFloor, with
            ' plus for the scoring side and minus for the defending side.
            For intCounter = 1 To 12
                blnFound = False

                For intCounter2 = 1 To 5
                    If mPlayers(mWorking.Possession, intCounter).PlayerID =
                                mInGame(mWorking.Possession, intCounter2).PlayerID Then blnFound = True
                Next
                If Not blnFound Then mStats(mWorking.Possession, intCounter).OffFloor +=
                            nPoints
                ' Reset between the offense and defense scans so that a match on one side does not
                ' carry over to the other.
                blnFound = False

                For intCounter2 = 1 To 5
                    If mPlayers(mWorking.Defenders, intCounter).PlayerID =
                                mInGame(mWorking.Defenders, intCounter2).PlayerID Then blnFound = True
                Next
                If Not blnFound Then mStats(mWorking.Defenders, intCounter).OffFloor -=
                            nPoints
            Next
        End If

        ' A fouled block credits no block and shows no popup; the block stat goes to intDefender
        ' or intDefender2 depending on the result string.
        If sShotResult = "Block" And Not mWorking.FoulOnPlay Then
            mInGameStats(mWorking.Defenders, intDefender).Blocks += 1
            Call ShowPopup(sShotResult)
        ElseIf sShotResult = "Block2" And Not mWorking.FoulOnPlay Then
            mInGameStats(mWorking.Defenders, intDefender2).Blocks += 1
            Call ShowPopup(sShotResult)
        End If

        'Determine next set of buttons to display---

        mPossession.PlayResult = sShotResult
        ' Stored with the result so that later stages of the possession know the shot has been
        ' resolved.
        mPossession.PlayStage += 1
        Dim sTemp As String

        ' Each of the five result strings maps to its own play-by-play key; any other result
        ' writes nothing.
        If sShotResult = "2 Points" Then
            sTemp = "Made2"
            Call DisplayPBP(sTemp)
        ElseIf sShotResult = "3 Points" Then
            sTemp = "Made3"
            Call DisplayPBP(sTemp)
        ElseIf sShotResult = "Miss" Then
            sTemp = "Missed"
            Call DisplayPBP(sTemp)
        ElseIf sShotResult = "Block" Then
            sTemp = "Blocked"
            Call DisplayPBP(sTemp)
        ElseIf sShotResult = "Block2" Then
            sTemp = "Blocked2"
            Call DisplayPBP(sTemp)
        End If

        ' An unfouled miss or block goes to a rebound, but only the miss plays the miss animation.
        If (sShotResult = "Block" Or sShotResult = "Block2" Or sShotResult = "Miss") _
                    And Not mWorking.FoulOnPlay Then
            mPossession.PlayFlag = "ReboundBall"
            If sShotResult = "Miss" AndAlso FastForward = False Then
                sMoveType = "ShotMiss"
                MoveLoop()
            End If
        ElseIf mWorking.FoulOnPlay Then
            ' On a foul, substitutions are checked before free throws whatever the shot result; a
            ' fouled block sets ShootFreeThrow with no animation.
            CheckForSubs()
            mPossession.PlayFlag = "ShootFreeThrow"
            If sShotResult = "Miss" Then
                If FastForward = False Then
                    sMoveType = "ShotMiss"
                    MoveLoop()
                End If
            ElseIf (sShotResult = "2 Points" Or sShotResult = "3 Points") AndAlso FastForward = False Then
                sMoveType = "ShotMake2"
                MoveLoop()
            End If
        Else
            ' Only an unfouled make reaches here, so the ball changes hands at once and no free
            ' throws are shot.
            mWorking.BasketScored = True
            Call NewPossession()
            mPossession.PlayFlag = "ContinuePossession"
            If FastForward = False Then
                sMoveType = "ShotMake"
                MoveLoop()
            End If
        End If

        Dim sType As String

        ' Sound follows the result alone, not the foul: a made two is a dunk, then a layup,
        ' otherwise a plain make. Blocks play no sound.
        If sShotResult = "2 Points" Then
            If bDunkMade Then
                sType = "dunk"
                PlayGameSound(sType)
            ElseIf bLayupMade Then
                sType = "layup"
                PlayGameSound(sType)
            Else
                sType = "make"
                PlayGameSound(sType)
            End If
        Else
            If sShotResult = "3 Points" Then
                sType = "make"
                PlayGameSound(sType)
            ElseIf sShotResult = "Miss" Then
                sType = "miss"
                PlayGameSound(sType)
            End If
        End If

    End Sub

End Class
