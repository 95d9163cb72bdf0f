Option Strict Off
Option Explicit On

Imports ElectricUI
Imports ElectricUI.Au.DataAccess

Partial Module modProcesses
    ''' <summary>
    ''' Settles one offseason day for every player in FAList, removes those who signed or accepted a
    ''' tender, and advances the date unless bLoaded is True.
    ''' </summary>
    Public Sub PlayerDecisions(ByVal bLoaded As Boolean)

        'This sub will be used to resolve any and all player type decisions.
        'The most common will be free agent decisions.
        Dim b As Integer
        ' Shifts entries down while a team is inserted into the offer ranking, and walks adjacent
        ' pairs in the bubble sort of SignedList after the main loop.
        Dim i As Integer
        ' Serves as the contract year index 1 to 7 when offers are copied or cleared, and as the
        ' ranking slot 1 to 136 while a team's place in LastOfferOrder is searched for.
        Dim j As Integer
        ' Keep flag for one team's offer in the rejection pass. It starts True for each team, and
        ' a False value clears that team's whole offer and releases any exception it used.
        Dim o As Boolean
        ' Holds the FAList positions signed today from slot 1 upward. Slot 0 is unused.
        Dim SignedList(100) As Integer
        ' First team slot handled by every per-team loop in this sub. Both branches below set it
        ' to 1.
        Dim LastFAIndex As Integer
        ' Last team slot handled by the per-team loops. It also bounds the roster setup loop at
        ' the end.
        Dim lFACount4 As Integer
        ' lastMast is the swap temporary of the bubble sort. lastNumb counts how many FAList
        ' positions were queued in SignedList today, so SignedList(1 to lastNumb) holds the
        ' positions to delete.
        Dim lastMast, lastNumb As Integer
        ' Team slots ranked from most to least willing, filled fresh for each player. Slot 0 is
        ' unused and a 0 entry means an empty rank.
        Dim LastOfferOrder(136) As Integer
        ' GetWillPlayFor score of the team in the same slot of LastOfferOrder. The insertion sort
        ' compares new scores against these values, so both arrays must shift together.
        Dim LastOfferSal(136) As Integer
        ' Number of ranked slots the player checks today, the product of DaysAvailable and tempAI.
        Dim lWaitForBest As Integer
        ' Percent chance, set by date and credits, that the player weighs his offers today.
        Dim FirstOfferWait As Integer
        ' A 1 to 100 roll that decides whether a rumor story is written for an unsigned player and
        ' which wording it uses.
        Dim lBestOffer As Integer
        ' Ranked slots added to the daily check for each day the player has weighed offers, set
        ' from his credits.
        Dim tempAI As Integer
        ' True when an unsigned RFA accepts his former team's one-year tender today. It is reset
        ' to False for each player in the offer evaluation path.
        Dim euroSign As Boolean
        ' True when the player accepts an offer today. In the RFA settlement branch it means
        ' instead that the former team matched the offer sheet.
        Dim tempSign As Boolean
        ' Text name of the final-year option that is put into the signing story.
        Dim tempOption As String
        ' In-memory transaction record, created new for each signing so TransactionList never
        ' shares one object between entries.
        Dim trans As New clsTransaction
        ' Most the former team will pay in year one of a matched offer sheet, after scaling by
        ' credit tier and OwnerSpend.
        Dim RFAValue As Integer
        ' Counts jersey draws so the draw range can widen after 26 and 41 failed tries.
        Dim tempCount As Integer
        ' Result of the last JerseyCheck. True means the number in lJersey is free at the new
        ' team.
        Dim bJersey As Boolean
        ' Jersey number that will be stored on the player.
        Dim lJersey As Integer
        ' Text of the offer sheet email sent to the former team's human GM.
        Dim emailMessage As String
        ' Story text for the signing, tender, offer sheet or rumor. The signing text is also
        ' appended to sFAResult.
        Dim sStory As String
        ' The FAList entry handled in this pass. It holds every team's offer, indexed by team
        ' slot.
        Dim player As clsFA
        ' Used after the signing loop to rebuild the roster of each handled team.
        Dim rosterSetup As New CRosterSetup

        ' SQL text for the insert that follows. It is set again before each use.
        Dim insertQuery As String


        ' Parameter list for the next prepared insert. It is replaced with a new list before each
        ' insert so parameters from one insert never reach the next.
        Dim insertParam As New List(Of insertParameterSQLite)
        ' UpdateFA runs before the loop and again after the signed players are deleted.
        UpdateFA()

        ' When foreign leagues are ignored, only the league teams are handled. Otherwise all 136
        ' team slots are, which sets the size of LastOfferOrder and LastOfferSal.
        If League.IgnoreForeign Then
            ' Only the league teams take part, so offers from team slots above NumTeams are
            ' neither ranked nor cleared.
            LastFAIndex = 1
            lFACount4 = League.NumTeams
        Else
            LastFAIndex = 1
            ' All 136 slots take part, which covers the same range as the ranking arrays.
            lFACount4 = 136
        End If

        ' sFAAlert is rebuilt on each call and collects offer sheet alerts for the loaded user.
        sFAAlert = vbNullString

        ' No positions are queued yet. Each signing or tender adds one.
        lastNumb = 0 'Delete the players who sign
        ' ReDim without Preserve gives a fresh zero-filled array whose upper bound is at least
        ' FAList.Count. Since each position b is queued at most once per call,
        ' SignedList(lastNumb) stays in range.
        ReDim SignedList(Math.Max(100, FAList.Count()))
        ' Slots 1 to 100 are zeroed here, and any higher slots are already zero from the ReDim.
        For b = 1 To 100 'Reset the array to 0
            SignedList(b) = 0
        Next b
        ' This loop never deletes from FAList itself. Signings are only queued, so Count and the
        ' meaning of each position b stay fixed until the delete loop after it.
        For b = 1 To FAList.Count()
            player = FAList.Item(b)

            ' This branch only settles RFAs who already hold an offer sheet and a running
            ' RFADaysLeft count. Everyone else, including RFAs without a sheet, goes through the
            ' offer evaluation in the Else.
            If PlayerList.Item(player.PlayerID).IsRFA And player.RFADaysLeft > 0 And player.BestOffer > 0 Then

                ' The offer sheet clock drops by one each day while a best offer stands. On day 46
                ' the decision is forced today, and on day 45 at most one more day remains, so no
                ' offer sheet outlives day 46.
                player.RFADaysLeft -= 1
                'Make sure they reply by the end of day 46
                If League.GameDate = 46 Then
                    ' Example: a sheet signed on day 44 starts at 3. On day 45 it drops to 2 and
                    ' is clamped to 1, and on day 46 it drops to 0 and is settled that day.
                    player.RFADaysLeft = 0
                ElseIf League.GameDate = 45 And player.RFADaysLeft > 1 Then
                    player.RFADaysLeft = 1
                ElseIf League.GameDate = 46 And player.RFADaysLeft > 2 Then
                    player.RFADaysLeft = 2
                End If
                ' Decision day: either the former team matches, or the player signs with the
                ' offering team.
                If player.RFADaysLeft = 0 Then
                    ' This value is always replaced by the match test below before it is read.
                    tempSign = True
                    ' RFAValue is the most the former team will pay in year one. It is scaled by
                    ' the player's credit tier and the team's OwnerSpend, and Int truncates the
                    ' result. Example: 2,000,000 with 2140 or more credits and OwnerSpend 5
                    ' becomes 2,600,000.
                    RFAValue = GetCredDollarValue(player.PlayerID)
                    'first round pick or 12+ cred = 1.2-1.3 offer for early signer

                    If PlayerList.Item(player.PlayerID).Credits >= 2140 Then

                        ' OwnerSpend 3 or less takes the lowest raise in this tier. Values outside
                        ' 1 to 5 leave RFAValue unscaled in the lower tiers. Example: 2,000,000 at
                        ' OwnerSpend 2 becomes Int(2,400,000) = 2,400,000.
                        If TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend <= 3 Then
                            RFAValue = CInt(Int(RFAValue * 1.2))
                        ElseIf TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend = 4 Then
                            RFAValue = CInt(Int(RFAValue * 1.25))
                        ElseIf TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend = 5 Then
                            RFAValue = CInt(Int(RFAValue * 1.3))
                        End If

                    ElseIf PlayerList.Item(player.PlayerID).Credits >= 1950 Then
                        'Second Round pick
                        If TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend <= 2 Then
                            ' In this tier OwnerSpend 2 or less gives 10%. Example: 1,500,000 at
                            ' OwnerSpend 3 becomes 1,725,000.
                            RFAValue = CInt(Int(RFAValue * 1.1))
                        ElseIf TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend = 3 Then
                            RFAValue = CInt(Int(RFAValue * 1.15))
                        ElseIf TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend = 4 Then
                            RFAValue = CInt(Int(RFAValue * 1.2))
                        ElseIf TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend = 5 Then
                            RFAValue = CInt(Int(RFAValue * 1.25))
                        End If


                    ElseIf PlayerList.Item(player.PlayerID).Credits >= 1250 Then
                        'third round pick 1.0-1.2 offer
                        If TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend <= 2 Then
                            ' A factor of 1 keeps the value as it is, so only OwnerSpend 3 to 5
                            ' raise a third-tier player.
                            RFAValue = CInt(Int(RFAValue * 1))
                        ElseIf TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend = 3 Then
                            RFAValue = CInt(Int(RFAValue * 1.1))
                        ElseIf TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend = 4 Then
                            RFAValue = CInt(Int(RFAValue * 1.15))
                        ElseIf TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend = 5 Then
                            RFAValue = CInt(Int(RFAValue * 1.2))
                        End If


                    Else
                        'fourth round and lower 0.85-1.1 offer

                        If TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend = 1 Then
                            ' This lowest tier scales only for OwnerSpend 1 to 5, and 1 and 2
                            ' lower the value. Example: 1,000,000 at OwnerSpend 1 becomes 850,000.
                            RFAValue = CInt(Int(RFAValue * 0.85))
                        ElseIf TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend = 2 Then
                            RFAValue = CInt(Int(RFAValue * 0.95))
                        ElseIf TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend = 3 Then
                            RFAValue = CInt(Int(RFAValue * 1))
                        ElseIf TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend = 4 Then
                            RFAValue = CInt(Int(RFAValue * 1.05))
                        ElseIf TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).OwnerSpend = 5 Then
                            RFAValue = CInt(Int(RFAValue * 1.1))
                        End If


                    End If
                    ' The former team matches only when its scaled value reaches the offer's
                    ' first-year salary and the team is not human-owned, or the league runs the
                    ' offseason automatically. Otherwise the player joins the team that made the
                    ' offer sheet.
                    If RFAValue >= player.GetSalaryOffer(player.BestOffer, 1) And (Not TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).HumanOwned = True Or League.AutoOffseason) Then
                        ' Example: an AI former team with RFAValue 2,600,000 matches a sheet whose
                        ' first-year salary is 2,500,000. A human-owned former team never matches
                        ' in this test unless AutoOffseason is set, and then the player goes to
                        ' the offering team.
                        tempSign = True
                    Else
                        ' No match: BestOffer still names the offer sheet team, so the code below
                        ' signs him there.
                        tempSign = False
                    End If
                    'Make the re-sign decision here. Otherwise do the procedure below
                    If tempSign Then
                        ' The offer sheet terms are copied into the former team's slot before
                        ' BestOffer is switched, because every read below goes through
                        ' player.BestOffer. Options and the exception flag are cleared for the
                        ' matching team.
                        player.SetException(False, PlayerList.Item(player.PlayerID).LastTeamID)
                        ' The former team's option years are set to 0 rather than copied, so a
                        ' matched contract carries no options even if the offer sheet had them.
                        For j = 1 To 7
                            player.SetOptionOffer(0, PlayerList.Item(player.PlayerID).LastTeamID, j)
                            player.SetSalaryOffer(player.GetSalaryOffer(player.BestOffer, j), PlayerList.Item(player.PlayerID).LastTeamID, j)
                        Next

                        ' Years, total and average come from the offer sheet so the contract
                        ' fields and stories, which read BestOffer, show the matched terms.
                        player.SetSalaryYears(player.GetSalaryYears(player.BestOffer), PlayerList.Item(player.PlayerID).LastTeamID)
                        player.SetTotalSalary(player.GetTotalSalary(player.BestOffer), PlayerList.Item(player.PlayerID).LastTeamID)
                        player.SetAvgSalary(player.GetAvgSalary(player.BestOffer), PlayerList.Item(player.PlayerID).LastTeamID)
                        ' From here on BestOffer names the former team, so the rest of this block
                        ' records a match rather than a signing with the offer sheet team.
                        player.BestOffer = PlayerList.Item(player.PlayerID).LastTeamID
                    End If
                    ' After a match, BestOffer is the former team, so the offer sheet team falls
                    ' into the clearing branch. Without a match, the offer sheet team keeps its
                    ' offer and every other handled team is cleared.
                    For iTeamListIndex As Integer = LastFAIndex To lFACount4
                        ' Teams are compared by TeamID while offers are read by slot index, so the
                        ' signing team is the one whose TeamID equals BestOffer.
                        If TeamList.Item(iTeamListIndex).TeamID <> player.BestOffer Then 'This is the non-signing team
                            ' Only offers flagged as exceptions can give a team's exception back.
                            If player.GetException(iTeamListIndex) Then
                                ' An offer counts as an exception by its first-year salary: the
                                ' mid-level amount, or the low exception of 3.374% of the cap
                                ' rounded down to 100,000. Example: a 100,000,000 cap gives
                                ' 3,300,000. Clearing the Offered flag lets the team offer that
                                ' exception again.
                                If player.GetSalaryOffer(iTeamListIndex, 1) = TeamList.Item(iTeamListIndex).MLEAmount Then
                                    ' The mid-level test comes first, so an offer equal to both
                                    ' amounts only frees the mid-level exception.
                                    TeamList.Item(iTeamListIndex).OfferedMidException = False
                                ElseIf player.GetSalaryOffer(iTeamListIndex, 1) = Int(League.SalaryCap * 0.03374 / 100000) * 100000 Then
                                    TeamList.Item(iTeamListIndex).OfferedLowException = False
                                End If
                            End If
                            For j = 1 To 7
                                ' All seven years are cleared, whatever the offer's length.
                                player.SetSalaryOffer(0, iTeamListIndex, j)
                                player.SetOptionOffer(0, iTeamListIndex, j)
                            Next
                            player.SetSalaryYears(0, iTeamListIndex) 'Clear this teams offer
                            player.SetTotalSalary(0, iTeamListIndex)
                            player.SetAvgSalary(0, iTeamListIndex)
                            ' Clearing the flag last keeps a later pass from releasing the same
                            ' exception again.
                            player.SetException(False, iTeamListIndex)
                        Else 'This team is signing the player
                            ' The signing team's exception is marked as used, with the same salary
                            ' test.
                            If player.GetException(iTeamListIndex) Then
                                ' After a match the former team's exception flag was cleared
                                ' above, so nothing is marked used for it. Only an unmatched offer
                                ' sheet team can use an exception here.
                                If player.GetSalaryOffer(iTeamListIndex, 1) = TeamList.Item(iTeamListIndex).MLEAmount Then
                                    TeamList.Item(iTeamListIndex).UsedMidException = True
                                ElseIf player.GetSalaryOffer(iTeamListIndex, 1) = Int(League.SalaryCap * 0.03374 / 100000) * 100000 Then
                                    ' This uses the same rounded 3.374% amount as the release
                                    ' test, so an offer counts as the low exception only when its
                                    ' first year equals that amount exactly.
                                    TeamList.Item(iTeamListIndex).UsedLowException = True
                                End If
                            End If
                        End If
                    Next
                    'Give the player a unique jersey number
                    tempCount = 0
                    ' The player keeps his current number if JerseyCheck accepts it at the new
                    ' team. Otherwise random numbers are drawn until one is accepted.
                    bJersey = JerseyCheck(player.BestOffer, PlayerList.Item(player.PlayerID).JerseyNum)
                    ' The current number is kept only when JerseyCheck accepts it at the new team.
                    If bJersey = True Then
                        lJersey = PlayerList.Item(player.PlayerID).JerseyNum
                    End If

                    ' This loop has no other exit. It runs until JerseyCheck accepts a number.
                    While bJersey = False
                        ' The first 26 tries use a range set by position, the next 15 use 1 to 55,
                        ' and later tries use 1 to 99.
                        If tempCount <= 25 Then
                            ' A position outside 1 to 5 draws nothing in the first 26 passes, so
                            ' lJersey keeps its previous value and is checked again.
                            If PlayerList.Item(player.PlayerID).Position = 1 Then
                                ' Positions 1 and 2 share the same range.
                                lJersey = RandomRange(1, 25)
                            ElseIf PlayerList.Item(player.PlayerID).Position = 2 Then
                                lJersey = RandomRange(1, 25)
                            ElseIf PlayerList.Item(player.PlayerID).Position = 3 Then
                                lJersey = RandomRange(15, 45)
                            ElseIf PlayerList.Item(player.PlayerID).Position = 4 Then
                                lJersey = RandomRange(30, 55)
                            ElseIf PlayerList.Item(player.PlayerID).Position = 5 Then
                                lJersey = RandomRange(40, 55)
                            End If
                        ElseIf tempCount <= 40 Then
                            ' After 26 failed tries every position draws from 1 to 55.
                            lJersey = RandomRange(1, 55)
                        Else
                            ' After 41 failed tries the draw widens to 1 to 99.
                            lJersey = RandomRange(1, 99)
                        End If
                        bJersey = JerseyCheck(player.BestOffer, lJersey)
                        tempCount += 1
                    End While
                    ' The number is stored before the contract and roster updates, but nothing
                    ' below depends on that order.
                    PlayerList.Item(player.PlayerID).JerseyNum = lJersey
                    ' The former team's payroll loses the player's old first-year salary. This
                    ' must run before the contract years are overwritten below. A LastTeamID of 0
                    ' or 500 is skipped.
                    If PlayerList.Item(player.PlayerID).LastTeamID > 0 And PlayerList.Item(player.PlayerID).LastTeamID <> 500 Then
                        ' GetContractYear(1) still holds the old contract here, because
                        ' SetContractYear overwrites it further down.
                        TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).TeamSalary -= PlayerList.Item(player.PlayerID).GetContractYear(1)
                        ' CapStatus is room under the cap. Example: a 100,000,000 cap and a
                        ' 95,000,000 payroll give 5,000,000, and a payroll over the cap gives a
                        ' negative value.
                        TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).CapStatus = League.SalaryCap - TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).TeamSalary
                    End If
                    ' Joining a new team sets all three attitudes to 100. Staying raises AttitudeO
                    ' by 50 and the other two by 10, each capped at 100.
                    If PlayerList.Item(player.PlayerID).LastTeamID <> player.BestOffer Then
                        ' A match leaves LastTeamID equal to BestOffer, so a matched RFA takes the
                        ' staying branch.
                        PlayerList.Item(player.PlayerID).AttitudeC = 100
                        PlayerList.Item(player.PlayerID).AttitudeO = 100
                        PlayerList.Item(player.PlayerID).AttitudeT = 100
                    Else
                        ' Example: AttitudeO 70 becomes 100 after the cap (from 120), AttitudeC 95
                        ' becomes 100, and AttitudeT 50 becomes 60.
                        PlayerList.Item(player.PlayerID).AttitudeO += 50
                        If PlayerList.Item(player.PlayerID).AttitudeO > 100 Then PlayerList.Item(player.PlayerID).AttitudeO = 100
                        PlayerList.Item(player.PlayerID).AttitudeC += 10
                        If PlayerList.Item(player.PlayerID).AttitudeC > 100 Then PlayerList.Item(player.PlayerID).AttitudeC = 100
                        PlayerList.Item(player.PlayerID).AttitudeT += 10
                        If PlayerList.Item(player.PlayerID).AttitudeT > 100 Then PlayerList.Item(player.PlayerID).AttitudeT = 100
                    End If

                    ' The new team's payroll gains the first-year salary. NumPlayers grows before
                    ' SetCurrentPlayers, so the player takes the new last slot.
                    TeamList.Item(player.BestOffer).TeamSalary += player.GetSalaryOffer(player.BestOffer, 1)
                    TeamList.Item(player.BestOffer).CapStatus = League.SalaryCap - TeamList.Item(player.BestOffer).TeamSalary
                    ' NumPlayers is the index of the last roster slot, so it must grow before the
                    ' player is written there.
                    TeamList.Item(player.BestOffer).NumPlayers += 1
                    TeamList.Item(player.BestOffer).SetCurrentPlayers(player.PlayerID, TeamList.Item(player.BestOffer).NumPlayers)

                    ' TeamID is set only after both payrolls are adjusted. The old team is read
                    ' through LastTeamID, which is not changed here.
                    PlayerList.Item(player.PlayerID).TeamID = player.BestOffer
                    ' Both counts start at the full length, so a new contract has all its years
                    ' left.
                    PlayerList.Item(player.PlayerID).ContractYears = player.GetSalaryYears(player.BestOffer)
                    PlayerList.Item(player.PlayerID).ContractYearsLeft = player.GetSalaryYears(player.BestOffer)
                    PlayerList.Item(player.PlayerID).ContractValue = player.GetTotalSalary(player.BestOffer)
                    ' ContractPitch is taken from the winning team's slot.
                    PlayerList.Item(player.PlayerID).ContractPitch = player.GetPitchMade(player.BestOffer)
                    ' All seven contract years and options are copied, including zero years beyond
                    ' the contract length.
                    For j = 1 To 7
                        ' Years beyond the contract length copy as 0, which clears any old salary
                        ' left in those slots.
                        PlayerList.Item(player.PlayerID).SetContractYear(player.GetSalaryOffer(player.BestOffer, j), j)
                        PlayerList.Item(player.PlayerID).SetOptionType(player.GetOptionOffer(player.BestOffer, j), j)
                    Next

                    ' The story wording covers a match, a plain contract, or a contract whose
                    ' final year carries option type 1 (player), 2 (team) or 3 (early
                    ' termination).
                    If tempSign Then
                        ' A match keeps BirdYears and the trade settings, because only the
                        ' sign-with-a-new-team branches below reset them.
                        sStory = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " match the offer to re-sign " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " To a " & player.GetSalaryYears(player.BestOffer) & "-year contract worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                        sTransaction = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " match the offer to re-sign <a playerID=" & player.PlayerID & " class='player-link'>" & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & "</a> to a " & player.GetSalaryYears(player.BestOffer) & "-year contract worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString

                    ElseIf player.GetOptionOffer(player.BestOffer, player.GetSalaryYears(player.BestOffer)) = 0 Then

                        ' A player staying with his former team keeps his Bird years and trade
                        ' status.
                        If player.BestOffer = PlayerList.Item(player.PlayerID).LastTeamID Then
                            sStory = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " re-sign " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " to a " & player.GetSalaryYears(player.BestOffer) & "-year contract worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                            sTransaction = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " re-sign <a playerID=" & player.PlayerID & " class='player-link'>" & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & "</a> to a " & player.GetSalaryYears(player.BestOffer) & "-year contract worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                        Else
                            sStory = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " sign " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " to a " & player.GetSalaryYears(player.BestOffer) & "-year contract worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                            sTransaction = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " sign <a playerID=" & player.PlayerID & " class='player-link'>" & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & "</a> to a " & player.GetSalaryYears(player.BestOffer) & "-year contract worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                            ' Only a move to a new team resets BirdYears and starts the no-trade
                            ' period.
                            PlayerList.Item(player.PlayerID).BirdYears = 0
                            PlayerList.Item(player.PlayerID).NinetyDayNoTrade = True
                            ' A player joining a new team loses his Bird years and can't be traded
                            ' for 179 minus today's date in days. Example: signed on day 40, he is
                            ' untradeable for 139 days.
                            PlayerList.Item(player.PlayerID).DaysLeftUntilTradeable = 179 - League.GameDate
                        End If
                    Else
                        ' Any final-year option code other than 1, 2 or 3 leaves tempOption empty,
                        ' and the story reads with an empty option name.
                        tempOption = vbNullString
                        ' The option is read at index GetSalaryYears, the final contract year.
                        ' Example: a 3-year deal with code 2 in year 3 is written as a team
                        ' option.
                        If player.GetOptionOffer(player.BestOffer, player.GetSalaryYears(player.BestOffer)) = 1 Then
                            tempOption = "player"
                        ElseIf player.GetOptionOffer(player.BestOffer, player.GetSalaryYears(player.BestOffer)) = 2 Then
                            tempOption = "team"
                        ElseIf player.GetOptionOffer(player.BestOffer, player.GetSalaryYears(player.BestOffer)) = 3 Then
                            tempOption = "early termination"
                        End If
                        If player.BestOffer = PlayerList.Item(player.PlayerID).LastTeamID Then
                            sStory = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " re-sign " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " to a " & player.GetSalaryYears(player.BestOffer) & "-year contract with a " & tempOption & " option worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                            sTransaction = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " re-sign <a playerID=" & player.PlayerID & " class='player-link'>" & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & "</a> to a " & player.GetSalaryYears(player.BestOffer) & "-year contract with a " & tempOption & " option worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                        Else
                            sStory = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " sign " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " to a " & player.GetSalaryYears(player.BestOffer) & "-year contract with a " & tempOption & " option worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                            sTransaction = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " sign <a playerID=" & player.PlayerID & " class='player-link'>" & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & "</a> to a " & player.GetSalaryYears(player.BestOffer) & "-year contract with a " & tempOption & " option worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                            PlayerList.Item(player.PlayerID).BirdYears = 0
                            PlayerList.Item(player.PlayerID).NinetyDayNoTrade = True
                            PlayerList.Item(player.PlayerID).DaysLeftUntilTradeable = 179 - League.GameDate
                        End If
                    End If

                    ' TransactionList receives the linked sTransaction text. The Transactions
                    ' table row below gets its own plain wording.
                    trans = New clsTransaction()
                    trans.GameDate = League.GameDate
                    trans.TeamID = player.BestOffer
                    trans.Season = League.SeasonID
                    trans.SetAction(sTransaction)
                    TransactionList.Add(trans)

                    insertParam = New List(Of insertParameterSQLite)
                    ' The Transactions table keys the player by GetUniqueID, while the MediaNews
                    ' row below uses PlayerID as its RefID.
                    insertParam.Add(New insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(FAList.Item(b).PlayerID).GetUniqueID()})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(FAList.Item(b).PlayerID).GetFirstName() & " " & PlayerList.Item(FAList.Item(b).PlayerID).GetLastName()})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
                    ' Teams numbered up to 64 are named by team name, and higher numbers by city.
                    If TeamList.Item(player.BestOffer).TeamID <= 64 Then
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Transaction", .value = "Signed by the " & TeamList.Item(FAList.Item(b).BestOffer).GetTeamName & " as a free agent for a deal worth $" & Format(FAList.Item(b).GetTotalSalary(FAList.Item(b).BestOffer), "0,000") & " over " & FAList.Item(b).GetSalaryYears(FAList.Item(b).BestOffer) & " years (" & ConvertDate(League.GameDate) & ")"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Transaction", .value = "Signed by " & TeamList.Item(FAList.Item(b).BestOffer).GetCityName & " as a free agent for a deal worth $" & Format(FAList.Item(b).GetTotalSalary(FAList.Item(b).BestOffer), "0,000") & " over " & FAList.Item(b).GetSalaryYears(FAList.Item(b).BestOffer) & " years (" & ConvertDate(League.GameDate) & ")"})
                    End If

                    ' The table's TeamID is the signing team's TeamID read from the slot
                    ' BestOffer.
                    insertParam.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = TeamList.Item(FAList.Item(b).BestOffer).TeamID})

                    insertQuery = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    ' The Transactions row goes to the game database, not to an owner database.
                    g_gameDB.preparedInsert(insertQuery, insertParam, Nothing)

                    insertParam = New List(Of insertParameterSQLite)
                    ' The story is dated the next day, the day this sub advances to when bLoaded
                    ' is False.
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Day", .value = League.GameDate + 1})
                    ' Every story this sub writes uses StoryType 2.
                    insertParam.Add(New insertParameterSQLite() With {.name = "@StoryType", .value = 2})
                    ' The title is the player name, his position text from ConvertPosition, and
                    ' the signing team's name, joined by dashes.
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Title", .value = PlayerList.Item(FAList.Item(b).PlayerID).GetFirstName() & " " & PlayerList.Item(FAList.Item(b).PlayerID).GetLastName() & " - " & ConvertPosition(PlayerList.Item(FAList.Item(b).PlayerID).Position) & " - " & TeamList(FAList.Item(b).BestOffer).GetTeamName()})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Story", .value = sStory})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@RefID", .value = PlayerList.Item(FAList.Item(b).PlayerID).PlayerID})

                    ' MainTeam and SecondTeam both name the signing team, so the story is tied to
                    ' a single club.
                    insertParam.Add(New insertParameterSQLite() With {.name = "@MainTeam", .value = TeamList.Item(FAList.Item(b).BestOffer).TeamID})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@SecondTeam", .value = TeamList.Item(FAList.Item(b).BestOffer).TeamID})
                    ' The League code for MediaNews is 1 for teams up to NumTeams, 2 up to 64, and
                    ' 3 above that, where the division comes from GetEuroDivision.
                    If TeamList(player.BestOffer).TeamID <= League.NumTeams Then
                        insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 1})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = TeamList(FAList.Item(b).BestOffer).DivisionID})
                    ElseIf TeamList(player.BestOffer).TeamID <= 64 Then
                        insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 2})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = TeamList(FAList.Item(b).BestOffer).DivisionID})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 3})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = GetEuroDivision(TeamList(FAList.Item(b).BestOffer).TeamID)})
                    End If
                    ' StoryValue carries the player's Credits.
                    insertParam.Add(New insertParameterSQLite() With {.name = "@StoryValue", .value = PlayerList.Item(FAList.Item(b).PlayerID).Credits})

                    insertQuery = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, SecondTeam, League, Division, StoryValue) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @League, @Division, @StoryValue)"
                    ' The MediaNews row is written to the game database right after the
                    ' Transactions row, with no link between the two inserts.
                    g_gameDB.preparedInsert(insertQuery, insertParam, Nothing)
                    ' sFAResult is only appended to and is never cleared in this sub.
                    sFAResult = sFAResult & sStory & "<br><br>"
                    ' Players are only queued for removal here. Deleting from FAList inside the
                    ' For b loop would shift the positions still to be visited.
                    lastNumb += 1
                    ' Since b only grows, positions are queued in rising order.
                    SignedList(lastNumb) = b
                    ' Clearing IsRFA keeps the player out of the offer sheet rules from now on.
                    PlayerList.Item(player.PlayerID).IsRFA = False
                End If
            Else
                ' Drops offers the player refuses outright: teams he won't play for (a score below
                ' 1), teams already at 15 players, and offers below a greed-based share of his
                ' demand. Teams with no offer are left as they are.
                For iTeamListIndex As Integer = LastFAIndex To lFACount4
                    ' Teams without an offer keep o = True, so their slots are never touched in
                    ' this pass.
                    o = True
                    If player.GetSalaryOffer(iTeamListIndex, 1) > 0 Then
                        ' A roster of 15 or more rejects the offer before greed is looked at, but
                        ' the day-38 rule below can bring it back.
                        If player.GetWillPlayFor(iTeamListIndex) < 1 Or TeamList.Item(iTeamListIndex).NumPlayers >= 15 Then
                            o = False
                        Else
                            ' Greed of 60 or more needs 55% of the demand, under 40 needs 17%, and
                            ' the rest need 33%. Example: greed 70 with a 2,000,000 demand rejects
                            ' first-year offers below 1,100,000.
                            If PlayerList.Item(player.PlayerID).Greed >= 60 Then
                                ' Offers are compared as doubles against the scaled demand.
                                ' Example: a 2,000,000 demand needs 1,100,000 here.
                                If player.GetSalaryOffer(iTeamListIndex, 1) < (player.SalaryDemand * 0.55) Then
                                    o = False
                                End If
                            ElseIf PlayerList.Item(player.PlayerID).Greed < 40 Then
                                ' Example: a 2,000,000 demand needs only 340,000 for a player with
                                ' greed under 40.
                                If player.GetSalaryOffer(iTeamListIndex, 1) < (player.SalaryDemand * 0.17) Then
                                    o = False
                                End If
                            Else
                                ' Example: greed between 40 and 59 with a 2,000,000 demand needs
                                ' 660,000.
                                If player.GetSalaryOffer(iTeamListIndex, 1) < (player.SalaryDemand * 0.33) Then
                                    o = False
                                End If
                            End If
                        End If
                        ' From day 38, any offer from a team under 15 players survives, overriding
                        ' the score and greed checks.
                        If League.GameDate >= 38 And TeamList(iTeamListIndex).NumPlayers < 15 Then
                            ' This runs after the greed test, so from day 38 an unwilling player
                            ' still keeps any offer from a team under 15 players.
                            o = True
                        End If

                    End If
                    ' A rejected offer is wiped so it can neither be ranked as a qualifying offer
                    ' nor used to sign.
                    If Not o Then
                        ' The team's exception is given back before the salary is zeroed, because
                        ' the test reads the first-year salary.
                        If player.GetException(iTeamListIndex) Then
                            If player.GetSalaryOffer(iTeamListIndex, 1) = TeamList.Item(iTeamListIndex).MLEAmount Then
                                TeamList.Item(iTeamListIndex).OfferedMidException = False
                            ElseIf player.GetSalaryOffer(iTeamListIndex, 1) = Int(League.SalaryCap * 0.03374 / 100000) * 100000 Then
                                TeamList.Item(iTeamListIndex).OfferedLowException = False
                            End If
                        End If
                        ' bBidDecision is set whenever a human-owned team's offer is dropped, or a
                        ' human-owned team signs a player or places an offer sheet.
                        If player.GetSalaryOffer(iTeamListIndex, 1) > 0 And TeamList.Item(iTeamListIndex).HumanOwned Then
                            ' bBidDecision is only ever set to True in this sub, never cleared.
                            bBidDecision = True
                        End If
                        ' All seven years, the totals and the exception flag are cleared, the same
                        ' steps as in the signing blocks.
                        For j = 1 To 7
                            player.SetSalaryOffer(0, iTeamListIndex, j)
                            player.SetOptionOffer(0, iTeamListIndex, j)
                        Next
                        player.SetSalaryYears(0, iTeamListIndex) 'Clear this teams offer
                        player.SetTotalSalary(0, iTeamListIndex)
                        player.SetAvgSalary(0, iTeamListIndex)
                        player.SetException(False, iTeamListIndex)
                    End If
                Next

                ' The ranking is rebuilt from zero for each player, so no order carries over from
                ' the previous FAList entry.
                For j = 1 To 136
                    LastOfferOrder(j) = 0
                    LastOfferSal(j) = 0
                Next j
                'Now order the offers from best to worst and make a decision on the free agent
                For iTeamListIndex As Integer = LastFAIndex To lFACount4
                    ' Insertion sort by GetWillPlayFor score, highest first. Every handled team
                    ' with a score above 0 is ranked, offer or not, and the offer tests below skip
                    ' teams with no qualifying offer.
                    j = 1
                    While j <= 136
                        ' Strict comparison: a team tied with one already ranked goes after it.
                        ' Example: team 5 with 80 takes slot 1, then team 9 with 90 takes slot 1
                        ' and pushes team 5 to slot 2.
                        If player.GetWillPlayFor(iTeamListIndex) > LastOfferSal(j) Then
                            ' Shifts the lower-ranked entries down one place, and the entry in
                            ' slot 136 falls off.
                            For i = 136 To (j + 1) Step -1
                                LastOfferOrder(i) = LastOfferOrder(i - 1)
                                LastOfferSal(i) = LastOfferSal(i - 1)
                            Next i
                            ' The new team takes the freed slot j together with its score.
                            LastOfferOrder(j) = iTeamListIndex
                            LastOfferSal(j) = player.GetWillPlayFor(iTeamListIndex)
                            ' Setting j to 136 and then incrementing it ends the While once the
                            ' team is placed.
                            j = 136
                        End If
                        j += 1
                    End While
                Next
                'Now have the free agent sign with the best of the offers!
                tempSign = False
                euroSign = False

                'Get the lowest wait time for the first FA until the game date is higher.
                If League.GameDate = 27 Then
                    FirstOfferWait = 0
                ElseIf League.GameDate = 28 Then
                    If PlayerList.Item(player.PlayerID).Credits <= 930 Then
                        FirstOfferWait = 100
                    ElseIf PlayerList.Item(player.PlayerID).Credits <= 1250 Then
                        FirstOfferWait = 80
                    ElseIf PlayerList.Item(player.PlayerID).Credits <= 1600 Then
                        FirstOfferWait = 70
                    Else
                        ' Example: on day 28 a player with 1,700 credits weighs offers only on a
                        ' roll of 50 or less.
                        FirstOfferWait = 50
                    End If
                ElseIf League.GameDate = 29 Then
                    If PlayerList.Item(player.PlayerID).Credits <= 1250 Then
                        FirstOfferWait = 100
                    ElseIf PlayerList.Item(player.PlayerID).Credits <= 1600 Then
                        FirstOfferWait = 85
                    ElseIf PlayerList.Item(player.PlayerID).Credits <= 1950 Then
                        FirstOfferWait = 75
                    Else
                        ' Example: on day 29 a player with 1,700 credits gets 75.
                        FirstOfferWait = 55
                    End If
                ElseIf League.GameDate = 30 Then
                    If PlayerList.Item(player.PlayerID).Credits <= 1600 Then
                        FirstOfferWait = 100
                    ElseIf PlayerList.Item(player.PlayerID).Credits <= 1950 Then
                        FirstOfferWait = 85
                    ElseIf PlayerList.Item(player.PlayerID).Credits <= 2140 Then
                        FirstOfferWait = 75
                    Else
                        ' Example: on day 30 a player with 2,200 credits gets 60.
                        FirstOfferWait = 60
                    End If
                ElseIf League.GameDate = 31 Then
                    If PlayerList.Item(player.PlayerID).Credits <= 1950 Then
                        FirstOfferWait = 100
                    ElseIf PlayerList.Item(player.PlayerID).Credits <= 2140 Then
                        FirstOfferWait = 90
                    ElseIf PlayerList.Item(player.PlayerID).Credits <= 2340 Then
                        FirstOfferWait = 80
                    Else
                        ' On day 31 only players above 2,340 credits fall to 70.
                        FirstOfferWait = 70
                    End If
                ElseIf League.GameDate = 32 Then
                    If PlayerList.Item(player.PlayerID).Credits <= 2140 Then
                        FirstOfferWait = 100
                    ElseIf PlayerList.Item(player.PlayerID).Credits <= 2340 Then
                        FirstOfferWait = 95
                    Else
                        ' On day 32 players with 2,141 to 2,340 credits still get 95.
                        FirstOfferWait = 75
                    End If
                ElseIf League.GameDate = 33 Then
                    If PlayerList.Item(player.PlayerID).Credits <= 2340 Then
                        FirstOfferWait = 100
                    Else
                        ' Day 33 is the last day a chance below 100 is set. From day 34 every
                        ' player weighs offers daily.
                        FirstOfferWait = 80
                    End If
                Else
                    FirstOfferWait = 100
                End If

                ' Players with more credits consider fewer ranked teams per day: 2, against 5 for
                ' the lowest tier.
                If PlayerList.Item(player.PlayerID).Credits >= 1250 Then
                    ' Players with 1,250 or more credits add 2 ranked teams per day.
                    tempAI = 2
                ElseIf PlayerList.Item(player.PlayerID).Credits >= 930 Then
                    tempAI = 3
                ElseIf PlayerList.Item(player.PlayerID).Credits >= 630 Then
                    tempAI = 4
                Else
                    ' Players under 630 credits add 5 ranked teams per day.
                    tempAI = 5
                End If

                ' FirstOfferWait is the percent chance that the player weighs offers today.
                ' DaysAvailable only grows on days this roll passes.
                If RandomRange(1, 100) <= FirstOfferWait Then
                    ' DaysAvailable is kept on the FAList entry, so it builds up over the calls
                    ' made on later days.
                    player.DaysAvailable += 1
                    ' The number of ranked teams the player looks at grows with each day he rolls
                    ' to weigh offers. Example: with 1,000 credits tempAI is 3, so on his second
                    ' such day he checks the top 6.
                    lWaitForBest = player.DaysAvailable * tempAI
                    ' Slots are read in rank order, so the first slot that qualifies is the team
                    ' he signs with.
                    For iTeamListIndex As Integer = 1 To lWaitForBest
                        ' Empty ranking slots hold 0 and are skipped.
                        If LastOfferOrder(iTeamListIndex) > 0 Then
                            ' Demands relax as the offseason goes on. Through day 32 the
                            ' first-year salary and the years must both meet the demand. After
                            ' that the salary bar drops to 95%, 85%, 75%, 65% and then 60%, and
                            ' the years bar drops by up to three. Example: a 4,000,000 demand on
                            ' day 36 accepts 3,400,000.
                            If League.GameDate <= 32 Then
                                ' Example: a 4,000,000, 3-year demand on day 30 needs at least
                                ' 4,000,000 in year one and 3 years.
                                If player.GetSalaryOffer(LastOfferOrder(iTeamListIndex), 1) >= player.SalaryDemand And player.GetSalaryYears(LastOfferOrder(iTeamListIndex)) >= player.YearsDemand Then
                                    tempSign = True
                                    player.BestOffer = LastOfferOrder(iTeamListIndex)
                                    ' Setting the loop variable to its upper bound ends the For
                                    ' after this pass, so the highest-ranked qualifying team wins.
                                    iTeamListIndex = player.DaysAvailable * tempAI
                                End If
                            ElseIf League.GameDate <= 34 Then
                                ' Example: a 3,000,000, 4-year demand on day 33 accepts 2,850,000
                                ' over 3 years.
                                If player.GetSalaryOffer(LastOfferOrder(iTeamListIndex), 1) >= player.SalaryDemand * 0.95 And player.GetSalaryYears(LastOfferOrder(iTeamListIndex)) >= (player.YearsDemand - 1) Then
                                    tempSign = True
                                    player.BestOffer = LastOfferOrder(iTeamListIndex)
                                    iTeamListIndex = player.DaysAvailable * tempAI
                                End If
                            ElseIf League.GameDate <= 36 Then
                                ' Example: a 3,000,000 demand on day 35 accepts 2,550,000 with one
                                ' year fewer than asked.
                                If player.GetSalaryOffer(LastOfferOrder(iTeamListIndex), 1) >= player.SalaryDemand * 0.85 And player.GetSalaryYears(LastOfferOrder(iTeamListIndex)) >= (player.YearsDemand - 1) Then
                                    tempSign = True
                                    player.BestOffer = LastOfferOrder(iTeamListIndex)
                                    iTeamListIndex = player.DaysAvailable * tempAI
                                End If
                            ElseIf League.GameDate <= 38 Then
                                ' Example: a 3,000,000, 4-year demand on day 37 accepts 2,250,000
                                ' over 2 years.
                                If player.GetSalaryOffer(LastOfferOrder(iTeamListIndex), 1) >= player.SalaryDemand * 0.75 And player.GetSalaryYears(LastOfferOrder(iTeamListIndex)) >= (player.YearsDemand - 2) Then
                                    tempSign = True
                                    player.BestOffer = LastOfferOrder(iTeamListIndex)
                                    iTeamListIndex = player.DaysAvailable * tempAI
                                End If
                            ElseIf League.GameDate <= 40 Then
                                ' Example: a 3,000,000 demand on day 40 accepts 1,950,000 with two
                                ' years fewer.
                                If player.GetSalaryOffer(LastOfferOrder(iTeamListIndex), 1) >= player.SalaryDemand * 0.65 And player.GetSalaryYears(LastOfferOrder(iTeamListIndex)) >= (player.YearsDemand - 2) Then
                                    tempSign = True
                                    player.BestOffer = LastOfferOrder(iTeamListIndex)
                                    iTeamListIndex = player.DaysAvailable * tempAI
                                End If
                                ' RFAs still unsigned on days 39 to 42 may instead accept their
                                ' former team's tender. The roll repeats for every ranked team
                                ' checked, so the daily chance is higher than a single roll. One
                                ' roll succeeds 78 in 400 on day 39, 80 in 300 on day 40 and 82 in
                                ' 200 on day 41, and on day 42 it is certain.
                                If League.GameDate = 39 Then
                                    If PlayerList.Item(player.PlayerID).IsRFA And Not tempSign Then
                                        ' The chance of a tender is only rolled inside this scan,
                                        ' so an RFA who fails the FirstOfferWait roll, or has no
                                        ' ranked team, gets no tender chance today.
                                        If RandomRange(1, 400) <= (League.GameDate * 2) Then
                                            euroSign = True
                                        End If
                                    End If
                                Else
                                    If PlayerList.Item(player.PlayerID).IsRFA And Not tempSign Then
                                        If RandomRange(1, 300) <= (League.GameDate * 2) Then
                                            euroSign = True
                                        End If
                                    End If
                                End If
                            ElseIf League.GameDate <= 42 Then
                                ' Example: a 3,000,000, 4-year demand on day 41 accepts 1,800,000
                                ' for 1 year.
                                If player.GetSalaryOffer(LastOfferOrder(iTeamListIndex), 1) >= player.SalaryDemand * 0.6 And player.GetSalaryYears(LastOfferOrder(iTeamListIndex)) >= (player.YearsDemand - 3) Then
                                    tempSign = True
                                    player.BestOffer = LastOfferOrder(iTeamListIndex)
                                    iTeamListIndex = player.DaysAvailable * tempAI
                                End If
                                If PlayerList.Item(player.PlayerID).IsRFA And Not tempSign Then
                                    If League.GameDate = 41 Then
                                        If RandomRange(1, 200) <= (League.GameDate * 2) Then
                                            euroSign = True
                                        End If
                                    Else
                                        ' On day 42 the first ranked slot checked sets euroSign
                                        ' for an unsigned RFA.
                                        euroSign = True
                                    End If
                                End If
                            ElseIf League.GameDate >= 43 Then
                                ' From day 43 any first-year salary above 1 is accepted from the
                                ' first ranked team.
                                If player.GetSalaryOffer(LastOfferOrder(iTeamListIndex), 1) > 1 Then
                                    ' After day 43 the salary and years demands are ignored, so
                                    ' any real offer from the top qualifying slot is taken.
                                    tempSign = True
                                    player.BestOffer = LastOfferOrder(iTeamListIndex)
                                    iTeamListIndex = player.DaysAvailable * tempAI
                                End If
                            End If
                        End If
                    Next iTeamListIndex
                End If

                ' A tender outranks any offer that qualified later in the same scan, and tempSign
                ' is cleared at the end of this block. The player returns to his former team for
                ' one year at his current first-year salary. Every offer, the former team's
                ' included, is cleared.
                If euroSign = True Then
                    ' Only RFAs can set euroSign, so this block handles tenders only.
                    player.BestOffer = PlayerList.Item(player.PlayerID).LastTeamID
                    ' All handled teams are cleared, the former team included, because the tender
                    ' replaces every offer.
                    For iTeamListIndex As Integer = LastFAIndex To lFACount4
                        If player.GetException(iTeamListIndex) Then
                            If player.GetSalaryOffer(iTeamListIndex, 1) = TeamList.Item(iTeamListIndex).MLEAmount Then
                                TeamList.Item(iTeamListIndex).OfferedMidException = False
                            ElseIf player.GetSalaryOffer(iTeamListIndex, 1) = Int(League.SalaryCap * 0.03374 / 100000) * 100000 Then
                                TeamList.Item(iTeamListIndex).OfferedLowException = False
                            End If
                        End If
                        ' Each human-owned team that loses a live offer gets bBidDecision set.
                        If player.GetSalaryOffer(iTeamListIndex, 1) > 0 And TeamList.Item(iTeamListIndex).HumanOwned Then
                            bBidDecision = True
                        End If
                        For j = 1 To 7
                            player.SetSalaryOffer(0, iTeamListIndex, j)
                            player.SetOptionOffer(0, iTeamListIndex, j)
                        Next
                        player.SetSalaryYears(0, iTeamListIndex) 'Clear this teams offer
                        player.SetTotalSalary(0, iTeamListIndex)
                        player.SetAvgSalary(0, iTeamListIndex)
                        player.SetException(False, iTeamListIndex)
                    Next

                    ' Example: AttitudeO 5 drops to -5 and is raised to the floor of 1.
                    PlayerList.Item(player.PlayerID).AttitudeO -= 10
                    If PlayerList.Item(player.PlayerID).AttitudeO < 1 Then PlayerList.Item(player.PlayerID).AttitudeO = 1
                    ' BestOffer equals LastTeamID here. NumPlayers grows before SetCurrentPlayers,
                    ' so the player fills the new last roster slot.
                    TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).NumPlayers += 1
                    ' The roster slot is written through BestOffer, which equals LastTeamID at
                    ' this point.
                    TeamList.Item(player.BestOffer).SetCurrentPlayers(player.PlayerID, TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).NumPlayers)
                    PlayerList.Item(player.PlayerID).TeamID = PlayerList.Item(player.PlayerID).LastTeamID
                    ' The contract becomes one year. Contract year 1 keeps its current value,
                    ' which becomes the whole contract value, and TeamSalary and CapStatus are not
                    ' changed.
                    PlayerList.Item(player.PlayerID).ContractYears = 1
                    PlayerList.Item(player.PlayerID).ContractYearsLeft = 1
                    PlayerList.Item(player.PlayerID).ContractValue = PlayerList.Item(player.PlayerID).GetContractYear(1)

                    ' A human-owned former team is flagged whenever one of its RFAs takes the
                    ' tender.
                    If TeamList.Item(player.BestOffer).HumanOwned Then
                        bBidDecision = True
                    End If
                    ' The tender story uses the existing first-year salary as its figure.
                    sStory = PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " accepts a 1 year tender offer from the " & TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " worth $" & Format(PlayerList.Item(player.PlayerID).GetContractYear(1), "0,000") & vbNullString
                    sTransaction = "<a playerID=" & player.PlayerID & " class='player-link'>" & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & "</a> accepts a 1 year tender offer from the " & TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " worth $" & Format(PlayerList.Item(player.PlayerID).GetContractYear(1), "0,000") & vbNullString

                    ' The tender is recorded in TransactionList under the former team.
                    trans = New clsTransaction()
                    trans.GameDate = League.GameDate
                    trans.TeamID = player.BestOffer
                    trans.Season = League.SeasonID
                    trans.SetAction(sTransaction)
                    TransactionList.Add(trans)

                    insertParam = New List(Of insertParameterSQLite)
                    insertParam.Add(New insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(FAList.Item(b).PlayerID).GetUniqueID()})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(FAList.Item(b).PlayerID).GetFirstName() & " " & PlayerList.Item(FAList.Item(b).PlayerID).GetLastName()})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
                    ' Tender rows use their own wording, naming the team by its team name only and
                    ' giving the one-year salary rather than a total.
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Transaction", .value = "Signed a 1 year tender offer with the " & TeamList.Item(FAList.Item(b).BestOffer).GetTeamName & " worth $" & Format(PlayerList.Item(FAList.Item(b).PlayerID).GetContractYear(1), "0,000") & "(" & ConvertDate(League.GameDate) & ")"})

                    insertParam.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = TeamList.Item(FAList.Item(b).BestOffer).TeamID})

                    insertQuery = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    g_gameDB.preparedInsert(insertQuery, insertParam, Nothing)

                    insertParam = New List(Of insertParameterSQLite)
                    ' The tender story is dated the next day, like the signing stories.
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Day", .value = League.GameDate + 1})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@StoryType", .value = 2})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Title", .value = PlayerList.Item(FAList.Item(b).PlayerID).GetFirstName() & " " & PlayerList.Item(FAList.Item(b).PlayerID).GetLastName() & " - " & ConvertPosition(PlayerList.Item(FAList.Item(b).PlayerID).Position) & " - " & TeamList(FAList.Item(b).BestOffer).GetTeamName()})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Story", .value = sStory})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@RefID", .value = PlayerList.Item(FAList.Item(b).PlayerID).PlayerID})

                    insertParam.Add(New insertParameterSQLite() With {.name = "@MainTeam", .value = TeamList.Item(FAList.Item(b).BestOffer).TeamID})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@SecondTeam", .value = TeamList.Item(FAList.Item(b).BestOffer).TeamID})
                    If TeamList(player.BestOffer).TeamID <= League.NumTeams Then
                        insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 1})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = TeamList(FAList.Item(b).BestOffer).DivisionID})
                    ElseIf TeamList(player.BestOffer).TeamID <= 64 Then
                        insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 2})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = TeamList(FAList.Item(b).BestOffer).DivisionID})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 3})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = GetEuroDivision(TeamList(FAList.Item(b).BestOffer).TeamID)})
                    End If
                    insertParam.Add(New insertParameterSQLite() With {.name = "@StoryValue", .value = PlayerList.Item(FAList.Item(b).PlayerID).Credits})

                    insertQuery = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, SecondTeam, League, Division, StoryValue) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @League, @Division, @StoryValue)"
                    g_gameDB.preparedInsert(insertQuery, insertParam, Nothing)
                    ' sFAResult receives the tender story in the same way as a signing.
                    sFAResult = sFAResult & sStory & "<br><br>"
                    lastNumb += 1
                    ' Tender signings are queued for removal from FAList like any other signing.
                    SignedList(lastNumb) = b

                    ' Both flags are cleared so neither the offer sheet block nor the general
                    ' signing block runs for this player today.
                    tempSign = False
                    euroSign = False
                End If

                ' An RFA who picks a team other than his former one only signs an offer sheet
                ' today. Every other offer is dropped, and the chosen offer stays on record for
                ' the former team to match.
                If tempSign = True And PlayerList.Item(player.PlayerID).IsRFA And player.BestOffer <> PlayerList.Item(player.PlayerID).LastTeamID Then
                    'First remove all other offers
                    For iTeamListIndex As Integer = LastFAIndex To lFACount4
                        ' Only the chosen team keeps its offer, so the former team later matches
                        ' against a single offer sheet.
                        If TeamList.Item(iTeamListIndex).TeamID <> player.BestOffer Then 'This is the non-signing team
                            If player.GetException(iTeamListIndex) Then
                                If player.GetSalaryOffer(iTeamListIndex, 1) = TeamList.Item(iTeamListIndex).MLEAmount Then
                                    TeamList.Item(iTeamListIndex).OfferedMidException = False
                                ElseIf player.GetSalaryOffer(iTeamListIndex, 1) = Int(League.SalaryCap * 0.03374 / 100000) * 100000 Then
                                    TeamList.Item(iTeamListIndex).OfferedLowException = False
                                End If
                            End If
                            ' Human-owned teams that lose a live offer to the sheet are flagged.
                            If player.GetSalaryOffer(iTeamListIndex, 1) > 0 And TeamList.Item(iTeamListIndex).HumanOwned Then
                                bBidDecision = True
                            End If
                            For j = 1 To 7
                                player.SetSalaryOffer(0, iTeamListIndex, j)
                                player.SetOptionOffer(0, iTeamListIndex, j)
                            Next
                            player.SetSalaryYears(0, iTeamListIndex) 'Clear this teams offer
                            player.SetTotalSalary(0, iTeamListIndex)
                            player.SetAvgSalary(0, iTeamListIndex)
                            player.SetException(False, iTeamListIndex)
                        End If
                    Next
                    ' The story and transaction use the offer sheet team's years and total.
                    sStory = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " sign " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " to an offer sheet for a " & player.GetSalaryYears(player.BestOffer) & "-year contract worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                    sTransaction = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " sign <a playerID=" & player.PlayerID & " class='player-link'>" & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & "</a> to an offer sheet for a " & player.GetSalaryYears(player.BestOffer) & "-year contract worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                    ' A human-owned offering team is flagged too.
                    If TeamList.Item(player.BestOffer).HumanOwned Then
                        bBidDecision = True
                    End If

                    ' The offer sheet goes into TransactionList under the offering team, even
                    ' though the player is not moved yet.
                    trans = New clsTransaction()
                    trans.GameDate = League.GameDate
                    trans.TeamID = player.BestOffer
                    trans.Season = League.SeasonID
                    trans.SetAction(sTransaction)
                    TransactionList.Add(trans)

                    ' Only MediaNews and the in-memory TransactionList get the offer sheet. The
                    ' Transactions table row is written when the sheet is settled.
                    insertParam = New List(Of insertParameterSQLite)

                    ' The sheet's story is also dated the next day.
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Day", .value = League.GameDate + 1})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@StoryType", .value = 2})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Title", .value = PlayerList.Item(FAList.Item(b).PlayerID).GetFirstName() & " " & PlayerList.Item(FAList.Item(b).PlayerID).GetLastName() & " - " & ConvertPosition(PlayerList.Item(FAList.Item(b).PlayerID).Position) & " - " & TeamList(FAList.Item(b).BestOffer).GetTeamName()})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Story", .value = sStory})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@RefID", .value = PlayerList.Item(FAList.Item(b).PlayerID).PlayerID})

                    insertParam.Add(New insertParameterSQLite() With {.name = "@MainTeam", .value = TeamList.Item(FAList.Item(b).BestOffer).TeamID})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@SecondTeam", .value = TeamList.Item(FAList.Item(b).BestOffer).TeamID})
                    If TeamList(player.BestOffer).TeamID <= League.NumTeams Then
                        insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 1})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = TeamList(FAList.Item(b).BestOffer).DivisionID})
                    ElseIf TeamList(player.BestOffer).TeamID <= 64 Then
                        insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 2})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = TeamList(FAList.Item(b).BestOffer).DivisionID})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 3})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = GetEuroDivision(TeamList(FAList.Item(b).BestOffer).TeamID)})
                    End If
                    insertParam.Add(New insertParameterSQLite() With {.name = "@StoryValue", .value = PlayerList.Item(FAList.Item(b).PlayerID).Credits})

                    insertQuery = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, SecondTeam, League, Division, StoryValue) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @League, @Division, @StoryValue)"
                    g_gameDB.preparedInsert(insertQuery, insertParam, Nothing)
                    ' The sheet's story is appended to sFAResult, so one player can add two
                    ' entries: the sheet now and the settlement later.
                    sFAResult = sFAResult & sStory & "<br><br>"
                    ' The email is sent only when the former team is human-owned and its GM is
                    ' flagged as human. The alert text and the sound are only for the GM who is
                    ' the loaded user.
                    If TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).HumanOwned AndAlso NonPlayerList.Item(TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).GMID).IsHuman Then
                        ' The alert text is added only for the loaded user, while the email below
                        ' goes to any human GM of the former team.
                        If UserLoaded = TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).GMID Then
                            sFAAlert = sFAAlert & "<br><br>RFA " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " has signed an offer sheet. Go to your email inbox to respond to the offer sheet."
                        End If
                        ' The sound also needs EmailSoundPlay to be set.
                        If EmailSoundPlay And UserLoaded = TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).GMID Then
                            PlayNonLoopSound("app\sound\email.wav")
                        End If
                        ' The message names the offering team, the years, the total and the
                        ' first-year salary, the figure the former team's matching is judged on.
                        emailMessage = PlayerList.Item(player.PlayerID).GetFirstName() & " " & PlayerList.Item(player.PlayerID).GetLastName & " has signed an offer sheet with the " & TeamList.Item(player.BestOffer).GetCityName() & " " & TeamList.Item(player.BestOffer).GetTeamName() & " for a " & player.GetSalaryYears(player.BestOffer) & "-year contract worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                        emailMessage = emailMessage & " with a first year salary of $" & Format(player.GetSalaryOffer(player.BestOffer, 1), "0,000") & vbNullString
                        ' The three days in the text correspond to the RFADaysLeft of 3 set after
                        ' this block.
                        emailMessage = emailMessage & ". You have three days to match or decline the offer. If you do not respond by the time period the offer will be declined."

                        insertParam = New List(Of insertParameterSQLite)


                        insertParam.Add(New insertParameterSQLite() With {.name = "@From", .value = "League Commissioner"})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Subject", .value = PlayerList.Item(FAList.Item(b).PlayerID).GetFirstName & " " & PlayerList.Item(FAList.Item(b).PlayerID).GetLastName() & " Contract Offer"})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Message", .value = emailMessage})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                        ' UserID takes the GMID directly, while the owner database below is chosen
                        ' by that GM's NonPlayerID.
                        insertParam.Add(New insertParameterSQLite() With {.name = "@UserID", .value = TeamList.Item(PlayerList.Item(FAList.Item(b).PlayerID).LastTeamID).GMID})
                        ' ActionNeeded is 1 and Player holds the FA's PlayerID, unlike a notice
                        ' with no player reference.
                        insertParam.Add(New insertParameterSQLite() With {.name = "@ActionNeeded", .value = 1})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Read", .value = 0})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Player", .value = FAList.Item(b).PlayerID})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = TeamList.Item(PlayerList.Item(FAList.Item(b).PlayerID).LastTeamID).TeamID})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Type", .value = "matchoffer"})

                        insertQuery = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        ' Each owner's emails go to a separate database, selected by the GM's
                        ' NonPlayerID.
                        g_ownerDB(CShort(NonPlayerList.Item(TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).GMID).NonPlayerID)).preparedInsert(insertQuery, insertParam, Nothing)

                    End If
                    ' The player stays in FAList unsigned. The RFA branch at the top of the loop
                    ' settles the sheet once this count reaches 0, and the day 45 and 46 limits
                    ' can shorten it.
                    player.RFADaysLeft = 3 'RFA has three days to respond to the offer sheets
                    ' Clearing tempSign keeps the general signing block below from also signing
                    ' him today.
                    tempSign = False
                End If

                ' This is a general signing, following the same steps as a settled RFA: other
                ' offers are cleared, then the jersey, payrolls, contract, stories, and removal
                ' from FAList.
                If tempSign = True Then

                    ' An RFA whose chosen team is his former team does not get an offer sheet. He
                    ' comes here and re-signs straight away.
                    For iTeamListIndex As Integer = LastFAIndex To lFACount4
                        If TeamList.Item(iTeamListIndex).TeamID <> player.BestOffer Then 'This is the non-signing team
                            If player.GetException(iTeamListIndex) Then
                                If player.GetSalaryOffer(iTeamListIndex, 1) = TeamList.Item(iTeamListIndex).MLEAmount Then
                                    TeamList.Item(iTeamListIndex).OfferedMidException = False
                                ElseIf player.GetSalaryOffer(iTeamListIndex, 1) = Int(League.SalaryCap * 0.03374 / 100000) * 100000 Then
                                    TeamList.Item(iTeamListIndex).OfferedLowException = False
                                End If
                            End If
                            ' Human-owned teams that lose a live offer are flagged, the same as in
                            ' the other clearing loops.
                            If player.GetSalaryOffer(iTeamListIndex, 1) > 0 And TeamList.Item(iTeamListIndex).HumanOwned Then
                                bBidDecision = True
                            End If
                            For j = 1 To 7
                                player.SetSalaryOffer(0, iTeamListIndex, j)
                                player.SetOptionOffer(0, iTeamListIndex, j)
                            Next
                            player.SetSalaryYears(0, iTeamListIndex) 'Clear this teams offer
                            player.SetTotalSalary(0, iTeamListIndex)
                            player.SetAvgSalary(0, iTeamListIndex)
                            player.SetException(False, iTeamListIndex)
                        Else 'This team is signing the player
                            ' The signing team's exception is marked used only when its first-year
                            ' salary matches one of the exception amounts exactly.
                            If player.GetException(iTeamListIndex) Then
                                If player.GetSalaryOffer(iTeamListIndex, 1) = TeamList.Item(iTeamListIndex).MLEAmount Then
                                    TeamList.Item(iTeamListIndex).UsedMidException = True
                                ElseIf player.GetSalaryOffer(iTeamListIndex, 1) = Int(League.SalaryCap * 0.03374 / 100000) * 100000 Then
                                    TeamList.Item(iTeamListIndex).UsedLowException = True
                                End If
                            End If
                        End If
                    Next
                    'Give the player a unique jersey number
                    tempCount = 0
                    ' The jersey is chosen the same way as in the RFA settlement branch, with the
                    ' same widening ranges and no other exit from the loop.
                    bJersey = JerseyCheck(player.BestOffer, PlayerList.Item(player.PlayerID).JerseyNum)
                    If bJersey = True Then
                        lJersey = PlayerList.Item(player.PlayerID).JerseyNum
                    End If

                    While bJersey = False
                        If tempCount <= 25 Then
                            If PlayerList.Item(player.PlayerID).Position = 1 Then
                                lJersey = RandomRange(1, 25)
                            ElseIf PlayerList.Item(player.PlayerID).Position = 2 Then
                                lJersey = RandomRange(1, 25)
                            ElseIf PlayerList.Item(player.PlayerID).Position = 3 Then
                                lJersey = RandomRange(15, 45)
                            ElseIf PlayerList.Item(player.PlayerID).Position = 4 Then
                                lJersey = RandomRange(30, 55)
                            ElseIf PlayerList.Item(player.PlayerID).Position = 5 Then
                                lJersey = RandomRange(40, 55)
                            End If
                        ElseIf tempCount <= 40 Then
                            lJersey = RandomRange(1, 55)
                        Else
                            lJersey = RandomRange(1, 99)
                        End If
                        bJersey = JerseyCheck(player.BestOffer, lJersey)
                        tempCount += 1
                    End While
                    PlayerList.Item(player.PlayerID).JerseyNum = lJersey
                    ' The old first-year salary leaves the former payroll before SetContractYear
                    ' below replaces it.
                    If PlayerList.Item(player.PlayerID).LastTeamID > 0 And PlayerList.Item(player.PlayerID).LastTeamID <> 500 Then
                        TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).TeamSalary -= PlayerList.Item(player.PlayerID).GetContractYear(1)
                        TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).CapStatus = League.SalaryCap - TeamList.Item(PlayerList.Item(player.PlayerID).LastTeamID).TeamSalary
                    End If
                    ' The attitude rules are the same as in the settlement branch: a new team sets
                    ' all three to 100, and staying raises them with a cap of 100.
                    If PlayerList.Item(player.PlayerID).LastTeamID <> player.BestOffer Then
                        PlayerList.Item(player.PlayerID).AttitudeC = 100
                        PlayerList.Item(player.PlayerID).AttitudeO = 100
                        PlayerList.Item(player.PlayerID).AttitudeT = 100
                    Else
                        PlayerList.Item(player.PlayerID).AttitudeO += 50
                        If PlayerList.Item(player.PlayerID).AttitudeO > 100 Then PlayerList.Item(player.PlayerID).AttitudeO = 100
                        PlayerList.Item(player.PlayerID).AttitudeC += 10
                        If PlayerList.Item(player.PlayerID).AttitudeC > 100 Then PlayerList.Item(player.PlayerID).AttitudeC = 100
                        PlayerList.Item(player.PlayerID).AttitudeT += 10
                        If PlayerList.Item(player.PlayerID).AttitudeT > 100 Then PlayerList.Item(player.PlayerID).AttitudeT = 100
                    End If

                    ' As in the settlement branch, a player who stays has his payroll changed by
                    ' the difference between his new and old first-year salaries.
                    TeamList.Item(player.BestOffer).TeamSalary += player.GetSalaryOffer(player.BestOffer, 1)
                    TeamList.Item(player.BestOffer).CapStatus = League.SalaryCap - TeamList.Item(player.BestOffer).TeamSalary
                    TeamList.Item(player.BestOffer).NumPlayers += 1
                    TeamList.Item(player.BestOffer).SetCurrentPlayers(player.PlayerID, TeamList.Item(player.BestOffer).NumPlayers)

                    ' The player's TeamID changes only after both payrolls are settled.
                    PlayerList.Item(player.PlayerID).TeamID = player.BestOffer
                    PlayerList.Item(player.PlayerID).ContractYears = player.GetSalaryYears(player.BestOffer)
                    PlayerList.Item(player.PlayerID).ContractYearsLeft = player.GetSalaryYears(player.BestOffer)
                    PlayerList.Item(player.PlayerID).ContractValue = player.GetTotalSalary(player.BestOffer)
                    PlayerList.Item(player.PlayerID).ContractPitch = player.GetPitchMade(player.BestOffer)
                    ' All seven years are copied, so years past the contract length are cleared.
                    For j = 1 To 7
                        PlayerList.Item(player.PlayerID).SetContractYear(player.GetSalaryOffer(player.BestOffer, j), j)
                        PlayerList.Item(player.PlayerID).SetOptionType(player.GetOptionOffer(player.BestOffer, j), j)
                    Next
                    ' Stories without a final-year option use the plain wording, and only a move
                    ' to a new team resets Bird years and trade status.
                    If player.GetOptionOffer(player.BestOffer, player.GetSalaryYears(player.BestOffer)) = 0 Then
                        If player.BestOffer = PlayerList.Item(player.PlayerID).LastTeamID Then
                            sStory = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " re-sign " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " to a " & player.GetSalaryYears(player.BestOffer) & "-year contract worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                            sTransaction = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " re-sign <a playerID=" & player.PlayerID & " class='player-link'>" & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & "</a> to a " & player.GetSalaryYears(player.BestOffer) & "-year contract worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                        Else
                            sStory = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " sign " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " to a " & player.GetSalaryYears(player.BestOffer) & "-year contract worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                            sTransaction = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " sign <a playerID=" & player.PlayerID & " class='player-link'>" & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & "</a> to a " & player.GetSalaryYears(player.BestOffer) & "-year contract worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                            PlayerList.Item(player.PlayerID).BirdYears = 0
                            PlayerList.Item(player.PlayerID).NinetyDayNoTrade = True
                            ' Example: a signing on day 35 gives 144 days until he can be traded.
                            PlayerList.Item(player.PlayerID).DaysLeftUntilTradeable = 179 - League.GameDate
                        End If
                    Else
                        ' Options are named from the final contract year's code, and an unknown
                        ' code gives empty text.
                        tempOption = vbNullString
                        If player.GetOptionOffer(player.BestOffer, player.GetSalaryYears(player.BestOffer)) = 1 Then
                            tempOption = "player"
                        ElseIf player.GetOptionOffer(player.BestOffer, player.GetSalaryYears(player.BestOffer)) = 2 Then
                            tempOption = "team"
                        ElseIf player.GetOptionOffer(player.BestOffer, player.GetSalaryYears(player.BestOffer)) = 3 Then
                            tempOption = "early termination"
                        End If
                        If player.BestOffer = PlayerList.Item(player.PlayerID).LastTeamID Then
                            sStory = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " re-sign " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " to a " & player.GetSalaryYears(player.BestOffer) & "-year contract with a " & tempOption & " option worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                            sTransaction = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " re-sign <a playerID=" & player.PlayerID & " class='player-link'>" & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & "</a> to a " & player.GetSalaryYears(player.BestOffer) & "-year contract with a " & tempOption & " option worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                        Else
                            sStory = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " sign " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " to a " & player.GetSalaryYears(player.BestOffer) & "-year contract with a " & tempOption & " option worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                            sTransaction = TeamList.Item(player.BestOffer).GetCityName & " " & TeamList.Item(player.BestOffer).GetTeamName & " sign <a playerID=" & player.PlayerID & " class='player-link'>" & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & "</a> to a " & player.GetSalaryYears(player.BestOffer) & "-year contract with a " & tempOption & " option worth $" & Format(player.GetTotalSalary(player.BestOffer), "0,000") & vbNullString
                            PlayerList.Item(player.PlayerID).BirdYears = 0
                            PlayerList.Item(player.PlayerID).NinetyDayNoTrade = True
                            PlayerList.Item(player.PlayerID).DaysLeftUntilTradeable = 179 - League.GameDate
                        End If
                    End If
                    ' A human-owned signing team is flagged.
                    If TeamList.Item(player.BestOffer).HumanOwned Then
                        bBidDecision = True
                    End If

                    ' The transaction is recorded under the signing team's slot.
                    trans = New clsTransaction()
                    trans.GameDate = League.GameDate
                    trans.TeamID = player.BestOffer
                    trans.Season = League.SeasonID
                    trans.SetAction(sTransaction)
                    TransactionList.Add(trans)

                    insertParam = New List(Of insertParameterSQLite)
                    insertParam.Add(New insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(FAList.Item(b).PlayerID).GetUniqueID()})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@PlayerName", .value = PlayerList.Item(FAList.Item(b).PlayerID).GetFirstName() & " " & PlayerList.Item(FAList.Item(b).PlayerID).GetLastName()})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
                    ' The same naming rule as the settlement branch: teams up to 64 by team name,
                    ' the rest by city.
                    If TeamList.Item(player.BestOffer).TeamID <= 64 Then
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Transaction", .value = "Signed by the " & TeamList.Item(FAList.Item(b).BestOffer).GetTeamName & " as a free agent for a deal worth $" & Format(FAList.Item(b).GetTotalSalary(FAList.Item(b).BestOffer), "0,000") & " over " & FAList.Item(b).GetSalaryYears(FAList.Item(b).BestOffer) & " years (" & ConvertDate(League.GameDate) & ")"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Transaction", .value = "Signed by " & TeamList.Item(FAList.Item(b).BestOffer).GetCityName & " as a free agent for a deal worth $" & Format(FAList.Item(b).GetTotalSalary(FAList.Item(b).BestOffer), "0,000") & " over " & FAList.Item(b).GetSalaryYears(FAList.Item(b).BestOffer) & " years (" & ConvertDate(League.GameDate) & ")"})
                    End If

                    insertParam.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = TeamList.Item(FAList.Item(b).BestOffer).TeamID})

                    insertQuery = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    ' The Transactions row is written before the MediaNews row.
                    g_gameDB.preparedInsert(insertQuery, insertParam, Nothing)

                    insertParam = New List(Of insertParameterSQLite)
                    ' The story is dated the next day.
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Day", .value = League.GameDate + 1})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@StoryType", .value = 2})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Title", .value = PlayerList.Item(FAList.Item(b).PlayerID).GetFirstName() & " " & PlayerList.Item(FAList.Item(b).PlayerID).GetLastName() & " - " & ConvertPosition(PlayerList.Item(FAList.Item(b).PlayerID).Position) & " - " & TeamList(FAList.Item(b).BestOffer).GetTeamName()})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@Story", .value = sStory})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@RefID", .value = PlayerList.Item(FAList.Item(b).PlayerID).PlayerID})

                    insertParam.Add(New insertParameterSQLite() With {.name = "@MainTeam", .value = TeamList.Item(FAList.Item(b).BestOffer).TeamID})
                    insertParam.Add(New insertParameterSQLite() With {.name = "@SecondTeam", .value = TeamList.Item(FAList.Item(b).BestOffer).TeamID})
                    If TeamList(player.BestOffer).TeamID <= League.NumTeams Then
                        insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 1})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = TeamList(FAList.Item(b).BestOffer).DivisionID})
                    ElseIf TeamList(player.BestOffer).TeamID <= 64 Then
                        insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 2})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = TeamList(FAList.Item(b).BestOffer).DivisionID})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 3})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = GetEuroDivision(TeamList(FAList.Item(b).BestOffer).TeamID)})
                    End If
                    insertParam.Add(New insertParameterSQLite() With {.name = "@StoryValue", .value = PlayerList.Item(FAList.Item(b).PlayerID).Credits})

                    insertQuery = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, SecondTeam, League, Division, StoryValue) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @League, @Division, @StoryValue)"
                    g_gameDB.preparedInsert(insertQuery, insertParam, Nothing)
                    ' The story is appended to sFAResult.
                    sFAResult = sFAResult & sStory & "<br><br>"
                    ' The position is queued for deletion after the loop.
                    lastNumb += 1
                    SignedList(lastNumb) = b
                Else

                    'Now see if we should give other teams any visibility into this FAs status/who's in on him.
                    lBestOffer = RandomRange(1, 100)
                    ' A rumor needs a top-ranked team whose offer has at least one year, and a
                    ' roll of 60 or less, so there is a 60% chance each day the player stays
                    ' unsigned.
                    If LastOfferOrder(1) > 0 And player.GetSalaryYears(LastOfferOrder(1)) > 0 And lBestOffer <= 60 Then
                        sStory = vbNullString
                        ' Each wording covers ten roll values. Only the top-ranked team is ever
                        ' named.
                        If lBestOffer <= 10 Then 'Possibly an offer sheet, low chance of being true
                            ' The total is rounded down to 100,000. Example: 12,345,678 is
                            ' reported as 12,300,000.
                            sStory = PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " has reportedly received an offer from " & TeamList.Item(LastOfferOrder(1)).GetCityName & ". The rumored offer is to be in the neighborhood of " & player.GetSalaryYears(LastOfferOrder(1)) & " years and worth roughly $" & Format(Int(player.GetTotalSalary(LastOfferOrder(1)) / 100000) * 100000, "0,000") & vbNullString
                        ElseIf lBestOffer <= 20 Then
                            ' This wording reports the true years and the rounded total.
                            sStory = "An unnamed source reports that " & TeamList.Item(LastOfferOrder(1)).GetCityName & " is the favorite to land " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & ". The " & TeamList.Item(LastOfferOrder(1)).GetTeamName & " have reportedly offered him a " & player.GetSalaryYears(LastOfferOrder(1)) & " year deal worth roughly $" & Format(Int(player.GetTotalSalary(LastOfferOrder(1)) / 100000) * 100000, "0,000") & vbNullString
                        ElseIf lBestOffer <= 30 Then
                            ' The reported total is raised by 2.5% before rounding. Example:
                            ' 10,000,000 becomes 10,250,000 and is shown as 10,200,000.
                            sStory = PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " is reportedly considering an offer from " & TeamList.Item(LastOfferOrder(1)).GetCityName & " and which is being reported as a " & player.GetSalaryYears(LastOfferOrder(1)) & " years and close to $" & Format(Int(player.GetTotalSalary(LastOfferOrder(1)) * 1.025 / 100000) * 100000, "0,000") & vbNullString
                        ElseIf lBestOffer <= 40 Then
                            ' This wording gives no figures, only the city.
                            sStory = PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " was questioned about which team he was favoring yesterday and he replied he is hoping to sign with " & TeamList.Item(LastOfferOrder(1)).GetCityName & "."
                        ElseIf lBestOffer <= 50 Then
                            ' A 3% raise before rounding. Example: 10,000,000 is shown as
                            ' 10,300,000.
                            sStory = "Reports coming out of " & TeamList.Item(LastOfferOrder(1)).GetCityName & " suggest the " & TeamList.Item(LastOfferOrder(1)).GetTeamName & " have offered " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " a " & player.GetSalaryYears(LastOfferOrder(1)) & " year deal worth roughly $" & Format(Int(player.GetTotalSalary(LastOfferOrder(1)) * 1.03 / 100000) * 100000, "0,000") & vbNullString
                        Else
                            ' Rolls 51 to 60 raise the total by 5%. Example: 10,000,000 is shown
                            ' as 10,500,000.
                            sStory = "The agent for " & PlayerList.Item(player.PlayerID).GetFirstName & " " & PlayerList.Item(player.PlayerID).GetLastName & " said his client is currently leaning towards a " & player.GetSalaryYears(LastOfferOrder(1)) & " year $" & Format(Int(player.GetTotalSalary(LastOfferOrder(1)) * 1.05 / 100000) * 100000, "0,000") & " offer from " & TeamList.Item(LastOfferOrder(1)).GetCityName & " but he has not made a final decision yet."
                        End If

                        insertParam = New List(Of insertParameterSQLite)

                        insertParam.Add(New insertParameterSQLite() With {.name = "@Day", .value = League.GameDate + 1})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@StoryType", .value = 2})
                        ' The title ends in "Free Agent" instead of a team name.
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Title", .value = PlayerList.Item(FAList.Item(b).PlayerID).GetFirstName() & " " & PlayerList.Item(FAList.Item(b).PlayerID).GetLastName() & " - " & ConvertPosition(PlayerList.Item(FAList.Item(b).PlayerID).Position) & " - Free Agent"})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@Story", .value = sStory})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@RefID", .value = PlayerList.Item(FAList.Item(b).PlayerID).PlayerID})

                        ' MainTeam and SecondTeam are 0, so the rumor is tied to no team, while
                        ' League and Division follow the rumored team.
                        insertParam.Add(New insertParameterSQLite() With {.name = "@MainTeam", .value = 0})
                        insertParam.Add(New insertParameterSQLite() With {.name = "@SecondTeam", .value = 0})
                        ' The League code compares the slot number in LastOfferOrder itself, while
                        ' the signing stories compare the team's TeamID.
                        If LastOfferOrder(1) <= League.NumTeams Then
                            insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 1})
                            insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = TeamList(LastOfferOrder(1)).DivisionID})
                        ElseIf LastOfferOrder(1) <= 64 Then
                            insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 2})
                            insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = TeamList(LastOfferOrder(1)).DivisionID})
                        Else
                            insertParam.Add(New insertParameterSQLite() With {.name = "@League", .value = 3})
                            insertParam.Add(New insertParameterSQLite() With {.name = "@Division", .value = GetEuroDivision(TeamList(LastOfferOrder(1)).TeamID)})
                        End If
                        insertParam.Add(New insertParameterSQLite() With {.name = "@StoryValue", .value = PlayerList.Item(FAList.Item(b).PlayerID).Credits})

                        insertQuery = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, SecondTeam, League, Division, StoryValue) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @League, @Division, @StoryValue)"
                        ' Rumors are written only to MediaNews. They add nothing to sFAResult or
                        ' TransactionList.
                        g_gameDB.preparedInsert(insertQuery, insertParam, Nothing)
                    End If
                End If
            End If
            ' The local reference is released before the next position is read.
            player = Nothing
        Next b

        ' Bubble sort of SignedList(1 to lastNumb) into ascending order, which the delete loop
        ' below depends on.
        For index As Integer = 1 To lastNumb 'Delete the players who have signed
            ' Each pass moves the largest remaining position to the end, and lastNumb passes are
            ' enough to sort lastNumb entries. With 0 or 1 entries the inner loop does not run.
            For i = 1 To (lastNumb - 1)
                If SignedList(i) > SignedList(i + 1) Then
                    ' lastMast holds one value while the pair is swapped.
                    lastMast = SignedList(i + 1)
                    SignedList(i + 1) = SignedList(i)
                    SignedList(i) = lastMast
                End If
            Next
        Next index
        For index As Integer = 1 To lastNumb
            ' SignedList must be in ascending order here. Each earlier delete shifts the later
            ' FAList entries down by one, so each index is reduced by the number already removed.
            ' Example: signed positions 3, 7 and 9 are deleted as 3, then 6, then 7.
            FAList.Delete(SignedList(index) - (index - 1))
        Next index

        ' This runs after every delete, so it only sees the players still unsigned.
        UpdateFA()

        ' The roster of every handled team is set up again after today's signings.
        For b = LastFAIndex To lFACount4
            ' b is reused here as a team slot, running over the same range as the offer loops.
            rosterSetup.Initialize(b, False)
        Next b

        ' When bLoaded is True the date stays. With SkipStage set and the date not 46, the day
        ' advances and the AI offers for the next day run. Otherwise SkipStage is cleared and only
        ' one day advances.
        If Not bLoaded Then
            If SkipStage And League.GameDate <> 46 Then
                ' The message pump is set before the date moves and the AI offers run.
                MessagePumpSet(100)
                AdvanceDate(1)
                ' bLoaded is always False on this path, so AIFAOffers receives False.
                AIFAOffers(bLoaded)
            Else
                ' SkipStage is cleared both when it was not set and on day 46, so day 46 always
                ' ends the skipping.
                SkipStage = False
                ' The date moves one day, and no AI offers are run from here.
                AdvanceDate(1)
            End If
        End If


    End Sub
End Module
