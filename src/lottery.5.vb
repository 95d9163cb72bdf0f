Partial Public Class lottery
    ''' <summary>
    ''' Number of lottery draws (podiums) for the league's size, set by OnLoadEnd.
    ''' </summary>
    Private iMaxDraws As Integer
End Class
