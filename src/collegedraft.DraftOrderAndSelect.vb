' Builds the two-round college draft order, rescores undrafted players for the team on the clock,
' and records each pick. SetDraftOrder fills intOrder, which maps an overall pick number to the
' index of the team that owns it. It also keeps each team's round-one slot in iOrigTeamPicks, then
' re-ranks the teams so that round two follows the new DraftRank. UpdateDraftOrder rebuilds those
' slots and the ticker text. SelectPlayer commits intPlayerChosen for the team at
' intOrder(intPick), writes the draft and transaction history, assigns a jersey and advances
' intPick. Only after that does RefreshPlayerOutlook score the remaining players for the next
' team, so the order of calls matters.
Imports ElectricUI
Imports ElectricUI.Au.DataAccess
Imports System.Timers
Imports System.IO


Partial Public Class collegedraft
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Must run before any UpdateDraftOrder call, because it fills iOrigTeamPicks, which
    ''' UpdateDraftOrder reads to find each round-one slot once DraftRank has been overwritten.
    ''' </summary>
    Private Sub SetDraftOrder()
        Dim i As Integer

        'Initial Round Draft Order
        'set teams in first round positions with their picks
        For i = 1 To League.NumTeams
            ' A zero from GetDraftPicks means the pick is not held, so the slot keeps whatever
            ' intOrder already had.
            If TeamList.Item(i).GetDraftPicks(1) > 0 Then
                ' Round one uses the DraftRank each team had before SortTeams, so a team ranked 3
                ' puts the owner of its pick into slot 3.
                intOrder(TeamList.Item(i).DraftRank) = TeamList.Item(i).GetDraftPicks(1)
                ' The round-one slot is saved here because DraftRank is replaced a few lines below
                ' and can no longer locate it.
                iOrigTeamPicks(TeamList.Item(i).TeamID) = TeamList.Item(i).DraftRank
            End If
        Next

        'Sort teams in first round positions by reverse record
        Call SortTeams()

        For i = 1 To League.NumTeams
            ' DraftRank becomes the position in the sorted sDraftOrder, and only round two uses
            ' this new rank.
            TeamList.Item(sDraftOrder(i)).DraftRank = i
        Next

        'Second Round
        For i = 1 To League.NumTeams
            If TeamList.Item(i).GetDraftPicks(2) > 0 Then
                ' Round-two slots follow the last round-one slot: with 12 teams, a team with new
                ' DraftRank 3 fills overall slot 15.
                intOrder(League.NumTeams + TeamList.Item(i).DraftRank) = TeamList.Item(i).GetDraftPicks(2)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Refreshes intOrder and the ticker lines from the teams' current pick owners, so traded or
    ''' cleared picks are reflected.
    ''' </summary>
    Public Sub UpdateDraftOrder()
        Dim i As Integer

        ' During round one both rounds are rebuilt. Once round two starts, only the second half is
        ' touched, and the round-one ticker keeps its recorded picks.
        If CollegeDraftRound = 1 Then
            'Initial Round Draft Order
            'set teams in first round positions with their picks
            For i = 1 To League.NumTeams
                If TeamList.Item(i).GetDraftPicks(1) > 0 Then
                    ' Slots come from iOrigTeamPicks rather than DraftRank, since DraftRank now
                    ' holds the round-two ranking.
                    intOrder(iOrigTeamPicks(i)) = TeamList.Item(i).GetDraftPicks(1)
                End If
            Next

            ' Ticker entries are offset by one, so entry i shows overall pick i-1 (entry 2 shows
            ' "1. CITY TEAM") and entry 1 is left untouched.
            For i = 2 To League.NumTeams + 1
                TickerList3(i) = "ROUND 1: "
                TickerList4(i) = i - 1 & ". " & UCase(TeamList.Item(intOrder(i - 1)).GetCityName & " " & TeamList.Item(intOrder(i - 1)).GetTeamName)
            Next

            'Second Round
            For i = 1 To League.NumTeams
                If TeamList.Item(i).GetDraftPicks(2) > 0 Then
                    intOrder(League.NumTeams + TeamList.Item(i).DraftRank) = TeamList.Item(i).GetDraftPicks(2)
                End If
            Next

            ' With 10 teams this covers ticker entries 12 to 21, which show overall picks 11 to
            ' 20.
            For i = League.NumTeams + 2 To League.NumTeams * 2 + 1
                TickerList3(i) = "ROUND 2: "
                ' The number shown is the overall pick number, not the pick within round two.
                TickerList4(i) = i - 1 & ". " & UCase(TeamList.Item(intOrder(i - 1)).GetCityName & " " & TeamList.Item(intOrder(i - 1)).GetTeamName)
            Next
        Else
            'Second Round
            For i = 1 To League.NumTeams
                If TeamList.Item(i).GetDraftPicks(2) > 0 Then
                    intOrder(League.NumTeams + TeamList.Item(i).DraftRank) = TeamList.Item(i).GetDraftPicks(2)
                End If
            Next

            For i = League.NumTeams + 2 To League.NumTeams * 2 + 1
                TickerList3(i) = "ROUND 2: "
                ' Same layout as the round-two ticker built during round one; entries already
                ' overwritten by SelectPlayer with a player's name are reset to the team name
                ' here.
                TickerList4(i) = i - 1 & ". " & UCase(TeamList.Item(intOrder(i - 1)).GetCityName & " " & TeamList.Item(intOrder(i - 1)).GetTeamName)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Recomputes CoachCredits for every undrafted player with a non-empty first name, as seen by
    ''' the coach of the team at intOrder(intPick), so it must run after intPick points at the next
    ''' pick.
    ''' </summary>
    Private Sub RefreshPlayerOutlook()
        Dim i As Integer

        For i = 1 To intTotalPlayers
            With Players(i)
                ' Entries with an empty FirstName are skipped and keep their old CoachCredits.
                If .Drafted = False And .FirstName <> "" Then
                    .CoachCredits = GetCredits(.PID, intOrder(intPick))
                    ' Tiers are tested from the highest down: DPressure of 9 or more wants
                    ' Defender 80, from 7 wants 70, from 4 wants 60, and below 4 there is no
                    ' penalty. Example: 100 credits, DPressure 8, Defender 65 gives 90.
                    If Coaches(intOrder(intPick)).DPressure >= 9 Then
                        If .Defender < 80 Then
                            .CoachCredits = Int(.CoachCredits * 0.9)
                        End If
                    ElseIf Coaches(intOrder(intPick)).DPressure >= 7 Then
                        If .Defender < 70 Then
                            .CoachCredits = Int(.CoachCredits * 0.9)
                        End If
                    ElseIf Coaches(intOrder(intPick)).DPressure >= 4 Then
                        If .Defender < 60 Then
                            .CoachCredits = Int(.CoachCredits * 0.9)
                        End If
                    End If

                    'Work Ethic Adjustments
                    If .WorkEthic >= 80 Then
                        ' Continuing the example, WorkEthic 85 turns 90 into Int(94.5) = 94. Each
                        ' step truncates, so small credit values can lose a point to rounding.
                        .CoachCredits = Int(.CoachCredits * 1.05)
                    ElseIf .WorkEthic >= 60 Then
                        .CoachCredits = Int(.CoachCredits * 1.025)
                    ElseIf .WorkEthic >= 40 Then
                        ' The factor of 1 leaves the value as it is; Int only drops any fraction.
                        .CoachCredits = Int(.CoachCredits * 1)
                    ElseIf .WorkEthic >= 20 Then
                        .CoachCredits = Int(.CoachCredits * 0.975)
                    Else
                        .CoachCredits = Int(.CoachCredits * 0.95)
                    End If
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Called for each clock or selection event. It always redraws the selecting-team banner, but
    ''' only records a pick and advances intPick when intPlayerChosen is non-zero.
    ''' </summary>
    Private Sub SelectPlayer()
        Dim sPlayer As String
        Dim i, j As Integer
        Dim bFound As Boolean
        Dim newrandomjerseypos, credits, tries As Int32
        Dim playerjerseys(5) As Int32
        Dim querystring As String
        Dim parameters As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)
        Dim query As String
        Dim queryresults As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))

        ' Stops the commentary timer and restarts the talk sequence at the first speaker for the
        ' new pick.
        CommentTimer.Enabled = False
        iTalkCount = 0
        iSpeaker = 1

        sLastColor = sColor1

        querystring = ""
        ' Clears the header and fact panels before the new team's banner is drawn.
        g_webUI.html("#headertext", querystring)

        querystring = ""
        g_webUI.html("#facttext", querystring)

        querystring = ""
        ' The banner is tinted with sColor1 behind the popup image and shows the name of the team
        ' at intOrder(intPick).
        querystring = "<div style='background-color:" & sColor1 & "; background-image:url(app://html/images/collegedraft/currentpick_popup.png); width:1295px; height:70px'>"
        querystring = querystring & "<div style='height:6px'>"
        querystring = querystring & "</div>"
        querystring = querystring & "<label style='font-family:League Spartan; font-size:60px; color:white; width:1295px; display:block; text-align:center'><i>" & UCase(TeamList.Item(intOrder(intPick)).GetTeamName & " SELECTION") & "</i></label>"
        querystring = querystring & "</div>"
        g_webUI.html("#selectingteamtext", querystring)

        ' The chime and pick clock are skipped while the CPU finishes the draft or picks are being
        ' skipped.
        If bCPUFinish = False And bSkipping = False Then
            'chime
            PlayNonLoopSound("app\sound\chime.wav")
            iCurrentCount = 0
            CurrentPickTimer.Enabled = True
        End If
        'commissioner
        If intPlayerChosen <> 0 Then
            ' Everything below, including advancing intPick, happens only when a player has been
            ' chosen; a zero means the team is still on the clock.
            querystring = "<img src=app://html/images/collegedraft/commish.png>"
            g_webUI.html("#displaycommissioner", querystring)

            ' A team that already has 20 or more players gets no player recorded, yet intPick
            ' still advances below.
            If TeamList.Item(intOrder(intPick)).NumPlayers < 20 Then
                For i = 1 To intTotalPlayers
                    ' Finds the chosen player's array index by PID; i is then used for all Players
                    ' data while PlayerList is read by intPlayerChosen.
                    If Players(i).PID = intPlayerChosen Then
                        ' Shifts the four-entry recent-picks strip left, dropping the oldest, so
                        ' entry 4 is always the newest pick.
                        For j = 1 To 3
                            lLastPick(j) = lLastPick(j + 1)
                            lLastPickNum(j) = lLastPickNum(j + 1)
                            lLastLogo(j) = lLastLogo(j + 1)
                        Next
                        ' The display name is the first initial plus the last name, in upper case.
                        lLastPick(4) = UCase(Trim(Mid(Players(i).FirstName, 1, 1)) & ". " & Players(i).LastName)
                        lLastPickNum(4) = intPick
                        lLastLogo(4) = sLogo(intOrder(intPick))
                        For j = 1 To 4
                            querystring = ""
                            querystring = "<label style='font-size:16px; color:white; margin-left:1px'><b>" & lLastPickNum(j) & "</b></label>"
                            g_webUI.html("#lastpicknum" & j, querystring)

                            querystring = ""
                            ' An empty logo name renders as an empty cell rather than a broken
                            ' image.
                            If lLastLogo(j) = "" Then
                                querystring = ""
                            Else
                                querystring = "<img style='height:30px; width:30px; margin-top:-4px' src='disk://graphics/logos/" & lLastLogo(j) & "'>"
                            End If
                            g_webUI.html("#lastlogo" & j, querystring)

                            querystring = ""
                            querystring = "<label style='font-size:16px'>&nbsp;<b>" & lLastPick(j) & "</b></label>"
                            g_webUI.html("#lastpick" & j, querystring)
                        Next

                        sPlayer = Players(i).FirstName & " " & Players(i).LastName
                        ' Round-two arrays use the pick within the round: with 12 teams, overall
                        ' pick 15 is stored as pick 3 of round 2.
                        If CollegeDraftRound = 1 Then
                            sDraftPicks(intPick, 1) = sPlayer
                            sColleges(intPick, 1) = Players(i).College
                            sFullPicks(intPick, 1) = Players(i).FirstName & " " & Players(i).LastName & " " & Players(i).Position
                            iDraftPicks(intPick, 1) = Players(i).PID
                        Else
                            sDraftPicks(intPick - (League.NumTeams), 2) = sPlayer
                            sColleges(intPick - (League.NumTeams), 2) = Players(i).College
                            sFullPicks(intPick - (League.NumTeams), 2) = Players(i).FirstName & " " & Players(i).LastName & " " & Players(i).Position
                            iDraftPicks(intPick - (League.NumTeams), 2) = Players(i).PID
                        End If
                        ' sPicked stays keyed by the overall pick number.
                        sPicked(intPick) = Players(i).FirstName & " " & Players(i).LastName
                        Players(i).Drafted = True
                        Players(i).Team = intOrder(intPick)
                        ' The count is raised first, so the new count is the roster slot passed to
                        ' SetCurrentPlayers.
                        TeamList.Item(intOrder(intPick)).NumPlayers = TeamList.Item(intOrder(intPick)).NumPlayers + 1
                        TeamList.Item(intOrder(intPick)).SetCurrentPlayers(Players(i).PID, TeamList.Item(intOrder(intPick)).NumPlayers)

                        ' OtherPosCred keeps the highest credit the team has at the player's
                        ' position, and NumAtPos counts players there.
                        credits = GetCredits(Players(i).PID, intOrder(intPick))
                        If credits > Teams(intOrder(intPick)).OtherPosCred(Players(i).PositionNumber) Then Teams(intOrder(intPick)).OtherPosCred(Players(i).PositionNumber) = credits
                        Teams(intOrder(intPick)).NumAtPos(Players(i).PositionNumber) = Teams(intOrder(intPick)).NumAtPos(Players(i).PositionNumber) + 1

                        ' Team assignment and draft details are written to the persistent
                        ' PlayerList entry, with DraftPick stored relative to the round.
                        PlayerList.Item(intPlayerChosen).TeamID = intOrder(intPick)
                        PlayerList.Item(intPlayerChosen).LastTeamID = 500
                        If CollegeDraftRound = 1 Then
                            PlayerList.Item(intPlayerChosen).DraftPick = intPick
                        Else
                            PlayerList.Item(intPlayerChosen).DraftPick = intPick - (League.NumTeams)
                        End If
                        PlayerList.Item(intPlayerChosen).DraftRound = CollegeDraftRound
                        PlayerList.Item(intPlayerChosen).DraftYear = League.SeasonID
                        PlayerList.Item(intPlayerChosen).TradeBlock = bTradeable

                        'Build college history
                        If CollegeList.Contains(PlayerList.Item(intPlayerChosen).GetCollege) Then
                            CollegeList.Item(PlayerList.Item(intPlayerChosen).GetCollege).NumDrafted = CollegeList.Item(PlayerList.Item(intPlayerChosen).GetCollege).NumDrafted + 1
                            ' HighestDrafted holds the lowest overall pick number seen, so a
                            ' round-two pick is compared by its overall number.
                            If intPick < CollegeList.Item(PlayerList.Item(intPlayerChosen).GetCollege).HighestDrafted Then CollegeList.Item(PlayerList.Item(intPlayerChosen).GetCollege).HighestDrafted = intPick
                            ' Top-five and first-pick counts use the overall pick, so they can
                            ' only rise during round one.
                            If intPick <= 5 Then
                                CollegeList.Item(PlayerList.Item(intPlayerChosen).GetCollege).NumTopFivePicks = CollegeList.Item(PlayerList.Item(intPlayerChosen).GetCollege).NumTopFivePicks + 1
                                If intPick = 1 Then CollegeList.Item(PlayerList.Item(intPlayerChosen).GetCollege).NumFirstPicks = CollegeList.Item(PlayerList.Item(intPlayerChosen).GetCollege).NumFirstPicks + 1
                            End If
                        ElseIf CountryList.Contains(PlayerList.Item(intPlayerChosen).GetCollege) Then
                            CountryList.Item(PlayerList.Item(intPlayerChosen).GetCollege).NumDrafted = CountryList.Item(PlayerList.Item(intPlayerChosen).GetCollege).NumDrafted + 1
                            If intPick < CountryList.Item(PlayerList.Item(intPlayerChosen).GetCollege).HighestDrafted Then CountryList.Item(PlayerList.Item(intPlayerChosen).GetCollege).HighestDrafted = intPick
                            If intPick <= 5 Then
                                CountryList.Item(PlayerList.Item(intPlayerChosen).GetCollege).NumTopFivePicks = CountryList.Item(PlayerList.Item(intPlayerChosen).GetCollege).NumTopFivePicks + 1
                                If intPick = 1 Then CountryList.Item(PlayerList.Item(intPlayerChosen).GetCollege).NumFirstPicks = CountryList.Item(PlayerList.Item(intPlayerChosen).GetCollege).NumFirstPicks + 1
                            End If
                        End If

                        'save to history file
                        parameters = New List(Of insertParameterSQLite)
                        ' The Draft row stores the city name as Team and the pick relative to the
                        ' round.
                        parameters.Add(New insertParameterSQLite With {.name = "@SeasonID", .value = League.SeasonID})
                        parameters.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(intPlayerChosen).GetFirstName & " " & PlayerList.Item(intPlayerChosen).GetLastName})
                        parameters.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList.Item(intOrder(intPick)).GetCityName})
                        parameters.Add(New insertParameterSQLite With {.name = "@Round", .value = CollegeDraftRound})
                        If CollegeDraftRound = 1 Then
                            parameters.Add(New insertParameterSQLite With {.name = "@Pick", .value = intPick})
                        Else
                            parameters.Add(New insertParameterSQLite With {.name = "@Pick", .value = intPick - (League.NumTeams)})
                        End If
                        parameters.Add(New insertParameterSQLite With {.name = "@College", .value = PlayerList.Item(intPlayerChosen).GetCollege})
                        parameters.Add(New insertParameterSQLite With {.name = "@Position", .value = ConvertPosition(PlayerList.Item(intPlayerChosen).Position)})
                        parameters.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(intPlayerChosen).GetUniqueID})
                        parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(intOrder(intPick)).TeamID})
                        query = "INSERT INTO Draft (SeasonID, PlayerName, Team, Round, Pick, College, Position, PlayerID, TeamID) VALUES (@SeasonID, @PlayerName, @Team, @Round, @Pick, @College, @Position, @PlayerID, @TeamID)"
                        g_gameDB.preparedInsert(query, parameters)

                        'Save to transaction table
                        parameters = New List(Of insertParameterSQLite)
                        parameters.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(intPlayerChosen).GetUniqueID})
                        parameters.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(intPlayerChosen).GetFirstName & " " & PlayerList.Item(intPlayerChosen).GetLastName})
                        parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                        parameters.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                        If CollegeDraftRound = 1 Then
                            ' The transaction text gives the round-relative pick, matching the
                            ' Draft row.
                            parameters.Add(New insertParameterSQLite With {.name = "@Transaction", .value = "Drafted by the " & TeamList.Item(intOrder(intPick)).GetTeamName & " with pick #" & intPick & " in round " & CollegeDraftRound & " of the " & League.SeasonID & " draft"})
                        Else
                            parameters.Add(New insertParameterSQLite With {.name = "@Transaction", .value = "Drafted by the " & TeamList.Item(intOrder(intPick)).GetTeamName & " with pick #" & intPick - (League.NumTeams) & " in round " & CollegeDraftRound & " of the " & League.SeasonID & " draft"})
                        End If
                        parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(intOrder(intPick)).TeamID})
                        query = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                        g_gameDB.preparedInsert(query, parameters)

                        'assign jersey - get player jersey 1-5 from historical.db
                        'check historical.db tables for unique id
                        'make sure new team doesn't already have that number
                        'if none of them is available - pick a random number
                        For j = 1 To 5
                            ' -1 marks a jersey slot with no historical number, so the search
                            ' skips it.
                            playerjerseys(j) = -1
                        Next

                        ' The ID is joined into the SQL text, so single quotes are doubled. Adding
                        ' an empty string turns a missing ID into an empty string. Without the
                        ' historical.db add-on no ID is found.
                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/setup_files/historical.db") Then queryresults = New SQLite(My.Application.Info.DirectoryPath & "/app/disk/setup_files/historical.db").loadDataListSQL("SELECT  * FROM UniqueIDs WHERE UniqueID = '" & Replace(PlayerList.Item(intPlayerChosen).GetUniqueID & "", "'", "''") & "'")
                        ' Without the historical database queryresults stays the empty list
                        ' created at declaration; otherwise only the first matching row is used.
                        If queryresults.Count > 0 Then
                            playerjerseys(1) = queryresults(0)("Jersey1")
                            playerjerseys(2) = queryresults(0)("Jersey2")
                            playerjerseys(3) = queryresults(0)("Jersey3")
                            playerjerseys(4) = queryresults(0)("Jersey4")
                            playerjerseys(5) = queryresults(0)("Jersey5")
                        End If

                        'first jersey options
                        tries = 0
                        bFound = False
                        ' Search order: tries 1 to 5 use the historical numbers, 6 to 30 pick at
                        ' random from the position's range, 31 to 45 from 1 to 55, and after that
                        ' from 1 to 99. The loop ends only when JerseyCheck accepts a number for
                        ' the drafting team.
                        Do Until bFound = True
                            tries += 1
                            If tries <= 5 Then
                                ' A -1 slot is passed over without calling JerseyCheck, so bFound
                                ' stays False and the next try is used.
                                If playerjerseys(tries) > -1 Then   'try jerseyit number
                                    newrandomjerseypos = playerjerseys(tries)
                                    bFound = JerseyCheck(intOrder(intPick), newrandomjerseypos)
                                End If
                            ElseIf tries <= 30 Then  'try random in position
                                If PlayerList.Item(intPlayerChosen).Position = 1 Then
                                    newrandomjerseypos = RandomRange(1, 25)
                                ElseIf PlayerList.Item(intPlayerChosen).Position = 2 Then
                                    newrandomjerseypos = RandomRange(1, 25)
                                ElseIf PlayerList.Item(intPlayerChosen).Position = 3 Then
                                    newrandomjerseypos = RandomRange(15, 45)
                                ElseIf PlayerList.Item(intPlayerChosen).Position = 4 Then
                                    newrandomjerseypos = RandomRange(30, 55)
                                ElseIf PlayerList.Item(intPlayerChosen).Position = 5 Then
                                    newrandomjerseypos = RandomRange(40, 55)
                                End If
                                bFound = JerseyCheck(intOrder(intPick), newrandomjerseypos)
                            ElseIf tries <= 45 Then
                                newrandomjerseypos = RandomRange(1, 55)
                                bFound = JerseyCheck(intOrder(intPick), newrandomjerseypos)
                            Else
                                newrandomjerseypos = RandomRange(1, 99)
                                bFound = JerseyCheck(intOrder(intPick), newrandomjerseypos)
                            End If
                        Loop

                        ' The accepted number is the last one that passed JerseyCheck.
                        PlayerList.Item(intPlayerChosen).JerseyNum = newrandomjerseypos

                        'update ticker
                        TickerList4(intPick + 1) = intPick & ". " & UCase(TeamList.Item(intOrder(intPick)).GetCityName & " - " & Players(i).Position & " " & Players(i).FirstName & " " & Players(i).LastName & " - " & Players(i).College)

                        ' Clears the pick just used so that UpdateDraftOrder's greater-than-zero
                        ' check no longer fills that slot. Round one finds the slot's team through
                        ' iOrigTeamPicks, and round two through DraftRank.
                        If CollegeDraftRound = 1 Then
                            For j = 1 To League.NumTeams
                                If iOrigTeamPicks(j) = intPick Then
                                    TeamList.Item(j).SetDraftPicks(0, CollegeDraftRound)
                                End If
                            Next
                        Else
                            For j = 1 To League.NumTeams
                                If TeamList.Item(j).DraftRank = intPick - (League.NumTeams) Then
                                    TeamList.Item(j).SetDraftPicks(0, CollegeDraftRound)
                                End If
                            Next
                        End If

                        ' Forcing i to the last index ends the search once the player is found.
                        i = intTotalPlayers
                    End If
                Next
            End If

            ' intPick moves on even when the roster cap blocked the pick above.
            intPick = intPick + 1
            ' iLastPlayer keeps the pick just made, and intPlayerChosen goes back to zero so the
            ' next call waits for a new choice.
            iLastPlayer = intPlayerChosen
            intPlayerChosen = 0

            'load next player draft card for CPU teams
            ShowCard()
            ' The pick clock is reset to 300 seconds in round one and 120 in round two, with the
            ' minutes and seconds fields matching.
            If CollegeDraftRound = 1 Then
                intQSeconds = 300
                intMinutes = 5
                intSeconds = 0
            Else
                intQSeconds = 120
                intMinutes = 2
                intSeconds = 0
            End If

            ' These refreshes run after intPick has advanced, so outlooks, credits and the board
            ' reflect the team now on the clock.
            UpdateTeamOutlook()

            RefreshPlayerOutlook()
            ShowDraftBoard()

            ' Refreshes the ticker after the entry for the finished pick was rewritten with the
            ' player's details.
            UpdateTicker()
        End If
    End Sub

End Class
