Option Strict Off
Option Explicit On

''' <summary>
''' The development-league draft (day 108) run by the computer: in each round the teams 33 to 64,
''' fewest wins first, that hold fewer than 12 players take the best free agent (by credits) at
''' their thinnest position, on a one-year contract of 35,000. Rosters are then set up and the day
''' ends.
''' </summary>
Public Class CDlgDraft

    Public Sub Initialize()
        Dim iOrder As New List(Of Integer)
        Dim iRound As Integer, t As Integer, i As Integer, f As Integer
        Dim iBest As Integer, iPos As Integer
        Dim iCount(5) As Integer
        Dim trans As clsTransaction
        Dim SetupRoster As New CRosterSetup

        ' With fewer than 64 teams there are no development-league slots to draft for, so the day
        ' still advances but nobody is drafted.
        If TeamList.Count < 64 Then
            AdvanceDate(1)
            Exit Sub
        End If
        For t = 33 To 64
            iOrder.Add(t)
        Next t
        ' Sorting by ascending Wins puts the weakest team first. List.Sort is not stable, so the
        ' order among teams with equal wins is not fixed.
        iOrder.Sort(Function(a, b) TeamList.Item(a).Wins.CompareTo(TeamList.Item(b).Wins))

        ' The same pick order is used in all 12 rounds. A team gains at most one player per round
        ' and stops picking once it holds 12.
        For iRound = 1 To 12
            For Each t In iOrder
                With TeamList.Item(t)
                    If .NumPlayers < 12 Then
                        For i = 1 To 5
                            iCount(i) = 0
                        Next i
                        ' Empty roster slots (id 0) are skipped. iCount is indexed directly by
                        ' Position, and element 0 is never read.
                        For i = 1 To .NumPlayers
                            If .GetCurrentPlayers(i) > 0 Then iCount(PlayerList.Item(.GetCurrentPlayers(i)).Position) += 1
                        Next i
                        ' The thinnest position goes to the lowest index on ties. For example,
                        ' counts 2,1,1,3,3 give position 2.
                        iPos = 1
                        For i = 2 To 5
                            If iCount(i) < iCount(iPos) Then iPos = i
                        Next i
                        iBest = 0
                        For i = 1 To PlayerList.Count
                            If PlayerList.Item(i).TeamID = 0 And PlayerList.Item(i).Age < 40 Then
                                ' A player at iPos always beats one who is not, and within the
                                ' same group higher Credits wins. Equal credits keep the earlier
                                ' index. With no free agent at iPos, the highest-credit eligible
                                ' player overall is taken.
                                If iBest = 0 OrElse (PlayerList.Item(i).Position = iPos And PlayerList.Item(iBest).Position <> iPos) OrElse ((PlayerList.Item(i).Position = iPos) = (PlayerList.Item(iBest).Position = iPos) And PlayerList.Item(i).Credits > PlayerList.Item(iBest).Credits) Then iBest = i
                            End If
                        Next i
                        If iBest > 0 Then
                            With PlayerList.Item(iBest)
                                .LastTeamID = .TeamID
                                .TeamID = t
                                .ContractYears = 1
                                .ContractYearsLeft = 1
                                .SetContractYear(35000, 1)
                                ' Years 2 to 7 are zeroed so no leftover salary outlasts the
                                ' one-year term.
                                For i = 2 To 7
                                    .SetContractYear(0, i)
                                Next i
                                .Inactive = False
                            End With
                            .NumPlayers += 1
                            .SetCurrentPlayers(iBest, .NumPlayers)
                            .TeamSalary += 35000
                            ' CapStatus is recomputed rather than adjusted, e.g. salary 385,000
                            ' leaves 35,000.
                            .CapStatus = 420000 - .TeamSalary
                            ' Stepping backward keeps deletions from shifting entries that have
                            ' not yet been checked.
                            For f = FAList.Count To 1 Step -1
                                If FAList.Item(f).PlayerID = iBest Then FAList.Delete(f)
                            Next f
                            trans = New clsTransaction
                            trans.GameDate = League.GameDate
                            trans.TeamID = t
                            trans.Season = League.SeasonID
                            trans.SetAction(.GetCityName & " draft <a playerID=" & iBest & " class='player-link'>" & ConvertPosition(PlayerList.Item(iBest).Position) & " " & PlayerList.Item(iBest).GetFirstName & " " & PlayerList.Item(iBest).GetLastName & "</a> in round " & iRound & " of the development league draft")
                            TransactionList.Add(trans)
                        End If
                    End If
                End With
            Next
        Next iRound

        ' Rosters are set up only after every round is finished, so all picks are in place first.
        For t = 33 To 64
            SetupRoster.Initialize(t, True)
        Next t

        AdvanceDate(1)
    End Sub

End Class
