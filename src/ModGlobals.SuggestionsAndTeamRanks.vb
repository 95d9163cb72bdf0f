' Keeps the game-wide database handle and the player, team and suggestion lists, and uses them to
' apply coaching suggestions to players, record playoff matchups and value and rank teams.
' UpdateSuggestion reads a suggestion, finds its player through PlayerList and changes that
' player's shot preferences or personality and attitude scores. SavePlayoffRounds turns the league
' date into a round number and writes both teams' current playoff state to the PlayoffRounds table
' through g_gameDB. ValueTeam and PowerRankTeam both sort a roster's Credits and take a weighted
' sum of the best players. RerankTeams calls ValueTeam for every team and then overwrites each
' DraftRank with the team's place in the sorted order.
Imports ElectricUI.Au.DataAccess
Imports ElectricUI

Partial Module ModGlobals

    ''' <summary>
    ''' Shared database connection; SavePlayoffRounds writes through it, so it must be assigned and
    ''' opened before that call.
    ''' </summary>
    Public g_gameDB As SQLite

    ''' <summary>
    ''' Shared lists looked up by number: players by the numbers stored on suggestions and rosters,
    ''' and teams by the IDs passed in.
    ''' </summary>
    Public PlayerList As clsPlayerList
    Public TeamList As clsTeamList
    Public SuggestionList As clsSuggestionList

    ''' <summary>
    ''' Applies one suggestion, found by its index in SuggestionList, to the player it names. IDs 11
    ''' to 59 move preference weight from one shot type to another. IDs 61 to 64 raise personality
    ''' and attitude. Any other ID below 100 only clamps the scores to 100, and IDs of 100 or more
    ''' change nothing.
    ''' </summary>
    Private Sub UpdateSuggestion(ByRef iSuggest As Integer)
        'intialize var
        Dim iPlayerNo As Integer = SuggestionList.Item(iSuggest).Player
        ' Signed amount of preference to move; it is worked out from the tens digit of the ID,
        ' scaled and capped below before it is applied.
        Dim iDiff As Integer
        Dim iPlayer As clsPlayer = PlayerList.Item(iPlayerNo)
        'check for training suggestion above 10
        If SuggestionList.Item(iSuggest).SuggestionID > 10 And SuggestionList.Item(iSuggest).SuggestionID < 60 Then
            'based on suggestion, get diff
            If Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 1 Then
                ' The tens digit picks the preference that gains (1 PostUp, 2 CS, 3 PullUp, 4
                ' DriveShot, 5 DriveKick), and the starting gap is its slot 2 minus its slot 1.
                iDiff = iPlayer.GetPrefPostUp(2) - iPlayer.GetPrefPostUp(1)
            ElseIf Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 2 Then
                iDiff = iPlayer.GetPrefCS(2) - iPlayer.GetPrefCS(1)
            ElseIf Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 3 Then
                iDiff = iPlayer.GetPrefPullUp(2) - iPlayer.GetPrefPullUp(1)
            ElseIf Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 4 Then
                iDiff = iPlayer.GetPrefDriveShot(2) - iPlayer.GetPrefDriveShot(1)
            ElseIf Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 5 Then
                iDiff = iPlayer.GetPrefDriveKick(2) - iPlayer.GetPrefDriveKick(1)
            End If
            'increment or decrement value by a factor
            iDiff = Int(SuggestionList.Item(iSuggest).Length / 28 * iDiff)

            'adjust depending on current preference
            If iDiff > 0 Then
                ' The ones digit picks, with the same mapping, the preference that loses. A
                ' positive amount is capped at that preference's slot 1 value. Example: ID 23, CS
                ' slots 40 and 20, Length 14 gives Int(14 / 28 * 20) = 10; with PullUp slot 1 at 6
                ' the amount becomes 6. A negative amount is not capped, and Int rounds it down,
                ' so -2.5 becomes -3.
                If (SuggestionList.Item(iSuggest).SuggestionID - (Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10)) = 1 Then
                    If iDiff > iPlayer.GetPrefPostUp(1) Then
                        iDiff = iPlayer.GetPrefPostUp(1)
                    End If
                ElseIf (SuggestionList.Item(iSuggest).SuggestionID - (Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10)) = 2 Then
                    If iDiff > iPlayer.GetPrefCS(1) Then
                        iDiff = iPlayer.GetPrefCS(1)
                    End If
                ElseIf (SuggestionList.Item(iSuggest).SuggestionID - (Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10)) = 3 Then
                    If iDiff > iPlayer.GetPrefPullUp(1) Then
                        iDiff = iPlayer.GetPrefPullUp(1)
                    End If
                ElseIf (SuggestionList.Item(iSuggest).SuggestionID - (Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10)) = 4 Then
                    If iDiff > iPlayer.GetPrefDriveShot(1) Then
                        iDiff = iPlayer.GetPrefDriveShot(1)
                    End If
                ElseIf (SuggestionList.Item(iSuggest).SuggestionID - (Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10)) = 5 Then
                    If iDiff > iPlayer.GetPrefDriveKick(1) Then
                        iDiff = iPlayer.GetPrefDriveKick(1)
                    End If
                End If

            End If
            'adjust preference for the player
            If RandomRange(1, 100) <= iPlayer.WorkEthic Then
                ' Applied only if a 1 to 100 roll is at or below WorkEthic. The gaining
                ' preference's slot 1 goes up by iDiff and slot 2 is then set to the new slot 1,
                ' which closes the gap that was measured.
                If Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 1 Then
                    iPlayer.SetPrefPostUp(iPlayer.GetPrefPostUp(1) + iDiff, 1)
                    iPlayer.SetPrefPostUp(iPlayer.GetPrefPostUp(1), 2)
                ElseIf Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 2 Then
                    iPlayer.SetPrefCS(iPlayer.GetPrefCS(1) + iDiff, 1)
                    iPlayer.SetPrefCS(iPlayer.GetPrefCS(1), 2)
                ElseIf Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 3 Then
                    iPlayer.SetPrefPullUp(iPlayer.GetPrefPullUp(1) + iDiff, 1)
                    iPlayer.SetPrefPullUp(iPlayer.GetPrefPullUp(1), 2)
                ElseIf Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 4 Then
                    iPlayer.SetPrefDriveShot(iPlayer.GetPrefDriveShot(1) + iDiff, 1)
                    iPlayer.SetPrefDriveShot(iPlayer.GetPrefDriveShot(1), 2)
                ElseIf Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 5 Then
                    iPlayer.SetPrefDriveKick(iPlayer.GetPrefDriveKick(1) + iDiff, 1)
                    iPlayer.SetPrefDriveKick(iPlayer.GetPrefDriveKick(1), 2)
                End If
                ' The losing preference gives up the same amount, so the two slot 1 values move by
                ' equal and opposite steps. A ones digit of 0 or 6 to 9 matches no branch, and
                ' then only the gain is applied.
                If (SuggestionList.Item(iSuggest).SuggestionID - (Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10)) = 1 Then
                    iPlayer.SetPrefPostUp(iPlayer.GetPrefPostUp(1) - iDiff, 1)
                    iPlayer.SetPrefPostUp(iPlayer.GetPrefPostUp(1), 2)
                ElseIf (SuggestionList.Item(iSuggest).SuggestionID - (Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10)) = 2 Then
                    iPlayer.SetPrefCS(iPlayer.GetPrefCS(1) - iDiff, 1)
                    iPlayer.SetPrefCS(iPlayer.GetPrefCS(1), 2)
                ElseIf (SuggestionList.Item(iSuggest).SuggestionID - (Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10)) = 3 Then
                    iPlayer.SetPrefPullUp(iPlayer.GetPrefPullUp(1) - iDiff, 1)
                    iPlayer.SetPrefPullUp(iPlayer.GetPrefPullUp(1), 2)
                ElseIf (SuggestionList.Item(iSuggest).SuggestionID - (Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10)) = 4 Then
                    iPlayer.SetPrefDriveShot(iPlayer.GetPrefDriveShot(1) - iDiff, 1)
                    iPlayer.SetPrefDriveShot(iPlayer.GetPrefDriveShot(1), 2)
                ElseIf (SuggestionList.Item(iSuggest).SuggestionID - (Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10)) = 5 Then
                    iPlayer.SetPrefDriveKick(iPlayer.GetPrefDriveKick(1) - iDiff, 1)
                    iPlayer.SetPrefDriveKick(iPlayer.GetPrefDriveKick(1), 2)
                End If
            End If
        Else
            ' Reached by IDs up to 10, exactly 60, and 60 or more; only those below 100 are
            ' handled here.
            If SuggestionList.Item(iSuggest).SuggestionID < 100 Then
                If SuggestionList.Item(iSuggest).SuggestionID = 61 Then
                    If RandomRange(1, 100) <= iPlayer.WorkEthic Then
                        ' For IDs 61 and 62 only the personality gain depends on the work-ethic
                        ' roll; the AttitudeT rise after it is applied every time.
                        iPlayer.Personality = iPlayer.Personality + RandomRange(1, 4)
                    End If
                    iPlayer.AttitudeT = iPlayer.AttitudeT + 2
                ElseIf SuggestionList.Item(iSuggest).SuggestionID = 62 Then
                    If RandomRange(1, 100) <= iPlayer.WorkEthic Then
                        iPlayer.Personality = iPlayer.Personality + RandomRange(3, 7)
                    End If
                    iPlayer.AttitudeT = iPlayer.AttitudeT + 3
                ElseIf SuggestionList.Item(iSuggest).SuggestionID = 63 Then
                    ' For IDs 63 and 64 every change, attitudes included, depends on one
                    ' work-ethic roll, so a failed roll leaves the player unchanged.
                    If RandomRange(1, 100) <= iPlayer.WorkEthic Then
                        iPlayer.Personality = iPlayer.Personality + RandomRange(5, 14)
                        iPlayer.AttitudeC = iPlayer.AttitudeC + 5
                        iPlayer.AttitudeT = iPlayer.AttitudeT + 5
                    End If
                ElseIf SuggestionList.Item(iSuggest).SuggestionID = 64 Then
                    If RandomRange(1, 100) <= iPlayer.WorkEthic Then
                        iPlayer.Personality = iPlayer.Personality + RandomRange(10, 19)
                        iPlayer.AttitudeT = iPlayer.AttitudeT + 10
                        iPlayer.AttitudeC = iPlayer.AttitudeC + 10
                        iPlayer.AttitudeO = iPlayer.AttitudeO + 5
                    End If
                End If
                ' Upper clamp for every ID in this branch, including IDs that changed nothing; no
                ' lower bound is applied.
                If iPlayer.Personality > 100 Then iPlayer.Personality = 100
                If iPlayer.AttitudeC > 100 Then iPlayer.AttitudeC = 100
                If iPlayer.AttitudeT > 100 Then iPlayer.AttitudeT = 100
                If iPlayer.AttitudeO > 100 Then iPlayer.AttitudeO = 100
            End If
        End If
        iPlayer = Nothing
    End Sub

    ''' <summary>
    ''' Inserts one PlayoffRounds row for a matchup, keyed by season and a round number taken from
    ''' the current game date.
    ''' </summary>
    Public Sub SavePlayoffRounds(intHome As Integer, intVisitor As Integer)
        'declare variables
        Dim intRound As Integer
        Dim params As New List(Of insertParameterSQLite)
        ' Date bands: up to 317 is round 1, 318 to 329 round 2, 330 to 341 round 3, and above 341
        ' round 4. For example, date 335 fails the first two tests and passes "> 329", giving
        ' round 3.
        If League.GameDate <= 317 Then
            intRound = 1
        ElseIf League.GameDate > 341 Then
            intRound = 4
        ElseIf League.GameDate > 329 Then
            intRound = 3
        ElseIf League.GameDate > 317 Then
            intRound = 2
        End If
        params = New List(Of insertParameterSQLite)
        params.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
        params.Add(New insertParameterSQLite With {.name = "@Round", .value = intRound})
        params.Add(New insertParameterSQLite With {.name = "@HomeID", .value = intHome})
        ' Wins, seed and conference are read from TeamList at call time, so the row records the
        ' series state as of this call.
        params.Add(New insertParameterSQLite With {.name = "@HomeWins", .value = TeamList.Item(intHome).PlayoffWins})
        params.Add(New insertParameterSQLite With {.name = "@HomeSeed", .value = TeamList.Item(intHome).PlayoffSeed})
        params.Add(New insertParameterSQLite With {.name = "@HomeConf", .value = TeamList.Item(intHome).ConferenceID})
        params.Add(New insertParameterSQLite With {.name = "@AwayID", .value = intVisitor})
        params.Add(New insertParameterSQLite With {.name = "@AwayWins", .value = TeamList.Item(intVisitor).PlayoffWins})
        params.Add(New insertParameterSQLite With {.name = "@AwaySeed", .value = TeamList.Item(intVisitor).PlayoffSeed})
        params.Add(New insertParameterSQLite With {.name = "@AwayConf", .value = TeamList.Item(intVisitor).ConferenceID})
        Dim cmmdText = "INSERT INTO PlayoffRounds (Season, Round, HomeID, HomeWins, HomeSeed, HomeConf, AwayID, AwayWins, AwaySeed, AwayConf) VALUES " & _
                "(@Season, @Round, @HomeID, @HomeWins, @HomeSeed, @HomeConf, @AwayID, @AwayWins, @AwaySeed, @AwayConf)"
        ' Named parameters carry every value into the statement rather than being joined into the
        ' SQL text.
        g_gameDB.preparedInsert(cmmdText, params, Nothing)
    End Sub

    ''' <summary>
    ''' Sets the team's DraftRank to a weighted average of its best nine Credits values. RerankTeams
    ''' later replaces that value with a rank position.
    ''' </summary>
    Public Sub ValueTeam(ByRef iTeam As Integer)
        Dim intTopPlayers(20) As Integer
        Dim intTemp As Integer
        Dim intCounter As Integer
        Dim intTeamValue As Integer
        For intCounter = 1 To 20
            intTopPlayers(intCounter) = 0
        Next

        ' Slots 1 to 20 hold Credits for the current roster; a roster of more than 20 players
        ' would index past the array's upper bound.
        For intCounter = 1 To TeamList.Item(iTeam).NumPlayers
            intTopPlayers(intCounter) = (PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(intCounter))).Credits
        Next

        ' Twenty bubble passes over slots 1 to 20 sort them from highest to lowest; slot 0 is not
        ' used.
        For intCounter = 1 To 20
            For loopcounter = 1 To 19
                If intTopPlayers(loopcounter) < intTopPlayers(loopcounter + 1) Then
                    intTemp = intTopPlayers(loopcounter)
                    intTopPlayers(loopcounter) = intTopPlayers(loopcounter + 1)
                    intTopPlayers(loopcounter + 1) = intTemp

                End If
            Next
        Next
        ' Weights by position: 1 and 2 get 1.25, 3 and 4 get 1.1, 5 is unchanged, 6 and 7 get 0.9,
        ' and 8 and 9 get 0.75, each truncated with Int.
        For intCounter = 1 To 2
            intTopPlayers(intCounter) = Int(intTopPlayers(intCounter) * 1.25)
        Next intCounter
        For intCounter = 3 To 4
            intTopPlayers(intCounter) = Int(intTopPlayers(intCounter) * 1.1)
        Next intCounter
        For intCounter = 6 To 7
            intTopPlayers(intCounter) = Int(intTopPlayers(intCounter) * 0.9)
        Next intCounter
        For intCounter = 8 To 9
            intTopPlayers(intCounter) = Int(intTopPlayers(intCounter) * 0.75)
        Next intCounter
        intTeamValue = 0
        For intCounter = 1 To 9
            intTeamValue = intTeamValue + intTopPlayers(intCounter)
        Next
        ' The sum is always divided by 9, so a short roster counts its empty slots as zero.
        ' Example: credits 1000 down to 200 in steps of 100 give a weighted sum of 5810, and
        ' Int(5810 / 9) = 645.
        TeamList.Item(iTeam).DraftRank = Int(intTeamValue / 9)
    End Sub

    ''' <summary>
    ''' Values every team, then ranks them by value in ascending order, so the lowest-valued team
    ''' gets DraftRank 1.
    ''' </summary>
    Public Sub RerankTeams()

        Dim arrTeams() As Integer
        Dim arrRanking() As Integer
        Dim intTemp, intTemp2 As Integer
        ReDim arrRanking(League.NumTeams)
        ReDim arrTeams(League.NumTeams)

        For intCounter = 1 To League.NumTeams
            ' ValueTeam writes to the entry at TeamID, but the value is read back from position
            ' intCounter, so the two must refer to the same team.
            Dim iTeam As Integer = TeamList.Item(intCounter).TeamID
            ValueTeam(iTeam)
            arrRanking(intCounter) = TeamList.Item(intCounter).DraftRank
            arrTeams(intCounter) = TeamList.Item(intCounter).TeamID
        Next intCounter

        ' Ascending bubble sort that keeps the team IDs paired with their values. The strict ">"
        ' leaves tied teams in list order. Example: values 700, 500 and 600 for teams 1, 2 and 3
        ' give team 2 rank 1, team 3 rank 2 and team 1 rank 3.
        For intCounter = 1 To League.NumTeams
            For loopcounter = 1 To League.NumTeams - 1
                If arrRanking(loopcounter) > arrRanking(loopcounter + 1) Then
                    intTemp = arrRanking(loopcounter)
                    arrRanking(loopcounter) = arrRanking(loopcounter + 1)
                    arrRanking(loopcounter + 1) = intTemp
                    intTemp2 = arrTeams(loopcounter)
                    arrTeams(loopcounter) = arrTeams(loopcounter + 1)
                    arrTeams(loopcounter + 1) = intTemp2
                End If
            Next loopcounter
        Next intCounter

        For intCounter = 1 To League.NumTeams
            ' This overwrites the raw values that ValueTeam stored, so DraftRank holds a rank from
            ' 1 to NumTeams afterwards.
            TeamList.Item(arrTeams(intCounter)).DraftRank = intCounter
        Next intCounter

    End Sub

    ''' <summary>
    ''' Returns a strength score for one team from the weighted sum of its eight best adjusted
    ''' Credits values; it stores nothing on the team.
    ''' </summary>
    Public Function PowerRankTeam(ByRef iTeam As Integer) As Integer

        Dim intRank As Integer
        Dim intTopPlayers(20) As Integer
        Dim intTemp As Integer
        Dim intCounter As Integer
        Dim intTeamValue As Integer

        ' A newly declared local array already starts as zeros, so clearing slots 1 to 15 leaves
        ' 16 to 20 at zero as well.
        For intCounter = 1 To 15
            intTopPlayers(intCounter) = 0
        Next

        For intCounter = 1 To TeamList.Item(iTeam).NumPlayers
            intTopPlayers(intCounter) = (PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(intCounter))).Credits
            ' A player with a GetDefender(1) value of 80 or more counts 250 extra before sorting.
            ' For example, 1000 credits become 1250 and, in a top-two slot, Int(1250 * 1.3) =
            ' 1625.
            If (PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(intCounter))).GetDefender(1) >= 80 Then
                intTopPlayers(intCounter) = intTopPlayers(intCounter) + 250
            End If
        Next

        For intCounter = 1 To 20
            For loopcounter = 1 To 19
                If intTopPlayers(loopcounter) < intTopPlayers(loopcounter + 1) Then
                    intTemp = intTopPlayers(loopcounter)
                    intTopPlayers(loopcounter) = intTopPlayers(loopcounter + 1)
                    intTopPlayers(loopcounter + 1) = intTemp
                End If
            Next
        Next
        ' Weights: 1 and 2 get 1.3, 3 and 4 get 1.1, 5 and 6 get 0.9, and 7 and 8 get 0.6; only
        ' the first eight slots are summed.
        For intCounter = 1 To 2
            intTopPlayers(intCounter) = Int(intTopPlayers(intCounter) * 1.3)
        Next intCounter
        For intCounter = 3 To 4
            intTopPlayers(intCounter) = Int(intTopPlayers(intCounter) * 1.1)
        Next intCounter
        For intCounter = 5 To 6
            intTopPlayers(intCounter) = Int(intTopPlayers(intCounter) * 0.9)
        Next intCounter
        For intCounter = 7 To 8
            intTopPlayers(intCounter) = Int(intTopPlayers(intCounter) * 0.6)
        Next intCounter
        intTeamValue = 0
        For intCounter = 1 To 8
            intTeamValue = intTeamValue + intTopPlayers(intCounter)
        Next
        ' The raw weighted sum is returned without dividing by eight, so it is on a different
        ' scale from ValueTeam's average.
        intRank = intTeamValue
        PowerRankTeam = intRank
    End Function

End Module
