Public Class clsRookieList

    Private mcolRookies As New Collection

    ''' <summary>
    ''' An Integer Index is a 1-based position, and a String Index is a RookieID key. Records are
    ''' appended with RookieID = Count + 1, so the position equals the RookieID.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsRookie
        Get
            On Error GoTo Oops

            Item = mcolRookies.Item(Index)

            Exit Property
Oops:
            Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oRookie As clsRookie)
        mcolRookies.Add(oRookie, CStr(oRookie.RookieID))
    End Sub

    Public Function Count() As Integer
        Count = mcolRookies.Count
    End Function

End Class
