Partial Module ModGlobals
    ''' <summary>
    ''' The game about to be watched, handed from dayschedule, matchupmaker and tournamentmaker to
    ''' startinglineups and gamescreen: team IDs, jersey set (0 home, 1 away, 2 alternate), control
    ''' (0 CPU, 1 human), season of a historical side, and the mode (GamePlayType, the value
    ''' CSimEngine.GameType has for a simulated game).
    ''' </summary>
    Public GamePlayType As Integer
    Public PlayType As String
    Public HomeTeamTemp As Integer
    Public AwayTeamTemp As Integer
    Public HomeJerseyTemp As Integer
    Public AwayJerseyTemp As Integer
    Public HomeControlTemp As Integer
    Public AwayControlTemp As Integer
    Public HomeSeasonTemp As Integer
    Public AwaySeasonTemp As Integer
    Public ExhibGame As Boolean

    ''' <summary>
    ''' Set by the engine when a game is over: g_iProgress 1 ends the wait in RunSim, the scores and
    ''' the six top lines (1-3 visitor, 4-6 home) feed the day's result panel. GamePlayedID is the
    ''' schedule's GameNo of the game being played.
    ''' </summary>
    Public g_iProgress As Integer
    Public GamePlayedID As String
    Public g_HomeScore As Integer
    Public g_AwayScore As Integer
    Public g_TopPlayers(6) As Integer
    Public g_TopLines(6) As String
End Module
