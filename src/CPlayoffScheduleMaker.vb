' Runs a playoff bracket one day at a time for league 1, league 2, and leagues 3 through 11 as a
' group. Initialize works out the next day from League.GameDate and, on fixed day numbers, reseeds
' through SetSeeds, runs a play-in or bracket setup, or starts a new round; on any other day it
' continues the current series. SetSeeds sorts each conference or eight-team block by wins into
' the Conf1/Conf2 arrays and passes equal-win neighbours to BreakTie. It then copies the top ranks
' into the seed arrays and writes PlayoffSeed onto the teams in TeamList. The class-level arrays
' are working state that each SetSeeds call clears and refills.
Partial Public Class CPlayoffScheduleMaker

    ''' <summary>
    ''' Ranked team IDs with their matching win totals, filled from index 1, with index 0 left
    ''' unused; leagues 3 and up use only the Conf1 pair.
    ''' </summary>
    Private Conf1Teams(16) As Integer
    Private Conf1Wins(16) As Integer
    Private Conf2Teams(16) As Integer
    Private Conf2Wins(16) As Integer
    ''' <summary>
    ''' Unsorted teams of one group; during ranking each chosen slot's win count is set to -1 so it
    ''' cannot be chosen again.
    ''' </summary>
    Private DummyTeams(16) As Integer
    Private DummyWins(16) As Integer
    ''' <summary>
    ''' Top-ranked team IDs copied from the rankings; league 1 fills indices 1 to 10, the others 1
    ''' to 4.
    ''' </summary>
    Private Conf1Seeds(10) As Integer
    Private Conf2Seeds(10) As Integer
    ''' <summary>
    ''' Set on every Initialize call; league 2 and leagues 3 and up use fixed values instead of
    ''' League settings.
    ''' </summary>
    Private sPlayoffType As String
    Private intNumDivision As Integer
    Private intDay As Integer
    Private GameNo As Integer
    Private intI As Integer
    Private iLeague As Integer


    ''' <summary>
    ''' The action depends on the day after League.GameDate, so this is meant to run once per
    ''' simulated day; every league other than 1 and 2 is handled in this one call.
    ''' </summary>
    Public Sub Initialize(ByRef iLg As Integer)
        iLeague = iLg

        If iLeague = 1 Then
            sPlayoffType = League.GetPlayoffType
            intNumDivision = League.NumDivisions
            intDay = League.GameDate + 1
            Select Case intDay
                ' Day 297 reseeds league 1; with 30 or more teams, SetSeeds has given ranks 7 to
                ' 10 seeds 70 to 100, and a play-in step runs on this day and the next.
                Case Is = 297 'reset seeds and set up play-in (is necessary)
                    SetSeeds(iLeague)
                    If League.NumTeams >= 30 Then
                        SetupPlayIn(1)
                    End If
                Case 298 'continue play-in
                    If League.NumTeams >= 30 Then
                        SetupPlayIn(2)
                    End If
                Case 299 'reset seeds for new round (series) for wild card/ play-in round
                    SetupBrackets(iLeague)
                ' Each listed day starts a new round; any unlisted day, earlier or later, falls
                ' through to UpdateBrackets.
                Case 312, 326, 340 'reset seeds for new round (series) for first, semi and conf round
                    MakeNewRound(iLeague)
                Case Else 'continue the series
                    UpdateBrackets(iLeague)
            End Select
        ElseIf iLeague = 2 Then
            ' League 2 uses a fixed format and four divisions instead of reading them from League.
            sPlayoffType = "1-1-3"
            intNumDivision = 4
            intDay = League.GameDate + 1
            Select Case intDay
                Case Is = 306 'reset seeds and set up brackets(second round) for 1-1-3 style playoff
                    SetSeeds(iLeague)
                    SetupBrackets(iLeague)
                Case 308, 311
                    MakeNewRound(iLeague)
                Case Else 'continue the series
                    UpdateBrackets(iLeague)
            End Select
        Else
            sPlayoffType = "3-5"
            intNumDivision = 1
            intDay = League.GameDate + 1
            Dim iCurLeague As Integer
            ' Leagues 3 to 11 share one calendar, so each day the same step runs for every one of
            ' them, with the loop's league number passed in place of iLeague.
            For iCurLeague = 3 To 11
                Select Case intDay
                    Case Is = 335 'reset seeds and set up brackets
                        SetSeeds(iCurLeague)
                        SetupBrackets(iCurLeague)
                    Case Is = 342 'reset seeds and set up brackets
                        MakeNewRound(iCurLeague)
                    Case Else 'continue the series
                        UpdateBrackets(iCurLeague)
                End Select
            Next iCurLeague
        End If
    End Sub

    'Reset the seeds of the playoff teams 
    Private Sub SetSeeds(ByVal iLeague As Integer)
        Dim iMaxWins As Integer
        Dim iMaxTeam As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim p As Integer

        'initialize the temporary arrays
        For k = 1 To 16
            Conf1Teams(k) = 0
            Conf1Wins(k) = 0
            Conf2Teams(k) = 0
            Conf2Wins(k) = 0
        Next k

        For k = 1 To 16
            DummyTeams(k) = 0
            DummyWins(k) = 0
        Next k

        p = 0

        If iLeague = 1 Then          'NHL    

            ' Collects conference 1 teams in TeamList order; the buffers hold at most 16 teams.
            For m = 1 To League.NumTeams
                If TeamList.Item(m).ConferenceID = 1 Then
                    p = p + 1
                    DummyTeams(p) = TeamList.Item(m).TeamID
                    DummyWins(p) = TeamList.Item(m).Wins
                End If
            Next m

            'rank the Conf1 teams
            For k = 1 To 16
                ' Selection sort by wins, descending. Starting at -1 lets empty slots (ID 0, wins
                ' 0) still be chosen, so they sink to the bottom. The strict > keeps the earlier
                ' slot first on equal wins: wins 40, 45, 40 rank as slot 2, slot 1, slot 3, and a
                ' real zero-win team stays ahead of the empty slots after it.
                iMaxWins = -1
                For m = 1 To 16
                    If DummyWins(m) > iMaxWins Then
                        iMaxWins = DummyWins(m)
                        iMaxTeam = DummyTeams(m)
                        j = m
                    End If
                Next m
                Conf1Teams(k) = iMaxTeam
                Conf1Wins(k) = iMaxWins
                ' Used slots hold -1, which never beats the starting -1, so each of the 16 passes
                ' picks a different slot.
                DummyWins(j) = -1
            Next k

            'initialize the temporary arrays
            For k = 1 To 16
                DummyTeams(k) = 0
                DummyWins(k) = 0
            Next k

            p = 0
            ' Conference 2 is collected the same way, reusing the cleared buffers.
            For k = 1 To League.NumTeams
                If TeamList.Item(k).ConferenceID = 2 Then
                    p = p + 1
                    DummyTeams(p) = TeamList.Item(k).TeamID
                    DummyWins(p) = TeamList.Item(k).Wins
                End If
            Next k

            'rank the Conf2 teams
            For k = 1 To 16
                iMaxWins = -1
                For m = 1 To 16
                    If DummyWins(m) > iMaxWins Then
                        iMaxWins = DummyWins(m)
                        iMaxTeam = DummyTeams(m)
                        j = m
                    End If
                Next m
                Conf2Teams(k) = iMaxTeam
                Conf2Wins(k) = iMaxWins
                DummyWins(j) = -1
            Next k

            'break ties if any exists
            For k = 1 To 10
                ' Adjacent ranks are compared from 1 to 10, each against the next, so rank 11
                ' takes part. A zero ID marks an empty rank. BreakTie is passed the group number,
                ' the upper rank k and the league.
                If Conf1Teams(k) <> 0 Then
                    If Conf1Wins(k) = Conf1Wins(k + 1) Then
                        BreakTie(1, k, iLeague)
                    End If
                End If
            Next k

            'break ties if any exists
            For k = 1 To 10
                If Conf2Teams(k) <> 0 Then
                    If Conf2Wins(k) = Conf2Wins(k + 1) Then
                        BreakTie(2, k, iLeague)
                    End If
                End If
            Next k

            'rank the teams according to wins (0 being in-eligible)
            For m = 1 To 10
                ' Seeds are the top 10 after tie-breaking; an ID of 0 means that rank is empty.
                Conf1Seeds(m) = Conf1Teams(m)
                Conf2Seeds(m) = Conf2Teams(m)
            Next m
        ElseIf iLeague = 2 Then                                             'S&C

            p = 0
            ' League 2 teams sit at TeamList positions 33 to 64. Conferences 1 and 2 form the
            ' first group and conferences 3 and 4 the second, and both groups are ranked by total
            ' wins.
            For m = 33 To 64
                If TeamList.Item(m).ConferenceID <= 2 Then
                    p = p + 1
                    DummyTeams(p) = TeamList.Item(m).TeamID
                    DummyWins(p) = TeamList.Item(m).Wins
                End If
            Next m

            'rank the conference teams
            For k = 1 To 16
                iMaxWins = -1
                For m = 1 To 16
                    If DummyWins(m) > iMaxWins Then
                        iMaxWins = DummyWins(m)
                        iMaxTeam = DummyTeams(m)
                        j = m
                    End If
                Next m
                Conf1Teams(k) = iMaxTeam
                Conf1Wins(k) = iMaxWins
                DummyWins(j) = -1
            Next k

            'initialize the temporary arrays
            For k = 1 To 16
                DummyTeams(k) = 0
                DummyWins(k) = 0
            Next k

            p = 0
            For k = 33 To 64
                If TeamList.Item(k).ConferenceID = 3 Or TeamList.Item(k).ConferenceID = 4 Then
                    p = p + 1
                    DummyTeams(p) = TeamList.Item(k).TeamID
                    DummyWins(p) = TeamList.Item(k).Wins
                End If
            Next k

            'rank the conference teams
            For k = 1 To 16
                iMaxWins = -1
                For m = 1 To 16
                    If DummyWins(m) > iMaxWins Then
                        iMaxWins = DummyWins(m)
                        iMaxTeam = DummyTeams(m)
                        j = m
                    End If
                Next m
                Conf2Teams(k) = iMaxTeam
                Conf2Wins(k) = iMaxWins
                DummyWins(j) = -1
            Next k

            'break ties if any exists
            For k = 1 To 8
                ' Ties are checked down to rank 8 (against rank 9), although only the top 4 become
                ' seeds.
                If Conf1Teams(k) <> 0 Then
                    If Conf1Wins(k) = Conf1Wins(k + 1) Then
                        BreakTie(1, k, iLeague)
                    End If
                End If
            Next k

            'break ties if any exists
            For k = 1 To 8
                If Conf2Teams(k) <> 0 Then
                    If Conf2Wins(k) = Conf2Wins(k + 1) Then
                        BreakTie(2, k, iLeague)
                    End If
                End If
            Next k

            'rank the teams according to wins (0 being in-eligible)
            For m = 1 To 4
                Conf1Seeds(m) = Conf1Teams(m)
                Conf2Seeds(m) = Conf2Teams(m)
            Next m
        ElseIf iLeague >= 3 Then                                      'WHL, BUHL, IIHF, ENHL, JHL, AHL, IHF
            p = 0
            ' Each league from 3 up owns eight consecutive TeamList positions: league 3 uses 65 to
            ' 72, league 4 uses 73 to 80, and so on up to league 11 at 129 to 136. All eight are
            ' taken without a conference filter.
            For m = (iLeague - 3) * 8 + 65 To (iLeague - 2) * 8 + 64
                p = p + 1
                DummyTeams(p) = TeamList.Item(m).TeamID
                ' These leagues rank by DivWins rather than Wins.
                DummyWins(p) = TeamList.Item(m).DivWins
            Next m
            'rank the division teams
            For k = 1 To 8
                iMaxWins = -1
                ' Only slots 1 to 8 are scanned; slots 9 to 16 stay cleared.
                For m = 1 To 8
                    If DummyWins(m) > iMaxWins Then
                        iMaxWins = DummyWins(m)
                        iMaxTeam = DummyTeams(m)
                        j = m
                    End If
                Next m
                Conf1Teams(k) = iMaxTeam
                Conf1Wins(k) = iMaxWins
                DummyWins(j) = -1
            Next k

            'break ties if any exists
            For k = 1 To 4
                ' Pairs are checked down to ranks 4 and 5, the boundary of the four seeds.
                If Conf1Teams(k) <> 0 Then
                    If Conf1Wins(k) = Conf1Wins(k + 1) Then
                        BreakTie(1, k, iLeague)
                    End If
                End If
            Next k
            'rank the teams according to wins (0 being in-eligible)
            For m = 1 To 4
                Conf1Seeds(m) = Conf1Teams(m)
            Next m
        End If
        ' Every league 1 team loses its old seed and playoff flag before new seeds are written.
        ' The seed arrays hold TeamIDs, which are used directly as TeamList indices.
        If iLeague = 1 Then
            For m = 1 To League.NumTeams
                TeamList.Item(m).PlayoffSeed = 0
                TeamList.Item(m).StillInPlayoffs = False
            Next m

            ' Field size sets the seeds per conference: 2 for up to 12 teams, 4 for exactly 16,
            ' and 8 for 13 to 15 or 17 to 29. With 30 or more teams there are 6 direct seeds plus
            ' ranks 7 to 10.
            If League.NumTeams <= 12 Then
                For j = 1 To 2
                    TeamList.Item(Conf1Seeds(j)).PlayoffSeed = j
                    TeamList.Item(Conf2Seeds(j)).PlayoffSeed = j
                Next j
            ElseIf League.NumTeams = 16 Then
                For j = 1 To 4
                    TeamList.Item(Conf1Seeds(j)).PlayoffSeed = j
                    TeamList.Item(Conf2Seeds(j)).PlayoffSeed = j
                Next j
            ElseIf League.NumTeams < 30 Then
                For j = 1 To 8
                    TeamList.Item(Conf1Seeds(j)).PlayoffSeed = j
                    TeamList.Item(Conf2Seeds(j)).PlayoffSeed = j
                Next j
            Else
                For j = 1 To 6
                    TeamList.Item(Conf1Seeds(j)).PlayoffSeed = j
                    TeamList.Item(Conf2Seeds(j)).PlayoffSeed = j
                Next j
                For j = 7 To 10
                    ' Ranks 7 to 10 get seeds 70, 80, 90 and 100, which keeps them apart from the
                    ' direct seeds 1 to 6.
                    TeamList.Item(Conf1Seeds(j)).PlayoffSeed = j * 10
                    TeamList.Item(Conf2Seeds(j)).PlayoffSeed = j * 10
                Next j
            End If
        ElseIf iLeague = 2 Then
            ' Only league 2's own positions, 33 to 64, are reset, so the seeds of other leagues
            ' are left alone.
            For m = 33 To 64
                TeamList.Item(m).PlayoffSeed = 0
                TeamList.Item(m).StillInPlayoffs = False
            Next m

            For j = 1 To 4
                TeamList.Item(Conf1Seeds(j)).PlayoffSeed = j
                TeamList.Item(Conf2Seeds(j)).PlayoffSeed = j
            Next j
        ElseIf iLeague >= 3 Then
            Dim iFirst As Integer
            Dim iLast As Integer
            ' This is the same eight-position block as the collection above; for example, league 5
            ' resets positions 81 to 88.
            iFirst = (iLeague - 3) * 8 + 65
            iLast = (iLeague - 2) * 8 + 64
            For k = iFirst To iLast
                TeamList.Item(k).PlayoffSeed = 0
                TeamList.Item(k).StillInPlayoffs = False
            Next k

            ' The top four of the block are seeded 1 to 4, and the other four keep seed 0.
            For j = 1 To 4
                TeamList.Item(Conf1Seeds(j)).PlayoffSeed = j
            Next j
        End If

    End Sub

End Class
