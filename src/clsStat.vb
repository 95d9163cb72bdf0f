Option Strict Off
Option Explicit On
''' <summary>
''' One player's stat line in a stats list. The per-game and percentage fields are Object, set
''' by the code that totals the counters.
''' </summary>
Public Class clsStat
    Public SeasonID As Integer
    ''' <summary>
    ''' Team is a String rather than an Integer ID, and it is reached only through GetTeam and
    ''' SetTeam. It holds Nothing until it is set.
    ''' </summary>
    Private Team As String
    Public PlayerID As Integer
    Public G As Integer
    Public GS As Integer
    Public Minutes As Integer
    ''' <summary>
    ''' Each Object field holds Nothing until the totals are computed. Reading one before that gives
    ''' Nothing, not 0.
    ''' </summary>
    Public MPG As Object
    Public FGA As Integer
    Public FGM As Integer
    Public FGPct As Object
    Public FTA As Integer
    Public FTM As Integer
    Public FTPct As Object
    Public FG3PA As Integer
    Public FG3PM As Integer
    Public FG3PPct As Object
    Public Points As Integer
    Public PPG As Object
    Public Assists As Integer
    Public APG As Object
    Public ORebs As Integer
    Public DRebs As Integer
    Public ORPG As Object
    Public DRPG As Object
    Public RPG As Object
    Public Steals As Integer
    Public SPG As Object
    Public Blocks As Integer
    Public BPG As Object
    Public Turnovers As Integer
    Public TOPG As Object
    Public DQ As Integer
    Public DoubleDoubles As Integer
    Public TripleDoubles As Integer
    Public Ejections As Integer
    Public Fouls As Integer
    ''' <summary>
    ''' FGLocA and FGLocM each have upper bound 16, which gives 17 slots, 0 to 16. Any other index
    ''' raises IndexOutOfRangeException.
    ''' </summary>
    Private FGLocA(16) As Integer
    Private FGLocM(16) As Integer
    Public Touches As Integer
    Public OnFloor As Integer
    Public OffFloor As Integer
    Public DrivesFaced As Integer
    Public DrivesStopped As Integer
    Public ShotsFaced As Integer
    Public PointsAllowed As Integer
    Public TOForced As Integer
    Public Charges As Integer
    Public Techs As Integer

    Public Function GetTeam() As String
        GetTeam = Team
    End Function

    Public Sub SetTeam(ByVal sTeam As String)
        Team = sTeam
    End Sub

    Public Function GetFGLocA(ByVal iIndex As Integer) As Integer
        GetFGLocA = FGLocA(iIndex)
    End Function

    Public Sub SetFGLocA(ByVal iFGLocA As Integer, ByVal iIndex As Integer)
        FGLocA(iIndex) = iFGLocA
    End Sub

    Public Function GetFGLocM(ByVal iIndex As Integer) As Integer
        GetFGLocM = FGLocM(iIndex)
    End Function

    ''' <summary>
    ''' The value comes first and the index second, so SetFGLocM(3, 16) writes 3 into the last slot.
    ''' </summary>
    Public Sub SetFGLocM(ByVal iFGLocM As Integer, ByVal iIndex As Integer)
        FGLocM(iIndex) = iFGLocM
    End Sub

End Class
