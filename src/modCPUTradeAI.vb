Option Strict Off
Option Explicit On

''' <summary>
''' Trades the computer-run teams make among themselves and offer to the human teams.
''' </summary>
Module modCPUTradeAI

    ''' <summary>
    ''' A player's trade and draft value from 0 to 999: current and potential credits (60/40) on a
    ''' third of their scale, a tenth more for 22 and younger, 15% less from 31.
    ''' </summary>
    Public Function GetScore(ByVal iPID As Integer) As Integer
        Dim dScore As Double

        ' Blends current and potential credits 60/40 and divides by 3; for example, 1500 and 2100
        ' credits give (900 + 840) / 3 = 580, which becomes 638 at age 22 or younger and 493 at
        ' age 31 or older.
        dScore = (CalcCredits(iPID) * 0.6 + CalcPOTCredits(iPID) * 0.4) / 3
        If PlayerList.Item(iPID).Age <= 22 Then
            dScore = dScore * 1.1
        ElseIf PlayerList.Item(iPID).Age >= 31 Then
            dScore = dScore * 0.85
        End If
        ' Int drops the fraction, and the result is clamped to 0..999, so 638.0 stays 638 and
        ' anything above 999 becomes 999.
        Return Math.Max(0, Math.Min(999, Int(dScore)))
    End Function

    ''' <summary>
    ''' Team iTeam shops the most valuable player of its trade block for a player on another
    ''' team's block worth 90 to 110% as much whose salary is within 125% (plus 100,000) of his.
    ''' A computer-run partner takes the deal at once; during the draft (TradeCameFrom "draft") a
    ''' human partner gets it as an offer in DraftTradeOffers. bEndYear (after the season) leaves out
    ''' players whose contracts have run out.
    ''' </summary>
    Public Sub DoCPUTrades(ByVal iTeam As Integer, ByVal bEndYear As Boolean)
        Dim iGive As Integer, iGet As Integer, iPartner As Integer
        Dim p As Integer, i As Integer, j As Integer, iStart As Integer
        Dim iScore As Integer, iDiff As Integer, iBestDiff As Integer
        Dim bHuman As Boolean
        Dim sTrade As String

        ' Picks the team's highest-scoring tradeable player; the strict > keeps the earlier roster
        ' slot when two players have the same score.
        For i = 1 To TeamList.Item(iTeam).NumPlayers
            j = TeamList.Item(iTeam).GetCurrentPlayers(i)
            If CanTrade(j, bEndYear) Then
                If iGive = 0 OrElse GetScore(j) > GetScore(iGive) Then iGive = j
            End If
        Next i
        ' Nothing on the block means no trade is attempted.
        If iGive = 0 Then Exit Sub
        iScore = GetScore(iGive)

        ' Partners are visited once each in a rotating order from a random start; with 30 teams
        ' and a start of 28, the order is 28, 29, 30, 1, 2 and so on.
        iStart = RandomRange(1, League.NumTeams)
        For p = 0 To League.NumTeams - 1
            iPartner = (iStart + p - 1) Mod League.NumTeams + 1
            If iPartner <> iTeam Then
                iGet = 0
                iBestDiff = Integer.MaxValue
                For i = 1 To TeamList.Item(iPartner).NumPlayers
                    j = TeamList.Item(iPartner).GetCurrentPlayers(i)
                    ' The partner's player must score within 90 to 110% of the offered one; for a
                    ' score of 500, that means 450 to 550.
                    If CanTrade(j, bEndYear) AndAlso GetScore(j) >= iScore * 0.9 And GetScore(j) <= iScore * 1.1 Then
                        ' The salary gap may be at most a quarter of the smaller first-year salary
                        ' plus 100,000; 2,000,000 against 2,500,000 passes because 500,000 is no
                        ' more than 600,000.
                        If Math.Abs(PlayerList.Item(j).GetContractYear(1) - PlayerList.Item(iGive).GetContractYear(1)) <= Math.Min(PlayerList.Item(j).GetContractYear(1), PlayerList.Item(iGive).GetContractYear(1)) * 0.25 + 100000 Then
                            iDiff = Math.Abs(GetScore(j) - iScore)
                            ' Keeps the candidate whose score is closest to the offered player's;
                            ' on a tie, the first one on the roster stays.
                            If iDiff < iBestDiff Then
                                iBestDiff = iDiff
                                iGet = j
                            End If
                        End If
                    End If
                Next i

                If iGet > 0 Then
                    If TeamList.Item(iPartner).GMID > 0 Then bHuman = NonPlayerList.Item(TeamList.Item(iPartner).GMID).IsHuman Else bHuman = False
                    sTrade = TeamList.Item(iTeam).GetCityName & " offer " & PlayerName(iGive) & " for " & PlayerName(iGet)
                    ' A human partner outside the draft gets neither a trade nor an offer, and the
                    ' search moves on to the next partner.
                    If bHuman And Not League.AutoManage Then
                        If TradeCameFrom = "draft" Then
                            For i = 1 To 50
                                ' The same offer from the same team is not listed twice.
                                If DraftTradeOffers(i).iTeam2 = iTeam And DraftTradeOffers(i).sTrade = sTrade Then Exit For
                                ' The first empty slot of the 50 takes the offer; when all 50 are
                                ' full, the offer is dropped.
                                If DraftTradeOffers(i).iTeam2 = 0 Then
                                    ' iTeam1 is the human side, so iWeTrade1 is the player the
                                    ' human would give up.
                                    DraftTradeOffers(i).iTeam1 = iPartner
                                    DraftTradeOffers(i).iTeam2 = iTeam
                                    DraftTradeOffers(i).sTrade = sTrade
                                    DraftTradeOffers(i).iWeTrade1 = iGet
                                    DraftTradeOffers(i).iTheyTrade1 = iGive
                                    g_webUI.executeJavaScript("vbShowTrades()")
                                    Exit For
                                End If
                            Next i
                            ' Once a human partner has been approached during the draft, the
                            ' search stops, whether or not the offer was stored.
                            Exit Sub
                        End If
                    Else
                        ' A call makes at most one trade.
                        ExecuteTrade(iTeam, iGive, iPartner, iGet)
                        Exit Sub
                    End If
                End If
            End If
        Next p
    End Sub

    Private Function CanTrade(ByVal iPID As Integer, ByVal bEndYear As Boolean) As Boolean
        ' This guard lets an empty roster slot (0) be passed safely.
        If iPID <= 0 Then Return False
        With PlayerList.Item(iPID)
            ' At season's end, players with no contract years left are excluded.
            Return .TradeBlock And Not .NotTradeable And .DaysLeftUntilTradeable <= 0 And .InjuryID = 0 And Not (bEndYear And .ContractYearsLeft <= 0)
        End With
    End Function

    Private Function PlayerName(ByVal iPID As Integer) As String
        With PlayerList.Item(iPID)
            Return ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName
        End With
    End Function

    ''' <summary>
    ''' Swaps two players between the teams: rosters, payrolls, the transaction list and the news,
    ''' then both teams set up their rosters again.
    ''' </summary>
    Private Sub ExecuteTrade(ByVal iTeam1 As Integer, ByVal iPID1 As Integer, ByVal iTeam2 As Integer, ByVal iPID2 As Integer)
        Dim trans As clsTransaction
        Dim sStory As String
        Dim SetupRoster As New CRosterSetup

        ' Both players are moved before anything is logged; iPID2 is found by searching iTeam2's
        ' roster, so iPID1 being appended there does not disturb that search.
        MovePlayer(iPID1, iTeam1, iTeam2)
        MovePlayer(iPID2, iTeam2, iTeam1)

        sStory = TeamList.Item(iTeam1).GetCityName & " trade " & PlayerName(iPID1) & " to " & TeamList.Item(iTeam2).GetCityName & " for " & PlayerName(iPID2)
        ' Each team gets its own transaction entry carrying the same linked text.
        For Each iTeam As Integer In New Integer() {iTeam1, iTeam2}
            trans = New clsTransaction
            trans.GameDate = League.GameDate
            trans.TeamID = iTeam
            trans.Season = League.SeasonID
            trans.SetAction(TeamList.Item(iTeam1).GetCityName & " trade <a playerID=" & iPID1 & " class='player-link'>" & PlayerName(iPID1) & "</a> to " & TeamList.Item(iTeam2).GetCityName & " for <a playerID=" & iPID2 & " class='player-link'>" & PlayerName(iPID2) & "</a>")
            TransactionList.Add(trans)
        Next
        MakeTransactionStory(sStory, iTeam1, iPID2)

        ' Rosters are set up again only after both moves are done.
        SetupRoster.Initialize(iTeam1, True)
        SetupRoster.Initialize(iTeam2, True)
    End Sub

    Private Sub MovePlayer(ByVal iPID As Integer, ByVal iFrom As Integer, ByVal iTo As Integer)
        Dim b As Integer, c As Integer

        ' The 20-slot roster is closed up over the gap; for example, a player in slot 3 makes
        ' slots 4 to 20 shift down by one, and slot 20 is then cleared.
        With TeamList.Item(iFrom)
            For b = 1 To 20
                If .GetCurrentPlayers(b) = iPID Then
                    For c = b To 19
                        .SetCurrentPlayers(.GetCurrentPlayers(c + 1), c)
                    Next c
                    .SetCurrentPlayers(0, 20)
                    .NumPlayers -= 1
                    Exit For
                End If
            Next b
            ' The player is cleared from every one of the 15 depth chart slots that holds him.
            For b = 1 To 15
                If .GetDepthChart(b) = iPID Then .SetDepthChart(0, b)
            Next b
            If PlayerList.Item(iPID).Inactive Then .NumInactive -= 1
            .TeamSalary -= PlayerList.Item(iPID).GetContractYear(1)
            ' Only teams numbered up to 32 have CapStatus recalculated.
            If iFrom <= 32 Then .CapStatus = League.SalaryCap - .TeamSalary
        End With
        With TeamList.Item(iTo)
            .NumPlayers += 1
            ' The player is appended after the last filled roster slot.
            .SetCurrentPlayers(iPID, .NumPlayers)
            .TeamSalary += PlayerList.Item(iPID).GetContractYear(1)
            If iTo <= 32 Then .CapStatus = League.SalaryCap - .TeamSalary
        End With
        With PlayerList.Item(iPID)
            .LastTeamID = iFrom
            .TeamID = iTo
            .Inactive = False
            .TradeBlock = False
            ' Clearing TradeBlock and setting a 60-day wait keep CanTrade from offering him again
            ' right away.
            .DaysLeftUntilTradeable = 60
            .AttitudeT = 100
        End With
    End Sub

End Module
