Public Class clsInjuryList

    Private mcolInjuries As New Collection

    ''' <summary>
    ''' An Integer Index is a 1-based position, and a String Index is an InjuryID key. Injuries are
    ''' added in InjuryID order from 1, so Item(InjuryID) finds the injury.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsInjury
        Get
            On Error GoTo Oops

            Item = mcolInjuries.Item(Index)

            Exit Property
Oops:
            Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oInjury As clsInjury)
        mcolInjuries.Add(oInjury, CStr(oInjury.InjuryID))
    End Sub

    Public Function Count() As Integer
        Count = mcolInjuries.Count
    End Function

End Class
