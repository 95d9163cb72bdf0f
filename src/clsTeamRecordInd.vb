Option Strict Off
Option Explicit On
''' <summary>
''' One slot of a clsTeamRecord book: a row per record name (sRecord), in the shape of
''' TeamRecord_Input. A record name never set reads as empty names and zeros.
''' </summary>
Public Class clsTeamRecordInd

    ''' <summary>
    ''' RecordRow holds one record's fields. The names start as empty strings and the numbers start
    ''' at 0, which is what an unset record name reads as.
    ''' </summary>
    Private Class RecordRow
        Public FirstName As String = ""
        Public LastName As String = ""
        Public Value As Double
        Public Team As Integer
        Public Year As Integer
        Public Opp As Integer
        Public Home As Integer
    End Class

    ''' <summary>
    ''' mRows maps a record name to its row. It uses the default case-sensitive comparer, so names
    ''' that differ only in case are separate rows.
    ''' </summary>
    Private mRows As New Dictionary(Of String, RecordRow)

    ''' <summary>
    ''' Row returns the existing row for sRecord, or adds a new blank row and returns that. Getters
    ''' also go through Row, so merely reading an unknown name creates a row, and that name then
    ''' appears in GetRecordNames. A Nothing name raises ArgumentNullException from the Dictionary.
    ''' </summary>
    Private Function Row(ByVal sRecord As String) As RecordRow
        If Not mRows.TryGetValue(sRecord, Row) Then
            Row = New RecordRow
            mRows.Add(sRecord, Row)
        End If
    End Function

    Public Function GetRecordFirstName(ByVal sRecord As String) As String
        GetRecordFirstName = Row(sRecord).FirstName
    End Function

    Public Sub SetRecordFirstName(ByVal sRecord As String, ByVal sFirstName As String)
        Row(sRecord).FirstName = sFirstName
    End Sub

    Public Function GetRecordLastName(ByVal sRecord As String) As String
        GetRecordLastName = Row(sRecord).LastName
    End Function

    Public Sub SetRecordLastName(ByVal sRecord As String, ByVal sLastName As String)
        Row(sRecord).LastName = sLastName
    End Sub

    Public Function GetRecordValue(ByVal sRecord As String) As Double
        GetRecordValue = Row(sRecord).Value
    End Function

    ''' <summary>
    ''' Value is the only Double in a row, so this is the one field that keeps a fractional record
    ''' value such as 0.5.
    ''' </summary>
    Public Sub SetRecordValue(ByVal sRecord As String, ByVal dValue As Double)
        Row(sRecord).Value = dValue
    End Sub

    Public Function GetRecordTeam(ByVal sRecord As String) As Integer
        GetRecordTeam = Row(sRecord).Team
    End Function

    Public Sub SetRecordTeam(ByVal sRecord As String, ByVal iTeam As Integer)
        Row(sRecord).Team = iTeam
    End Sub

    Public Function GetRecordYear(ByVal sRecord As String) As Integer
        GetRecordYear = Row(sRecord).Year
    End Function

    Public Sub SetRecordYear(ByVal sRecord As String, ByVal iYear As Integer)
        Row(sRecord).Year = iYear
    End Sub

    Public Function GetRecordOpp(ByVal sRecord As String) As Integer
        GetRecordOpp = Row(sRecord).Opp
    End Function

    Public Sub SetRecordOpp(ByVal sRecord As String, ByVal iOpp As Integer)
        Row(sRecord).Opp = iOpp
    End Sub

    Public Function GetRecordHome(ByVal sRecord As String) As Integer
        GetRecordHome = Row(sRecord).Home
    End Function

    Public Sub SetRecordHome(ByVal sRecord As String, ByVal iHome As Integer)
        Row(sRecord).Home = iHome
    End Sub

    ''' <summary>
    ''' ToArray copies the current keys into a new array, including any keys created by reads. Rows
    ''' added later do not appear in the returned array.
    ''' </summary>
    Public Function GetRecordNames() As String()
        GetRecordNames = mRows.Keys.ToArray()
    End Function

End Class
