Option Strict Off
Option Explicit On
''' <summary>
''' One team's season totals and those of its opponents, with the per-lineup combinations and
''' their stats (column = lineup).
''' </summary>
Public Class clsTeamStat
    ''' <summary>
    ''' TeamID is the key that clsTeamStatsList files the entry under. It must therefore be set
    ''' before Add, and it must be unique within that list.
    ''' </summary>
    Public TeamID As Integer
    Public TeamG As Integer
    Public TeamFGA As Integer
    Public TeamFGM As Integer
    Public TeamFTA As Integer
    Public TeamFTM As Integer
    Public TeamFG3PA As Integer
    Public TeamFG3PM As Integer
    Public TeamPoints As Integer
    Public TeamAssists As Integer
    Public TeamOffRebounds As Integer
    Public TeamDefRebounds As Integer
    Public TeamSteals As Integer
    Public TeamBlocks As Integer
    Public TeamTurnovers As Integer
    Public OpponentFGA As Integer
    Public OpponentFGM As Integer
    Public OpponentFTA As Integer
    Public OpponentFTM As Integer
    Public OpponentFG3PA As Integer
    Public OpponentFG3PM As Integer
    Public OpponentPoints As Integer
    Public OpponentAssists As Integer
    Public OpponentOffRebounds As Integer
    Public OpponentDefRebounds As Integer
    Public OpponentSteals As Integer
    Public OpponentBlocks As Integer
    Public OpponentTurnovers As Integer
    ''' <summary>
    ''' LineupCombo(5, 500) has rows 0 to 5 and lineups 0 to 500, which is 6 by 501 slots.
    ''' LineupStat(22, 500) has rows 0 to 22 over the same 501 lineups, stored as 64-bit Long.
    ''' </summary>
    Private LineupCombo(5, 500) As Integer
    Private LineupStat(22, 500) As Long

    Public Function GetLineupCombo(ByVal iRow As Integer, ByVal iLineup As Integer) As Integer
        GetLineupCombo = LineupCombo(iRow, iLineup)
    End Function

    ''' <summary>
    ''' Arguments go in the order value, row, lineup. For example, SetLineupCombo(12, 1, 3) stores
    ''' 12 at row 1 of lineup 3. A row above 5 or a lineup above 500 raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Sub SetLineupCombo(ByVal iLineupCombo As Integer, ByVal iRow As Integer, ByVal iLineup As Integer)
        LineupCombo(iRow, iLineup) = iLineupCombo
    End Sub

    Public Function GetLineupStat(ByVal iRow As Integer, ByVal iLineup As Integer) As Long
        GetLineupStat = LineupStat(iRow, iLineup)
    End Function

    ''' <summary>
    ''' This uses the same argument order as SetLineupCombo, but the row may go up to 22 here.
    ''' Because each slot is a Long, it can hold values beyond the Integer limit of 2147483647.
    ''' </summary>
    Public Sub SetLineupStat(ByVal lLineupStat As Long, ByVal iRow As Integer, ByVal iLineup As Integer)
        LineupStat(iRow, iLineup) = lLineupStat
    End Sub

End Class
