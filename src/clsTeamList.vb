''' <summary>
''' Holds clsTeam objects in a Collection keyed by each TeamID as a string, so a repeated TeamID
''' makes Add raise; Item yields Nothing for any failed lookup.
''' </summary>
Public Class clsTeamList

    Private mcolTeams As New Collection

    Default Public ReadOnly Property Item(Index) As clsTeam
        Get
        On Error GoTo Oops

        Item = mcolTeams.Item(Index)

        Exit Property
Oops:
        Item = Nothing
        End Get
    End Property

    Public Sub Add(ByVal oTeam As clsTeam)
        mcolTeams.Add(oTeam, CStr(oTeam.TeamID))
    End Sub

    Public Function Count() As Integer
        Count = mcolTeams.Count
    End Function

    Public Sub Delete(Index)
        mcolTeams.Remove(Index)
    End Sub

End Class
