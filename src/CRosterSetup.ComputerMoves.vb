' Carries out the automatic roster moves for one team: recalling players from its affiliate or
' sending them there, signing free agents until the team has enough players, and sometimes adding
' two-way players. First it counts serious injuries and thin positions to work out how many
' players the team needs. League teams then recall or assign affiliate players, and the need is
' worked out again. Any remaining need is filled from the free-agent pool; if there is none, only
' positions with no active player at all are filled. Each move updates the shared PlayerList and
' TeamList entries, adds a TransactionList entry, inserts a Transactions row and creates a story
' through MakeTransactionStory.
Partial Public Class CRosterSetup
    ''' <summary>
    ''' The team index decides the behaviour. 1 to 32 are league teams with an affiliate at AffilID,
    ''' 33 to 64 are handled as development league teams, and 65 to 136 as national teams. Above 136
    ''' no free-agent search runs. The roster count loop reads the class field mPlayers in slots 1
    ''' to NumPlayers as this team's players, so those slots must be filled for this team before the
    ''' call.
    ''' </summary>
    Private Sub ComputerMoves(ByRef intTeam As Integer)
        '*****************************************************************
        '*   Compute players coming back or heading to the minors        *
        '*****************************************************************

        Dim b As Integer
        Dim iPlayer As Integer
        Dim iAffil As String
        Dim i As Integer
        Dim q As Integer
        Dim y As Integer

        Dim blnNeed As Boolean
        Dim intContractYear As Integer

        Dim sTrans As String

        Dim tempVal As Integer
        Dim bestVal As Integer
        Dim bestPlayer As Integer
        Dim bestSecVal As Integer
        Dim bestSecPlayer As Integer

        Dim needPos As Integer
        Dim numPos As Integer
        Dim bestDepth As Integer
        Dim bestTwo As Boolean
        Dim bestPos(5) As Integer
        Dim bestAttr As Integer
        Dim strPlayer As String
        Dim sTeam As String
        ' Each logged move creates a fresh clsTransaction in this variable and sets it to Nothing
        ' once it has been added to TransactionList.
        Dim coachTrans As New clsTransaction
        ' A separate CRosterSetup instance. It is used only at the end, to rerun Initialize on the
        ' affiliate after a two-way signing when the loaded user does not run that affiliate.
        Dim deadCoach As CRosterSetup = New CRosterSetup
        ' Used only when a development league team finds no suitable free agent and a generated
        ' player has to be created.
        Dim rookieGen As New CRookieGen
        Dim neededPlayers As Integer
        Dim posDepth As Integer

        Dim jerseyOk As Boolean
        Dim newJersey As Integer
        Dim c As Integer
        Dim tmJersey As Integer

        Dim posVals As New List(Of Dictionary(Of String, Object))
        Dim sTran As String
        ' Rebuilt before every database insert, so each Transactions row gets its own six named
        ' parameters.
        Dim iPar As List(Of ElectricUI.Au.DataAccess.insertParameterSQLite) = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim sInsert As String

        ' All later reads and writes for the team being processed go through this local, taken
        ' from TeamList at intTeam.
        Dim thisTeam = TeamList.Item(intTeam)
        ' tRFA counts players whose injury is serious enough to treat them as unavailable. It is
        ' subtracted from the roster when working out how many players the team lacks.
        Dim tRFA As Integer
        Dim tCredits As Integer
        tRFA = 0
        neededPlayers = 0
        '-- Check depth chart and count injured players
        For b = 1 To 5
            ' bestPos starts at 2 for each of positions 1 to 5. The loop below lowers it once for
            ' each rostered player at that position, so a value above zero means fewer than two
            ' players there; one center alone leaves bestPos(5) at 1.
            bestPos(b) = 2
        Next

        For b = 1 To thisTeam.NumPlayers
            ' Each roster player gets the depth flag for their own listed position set to True.
            ' The free-agent searches below read these same DepthPG to DepthC flags to find
            ' players who can cover a position other than the one they are listed at.
            If PlayerList.Item(mPlayers(b).PlayerID).Position = 1 Then PlayerList.Item(mPlayers(b).PlayerID).DepthPG = True
            If PlayerList.Item(mPlayers(b).PlayerID).Position = 2 Then PlayerList.Item(mPlayers(b).PlayerID).DepthSG = True
            If PlayerList.Item(mPlayers(b).PlayerID).Position = 3 Then PlayerList.Item(mPlayers(b).PlayerID).DepthSF = True
            If PlayerList.Item(mPlayers(b).PlayerID).Position = 4 Then PlayerList.Item(mPlayers(b).PlayerID).DepthPF = True
            If PlayerList.Item(mPlayers(b).PlayerID).Position = 5 Then PlayerList.Item(mPlayers(b).PlayerID).DepthC = True

            ' Only an injury whose InjuryList entry has an InjuryCode of 3 or more counts. For
            ' league teams an inactive injured player is skipped, because NumInactive already
            ' subtracts him; other tiers count every such player.
            If PlayerList.Item(mPlayers(b).PlayerID).InjuryID > 0 Then
                If InjuryList.Item(PlayerList.Item(mPlayers(b).PlayerID).InjuryID).InjuryCode >= 3 Then
                    If intTeam <= 32 Then
                        If PlayerList.Item(mPlayers(b).PlayerID).Inactive = False Then tRFA = tRFA + 1
                    Else
                        tRFA = tRFA + 1
                    End If
                End If
            End If

            ' Every rostered player is counted here, injured or inactive, so bestPos measures
            ' roster depth rather than players available to play.
            bestPos(PlayerList.Item(mPlayers(b).PlayerID).Position) = bestPos(PlayerList.Item(mPlayers(b).PlayerID).Position) - 1
        Next

        ' League teams aim for 12 available players, meaning NumPlayers minus NumInactive minus
        ' tRFA. With 14 players, 2 inactive and 1 seriously injured, 11 are available, so
        ' neededPlayers becomes 1. With 15 players, 1 inactive and no injuries, 14 are available,
        ' so neededPlayers becomes -2. A negative value later leads to assigning players to the
        ' affiliate.
        If intTeam <= 32 Then
            If (thisTeam.NumPlayers - thisTeam.NumInactive - tRFA) < 12 And thisTeam.NumPlayers <= 15 Then
                neededPlayers = 12 - thisTeam.NumPlayers + thisTeam.NumInactive + tRFA
                If thisTeam.NumPlayers >= 15 And neededPlayers < 0 Then neededPlayers = 0
            ElseIf (thisTeam.NumPlayers - thisTeam.NumInactive - tRFA) > 12 Then
                neededPlayers = 12 - thisTeam.NumPlayers + thisTeam.NumInactive + tRFA
            End If
        Else
            ' Other tiers have no inactive list, so only serious injuries are subtracted. For
            ' example, 10 players with 1 serious injury leave 9 available and give a need of 3.
            If (thisTeam.NumPlayers - tRFA) < 12 Then
                neededPlayers = 12 - thisTeam.NumPlayers + tRFA
            End If
            ' While the roster is under 15, one more player is wanted for each position with fewer
            ' than two players, capped so the roster never goes past 15. Continuing the example,
            ' two thin positions raise the need from 3 to 5, and 10 plus 5 is exactly 15, so it
            ' stays 5. With 11 players the same case would be cut to 4.
            If thisTeam.NumPlayers < 15 Then
                For b = 1 To 5
                    If bestPos(b) > 0 Then
                        neededPlayers = neededPlayers + 1
                    End If
                Next
                If (thisTeam.NumPlayers + neededPlayers) > 15 Then
                    neededPlayers = 15 - thisTeam.NumPlayers
                End If
            End If
        End If

        ' League teams first try to cover a shortfall by recalling their own inactive players, or
        ' to shed a surplus by assigning young players to the affiliate. Only after that is any
        ' free agent considered.
        If intTeam <= 32 Then
            If neededPlayers > 0 Then
                ' Each pass of q recalls at most one player: the inactive roster player with no
                ' injury time left and the most Credits. A player with zero Credits is never
                ' picked, because the comparison needs more than the starting value of zero. If
                ' nobody qualifies, the pass changes nothing.
                For q = 1 To neededPlayers
                    blnNeed = False
                    bestVal = 0
                    bestPlayer = 0
                    For b = 1 To thisTeam.NumPlayers
                        ' Only players on this team's own roster list in mPlayers are considered,
                        ' so a recall always brings back someone the team already holds.
                        If PlayerList.Item(mPlayers(b).PlayerID).Inactive = True And PlayerList.Item(mPlayers(b).PlayerID).TimeInjured = 0 Then
                            If (PlayerList.Item(mPlayers(b).PlayerID).Credits > bestVal) Then
                                bestVal = PlayerList.Item(mPlayers(b).PlayerID).Credits
                                bestPlayer = PlayerList.Item(mPlayers(b).PlayerID).PlayerID
                                blnNeed = True
                            End If
                        End If
                    Next

                    ' The recall is written twice. TransactionList gets sTransaction, which
                    ' carries a player-link anchor around the name. strPlayer is rebuilt as plain
                    ' text and passed to the story.
                    If blnNeed = True Then
                        coachTrans = New clsTransaction
                        strPlayer = ConvertPosition(PlayerList.Item(bestPlayer).Position) + " " + PlayerList.Item(bestPlayer).GetFirstName + " " + PlayerList.Item(bestPlayer).GetLastName

                        sTransaction = thisTeam.GetTeamName + " recall <a playerID=" + CStr(PlayerList.Item(bestPlayer).PlayerID) + " class='player-link'>" + strPlayer + "</a> from " + TeamList.Item(thisTeam.AffilID).GetCityName + " of the development league."
                        '3/9/17 remove html
                        strPlayer = thisTeam.GetTeamName + " recall " + strPlayer + " from " + TeamList.Item(thisTeam.AffilID).GetCityName + " of the development league."

                        coachTrans.GameDate = League.GameDate
                        coachTrans.TeamID = thisTeam.TeamID
                        coachTrans.Season = League.SeasonID
                        coachTrans.SetAction(sTransaction)
                        TransactionList.Add(coachTrans)
                        coachTrans = Nothing

                        ' The database row has its own wording, including the date from
                        ' ConvertDate. So the three records of one recall differ in text but share
                        ' the team, season and game day.
                        sTran = "Recalled from " + TeamList.Item(thisTeam.AffilID).GetCityName + " of the development league (" + ConvertDate(League.GameDate) + ")"

                        iPar = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                        iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(bestPlayer).GetUniqueID()})
                        iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(bestPlayer).GetFirstName + " " + PlayerList.Item(bestPlayer).GetLastName})
                        iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                        iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                        iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Transaction", .value = sTran})
                        iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(intTeam).TeamID})

                        sInsert = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) " &
                                            "VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                        ' Values are bound through named parameters that match the @ names in
                        ' sInsert, rather than being joined into the SQL text.
                        g_gameDB.preparedInsert(sInsert, iPar, Nothing)


                        MakeTransactionStory(strPlayer, thisTeam.TeamID, bestPlayer)

                        '--------Remove from team roster-----------
                        TeamList.Item(thisTeam.AffilID).NumPlayers -= 1
                        ' Slots 1 to 15 of the affiliate's current players are scanned. When the
                        ' recalled player is found, every later slot up to 20 shifts down by one
                        ' and slot 20 is cleared, so the list stays packed; a player in slot 3
                        ' makes slots 3 to 19 take the ids from slots 4 to 20. Any affiliate depth
                        ' chart slot holding him is set to zero, leaving a gap that later
                        ' additions fill.
                        For b = 1 To 15
                            If TeamList.Item(thisTeam.AffilID).GetCurrentPlayers(b) = bestPlayer Then
                                For c = b To 19 ' fix order of current players array
                                    TeamList.Item(thisTeam.AffilID).SetCurrentPlayers(TeamList.Item(thisTeam.AffilID).GetCurrentPlayers(c + 1), c)
                                Next
                                TeamList.Item(thisTeam.AffilID).SetCurrentPlayers(0, 20)
                            End If
                            If TeamList.Item(thisTeam.AffilID).GetDepthChart(b) = bestPlayer Then
                                TeamList.Item(thisTeam.AffilID).SetDepthChart(0, b)
                            End If
                        Next b
                        '-- Make player active
                        PlayerList.Item(bestPlayer).Inactive = False
                        ' Clearing Inactive is what keeps the same player from being picked again
                        ' on the next pass of q. The injury id is reset and the team's inactive
                        ' count is lowered to match.
                        PlayerList.Item(bestPlayer).InjuryID = 0
                        thisTeam.NumInactive = thisTeam.NumInactive - 1
                    End If 'Need
                Next q
            ElseIf neededPlayers < 0 And thisTeam.NumInactive < 2 Then
                '-- Assign fringe D-League players if possible
                For b = thisTeam.NumPlayers To 10 Step -1
                    ' A surplus is handled from the bottom of the depth chart, from slot
                    ' NumPlayers up to slot 10, so players in slots 1 to 9 are never sent down. A
                    ' player qualifies only with at most 3 in GetExperience(1), active, uninjured
                    ' and under 930 Credits. The affiliate must also have fewer than 15 players
                    ' and the team fewer than 3 inactive. Each assignment raises NumInactive and
                    ' this branch starts below 2, so at most three players go down per call.
                    If thisTeam.GetDepthChart(b) > 0 Then
                        If PlayerList.Item(thisTeam.GetDepthChart(b)).GetExperience(1) <= 3 And PlayerList.Item(thisTeam.GetDepthChart(b)).Inactive = False And PlayerList.Item(thisTeam.GetDepthChart(b)).InjuryID = 0 And PlayerList.Item(thisTeam.GetDepthChart(b)).Credits < 930 Then
                            If TeamList.Item(thisTeam.AffilID).NumPlayers < 15 And thisTeam.NumInactive < 3 Then
                                coachTrans = New clsTransaction
                                strPlayer = ConvertPosition(PlayerList.Item(thisTeam.GetDepthChart(b)).Position) + " " + PlayerList.Item(thisTeam.GetDepthChart(b)).GetFirstName + " " + PlayerList.Item(thisTeam.GetDepthChart(b)).GetLastName

                                ' As with recalls, TransactionList gets the text with the player
                                ' link, while strPlayer becomes the plain sentence for the story.
                                sTransaction = thisTeam.GetTeamName + " assign <a playerID=" + CStr(PlayerList.Item(thisTeam.GetDepthChart(b)).PlayerID) + " class='player-link'>" + strPlayer + "</a> to " + TeamList.Item(thisTeam.AffilID).GetCityName + " of the development league."
                                '3/9/17 remove html
                                strPlayer = thisTeam.GetTeamName + " assign " + strPlayer + " to " + TeamList.Item(thisTeam.AffilID).GetCityName + " of the development league."

                                coachTrans.GameDate = League.GameDate
                                coachTrans.TeamID = thisTeam.TeamID
                                coachTrans.Season = League.SeasonID
                                coachTrans.SetAction(sTransaction)
                                TransactionList.Add(coachTrans)
                                coachTrans = Nothing

                                ' The database wording says the player was assigned, and the row
                                ' is filed under the parent team's TeamID.
                                sTran = "Assigned to " + TeamList.Item(thisTeam.AffilID).GetCityName + " of the development league (" + ConvertDate(League.GameDate) + ")"

                                iPar = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(b)).GetUniqueID()})
                                iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(b)).GetFirstName + " " + PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(b)).GetLastName})
                                iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                                iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Transaction", .value = sTran})
                                iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(intTeam).TeamID})

                                sInsert = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) " &
                                                    "VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                                g_gameDB.preparedInsert(sInsert, iPar, Nothing)

                                MakeTransactionStory(strPlayer, thisTeam.TeamID, thisTeam.GetDepthChart(b))
                                '-----------------------------------
                                thisTeam.NumInactive = thisTeam.NumInactive + 1
                                ' The assigned player keeps this team's TeamID and stays on its
                                ' current players list. He is only marked inactive and also listed
                                ' on the affiliate, appended at the affiliate's new NumPlayers
                                ' slot.
                                TeamList.Item(thisTeam.AffilID).NumPlayers += 1
                                PlayerList.Item(thisTeam.GetDepthChart(b)).Inactive = True
                                TeamList.Item(thisTeam.AffilID).SetCurrentPlayers(thisTeam.GetDepthChart(b), TeamList.Item(thisTeam.AffilID).NumPlayers)
                                ' The player takes the first empty affiliate depth chart slot
                                ' within 1 to NumPlayers. Setting c to NumPlayers ends the loop
                                ' after that pass, so only one slot is filled. Recalls and
                                ' releases leave the zero slots this search finds.
                                For c = 1 To TeamList.Item(thisTeam.AffilID).NumPlayers
                                    If TeamList.Item(thisTeam.AffilID).GetDepthChart(c) = 0 Then
                                        TeamList.Item(thisTeam.AffilID).SetDepthChart(thisTeam.GetDepthChart(b), c)
                                        c = TeamList.Item(thisTeam.AffilID).NumPlayers
                                    End If
                                Next
                            End If
                        End If 'Can leave
                    End If
                Next b
            End If

            '-- If enough active players and is too few total
            If (thisTeam.NumPlayers - thisTeam.NumInactive - tRFA) < 12 And thisTeam.NumPlayers < 15 Then
                ' After recalls and assignments the need is worked out again from the updated
                ' counts. Only if the team still has fewer than 12 available players and fewer
                ' than 15 on the roster does the free-agent loop below sign the rest. Otherwise
                ' the zero sends league teams to the branch that only fills empty positions. Other
                ' tiers keep the need computed earlier.
                neededPlayers = 12 - thisTeam.NumPlayers + thisTeam.NumInactive + tRFA
            Else
                neededPlayers = 0
            End If
        End If

        ' One free agent is sought for each missing player. Each pass starts its search fresh, so
        ' a player signed in one pass counts in the position scan of the next.
        If neededPlayers > 0 Then
            bestPlayer = 0
            For q = 1 To neededPlayers
                bestVal = 0
                bestPlayer = 0
                bestSecVal = 0
                bestSecPlayer = 0
                needPos = 0
                numPos = 0
                ' needPos ends as the highest-numbered position with fewer than two active,
                ' uninjured players, because each later check overwrites it. With one point guard
                ' and no center it becomes 5. With two or more at every position it stays 0, and
                ' the searches then take the best player at any position.
                For b = 1 To thisTeam.NumPlayers
                    If PlayerList.Item(thisTeam.GetCurrentPlayers(b)).Position = 1 And PlayerList.Item(thisTeam.GetCurrentPlayers(b)).Inactive = False And PlayerList.Item(thisTeam.GetCurrentPlayers(b)).InjuryID = 0 Then
                        numPos = numPos + 1
                    End If
                Next b
                If numPos < 2 Then
                    needPos = 1
                End If
                numPos = 0
                For b = 1 To thisTeam.NumPlayers
                    If PlayerList.Item(thisTeam.GetCurrentPlayers(b)).Position = 2 And PlayerList.Item(thisTeam.GetCurrentPlayers(b)).Inactive = False And PlayerList.Item(thisTeam.GetCurrentPlayers(b)).InjuryID = 0 Then
                        numPos = numPos + 1
                    End If
                Next b
                If numPos < 2 Then
                    needPos = 2
                End If
                numPos = 0
                For b = 1 To thisTeam.NumPlayers
                    If PlayerList.Item(thisTeam.GetCurrentPlayers(b)).Position = 3 And PlayerList.Item(thisTeam.GetCurrentPlayers(b)).Inactive = False And PlayerList.Item(thisTeam.GetCurrentPlayers(b)).InjuryID = 0 Then
                        numPos = numPos + 1
                    End If
                Next b
                If numPos < 2 Then
                    needPos = 3
                End If
                numPos = 0
                For b = 1 To thisTeam.NumPlayers
                    If PlayerList.Item(thisTeam.GetCurrentPlayers(b)).Position = 4 And PlayerList.Item(thisTeam.GetCurrentPlayers(b)).Inactive = False And PlayerList.Item(thisTeam.GetCurrentPlayers(b)).InjuryID = 0 Then
                        numPos = numPos + 1
                    End If
                Next b
                If numPos < 2 Then
                    needPos = 4
                End If
                numPos = 0
                For b = 1 To thisTeam.NumPlayers
                    If PlayerList.Item(thisTeam.GetCurrentPlayers(b)).Position = 5 And PlayerList.Item(thisTeam.GetCurrentPlayers(b)).Inactive = False And PlayerList.Item(thisTeam.GetCurrentPlayers(b)).InjuryID = 0 Then
                        numPos = numPos + 1
                    End If
                Next b
                If numPos < 2 Then
                    needPos = 5
                End If

                ' League teams draw from true free agents (TeamID 0) and from players on teams 33
                ' to 64. Excluded are players on an injury timer, players whose rights are held,
                ' players in the next draft, and players with a Country other than 1 who have
                ' neither experience nor a draft round.
                If intTeam <= 32 Then
                    For b = 1 To PlayerList.Count
                        If (PlayerList.Item(b).TeamID = 0 Or (PlayerList.Item(b).TeamID >= 33 And PlayerList.Item(b).TeamID <= 64)) And PlayerList.Item(b).TimeInjured = 0 _
                                        And (PlayerList.Item(b).Country = 1 Or PlayerList.Item(b).GetExperience(1) > 0 Or PlayerList.Item(b).DraftRound > 0) And PlayerList.Item(b).RightsHeld = 0 Then
                            If PlayerList.Item(b).InNextDraft = False Then
                                ' A player listed at needPos competes on Credits for the main
                                ' pick. A player listed elsewhere whose depth flag covers needPos
                                ' competes for a backup pick. An injured candidate scores zero, so
                                ' he cannot beat an empty pick, which also starts at zero.
                                If needPos > 0 Then
                                    If PlayerList.Item(b).Position = needPos Then
                                        tempVal = PlayerList.Item(b).Credits
                                        If PlayerList.Item(b).InjuryID > 0 Then tempVal = 0
                                        If tempVal > bestVal Then
                                            bestVal = tempVal
                                            bestPlayer = PlayerList.Item(b).PlayerID
                                        End If
                                    Else
                                        tempVal = 0
                                        bestTwo = False
                                        If (needPos = 1 And PlayerList.Item(b).DepthPG = True) Then
                                            bestTwo = True
                                        ElseIf (needPos = 2 And PlayerList.Item(b).DepthSG = True) Then
                                            bestTwo = True
                                        ElseIf (needPos = 3 And PlayerList.Item(b).DepthSF = True) Then
                                            bestTwo = True
                                        ElseIf (needPos = 4 And PlayerList.Item(b).DepthPF = True) Then
                                            bestTwo = True
                                        ElseIf (needPos = 5 And PlayerList.Item(b).DepthC = True) Then
                                            bestTwo = True
                                        End If
                                        If bestTwo = True Then
                                            tempVal = PlayerList.Item(b).Credits
                                            If PlayerList.Item(b).InjuryID > 0 Then tempVal = 0
                                            If tempVal > bestSecVal Then
                                                bestSecVal = tempVal
                                                bestSecPlayer = PlayerList.Item(b).PlayerID
                                            End If
                                        End If
                                    End If
                                Else
                                    tempVal = PlayerList.Item(b).Credits
                                    If PlayerList.Item(b).InjuryID > 0 Then tempVal = 0
                                    If tempVal > bestVal Then
                                        bestVal = tempVal
                                        bestPlayer = PlayerList.Item(b).PlayerID
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' The backup candidate is used only when no player listed at needPos was
                    ' found; with no position needed, there is no backup to fall back on.
                    If bestPlayer = 0 And needPos > 0 And bestSecPlayer > 0 Then bestPlayer = bestSecPlayer
                ElseIf intTeam <= 64 Then
                    'For development league teams
                    For b = 1 To PlayerList.Count
                        ' Development league teams sign only free agents with Country 1, at most 8
                        ' in GetExperience(1), no held rights and no injury timer. There is no
                        ' backup search by depth flag here; a player at another position is
                        ' ignored when a position is needed.
                        If PlayerList.Item(b).TeamID = 0 And PlayerList.Item(b).TimeInjured = 0 And PlayerList.Item(b).Country = 1 And PlayerList.Item(b).GetExperience(1) <= 8 And PlayerList.Item(b).RightsHeld = 0 Then
                            If needPos > 0 Then
                                If PlayerList.Item(b).Position = needPos Then
                                    tempVal = PlayerList.Item(b).Credits
                                    If PlayerList.Item(b).InjuryID > 0 Then tempVal = 0
                                    If tempVal > bestVal Then
                                        bestVal = tempVal
                                        bestPlayer = PlayerList.Item(b).PlayerID
                                    End If
                                End If
                            Else 'anyone good
                                tempVal = PlayerList.Item(b).Credits
                                If PlayerList.Item(b).InjuryID > 0 Then tempVal = 0
                                If tempVal > bestVal Then
                                    bestVal = tempVal
                                    bestPlayer = PlayerList.Item(b).PlayerID
                                End If
                            End If
                        End If
                    Next
                    ' When nobody fits, a player is generated at needPos, or at a position from
                    ' RandomRange when none is needed. The last entry in PlayerList is then taken
                    ' as that new player.
                    If bestPlayer = 0 Then
                        If needPos = 0 Then needPos = RandomRange(1, 5)
                        rookieGen.FictionalDLPlayer(needPos)
                        bestPlayer = PlayerList.Count
                    End If
                ElseIf intTeam <= 136 Then
                    'For national teams
                    For b = 1 To PlayerList.Count
                        ' National teams consider free agents from their own country, plus Country
                        ' 1 players with 200 Credits or less. The first eligible player becomes
                        ' the default pick, so any eligible free agent guarantees a signing even
                        ' if every score stays zero, injured players included.
                        If PlayerList.Item(b).TeamID = 0 And PlayerList.Item(b).TimeInjured = 0 Then
                            If PlayerList.Item(b).Country = thisTeam.Country Or (PlayerList.Item(b).Country = 1 And PlayerList.Item(b).Credits <= 200) Then
                                If bestPlayer = 0 Then
                                    bestPlayer = PlayerList.Item(b).PlayerID
                                End If
                                ' Scoring: a player listed at needPos scores his full Credits. A
                                ' player whose depth flag covers needPos scores Int(Credits times
                                ' 0.9) plus 1. An injured player scores zero. Any player from the
                                ' team's own country has the score multiplied by 1.5 and
                                ' truncated. Players that match neither way score zero and can
                                ' only be chosen as the default pick.
                                If needPos > 0 Then
                                    If PlayerList.Item(b).Position = needPos Then
                                        tempVal = PlayerList.Item(b).Credits
                                        If PlayerList.Item(b).InjuryID > 0 Then
                                            tempVal = 0
                                        End If
                                        If PlayerList.Item(b).Country = thisTeam.Country Then tempVal = Int(tempVal * 1.5)
                                        If tempVal > bestVal Then
                                            bestVal = tempVal
                                            bestPlayer = PlayerList.Item(b).PlayerID
                                        End If
                                    ElseIf (needPos = 1 And PlayerList.Item(b).DepthPG = True) Then
                                        ' Worked example: 400 Credits gives Int(360) plus 1, which
                                        ' is 361. For a player from the team's own country that
                                        ' becomes Int(541.5), which is 541, beating a listed
                                        ' player from another country with 500.
                                        tempVal = CInt(Int(PlayerList.Item(b).Credits * 0.9) + 1)
                                        If PlayerList.Item(b).InjuryID > 0 Then
                                            tempVal = 0
                                        End If
                                        If PlayerList.Item(b).Country = thisTeam.Country Then tempVal = Int(tempVal * 1.5)
                                        If tempVal > bestVal Then
                                            bestVal = tempVal
                                            bestPlayer = PlayerList.Item(b).PlayerID
                                        End If
                                    ElseIf (needPos = 2 And PlayerList.Item(b).DepthSG = True) Then
                                        tempVal = CInt(Int(PlayerList.Item(b).Credits * 0.9) + 1)
                                        If PlayerList.Item(b).InjuryID > 0 Then
                                            tempVal = 0
                                        End If
                                        If PlayerList.Item(b).Country = thisTeam.Country Then tempVal = Int(tempVal * 1.5)
                                        If tempVal > bestVal Then
                                            bestVal = tempVal
                                            bestPlayer = PlayerList.Item(b).PlayerID
                                        End If
                                    ElseIf (needPos = 3 And PlayerList.Item(b).DepthSF = True) Then
                                        tempVal = CInt(Int(PlayerList.Item(b).Credits * 0.9) + 1)
                                        If PlayerList.Item(b).InjuryID > 0 Then
                                            tempVal = 0
                                        End If
                                        If PlayerList.Item(b).Country = thisTeam.Country Then tempVal = Int(tempVal * 1.5)
                                        If tempVal > bestVal Then
                                            bestVal = tempVal
                                            bestPlayer = PlayerList.Item(b).PlayerID
                                        End If
                                    ElseIf (needPos = 4 And PlayerList.Item(b).DepthPF = True) Then
                                        tempVal = CInt(Int(PlayerList.Item(b).Credits * 0.9) + 1)
                                        If PlayerList.Item(b).InjuryID > 0 Then
                                            tempVal = 0
                                        End If
                                        If PlayerList.Item(b).Country = thisTeam.Country Then tempVal = Int(tempVal * 1.5)
                                        If tempVal > bestVal Then
                                            bestVal = tempVal
                                            bestPlayer = PlayerList.Item(b).PlayerID
                                        End If
                                    ElseIf (needPos = 5 And PlayerList.Item(b).DepthC = True) Then
                                        tempVal = CInt(Int(PlayerList.Item(b).Credits * 0.9) + 1)
                                        If PlayerList.Item(b).InjuryID > 0 Then
                                            tempVal = 0
                                        End If
                                        If PlayerList.Item(b).Country = thisTeam.Country Then tempVal = Int(tempVal * 1.5)
                                        If tempVal > bestVal Then
                                            bestVal = tempVal
                                            bestPlayer = PlayerList.Item(b).PlayerID
                                        End If
                                    Else
                                        tempVal = 0
                                    End If
                                Else 'anyone good
                                    ' With no needed position every eligible player competes on
                                    ' Credits, under the same rules for injury and the team's own
                                    ' country.
                                    tempVal = PlayerList.Item(b).Credits
                                    If PlayerList.Item(b).InjuryID > 0 Then tempVal = 0
                                    If PlayerList.Item(b).Country = thisTeam.Country Then tempVal = Int(tempVal * 1.5)
                                    If tempVal > bestVal Then
                                        bestVal = tempVal
                                        bestPlayer = PlayerList.Item(b).PlayerID
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                '-- Add player to team
                If thisTeam.NumPlayers < 15 And bestPlayer > 0 Then
                    ' A signing needs fewer than 15 on the roster and a chosen player. A player
                    ' taken from a development league team is first removed from that team's
                    ' current players and depth chart, using the same shift down as for recalls.
                    ' This must happen before TeamID is overwritten, because the old TeamID is
                    ' what finds that team.
                    If PlayerList.Item(bestPlayer).TeamID >= 33 And PlayerList.Item(bestPlayer).TeamID <= 64 Then
                        TeamList.Item(PlayerList.Item(bestPlayer).TeamID).NumPlayers -= 1
                        For b = 1 To 15
                            If TeamList.Item(PlayerList.Item(bestPlayer).TeamID).GetCurrentPlayers(b) = bestPlayer Then
                                For c = b To 19
                                    TeamList.Item(PlayerList.Item(bestPlayer).TeamID).SetCurrentPlayers(TeamList.Item(PlayerList.Item(bestPlayer).TeamID).GetCurrentPlayers(c + 1), c)
                                Next c
                                ' Put zero in highest element
                                TeamList.Item(PlayerList.Item(bestPlayer).TeamID).SetCurrentPlayers(0, 20)
                            End If
                            If TeamList.Item(PlayerList.Item(bestPlayer).TeamID).GetDepthChart(b) = bestPlayer Then
                                TeamList.Item(PlayerList.Item(bestPlayer).TeamID).SetDepthChart(0, b)
                            End If
                        Next b
                    End If

                    ' Every signing here is a one-year deal. League teams pay the minimum for the
                    ' player's experience from GetLeagueMin, development league teams pay 35000
                    ' and national teams 50000. The player is then barred from trades for 30 days.
                    PlayerList.Item(bestPlayer).TeamID = intTeam
                    PlayerList.Item(bestPlayer).ContractYears = 1
                    PlayerList.Item(bestPlayer).ContractYearsLeft = 1
                    If intTeam <= 32 Then
                        intContractYear = League.GetLeagueMin(PlayerList.Item(bestPlayer).GetExperience(1))
                    ElseIf intTeam <= 64 Then
                        intContractYear = 35000
                    ElseIf intTeam <= 136 Then
                        intContractYear = 50000
                    End If

                    PlayerList.Item(bestPlayer).SetContractYear(intContractYear, 1)
                    PlayerList.Item(bestPlayer).ThirtyDayNoTrade = True
                    PlayerList.Item(bestPlayer).DaysLeftUntilTradeable = 30

                    ' Teams up to 64 are named by team name in the messages; national teams are
                    ' named by city.
                    If thisTeam.TeamID <= 64 Then
                        iAffil = thisTeam.GetTeamName
                    Else
                        iAffil = thisTeam.GetCityName
                    End If

                    thisTeam.NumPlayers += 1
                    ' NumPlayers is raised first, so the new player goes into the slot just past
                    ' the last filled one: a team of 13 becomes 14 and the player lands in slot
                    ' 14.
                    thisTeam.SetCurrentPlayers(bestPlayer, thisTeam.NumPlayers)

                    ' Salary rises by the new contract. CapStatus is recalculated against
                    ' League.SalaryCap for league teams and against a fixed 420000 for development
                    ' league teams, so a salary of 380000 plus 35000 leaves 5000. National teams
                    ' get no cap update.
                    thisTeam.TeamSalary += intContractYear
                    If intTeam <= 32 Then
                        thisTeam.CapStatus = League.SalaryCap - thisTeam.TeamSalary
                    ElseIf intTeam <= 64 Then
                        thisTeam.CapStatus = 420000 - thisTeam.TeamSalary
                    End If

                    ' c counts the attempts. The first 26 draws (c from 0 to 25) use a range
                    ' typical of the position: 1 to 25 for positions 1 and 2, 15 to 44 for 3, 30
                    ' to 54 for 4 and 40 to 54 for 5, since Int(n times Rnd()) gives 0 to n minus
                    ' 1. Draws 27 to 41 widen to 1 to 55, and any later draw to 1 to 99. The loop
                    ' ends only when JerseyCheck accepts the number for this team.
                    jerseyOk = False
                    c = 0
                    Do Until jerseyOk
                        If c <= 25 Then 'Try for a typical jersey first
                            If PlayerList.Item(bestPlayer).Position = 1 Then
                                newJersey = CInt(Int(25 * Rnd()) + 1)
                            ElseIf PlayerList.Item(bestPlayer).Position = 2 Then
                                newJersey = CInt(Int(25 * Rnd()) + 1)
                            ElseIf PlayerList.Item(bestPlayer).Position = 3 Then
                                newJersey = CInt(Int(30 * Rnd()) + 15)
                            ElseIf PlayerList.Item(bestPlayer).Position = 4 Then
                                newJersey = CInt(Int(25 * Rnd()) + 30)
                            ElseIf PlayerList.Item(bestPlayer).Position = 5 Then
                                newJersey = CInt(Int(15 * Rnd()) + 40)
                            End If
                        ElseIf c <= 40 Then 'allow random falloff
                            newJersey = CInt(Int(55 * Rnd()) + 1)
                        Else 'Give up and randomly choose!
                            newJersey = CInt(Int(99 * Rnd()) + 1)
                        End If
                        jerseyOk = JerseyCheck(intTeam, newJersey)
                        c += 1
                    Loop
                    PlayerList.Item(bestPlayer).JerseyNum = newJersey

                    coachTrans = New clsTransaction
                    strPlayer = ConvertPosition(PlayerList.Item(bestPlayer).Position) + " " + PlayerList.Item(bestPlayer).GetFirstName + " " + PlayerList.Item(bestPlayer).GetLastName

                    ' Signings follow the same split as recalls. TransactionList gets the text
                    ' with the player link, the database row gets wording that depends on the
                    ' tier, and the story gets plain text.
                    sTransaction = iAffil + " sign free agent <a playerID=" + CStr(PlayerList.Item(bestPlayer).PlayerID) + " class='player-link'>" + strPlayer + "</a>"
                    coachTrans.Season = League.SeasonID
                    coachTrans.GameDate = League.GameDate
                    coachTrans.TeamID = intTeam
                    coachTrans.SetAction(sTransaction)
                    TransactionList.Add(coachTrans)
                    coachTrans = Nothing

                    If thisTeam.TeamID <= 64 Then
                        sTran = "Signed by the " + thisTeam.GetTeamName + " as a free agent (" + ConvertDate(League.GameDate) + ")"
                    Else
                        sTran = "Signed by " + thisTeam.GetCityName + " as a free agent (" + ConvertDate(League.GameDate) + ")"
                    End If

                    iPar = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                    iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(bestPlayer).GetUniqueID()})
                    iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(bestPlayer).GetFirstName + " " + PlayerList.Item(bestPlayer).GetLastName})
                    iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                    iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                    iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Transaction", .value = sTran})
                    iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(intTeam).TeamID})

                    sInsert = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) " &
                                        "VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    g_gameDB.preparedInsert(sInsert, iPar, Nothing)

                    ' The story sentence is built from iAffil and strPlayer, which at this point
                    ' holds only the position and the name.
                    MakeTransactionStory(iAffil + " sign free agent " + strPlayer, thisTeam.TeamID, bestPlayer)
                End If
            Next q
        Else
            '-- Fill positions that have no active player
            If thisTeam.NumPlayers < 15 Then
                ' With no shortfall left, positions are checked from 5 down to 1. Only a position
                ' with no active player at all triggers a search, so at most five players are
                ' signed here. Injured players still count as present, unlike in the need scan
                ' above.
                For b = 5 To 1 Step -1
                    ' Checked again on every pass, because the pass before may have brought the
                    ' roster to 15.
                    If thisTeam.NumPlayers < 15 Then 'already added a player
                        bestPlayer = 0
                        bestVal = 0
                        needPos = 0
                        bestSecVal = 0
                        bestSecPlayer = 0
                        numPos = 0
                        For c = 1 To thisTeam.NumPlayers
                            If PlayerList.Item(thisTeam.GetCurrentPlayers(c)).Position = b And PlayerList.Item(thisTeam.GetCurrentPlayers(c)).Inactive = False Then
                                numPos = numPos + 1
                            End If
                        Next c
                        If numPos < 1 Then 'need a player at this position to play
                            needPos = b
                        End If
                        ' The league pool here differs from the shortfall search: held rights are
                        ' not checked, there is no draft-round clause, and a listed player's
                        ' Credits count even when he is injured. Backup candidates found through
                        ' depth flags still score zero when injured.
                        If intTeam <= 32 And needPos > 0 Then
                            For c = 1 To PlayerList.Count
                                If (PlayerList.Item(c).TeamID = 0 Or (PlayerList.Item(c).TeamID >= 33 And PlayerList.Item(c).TeamID <= 64)) And PlayerList.Item(c).TimeInjured = 0 _
                                                        And (PlayerList.Item(c).Country = 1 Or PlayerList.Item(c).GetExperience(1) > 0) And PlayerList.Item(c).InNextDraft = False Then
                                    If PlayerList.Item(c).Position = needPos Then
                                        tempVal = PlayerList.Item(c).Credits
                                        If tempVal > bestVal Then
                                            bestVal = tempVal
                                            bestPlayer = PlayerList.Item(c).PlayerID
                                        End If
                                    Else
                                        tempVal = 0
                                        bestTwo = False
                                        If (needPos = 1 And PlayerList.Item(c).DepthPG = True) Then
                                            bestTwo = True
                                        ElseIf (needPos = 2 And PlayerList.Item(c).DepthSG = True) Then
                                            bestTwo = True
                                        ElseIf (needPos = 3 And PlayerList.Item(c).DepthSF = True) Then
                                            bestTwo = True
                                        ElseIf (needPos = 4 And PlayerList.Item(c).DepthPF = True) Then
                                            bestTwo = True
                                        ElseIf (needPos = 5 And PlayerList.Item(c).DepthC = True) Then
                                            bestTwo = True
                                        End If

                                        If bestTwo = True Then
                                            tempVal = PlayerList.Item(c).Credits
                                            If PlayerList.Item(c).InjuryID > 0 Then
                                                tempVal = 0
                                            End If
                                            If tempVal > bestSecVal Then
                                                bestSecVal = tempVal
                                                bestSecPlayer = PlayerList.Item(c).PlayerID
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' As above, the backup fills in only when no player listed at needPos
                            ' was found.
                            If bestPlayer = 0 And needPos > 0 And bestSecPlayer > 0 Then bestPlayer = bestSecPlayer
                        ElseIf intTeam <= 64 And needPos > 0 Then 'dev league team
                            For c = 1 To PlayerList.Count
                                ' The development league pool here allows at most 6 in
                                ' GetExperience(1) and skips the held-rights check. Unlike the
                                ' shortfall search, it also looks for a backup through depth
                                ' flags.
                                If PlayerList.Item(c).TeamID = 0 And PlayerList.Item(c).TimeInjured = 0 And PlayerList.Item(c).Country = 1 And PlayerList.Item(c).GetExperience(1) <= 6 Then
                                    If PlayerList.Item(c).Position = needPos Then
                                        tempVal = PlayerList.Item(c).Credits
                                        If tempVal > bestVal Then
                                            bestVal = tempVal
                                            bestPlayer = PlayerList.Item(c).PlayerID
                                        End If
                                    Else
                                        tempVal = 0
                                        bestTwo = False
                                        If (needPos = 1 And PlayerList.Item(c).DepthPG = True) Then
                                            bestTwo = True
                                        ElseIf (needPos = 2 And PlayerList.Item(c).DepthSG = True) Then
                                            bestTwo = True
                                        ElseIf (needPos = 3 And PlayerList.Item(c).DepthSF = True) Then
                                            bestTwo = True
                                        ElseIf (needPos = 4 And PlayerList.Item(c).DepthPF = True) Then
                                            bestTwo = True
                                        ElseIf (needPos = 5 And PlayerList.Item(c).DepthC = True) Then
                                            bestTwo = True
                                        End If
                                        If bestTwo = True Then
                                            tempVal = PlayerList.Item(c).Credits
                                            If PlayerList.Item(c).InjuryID > 0 Then
                                                tempVal = 0
                                            End If
                                            If tempVal > bestSecVal Then
                                                bestSecVal = tempVal
                                                bestSecPlayer = PlayerList.Item(c).PlayerID
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            If bestPlayer = 0 And needPos > 0 And bestSecPlayer > 0 Then bestPlayer = bestSecPlayer
                        ElseIf intTeam <= 136 And needPos > 0 Then
                            'National team
                            For c = 1 To PlayerList.Count
                                ' The national pool here is any free agent with Country 1 or the
                                ' team's country. There is no Credits limit and no 1.5 weighting
                                ' for the team's own country, unlike the shortfall search.
                                If PlayerList.Item(c).TeamID = 0 And PlayerList.Item(c).TimeInjured = 0 Then
                                    If PlayerList.Item(c).Country = 1 Or PlayerList.Item(c).Country = thisTeam.Country Then
                                        If PlayerList.Item(c).Position = needPos Then
                                            tempVal = PlayerList.Item(c).Credits
                                            If tempVal > bestVal Then
                                                bestVal = tempVal
                                                bestPlayer = PlayerList.Item(c).PlayerID
                                            End If
                                        Else
                                            tempVal = 0
                                            bestTwo = False
                                            If (needPos = 1 And PlayerList.Item(c).DepthPG = True) Then
                                                bestTwo = True
                                            ElseIf (needPos = 2 And PlayerList.Item(c).DepthSG = True) Then
                                                bestTwo = True
                                            ElseIf (needPos = 3 And PlayerList.Item(c).DepthSF = True) Then
                                                bestTwo = True
                                            ElseIf (needPos = 4 And PlayerList.Item(c).DepthPF = True) Then
                                                bestTwo = True
                                            ElseIf (needPos = 5 And PlayerList.Item(c).DepthC = True) Then
                                                bestTwo = True
                                            End If
                                            If bestTwo = True Then
                                                tempVal = PlayerList.Item(c).Credits
                                                If PlayerList.Item(c).InjuryID > 0 Then
                                                    tempVal = 0
                                                End If
                                                If tempVal > bestSecVal Then
                                                    bestSecVal = tempVal
                                                    bestSecPlayer = PlayerList.Item(c).PlayerID
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            If bestPlayer = 0 And needPos > 0 And bestSecPlayer > 0 Then bestPlayer = bestSecPlayer
                        End If

                        ' The signing steps match the shortfall path: release from a development
                        ' league roster, a one-year contract by tier, the 30-day trade bar, the
                        ' salary and cap update, the jersey draw and the three records.
                        If bestPlayer > 0 Then
                            If PlayerList.Item(bestPlayer).TeamID >= 33 And PlayerList.Item(bestPlayer).TeamID <= 64 Then
                                TeamList.Item(PlayerList.Item(bestPlayer).TeamID).NumPlayers -= 1
                                For c = 1 To 15
                                    If TeamList.Item(PlayerList.Item(bestPlayer).TeamID).GetCurrentPlayers(c) = bestPlayer Then
                                        For y = c To 19
                                            TeamList.Item(PlayerList.Item(bestPlayer).TeamID).SetCurrentPlayers(TeamList.Item(PlayerList.Item(bestPlayer).TeamID).GetCurrentPlayers(y + 1), y)
                                        Next y
                                        ' Put zero in highest element
                                        TeamList.Item(PlayerList.Item(bestPlayer).TeamID).SetCurrentPlayers(0, 20)
                                    End If
                                    If TeamList.Item(PlayerList.Item(bestPlayer).TeamID).GetDepthChart(c) = bestPlayer Then
                                        TeamList.Item(PlayerList.Item(bestPlayer).TeamID).SetDepthChart(0, c)
                                    End If
                                Next c
                            End If

                            PlayerList.Item(bestPlayer).TeamID = intTeam
                            PlayerList.Item(bestPlayer).ContractYears = 1
                            PlayerList.Item(bestPlayer).ContractYearsLeft = 1
                            If intTeam <= 32 Then
                                intContractYear = League.GetLeagueMin(PlayerList.Item(bestPlayer).GetExperience(1))
                            ElseIf intTeam <= 64 Then
                                intContractYear = 35000
                            ElseIf intTeam <= 136 Then
                                intContractYear = 50000
                            End If

                            PlayerList.Item(bestPlayer).SetContractYear(intContractYear, 1)
                            PlayerList.Item(bestPlayer).ThirtyDayNoTrade = True
                            PlayerList.Item(bestPlayer).DaysLeftUntilTradeable = 30

                            If thisTeam.TeamID <= 64 Then
                                iAffil = thisTeam.GetTeamName
                            Else
                                iAffil = thisTeam.GetCityName
                            End If

                            thisTeam.NumPlayers += 1
                            thisTeam.SetCurrentPlayers(bestPlayer, thisTeam.NumPlayers)
                            thisTeam.TeamSalary += intContractYear
                            If intTeam <= 32 Then
                                thisTeam.CapStatus = League.SalaryCap - thisTeam.TeamSalary
                            ElseIf intTeam <= 64 Then
                                thisTeam.CapStatus = 420000 - thisTeam.TeamSalary
                            End If

                            jerseyOk = False
                            c = 0
                            Do Until jerseyOk
                                If c <= 25 Then 'Try for a typical jersey first
                                    If PlayerList.Item(bestPlayer).Position = 1 Then
                                        newJersey = CInt(Int(25 * Rnd()) + 1)
                                    ElseIf PlayerList.Item(bestPlayer).Position = 2 Then
                                        newJersey = CInt(Int(25 * Rnd()) + 1)
                                    ElseIf PlayerList.Item(bestPlayer).Position = 3 Then
                                        newJersey = CInt(Int(30 * Rnd()) + 15)
                                    ElseIf PlayerList.Item(bestPlayer).Position = 4 Then
                                        newJersey = CInt(Int(25 * Rnd()) + 30)
                                    ElseIf PlayerList.Item(bestPlayer).Position = 5 Then
                                        newJersey = CInt(Int(15 * Rnd()) + 40)
                                    End If
                                ElseIf c <= 40 Then 'allow random falloff
                                    newJersey = CInt(Int(55 * Rnd()) + 1)
                                Else 'Give up and randomly choose!
                                    newJersey = CInt(Int(99 * Rnd()) + 1)
                                End If
                                jerseyOk = JerseyCheck(intTeam, newJersey)
                                c += 1
                            Loop
                            PlayerList.Item(bestPlayer).JerseyNum = newJersey

                            coachTrans = New clsTransaction
                            strPlayer = ConvertPosition(PlayerList.Item(bestPlayer).Position) + " " + PlayerList.Item(bestPlayer).GetFirstName + " " + PlayerList.Item(bestPlayer).GetLastName

                            sTransaction = iAffil + " sign free agent <a playerID=" + CStr(PlayerList.Item(bestPlayer).PlayerID) + " class='player-link'>" + strPlayer + "</a>"
                            coachTrans.Season = League.SeasonID
                            coachTrans.GameDate = League.GameDate
                            coachTrans.TeamID = intTeam
                            coachTrans.SetAction(sTransaction)
                            TransactionList.Add(coachTrans)
                            coachTrans = Nothing

                            If thisTeam.TeamID <= 64 Then
                                sTran = "Signed by the " + thisTeam.GetTeamName + " as a free agent (" + ConvertDate(League.GameDate) + ")"
                            Else
                                sTran = "Signed by " + thisTeam.GetCityName + " as a free agent (" + ConvertDate(League.GameDate) + ")"
                            End If

                            iPar = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                            iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(bestPlayer).GetUniqueID()})
                            iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(bestPlayer).GetFirstName + " " + PlayerList.Item(bestPlayer).GetLastName})
                            iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                            iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                            iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Transaction", .value = sTran})
                            iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(intTeam).TeamID})

                            sInsert = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) " &
                                                "VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                            g_gameDB.preparedInsert(sInsert, iPar, Nothing)

                            MakeTransactionStory(iAffil + " sign free agent " + strPlayer, thisTeam.TeamID, bestPlayer)
                        End If
                    End If
                Next
            End If
        End If

        '------sign two way players----------
        If intTeam <= 32 Then
            ' Only league teams look for two-way players, and only when RandomRange(1, 100)
            ' returns 25 or less. Each of the two slots is filled only if it is empty and the
            ' affiliate has room under 15.
            If RandomRange(1, 100) <= 25 Then '25% chance to get two-way player
                For b = 1 To 2
                    If TeamList.Item(intTeam).GetTwoWayPlayers(b) = 0 And TeamList.Item(TeamList.Item(intTeam).AffilID).NumPlayers < 15 Then
                        bestPlayer = 0
                        ' Starting bestVal at 930 means only a candidate scoring above 930 can be
                        ' picked. Candidates must be free agents or development league players
                        ' with Country 1, at most 4 in GetExperience(1), no held rights, no injury
                        ' timer, and not in the next draft.
                        bestVal = 930
                        For c = 1 To PlayerList.Count
                            If (PlayerList.Item(c).TeamID = 0 Or (PlayerList.Item(c).TeamID >= 33 And PlayerList.Item(c).TeamID <= 64)) And PlayerList.Item(c).TimeInjured = 0 _
                                And PlayerList.Item(c).Country = 1 _
                                And PlayerList.Item(c).GetExperience(1) <= 4 And PlayerList.Item(c).RightsHeld = 0 And PlayerList.Item(c).InNextDraft = False Then
                                ' Candidates are ranked by CalcPOTCredits rather than by Credits,
                                ' unlike every other search in this routine.
                                tempVal = CalcPOTCredits(PlayerList.Item(c).PlayerID)
                                If tempVal > bestVal Then
                                    bestVal = tempVal
                                    bestPlayer = PlayerList.Item(c).PlayerID
                                End If
                            End If
                        Next c
                        ' If no candidate scored above 930 the slot stays empty; the other slot is
                        ' still tried on the next pass of b.
                        If bestPlayer > 0 Then
                            ' The player is removed from his development league team with the same
                            ' shift and depth chart clearing used elsewhere, before his TeamID
                            ' changes.
                            If PlayerList.Item(bestPlayer).TeamID >= 33 And PlayerList.Item(bestPlayer).TeamID <= 64 Then
                                TeamList.Item(PlayerList.Item(bestPlayer).TeamID).NumPlayers -= 1
                                For c = 1 To 15
                                    If TeamList.Item(PlayerList.Item(bestPlayer).TeamID).GetCurrentPlayers(c) = bestPlayer Then
                                        For y = c To 19
                                            TeamList.Item(PlayerList.Item(bestPlayer).TeamID).SetCurrentPlayers(TeamList.Item(PlayerList.Item(bestPlayer).TeamID).GetCurrentPlayers(y + 1), y)
                                        Next y
                                        ' Put zero in highest element
                                        TeamList.Item(PlayerList.Item(bestPlayer).TeamID).SetCurrentPlayers(0, 20)
                                    End If
                                    If TeamList.Item(PlayerList.Item(bestPlayer).TeamID).GetDepthChart(c) = bestPlayer Then
                                        TeamList.Item(PlayerList.Item(bestPlayer).TeamID).SetDepthChart(0, c)
                                    End If
                                Next c
                            End If

                            ' The salary scales 75000 by League.SalaryCap divided by TwoWayFactor,
                            ' then truncates to whole thousands. A ratio of 1.25 gives 93750, then
                            ' 93.75, then 93, then 93000. Anything under 1000 is raised to 1000.
                            intContractYear = CInt(Int(75000 * (League.SalaryCap / TwoWayFactor) / 1000) * 1000)
                            If intContractYear < 1000 Then intContractYear = 1000

                            ' The player joins this team by TeamID on a two-year deal that pays
                            ' the same amount each year and cannot be extended. This routine does
                            ' not add him to the team's own current players or to its NumPlayers.
                            PlayerList.Item(bestPlayer).TeamID = intTeam
                            PlayerList.Item(bestPlayer).ContractValue = intContractYear
                            PlayerList.Item(bestPlayer).ContractYears = 2
                            PlayerList.Item(bestPlayer).ContractYearsLeft = 2
                            PlayerList.Item(bestPlayer).SetContractYear(intContractYear, 1)
                            PlayerList.Item(bestPlayer).SetContractYear(intContractYear, 2)
                            PlayerList.Item(bestPlayer).ThirtyDayNoTrade = True
                            PlayerList.Item(bestPlayer).DaysLeftUntilTradeable = 30
                            PlayerList.Item(bestPlayer).CanBeExtended = False
                            PlayerList.Item(bestPlayer).Inactive = True 'Not eligible to play in DL
                            PlayerList.Item(bestPlayer).OnTwoWay = True
                            PlayerList.Item(bestPlayer).ServiceDays = 0 'No service days while on two way

                            iAffil = thisTeam.GetTeamName

                            jerseyOk = False
                            c = 0
                            Do Until jerseyOk
                                If c <= 25 Then 'Try for a typical jersey first
                                    If PlayerList.Item(bestPlayer).Position = 1 Then
                                        newJersey = CInt(Int(25 * Rnd()) + 1)
                                    ElseIf PlayerList.Item(bestPlayer).Position = 2 Then
                                        newJersey = CInt(Int(25 * Rnd()) + 1)
                                    ElseIf PlayerList.Item(bestPlayer).Position = 3 Then
                                        newJersey = CInt(Int(30 * Rnd()) + 15)
                                    ElseIf PlayerList.Item(bestPlayer).Position = 4 Then
                                        newJersey = CInt(Int(25 * Rnd()) + 30)
                                    ElseIf PlayerList.Item(bestPlayer).Position = 5 Then
                                        newJersey = CInt(Int(15 * Rnd()) + 40)
                                    End If
                                ElseIf c <= 40 Then 'allow random falloff
                                    newJersey = CInt(Int(55 * Rnd()) + 1)
                                Else 'Give up and randomly choose!
                                    newJersey = CInt(Int(99 * Rnd()) + 1)
                                End If
                                jerseyOk = JerseyCheck(intTeam, newJersey)
                                c += 1
                            Loop
                            PlayerList.Item(bestPlayer).JerseyNum = newJersey

                            'two way has arrived
                            TeamList.Item(intTeam).SetTwoWayPlayers(PlayerList.Item(bestPlayer).PlayerID, b)


                            ' The transaction, the database row and the story use the same pattern
                            ' as the other signings, filed under this team's id.
                            coachTrans = New clsTransaction
                            strPlayer = ConvertPosition(PlayerList.Item(bestPlayer).Position) + " " + PlayerList.Item(bestPlayer).GetFirstName + " " + PlayerList.Item(bestPlayer).GetLastName

                            sTransaction = iAffil + " sign two way free agent <a playerID=" + CStr(PlayerList.Item(bestPlayer).PlayerID) + " class='player-link'>" + strPlayer + "</a>"
                            coachTrans.Season = League.SeasonID
                            coachTrans.GameDate = League.GameDate
                            coachTrans.TeamID = intTeam
                            coachTrans.SetAction(sTransaction)
                            TransactionList.Add(coachTrans)
                            coachTrans = Nothing

                            sTran = "Signed by the " + thisTeam.GetTeamName + " as a two way free agent (" + ConvertDate(League.GameDate) + ")"

                            iPar = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                            iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(bestPlayer).GetUniqueID()})
                            iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(bestPlayer).GetFirstName + " " + PlayerList.Item(bestPlayer).GetLastName})
                            iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                            iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                            iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Transaction", .value = sTran})
                            iPar.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(intTeam).TeamID})

                            sInsert = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) " &
                                                "VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                            g_gameDB.preparedInsert(sInsert, iPar, Nothing)

                            MakeTransactionStory(iAffil + " sign free agent " + strPlayer, thisTeam.TeamID, bestPlayer)

                            '-- Make them part of the affiliate team
                            With TeamList.Item(thisTeam.AffilID)
                                ' On the affiliate the player is appended at the new NumPlayers
                                ' slot and placed in its first empty depth chart slot. Setting y
                                ' to NumPlayers ends that loop after one placement.
                                .NumPlayers += 1
                                .SetCurrentPlayers(PlayerList.Item(bestPlayer).PlayerID, .NumPlayers)
                                For y = 1 To .NumPlayers
                                    If .GetDepthChart(y) = 0 Then
                                        .SetDepthChart(PlayerList.Item(bestPlayer).PlayerID, y)
                                        y = .NumPlayers
                                    End If
                                Next
                                '-- Set auto minutes in case we sim this team
                                If League.LocalMode Then
                                    ' deadCoach.Initialize reruns setup for the affiliate only
                                    ' when the affiliate is not run by the loaded user. In local
                                    ' mode this is judged by the first coach id, and an affiliate
                                    ' with no coach is always refreshed; otherwise it is judged by
                                    ' GMID.
                                    If .GetCoachID(1) > 0 Then
                                        If .GetCoachID(1) <> UserLoaded Then deadCoach.Initialize(TeamList.Item(intTeam).AffilID, False)
                                    Else
                                        deadCoach.Initialize(TeamList.Item(intTeam).AffilID, False)
                                    End If
                                Else
                                    If .GMID <> UserLoaded Then deadCoach.Initialize(TeamList.Item(intTeam).AffilID, False)
                                End If
                            End With
                        End If
                    End If
                Next
            End If
        End If
        thisTeam = Nothing
        Exit Sub

    End Sub


End Class
