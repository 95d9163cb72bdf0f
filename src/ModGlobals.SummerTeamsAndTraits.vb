' Resets the summer league before play and handles two player chores: releasing a player from a
' team, and rolling personality traits. ClearSummerTeams zeroes every stat line in
' DLeagueStatsList and every roster, depth chart and substitution slot in SummerTeamList. Then,
' for each team whose GM is not human or when AutoOffseason is on, it copies that TeamList entry's
' coaches and young, inexperienced players into the SummerTeamList entry at the same index and
' builds its depth chart with CRosterSetup. HoldRights strips a player from a team's lineup arrays
' and contract fields. SetupPlayerTraits fills seven trait values for a PlayerList or RookieList
' entry, either flat or by random bands chosen from Destiny.
Option Strict Off
Option Explicit On

Partial Module ModGlobals

    ''' <summary>
    ''' Rookie records read by the Rookie branch of SetupPlayerTraits.
    ''' </summary>
    Public RookieList As clsRookieList
    ''' <summary>
    ''' Summer-league teams, indexed in step with TeamList: ClearSummerTeams fills entry i from
    ''' TeamList entry i.
    ''' </summary>
    Public SummerTeamList As clsTeamList
    ''' <summary>
    ''' Stat lines that ClearSummerTeams wipes before a new summer league.
    ''' </summary>
    Public DLeagueStatsList As clsStatsList

    ''' <summary>
    ''' Runs in three passes in a fixed order: reset stats, empty every summer roster, then refill
    ''' the eligible ones. Refilling before emptying would leave players from the previous run
    ''' beside the new ones.
    ''' </summary>
    Private Sub ClearSummerTeams()

        Dim i, j, k, c As Integer
        Dim D As clsTeam
        Dim C2 As clsStat
        Dim CRS As New CRosterSetup

        ' Every counter and average is set to 0 and the team link is cleared with SetTeam(0).
        ' SeasonID is also reset, so these lines carry no season until one is assigned.
        c = DLeagueStatsList.Count
        For i = 1 To c
            C2 = DLeagueStatsList.Item(i)
            C2.APG = 0
            C2.Assists = 0
            C2.Blocks = 0
            C2.BPG = 0
            C2.DoubleDoubles = 0
            C2.DQ = 0
            C2.DRebs = 0
            C2.DrivesFaced = 0
            C2.DrivesStopped = 0
            C2.dRPG = 0
            C2.Ejections = 0
            C2.FG3PA = 0
            C2.FG3PM = 0
            C2.FG3PPct = 0
            C2.FGA = 0
            C2.FGM = 0
            C2.FGPct = 0
            C2.Fouls = 0
            C2.FTA = 0
            C2.FTM = 0
            C2.FTPct = 0
            C2.G = 0
            C2.GS = 0
            C2.Minutes = 0
            C2.MPG = 0
            C2.OffFloor = 0
            C2.OnFloor = 0
            C2.ORebs = 0
            C2.ORPG = 0
            C2.Points = 0
            C2.PointsAllowed = 0
            C2.PPG = 0
            C2.RPG = 0
            C2.SeasonID = 0
            C2.ShotsFaced = 0
            C2.SPG = 0
            C2.Steals = 0
            C2.SetTeam(0)
            C2.Techs = 0
            C2.TOForced = 0
            C2.TOPG = 0
            C2.Touches = 0
            C2.TripleDoubles = 0
            C2.Turnovers = 0
            ' Sixteen shot-location slots, each with attempts (A) and makes (M).
            For j = 1 To 16
                C2.SetFGLocA(0, j)
                C2.SetFGLocM(0, j)
            Next j
            ' Only the local reference is dropped; the object stays in the list with its zeroed
            ' values.
            C2 = Nothing
        Next i

        ' Slot counts match those used in HoldRights: 20 roster slots, 15 depth-chart slots and a
        ' 5 by 26 substitution matrix. NumPlayers is reset because the refill below uses it as the
        ' next free slot.
        c = SummerTeamList.Count
        For i = 1 To c
            D = SummerTeamList.Item(i)
            D.NumPlayers = 0
            For j = 1 To 20
                D.SetCurrentPlayers(0, j)
            Next j
            For j = 1 To 15
                D.SetDepthChart(0, j)
            Next j
            For j = 1 To 5
                For k = 1 To 26
                    D.SetSubMatrix(0, j, k)
                Next k
            Next j
            D = Nothing
        Next i

        c = League.NumTeams
        For i = 1 To c
            ' Summer teams run by a human GM, when AutoOffseason is off, are left empty after the
            ' clearing above. VB's Or evaluates both sides, so the NonPlayerList lookup always
            ' runs.
            If Not NonPlayerList.Item(TeamList.Item(i).GMID).IsHuman Or League.AutoOffseason Then
                ' Setup coaching staff
                For j = 1 To 4
                    ' The four coach slots are copied one to one, so summer coaching matches the
                    ' parent team.
                    SummerTeamList.Item(i).SetCoachID(TeamList.Item(i).GetCoachID(j), j)
                Next j
                ' Setup Players
                For j = 1 To 20
                    ' A value of 0 marks an empty roster slot and is skipped.
                    c = TeamList.Item(i).GetCurrentPlayers(j)
                    If c > 0 Then
                        ' A player qualifies at age 27 or under, with GetExperience(1) of 3 or
                        ' less, and either under 1500 credits or no experience at all. For
                        ' example, a 25-year-old with experience 2 and 1600 credits is left out,
                        ' while the same player with experience 0 is taken whatever his credits.
                        If PlayerList.Item(c).Age <= 27 And PlayerList.Item(c).GetExperience(1) <= 3 And (PlayerList.Item(c).Credits < 1500 Or PlayerList.Item(c).GetExperience(1) = 0) Then
                            ' Qualifying players are packed from slot 1 in their parent roster
                            ' order. NumPlayers is both the count and the index of the last filled
                            ' slot, and it cannot pass 20 because the source has only 20 slots.
                            SummerTeamList.Item(i).NumPlayers = SummerTeamList.Item(i).NumPlayers + 1
                            SummerTeamList.Item(i).SetCurrentPlayers(c, SummerTeamList.Item(i).NumPlayers)
                        End If
                    End If
                Next j
                ' Setup Depth Chart
                CRS.Initialize(i, False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Detaches player iPID from team iTeam and leaves him with no team or contract. The player
    ''' must be on that team's roster, because NumPlayers is reduced by one whether or not a match
    ''' is found.
    ''' </summary>
    Public Sub HoldRights(ByVal iPID As Integer, ByVal iTeam As Integer)

        ' Affects: TeamList, PlayerList
        ' Returns: None

        Dim i, j As Integer

        ' Matching depth-chart slots are zeroed in place, not shifted, so the chart can be left
        ' with holes.
        For i = 1 To 15
            If TeamList.Item(iTeam).GetDepthChart(i) = iPID Then TeamList.Item(iTeam).SetDepthChart(0, i)
        Next i

        ' The roster is compacted. If the player sits in slot 3, slots 3 to 19 take the IDs from
        ' slots 4 to 20, and slot 20 becomes empty.
        For i = 1 To 20
            If TeamList.Item(iTeam).GetCurrentPlayers(i) = iPID Then
                For j = i To 19
                    TeamList.Item(iTeam).SetCurrentPlayers(TeamList.Item(iTeam).GetCurrentPlayers(j + 1), j)
                Next j
                TeamList.Item(iTeam).SetCurrentPlayers(0, 20)
                ' Setting i to 20 makes Next step past the bound, so only the first occurrence is
                ' removed.
                i = 20
            End If
        Next i
        TeamList.Item(iTeam).NumPlayers = TeamList.Item(iTeam).NumPlayers - 1

        ' This is checked before the player's Inactive flag is cleared below; reversing the order
        ' would leave NumInactive too high.
        If PlayerList.Item(iPID).Inactive Then TeamList.Item(iTeam).NumInactive = TeamList.Item(iTeam).NumInactive - 1

        ' Every matching cell of the substitution matrix is zeroed, with no compaction.
        For i = 1 To 5
            For j = 1 To 26
                If TeamList.Item(iTeam).GetSubMatrix(i, j) = iPID Then TeamList.Item(iTeam).SetSubMatrix(0, i, j)
            Next j
        Next i

        ' LastTeamID is cleared as well as TeamID, and rookie option, Bird years and exception
        ' status are reset, so none of them carry over from the releasing team.
        With PlayerList.Item(iPID)
            .TeamID = 0
            .ContractValue = 0
            .ContractYears = 0
            .ContractYearsLeft = 0
            .Inactive = False
            .Exception = False
            .BirdYears = 0
            .RookieOptionAvailable = False
            .LastTeamID = 0
        End With

    End Sub

    ''' <summary>
    ''' sType selects PlayerList ("Player") or RookieList ("Rookie"); any other string changes
    ''' nothing. Both branches hold identical tables, so a change to one must be copied to the
    ''' other.
    ''' </summary>
    Public Sub SetupPlayerTraits(ByVal iPID As Integer, ByVal sType As String)

        Dim i As Integer

        If sType = "Player" Then

            With PlayerList.Item(iPID)

                ' With RandomTraits off, all seven traits get a flat 75 and Destiny is ignored.
                If Not League.RandomTraits Then
                    .Consistency = 75
                    .Durability = 75
                    .Greed = 75
                    .Loyalty = 75
                    .Personality = 75
                    .PlayForWinner = 75
                    .WorkEthic = 75
                Else
                    ' Consistency
                    If .Destiny = 9 Or .Destiny = 21 Then
                        ' Each trait sorts Destiny into listed groups, each with its own range.
                        ' Any Destiny not listed falls to the top band of 81 to 100. Here Destiny
                        ' 9 gives 1 to 20, and Destiny 1 gives 81 to 100.
                        .Consistency = RandomRange(1, 20)
                    ElseIf .Destiny = 13 Or .Destiny = 20 Then
                        .Consistency = RandomRange(21, 40)
                    ElseIf .Destiny = 6 Or .Destiny = 8 Or .Destiny = 11 Or .Destiny = 15 Or .Destiny = 18 Or .Destiny = 22 Then
                        .Consistency = RandomRange(41, 60)
                    ElseIf .Destiny = 2 Or .Destiny = 3 Or .Destiny = 4 Or .Destiny = 7 Or .Destiny = 10 Or .Destiny = 12 Or .Destiny = 16 Or .Destiny = 17 Then
                        .Consistency = RandomRange(61, 80)
                    Else
                        .Consistency = RandomRange(81, 100)
                    End If
                    ' Durability
                    i = RandomRange(1, 100)
                    ' Durability ignores Destiny. A roll of 1 or less, 2 to 5, 6 to 20, 21 to 70
                    ' or above 70 picks the band; a roll of 12, for example, gives 41 to 60.
                    If i <= 1 Then
                        .Durability = RandomRange(1, 20)
                    ElseIf i <= 5 Then
                        .Durability = RandomRange(21, 40)
                    ElseIf i <= 20 Then
                        .Durability = RandomRange(41, 60)
                    ElseIf i <= 70 Then
                        .Durability = RandomRange(61, 80)
                    Else
                        .Durability = RandomRange(81, 100)
                    End If
                    ' Greed
                    If .Destiny = 5 Or .Destiny = 6 Or .Destiny = 13 Or .Destiny = 14 Or .Destiny = 20 Or .Destiny = 23 Then
                        ' Greed's lowest band spans 1 to 40, not two 20-point bands. Destiny 5
                        ' lands there, and Destiny 9, which is not listed, gets 81 to 100.
                        .Greed = RandomRange(1, 40)
                    ElseIf .Destiny = 1 Or .Destiny = 3 Or .Destiny = 4 Or .Destiny = 7 Or .Destiny = 8 Or .Destiny = 15 Or .Destiny = 16 Or .Destiny = 18 Or .Destiny = 21 Then
                        .Greed = RandomRange(41, 60)
                    ElseIf .Destiny = 2 Or .Destiny = 10 Or .Destiny = 12 Or .Destiny = 17 Or .Destiny = 22 Then
                        .Greed = RandomRange(61, 80)
                    Else
                        .Greed = RandomRange(81, 100)
                    End If
                    ' Loyalty
                    If .Destiny = 2 Or .Destiny = 11 Or .Destiny = 17 Or .Destiny = 21 Then
                        ' Destiny 3 appears in none of the loyalty groups, so it draws from 81 to
                        ' 100.
                        .Loyalty = RandomRange(1, 20)
                    ElseIf .Destiny = 4 Or .Destiny = 9 Or .Destiny = 19 Or .Destiny = 22 Then
                        .Loyalty = RandomRange(21, 40)
                    ElseIf .Destiny = 5 Or .Destiny = 6 Or .Destiny = 7 Or .Destiny = 8 Or .Destiny = 13 Or .Destiny = 14 Or .Destiny = 15 Or .Destiny = 16 Or .Destiny = 18 Then
                        .Loyalty = RandomRange(41, 60)
                    ElseIf .Destiny = 1 Or .Destiny = 10 Then
                        .Loyalty = RandomRange(61, 80)
                    Else
                        .Loyalty = RandomRange(81, 100)
                    End If
                    ' Play for Winner
                    If .Destiny = 4 Or .Destiny = 21 Or .Destiny = 23 Then
                        ' Destiny 10 is not listed here, so its PlayForWinner comes from 81 to
                        ' 100.
                        .PlayForWinner = RandomRange(1, 20)
                    ElseIf .Destiny = 3 Or .Destiny = 5 Or .Destiny = 6 Or .Destiny = 18 Then
                        .PlayForWinner = RandomRange(21, 40)
                    ElseIf .Destiny = 1 Or .Destiny = 2 Or .Destiny = 8 Or .Destiny = 11 Or .Destiny = 12 Or .Destiny = 20 Then
                        .PlayForWinner = RandomRange(41, 60)
                    ElseIf .Destiny = 7 Or .Destiny = 9 Or .Destiny = 13 Or .Destiny = 14 Or .Destiny = 17 Or .Destiny = 22 Then
                        .PlayForWinner = RandomRange(61, 80)
                    Else
                        .PlayForWinner = RandomRange(81, 100)
                    End If
                    ' Work Ethic
                    If .Destiny = 9 Then
                        ' Work ethic bands are shifted: 5 to 24, 25 to 44, 45 to 64 and 65 to 84.
                        ' The fallback of 81 to 100 overlaps the fourth band from 81 to 84.
                        ' Destiny 14 is not listed and takes the fallback.
                        .WorkEthic = RandomRange(5, 24)
                    ElseIf .Destiny = 8 Or .Destiny = 11 Or .Destiny = 18 Then
                        .WorkEthic = RandomRange(25, 44)
                    ElseIf .Destiny = 2 Or .Destiny = 4 Or .Destiny = 6 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 15 Or .Destiny = 20 Then
                        .WorkEthic = RandomRange(45, 64)
                    ElseIf .Destiny = 1 Or .Destiny = 3 Or .Destiny = 5 Or .Destiny = 7 Or .Destiny = 19 Or .Destiny = 21 Or .Destiny = 22 Then
                        .WorkEthic = RandomRange(65, 84)
                    Else
                        .WorkEthic = RandomRange(81, 100)
                    End If
                    ' Personality
                    If .Destiny = 10 Or .Destiny = 15 Or .Destiny = 21 Then
                        ' The third personality band, 41 to 70, overlaps the fourth, 61 to 80, so
                        ' those Destinies can score as high as the 61 to 80 group.
                        .Personality = RandomRange(1, 20)
                    ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Or .Destiny = 17 Then
                        .Personality = RandomRange(21, 40)
                    ElseIf .Destiny = 2 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Or .Destiny = 19 Or .Destiny = 20 Then
                        .Personality = RandomRange(41, 70)
                    ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Or .Destiny = 18 Then
                        .Personality = RandomRange(61, 80)
                    Else
                        .Personality = RandomRange(81, 100)
                    End If
                End If
            End With

        ElseIf sType = "Rookie" Then

            ' Same tables as the Player branch, applied to the rookie record with the same index.
            With RookieList.Item(iPID)

                ' As for players, turning RandomTraits off gives every rookie trait a flat 75.
                If Not League.RandomTraits Then
                    .Consistency = 75
                    .Durability = 75
                    .Greed = 75
                    .Loyalty = 75
                    .Personality = 75
                    .PlayForWinner = 75
                    .WorkEthic = 75
                Else
                    ' Consistency
                    If .Destiny = 9 Or .Destiny = 21 Then
                        .Consistency = RandomRange(1, 20)
                    ElseIf .Destiny = 13 Or .Destiny = 20 Then
                        .Consistency = RandomRange(21, 40)
                    ElseIf .Destiny = 6 Or .Destiny = 8 Or .Destiny = 11 Or .Destiny = 15 Or .Destiny = 18 Or .Destiny = 22 Then
                        .Consistency = RandomRange(41, 60)
                    ElseIf .Destiny = 2 Or .Destiny = 3 Or .Destiny = 4 Or .Destiny = 7 Or .Destiny = 10 Or .Destiny = 12 Or .Destiny = 16 Or .Destiny = 17 Then
                        .Consistency = RandomRange(61, 80)
                    Else
                        .Consistency = RandomRange(81, 100)
                    End If
                    ' Durability
                    i = RandomRange(1, 100)
                    ' Durability is rolled independently for each rookie, so two rookies with the
                    ' same Destiny can differ.
                    If i <= 1 Then
                        .Durability = RandomRange(1, 20)
                    ElseIf i <= 5 Then
                        .Durability = RandomRange(21, 40)
                    ElseIf i <= 20 Then
                        .Durability = RandomRange(41, 60)
                    ElseIf i <= 70 Then
                        .Durability = RandomRange(61, 80)
                    Else
                        .Durability = RandomRange(81, 100)
                    End If
                    ' Greed
                    If .Destiny = 5 Or .Destiny = 6 Or .Destiny = 13 Or .Destiny = 14 Or .Destiny = 20 Or .Destiny = 23 Then
                        .Greed = RandomRange(1, 40)
                    ElseIf .Destiny = 1 Or .Destiny = 3 Or .Destiny = 4 Or .Destiny = 7 Or .Destiny = 8 Or .Destiny = 15 Or .Destiny = 16 Or .Destiny = 18 Or .Destiny = 21 Then
                        .Greed = RandomRange(41, 60)
                    ElseIf .Destiny = 2 Or .Destiny = 10 Or .Destiny = 12 Or .Destiny = 17 Or .Destiny = 22 Then
                        .Greed = RandomRange(61, 80)
                    Else
                        .Greed = RandomRange(81, 100)
                    End If
                    ' Loyalty
                    If .Destiny = 2 Or .Destiny = 11 Or .Destiny = 17 Or .Destiny = 21 Then
                        .Loyalty = RandomRange(1, 20)
                    ElseIf .Destiny = 4 Or .Destiny = 9 Or .Destiny = 19 Or .Destiny = 22 Then
                        .Loyalty = RandomRange(21, 40)
                    ElseIf .Destiny = 5 Or .Destiny = 6 Or .Destiny = 7 Or .Destiny = 8 Or .Destiny = 13 Or .Destiny = 14 Or .Destiny = 15 Or .Destiny = 16 Or .Destiny = 18 Then
                        .Loyalty = RandomRange(41, 60)
                    ElseIf .Destiny = 1 Or .Destiny = 10 Then
                        .Loyalty = RandomRange(61, 80)
                    Else
                        .Loyalty = RandomRange(81, 100)
                    End If
                    ' Play for Winner
                    If .Destiny = 4 Or .Destiny = 21 Or .Destiny = 23 Then
                        .PlayForWinner = RandomRange(1, 20)
                    ElseIf .Destiny = 3 Or .Destiny = 5 Or .Destiny = 6 Or .Destiny = 18 Then
                        .PlayForWinner = RandomRange(21, 40)
                    ElseIf .Destiny = 1 Or .Destiny = 2 Or .Destiny = 8 Or .Destiny = 11 Or .Destiny = 12 Or .Destiny = 20 Then
                        .PlayForWinner = RandomRange(41, 60)
                    ElseIf .Destiny = 7 Or .Destiny = 9 Or .Destiny = 13 Or .Destiny = 14 Or .Destiny = 17 Or .Destiny = 22 Then
                        .PlayForWinner = RandomRange(61, 80)
                    Else
                        .PlayForWinner = RandomRange(81, 100)
                    End If
                    ' Work Ethic
                    If .Destiny = 9 Then
                        .WorkEthic = RandomRange(5, 24)
                    ElseIf .Destiny = 8 Or .Destiny = 11 Or .Destiny = 18 Then
                        .WorkEthic = RandomRange(25, 44)
                    ElseIf .Destiny = 2 Or .Destiny = 4 Or .Destiny = 6 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 15 Or .Destiny = 20 Then
                        .WorkEthic = RandomRange(45, 64)
                    ElseIf .Destiny = 1 Or .Destiny = 3 Or .Destiny = 5 Or .Destiny = 7 Or .Destiny = 19 Or .Destiny = 21 Or .Destiny = 22 Then
                        .WorkEthic = RandomRange(65, 84)
                    Else
                        ' The same fallback overlap as for players applies: unlisted Destinies
                        ' draw from 81 to 100.
                        .WorkEthic = RandomRange(81, 100)
                    End If
                    ' Personality
                    If .Destiny = 10 Or .Destiny = 15 Or .Destiny = 21 Then
                        .Personality = RandomRange(1, 20)
                    ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Or .Destiny = 17 Then
                        .Personality = RandomRange(21, 40)
                    ElseIf .Destiny = 2 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Or .Destiny = 19 Or .Destiny = 20 Then
                        .Personality = RandomRange(41, 70)
                    ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Or .Destiny = 18 Then
                        .Personality = RandomRange(61, 80)
                    Else
                        .Personality = RandomRange(81, 100)
                    End If
                End If
            End With
        End If

    End Sub


End Module
