Partial Module ModGlobals
    ''' <summary>
    ''' GameID of the game the box score shows; a boxscore-link's boxscoreID.
    ''' </summary>
    Public g_SelectedBox As String
    ''' <summary>
    ''' Player the player card shows, and his slot in CardOrder when the card steps through a list.
    ''' </summary>
    Public g_SelectedPID As Integer
    Public CardLocation As Integer
    ''' <summary>
    ''' Commissioner rights while a multiplayer user is logged in.
    ''' </summary>
    Public MPCommishLogin As Boolean
    ''' <summary>
    ''' User logged in before the switch to the commissioner.
    ''' </summary>
    Public LastUser As Integer
    Public ExitSkip As Boolean
    Public SteamUnload As Boolean
    ''' <summary>
    ''' Where the trade page was opened from ("trades", "draft", "sim"), and whether it shows an
    ''' offer made to the user.
    ''' </summary>
    Public TradeCameFrom As String
    Public IncomingTrade As Boolean
    ''' <summary>
    ''' Draft pool the scouting page lists: 0 the league's own, else a college of the linked
    ''' college-game league.
    ''' </summary>
    Public CollegeView As Integer

    Private mUseDashboardName As Boolean?

    ''' <summary>
    ''' Dashboards named by player instead of position; the app-wide DashboardByName setting of
    ''' gamesettings.db, read the first time it is needed.
    ''' </summary>
    Public Property g_UseDashboardName As Boolean
        Get
            If Not mUseDashboardName.HasValue Then
                mUseDashboardName = False
                Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db")
                    cn.Open()
                    Using cmd As New System.Data.SQLite.SQLiteCommand("SELECT DashboardByName FROM Settings", cn)
                        Dim o As Object = cmd.ExecuteScalar()
                        If o IsNot Nothing AndAlso Not IsDBNull(o) Then mUseDashboardName = CBool(o)
                    End Using
                End Using
            End If
            Return mUseDashboardName.Value
        End Get
        Set(ByVal value As Boolean)
            mUseDashboardName = value
        End Set
    End Property

    ''' <summary>
    ''' Text of a development instruction: the tens digit is the shot type to work on, the units
    ''' digit the one it takes from (1 post-ups, 2 catch-and-shoot, 3 pull-ups, 4 drive shots,
    ''' 5 drive-and-kick).
    ''' </summary>
    Public Function GetSuggestionName(ByVal iSuggestionID As Integer) As String
        Dim sShots() As String = {"", "Post-Ups", "Catch & Shoot", "Pull-Ups", "Drive Shots", "Drive & Kick"}
        Dim iFocus As Integer = iSuggestionID \ 10
        Dim iExpense As Integer = iSuggestionID Mod 10
        If iFocus < 1 Or iFocus > 5 Or iExpense < 1 Or iExpense > 5 Then Return ""
        Return "More " & sShots(iFocus) & ", fewer " & sShots(iExpense)
    End Function
End Module
