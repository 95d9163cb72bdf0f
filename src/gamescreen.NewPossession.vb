' Starts a new possession by fatiguing players, refreshing the web UI's offense, defense and
' matchup views, swapping which team index attacks and which defends, and clearing per-possession
' play state. It then sends the UI a Y/N timeout flag for each team and restores every on-court
' defensive matchup to its original assignment.
Option Explicit On
Imports System.Data.SQLite
Imports Steamworks

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

#Region "Definitions"

#End Region
#Region "Games"

    Private Sub NewPossession()
        Dim tmpS As String
        Dim tmpS2 As String
        Dim i As Integer
        Dim j As Integer


        'fatigue the players on the previous possession
        FatiguePlayers()

        g_webUI.executeJavaScript("vbUpdateFromOff()")
        g_webUI.executeJavaScript("vbUpdateFromDef()")
        g_webUI.executeJavaScript("vbUpdateFromMatchups()")


        mWorking.BallPosition = 0
        mWorking.PotentialAssistBy = 0
        Call ResetShotClock(True)
        ' Swaps the two team indexes with i as a temporary, so Possession 0 and Defenders 1 become
        ' Possession 1 and Defenders 0.
        i = mWorking.Possession
        mWorking.Possession = mWorking.Defenders
        mWorking.Defenders = i
        mWorking.IsNewPossession = True
        mWorking.TimeOffClock = 0
        ' IsInbounds is cleared only after a made basket; otherwise it keeps its earlier value.
        If mWorking.BasketScored Then
            mWorking.IsInbounds = False
        End If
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

        ShootingTeam = 0
        ShootingPlayer = 0

        'should timeout flag be turned off?
        TimeOutFlag = False
        TimeOutTeam = -1

        'has putback been processed?
        bPutback = False


        ' Home is team 0 and visitor team 1, so only the team now on offense can get "Y", and only
        ' if it is human-controlled with timeouts left.
        If HomeControl = 1 And mWorking.Possession = 0 Then
            If mWorking.HomeTimeOuts > 0 Then
                tmpS = "Y"
            Else
                tmpS = "N"
            End If
        Else
            tmpS = "N"
        End If
        If VisitorControl = 1 And mWorking.Possession = 1 Then
            If mWorking.AwayTimeOuts > 0 Then
                tmpS2 = "Y"
            Else
                tmpS2 = "N"
            End If
        Else
            tmpS2 = "N"
        End If
        g_webUI.executeJavaScript("vbUpdateTimeout('" & tmpS & "', '" & tmpS2 & "')")

        ' Covers both teams and on-court slots 1 to 5; slot 0 is not touched here.
        For i = 0 To 1
            For j = 1 To 5
                mInGame(i, j).DefendedBy = mInGame(i, j).DefendedByOrig
            Next j
        Next i

    End Sub

#End Region
End Class
