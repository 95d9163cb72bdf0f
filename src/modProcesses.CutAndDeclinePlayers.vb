' Removes players from teams and turns declined players into free agents, working directly on the
' shared PlayerList, TeamList, NonPlayerList, FAList, TransactionList and League state. CutPlayer
' releases a player from his club: it records the release in the in-memory transaction list and
' the Transactions table, pulls him out of every roster structure, books his remaining contract as
' cut salary according to League.FinanceModel, then wipes his contract and may re-sign him to the
' club's affiliate. DeclinePlayer clears him from both his club and its affiliate, moves his
' salary to a new first-year figure, then builds a clsFA record scoring each team's appeal plus
' his salary and length demands before adding it to FAList. AIFAOffers runs one of two offer
' routines chosen by the finance model and then refills every league team's PitchesLeft.
Imports ElectricUI.Au.DataAccess

Partial Module modProcesses

    ''' <summary>
    ''' Every team lookup in this method goes through th, the team held before the release; TeamID
    ''' is zeroed partway through, so reading .TeamID later would no longer find the old club.
    ''' </summary>
    Private Sub CutPlayer(ByVal iPID As Integer)
        '========================================================================================
        Dim sPlayerName As String
        Dim oTransaction As New clsTransaction
        Dim i, j, k As Integer
        Dim th As Integer
        Dim m_str As String
        Dim paramList As New List(Of insertParameterSQLite)
        With PlayerList.Item(iPID)
            th = .TeamID

            sPlayerName = ""
            ' Position 1 to 5 adds a prefix to the display name; any other value leaves
            ' sPlayerName empty, so the log text then has only the team name and "release".
            If .Position = 1 Then
                sPlayerName = "PG " & .GetFirstName & " " & .GetLastName
            ElseIf .Position = 2 Then
                sPlayerName = "SG " & .GetFirstName & " " & .GetLastName
            ElseIf .Position = 3 Then
                sPlayerName = "SF " & .GetFirstName & " " & .GetLastName
            ElseIf .Position = 4 Then
                sPlayerName = "PF " & .GetFirstName & " " & .GetLastName
            ElseIf .Position = 5 Then
                sPlayerName = "C " & .GetFirstName & " " & .GetLastName
            End If

            ' sTransaction carries an HTML anchor keyed on PlayerID for the in-game log, while
            ' sPlayerName is overwritten with a plain-text form of the same sentence.
            sTransaction = TeamList.Item(th).GetTeamName & " release <a playerID=" & .PlayerID & " class='player-link'>" & sPlayerName & "</a>"
            sPlayerName = TeamList.Item(th).GetTeamName & " release " & sPlayerName

            oTransaction.GameDate = League.GameDate
            oTransaction.TeamID = League.TeamLoaded
            oTransaction.Season = League.SeasonID
            oTransaction.SetAction(sTransaction)
            ' The list keeps its own reference to the object, so clearing the local variable on
            ' the next line leaves the logged entry in place.
            TransactionList.Add(oTransaction)
            oTransaction = Nothing

            paramList = New List(Of insertParameterSQLite)
            ' The database row is keyed on GetUniqueID, while the depth chart, roster and log link
            ' below all match on PlayerID.
            paramList.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(iPID).GetUniqueID})
            paramList.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(iPID).GetFirstName & " " & PlayerList.Item(iPID).GetLastName})
            paramList.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
            paramList.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
            paramList.Add(New insertParameterSQLite With {.name = "@Transaction", .value = "Released by the " & TeamList.Item(th).GetTeamName & " (" & ConvertDate(League.GameDate) & ")"})
            paramList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = th})
            m_str = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
            g_gameDB.preparedInsert(m_str, paramList, Nothing)

            ' Depth-chart slots 1 to 15 are zeroed rather than shifted, so a gap stays where the
            ' player was.
            For i = 1 To 15
                If TeamList.Item(th).GetDepthChart(i) = .PlayerID Then
                    TeamList.Item(th).SetDepthChart(0, i)
                End If
            Next i

            ' Roster slots 1 to 20 are kept packed: with the player in slot 3, slots 4 to 20 move
            ' into 3 to 19 and slot 20 becomes 0. Setting i to 20 ends the loop after the first
            ' match, so only one copy is removed.
            For i = 1 To 20
                If TeamList.Item(th).GetCurrentPlayers(i) = .PlayerID Then
                    For k = i To 19
                        TeamList.Item(th).SetCurrentPlayers(TeamList.Item(th).GetCurrentPlayers(k + 1), k)
                    Next k
                    TeamList.Item(th).SetCurrentPlayers(0, 20)
                    i = 20
                End If
            Next i

            ' Two-way players are not counted in NumPlayers or NumInactive, so only regular
            ' players lower those counters.
            If .OnTwoWay = False Then
                TeamList.Item(th).NumPlayers = TeamList.Item(th).NumPlayers - 1
                If .Inactive = True Then
                    TeamList.Item(th).NumInactive = TeamList.Item(th).NumInactive - 1
                End If
            End If

            ' Walks all seven contract years and moves each one into the team's cut-salary books,
            ' then zeroes the player's year and option type.
            For i = 1 To 7
                If League.FinanceModel = 0 Then
                    ' Under finance model 0 every year, including the current one, is added to
                    ' both the total and the per-year cut salary unless its option type is 2 or
                    ' the player is on a two-way deal.
                    If .GetOptionType(i) <> 2 And .OnTwoWay = False Then
                        TeamList.Item(th).TotalCutSalary = TeamList.Item(th).TotalCutSalary + .GetContractYear(i)
                        TeamList.Item(th).SetCutSalary(TeamList.Item(th).GetCutSalary(i) + .GetContractYear(i), i)
                    End If
                    .SetContractYear(0, i)
                    .SetOptionType(0, i)
                ElseIf League.FinanceModel = 1 Then
                    If .OnTwoWay = False Then
                        ' Under finance model 1 future years count only half, truncated by Int, so
                        ' a 1,500,001 year adds 750,000 to cut salary.
                        If i > 1 Then
                            'go through all salary
                            If .GetOptionType(i) <> 2 Then
                                TeamList.Item(th).TotalCutSalary = TeamList.Item(th).TotalCutSalary + Int(.GetContractYear(i) / 2)
                                TeamList.Item(th).SetCutSalary(TeamList.Item(th).GetCutSalary(i) + Int(.GetContractYear(i) / 2), i)
                            End If
                        Else
                            'remove this year from salary
                            TeamList.Item(th).TeamSalary = TeamList.Item(th).TeamSalary - .GetContractYear(1)
                            ' The current year comes straight off TeamSalary and CapStatus is
                            ' recomputed from the league cap, so the freed space is usable at once
                            ' instead of being carried as cut salary.
                            TeamList.Item(th).CapStatus = League.SalaryCap - TeamList.Item(th).TeamSalary
                        End If
                    End If
                    .SetContractYear(0, i)
                    .SetOptionType(0, i)
                End If
            Next i
            .ContractPitch = 0

            ' Clears the player from all 5 by 26 substitution-matrix cells, leaving each freed
            ' cell as 0.
            For i = 1 To 5
                For j = 1 To 26
                    If TeamList.Item(th).GetSubMatrix(i, j) = .PlayerID Then
                        TeamList.Item(th).SetSubMatrix(0, i, j)
                    End If
                Next j
            Next i

            ' Contract fields are reset before the affiliate check below, which may set them
            ' again.
            .TeamID = 0
            .ContractValue = 0
            .ContractYears = 0
            .ContractYearsLeft = 0

            ' Two-way slot 1 is refilled from slot 2 so that any remaining two-way player always
            ' sits in the first slot.
            If .OnTwoWay = True Then
                If TeamList.Item(th).GetTwoWayPlayers(1) = .PlayerID Then
                    TeamList.Item(th).SetTwoWayPlayers(TeamList.Item(th).GetTwoWayPlayers(2), 1)
                    TeamList.Item(th).SetTwoWayPlayers(0, 2)
                ElseIf TeamList.Item(th).GetTwoWayPlayers(2) = .PlayerID Then
                    TeamList.Item(th).SetTwoWayPlayers(0, 2)
                End If
            End If
            .OnTwoWay = False
            .ServiceDays = 0
            ' Only for teams numbered 32 or lower is the affiliate's roster checked. If the player
            ' is listed there he is reassigned to the affiliate on a one-year 35,000 deal instead
            ' of staying teamless.
            If th <= 32 Then
                For i = 1 To 20
                    If TeamList.Item(TeamList.Item(th).AffilID).GetCurrentPlayers(i) = .PlayerID Then
                        .TeamID = TeamList.Item(th).AffilID
                        .ContractValue = 35000
                        .ContractYears = 1
                        .ContractYearsLeft = 1
                        .SetContractYear(35000, 1)
                    End If
                Next i
            End If
            .Inactive = False
            .Exception = False
            .BirdYears = 0
            .RookieOptionAvailable = False
            ' LastTeamID keeps the releasing club after TeamID has been cleared or moved to the
            ' affiliate.
            .LastTeamID = th
        End With
    End Sub

    ''' <summary>
    ''' Expects the player to be on a team: .TeamID and that team's AffilID are used as indexes
    ''' throughout the removal steps.
    ''' </summary>
    Private Sub DeclinePlayer(ByVal iPID As Integer)
        '========================================================================================
        Dim oFreeAgent As New clsFA
        Dim i, j, k As Integer
        Dim maxteams As Integer

        ' maxteams is the upper bound of the team loop below; when foreign teams are ignored it
        ' equals NumTeams, so that loop never reaches the jump to 65.
        If League.IgnoreForeign = False Then
            maxteams = 136
        Else
            maxteams = League.NumTeams
        End If

        With PlayerList.Item(iPID)
            'clear from current depth chart
            For i = 1 To 15
                ' The depth chart is cleared on both the club and its affiliate, because the
                ' player may be listed on either.
                If TeamList.Item(.TeamID).GetDepthChart(i) = .PlayerID Then
                    TeamList.Item(.TeamID).SetDepthChart(0, i)
                End If
                If TeamList.Item(TeamList.Item(.TeamID).AffilID).GetDepthChart(i) = .PlayerID Then
                    TeamList.Item(TeamList.Item(.TeamID).AffilID).SetDepthChart(0, i)
                End If
            Next i

            'clear from current player list

            For i = 1 To 20
                ' Only a match on the club's roster lowers NumPlayers, NumInactive follows only if
                ' he was inactive, and the slots are packed in the same way as in CutPlayer.
                If TeamList.Item(.TeamID).GetCurrentPlayers(i) = .PlayerID Then
                    TeamList.Item(.TeamID).NumPlayers = TeamList.Item(.TeamID).NumPlayers - 1
                    If .Inactive = True Then
                        TeamList.Item(.TeamID).NumInactive = TeamList.Item(.TeamID).NumInactive - 1
                    End If
                    For k = i To 19
                        TeamList.Item(.TeamID).SetCurrentPlayers(TeamList.Item(.TeamID).GetCurrentPlayers(k + 1), k)
                    Next k
                    TeamList.Item(.TeamID).SetCurrentPlayers(0, 20)
                    i = 20
                End If
            Next i

            For i = 1 To 20
                ' The affiliate roster gets the same packing, but only its NumPlayers changes; its
                ' NumInactive is left alone.
                If TeamList.Item(TeamList.Item(.TeamID).AffilID).GetCurrentPlayers(i) = .PlayerID Then
                    TeamList.Item(TeamList.Item(.TeamID).AffilID).NumPlayers = TeamList.Item(TeamList.Item(.TeamID).AffilID).NumPlayers - 1
                    For k = i To 19
                        TeamList.Item(TeamList.Item(.TeamID).AffilID).SetCurrentPlayers(TeamList.Item(TeamList.Item(.TeamID).AffilID).GetCurrentPlayers(k + 1), k)
                    Next k
                    TeamList.Item(TeamList.Item(.TeamID).AffilID).SetCurrentPlayers(0, 20)
                    i = 20
                End If
            Next i

            'clear from submatrix
            For i = 1 To 5
                For j = 1 To 26
                    If TeamList.Item(.TeamID).GetSubMatrix(i, j) = .PlayerID Then
                        TeamList.Item(.TeamID).SetSubMatrix(0, i, j)
                    End If
                    If TeamList.Item(TeamList.Item(.TeamID).AffilID).GetSubMatrix(i, j) = .PlayerID Then
                        TeamList.Item(TeamList.Item(.TeamID).AffilID).SetSubMatrix(0, i, j)
                    End If

                Next j
            Next i

            ' Old first-year salary comes off the club here and the new figure set below is added
            ' back to LastTeamID. Under model 0, a 1,000,000 year with BirdYears 2 becomes
            ' 1,300,000, so the club's salary rises by 300,000 overall. Under model 1 the year is
            ' set to 0, so the salary is simply removed.
            TeamList.Item(.TeamID).TeamSalary = TeamList.Item(.TeamID).TeamSalary - .GetContractYear(1)
            .LastTeamID = .TeamID
            .TeamID = 0
            .CanBeExtended = False
            If League.FinanceModel = 0 Then
                If .BirdYears >= 3 Then
                    ' The 2.5 multiplier needs all three conditions together; any other player
                    ' with BirdYears of 3 or more gets 1.5, 2 gets 1.3 and less gets 1.2. Int
                    ' truncates the result and the option type is cleared.
                    If .BirdYears = 4 And .RookieOptionTaken = True And .GetExperience(1) = 4 Then
                        .SetContractYear(Int(.GetContractYear(1) * 2.5), 1)
                        .SetOptionType(0, 1)
                    Else
                        .SetContractYear(Int(.GetContractYear(1) * 1.5), 1)
                        .SetOptionType(0, 1)
                    End If
                ElseIf .BirdYears = 2 Then
                    .SetContractYear(Int(.GetContractYear(1) * 1.3), 1)
                    .SetOptionType(0, 1)
                Else
                    .SetContractYear(Int(.GetContractYear(1) * 1.2), 1)
                    .SetOptionType(0, 1)
                End If
            Else
                .SetContractYear(0, 1)
                .SetOptionType(0, 1)
            End If

            TeamList.Item(.LastTeamID).TeamSalary = TeamList.Item(.LastTeamID).TeamSalary + .GetContractYear(1)
            ' Each offer field in the new record starts at zero, and the loop below fills a
            ' willingness score for each team it visits.
            oFreeAgent = New clsFA
            oFreeAgent.PlayerID = .PlayerID
            oFreeAgent.BestOffer = 0

            For j = 1 To maxteams
                ' The For counter is moved by hand: on reaching NumTeams + 1 it jumps to 65, so
                ' teams from NumTeams + 1 to 64 never get a score or cleared offers.
                If j = League.NumTeams + 1 Then  'if last US team
                    j = 65
                End If
                i = 0
                oFreeAgent.SetAvgSalary(0, j)
                oFreeAgent.SetSalaryYears(0, j)
                oFreeAgent.SetTotalSalary(0, j)
                ' k runs over seven offer years here and is then reused below as a random roll
                ' from 1 to 100.
                For k = 1 To 7
                    oFreeAgent.SetSalaryOffer(0, j, k)
                    oFreeAgent.SetOptionOffer(0, j, k)
                Next k
                oFreeAgent.SetException(False, j)

                'get team personalities into preference
                k = Int(Rnd() * 100) + 1

                ' Start of the score from the GM's Personality: on a roll of 5 or less (a 5%
                ' chance) the top band gets 2 and the bottom band gets -2. A Personality below 1
                ' matches no branch and leaves the score at 0.
                If NonPlayerList.Item(TeamList.Item(j).GMID).Personality >= 9 Then  'wild card
                    If k <= 5 Then
                        i = 2
                    Else
                        i = 1
                    End If
                ElseIf NonPlayerList.Item(TeamList.Item(j).GMID).Personality >= 7 Then  'active
                    i = 1
                ElseIf NonPlayerList.Item(TeamList.Item(j).GMID).Personality >= 4 Then  'conserviative
                    i = 0
                ElseIf NonPlayerList.Item(TeamList.Item(j).GMID).Personality >= 2 Then  'risk aversive
                    i = -1
                ElseIf NonPlayerList.Item(TeamList.Item(j).GMID).Personality = 1 Then  'cowardly
                    If k <= 5 Then
                        i = -2
                    Else
                        i = -1
                    End If
                End If


                'loyalty
                If .LastTeamID = j Then
                    ' For his last team, Loyalty of 60 or more adds 1 or 2, and Greed is met
                    ' either by Bird rights (BirdYears 3 or more) or by cap room above a share of
                    ' the league max for his experience.
                    If .Loyalty >= 80 Then
                        i = i + 2
                    ElseIf .Loyalty >= 60 Then
                        i = i + 1
                    End If

                    If .Greed >= 80 Then
                        If .BirdYears >= 3 Then
                            i = i + 3
                        ElseIf TeamList.Item(j).CapStatus >= League.GetLeagueMax(.GetExperience(1)) * 0.9 Then
                            i = i + 3
                        Else
                            i = i - 3
                        End If
                    ElseIf .Greed >= 60 Then
                        If .BirdYears >= 3 Then
                            i = i + 2
                        ElseIf TeamList.Item(j).CapStatus >= League.GetLeagueMax(.GetExperience(1)) * 0.8 Then
                            i = i + 2
                        Else
                            i = i - 2
                        End If
                    ElseIf .Greed >= 40 Then
                        If .BirdYears >= 3 Then
                            i = i + 1
                        ElseIf TeamList.Item(j).CapStatus >= League.GetLeagueMax(.GetExperience(1)) * 0.7 Then
                            i = i + 1
                        Else
                            i = i - 1
                        End If
                    Else  ' < 40
                        i = i + 1
                    End If

                    ' A low Attitude sets -10 here, and the later additions can add at most 4, so
                    ' the clamp below turns this case into a score of 0.
                    If .AttitudeC < 10 Or .AttitudeT < 10 Or .AttitudeO < 10 Then
                        i = -10
                    End If
                Else  'for new teams
                    'salary
                    If .Greed >= 80 Then
                        If TeamList.Item(j).CapStatus >= League.GetLeagueMax(.GetExperience(1)) * 0.9 Then
                            i = i + 3
                        ElseIf TeamList.Item(j).UsedMidException = False Then
                            i = i + 2
                        Else
                            i = i - 2
                        End If
                    ElseIf .Greed >= 60 Then
                        If TeamList.Item(j).CapStatus >= League.GetLeagueMax(.GetExperience(1)) * 0.8 Or TeamList.Item(j).UsedMidException = False Then
                            i = i + 2
                        Else
                            i = i - 2
                        End If
                    ElseIf .Greed >= 40 Then
                        If TeamList.Item(j).CapStatus >= League.GetLeagueMax(.GetExperience(1)) * 0.7 Or TeamList.Item(j).UsedMidException = False Then
                            i = i + 1
                        Else
                            i = i - 1
                        End If
                    ElseIf .Greed >= 20 Then
                        If TeamList.Item(j).CapStatus >= League.GetLeagueMax(.GetExperience(1)) * 0.6 Or TeamList.Item(j).UsedMidException = False Or TeamList.Item(j).UsedLowException = False Then
                            i = i + 1
                        Else
                            i = i - 1
                        End If
                    Else  ' < 20
                        i = i + 1
                    End If
                End If

                ' Team WinPct is set against the player's PlayForWinner. For example,
                ' PlayForWinner 85 and WinPct 550 add 1, while PlayForWinner below 20 always adds
                ' 1.
                If .PlayForWinner >= 80 Then
                    If TeamList.Item(j).WinPct >= 600 Then
                        i = i + 2
                    ElseIf TeamList.Item(j).WinPct >= 500 Then
                        i = i + 1
                    ElseIf TeamList.Item(j).WinPct >= 400 Then
                        i = i - 1
                    ElseIf TeamList.Item(j).WinPct < 400 Then
                        i = i - 2
                    End If
                ElseIf .PlayForWinner >= 60 Then
                    If TeamList.Item(j).WinPct >= 600 Then
                        i = i + 1
                    ElseIf TeamList.Item(j).WinPct >= 500 Then
                        i = i + 0
                    ElseIf TeamList.Item(j).WinPct >= 400 Then
                        i = i - 0
                    ElseIf TeamList.Item(j).WinPct < 400 Then
                        i = i - 1
                    End If
                ElseIf .PlayForWinner >= 40 Then
                    If TeamList.Item(j).WinPct >= 600 Then
                        i = i + 1
                    ElseIf TeamList.Item(j).WinPct >= 500 Then
                        i = i + 0
                    ElseIf TeamList.Item(j).WinPct >= 400 Then
                        i = i - 0
                    ElseIf TeamList.Item(j).WinPct < 300 Then
                        i = i - 1
                    End If
                ElseIf .PlayForWinner >= 20 Then
                    If TeamList.Item(j).WinPct >= 600 Then
                        i = i + 1
                    ElseIf TeamList.Item(j).WinPct < 200 Then
                        i = i - 1
                    End If
                Else  ' < 20
                    i = i + 1
                End If

                'playing time
                If .PlayingTime >= 80 Then
                    If .Credits >= TeamList.Item(j).GetDepthChart(.Position) Then
                        i = i + 2
                    Else
                        i = i - 2
                    End If
                ElseIf .PlayingTime >= 60 Then
                    If .Credits >= TeamList.Item(j).GetDepthChart(.Position) Then
                        i = i + 1
                    Else
                        i = i - 1
                    End If
                ElseIf .PlayingTime >= 40 Then
                    If .Credits >= TeamList.Item(j).GetDepthChart(.Position) Then
                        i = i + 1
                    End If
                Else  ' < 40
                    i = i + 1
                End If

                ' Scores below zero are floored here, before the country rules, so the -10 set
                ' below for ineligible teams is the only way a stored score can be negative.
                If i < 0 Then
                    i = 0
                End If

                'foreign player?
                If j <= 32 Then
                    ' For teams numbered 32 or lower, a player whose Country is above 1 with no
                    ' experience and no draft round is ruled out.
                    If .Country > 1 And .GetExperience(1) = 0 And .DraftRound = 0 Then
                        i = -10
                    End If
                Else  'is foreign team
                    ' A foreign team rules out players from a third country, and a Country 1
                    ' player's score is halved by Int, so 5 becomes 2.
                    If .Country <> 1 And .Country <> TeamList.Item(j).Country Then
                        i = -10
                    ElseIf .Country = 1 Then
                        'chance to play in foreign country
                        i = Int(i / 2)
                    End If
                End If
                oFreeAgent.SetWillPlayFor(i, j)

            Next j
            'determine what he thinks he is worth and how long he will sign
            'based on when he wasn't re-signed (experience, credits)
            If .Credits >= 2250 Then 'cba  min base
                ' Salary demand comes from Credits bands: the top three ask for a fixed share of
                ' the league max, rounded down to a multiple of 100. Middle bands multiply Credits
                ' by a rate that rises with Greed, so Credits 1300 with Greed 70 gives 9,750,000.
                oFreeAgent.SalaryDemand = League.GetLeagueMax(.GetExperience(1))
            ElseIf .Credits >= 1950 Then ' bird
                oFreeAgent.SalaryDemand = Int(League.GetLeagueMax(.GetExperience(1)) * 0.95 / 100) * 100
            ElseIf .Credits >= 1770 Then 'early bird
                oFreeAgent.SalaryDemand = Int(League.GetLeagueMax(.GetExperience(1)) * 0.9 / 100) * 100
            ElseIf .Credits >= 1600 Then 'all star  'all-allstar
                If .Greed >= 80 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 8500)
                ElseIf .Greed >= 60 And .Greed < 80 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 8000)
                ElseIf .Greed >= 40 And .Greed < 60 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 7500)
                ElseIf .Greed >= 20 And .Greed < 40 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 7000)
                ElseIf .Greed < 20 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 6500)
                End If
            ElseIf .Credits >= 1250 Then  'Sixth-Man
                If .Greed >= 80 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 8000)
                ElseIf .Greed >= 60 And .Greed < 80 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 7500)
                ElseIf .Greed >= 40 And .Greed < 60 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 7000)
                ElseIf .Greed >= 20 And .Greed < 40 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 6500)
                ElseIf .Greed < 20 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 6000)
                End If
            ElseIf .Credits >= 1085 Then 'three-point contest
                If .Greed >= 80 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 7500)
                ElseIf .Greed >= 60 And .Greed < 80 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 7000)
                ElseIf .Greed >= 40 And .Greed < 60 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 6500)
                ElseIf .Greed >= 20 And .Greed < 40 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 6000)
                ElseIf .Greed < 20 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 5500)
                End If
            ElseIf .Credits >= 630 Then 'all-rookie
                If .Greed >= 80 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 6000)
                ElseIf .Greed >= 60 And .Greed < 80 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 5500)
                ElseIf .Greed >= 40 And .Greed < 60 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 5000)
                ElseIf .Greed >= 20 And .Greed < 40 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 4500)
                ElseIf .Greed < 20 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 4000)
                End If
            ElseIf .Credits >= 370 Then 'spot-up
                If .Greed >= 80 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 3000)
                ElseIf .Greed >= 60 And .Greed < 80 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 2750)
                ElseIf .Greed >= 40 And .Greed < 60 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 2500)
                ElseIf .Greed >= 20 And .Greed < 40 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 2250)
                ElseIf .Greed < 20 Then
                    oFreeAgent.SalaryDemand = Int(.Credits * 2000)
                End If
            Else  'acb
                ' Below 370 Credits the demand is 110% of the league minimum for his experience,
                ' rounded down to a multiple of 100.
                oFreeAgent.SalaryDemand = Int(League.GetLeagueMin(.GetExperience(1)) * 1.1 / 100) * 100
            End If

            ' Demands are scaled by the ratio of the current cap to SalaryFactor and then clamped
            ' to the league min and max for his experience, so a clamped value is always returned.
            oFreeAgent.SalaryDemand = Int(oFreeAgent.SalaryDemand * (League.SalaryCap / SalaryFactor))

            If oFreeAgent.SalaryDemand > League.GetLeagueMax(.GetExperience(1)) Then
                oFreeAgent.SalaryDemand = League.GetLeagueMax(.GetExperience(1))
            ElseIf oFreeAgent.SalaryDemand < League.GetLeagueMin(.GetExperience(1)) Then
                oFreeAgent.SalaryDemand = League.GetLeagueMin(.GetExperience(1))
            End If

            ' Contract length asked is 36 minus Age, capped by Credits band (5, 4, 3 or 2 years)
            ' and never below 1. For example, Age 33 with Credits 1700 gives 3, and Age 38 gives
            ' 1.
            If .Credits >= 2140 Then
                oFreeAgent.YearsDemand = 36 - .Age
                If oFreeAgent.YearsDemand > 5 Then
                    oFreeAgent.YearsDemand = 5
                ElseIf oFreeAgent.YearsDemand < 1 Then
                    oFreeAgent.YearsDemand = 1
                End If
            ElseIf .Credits >= 1600 Then
                oFreeAgent.YearsDemand = 36 - .Age
                If oFreeAgent.YearsDemand > 5 Then
                    oFreeAgent.YearsDemand = 5
                ElseIf oFreeAgent.YearsDemand < 1 Then
                    oFreeAgent.YearsDemand = 1
                End If
            ElseIf .Credits >= 1250 Then
                oFreeAgent.YearsDemand = 36 - .Age
                If oFreeAgent.YearsDemand > 4 Then
                    oFreeAgent.YearsDemand = 4
                ElseIf oFreeAgent.YearsDemand < 1 Then
                    oFreeAgent.YearsDemand = 1
                End If
            ElseIf .Credits >= 930 Then
                oFreeAgent.YearsDemand = 36 - .Age
                If oFreeAgent.YearsDemand > 3 Then
                    oFreeAgent.YearsDemand = 3
                ElseIf oFreeAgent.YearsDemand < 1 Then
                    oFreeAgent.YearsDemand = 1
                End If
            ElseIf .Credits >= 630 Then
                oFreeAgent.YearsDemand = 36 - .Age
                If oFreeAgent.YearsDemand > 2 Then
                    oFreeAgent.YearsDemand = 2
                ElseIf oFreeAgent.YearsDemand < 1 Then
                    oFreeAgent.YearsDemand = 1
                End If
            Else
                oFreeAgent.YearsDemand = 36 - .Age
                If oFreeAgent.YearsDemand > 2 Then
                    oFreeAgent.YearsDemand = 2
                ElseIf oFreeAgent.YearsDemand < 1 Then
                    oFreeAgent.YearsDemand = 1
                End If
            End If

            ' The record enters the free-agent pool only after all demands are set; the player
            ' already has TeamID 0 at this point.
            FAList.Add(oFreeAgent)
        End With

    End Sub

    ''' <summary>
    ''' bLoaded is passed unchanged to whichever offer routine the finance model selects.
    ''' </summary>
    Public Sub AIFAOffers(ByVal bLoaded As Boolean)

        If League.FinanceModel = 0 Then
            AIFAOffers_fullsalary(bLoaded)
        Else
            AIFAOffers_limitedsalary(bLoaded)
        End If

        ' PitchesLeft is reset to 5 only after the offer routine runs, and only for teams 1 to
        ' NumTeams, so offers made in this pass see the counts left over from before.
        Dim i As Integer
        For i = 1 To League.NumTeams
            TeamList.Item(i).PitchesLeft = 5
        Next i
    End Sub

End Module
