''' <summary>
''' Values paired with a String sort key. Sort orders them by key, ascending and character by
''' character (callers zero-pad numbers, Format(x, "000")), and keeps the order of adding among
''' equal keys. Item(i) returns the value at 1-based position i, or Nothing outside 1 to Count.
''' </summary>
Public Class clsSortedList

    Private mValues As New List(Of Object)
    Private mKeys As New List(Of String)

    Public Sub Add(ByVal oValue As Object, ByVal sKey As String)
        mValues.Add(oValue)
        mKeys.Add(sKey)
    End Sub

    Public Function Item(ByVal Index As Integer) As Object
        If Index < 1 Or Index > mValues.Count Then Return Nothing
        Item = mValues(Index - 1)
    End Function

    Public Function Count() As Integer
        Count = mValues.Count
    End Function

    Public Sub Clear()
        mValues.Clear()
        mKeys.Clear()
    End Sub

    Public Sub Sort()
        ' OrderBy is a stable sort.
        Dim order As List(Of Integer) = Enumerable.Range(0, mKeys.Count).OrderBy(Function(i) mKeys(i), StringComparer.Ordinal).ToList()
        mValues = order.Select(Function(i) mValues(i)).ToList()
        mKeys = order.Select(Function(i) mKeys(i)).ToList()
    End Sub

End Class
