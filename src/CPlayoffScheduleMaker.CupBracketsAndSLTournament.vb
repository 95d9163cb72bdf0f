''' <summary>
''' Partial class
''' </summary>
Partial Public Class CPlayoffScheduleMaker

#Region "schedules"

    ''' <summary>
    ''' Removes unplayed late-round cup games once a pairing has been decided, based on the current
    ''' League.GameDate. Only dates 282, 287 and 289 do anything, and each block ends with Exit Sub,
    ''' so at most one runs per call. Every block reads the pairings stored on schedule day 276 and
    ''' removes matching games from days 288 to 290, or from day 290 alone on date 289.
    ''' </summary>
    Private Sub UpdateCupBrackets()
        Dim m As Integer
        Dim i As Integer
        Dim CurTeam1 As Integer
        Dim CurTeam2 As Integer
        Dim j As Integer

        ' Dates 282 and 287 run identical logic over days 288 to 290, so a pairing that qualifies
        ' on either date loses all its remaining unplayed games from those days.
        If ModGlobals.League.GameDate = 282 Then
            For m = 1 To ModGlobals.ScheduleList.Item(276).Count
                ' A day-276 game qualifies only when its home team ID is above 64 and at least one
                ' of its two teams has ConfWins equal to exactly 3. AndAlso skips the TeamList
                ' lookups when the home ID is 64 or lower, while Or evaluates both lookups. For
                ' example, home 70 with ConfWins 3 against visitor 12 with 1 qualifies, and so
                ' does home 70 with 2 against visitor 12 with 3.
                If ModGlobals.ScheduleList.Item(276).Item(m).Home > 64 AndAlso (ModGlobals.TeamList.Item(ModGlobals.ScheduleList.Item(276).Item(m).Home).ConfWins = 3 Or ModGlobals.TeamList.Item(ModGlobals.ScheduleList.Item(276).Item(m).Visitor).ConfWins = 3) Then
                    CurTeam1 = ModGlobals.ScheduleList.Item(276).Item(m).Home
                    CurTeam2 = ModGlobals.ScheduleList.Item(276).Item(m).Visitor

                    'Remove unplayed later games between these teams
                    For i = 288 To 290
                        ' Entries that are Nothing are skipped, so empty slots in a day's list do
                        ' not stop the scan.
                        For j = 1 To ModGlobals.ScheduleList.Item(i).Count
                            If ModGlobals.ScheduleList.Item(i).Item(j) IsNot Nothing Then

                                ' The pair is matched in either orientation, so a game with the
                                ' two teams' home and visitor roles swapped is removed as well.
                                If ModGlobals.ScheduleList.Item(i).Item(j).Home = CurTeam1 And ModGlobals.ScheduleList.Item(i).Item(j).Visitor = CurTeam2 Then
                                    ' A HomeScore of 0 is taken to mean the game is unplayed, so
                                    ' games with a nonzero home score stay in the schedule.
                                    If ModGlobals.ScheduleList.Item(i).Item(j).HomeScore = 0 Then
                                        ModGlobals.ScheduleList.Item(i).Delete(j)
                                    End If

                                ElseIf ModGlobals.ScheduleList.Item(i).Item(j).Visitor = CurTeam1 And ModGlobals.ScheduleList.Item(i).Item(j).Home = CurTeam2 Then
                                    If ModGlobals.ScheduleList.Item(i).Item(j).HomeScore = 0 Then
                                        ModGlobals.ScheduleList.Item(i).Delete(j)
                                    End If
                                End If

                            End If
                        Next j

                    Next i
                End If
            Next m
            Exit Sub
        End If

        If ModGlobals.League.GameDate = 287 Then
            For m = 1 To ModGlobals.ScheduleList.Item(276).Count
                If ModGlobals.ScheduleList.Item(276).Item(m).Home > 64 AndAlso (ModGlobals.TeamList.Item(ModGlobals.ScheduleList.Item(276).Item(m).Home).ConfWins = 3 Or ModGlobals.TeamList.Item(ModGlobals.ScheduleList.Item(276).Item(m).Visitor).ConfWins = 3) Then
                    CurTeam1 = ModGlobals.ScheduleList.Item(276).Item(m).Home
                    CurTeam2 = ModGlobals.ScheduleList.Item(276).Item(m).Visitor

                    'Remove unplayed later games between these teams
                    For i = 288 To 290
                        For j = 1 To ModGlobals.ScheduleList.Item(i).Count
                            If ModGlobals.ScheduleList.Item(i).Item(j) IsNot Nothing Then

                                If ModGlobals.ScheduleList.Item(i).Item(j).Home = CurTeam1 And ModGlobals.ScheduleList.Item(i).Item(j).Visitor = CurTeam2 Then
                                    If ModGlobals.ScheduleList.Item(i).Item(j).HomeScore = 0 Then
                                        ModGlobals.ScheduleList.Item(i).Delete(j)
                                    End If

                                ElseIf ModGlobals.ScheduleList.Item(i).Item(j).Visitor = CurTeam1 And ModGlobals.ScheduleList.Item(i).Item(j).Home = CurTeam2 Then
                                    If ModGlobals.ScheduleList.Item(i).Item(j).HomeScore = 0 Then
                                        ModGlobals.ScheduleList.Item(i).Delete(j)
                                    End If
                                End If

                            End If
                        Next j

                    Next i
                End If
            Next m
            Exit Sub
        End If

        If ModGlobals.League.GameDate = 289 Then
            For m = 1 To ModGlobals.ScheduleList.Item(276).Count
                ' Uses the same qualification test as dates 282 and 287, but on date 289 only day
                ' 290 is searched, so games between a decided pair on days 288 and 289 are kept.
                If ModGlobals.ScheduleList.Item(276).Item(m).Home > 64 AndAlso (ModGlobals.TeamList.Item(ModGlobals.ScheduleList.Item(276).Item(m).Home).ConfWins = 3 Or ModGlobals.TeamList.Item(ModGlobals.ScheduleList.Item(276).Item(m).Visitor).ConfWins = 3) Then
                    CurTeam1 = ModGlobals.ScheduleList.Item(276).Item(m).Home
                    CurTeam2 = ModGlobals.ScheduleList.Item(276).Item(m).Visitor

                    'Remove unplayed later games between these teams
                    For i = 290 To 290
                        For j = 1 To ModGlobals.ScheduleList.Item(i).Count
                            If ModGlobals.ScheduleList.Item(i).Item(j) IsNot Nothing Then

                                If ModGlobals.ScheduleList.Item(i).Item(j).Home = CurTeam1 And ModGlobals.ScheduleList.Item(i).Item(j).Visitor = CurTeam2 Then
                                    If ModGlobals.ScheduleList.Item(i).Item(j).HomeScore = 0 Then
                                        ModGlobals.ScheduleList.Item(i).Delete(j)
                                    End If

                                ElseIf ModGlobals.ScheduleList.Item(i).Item(j).Visitor = CurTeam1 And ModGlobals.ScheduleList.Item(i).Item(j).Home = CurTeam2 Then
                                    If ModGlobals.ScheduleList.Item(i).Item(j).HomeScore = 0 Then
                                        ModGlobals.ScheduleList.Item(i).Delete(j)
                                    End If
                                End If

                            End If
                        Next j

                    Next i
                End If
            Next m
            Exit Sub
        End If

    End Sub


#End Region


#Region "Summer league"

    ''' <summary>
    ''' Seeds the summer league bracket by ranking teams on summer wins and pairing the top eight in
    ''' the four games of schedule day 24.
    ''' </summary>
    Public Sub SetupSLTournament()
        ' The arrays run from 0 to 32 and are filled from index 1, so NumTeams above 32 would
        ' overrun them, and index 0 stays unused.
        Dim curOrder(32) As Integer
        Dim curWins(32) As Integer

        Dim a As Integer
        Dim b As Integer
        Dim tOrder As Integer
        Dim tWins As Integer

        ' Position a pairs the ID from TeamList item a with the Wins of SummerTeamList item a, so
        ' both lists must hold the same teams in the same order.
        For a = 1 To ModGlobals.League.NumTeams
            curOrder(a) = ModGlobals.TeamList.Item(a).TeamID
            curWins(a) = ModGlobals.SummerTeamList.Item(a).Wins
        Next a

        'sort by wins
        For a = 1 To ModGlobals.League.NumTeams
            ' A bubble sort orders teams by descending wins, and the strict less-than comparison
            ' leaves tied teams in their TeamList order. For example, wins 5, 7, 3 become 7, 5, 3
            ' after the first pass, with the IDs moved alongside.
            For b = 1 To ModGlobals.League.NumTeams - 1
                If (curWins(b) < curWins(b + 1)) Then
                    tOrder = curOrder(b + 1)
                    tWins = curWins(b + 1)

                    curOrder(b + 1) = curOrder(b)
                    curWins(b + 1) = curWins(b)

                    curOrder(b) = tOrder
                    curWins(b) = tWins
                End If
            Next b
        Next a

        ' Seed 1 hosts seed 8, 2 hosts 7, 3 hosts 6 and 4 hosts 5. The four day-24 games must
        ' already exist, and with fewer than eight teams the lower seeds keep the array default of
        ' 0.
        ModGlobals.ScheduleList.Item(24).Item(1).Home = curOrder(1)
        ModGlobals.ScheduleList.Item(24).Item(1).Visitor = curOrder(8)
        ModGlobals.ScheduleList.Item(24).Item(2).Home = curOrder(2)
        ModGlobals.ScheduleList.Item(24).Item(2).Visitor = curOrder(7)
        ModGlobals.ScheduleList.Item(24).Item(3).Home = curOrder(3)
        ModGlobals.ScheduleList.Item(24).Item(3).Visitor = curOrder(6)
        ModGlobals.ScheduleList.Item(24).Item(4).Home = curOrder(4)
        ModGlobals.ScheduleList.Item(24).Item(4).Visitor = curOrder(5)

    End Sub

    ''' <summary>
    ''' Advances winners through the summer bracket by filling in Home and Visitor on games that
    ''' must already exist on days 25 and 26.
    ''' </summary>
    Public Sub UpdateSLTournament()

        'semifinals

        If ModGlobals.League.GameDate = 24 Then

            'semi #1
            If ModGlobals.ScheduleList.Item(24).Item(1).HomeScore > ModGlobals.ScheduleList.Item(24).Item(1).VisitorScore Then
                ' The home team advances only on a strictly higher score, so a tie sends the
                ' visitor through. The winner of the 1-versus-8 game hosts the winner of the
                ' 4-versus-5 game in day-25 game 1.
                ModGlobals.ScheduleList.Item(25).Item(1).Home = ModGlobals.ScheduleList.Item(24).Item(1).Home
            Else
                ModGlobals.ScheduleList.Item(25).Item(1).Home = ModGlobals.ScheduleList.Item(24).Item(1).Visitor
            End If

            If ModGlobals.ScheduleList.Item(24).Item(4).HomeScore > ModGlobals.ScheduleList.Item(24).Item(4).VisitorScore Then
                ModGlobals.ScheduleList.Item(25).Item(1).Visitor = ModGlobals.ScheduleList.Item(24).Item(4).Home
            Else
                ModGlobals.ScheduleList.Item(25).Item(1).Visitor = ModGlobals.ScheduleList.Item(24).Item(4).Visitor
            End If

            'semi #2
            If ModGlobals.ScheduleList.Item(24).Item(2).HomeScore > ModGlobals.ScheduleList.Item(24).Item(2).VisitorScore Then
                ' In day-25 game 2, the winner of the 2-versus-7 game is at home against the
                ' winner of the 3-versus-6 game.
                ModGlobals.ScheduleList.Item(25).Item(2).Home = ModGlobals.ScheduleList.Item(24).Item(2).Home
            Else
                ModGlobals.ScheduleList.Item(25).Item(2).Home = ModGlobals.ScheduleList.Item(24).Item(2).Visitor
            End If

            If ModGlobals.ScheduleList.Item(24).Item(3).HomeScore > ModGlobals.ScheduleList.Item(24).Item(3).VisitorScore Then
                ModGlobals.ScheduleList.Item(25).Item(2).Visitor = ModGlobals.ScheduleList.Item(24).Item(3).Home
            Else
                ModGlobals.ScheduleList.Item(25).Item(2).Visitor = ModGlobals.ScheduleList.Item(24).Item(3).Visitor
            End If


            Exit Sub
        End If

        'final game
        If ModGlobals.League.GameDate = 25 Then

            ' The winner of semifinal game 1 hosts the winner of semifinal game 2 in the single
            ' day-26 final, and ties again go to the visitor.
            If ModGlobals.ScheduleList.Item(25).Item(1).HomeScore > ModGlobals.ScheduleList.Item(25).Item(1).VisitorScore Then
                ModGlobals.ScheduleList.Item(26).Item(1).Home = ModGlobals.ScheduleList.Item(25).Item(1).Home
            Else
                ModGlobals.ScheduleList.Item(26).Item(1).Home = ModGlobals.ScheduleList.Item(25).Item(1).Visitor
            End If

            If ModGlobals.ScheduleList.Item(25).Item(2).HomeScore > ModGlobals.ScheduleList.Item(25).Item(2).VisitorScore Then
                ModGlobals.ScheduleList.Item(26).Item(1).Visitor = ModGlobals.ScheduleList.Item(25).Item(2).Home
            Else
                ModGlobals.ScheduleList.Item(26).Item(1).Visitor = ModGlobals.ScheduleList.Item(25).Item(2).Visitor
            End If

        End If

    End Sub

#End Region


End Class
