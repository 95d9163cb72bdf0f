Public Class clsCollegeList

    Private mcolColleges As New Collection

    ''' <summary>
    ''' An Integer Index is a 1-based position, and a String Index is the college (or country) name,
    ''' in any letter case.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsCollege
        Get
            On Error GoTo Oops

            Item = mcolColleges.Item(Index)

            Exit Property
Oops:
            Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oCollege As clsCollege)
        mcolColleges.Add(oCollege, oCollege.GetCollegeName)
    End Sub

    Public Function Count() As Integer
        Count = mcolColleges.Count
    End Function

    Public Function Contains(ByVal Key As String) As Boolean
        Contains = mcolColleges.Contains(Key)
    End Function

End Class
