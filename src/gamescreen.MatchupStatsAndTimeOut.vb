' Loads defensive matchups from the strategy page's JSON, updates the running team and game stats
' after a score, and decides when a scripted timeout is called. loadUpdateFromStrategyMatchupPage
' fills DefendedBy, DefendedByOrig and Doubled for five slots on each side of mInGame.
' UpdateExtraTeamStats reads the already updated scores in mWorking, plus
' mPossession.SecondChance, and writes into mTeam and mWorking. CheckForTimeOut sets TimeOutTeam
' before each TimeOut call, so TimeOut can read which side is calling.
Imports System.Threading
Imports ElectricUI


Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Of this structure, only SecondChance is read here; it decides whether points also count as
    ''' second-chance points.
    ''' </summary>
    Private mPossession As typPossession
    ''' <summary>
    ''' Holds 0 or 1 and is set just before each TimeOut call in CheckForTimeOut.
    ''' </summary>
    Public TimeOutTeam As Integer


    ''' <summary>
    ''' Row 0 is filled from keys with a "v" prefix and row 1 from keys with an "h" prefix, in slots
    ''' 1 to 5; slot 0 is never touched. If a lookup yields Nothing, CInt turns it into 0. The
    ''' function always returns Nothing.
    ''' </summary>
    Public Function loadUpdateFromStrategyMatchupPage(webui As WebUI, jsonObj As Object) As Object

        ' Both fields read the same key, so right after this call DefendedByOrig and DefendedBy
        ' are equal.
        mInGame(0, 1).DefendedByOrig = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdef1", Nothing))
        mInGame(0, 1).DefendedBy = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdef1", Nothing))
        mInGame(0, 1).Doubled = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdbl1", Nothing))
        mInGame(0, 2).DefendedByOrig = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdef2", Nothing))
        mInGame(0, 2).DefendedBy = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdef2", Nothing))
        mInGame(0, 2).Doubled = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdbl2", Nothing))
        mInGame(0, 3).DefendedByOrig = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdef3", Nothing))
        mInGame(0, 3).DefendedBy = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdef3", Nothing))
        mInGame(0, 3).Doubled = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdbl3", Nothing))
        mInGame(0, 4).DefendedByOrig = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdef4", Nothing))
        mInGame(0, 4).DefendedBy = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdef4", Nothing))
        mInGame(0, 4).Doubled = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdbl4", Nothing))

        mInGame(0, 5).DefendedByOrig = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdef5", Nothing))
        mInGame(0, 5).DefendedBy = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdef5", Nothing))
        mInGame(0, 5).Doubled = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "vdbl5", Nothing))

        ' Same pattern as row 0, using the hdefN and hdblN keys.
        mInGame(1, 1).DefendedByOrig = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdef1", Nothing))
        mInGame(1, 1).DefendedBy = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdef1", Nothing))
        mInGame(1, 1).Doubled = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdbl1", Nothing))
        mInGame(1, 2).DefendedByOrig = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdef2", Nothing))
        mInGame(1, 2).DefendedBy = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdef2", Nothing))
        mInGame(1, 2).Doubled = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdbl2", Nothing))
        mInGame(1, 3).DefendedByOrig = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdef3", Nothing))
        mInGame(1, 3).DefendedBy = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdef3", Nothing))
        mInGame(1, 3).Doubled = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdbl3", Nothing))
        mInGame(1, 4).DefendedByOrig = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdef4", Nothing))
        mInGame(1, 4).DefendedBy = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdef4", Nothing))
        mInGame(1, 4).Doubled = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdbl4", Nothing))

        mInGame(1, 5).DefendedByOrig = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdef5", Nothing))
        mInGame(1, 5).DefendedBy = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdef5", Nothing))
        mInGame(1, 5).Doubled = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "hdbl5", Nothing))
        Return Nothing
    End Function


    ''' <summary>
    ''' Expects the scores in mWorking to already include intPts, because the lead-change test
    ''' subtracts intPts to rebuild the score from before the basket. intPts is passed ByRef but is
    ''' never changed.
    ''' </summary>
    Private Sub UpdateExtraTeamStats(ByRef intPts As Integer)
        ' Only two-point scores with BallPosition at 12 or more count as paint points, so a three
        ' or a free throw never adds here.
        If (mWorking.BallPosition >= 12 And intPts = 2) Then
            mTeam(mWorking.Possession).PointsInPaint = mTeam(mWorking.Possession).PointsInPaint + intPts
        End If
        If (mPossession.SecondChance = True) Then
            mTeam(mWorking.Possession).SecondChancePoints = mTeam(mWorking.Possession).SecondChancePoints + intPts
        End If
        ' A possession of 0 is checked against ScoreHome over ScoreAway and updates mTeam(0); any
        ' other value uses the reverse comparison and mTeam(1).
        If (mWorking.Possession = 0) Then
            If (mWorking.ScoreHome > mWorking.ScoreAway) Then
                If (mWorking.ScoreHome - mWorking.ScoreAway > mTeam(0).BiggestLead) Then
                    mTeam(0).BiggestLead = mWorking.ScoreHome - mWorking.ScoreAway
                End If
                ' This counts a basket that leaves the scoring side ahead after it was level or
                ' behind. Example: home 50, away 49, intPts 2 gives 48 <= 49, so LeadChanges goes
                ' up; from 48-48, a basket to 50-48 also counts.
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

        ' This runs for either side, so any score that leaves the game level adds a tie.
        If (mWorking.ScoreHome = mWorking.ScoreAway) Then
            mWorking.Ties = mWorking.Ties + 1
        End If
    End Sub


    ''' <summary>
    ''' At most one branch fires per call. Each branch needs the quarter, a minutes ceiling and
    ''' exact timeout counts, and the side with the higher count is chosen: 0 when HomeTimeOuts is
    ''' larger, 1 when AwayTimeOuts is, and 0 on a tie.
    ''' </summary>
    Public Sub CheckForTimeOut()

        ' For any GamePlayType above 4, no automatic timeout is called.
        If GamePlayType > 4 Then Return


        ' First quarter, 5 minutes or less, neither counter below 6: side 0 calls.
        If mWorking.Quarter = 1 And mWorking.Minutes <= 5 And mWorking.HomeTimeOuts = 6 And mWorking.AwayTimeOuts = 6 Then
            TimeOutTeam = 0
            TimeOut()
        ElseIf mWorking.Quarter = 2 And mWorking.Minutes <= 8 And mWorking.HomeTimeOuts = 5 And mWorking.AwayTimeOuts = 6 Then
            TimeOutTeam = 1
            TimeOut()
        ElseIf mWorking.Quarter = 2 And mWorking.Minutes <= 8 And mWorking.HomeTimeOuts = 6 And mWorking.AwayTimeOuts < 6 Then
            TimeOutTeam = 0
            TimeOut()
        ElseIf mWorking.Quarter = 2 And mWorking.Minutes <= 5 And mWorking.HomeTimeOuts = 5 And mWorking.AwayTimeOuts = 5 Then
            TimeOutTeam = 0
            TimeOut()
        ElseIf mWorking.Quarter = 2 And mWorking.Minutes <= 5 And mWorking.HomeTimeOuts < 5 And mWorking.AwayTimeOuts = 6 Then
            TimeOutTeam = 1
            TimeOut()

        ElseIf mWorking.Quarter = 3 And mWorking.Minutes <= 5 And mWorking.HomeTimeOuts = 4 And mWorking.AwayTimeOuts = 5 Then
            TimeOutTeam = 1
            TimeOut()
        ElseIf mWorking.Quarter = 3 And mWorking.Minutes <= 5 And mWorking.HomeTimeOuts = 5 And mWorking.AwayTimeOuts = 4 Then
            TimeOutTeam = 0
            TimeOut()

        ElseIf mWorking.Quarter = 4 And mWorking.Minutes <= 8 And mWorking.HomeTimeOuts = 3 And mWorking.AwayTimeOuts = 3 Then
            ' The fourth quarter branches expect lower counts, 3 or 2, so they only match once
            ' both counters have dropped that far.
            TimeOutTeam = 0
            TimeOut()
        ElseIf mWorking.Quarter = 4 And mWorking.Minutes <= 5 And mWorking.HomeTimeOuts = 2 And mWorking.AwayTimeOuts = 3 Then
            TimeOutTeam = 1
            TimeOut()
        ElseIf mWorking.Quarter = 4 And mWorking.Minutes <= 5 And mWorking.HomeTimeOuts = 3 And mWorking.AwayTimeOuts = 2 Then
            TimeOutTeam = 0
            TimeOut()
        End If


    End Sub

End Class
