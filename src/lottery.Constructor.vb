Partial Public Class lottery
    ''' <summary>
    ''' Number of lottery draws (podiums) for the league's size, set by OnLoadEnd.
    ''' </summary>
    Private iMaxDraws As Integer

    ''' <summary>
    ''' The draw's arrays at the sizes SetupPingPongBalls and SortTeams read: 1000 balls, a pick and
    ''' an order slot for each of up to 32 teams, and 16 lottery labels.
    ''' </summary>
    Public Sub New()
        ReDim intLottoBall(1000)
        ReDim intPickPosition(32)
        ReDim sDraftOrder(32)
        ReDim sUpdatedOrder(32)
        ReDim sTeamLabel(16)
    End Sub
End Class
