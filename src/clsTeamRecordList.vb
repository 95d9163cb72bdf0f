Public Class clsTeamRecordList

    Private mcolRecords As New Collection

    ''' <summary>
    ''' An Integer Index is a 1-based position, and a String Index is the TeamID (or league ID) key.
    ''' Record books are added in ID order from 1, so both find the same entry.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsTeamRecord
        Get
            On Error GoTo Oops

            Item = mcolRecords.Item(Index)

            Exit Property
Oops:
            Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oRecord As clsTeamRecord)
        mcolRecords.Add(oRecord, CStr(oRecord.TeamID))
    End Sub

    Public Function Count() As Integer
        Count = mcolRecords.Count
    End Function

End Class
