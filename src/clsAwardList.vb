Public Class clsAwardList

    Private mcolAwards As New Collection

    ''' <summary>
    ''' Index is a 1-based position, in the order the awards were given.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsAward
        Get
            On Error GoTo Oops

            Item = mcolAwards.Item(Index)

            Exit Property
Oops:
            Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oAward As clsAward)
        mcolAwards.Add(oAward)
    End Sub

    Public Function Count() As Integer
        Count = mcolAwards.Count
    End Function

End Class
