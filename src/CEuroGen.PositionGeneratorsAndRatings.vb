Option Strict Off
Option Explicit On

Partial Public Class CEuroGen

    ''' <summary>
    ''' The other positions' generators, built as PGGenerator builds the point guard: a random
    ''' source row of the position gives the play style, the points left by PlayerGenerator are
    ''' spread on offensive and defensive rebounds, blocks, steals and passing by the position's
    ''' weights, then handling, fouls drawn and discipline.
    ''' </summary>
    Public Sub SGGenerator(oPlayer As clsPlayer)
        PositionGenerator(oPlayer, 2, New Integer() {5, 20, 25, 50, 0, 12, 10, 22, 20, 45}, 55, 70)
    End Sub

    Public Sub SFGenerator(oPlayer As clsPlayer)
        PositionGenerator(oPlayer, 3, New Integer() {8, 25, 30, 55, 2, 15, 8, 20, 12, 35}, 45, 65)
    End Sub

    Public Sub PFGenerator(oPlayer As clsPlayer)
        PositionGenerator(oPlayer, 4, New Integer() {15, 35, 45, 70, 8, 25, 5, 14, 8, 25}, 35, 55)
    End Sub

    Public Sub CGenerator(oPlayer As clsPlayer)
        PositionGenerator(oPlayer, 5, New Integer() {20, 40, 50, 75, 15, 35, 3, 10, 5, 18}, 30, 48)
    End Sub

    ''' <summary>
    ''' iWeights holds low/high raw weights for OReb, DReb, Block, Steal and Passing in turn.
    ''' </summary>
    Private Sub PositionGenerator(ByVal oPlayer As clsPlayer, ByVal iPos As Integer, ByVal iWeights() As Integer, ByVal iHandlingLow As Integer, ByVal iHandlingHigh As Integer)
        Dim iTemp(6) As Integer
        Dim i As Integer

        iSourceCount = g_playercreationDB.loadDataListSQL("SELECT count (*) as total FROM Players")(0)("total")
        bSourceOK = False
        Do Until bSourceOK
            iSourceChosen = RandomRange(1, iSourceCount)
            bSourceOK = (g_playercreationDB.loadDataListSQL("SELECT * FROM Players WHERE PlayerID = " & iSourceChosen)(0)("Position") = iPos)
        Loop
        SetPlayStyle(oPlayer, iSourceChosen)

        For i = 1 To 5
            iTemp(i) = RandomRange(iWeights(i * 2 - 2), iWeights(i * 2 - 1))
            iTemp(6) = iTemp(6) + iTemp(i)
        Next i
        For i = 1 To 5
            iTemp(i) = Int((iTemp(i) / iTemp(6)) * 100)
        Next i

        With oPlayer
            .SetOReb(Int(((iTemp(1) / 100) * dPointsAvail / 4.5) * 70 + 30), 2)
            .SetDReb(Int(((iTemp(2) / 100) * dPointsAvail / 11) * 70 + 30), 2)
            .SetBlock(Int(((iTemp(3) / 100) * dPointsAvail / 3.5) * 70 + 30), 2)
            .SetSteal(Int(((iTemp(4) / 100) * dPointsAvail / 2.5) * 70 + 30), 2)
            .SetPassing(Int(((iTemp(5) / 100) * dPointsAvail / 11) * 70 + 30), 2)
            .SetHandling(RandomRange(iHandlingLow, iHandlingHigh), 2)
            If .GetScoring(2) >= 80 Then
                .SetDrawFoul(RandomRange(9, 15), 2)
            ElseIf .GetScoring(2) >= 65 Then
                .SetDrawFoul(RandomRange(7, 15), 2)
            Else
                .SetDrawFoul(RandomRange(2, 10), 2)
            End If
            If RandomRange(1, 100) <= 3 Then .SetDiscipline(RandomRange(30, 99), 2) Else .SetDiscipline(RandomRange(70, 84), 2)
        End With
    End Sub

    ''' <summary>
    ''' Current ratings, position flags and credits from the potentials, as for the development
    ''' league's players (CRookieGen.SetInitialDLRatings).
    ''' </summary>
    Private Sub SetInitialRatings(oPlayer As clsPlayer)
        Dim oGen As New CRookieGen
        oGen.SetInitialDLRatings(oPlayer)
    End Sub

    ''' <summary>
    ''' A year of development: each current rating closes part of the gap to its potential, 10% plus
    ''' 5% per European season, shifted by one random -10 to +10 percent for all ratings.
    ''' </summary>
    Private Sub DevelopPlayer(oPlayer As clsPlayer)
        Dim dRate As Double = 0.1 + 0.05 * oPlayer.GetExperience(2) + (RandomRange(0, 20) - 10) / 100
        Dim iCurrent As Integer

        For Each sRating As String In New String() {"FG_RA", "FG_ITP", "FG_MID", "FG_COR", "FG_ATB", "FT", "Scoring", "Passing", "Handling", "OReb", "DReb", "Block", "Steal", "Defender", "Discipline", "DrawFoul", "BballIQ"}
            iCurrent = CallByName(oPlayer, "Get" & sRating, CallType.Method, 1)
            CallByName(oPlayer, "Set" & sRating, CallType.Method, iCurrent + Int((CallByName(oPlayer, "Get" & sRating, CallType.Method, 2) - iCurrent) * dRate), 1)
        Next
    End Sub

End Class
