Option Strict Off
Option Explicit On

''' <summary>
''' Builds the season's games into ScheduleList the way CPlayoffScheduleMaker adds the playoffs:
''' the summer league (days 14 to 23, tournament slots on 24 to 26), the regular season of the
''' league (120 to 296, without the All-Star break 242 to 244, which holds the rookie game 503-504
''' on 243 from 20 teams on and the All-Star game 501-502 on 244), the development league (120 to 296),
''' and with foreign leagues the European leagues on weekdays up to 334 and the cup groups on the
''' weekend days (day mod 7 of 5 or 6). Cup fixtures of the second group stage (226 to 262) carry
''' the placeholders 1025-1040 and 2033-2048 that UpdateCup replaces on day 206.
''' </summary>
Public Class CScheduleMaker

    ''' <summary>
    ''' bImport takes the league's regular season from app/disk/setup_files/schedule.db (table
    ''' Schedule: Day, Visitor, Home); bKeepDate leaves League.GameDate as it is.
    ''' </summary>
    Public Sub Initialize(ByVal bImport As Boolean, ByVal bKeepDate As Boolean)
        Dim i As Integer, j As Integer
        Dim iTeams As List(Of Integer)
        Dim sGroup As String

        For i = 14 To 352
            ScheduleList(i) = Nothing
        Next i

        'Summer league: five games each, then the eight-team tournament (SetupSLTournament)
        MakeRoundRobin(TeamRange(1, League.NumTeams), 5, 14, 23, 0)
        For i = 1 To 7
            AddGame(If(i <= 4, 24, If(i <= 6, 25, 26)), 0, 0)
        Next i

        'League
        If bImport Then
            Dim tblRows As List(Of Dictionary(Of String, Object))
            tblRows = New ElectricUI.Au.DataAccess.SQLite(My.Application.Info.DirectoryPath & "/app/disk/setup_files/schedule.db", True, False).loadDataListSQL("SELECT Day, Visitor, Home FROM Schedule ORDER BY Day")
            For Each row As Dictionary(Of String, Object) In tblRows
                If CInt(row("Day")) >= 120 And CInt(row("Day")) <= 296 Then AddGame(CInt(row("Day")), CInt(row("Home")), CInt(row("Visitor")))
            Next
        Else
            MakeRoundRobin(TeamRange(1, League.NumTeams), 82, 120, 296, 1)
        End If
        If League.NumTeams >= 20 Then AddGame(243, 503, 504)
        AddGame(244, 501, 502)

        'Development league
        If TeamList.Count >= 64 Then MakeRoundRobin(TeamRange(33, 64), 50, 120, 296, 0)

        If League.IgnoreForeign = False Then
            'European leagues 3 to 11, eight teams each
            For i = 3 To 11
                MakeRoundRobin(TeamRange((i - 3) * 8 + 65, (i - 2) * 8 + 64), 28, 120, 334, 2)
            Next i

            'First cup stage: competition 1 groups A-D, competition 2 groups A-H, before day 206
            For j = 1 To 2
                For Each sGroup In New String() {"A", "B", "C", "D", "E", "F", "G", "H"}
                    iTeams = New List(Of Integer)
                    For i = 65 To 136
                        If TeamList.Item(i).EuroComp = j And TeamList.Item(i).EuroGroup = sGroup Then iTeams.Add(TeamList.Item(i).TeamID)
                    Next i
                    If iTeams.Count > 1 Then MakeRoundRobin(iTeams, (iTeams.Count - 1) * 2, 120, 205, 3)
                Next
            Next j

            'Second cup stage: groups of four by seed placeholder, drawn on day 206
            For j = 0 To 3
                MakeRoundRobin(TeamRange(1025 + j * 4, 1028 + j * 4), 6, 226, 262, 3)
                MakeRoundRobin(TeamRange(2033 + j * 4, 2036 + j * 4), 6, 226, 262, 3)
            Next j
        End If

        If Not bKeepDate Then AdvanceDate(1)
    End Sub

    Private Function TeamRange(ByVal iFirst As Integer, ByVal iLast As Integer) As List(Of Integer)
        Dim iTeams As New List(Of Integer)
        Dim i As Integer
        For i = iFirst To iLast
            iTeams.Add(i)
        Next i
        Return iTeams
    End Function

    ''' <summary>
    ''' Circle-method rounds (every team once per round, a bye for an odd count; home and away
    ''' swap with each full cycle) until every team has iGames, spread evenly over the days from
    ''' iFirstDay to iLastDay that suit iKind: 0 any day, 1 not the All-Star break 242-244, 2
    ''' weekdays (day mod 7 below 5), 3 weekend days.
    ''' </summary>
    Private Sub MakeRoundRobin(ByVal iTeams As List(Of Integer), ByVal iGames As Integer, ByVal iFirstDay As Integer, ByVal iLastDay As Integer, ByVal iKind As Integer)
        Dim iDays As New List(Of Integer)
        Dim iRounds As New List(Of List(Of Integer()))
        Dim iRound As List(Of Integer())
        Dim iCircle As New List(Of Integer)(iTeams)
        Dim iPlayed As New Dictionary(Of Integer, Integer)
        Dim i As Integer, r As Integer, n As Integer
        Dim iHome As Integer, iAway As Integer
        Dim bMore As Boolean = True

        If iTeams.Count < 2 Then Exit Sub
        For i = iFirstDay To iLastDay
            If iKind = 0 Or (iKind = 1 And (i < 242 Or i > 244)) Or (iKind = 2 And i Mod 7 < 5) Or (iKind = 3 And i Mod 7 >= 5) Then iDays.Add(i)
        Next i
        If iCircle.Count Mod 2 = 1 Then iCircle.Add(0)
        n = iCircle.Count
        For Each i In iTeams
            iPlayed(i) = 0
        Next

        r = 0
        Do While bMore
            iRound = New List(Of Integer())
            For i = 0 To n \ 2 - 1
                iHome = iCircle(i)
                iAway = iCircle(n - 1 - i)
                ' Sides alternate from round to round.
                If (i + r) Mod 2 = 1 Then
                    iHome = iCircle(n - 1 - i)
                    iAway = iCircle(i)
                End If
                If iHome > 0 And iAway > 0 AndAlso iPlayed(iHome) < iGames And iPlayed(iAway) < iGames Then
                    iRound.Add(New Integer() {iHome, iAway})
                    iPlayed(iHome) += 1
                    iPlayed(iAway) += 1
                End If
            Next i
            If iRound.Count > 0 Then iRounds.Add(iRound)
            ' Rotate every team but the first.
            iCircle.Insert(1, iCircle(n - 1))
            iCircle.RemoveAt(n)
            r += 1
            bMore = iPlayed.Values.Min < iGames And r < (iGames + 2) * n
        Loop

        For r = 0 To iRounds.Count - 1
            For Each iGame As Integer() In iRounds(r)
                AddGame(iDays(Int(r * iDays.Count / iRounds.Count)), iGame(0), iGame(1))
            Next
        Next r
    End Sub

    Private Sub AddGame(ByVal iDay As Integer, ByVal iHome As Integer, ByVal iVisitor As Integer)
        Dim NewGame As New clsSchedule
        NewGame.GameDate = iDay
        League.TotalGames += 1
        NewGame.GameNo = League.TotalGames
        NewGame.Home = iHome
        NewGame.Visitor = iVisitor
        ScheduleList(NewGame.GameDate).Add(NewGame)
    End Sub

End Class
