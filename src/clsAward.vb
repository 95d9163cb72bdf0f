Option Strict Off
Option Explicit On
''' <summary>
''' One award given to a player.
''' </summary>
Public Class clsAward
    ''' <summary>
    ''' PlayerID, Season, Month and Week are public fields that callers read and write directly,
    ''' with no range check in this class.
    ''' </summary>
    Public PlayerID As Integer
    Public Season As Integer
    Public Month As Integer
    Public Week As Integer
    ''' <summary>
    ''' PlayerName, TeamName and Award are reached only through the Get/Set pairs below. Each Set
    ''' stores the string as given, and each Get returns Nothing until its Set has been called.
    ''' </summary>
    Private PlayerName As String
    Private TeamName As String
    Private Award As String

    Public Function GetPlayerName() As String
        GetPlayerName = PlayerName
    End Function

    Public Sub SetPlayerName(ByVal sPlayerName As String)
        PlayerName = sPlayerName
    End Sub

    Public Function GetTeamName() As String
        GetTeamName = TeamName
    End Function

    Public Sub SetTeamName(ByVal sTeamName As String)
        TeamName = sTeamName
    End Sub

    Public Function GetAward() As String
        GetAward = Award
    End Function

    Public Sub SetAward(ByVal sAward As String)
        Award = sAward
    End Sub

End Class
