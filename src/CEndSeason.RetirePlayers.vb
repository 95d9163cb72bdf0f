' Retires players and computer-run staff at the end of a season, and reuses their list slots. The
' first loop walks PlayerList by index and decides each retirement from age, credits, loyalty and
' contract. A qualifying veteran may become a new coach. A retiring player is stripped from team
' rosters, and news, jersey and Hall of Fame rows are written before the slot and its two stat
' entries at the same index are blanked. The second loop walks NonPlayerList, records and detaches
' retiring coaches, then regenerates each one in place as a fresh coach. Last, inactive counts,
' the rosters of teams 33 to 64 and every player's Inactive flag are reset.
Imports System.IO
Imports System.Math
Imports ElectricUI.Au.DataAccess
Partial Public Class CEndSeason
    ''' <summary>
    ''' Effects land only on shared state: League counters, the team, player, stat and transaction
    ''' lists, the game database and photo files. A retired player's slot is renamed rather than
    ''' removed, so PlayerList, CurrentStatsList and DLeagueStatsList stay aligned by index.
    ''' </summary>
    Private Sub RetirePlayers()
        Dim Tempmsg As String
        Dim TempTrans As New clsTransaction
        Dim RetirePlayer As Boolean
        Dim CurrentCoach As New clsNonPlayer
        Dim NewFirstName As String
        Dim Counter As Integer

        Dim newLastName As String
        Dim TempName As String
        Dim Randnum As Integer
        ' Counts how many league seasons the player spent with each team ID; indexes 1 to 32 are
        ' cleared and searched below, and index 0 is left unused.
        Dim TempArray(32) As Integer
        ' Career grade that decides jersey retirement and Hall of Fame entry; it is built from
        ' stat totals, awards, titles and a position penalty.
        Dim CurrentScore As Double
        Dim BestGrade As Double
        Dim BestPlayer As Integer
        ' GS sums the G column of the season rows, which is games played; the 500-game minimum for
        ' honours is tested against it.
        Dim GS As Integer
        ' GP sums the Points column and is stored as career points in the Hall of Fame row.
        Dim GP As Integer
        Dim AST As Integer
        Dim RB As Integer
        Dim B As Integer
        Dim S As Integer
        ' Holds the same career efficiency total as fans while rows are read, then is turned into
        ' a per-game figure after the loop.
        Dim FGM As Double
        Dim fans As Double
        ' Set when the player is to be inducted into the Hall of Fame; it is reset for each
        ' retiring player.
        Dim RetTitles As Boolean
        Dim playerName As String

        Dim countryName As String
        Dim myPath As String
        Dim parameters As New List(Of insertParameterSQLite)
        Dim query As String
        Dim sqlData As New List(Of Dictionary(Of String, Object))
        ' The folder is created up front so the photo copy for a player turned coach has a target
        ' directory.
        If Directory.Exists(League.GetNonPlayerPhotoPath() & "/fac/explayers") = False Then
            Directory.CreateDirectory(League.GetNonPlayerPhotoPath() & "/fac/explayers")
        End If
        Dim AFile As String
        ' The count is read once; coaches created here go into NonPlayerList, so PlayerList keeps
        ' its size during the loop.
        Dim TotalPlayers As Integer = PlayerList.Count()
        Counter = 1
        Do While Counter <= TotalPlayers

            ' Each player starts as staying; the age bands below may switch this, and the later
            ' checks can override it either way.
            RetirePlayer = False

            ' Players 40 or older retire outright under 1950 credits; at or above that, a roll
            ' from 1 to 10 decides. For example, at 42 a roll of 3 or more retires, and from 45 on
            ' the threshold is 0 or less, so every roll retires.
            If PlayerList.Item(Counter).Age >= 40 Then

                If PlayerList.Item(Counter).Credits < 1950 Then
                    RetirePlayer = True
                Else
                    Randnum = RandomRange(1, 10)
                    ' Threshold is 45 minus age, so older players need a lower roll to retire.
                    If Randnum >= (45 - PlayerList.Item(Counter).Age) Then
                        RetirePlayer = True
                    End If
                End If

            ElseIf PlayerList.Item(Counter).Age < 40 And PlayerList.Item(Counter).Age >= 36 Then

                ' Ages 36 to 39: under 630 credits retires outright, 630 to 929 rolls, and 930 or
                ' more stays.
                If PlayerList.Item(Counter).Credits < 630 Then
                    RetirePlayer = True
                ElseIf PlayerList.Item(Counter).Credits >= 630 And PlayerList.Item(Counter).Credits < 930 Then
                    Randnum = RandomRange(1, 10)
                    ' At 38 the threshold is 43 - 38 = 5, so a roll of 5 or more retires.
                    If Randnum >= (43 - PlayerList.Item(Counter).Age) Then
                        RetirePlayer = True
                    End If
                End If

                ' A loyal player with salary still owed in contract year 2 stays, even if the
                ' rules above picked retirement.
                If PlayerList.Item(Counter).Loyalty >= 80 And PlayerList.Item(Counter).GetContractYear(2) > 0 Then
                    RetirePlayer = False
                End If

            ElseIf PlayerList.Item(Counter).Age < 36 And PlayerList.Item(Counter).Age >= 30 Then

                ' Ages 30 to 35: under 450 credits retires, 450 to 629 rolls, and 630 or more
                ' stays.
                If PlayerList.Item(Counter).Credits < 450 Then
                    RetirePlayer = True
                ElseIf PlayerList.Item(Counter).Credits >= 450 And PlayerList.Item(Counter).Credits < 630 Then
                    Randnum = RandomRange(1, 10)
                    ' At 33 the threshold is 40 - 33 = 7; at 35 it drops to 5.
                    If Randnum >= (40 - PlayerList.Item(Counter).Age) Then
                        RetirePlayer = True
                    End If
                End If

                ' Loyalty of 60 or more, or any team ID above 64, combined with a year-2 contract
                ' keeps the player.
                If (PlayerList.Item(Counter).Loyalty >= 60 Or PlayerList.Item(Counter).TeamID > 64) And PlayerList.Item(Counter).GetContractYear(2) > 0 Then
                    RetirePlayer = False
                End If

            ElseIf PlayerList.Item(Counter).Age < 30 And PlayerList.Item(Counter).Age >= 27 Then

                ' Ages 27 to 29: under 370 credits retires, 370 to 449 rolls, and 450 or more
                ' stays.
                If PlayerList.Item(Counter).Credits < 370 Then
                    RetirePlayer = True
                ElseIf PlayerList.Item(Counter).Credits >= 370 And PlayerList.Item(Counter).Credits < 450 Then
                    Randnum = RandomRange(1, 10)
                    ' At 28 the threshold is 37 - 28 = 9, so only a roll of 9 or 10 retires.
                    If Randnum >= (37 - PlayerList.Item(Counter).Age) Then
                        RetirePlayer = True
                    End If
                End If

                ' Same keep rule as the 30 to 35 band.
                If (PlayerList.Item(Counter).Loyalty >= 60 Or PlayerList.Item(Counter).TeamID > 64) And PlayerList.Item(Counter).GetContractYear(2) > 0 Then
                    RetirePlayer = False
                End If
            ElseIf PlayerList.Item(Counter).Age = 26 Then
                ' At 26, only a player with 150 credits or fewer who has no team now and none
                ' before retires; younger players never retire through the age bands.
                If PlayerList.Item(Counter).Credits <= 150 And PlayerList.Item(Counter).TeamID = 0 And PlayerList.Item(Counter).LastTeamID = 0 Then
                    RetirePlayer = True
                End If
            End If

            ' A retiring player who is 30 or younger, or under 40 with at most 5 years in
            ' experience slot 1, is kept if on teams 1 to 44 or if LastTeamID is set.
            If RetirePlayer = True And (PlayerList.Item(Counter).Age <= 30 Or (PlayerList.Item(Counter).GetExperience(1) <= 5 And PlayerList.Item(Counter).Age < 40)) Then
                If (PlayerList.Item(Counter).TeamID > 0 And PlayerList.Item(Counter).TeamID <= 44) Or PlayerList.Item(Counter).LastTeamID > 0 Then
                    RetirePlayer = False
                End If
            End If

            ' A player with no slot-1 experience, low ratings in both scoring slots and Country 1
            ' is retired regardless of age. This overrides every keep rule above.
            If PlayerList.Item(Counter).GetExperience(1) = 0 And PlayerList.Item(Counter).GetScoring(1) <= 30 And PlayerList.Item(Counter).GetScoring(2) <= 37 And PlayerList.Item(Counter).Country = 1 Then
                RetirePlayer = True
            End If

            ' Slots already blanked by an earlier retirement carry the name rookie/rookie. This
            ' check stops them from being retired again.
            If PlayerList.Item(Counter).GetFirstName() = "rookie" And PlayerList.Item(Counter).GetLastName() = "rookie" Then
                RetirePlayer = False
            End If

            If RetirePlayer = True Then

                ' A retiring veteran with more than 5 years in either experience slot and high
                ' basketball IQ, personality and work ethic is added as a new computer coach.
                If (PlayerList.Item(Counter).GetExperience(1) > 5 Or PlayerList.Item(Counter).GetExperience(2) > 5) AndAlso PlayerList.Item(Counter).GetBballIQ(2) >= 80 AndAlso PlayerList.Item(Counter).Personality >= 65 AndAlso PlayerList.Item(Counter).WorkEthic >= 75 Then
                    CurrentCoach = New clsNonPlayer
                    ' TotalOIDs is bumped first so the UniqueNPID given below is a value not used
                    ' before.
                    League.TotalOIDs = League.TotalOIDs + 1
                    With CurrentCoach

                        .Age = PlayerList.Item(Counter).Age
                        .Attitude = 100
                        .CoachLevel = 4
                        .ContractYears = 0
                        .Country = PlayerList.Item(Counter).Country
                        .CrashDefReb = RandomRange(2, 9)
                        .CrashOffReb = RandomRange(2, 9)
                        .DefIntesity = RandomRange(1, 10)
                        .Destiny = PlayerList.Item(Counter).Destiny
                        .FireRating = 0
                        .FullCtD = RandomRange(1, 5)
                        .GMExperience = 0
                        .GMPlayoffs = 0
                        .GMTitles = 0
                        .GMWinSeasons = 0
                        ' Player traits on a 0 to 100 scale are cut to tenths with Int; a greed of
                        ' 87 becomes 8.
                        .Greed = Int(PlayerList.Item(Counter).Greed / 10)
                        .Gender = 0
                        ' Every converted player coaches; an IQ of 90 or more also makes them a
                        ' GM.
                        If PlayerList.Item(Counter).GetBballIQ(2) < 90 Then
                            .IsCoach = True
                            .IsGM = False
                        Else
                            .IsCoach = True
                            .IsGM = True
                        End If

                        .IsHuman = False

                        ' Set to the count plus one before the Add at the end of this block, so
                        ' the ID equals the list count right after the coach is appended.
                        .NonPlayerID = NonPlayerList.Count() + 1

                        ' A roll of 3 or under allows an offensive pace from 2 to 9; any other
                        ' roll gives 5 to 10, so converted coaches lean toward a faster pace.
                        Randnum = RandomRange(1, 10)
                        If Randnum <= 3 Then
                            .OffPace = RandomRange(2, 9)
                        Else
                            .OffPace = RandomRange(5, 10)
                        End If

                        .Personality = Int(PlayerList.Item(Counter).Personality / 10)
                        .PlayerPref = RandomRange(2, 9)
                        .Rotation = RandomRange(2, 9)
                        ' All 136 per-entry contract negotiation slots start at zero so the new
                        ' coach carries no demands.
                        For I = 1 To 136
                            .SetChancesLeft(0, I)
                            .SetCurrentDemand(0, I)
                            .SetMinimumAccepting(0, I)
                            .SetYearsDemand(0, I)
                            .SetMinimumYears(0, I)
                        Next I

                        For I = 1 To 7
                            .SetContractYear(0, I)
                        Next I

                        ' Experience, wins, losses, playoffs and titles start at zero in all three
                        ' slots, so the new coach has no coaching record.
                        For I = 1 To 3
                            .SetExperience(0, I)
                            .SetWins(0, I)
                            .SetLosses(0, I)
                            .SetPlayoffs(0, I)
                            .SetTitles(0, I)
                        Next I

                        ' Slot 2 of each coaching rating is drawn from 40 to 99, and slot 1 is
                        ' then set from it.
                        .SetEvalOff(RandomRange(40, 99), 2)
                        .SetEvalDef(RandomRange(40, 99), 2)
                        .SetEvalPot(RandomRange(40, 99), 2)
                        .SetDevPlayer(RandomRange(40, 99), 2)
                        .SetStrategy(RandomRange(40, 99), 2)
                        ' Slot 1 is 60 percent of slot 2, truncated; a slot-2 value of 80 gives
                        ' 48, and 99 gives 59.
                        .SetEvalOff(Int(.GetEvalOff(2) * 0.6), 1)
                        .SetEvalDef(Int(.GetEvalDef(2) * 0.6), 1)
                        .SetEvalPot(Int(.GetEvalPot(2) * 0.6), 1)
                        .SetDevPlayer(Int(.GetDevPlayer(2) * 0.6), 1)
                        .SetStrategy(Int(.GetStrategy(2) * 0.6), 1)

                        .SetFirstName(PlayerList.Item(Counter).GetFirstName())
                        .SetLastName(PlayerList.Item(Counter).GetLastName())

                        ' A photo is copied only when the player's image file exists; otherwise no
                        ' photo is set for the coach.
                        If fileExists(League.GetPhotoPath() & PlayerList.Item(Counter).GetPhoto()) = True Then

                            ' Faces under fac/ are copied into fac/explayers and renamed to
                            ' lowercase first_last.png. Two coaches with the same name would write
                            ' to the same file.
                            If PlayerList.Item(Counter).GetPhoto().Substring(0, 4) = "fac/" Then
                                AFile = (League.GetPhotoPath() & PlayerList.Item(Counter).GetPhoto())
                                ' The full destination path is built under the non-player photo
                                ' root, while the stored photo name in 208 stays relative.
                                myPath = League.GetNonPlayerPhotoPath() & "/fac/explayers/" & LCase(.GetFirstName()) & "_" & LCase(.GetLastName()) & ".png"
                                FileCopy(AFile, myPath)
                                AFile = "fac/explayers/" & LCase(.GetFirstName()) & "_" & LCase(.GetLastName()) & ".png"
                                .SetNonPlayerPhoto(AFile)
                            ElseIf PlayerList.Item(Counter).GetPhoto() = "default.png" Then
                                ' The shared default image is reused by name, with no copy.
                                .SetNonPlayerPhoto(PlayerList.Item(Counter).GetPhoto())

                            Else
                                Dim sourceFile As String
                                ' Stored photo names carry "&apos;" for an apostrophe. It is
                                ' turned back into ' in both source and destination so the copy
                                ' uses the real file name.
                                sourceFile = (League.GetPhotoPath() & PlayerList.Item(Counter).GetPhoto()).Replace("&apos;", "'")
                                Dim saveFile As String
                                ' Any other photo keeps the same relative name, now under the
                                ' non-player photo root.
                                saveFile = (PlayerList.Item(Counter).GetPhoto())
                                saveFile = saveFile.Replace("&apos;", "'")
                                FileCopy(sourceFile, League.GetNonPlayerPhotoPath() & saveFile)
                                .SetNonPlayerPhoto(saveFile)
                            End If

                        End If

                        ' Clothing is drawn from the male range because Gender was set to 0 above.
                        Randnum = RandomRange(1, ClothesEnd_M)
                        .CoachStyle = (Randnum)
                        .SetNPPassword("password")
                        .TeamID = 0
                        ' Uses the TotalOIDs value bumped at the start of this block.
                        .UniqueNPID = League.TotalOIDs
                        Randnum = RandomRange(1, 10)
                        ' A roll of 3 or under allows zone defense from 1 to 5; otherwise it stays
                        ' at 1 or 2.
                        If Randnum <= 3 Then
                            .ZoneD = RandomRange(1, 5)
                        Else
                            .ZoneD = RandomRange(1, 2)
                        End If

                    End With
                    NonPlayerList.Add(CurrentCoach)
                End If

                ' Roster cleanup, news and salary handling run only for team IDs 1 to 499. Free
                ' agents (ID 0) get none of it, but the slot is still blanked below.
                If PlayerList.Item(Counter).TeamID > 0 And PlayerList.Item(Counter).TeamID < 500 Then
                    TempName = ""
                    ' The story begins with a position code for positions 1 to 5. Any other
                    ' position leaves the name out, and the text starts at " has retired".
                    If PlayerList.Item(Counter).Position = 1 Then
                        TempName = "PG " & PlayerList.Item(Counter).GetFirstName() & " " & PlayerList.Item(Counter).GetLastName()
                    ElseIf PlayerList.Item(Counter).Position = 2 Then
                        TempName = "SG " & PlayerList.Item(Counter).GetFirstName() & " " & PlayerList.Item(Counter).GetLastName()
                    ElseIf PlayerList.Item(Counter).Position = 3 Then
                        TempName = "SF " & PlayerList.Item(Counter).GetFirstName() & " " & PlayerList.Item(Counter).GetLastName()
                    ElseIf PlayerList.Item(Counter).Position = 4 Then
                        TempName = "PF " & PlayerList.Item(Counter).GetFirstName() & " " & PlayerList.Item(Counter).GetLastName()
                    ElseIf PlayerList.Item(Counter).Position = 5 Then
                        TempName = "C " & PlayerList.Item(Counter).GetFirstName() & " " & PlayerList.Item(Counter).GetLastName()
                    End If
                    ' Teams up to 64 report experience slot 1, and higher team IDs report slot 2.
                    If PlayerList.Item(Counter).TeamID <= 64 Then
                        TempName &= " has retired after " & PlayerList.Item(Counter).GetExperience(1) & " years in the league"
                    Else
                        TempName &= " has retired after " & PlayerList.Item(Counter).GetExperience(2) & " years in the league"
                    End If
                    ' A visible transaction entry dated with the current game date is filed under
                    ' the next season.
                    TempTrans = New clsTransaction
                    TempTrans.GameDate = League.GameDate
                    TempTrans.TeamID = PlayerList.Item(Counter).TeamID
                    TempTrans.Season = League.SeasonID + 1

                    TempTrans.SetAction(TempName)
                    TransactionList.Add(TempTrans)
                    ' Builds the news story row; StoryType 5 and StoryValue 1 are fixed for every
                    ' retirement story.
                    parameters = New List(Of insertParameterSQLite)
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@Day", .value = (League.GameDate)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@StoryType", .value = (5)
                        })
                    ' The title is "First Last - position - team name"; for a player already on a
                    ' team this check always takes the first branch.
                    If PlayerList.Item(Counter).TeamID > 0 Then
                        parameters.Add(New insertParameterSQLite With {
                            .name = "@Title", .value = (PlayerList.Item(Counter).GetFirstName() & " " & PlayerList.Item(Counter).GetLastName() & " - " & ConvertPosition(PlayerList.Item(Counter).Position) & " - " & TeamList.Item(PlayerList.Item(Counter).TeamID).GetTeamName())
                        })
                    Else
                        parameters.Add(New insertParameterSQLite With {
                            .name = "@Title", .value = (PlayerList.Item(Counter).GetFirstName() & " " & PlayerList.Item(Counter).GetLastName() & " - " & ConvertPosition(PlayerList.Item(Counter).Position) & " - Free Agent")
                        })
                    End If
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@Story", .value = (TempName)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@RefID", .value = (PlayerList.Item(Counter).PlayerID)
                        })
                    ' Both team columns hold the player's own team, because the story concerns
                    ' only one team.
                    parameters.Add(New insertParameterSQLite With {
                              .name = "@MainTeam", .value = (PlayerList.Item(Counter).TeamID)
                          })
                    parameters.Add(New insertParameterSQLite With {
                              .name = "@SecondTeam", .value = (PlayerList.Item(Counter).TeamID)
                          })
                    ' Picks the league code: 1 for teams up to NumTeams, 2 for IDs up to 64, and 3
                    ' for any other ID, whose division comes from GetEuroDivision rather than the
                    ' team record.
                    If PlayerList.Item(Counter).TeamID <= League.NumTeams Or PlayerList.Item(Counter).TeamID > 500 Then
                        parameters.Add(New insertParameterSQLite With {
                                  .name = "@League", .value = (1)
                              })
                        parameters.Add(New insertParameterSQLite With {
                                  .name = "@Division", .value = (TeamList.Item(PlayerList.Item(Counter).TeamID).DivisionID)
                              })
                    ElseIf PlayerList.Item(Counter).TeamID <= 64 Then
                        parameters.Add(New insertParameterSQLite With {
                                  .name = "@League", .value = (2)
                              })
                        parameters.Add(New insertParameterSQLite With {
                                  .name = "@Division", .value = (TeamList.Item(PlayerList.Item(Counter).TeamID).DivisionID)
                              })
                    Else
                        parameters.Add(New insertParameterSQLite With {
                                  .name = "@League", .value = (3)
                              })
                        parameters.Add(New insertParameterSQLite With {
                                  .name = "@Division", .value = (GetEuroDivision(PlayerList.Item(Counter).TeamID))
                              })
                    End If
                    parameters.Add(New insertParameterSQLite With {
                             .name = "@StoryValue", .value = (1)
                         })
                    query = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, SecondTeam, League, Division, StoryValue) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @League, @Division, @StoryValue)"
                    ' Passing parameters keeps player and team names with apostrophes out of the
                    ' SQL text.
                    g_gameDB.preparedInsert(query, parameters, Nothing)
                    ' Every depth-chart slot holding this player is set to 0; other slots stay
                    ' put.
                    For I = 1 To 15
                        If TeamList.Item(PlayerList.Item(Counter).TeamID).GetDepthChart(I) = PlayerList.Item(Counter).PlayerID Then
                            TeamList.Item(PlayerList.Item(Counter).TeamID).SetDepthChart(0, I)
                        End If
                    Next I

                    ' The player is removed from the 20-slot roster by shifting later entries
                    ' left. If the player is in slot 3, slots 4 to 20 move into 3 to 19, and slot
                    ' 20 becomes 0.
                    For I = 1 To 20
                        If TeamList.Item(PlayerList.Item(Counter).TeamID).GetCurrentPlayers(I) = PlayerList.Item(Counter).PlayerID Then
                            For I2 = I To 19
                                TeamList.Item(PlayerList.Item(Counter).TeamID).SetCurrentPlayers(TeamList.Item(PlayerList.Item(Counter).TeamID).GetCurrentPlayers(I2 + 1), I2)
                            Next I2
                            TeamList.Item(PlayerList.Item(Counter).TeamID).SetCurrentPlayers(0, 20)
                            I = 19
                        End If
                    Next I

                    ' Every appearance in the 5 by 26 substitution grid is cleared.
                    For I = 1 To 5
                        For I2 = 1 To 26
                            If TeamList.Item(PlayerList.Item(Counter).TeamID).GetSubMatrix(I, I2) = PlayerList.Item(Counter).PlayerID Then
                                TeamList.Item(PlayerList.Item(Counter).TeamID).SetSubMatrix(0, I, I2)
                            End If
                        Next I2
                    Next I
                    ' The roster count drops by one to match the removed entry.
                    TeamList.Item(PlayerList.Item(Counter).TeamID).NumPlayers = TeamList.Item(PlayerList.Item(Counter).TeamID).NumPlayers - 1

                    ' An inactive player on a league team also sits on the affiliate team's
                    ' roster. That roster gets the same shift, grid clear and count change, and
                    ' the parent team's inactive count drops.
                    If PlayerList.Item(Counter).Inactive = True And PlayerList.Item(Counter).TeamID <= League.NumTeams Then

                        For I = 1 To 20
                            If TeamList.Item(TeamList.Item(PlayerList.Item(Counter).TeamID).AffilID).GetCurrentPlayers(I) = PlayerList.Item(Counter).PlayerID Then
                                For I2 = I To 19
                                    TeamList.Item(TeamList.Item(PlayerList.Item(Counter).TeamID).AffilID).SetCurrentPlayers(TeamList.Item(TeamList.Item(PlayerList.Item(Counter).TeamID).AffilID).GetCurrentPlayers(I2 + 1), I2)
                                Next I2
                                TeamList.Item(TeamList.Item(PlayerList.Item(Counter).TeamID).AffilID).SetCurrentPlayers(0, 20)
                                I = 19
                            End If
                        Next I

                        For I = 1 To 5
                            For I2 = 1 To 26
                                If TeamList.Item(TeamList.Item(PlayerList.Item(Counter).TeamID).AffilID).GetSubMatrix(I, I2) = PlayerList.Item(Counter).PlayerID Then
                                    TeamList.Item(TeamList.Item(PlayerList.Item(Counter).TeamID).AffilID).SetSubMatrix(0, I, I2)
                                End If
                            Next I2
                        Next I
                        TeamList.Item(TeamList.Item(PlayerList.Item(Counter).TeamID).AffilID).NumPlayers = TeamList.Item(TeamList.Item(PlayerList.Item(Counter).TeamID).AffilID).NumPlayers - 1
                        TeamList.Item(PlayerList.Item(Counter).TeamID).NumInactive = TeamList.Item(PlayerList.Item(Counter).TeamID).NumInactive - 1
                    End If


                    ' Each of the 7 contract years is added to the team's total cut salary. Teams
                    ' 1 to NumTeams also get the per-year cut amounts, and the player's contract
                    ' and option years are then zeroed.
                    For I = 1 To 7
                        TeamList.Item(PlayerList.Item(Counter).TeamID).TotalCutSalary = TeamList.Item(PlayerList.Item(Counter).TeamID).TotalCutSalary + PlayerList.Item(Counter).GetContractYear(I)
                        If PlayerList.Item(Counter).TeamID > 0 And PlayerList.Item(Counter).TeamID <= League.NumTeams Then
                            TeamList.Item(PlayerList.Item(Counter).TeamID).SetCutSalary(TeamList.Item(PlayerList.Item(Counter).TeamID).GetCutSalary(I) + PlayerList.Item(Counter).GetContractYear(I), I)
                        End If
                        PlayerList.Item(Counter).SetContractYear(0, I)
                        PlayerList.Item(Counter).SetOptionType(0, I)
                    Next I
                End If

                ' grab career totals for the player
                For I = 1 To 32
                    TempArray(I) = 0
                Next I
                ' Career accumulators are reset for each retiring player, because they are shared
                ' across loop passes.
                CurrentScore = 0
                RetTitles = False
                fans = 0
                FGM = 0
                GS = 0
                GP = 0
                AST = 0
                RB = 0
                B = 0
                S = 0


                ' Reads every season row for this player's unique ID in league 1, so seasons in
                ' other leagues do not count toward honours.
                sqlData = g_gameDB.loadDataListSQL("SELECT * FROM SeasonStats WHERE PlayerID = '" & PlayerList.Item(Counter).GetUniqueID() & "' AND LeagueID = 1")
                For Each row In sqlData
                    ' Each season adds points, rebounds, assists, blocks and steals, minus missed
                    ' field goals, missed free throws and turnovers.
                    fans = fans + row("Points") + row("ORebs") + row("DRebs") + row("Assists") + row("Blocks") + row("Steals") - (row("FGA") - row("FGM")) - (row("FTA") - row("FTM")) - row("Turnovers")
                    GS += row("G")
                    GP += row("Points")
                    AST += row("Assists")
                    RB = RB + row("ORebs") + row("DRebs")
                    B += row("Blocks")
                    S += row("Steals")
                    ' The same season value is added to FGM, which is divided by games below.
                    FGM = FGM + (row("Points") + row("ORebs") + row("DRebs") + row("Assists") + row("Blocks") + row("Steals")) - ((row("FGA") - row("FGM")) + (row("FTA") - row("FTM")) + row("Turnovers"))
                    ' Adds one season to the count for the team ID stored on the row.
                    TempArray(row("TeamID")) += 1
                Next
                ' Turns the total into a per-game value; with no games it stays 0, which avoids
                ' dividing by zero.
                If GS > 0 Then
                    FGM = FGM / GS
                Else
                    FGM = 0
                End If
                ' Dampens the career total: 10000 becomes 10000^0.75 / 21 = 1000 / 21, about 47.6.
                ' A zero or negative total is left as it is.
                If fans > 0 Then
                    fans = (fans ^ 0.75) / 21
                End If
                ' With a total of 10000 over 800 games, the per-game value is 12.5, so the score
                ' is about 47.6 + 12.5 * 2.5 = 78.9.
                CurrentScore = (fans + FGM * 2.5)
                ' Runs before the slot is renamed and reassigned below, while the player's data is
                ' still in place.
                CheckForCareerRecords(PlayerList.Item(Counter).PlayerID)
                playerName = PlayerList.Item(Counter).GetFirstName() & " " & PlayerList.Item(Counter).GetLastName()
                ' Awards are matched by full name, with apostrophes doubled for the SQL literal,
                ' so another player with the same name would add to this score.
                sqlData = g_gameDB.loadDataListSQL("SELECT AwardName FROM Awards Where PlayerName = '" & Replace(playerName, "'", "''") & "'")

                For Each row In sqlData

                    ' Each league MVP adds 75 and each first-team selection adds 15; award names
                    ' are prefixed with the league's saved name.
                    If row("AwardName") = League.GetSaveName(1) + " Most Valuable Player" Then
                        CurrentScore += 75
                    ElseIf row("AwardName") = League.GetSaveName(1) + " All-League 1st Team" Then
                        CurrentScore += 15
                    End If

                Next
                ' Each title adds 3.5 points.
                CurrentScore += PlayerList.Item(Counter).TitlesWon * 3.5
                ' Centres lose 20 and positions 3 and 4 lose 15, so guards need fewer raw points
                ' to reach the thresholds.
                If PlayerList.Item(Counter).Position = 5 Then
                    CurrentScore -= 20
                ElseIf PlayerList.Item(Counter).Position > 2 Then
                    CurrentScore -= 15
                End If
                ' Finds the team with the most seasons among IDs 1 to 32; the strict comparison
                ' gives a tie to the lower ID, and with no rows the result is 0.
                BestPlayer = 0
                BestGrade = 0
                For I = 1 To 32
                    If TempArray(I) > BestGrade Then
                        BestPlayer = I
                        BestGrade = TempArray(I)
                    End If
                Next I

                ' A score of 160 or more with at least 500 games retires the jersey with that team
                ' and always inducts the player.
                If CurrentScore >= 160 And GS >= 500 Then
                    RetTitles = True
                    parameters = New List(Of insertParameterSQLite)
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@TeamID", .value = (BestPlayer)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@JerseyNumber", .value = (PlayerList.Item(Counter).JerseyNum)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@Player", .value = (PlayerList.Item(Counter).GetFirstName() & " " & PlayerList.Item(Counter).GetLastName())
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@YearRetired", .value = (League.SeasonID + 1)
                        })
                    query = "INSERT INTO RetiredJerseys (TeamID, JerseyNumber, Player, YearRetired) VALUES (@TeamID, @JerseyNumber, @Player, @YearRetired)"
                    g_gameDB.preparedInsert(query, parameters, Nothing)
                ElseIf CurrentScore >= 135 And GS >= 500 Then
                    Randnum = RandomRange(1, 100)
                    If Randnum <= 85 Then
                        RetTitles = True
                    End If
                    parameters = New List(Of insertParameterSQLite)
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@TeamID", .value = (BestPlayer)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@JerseyNumber", .value = (PlayerList.Item(Counter).JerseyNum)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@Player", .value = (PlayerList.Item(Counter).GetFirstName() & " " & PlayerList.Item(Counter).GetLastName())
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@YearRetired", .value = (League.SeasonID + 1)
                        })
                    query = "INSERT INTO RetiredJerseys (TeamID, JerseyNumber, Player, YearRetired) VALUES (@TeamID, @JerseyNumber, @Player, @YearRetired)"
                    g_gameDB.preparedInsert(query, parameters, Nothing)
                End If
                ' Inducted players get a Hall of Fame row holding the career totals gathered
                ' above, plus a transaction entry.
                If RetTitles = True Then
                    parameters = New List(Of insertParameterSQLite)
                    ' The Hall of Fame row uses the current season ID, while the jersey row and
                    ' the transaction use the next one.
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@SeasonID", .value = (League.SeasonID)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@PlayerName", .value = (playerName)
                        })
                    parameters.Add(New insertParameterSQLite With {
                          .name = "@PlayerID", .value = (PlayerList.Item(Counter).GetUniqueID())
                      })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@G", .value = (GS)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@Points", .value = (GP)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@Assists", .value = (AST)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@Rebounds", .value = (RB)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@Steals", .value = (S)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@Blocks", .value = (B)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@DoubleDoubles", .value = (PlayerList.Item(Counter).DoubleDoubles)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@TripleDoubles", .value = (PlayerList.Item(Counter).TripleDoubles)
                        })
                    parameters.Add(New insertParameterSQLite With {
                            .name = "@HOF", .value = (True)
                        })
                    query = "INSERT INTO HallOfFame (SeasonID, PlayerName, PlayerID, G, Points, Assists, Rebounds, Steals, Blocks, DoubleDoubles, TripleDoubles, HOF) VALUES (@SeasonID, @PlayerName, @PlayerID, @G, @Points, @Assists, @Rebounds, @Steals, @Blocks, @DoubleDoubles, @TripleDoubles, @HOF)"
                    g_gameDB.preparedInsert(query, parameters, Nothing)
                    Tempmsg = playerName & " has been inducted to the Hall Of Fame!!!"
                    TempTrans = New clsTransaction
                    TempTrans.GameDate = League.GameDate
                    ' The transaction is filed under the player's team, which may be 0 for a free
                    ' agent.
                    TempTrans.TeamID = PlayerList.Item(Counter).TeamID
                    TempTrans.Season = League.SeasonID + 1

                    TempTrans.SetAction(Tempmsg)
                    TransactionList.Add(TempTrans)

                End If
                ' The slot is parked on team 1000 and renamed rookie/rookie, which the check at
                ' 118 uses to skip it in later seasons. The PlayerID is kept.
                With PlayerList.Item(Counter)
                    .TeamID = 1000
                    .SetFirstName("rookie")
                    .SetLastName("rookie")
                    .RightsHeld = 0
                End With

                ' The player's current-season stat entry at the same index is zeroed, keeping its
                ' PlayerID so the slot can be reused.
                With CurrentStatsList.Item(Counter)
                    .APG = 0
                    .Assists = 0
                    .Blocks = 0
                    .BPG = 0
                    .DoubleDoubles = 0
                    .DQ = 0
                    .DRebs = 0
                    .dRPG = 0
                    .Ejections = 0
                    .FG3PA = 0
                    .FG3PM = 0
                    .FG3PPct = 0
                    .FGA = 0
                    .FGM = 0
                    .FGPct = 0
                    .Fouls = 0
                    .FTA = 0
                    .FTM = 0
                    .FTPct = 0
                    .G = 0
                    .GS = 0
                    .Minutes = 0
                    .MPG = 0
                    .OffFloor = 0
                    .OnFloor = 0
                    .ORebs = 0
                    .ORPG = 0
                    .PlayerID = PlayerList.Item(Counter).PlayerID
                    .Points = 0
                    .PointsAllowed = 0
                    .PPG = 0
                    .RPG = 0
                    .SeasonID = 0
                    .ShotsFaced = 0
                    .SPG = 0
                    .Steals = 0
                    .SetTeam(0)
                    .Techs = 0
                    .TOForced = 0
                    .TOPG = 0
                    .Touches = 0
                    .TripleDoubles = 0
                    .Turnovers = 0

                    ' All 16 shot-location attempt and make counters are cleared.
                    For I = 1 To 16
                        .SetFGLocA(0, I)
                        .SetFGLocM(0, I)
                    Next I
                End With

                ' The development-league stat entry at the same index gets the same reset.
                With DLeagueStatsList.Item(Counter)
                    .APG = 0
                    .Assists = 0
                    .Blocks = 0
                    .BPG = 0
                    .DoubleDoubles = 0
                    .DQ = 0
                    .DRebs = 0
                    .dRPG = 0
                    .Ejections = 0
                    .FG3PA = 0
                    .FG3PM = 0
                    .FG3PPct = 0
                    .FGA = 0
                    .FGM = 0
                    .FGPct = 0
                    .Fouls = 0
                    .FTA = 0
                    .FTM = 0
                    .FTPct = 0
                    .G = 0
                    .GS = 0
                    .Minutes = 0
                    .MPG = 0
                    .OffFloor = 0
                    .OnFloor = 0
                    .ORebs = 0
                    .ORPG = 0
                    .PlayerID = PlayerList.Item(Counter).PlayerID
                    .Points = 0
                    .PointsAllowed = 0
                    .PPG = 0
                    .RPG = 0
                    .SeasonID = 0
                    .ShotsFaced = 0
                    .SPG = 0
                    .Steals = 0
                    .SetTeam(0)
                    .Techs = 0
                    .TOForced = 0
                    .TOPG = 0
                    .Touches = 0
                    .TripleDoubles = 0
                    .Turnovers = 0

                    For I = 1 To 16
                        .SetFGLocA(0, I)
                        .SetFGLocM(0, I)
                    Next I
                End With
            End If

            Counter = Counter + 1
        Loop
        ' The count is taken after the player loop, so coaches just created from retiring players
        ' are checked too.
        TotalPlayers = NonPlayerList.Count()
        Counter = 1
        Do While Counter <= TotalPlayers
            ' Human-controlled staff never retire here.
            If NonPlayerList.Item(Counter).IsHuman = False Then
                With NonPlayerList.Item(Counter)
                    RetirePlayer = False

                    ' Computer staff retire at 70 or older when unattached, or over 60 when
                    ' unattached with under 5 years in slot 1. From 75 they retire even while
                    ' employed.
                    If .Age >= 70 And .TeamID = 0 Then
                        RetirePlayer = True
                    ElseIf .Age > 60 And .TeamID = 0 And .GetExperience(1) < 5 Then
                        RetirePlayer = True

                    ElseIf .Age >= 75 Then
                        RetirePlayer = True
                    End If

                    If RetirePlayer = True Then
                        ' Only coaches with any experience in the three slots are written to
                        ' RetiredCoaches, with wins, losses, playoffs and titles for each slot.
                        If .GetExperience(1) + .GetExperience(2) + .GetExperience(3) > 0 And .IsCoach = True Then
                            parameters = New List(Of insertParameterSQLite)
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@CoachID", .value = (NonPlayerList.Item(Counter).UniqueNPID)
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@FirstName", .value = (NonPlayerList.Item(Counter).GetFirstName())
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@LastName", .value = (NonPlayerList.Item(Counter).GetLastName())
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@Wins1", .value = (NonPlayerList.Item(Counter).GetWins(1))
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@Losses1", .value = (NonPlayerList.Item(Counter).GetLosses(1))
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@Playoffs1", .value = (NonPlayerList.Item(Counter).GetPlayoffs(1))
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@Titles1", .value = (NonPlayerList.Item(Counter).GetTitles(1))
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@Wins2", .value = (NonPlayerList.Item(Counter).GetWins(2))
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@Losses2", .value = (NonPlayerList.Item(Counter).GetLosses(2))
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@Playoffs2", .value = (NonPlayerList.Item(Counter).GetPlayoffs(2))
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@Titles2", .value = (NonPlayerList.Item(Counter).GetTitles(2))
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@Wins3", .value = (NonPlayerList.Item(Counter).GetWins(3))
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@Losses3", .value = (NonPlayerList.Item(Counter).GetLosses(3))
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@Playoffs3", .value = (NonPlayerList.Item(Counter).GetPlayoffs(3))
                            })
                            parameters.Add(New insertParameterSQLite With {
                                .name = "@Titles3", .value = (NonPlayerList.Item(Counter).GetTitles(3))
                            })
                            query = "INSERT INTO RetiredCoaches (CoachID, FirstName, LastName, Wins1, Losses1, Playoffs1, Titles1, Wins2, Losses2, Playoffs2, Titles2, Wins3, Losses3, Playoffs3, Titles3) VALUES (@CoachID, @FirstName, @LastName, @Wins1, @Losses1, @Playoffs1, @Titles1, @Wins2, @Losses2, @Playoffs2, @Titles2, @Wins3, @Losses3, @Playoffs3, @Titles3)"
                            g_gameDB.preparedInsert(query, parameters, Nothing)
                        End If
                        ' The retiring person is cleared from all four coach slots and the GM post
                        ' of teams 1 to NumTeams.
                        For I = 1 To League.NumTeams
                            For I2 = 1 To 4
                                If TeamList.Item(I).GetCoachID(I2) = .NonPlayerID Then
                                    TeamList.Item(I).SetCoachID(0, I2)
                                End If
                            Next I2
                            If TeamList.Item(I).GMID = .NonPlayerID Then
                                TeamList.Item(I).GMID = 0
                            End If
                        Next I

                        ' Teams from 33 to the end of the list get the same clearing; if NumTeams
                        ' is 33 or more, some teams are checked twice, which changes nothing.
                        For I = 33 To TeamList.Count()
                            For I2 = 1 To 4
                                If TeamList.Item(I).GetCoachID(I2) = .NonPlayerID Then
                                    TeamList.Item(I).SetCoachID(0, I2)
                                End If
                            Next I2
                            If TeamList.Item(I).GMID = .NonPlayerID Then
                                TeamList.Item(I).GMID = 0
                            End If
                        Next I
                        Tempmsg = .GetFirstName() & " " & .GetLastName() & " has retired"
                        TempTrans = New clsTransaction
                        TempTrans.GameDate = League.GameDate
                        ' The transaction takes the team ID before it is reset to 0 on the next
                        ' lines.
                        TempTrans.TeamID = .TeamID
                        TempTrans.Season = League.SeasonID + 1

                        TempTrans.SetAction(Tempmsg)
                        TransactionList.Add(TempTrans)
                        .TeamID = 0
                        ' The slot is reused for a brand-new coach, which gets a fresh unique ID
                        ' from this bump.
                        League.TotalOIDs = League.TotalOIDs + 1
                        NewFirstName = ""
                        newLastName = ""
                        ' Country codes above 24 are reset to 1 before a name is drawn.
                        If .Country > 24 Then
                            .Country = 1
                        End If

                        ' Country 1 draws US names; other codes look up the country name and draw
                        ' names for it, and the gender is kept.
                        If .Country = 1 Then
                            NewFirstName = GetFirstName(True, "US", .Gender)
                            newLastName = GetLastName(True, "US")
                        Else
                            sqlData = g_defaultDB.loadDataListSQL("SELECT * FROM Countries WHERE Id = " & .Country)
                            ' Reads the first matching row only; the code expects the Countries
                            ' table to have a row for every code up to 24.
                            countryName = CStr(sqlData(0)("Country"))
                            NewFirstName = GetFirstName(False, countryName, .Gender)
                            newLastName = GetLastName(False, countryName)
                        End If

                        .SetFirstName(NewFirstName)
                        .SetLastName(newLastName)
                        ' The new coach gets a random age of 35 to 50, a new destiny and fresh
                        ' random traits; nothing but gender, country and slot ID carries over.
                        .Age = RandomRange(35, 50)
                        .Attitude = 100
                        .CoachLevel = 4
                        .ContractYears = 0
                        .CrashDefReb = RandomRange(2, 9)
                        .CrashOffReb = RandomRange(2, 9)
                        .DefIntesity = RandomRange(1, 10)
                        .Destiny = ChooseDestiny()
                        .FireRating = 0
                        .FullCtD = RandomRange(1, 5)
                        .GMExperience = 0
                        .GMPlayoffs = 0
                        .GMTitles = 0
                        .GMWinSeasons = 0
                        .Greed = Int(RandomRange(1, 100) / 10)
                        .IsHuman = False

                        ' The ID is left as it was, so references to this slot by NonPlayerID keep
                        ' working.
                        .NonPlayerID = .NonPlayerID

                        Randnum = RandomRange(1, 10)
                        If Randnum <= 3 Then
                            .OffPace = RandomRange(2, 9)
                        Else
                            .OffPace = RandomRange(5, 10)
                        End If
                        ' Personality comes from a roll of 1 to 100 cut to tenths, giving 0 to 10.
                        Randnum = RandomRange(1, 100)
                        .Personality = Int(Randnum / 10)
                        .PlayerPref = RandomRange(2, 9)
                        .Rotation = RandomRange(2, 9)
                        For I = 1 To 136
                            .SetChancesLeft(0, I)
                            .SetCurrentDemand(0, I)
                            .SetMinimumAccepting(0, I)
                            .SetYearsDemand(0, I)
                            .SetMinimumYears(0, I)
                        Next I
                        For I = 1 To 7
                            .SetContractYear(0, I)
                        Next I

                        For I = 1 To 3
                            .SetExperience(0, I)
                            .SetWins(0, I)
                            .SetLosses(0, I)
                            .SetPlayoffs(0, I)
                            .SetTitles(0, I)
                        Next I

                        .SetEvalOff(RandomRange(40, 99), 2)
                        .SetEvalDef(RandomRange(40, 99), 2)
                        .SetEvalPot(RandomRange(40, 99), 2)
                        .SetDevPlayer(RandomRange(40, 99), 2)
                        .SetStrategy(RandomRange(40, 99), 2)
                        .SetEvalOff(Int(.GetEvalOff(2) * 0.6), 1)
                        .SetEvalDef(Int(.GetEvalDef(2) * 0.6), 1)
                        .SetEvalPot(Int(.GetEvalPot(2) * 0.6), 1)
                        .SetDevPlayer(Int(.GetDevPlayer(2) * 0.6), 1)
                        .SetStrategy(Int(.GetStrategy(2) * 0.6), 1)
                        ' Male coaches draw photo and clothing numbers from 1 up to the male
                        ' limits. Female coaches draw from 1000 upward, with 999 plus the count as
                        ' the top.
                        If .Gender = 0 Then
                            Randnum = RandomRange(1, CoachEnd_M)
                            .SetNonPlayerPhoto(Randnum & ".png")
                            Randnum = RandomRange(1, ClothesEnd_M)
                            .CoachStyle = (Randnum)
                        Else
                            Randnum = RandomRange(1000, 999 + CoachEnd_F)
                            .SetNonPlayerPhoto(Randnum & ".png")
                            Randnum = RandomRange(1000, 999 + ClothesEnd_F)
                            .CoachStyle = (Randnum)
                        End If

                        .SetNPPassword("password")
                        .TeamID = 0
                        ' Uses the TotalOIDs value bumped at 745.
                        .UniqueNPID = League.TotalOIDs
                        Randnum = RandomRange(1, 10)
                        If Randnum <= 3 Then
                            .ZoneD = RandomRange(1, 5)
                        Else
                            .ZoneD = RandomRange(1, 2)
                        End If

                    End If
                End With
            End If

            Counter = Counter + 1
        Loop
        ' Inactive counts for league teams are cleared after all retirements.
        For I = 1 To League.NumTeams
            TeamList.Item(I).NumInactive = 0
        Next I
        ' Teams 33 to 64 have their rosters, depth charts, substitution grids and player counts
        ' wiped completely.
        For I = 33 To 64

            TeamList.Item(I).NumPlayers = 0
            For I2 = 1 To 20
                TeamList.Item(I).SetCurrentPlayers(0, I2)
            Next I2

            For I2 = 1 To 15
                TeamList.Item(I).SetDepthChart(0, I2)
            Next I2

            For I2 = 1 To 5
                For I3 = 1 To 26
                    TeamList.Item(I).SetSubMatrix(0, I2, I3)
                Next I3
            Next I2
        Next I
        ' No player starts the new season marked inactive.
        For I = 1 To PlayerList.Count()
            PlayerList.Item(I).Inactive = False
        Next I
    End Sub
End Class
