Partial Module ModGlobals
    ''' <summary>
    ''' The tournament being played: its file name in app/disk/tournaments (name.trn), and the
    ''' Scores row of the game picked by tournamentmaker.loadNextGame (seeds, region, game number),
    ''' which gamescreen.UpdateTournament writes the result back to.
    ''' </summary>
    Public TMFile As String
    Public iTMHome As Integer
    Public iTMAway As Integer
    Public iTMHomeSeed As Integer
    Public iTMAwaySeed As Integer
    Public iTMRegion As Integer
    Public iTMGameNumber As Integer
End Module
