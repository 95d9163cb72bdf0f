''' <summary>
''' Wraps a Collection of clsSuggestion objects; Item yields Nothing when a lookup fails, and Add
''' keys each entry with the string of SuggestionList.Count() plus one.
''' </summary>
Public Class clsSuggestionList

    Private mcolSuggestions As New Collection

    Default Public ReadOnly Property Item(Index) As clsSuggestion
        Get
        On Error GoTo Oops

        Item = mcolSuggestions.Item(Index)

        Exit Property
Oops:
        Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oSuggestion As clsSuggestion)
        mcolSuggestions.Add(oSuggestion, CStr(SuggestionList.Count() + 1))
    End Sub

    Public Function Count() As Integer
        Count = mcolSuggestions.Count
    End Function

    Public Sub Delete(Index)
        mcolSuggestions.Remove(Index)
    End Sub

End Class
