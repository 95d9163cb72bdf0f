Option Strict Off
Option Explicit On
''' <summary>
''' One game of a player's game log (clsPlayer.clsGameStatsList), after GameStat_Input.
''' </summary>
Public Class clsGameStat
    Public GameDate As Integer
    ''' <summary>
    ''' Team and Opponent have setters but no getters in this class.
    ''' </summary>
    Private Team As String
    Private Opponent As String
    ''' <summary>
    ''' GameID is the key clsGameStatsList.Add stores this row under, so set it before adding.
    ''' Changing it later does not re-key the entry, and a second row with the same GameID is stored
    ''' without a key.
    ''' </summary>
    Private GameID As String
    Public PlayerID As Integer
    Public TeamID As Integer
    Public OpponentID As Integer
    Public HomeID As Integer
    Public VisitorID As Integer
    ''' <summary>
    ''' The counts are public and unchecked, and nothing here derives Points from FGM, FG3PM and
    ''' FTM, so stored totals are taken as given.
    ''' </summary>
    Public Minutes As Integer
    Public FGA As Integer
    Public FGM As Integer
    Public FTA As Integer
    Public FTM As Integer
    Public FG3PA As Integer
    Public FG3PM As Integer
    Public Points As Integer
    Public Assists As Integer
    Public ORebs As Integer
    Public DRebs As Integer
    Public Steals As Integer
    Public Blocks As Integer
    Public Turnovers As Integer
    Public Fouls As Integer
    Public PlusMinus As Integer
    Public Position As Integer
    Public Starter As Boolean
    Public Rookie As Boolean
    Public StartingPosition As Integer

    Public Sub SetTeam(ByVal sTeam As String)
        Team = sTeam
    End Sub

    Public Sub SetOpponent(ByVal sOpponent As String)
        Opponent = sOpponent
    End Sub

    Public Function GetGameID() As String
        GetGameID = GameID
    End Function

    Public Sub SetGameID(ByVal sGameID As String)
        GameID = sGameID
    End Sub

End Class
