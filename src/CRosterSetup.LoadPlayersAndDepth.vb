Partial Public Class CRosterSetup

    ''' <summary>
    ''' The team's roster (slots 1 to NumPlayers), loaded by Initialize for ComputerMoves and the
    ''' depth chart.
    ''' </summary>
    Private mPlayers() As typPlayer
    Private bSixthMan As Boolean

    ''' <summary>
    ''' Sets up one team: a computer-run team (or every team with AutoManage) first makes its
    ''' roster moves unless bSkipMoves or its roster is over the limit of 15 (the offseason's, which
    ''' FixRosters trims), then the depth chart is rebuilt from the best available players, written
    ''' with UpdateTeam, and the substitution matrix follows.
    ''' </summary>
    Public Sub Initialize(ByRef intTeam As Integer, ByVal bSkipMoves As Boolean)
        Dim bHuman As Boolean

        If intTeam < 1 Or intTeam > TeamList.Count Then Exit Sub

        If League.LocalMode Then
            If TeamList.Item(intTeam).GetCoachID(1) > 0 Then bHuman = NonPlayerList.Item(TeamList.Item(intTeam).GetCoachID(1)).IsHuman
        ElseIf TeamList.Item(intTeam).GMID > 0 Then
            bHuman = NonPlayerList.Item(TeamList.Item(intTeam).GMID).IsHuman
        End If

        LoadPlayers(intTeam)
        If Not bSkipMoves And (Not bHuman Or League.AutoManage) And TeamList.Item(intTeam).NumPlayers <= 15 Then
            ComputerMoves(intTeam)
            LoadPlayers(intTeam)
        End If

        SetDepth(intTeam)
        UpdateTeam(intTeam)
        UpdateSubMatrix(intTeam)
    End Sub

    Private Sub LoadPlayers(ByVal intTeam As Integer)
        Dim b As Integer

        ReDim mPlayers(20)
        For b = 1 To TeamList.Item(intTeam).NumPlayers
            With mPlayers(b)
                .PlayerID = TeamList.Item(intTeam).GetCurrentPlayers(b)
                If .PlayerID > 0 Then
                    .Position = PlayerList.Item(.PlayerID).Position
                    .DepthPG = PlayerList.Item(.PlayerID).DepthPG
                    .DepthSG = PlayerList.Item(.PlayerID).DepthSG
                    .DepthSF = PlayerList.Item(.PlayerID).DepthSF
                    .DepthPF = PlayerList.Item(.PlayerID).DepthPF
                    .DepthC = PlayerList.Item(.PlayerID).DepthC
                    .Attitude = PlayerList.Item(.PlayerID).AttitudeC
                    .Rhythm = PlayerList.Item(.PlayerID).Rhythm
                    .Credits = PlayerList.Item(.PlayerID).Credits
                    .InjuryID = PlayerList.Item(.PlayerID).InjuryID
                    If .InjuryID > 0 Then .InjurySeverity = InjuryList.Item(.InjuryID).InjuryCode
                    .Inactive = PlayerList.Item(.PlayerID).Inactive
                End If
                .Used = False
            End With
        Next b
    End Sub

    ''' <summary>
    ''' Slots 1 to 5 take the best available player at each position (by position, then by the
    ''' position flags, then anyone); slots 6 to 15 the rest by credits. Available players (active,
    ''' injury code up to 2) come before injured ones, and inactive players last.
    ''' </summary>
    Private Sub SetDepth(ByVal intTeam As Integer)
        Dim i As Integer, iPos As Integer, iPass As Integer, iBest As Integer

        ReDim intDepthChart(15)
        For iPos = 1 To 5
            For iPass = 1 To 3
                iBest = BestPlayer(intTeam, iPos, iPass)
                If iBest > 0 Then Exit For
            Next iPass
            If iBest > 0 Then
                intDepthChart(iPos) = mPlayers(iBest).PlayerID
                mPlayers(iBest).Used = True
            End If
        Next iPos
        For i = 6 To 15
            iBest = BestPlayer(intTeam, 0, 3)
            If iBest = 0 Then Exit For
            intDepthChart(i) = mPlayers(iBest).PlayerID
            mPlayers(iBest).Used = True
        Next i
        ' Empty starting spots are filled from the bench order.
        For iPos = 1 To 5
            If intDepthChart(iPos) = 0 Then
                For i = 15 To 6 Step -1
                    If intDepthChart(i) > 0 Then
                        intDepthChart(iPos) = intDepthChart(i)
                        intDepthChart(i) = 0
                        Exit For
                    End If
                Next i
            End If
        Next iPos
    End Sub

    ''' <summary>
    ''' Index in mPlayers of the best unused player: iPass 1 plays iPos, 2 is flagged for it, 3 any.
    ''' </summary>
    Private Function BestPlayer(ByVal intTeam As Integer, ByVal iPos As Integer, ByVal iPass As Integer) As Integer
        Dim b As Integer, iBest As Integer
        Dim iValue As Integer, iBestValue As Integer = -1
        Dim bFits As Boolean

        For b = 1 To TeamList.Item(intTeam).NumPlayers
            With mPlayers(b)
                If .PlayerID > 0 And Not .Used Then
                    Select Case iPass
                        Case 1 : bFits = (.Position = iPos)
                        Case 2 : bFits = (iPos = 1 And .DepthPG) Or (iPos = 2 And .DepthSG) Or (iPos = 3 And .DepthSF) Or (iPos = 4 And .DepthPF) Or (iPos = 5 And .DepthC)
                        Case Else : bFits = True
                    End Select
                    If bFits Then
                        iValue = .Credits
                        If .InjurySeverity > 2 Then iValue = iValue - 100000
                        If .Inactive Then iValue = iValue - 200000
                        If iBest = 0 Or iValue > iBestValue Then
                            iBest = b
                            iBestValue = iValue
                        End If
                    End If
                End If
            End With
        Next b
        ' Injured or inactive players start only in the pass that takes anyone.
        If iBest > 0 And iPass < 3 And iBestValue < -50000 Then iBest = 0
        Return iBest
    End Function

End Class
