' Resolves one shot attempt and sets which step of the possession runs next. If
' CheckForOffenseMistake reports a mistake, the possession ends as a turnover. Otherwise the
' result string from GetShotResult drives clock runoff, box-score and score updates, on/off-floor
' point tallies and play-by-play text. State is shared through mWorking, mPossession and stat
' arrays indexed by team (Possession or Defenders) and player slot. The PlayFlag set at the end
' routes play to a rebound, free throws or a new possession.
Option Strict Off
Option Explicit On

Imports RALROLIX.clsEnumerators
Imports System.Data.SQLite
Imports System.Math
Imports RALROLIX.Tables
Imports RALROLIX.TagNames


Partial Public Class CSimEngine

    ''' <summary>
    ''' Defender slot credited with the block when the result is "Block2".
    ''' </summary>
    Private intDefender2 As Integer

    ''' <summary>
    ''' Indexed by team, then roster slot 1 to 12; compared with the five mInGame slots to find
    ''' players on the bench.
    ''' </summary>
    Private mPlayers(,) As typPlayer
    Private mStats(,) As typStats

    ''' <summary>
    ''' Only used here to decide whether missed or blocked shots from ball positions 0 to 5 add a
    ''' three-point attempt; at zero or below they add none.
    ''' </summary>
    Public ThreeFactor As Integer
    Private Sub TakeShot()
        Dim bolFound As Boolean
        Dim IPM1 As Integer
        Dim IPM2 As Integer
        Dim intTime As Integer

        ' Cleared before the shot so that a foul flag left from an earlier play cannot send this
        ' play to free throws.
        mWorking.FoulOnPlay = False

        ' Turnover path: the ball is reset to position 0 and not inbounds, and the possession
        ' continues with the other team.
        If CheckForOffenseMistake() Then
            TurnoverBall()
            NewPossession()
            mWorking.IsInbounds = False
            mWorking.BallPosition = 0
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            Exit Sub
        End If

        ' The branches below compare this against "2 Points", "3 Points", "Miss", "Block" and
        ' "Block2".
        Dim strPPR As String = GetShotResult()

        ' Ball position picks the runoff range: 12 and above except 14 use (1,2), below 6 use
        ' (2,3), and 6 to 11 and 14 use (1,3); for example, position 8 calls GetTimeOffClock(1,3).
        If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
            IPM1 = 1
            IPM2 = 2
            intTime = GetTimeOffClock(IPM1, IPM2)

        ElseIf mWorking.BallPosition < 6 Then
            IPM2 = 2
            IPM1 = 3
            intTime = GetTimeOffClock(IPM2, IPM1)


        Else
            IPM1 = 1
            IPM2 = 3
            intTime = GetTimeOffClock(IPM1, IPM2)


        End If
        TakeTimeOff(intTime)
        ' An attempt is recorded unless a foul came with a shot that did not score; fouled makes
        ' still count as attempts.
        If mWorking.FoulOnPlay = False Or (mWorking.FoulOnPlay = True And (strPPR = "2 Points" Or strPPR = "3 Points")) Then

            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(mWorking.BallPosition) += 1
            If intDefender > 0 Then
                mInGameStats(mWorking.Defenders, intDefender).ShotsFaced += 1
            End If

        End If
        ' Team 0 scores for home and team 1 for away; the assist goes to PotentialAssistBy.
        If strPPR = "2 Points" Then
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points += 2
            mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists += 1
            If mWorking.Possession = 0 Then
                mWorking.ScoreHome += 2
            ElseIf mWorking.Possession = 1 Then
                mWorking.ScoreAway += 2
            End If
            ' Points count as fast-break points when SecondsOff is 19 or more.
            If mWorking.SecondsOff >= 19 Then
                mTeam(mWorking.Possession).FastBreakPoints += 2
            End If
            UpdateExtraTeamStats(2)
        ElseIf strPPR = "3 Points" Then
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
            If mWorking.SecondsOff >= 19 Then
                mTeam(mWorking.Possession).FastBreakPoints += 3
            End If
            UpdateExtraTeamStats(3)
        ElseIf (strPPR = "Miss" Or strPPR = "Block" Or strPPR = "Block2") And mWorking.BallPosition <= 5 And Not mWorking.FoulOnPlay And ThreeFactor > 0 Then
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 += 1
        End If

        ' Stays 0 for misses and blocks, so the on/off block below is skipped.
        Dim intPoints As Integer = 0
        If strPPR = "2 Points" Or strPPR = "3 Points" Then
            If strPPR = "2 Points" Then
                intPoints = 2
            Else
                intPoints = 3
            End If
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(mWorking.BallPosition) += 1
            If intDefender > 0 Then
                mInGameStats(mWorking.Defenders, intDefender).PointsAllowed += intPoints
            End If
        End If

        If intPoints > 0 Then
            ' For slots 1 to 5, a made three adds 3 to each scoring player's OnFloor tally and
            ' subtracts 3 from each defender's.
            For x As Integer = 1 To 5
                mInGameStats(mWorking.Possession, x).OnFloor += intPoints
                mInGameStats(mWorking.Defenders, x).OnFloor -= intPoints
            Next

            ' Each of the 12 roster players on both teams whose PlayerID matches none of the five
            ' on the floor gets the same swing in mStats.OffFloor.
            For x As Integer = 1 To 12
                bolFound = False
                For y As Integer = 1 To 5
                    If mPlayers(mWorking.Possession, x).PlayerID = mInGame(mWorking.Possession, y).PlayerID Then
                        bolFound = True
                    End If
                Next
                If bolFound = False Then
                    mStats(mWorking.Possession, x).OffFloor += intPoints
                End If

                bolFound = False
                For y As Integer = 1 To 5
                    If mPlayers(mWorking.Defenders, x).PlayerID = mInGame(mWorking.Defenders, y).PlayerID Then
                        bolFound = True
                    End If
                Next
                If bolFound = False Then
                    mStats(mWorking.Defenders, x).OffFloor -= intPoints
                End If
            Next

        End If

        ' Blocks are credited only when there was no foul: "Block" goes to intDefender and
        ' "Block2" goes to intDefender2.
        If strPPR = "Block" And Not mWorking.FoulOnPlay Then
            mInGameStats(mWorking.Defenders, intDefender).Blocks += 1
        ElseIf strPPR = "Block2" And Not mWorking.FoulOnPlay Then
            mInGameStats(mWorking.Defenders, intDefender2).Blocks += 1
        End If

        mPossession.PlayResult = strPPR
        If strPPR = "2 Points" Then
            DisplayPBP("Made2")
        ElseIf strPPR = "3 Points" Then
            DisplayPBP("Made3")
        ElseIf strPPR = "Miss" Then
            DisplayPBP("Missed")
        ElseIf strPPR = "Block" Then
            DisplayPBP("Blocked")
        ElseIf strPPR = "Block2" Then
            DisplayPBP("Blocked2")
        End If

        mPossession.PlayStage += 1

        ' A clean miss or block goes to a rebound. A foul goes to free throws after a substitution
        ' check, even if the shot scored. A clean make sets BasketScored and starts a new
        ' possession.
        If (strPPR = "Block" Or strPPR = "Block2" Or strPPR = "Miss") And Not mWorking.FoulOnPlay Then

            mPossession.PlayFlag = "ReboundBall"
        ElseIf mWorking.FoulOnPlay = True Then
            CheckForSubs()
            mPossession.PlayFlag = "ShootFreeThrow"
        Else
            mWorking.BasketScored = True
            NewPossession()
            mPossession.PlayFlag = "ContinuePossession"
        End If
    End Sub

End Class
