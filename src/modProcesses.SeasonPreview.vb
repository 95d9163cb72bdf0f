' Builds one season-preview row per team and writes it to the SeasonPrev table through g_gameDB.
' SeasonPreview first orders teams by their PowerRankTeam score. It then builds two separate
' orderings, one by rounded points scored per game and one by rounded points allowed per game,
' reusing the ConfRank array as scratch space for both. Finally it walks the teams in power order:
' it counts conference and division appearances so each count becomes the team's place within its
' group, looks up its two point ranks, and collects coach and twelve depth-chart slots into one
' parameter list per row. It reads the shared League, TeamList, TeamStatsList and
' CurrentStatsList, and it changes TeamStatsList by turning zero TeamG values into 1.
Option Strict Off
Option Explicit On

Imports RALROLIX.modGlobals
Imports ElectricUI.Au
Imports ElectricUI.Au.DataAccess
Imports System.Math

Partial Module modProcesses

    ''' <summary>
    ''' Takes no arguments and returns nothing; its only effects are the SeasonPrev inserts and the
    ''' TeamG clamp. Team positions run from 1 to League.NumTeams throughout, and TeamIDs are used
    ''' as positions in TeamList and TeamStatsList, so the code assumes a team's TeamID equals its
    ''' position in those lists.
    ''' </summary>
    Public Sub SeasonPreview()

        ' VB arrays declared with (32) hold indices 0 to 32, and index 0 is never used.
        ' League.NumTeams above 32 makes every per-team loop throw IndexOutOfRangeException. After
        ' the power sort, PreviewTeam(1) is the TeamID with the highest power score.
        Dim PreviewTeam(32) As Integer
        ' Declared as Object, so it holds whatever PowerRankTeam returns, and with Option Strict
        ' Off the comparison in the sort below is resolved at run time.
        Dim TeamRank(32) As Object
        ' Despite its name, this array is only scratch space: first rounded points scored per
        ' game, then rounded points allowed per game. Each sort reorders it alongside the matching
        ' rank array.
        Dim ConfRank(32) As Integer
        ' After its sort, PointsScoredRank(j) is the list position of the team with the j-th
        ' highest scoring average, so j is that team's scoring rank.
        Dim PointsScoredRank(32) As Integer
        ' After its sort, PointsAllowedRank(j) is the list position of the team with the j-th
        ' lowest allowed average; fewer points allowed gives a better rank.
        Dim PointsAllowedRank(32) As Integer
        ' Running counters indexed by DivisionID (0 to 8) and ConferenceID (0 to 2). An ID outside
        ' these bounds throws during the final loop.
        Dim DivisionRank(8) As Integer
        Dim ConferenceRank(2) As Integer
        Dim j As Integer
        Dim l As Integer
        ' Swap holder shared by the TeamRank and ConfRank sorts. As an Object it can carry either
        ' the late-bound power score or an Integer average.
        Dim TempCounter As Object
        Dim TempRank As Integer

        Dim retData As New List(Of Dictionary(Of String, Object))
        Dim parm As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        ' The counters must start at zero because the final loop increments them once per team
        ' visited, and that running count is stored as the team's rank.
        For i = 1 To 8
            DivisionRank(i) = 0
        Next

        For i = 1 To 2
            ConferenceRank(i) = 0
        Next

        ' The two arrays are filled in parallel, so position i pairs a power score with the TeamID
        ' it belongs to. The sort keeps that pairing by swapping both arrays together.
        For i = 1 To League.NumTeams
            TeamRank(i) = PowerRankTeam(TeamList.Item(i).TeamID)
            PreviewTeam(i) = TeamList.Item(i).TeamID
        Next

        'sort teams based on power rankings
        For i = 1 To League.NumTeams
            ' Bubble sort, descending: NumTeams full passes over adjacent pairs. For scores 3, 7,
            ' 5, the first pass swaps at j=1 to give 7, 3, 5, then at j=2 to give 7, 5, 3. Later
            ' passes make no further swaps.
            For j = 1 To League.NumTeams - 1
                ' The strict less-than leaves equal scores in place, so tied teams keep their list
                ' order and the lower position stays ahead.
                If TeamRank(j) < TeamRank(j + 1) Then

                    TempCounter = TeamRank(j)
                    TeamRank(j) = TeamRank(j + 1)
                    TeamRank(j + 1) = TempCounter

                    ' PreviewTeam must be swapped at the same j as TeamRank. Otherwise scores and
                    ' TeamIDs drift apart and the final loop would visit teams in the wrong order.
                    TempRank = PreviewTeam(j)
                    PreviewTeam(j) = PreviewTeam(j + 1)
                    PreviewTeam(j + 1) = TempRank

                End If
            Next
        Next

        For i = 1 To League.NumTeams
            ' Guards the per-game divisions below, on this line and in the final loop, against a
            ' zero divisor. The value is written back into the TeamStatsList item, so a team with
            ' no games reports its point totals divided by 1, and the change remains after this
            ' sub returns.
            If TeamStatsList.Item(i).TeamG = 0 Then
                TeamStatsList.Item(i).TeamG = 1
            End If
            ' VB's / gives a Double, and Math.Round rounds a .5 midpoint to the even integer: 105
            ' points over 2 games is 52.5, which becomes 52. Because the ranking uses whole
            ' numbers, averages of 87.4 and 86.6 both become 87 and are treated as a tie.
            ConfRank(i) = Round(TeamStatsList.Item(i).TeamPoints / TeamStatsList.Item(i).TeamG)
            ' Starts as the identity order (position i at slot i), so after the sort each slot
            ' names the list position that landed there.
            PointsScoredRank(i) = i
        Next

        'sort teams based on points scored
        For i = 1 To League.NumTeams
            For j = 1 To League.NumTeams - 1
                ' Descending comparison: the highest scoring average ends at slot 1. With equal
                ' rounded averages, the team with the lower position keeps the better rank.
                If ConfRank(j) < ConfRank(j + 1) Then
                    TempCounter = ConfRank(j)
                    ConfRank(j) = ConfRank(j + 1)
                    ConfRank(j + 1) = TempCounter

                    ' Swapping the position array with the averages is what turns the sorted
                    ' averages into a rank lookup. The sorted averages themselves are discarded at
                    ' the next loop.
                    TempRank = PointsScoredRank(j)
                    PointsScoredRank(j) = PointsScoredRank(j + 1)
                    PointsScoredRank(j + 1) = TempRank
                End If
            Next
        Next

        For i = 1 To League.NumTeams
            ' Overwrites ConfRank with points allowed per game. This is safe here because the
            ' scoring order now lives in PointsScoredRank. TeamG was already clamped for this same
            ' position, so the divisor is nonzero.
            ConfRank(i) = Round(TeamStatsList.Item(i).OpponentPoints / TeamStatsList.Item(i).TeamG)
            ' Resets to the identity order so this sort builds its own independent permutation.
            PointsAllowedRank(i) = i
        Next

        'sort teams based on points allowed
        For i = 1 To League.NumTeams
            For j = 1 To League.NumTeams - 1
                ' Greater-than sorts ascending, so the team allowing the fewest points per game
                ' gets rank 1. Ties again keep list order.
                If ConfRank(j) > ConfRank(j + 1) Then
                    TempCounter = ConfRank(j)
                    ConfRank(j) = ConfRank(j + 1)
                    ConfRank(j + 1) = TempCounter

                    TempRank = PointsAllowedRank(j)
                    PointsAllowedRank(j) = PointsAllowedRank(j + 1)
                    PointsAllowedRank(j + 1) = TempRank

                End If
            Next
        Next

        ' Visits teams from highest to lowest power score. This order is what makes the conference
        ' and division counters below produce ranks.
        For i = 1 To League.NumTeams
            ' Inside the object initializers, .name and .value refer to the new parameter object.
            ' Bare members such as .TeamID and .GetDepthChart refer to this team.
            With TeamList.Item(PreviewTeam(i))
                ' The count after incrementing is the team's place within its group in power
                ' order. For example, if the top three teams overall are in conferences 1, 2 and
                ' 1, the third team gets ConfRank 2.
                ConferenceRank(.ConferenceID) = ConferenceRank(.ConferenceID) + 1
                DivisionRank(.DivisionID) = DivisionRank(.DivisionID) + 1


                ' A fresh list per team, so each INSERT receives exactly this team's 108
                ' parameters and not the ones left from the previous row.
                parm = New List(Of insertParameterSQLite)()
                parm.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = TeamList.Item(PreviewTeam(i)).TeamID})
                parm.Add(New insertParameterSQLite() With {.name = "@ConfID", .value = TeamList.Item(PreviewTeam(i)).ConferenceID})
                parm.Add(New insertParameterSQLite() With {.name = "@DivID", .value = TeamList.Item(PreviewTeam(i)).DivisionID})
                ' Reads the counters just incremented above, so the stored rank includes this team
                ' itself.
                parm.Add(New insertParameterSQLite() With {.name = "@ConfRank", .value = ConferenceRank(TeamList.Item(PreviewTeam(i)).ConferenceID)})
                parm.Add(New insertParameterSQLite() With {.name = "@DivRank", .value = DivisionRank(TeamList.Item(PreviewTeam(i)).DivisionID)})
                parm.Add(New insertParameterSQLite() With {.name = "@Wins", .value = TeamList.Item(PreviewTeam(i)).Wins})
                parm.Add(New insertParameterSQLite() With {.name = "@Losses", .value = TeamList.Item(PreviewTeam(i)).Losses})
                ' The display value is a string with one decimal place, unlike the rounded Integer
                ' used for ranking: 1050 points over 12 games is formatted as "87.5", while its
                ' rank was based on 88.
                parm.Add(New insertParameterSQLite() With {.name = "@PtsScored", .value = Format(TeamStatsList.Item(TeamList.Item(PreviewTeam(i)).TeamID).TeamPoints / TeamStatsList.Item(TeamList.Item(PreviewTeam(i)).TeamID).TeamG, "0.0")})
                ' Records whether the scan below found this team, so the parameter is still added
                ' when there is no match.
                Dim temp As Boolean = False
                ' A linear scan: the slot j holding this team's position is its scoring rank.
                ' PointsScoredRank is a permutation of 1 to NumTeams, so at most one slot matches.
                ' A match needs the TeamID to equal the list position stored when the ranks were
                ' built.
                For j = 1 To League.NumTeams
                    If PointsScoredRank(j) = .TeamID Then
                        temp = True
                        parm.Add(New insertParameterSQLite() With {.name = "@PtsScoredRank", .value = j})
                    End If
                Next
                ' Falls back to rank 0 so @PtsScoredRank is always supplied. The INSERT names this
                ' placeholder in every row.
                If temp = False Then
                    parm.Add(New insertParameterSQLite() With {.name = "@PtsScoredRank", .value = 0})
                End If

                ' Same one-decimal formatting as points scored, using the same clamped TeamG
                ' divisor.
                parm.Add(New insertParameterSQLite() With {.name = "@PtsAllowed", .value = Format(TeamStatsList.Item(TeamList.Item(PreviewTeam(i)).TeamID).OpponentPoints / TeamStatsList.Item(TeamList.Item(PreviewTeam(i)).TeamID).TeamG, "0.0")})

                ' Reset before the second scan; otherwise a successful scoring lookup would hide a
                ' failed allowed lookup.
                temp = False
                For j = 1 To League.NumTeams
                    ' Same permutation lookup as for scoring, but against the ascending
                    ' points-allowed order.
                    If PointsAllowedRank(j) = .TeamID Then
                        temp = True
                        parm.Add(New insertParameterSQLite() With {.name = "@PtsAllowedRank", .value = j})
                    End If
                Next
                ' Rank 0 again marks a team not found, which keeps @PtsAllowedRank present in
                ' every row.
                If temp = False Then
                    parm.Add(New insertParameterSQLite() With {.name = "@PtsAllowedRank", .value = 0})
                End If

                parm.Add(New insertParameterSQLite() With {.name = "@CoachID", .value = TeamList.Item(PreviewTeam(i)).GetCoachID(1)})

                ' Depth-chart slots 1 to 12 each add exactly eight parameters on either branch. A
                ' positive value is taken as a player key into CurrentStatsList. Zero or a
                ' negative value writes all eight as 0, so every placeholder in the INSERT still
                ' gets a value.
                If .GetDepthChart(1) > 0 Then
                    ' GetDepthChart is called again to read the key. The code relies on it
                    ' returning the same value as in the test just above.
                    l = .GetDepthChart(1)
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID1", .value = l})
                    ' CurrentStatsList is indexed by the player key itself, so each listed player
                    ' must have an entry at that key, or this lookup fails.
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG1", .value = CurrentStatsList.Item(l).PPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG1", .value = CurrentStatsList.Item(l).APG})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG1", .value = CurrentStatsList.Item(l).RPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG1", .value = CurrentStatsList.Item(l).BPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG1", .value = CurrentStatsList.Item(l).SPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG1", .value = CurrentStatsList.Item(l).FGPct})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT1", .value = CurrentStatsList.Item(l).FTPct})
                Else
                    ' The empty-slot branch must add the same eight names as the filled branch. A
                    ' missing name here would leave a placeholder in the INSERT without a value.
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID1", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG1", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG1", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG1", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG1", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG1", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG1", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT1", .value = 0})
                End If

                ' Slot 2 uses the same pattern with suffix 2. The suffix on each parameter name
                ' must match the column group with the same number in the INSERT.
                If .GetDepthChart(2) > 0 Then
                    l = .GetDepthChart(2)
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID2", .value = l})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG2", .value = CurrentStatsList.Item(l).PPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG2", .value = CurrentStatsList.Item(l).APG})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG2", .value = CurrentStatsList.Item(l).RPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG2", .value = CurrentStatsList.Item(l).BPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG2", .value = CurrentStatsList.Item(l).SPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG2", .value = CurrentStatsList.Item(l).FGPct})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT2", .value = CurrentStatsList.Item(l).FTPct})
                Else
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID2", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG2", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG2", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG2", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG2", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG2", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG2", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT2", .value = 0})
                End If

                If .GetDepthChart(3) > 0 Then
                    l = .GetDepthChart(3)
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID3", .value = l})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG3", .value = CurrentStatsList.Item(l).PPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG3", .value = CurrentStatsList.Item(l).APG})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG3", .value = CurrentStatsList.Item(l).RPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG3", .value = CurrentStatsList.Item(l).BPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG3", .value = CurrentStatsList.Item(l).SPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG3", .value = CurrentStatsList.Item(l).FGPct})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT3", .value = CurrentStatsList.Item(l).FTPct})
                Else
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID3", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG3", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG3", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG3", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG3", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG3", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG3", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT3", .value = 0})
                End If

                ' The slots are independent, so an empty slot in the middle, such as 4, still lets
                ' slots 5 to 12 carry players.
                If .GetDepthChart(4) > 0 Then
                    l = .GetDepthChart(4)
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID4", .value = l})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG4", .value = CurrentStatsList.Item(l).PPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG4", .value = CurrentStatsList.Item(l).APG})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG4", .value = CurrentStatsList.Item(l).RPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG4", .value = CurrentStatsList.Item(l).BPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG4", .value = CurrentStatsList.Item(l).SPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG4", .value = CurrentStatsList.Item(l).FGPct})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT4", .value = CurrentStatsList.Item(l).FTPct})
                Else
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID4", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG4", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG4", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG4", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG4", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG4", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG4", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT4", .value = 0})
                End If

                If .GetDepthChart(5) > 0 Then
                    l = .GetDepthChart(5)
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID5", .value = l})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG5", .value = CurrentStatsList.Item(l).PPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG5", .value = CurrentStatsList.Item(l).APG})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG5", .value = CurrentStatsList.Item(l).RPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG5", .value = CurrentStatsList.Item(l).BPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG5", .value = CurrentStatsList.Item(l).SPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG5", .value = CurrentStatsList.Item(l).FGPct})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT5", .value = CurrentStatsList.Item(l).FTPct})
                Else
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID5", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG5", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG5", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG5", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG5", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG5", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG5", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT5", .value = 0})
                End If

                If .GetDepthChart(6) > 0 Then
                    l = .GetDepthChart(6)
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID6", .value = l})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG6", .value = CurrentStatsList.Item(l).PPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG6", .value = CurrentStatsList.Item(l).APG})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG6", .value = CurrentStatsList.Item(l).RPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG6", .value = CurrentStatsList.Item(l).BPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG6", .value = CurrentStatsList.Item(l).SPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG6", .value = CurrentStatsList.Item(l).FGPct})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT6", .value = CurrentStatsList.Item(l).FTPct})
                Else
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID6", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG6", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG6", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG6", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG6", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG6", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG6", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT6", .value = 0})
                End If

                If .GetDepthChart(7) > 0 Then
                    l = .GetDepthChart(7)
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID7", .value = l})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG7", .value = CurrentStatsList.Item(l).PPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG7", .value = CurrentStatsList.Item(l).APG})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG7", .value = CurrentStatsList.Item(l).RPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG7", .value = CurrentStatsList.Item(l).BPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG7", .value = CurrentStatsList.Item(l).SPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG7", .value = CurrentStatsList.Item(l).FGPct})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT7", .value = CurrentStatsList.Item(l).FTPct})
                Else
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID7", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG7", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG7", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG7", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG7", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG7", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG7", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT7", .value = 0})
                End If

                ' Slot 8 is handled like the others. Any change to the eight stats per slot has to
                ' be repeated in all twelve blocks and in both the column list and the VALUES
                ' list.
                If .GetDepthChart(8) > 0 Then
                    l = .GetDepthChart(8)
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID8", .value = l})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG8", .value = CurrentStatsList.Item(l).PPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG8", .value = CurrentStatsList.Item(l).APG})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG8", .value = CurrentStatsList.Item(l).RPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG8", .value = CurrentStatsList.Item(l).BPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG8", .value = CurrentStatsList.Item(l).SPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG8", .value = CurrentStatsList.Item(l).FGPct})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT8", .value = CurrentStatsList.Item(l).FTPct})
                Else
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID8", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG8", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG8", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG8", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG8", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG8", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG8", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT8", .value = 0})
                End If

                If .GetDepthChart(9) > 0 Then
                    l = .GetDepthChart(9)
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID9", .value = l})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG9", .value = CurrentStatsList.Item(l).PPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG9", .value = CurrentStatsList.Item(l).APG})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG9", .value = CurrentStatsList.Item(l).RPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG9", .value = CurrentStatsList.Item(l).BPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG9", .value = CurrentStatsList.Item(l).SPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG9", .value = CurrentStatsList.Item(l).FGPct})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT9", .value = CurrentStatsList.Item(l).FTPct})
                Else
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID9", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG9", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG9", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG9", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG9", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG9", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG9", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT9", .value = 0})
                End If

                If .GetDepthChart(10) > 0 Then
                    l = .GetDepthChart(10)
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID10", .value = l})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG10", .value = CurrentStatsList.Item(l).PPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG10", .value = CurrentStatsList.Item(l).APG})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG10", .value = CurrentStatsList.Item(l).RPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG10", .value = CurrentStatsList.Item(l).BPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG10", .value = CurrentStatsList.Item(l).SPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG10", .value = CurrentStatsList.Item(l).FGPct})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT10", .value = CurrentStatsList.Item(l).FTPct})
                Else
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID10", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG10", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG10", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG10", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG10", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG10", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG10", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT10", .value = 0})
                End If

                ' Slot 11 follows the same two-branch rule, giving eight parameters whether or not
                ' a player is listed.
                If .GetDepthChart(11) > 0 Then
                    l = .GetDepthChart(11)
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID11", .value = l})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG11", .value = CurrentStatsList.Item(l).PPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG11", .value = CurrentStatsList.Item(l).APG})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG11", .value = CurrentStatsList.Item(l).RPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG11", .value = CurrentStatsList.Item(l).BPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG11", .value = CurrentStatsList.Item(l).SPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG11", .value = CurrentStatsList.Item(l).FGPct})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT11", .value = CurrentStatsList.Item(l).FTPct})
                Else
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID11", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG11", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG11", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG11", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG11", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG11", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG11", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT11", .value = 0})
                End If

                ' Slot 12 is the last one the INSERT has columns for. Slots beyond 12 are never
                ' read.
                If .GetDepthChart(12) > 0 Then
                    l = .GetDepthChart(12)
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID12", .value = l})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG12", .value = CurrentStatsList.Item(l).PPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG12", .value = CurrentStatsList.Item(l).APG})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG12", .value = CurrentStatsList.Item(l).RPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG12", .value = CurrentStatsList.Item(l).BPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG12", .value = CurrentStatsList.Item(l).SPG})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG12", .value = CurrentStatsList.Item(l).FGPct})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT12", .value = CurrentStatsList.Item(l).FTPct})
                Else
                    parm.Add(New insertParameterSQLite() With {.name = "@PlayerID12", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@PPG12", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@APG12", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@RPG12", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@BPG12", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@SPG12", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FG12", .value = 0})
                    parm.Add(New insertParameterSQLite() With {.name = "@FT12", .value = 0})
                End If

            End With

            ' The columns and placeholders appear in the same order: 12 team fields plus 12 slots
            ' of 8 fields, 108 in all, which matches the 108 parameters built above. Adding a
            ' column means adding it to both lists and adding a parm entry on every branch.
            Dim strInsert As String
            strInsert = "INSERT INTO SeasonPrev (TeamID, ConfID, DivID, ConfRank, DivRank, Wins, Losses, PtsScored, PtsScoredRank, PtsAllowed, PtsAllowedRank, CoachID, PlayerID1, PPG1, APG1, RPG1, BPG1, SPG1, FG1, FT1, PlayerID2, PPG2, APG2, RPG2, BPG2, SPG2, FG2, FT2, PlayerID3, PPG3, APG3, RPG3, BPG3, SPG3, FG3, FT3, PlayerID4, PPG4, APG4, RPG4, BPG4, SPG4, FG4, FT4, PlayerID5, PPG5, APG5, RPG5, BPG5, SPG5, FG5, FT5, PlayerID6, PPG6, APG6, RPG6, BPG6, SPG6, FG6, FT6, PlayerID7, PPG7, APG7, RPG7, BPG7, SPG7, FG7, FT7, PlayerID8, PPG8, APG8, RPG8, BPG8, SPG8, FG8, FT8, PlayerID9, PPG9, APG9, RPG9, BPG9, SPG9, FG9, FT9, PlayerID10, PPG10, APG10, RPG10, BPG10, SPG10, FG10, FT10, PlayerID11, PPG11, APG11, RPG11, BPG11, SPG11, FG11, FT11, PlayerID12, PPG12, APG12, RPG12, BPG12, SPG12, FG12, FT12) " &
            "VALUES (@TeamID, @ConfID, @DivID, @ConfRank, @DivRank, @Wins, @Losses, @PtsScored, @PtsScoredRank, @PtsAllowed, @PtsAllowedRank, @CoachID, @PlayerID1, @PPG1, @APG1, @RPG1, @BPG1, @SPG1, @FG1, @FT1, @PlayerID2, @PPG2, @APG2, @RPG2, @BPG2, @SPG2, @FG2, @FT2, @PlayerID3, @PPG3, @APG3, @RPG3, @BPG3, @SPG3, @FG3, @FT3, @PlayerID4, @PPG4, @APG4, @RPG4, @BPG4, @SPG4, @FG4, @FT4, @PlayerID5, @PPG5, @APG5, @RPG5, @BPG5, @SPG5, @FG5, @FT5, @PlayerID6, @PPG6, @APG6, @RPG6, @BPG6, @SPG6, @FG6, @FT6, @PlayerID7, @PPG7, @APG7, @RPG7, @BPG7, @SPG7, @FG7, @FT7, @PlayerID8, @PPG8, @APG8, @RPG8, @BPG8, @SPG8, @FG8, @FT8, @PlayerID9, @PPG9, @APG9, @RPG9, @BPG9, @SPG9, @FG9, @FT9, @PlayerID10, @PPG10, @APG10, @RPG10, @BPG10, @SPG10, @FG10, @FT10, @PlayerID11, @PPG11, @APG11, @RPG11, @BPG11, @SPG11, @FG11, @FT11, @PlayerID12, @PPG12, @APG12, @RPG12, @BPG12, @SPG12, @FG12, @FT12)"
            ' Runs once per team inside the loop, so SeasonPrev rows are inserted in power-rank
            ' order. The statement text is rebuilt on each pass, while parm carries only this
            ' team's values.
            g_gameDB.preparedInsert(strInsert, parm, Nothing)

        Next 'Next Team

    End Sub

End Module
