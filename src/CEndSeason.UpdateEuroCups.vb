' Runs the end-of-season cup reshuffle for the 72 teams held at TeamList positions 65 to 136,
' which are treated as nine groups of eight consecutive entries. It first adjusts each team's
' Overall rating from its win ratio and cup results. It then builds a 24-entry top-cup list from
' the two cup-final winners, the group champions and quotas weighted by group strength. The next
' 32 highest-rated teams go to the second cup, every Cash budget is reset from rating and
' OwnerSpend, and each human-owned club gets two email rows. All steps share TeamList, so their
' order matters: ratings change before group strength and cup placement are worked out.
Imports System.Data.SQLite
Imports ElectricUI.Au.DataAccess
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class CEndSeason
    ''' <summary>
    ''' Changes TeamList in place and writes to the Emails table. It reads the last game of
    ''' ScheduleList(318) and of ScheduleList(296) as the two cup finals.
    ''' </summary>
    Private Sub UpdateEuroCups()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim z As Integer
        Dim TeamFound As Boolean
        ' Used from index 1, with j counting the filled entries. Slots 1 and 2 go to the two final
        ' winners, and the quota count further down skips them.
        Dim CupQual(24) As Integer
        Dim LeagueChampList(32) As Integer
        Dim CurrentCupChamp(9) As Integer
        Dim TeamWins As Integer
        Dim TeamGames As Integer
        Dim hp As Integer
        Dim hq As Integer
        ' Per-group rating totals (hr) and group numbers (hs) are sorted together, so hs(1) ends
        ' up naming the strongest group.
        Dim hr(9) As Integer
        Dim hs(9) As Integer
        Dim ht As Integer
        Dim hu As Integer
        ' Holds one group's ratings and TeamIDs, sorted together in descending order by rating.
        Dim ha(8) As Integer
        Dim hb(8) As Integer
        Dim hc As Integer
        ' Holds the TeamIDs and sort weights of all 72 teams, indexed 1 to 72 as list position
        ' minus 64, for choosing the second cup.
        Dim hv(72) As Integer
        Dim hw(72) As Integer
        Dim TeamQual As Integer
        Dim sModifiedFields As String = ""
        Dim pInsertParams As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)

        For z = 1 To 9
            CurrentCupChamp(z) = 0
        Next
        For i = 1 To 24
            CupQual(i) = 0
        Next
        For i = 1 To 32
            LeagueChampList(i) = 0
        Next

        With TeamList
            ' change teams overall ratings
            For i = 65 To 136
                With .Item(i)
                    TeamGames = .ConfWins + .ConfLosses + .DivWins + .DivLosses
                    TeamWins = .ConfWins + .DivWins
                    ' gets rid of the minus number bug
                    z = .ConfLosses + .DivLosses
                    ' The / operator divides as Double, so a 10-6 record gives 0.625 and changes
                    ' nothing. Below 0.4, a team above 30 drops a point; a team at 30 or less
                    ' drops only if it is also below 0.25 and above 10. With zero games the ratio
                    ' is NaN, so only the EuroComp = 1 test can still fire.
                    If TeamWins / TeamGames < 0.4 Then
                        If .Overall > 30 Then
                            .Overall -= 1
                        ElseIf TeamWins / TeamGames < 0.25 And .Overall > 10 Then
                            .Overall -= 1
                        End If
                    ElseIf (TeamWins / TeamGames > 0.7 Or .EuroComp = 1) AndAlso .Overall < 80 Then
                        .Overall += 1
                    End If
                End With
            Next
        End With


        j = 0

        With ScheduleList(318)
            ' championship cup final 
            If .Item(.Count - 1).HomeScore > .Item(.Count - 1).VisitorScore Then
                CupQual(1) = .Item(.Count - 1).Home
                If TeamList.Item(.Item(.Count - 1).Home).Overall < 98 Then
                    TeamList.Item(.Item(.Count - 1).Home).Overall += 3
                Else
                    TeamList.Item(.Item(.Count - 1).Home).Overall = 100
                End If
                If TeamList.Item(.Item(.Count - 1).Visitor).Overall < 99 Then
                    TeamList.Item(.Item(.Count - 1).Visitor).Overall += 2
                Else
                    TeamList.Item(.Item(.Count - 1).Visitor).Overall = 100
                End If
            Else
                CupQual(1) = .Item(.Count - 1).Visitor
                If TeamList.Item(.Item(.Count - 1).Home).Overall < 99 Then
                    TeamList.Item(.Item(.Count - 1).Home).Overall += 2
                Else
                    TeamList.Item(.Item(.Count - 1).Home).Overall = 100
                End If
                If TeamList.Item(.Item(.Count - 1).Visitor).Overall < 98 Then
                    TeamList.Item(.Item(.Count - 1).Visitor).Overall += 3
                Else
                    TeamList.Item(.Item(.Count - 1).Visitor).Overall = 100
                End If
            End If

            ' Slot 1 is now filled, so further qualifiers start at index 2.
            j = 1
        End With

        With ScheduleList(296)
            ' first cup final (just below top league)
            If .Item(.Count - 1).HomeScore > .Item(.Count - 1).VisitorScore Then
                CupQual(2) = .Item(.Count - 1).Home
                If TeamList.Item(.Item(.Count - 1).Home).Overall < 99 Then
                    TeamList.Item(.Item(.Count - 1).Home).Overall += 2
                Else
                    TeamList.Item(.Item(.Count - 1).Home).Overall = 100
                End If
                If TeamList.Item(.Item(.Count - 1).Visitor).Overall < 100 Then
                    TeamList.Item(.Item(.Count - 1).Visitor).Overall += 1
                Else
                    TeamList.Item(.Item(.Count - 1).Visitor).Overall = 100
                End If
            Else
                CupQual(2) = .Item(.Count - 1).Visitor
                If TeamList.Item(.Item(.Count - 1).Home).Overall < 100 Then
                    TeamList.Item(.Item(.Count - 1).Home).Overall += 1
                Else
                    TeamList.Item(.Item(.Count - 1).Home).Overall = 100
                End If
                If TeamList.Item(.Item(.Count - 1).Visitor).Overall < 99 Then
                    TeamList.Item(.Item(.Count - 1).Visitor).Overall += 2
                Else
                    TeamList.Item(.Item(.Count - 1).Visitor).Overall = 100
                End If
            End If

            j = 2
        End With

        For i = 0 To 8
            For k = (i * 8) + 65 To (i * 8) + 72
                With TeamList
                    ' A team with exactly 3 playoff wins counts as the group champion. If several
                    ' teams in a group match, the last one scanned wins, and if none match, the
                    ' entry stays 0.
                    If .Item(k).PlayoffWins = 3 Then
                        CurrentCupChamp(i + 1) = .Item(k).TeamID
                        If .Item(k).Overall < 90 Then
                            .Item(k).Overall += 1
                        End If
                    End If
                End With
            Next k
        Next i

        ' Now we add the current league and division champs to the list of cup qualifiers
        For z = 1 To 9
            TeamFound = False
            ' This avoids adding a group champion twice when it has already qualified by winning a
            ' cup final.
            For k = 1 To j
                If CurrentCupChamp(z) = CupQual(k) Then
                    TeamFound = True
                End If
            Next k
            If TeamFound = False Then
                j += 1
                CupQual(j) = CurrentCupChamp(z)
            End If
        Next z

        ' Get rid of the current league champ selected last year
        For i = 65 To 136
            ' This must come after the rating update above, which reads the old EuroComp value.
            TeamList.Item(i).EuroComp = 0
            TeamList.Item(i).EuroGroup = ""
        Next

        ' Now we add the top 3 teams from each conference to the list of cup qualifiers ..
        For i = 0 To 8
            For k = (i * 8) + 65 To (i * 8) + 72
                ' hr starts at zero because VB arrays are created zero-filled, so each entry
                ' becomes the sum of the eight ratings in its group.
                hr(i + 1) += TeamList.Item(k).Overall
            Next k
            hs(i + 1) = i + 1
        Next i

        ' This is a descending bubble sort over 9 group totals; 9 passes are more than the 8
        ' needed. Swapping hs together with hr keeps each total tied to its group, e.g. totals 400
        ' and 420 at positions 1 and 2 swap so that group 2 leads.
        For i = 1 To 9
            For k = 1 To 8
                If hr(k) < hr(k + 1) Then
                    ht = hr(k)
                    hr(k) = hr(k + 1)
                    hr(k + 1) = ht
                    hu = hs(k)
                    hs(k) = hs(k + 1)
                    hs(k + 1) = hu
                End If
            Next k
        Next i

        k = 0

        ' Each pass through this loop is one round. k raises every group's target by one per round
        ' until 24 teams have qualified.
        While j < 24
            For i = 1 To 9
                ' These are the round-0 targets: 4 for the strongest group, 3 for ranks 2 to 4, 2
                ' for ranks 5 to 8 and 1 for the weakest. That makes 4+9+8+1 = 22, which with the
                ' two final winners fills exactly 24 when nothing overlaps.
                If i = 1 Then
                    l = 4 + k
                ElseIf i <= 4 Then
                    l = 3 + k
                ElseIf i <= 8 Then
                    l = 2 + k
                Else
                    l = 1 + k
                End If
                z = 0
                ' hs(i) gives the group number of the i-th strongest group, which maps back to its
                ' eight list positions.
                For hp = ((hs(i) - 1) * 8) + 65 To ((hs(i) - 1) * 8) + 72
                    z += 1
                    ha(z) = TeamList.Item(hp).Overall
                    hb(z) = TeamList.Item(hp).TeamID
                Next hp
                ' This sort puts the highest-rated teams of the group first, so they are the first
                ' ones offered a place.
                For hp = 1 To 8
                    For hq = 1 To 7
                        If ha(hq) < ha(hq + 1) Then
                            ht = ha(hq)
                            ha(hq) = ha(hq + 1)
                            ha(hq + 1) = ht
                            hu = hb(hq)
                            hb(hq) = hb(hq + 1)
                            hb(hq + 1) = hu
                        End If
                    Next hq
                Next hp
                ' Teams already listed from this group count against its target, so l becomes the
                ' number of places still open. Starting at index 3 means the two final winners
                ' never use up a group's quota.
                For hc = 3 To j
                    ' we dont want to compare them to themselves within the same conference
                    If (CupQual(hc) >= ((hs(i) - 1) * 8) + 65) And (CupQual(hc) <= ((hs(i) - 1) * 8) + 72) Then
                        l -= 1
                    End If
                Next hc

                ' Walking down the sorted group, teams not yet listed are added until the open
                ' places run out. Teams already present are skipped without using up a place.
                For z = 1 To 8
                    If l > 0 Then
                        TeamFound = False
                        For hp = 1 To j
                            If CupQual(hp) = hb(z) Then
                                TeamFound = True
                            End If
                        Next hp
                        If TeamFound = False Then
                            j += 1
                            CupQual(j) = hb(z)
                            l -= 1
                        End If
                    End If
                Next z
            Next i

            ' If the round left the list short of 24, the next round's targets rise by one for
            ' every group.
            k += 1
        End While

        For i = 1 To 24
            TeamList.Item(CupQual(i)).EuroComp = 1
        Next i

        ' and all of the remaining teams are in the other cup ..
        For i = 65 To 136
            ' Top-cup teams get weight 0, so the descending sort pushes them to the end of the
            ' list.
            If TeamList.Item(i).EuroComp = 0 Then
                hv(i - 64) = TeamList.Item(i).TeamID
                hw(i - 64) = TeamList.Item(i).Overall
            Else
                hv(i - 64) = TeamList.Item(i).TeamID
                hw(i - 64) = 0
            End If
        Next i

        ' j is reused here as a loop counter because the qualifier count is no longer needed.
        For i = 1 To 72
            For j = 1 To 71
                If hw(j) < hw(j + 1) Then
                    ht = hw(j)
                    hw(j) = hw(j + 1)
                    hw(j + 1) = ht
                    hu = hv(j)
                    hv(j) = hv(j + 1)
                    hv(j + 1) = hu
                End If
            Next j
        Next i

        ' The 32 highest-rated teams outside the top cup enter the second cup; the remaining 16
        ' keep EuroComp 0.
        For i = 1 To 32
            TeamList.Item(hv(i)).EuroComp = 2
        Next i

        For i = 65 To 136
            ' The base budget is 150000 per rating point, scaled by OwnerSpend. For example, an
            ' Overall of 60 gives 9,000,000, which becomes 24,750,000 at OwnerSpend 5 and
            ' 6,750,000 at OwnerSpend 1. Any other OwnerSpend value keeps the base amount.
            TeamList.Item(i).Cash = 150000 * TeamList.Item(i).Overall
            If TeamList.Item(i).OwnerSpend = 5 Then
                TeamList.Item(i).Cash = CInt(Int(TeamList.Item(i).Cash * 2.75))
            ElseIf TeamList.Item(i).OwnerSpend = 4 Then
                TeamList.Item(i).Cash = Int(TeamList.Item(i).Cash * 2)
            ElseIf TeamList.Item(i).OwnerSpend = 3 Then
                TeamList.Item(i).Cash = CInt(Int(TeamList.Item(i).Cash * 1.25))
            ElseIf TeamList.Item(i).OwnerSpend = 2 Then
                TeamList.Item(i).Cash = Int(TeamList.Item(i).Cash * 1)
            ElseIf TeamList.Item(i).OwnerSpend = 1 Then
                TeamList.Item(i).Cash = CInt(Int(TeamList.Item(i).Cash * 0.75))
            End If
        Next i

        For TeamQual = 65 To 136
            If TeamList.Item(TeamQual).HumanOwned = True Then
                If TeamList.Item(TeamQual).EuroComp = 1 Then
                    ' GetChampName(3) names the top cup (EuroComp 1) and GetChampName(4) names the
                    ' second cup (EuroComp 2).
                    sModifiedFields = "Congratulations! Your club has qualified for the " & League.GetChampName(3) & "! This is the top level cup season - best of luck to you next year!"
                ElseIf TeamList.Item(TeamQual).EuroComp = 2 Then
                    sModifiedFields = "Congratulations! Your club has qualified for the " & League.GetChampName(4) & "! Do your best and if you are successful in winning the cup you will get promoted to the " & League.GetChampName(3) & " the following season!"
                Else
                    sModifiedFields = "I am sorry to report that your club has not qualified for either of the cup seasons for the upcoming season. Better luck next year."
                End If

                ' Each email gets a fresh parameter list, so no values carry over from the
                ' previous insert.
                pInsertParams = New List(Of insertParameterSQLite)
                pInsertParams.Add(New insertParameterSQLite With {.name = "@From", .value = "League Commissioner"})
                ' The subject refers to the coming season, SeasonID + 1.
                pInsertParams.Add(New insertParameterSQLite With {.name = "@Subject", .value = CStr(League.SeasonID + 1) & " " & League.GetSaveName(3) & " Cup Seasons"})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@Message", .value = sModifiedFields})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@UserID", .value = TeamList.Item(TeamQual).GMID})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(TeamQual).TeamID})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@Type", .value = "euronotify"})

                sModifiedFields = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                ' The row is written to the database of the owner found through the team's GMID in
                ' NonPlayerList.
                Call g_ownerDB(NonPlayerList.Item(TeamList.Item(TeamQual).GMID).NonPlayerID).preparedInsert(sModifiedFields, pInsertParams, Nothing)

                ' The "0,000" format adds group separators, e.g. 9000000 prints as 9,000,000.
                sModifiedFields = "We have set the budget for the club this year to be $" & Format(TeamList.Item(TeamQual).Cash, "0,000") & " - please see that you stay within our budget. Thank you."

                pInsertParams = New List(Of insertParameterSQLite)
                pInsertParams.Add(New insertParameterSQLite With {.name = "@From", .value = "Team Ownership"})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@Subject", .value = CStr(League.SeasonID + 1) & " " & League.GetSaveName(3) & " Budget"})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@Message", .value = sModifiedFields})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@UserID", .value = TeamList.Item(TeamQual).GMID})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(TeamQual).TeamID})
                pInsertParams.Add(New insertParameterSQLite With {.name = "@Type", .value = "budget"})

                ' sModifiedFields is reused for the SQL text after its message value has already
                ' been copied into the @Message parameter.
                sModifiedFields = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                Call g_ownerDB(NonPlayerList.Item(TeamList.Item(TeamQual).GMID).NonPlayerID).preparedInsert(sModifiedFields, pInsertParams, Nothing)

            End If
        Next TeamQual


    End Sub

End Class
