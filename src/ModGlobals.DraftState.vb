Partial Module ModGlobals
    ''' <summary>
    ''' College draft: the team (TeamList index) holding each overall pick, 1 to NumTeams * 2
    ''' (collegedraft ReDims it), and the round being drafted (1, 2; 3 once the draft is over).
    ''' </summary>
    Public intOrder() As Integer
    Public CollegeDraftRound As Integer
    ''' <summary>
    ''' DraftTradeOffers slot the draft's trade screen shows (0 for a new offer from the user).
    ''' </summary>
    Public iCollegeDraftTradeSelected As Integer
    ''' <summary>
    ''' A trade between the draft and the trade screen: slot 0 the team, 1 to 5 what it gives.
    ''' </summary>
    Public Trading1(5) As Integer
    Public Trading2(5) As Integer
    Public DraftTradeMade As Boolean
    ''' <summary>
    ''' War room: the GM's team, the player he picks, the best prospect at each position 1 to 5, and
    ''' the team on the clock for the scouting views.
    ''' </summary>
    Public WarRoomTeam As Integer
    Public HumanPick As Integer
    Public DraftSuggestions(5) As Integer
    Public UniverseModeTeamLoaded As Integer
    ''' <summary>
    ''' Whether the day schedule may show the day before today (set when the page is opened).
    ''' </summary>
    Public CanUsePriorSimDay As Boolean

    ''' <summary>
    ''' The mock draft: the prospects (TeamID 500) ranked by GetScore, the rank written as MockRank
    ''' in every human owner's Scouted table.
    ''' </summary>
    Public Sub InitializeMock()
        Dim lRanked As New List(Of Integer)
        Dim i As Integer, x As Integer
        Dim params As List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        For i = 1 To PlayerList.Count
            If PlayerList.Item(i).TeamID = 500 Then lRanked.Add(PlayerList.Item(i).PlayerID)
        Next i
        lRanked = lRanked.OrderByDescending(Function(iPID) modCPUTradeAI.GetScore(iPID)).ToList()

        For x = 1 To NonPlayerList.Count
            If NonPlayerList.Item(x).IsHuman Then
                For i = 0 To lRanked.Count - 1
                    params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@MockRank", .value = i + 1})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = lRanked(i)})
                    g_ownerDB(NonPlayerList.Item(x).NonPlayerID).preparedInsert("UPDATE Scouted SET MockRank = @MockRank WHERE PlayerID = @PlayerID", params, Nothing)
                Next i
            End If
        Next x
    End Sub
End Module
