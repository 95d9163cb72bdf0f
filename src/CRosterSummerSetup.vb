''' <summary>
''' Depth chart and substitution matrix of a summer-league or All-Star squad (SummerTeamList):
''' the starters are the best player at each position, the bench follows by credits, and the
''' minutes are shared more evenly than in the season (CRosterSetup).
''' </summary>
Public Class CRosterSummerSetup

    Public Sub Initialize(ByVal intTeam As Integer, ByVal bKeepDepth As Boolean)
        Dim iDepth(15) As Integer
        Dim bUsed(20) As Boolean
        Dim i As Integer, b As Integer, iPass As Integer, iBest As Integer
        Dim iPlayer As Integer

        With SummerTeamList.Item(intTeam)
            If Not bKeepDepth Then
                For i = 1 To 15
                    iBest = 0
                    ' Starting spots look for the position first; the bench takes anyone.
                    For iPass = If(i <= 5, 1, 2) To 2
                        For b = 1 To .NumPlayers
                            iPlayer = .GetCurrentPlayers(b)
                            If iPlayer > 0 And Not bUsed(b) AndAlso (iPass = 2 Or PlayerList.Item(iPlayer).Position = i) Then
                                If iBest = 0 OrElse PlayerList.Item(iPlayer).Credits > PlayerList.Item(.GetCurrentPlayers(iBest)).Credits Then iBest = b
                            End If
                        Next b
                        If iBest > 0 Then Exit For
                    Next iPass
                    If iBest > 0 Then
                        iDepth(i) = .GetCurrentPlayers(iBest)
                        bUsed(iBest) = True
                    End If
                Next i
                For i = 1 To 15
                    .SetDepthChart(iDepth(i), i)
                Next i
            End If
        End With

        UpdateSubMatrix(intTeam)
    End Sub

    ''' <summary>
    ''' Each position's starter plays segments 1, 2 and then two of every three; the first and second
    ''' reserve at that spot share the rest. Slot 25 repeats the starters, slot 26 the reserves.
    ''' Missing reserves are covered by the next player up.
    ''' </summary>
    Public Sub UpdateSubMatrix(ByVal intTeam As Integer)
        Dim I As Integer, K As Integer
        Dim iStarter As Integer, iBackup As Integer, iThird As Integer

        With SummerTeamList.Item(intTeam)
            For I = 1 To 5
                iStarter = .GetDepthChart(I)
                iBackup = .GetDepthChart(I + 5)
                If iBackup = 0 Then iBackup = iStarter
                iThird = 0
                If I + 10 <= 15 Then iThird = .GetDepthChart(I + 10)
                If iThird = 0 Then iThird = iBackup
                For K = 1 To 24
                    If K <= 2 Or K Mod 3 <> 0 Then
                        .SetSubMatrix(iStarter, I, K)
                    ElseIf K Mod 6 = 3 Then
                        .SetSubMatrix(iBackup, I, K)
                    Else
                        .SetSubMatrix(iThird, I, K)
                    End If
                Next K
                .SetSubMatrix(iStarter, I, 25)
                .SetSubMatrix(iBackup, I, 26)
            Next I
        End With
    End Sub

End Class
