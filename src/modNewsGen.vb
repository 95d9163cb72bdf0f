' Generates news rows in the MediaNews table: post-game player stories, award stories and
' transaction stories. MakeGameStory finds a game in the day's schedule and filters both current
' rosters by each player's stat line for that game and his Credits. It hands every qualifying
' player to PrintStory, which picks one of several random templates, either injury or performance,
' and inserts the row. MakeAwardStory and MakeTransactionStory build their own title and insert
' directly. All four read the shared PlayerList, TeamList and League state and write through
' g_gameDB with the same parameterised INSERT.
Imports ElectricUI.Au.DataAccess

Module modNewsGen

    Private iStoryValue As Integer


    ''' <summary>
    ''' Builds post-game stories for one game. It first finds the two teams and the score in
    ''' ScheduleList(GameDate), then runs the same filter over the home roster and then the visiting
    ''' roster, calling PrintStory once for each player who qualifies. GameID serves twice: as a
    ''' number compared to GameNo, and as the string key into each player's game stats.
    ''' </summary>
    Sub MakeGameStory(ByRef GameDate As Integer, ByRef GameID As String)

        Dim i As Integer
        Dim iHomeTeamID As Integer
        Dim iVisitingTeamID As Integer
        ' sWinner gets "H" or "V" from the matching schedule entry and later decides the "win
        ' over" or "loss to" wording for each side.
        Dim sWinner As String = ""
        Dim iHomePts As Integer
        Dim iVisitingPts As Integer
        Dim bIsStat As Boolean
        Dim sResult As String
        Dim iStatCounter As Integer

        ' Scans every schedule entry of the day without stopping at a match, so if more than one
        ' entry had this GameNo, the last one would supply the teams and score.
        For i = 1 To ScheduleList(GameDate).Count Step 1
            With ScheduleList(GameDate).Item(i)
                ' CDbl turns the string ID into a number for the comparison; a GameID that is not
                ' numeric makes CDbl throw an InvalidCastException.
                If .GameNo = CDbl(GameID) Then
                    iHomeTeamID = .Home
                    iVisitingTeamID = .Visitor
                    ' Equal scores are not a home win: when HomeScore equals VisitorScore, sWinner
                    ' becomes "V", so visiting players read "win over" and home players read "loss
                    ' to".
                    If .HomeScore > .VisitorScore Then
                        sWinner = "H"
                    Else
                        sWinner = "V"
                    End If
                    iHomePts = .HomeScore
                    iVisitingPts = .VisitorScore
                End If
            End With
        Next i

        'THIS IS ALL ABOUT THE HOME TEAM
        For i = 1 To TeamList.Item(iHomeTeamID).NumPlayers Step 1
            ' Walks the home team's current players by position 1 to NumPlayers, mapping each
            ' through GetCurrentPlayers to a PlayerList key; a player no longer on this roster is
            ' not visited even if he played in the game.
            With PlayerList.Item(TeamList.Item(iHomeTeamID).GetCurrentPlayers(i))


                'MAKE SURE PLAYER HAS GAME STAT
                bIsStat = False
                ' Scans the whole stats list by position before any lookup by GameID, so the keyed
                ' lookups below are reached only when this player has an entry for this game.
                For iStatCounter = 1 To .clsGameStatsList.Count Step 1
                    If .clsGameStatsList.Item(iStatCounter).GetGameID = GameID Then
                        bIsStat = True
                    End If
                Next iStatCounter

                'MAKE SURE GAMESTATS CONTAIN THE APPROPRIATE TEAMID BECAUSE OF CHANGES AT TRADE DEADLINE
                If bIsStat = True Then
                    ' A player now on the home roster whose stat line for this game carries a
                    ' different TeamID gets no story from this pass.
                    If .clsGameStatsList.Item(GameID).TeamID = iHomeTeamID Then
                        'WE GOT CRITERIA MET TO LOOK AT THIS GAME
                        'IF CREDITS = OR > 1600 THEN IT IS A STORY THAT HAS TO BE PRINTED
                        bIsStat = False
                        ' There are two ways to qualify. A player with at least 1600 credits needs
                        ' only some playing time: 1700 credits, 4 minutes and 2 points passes.
                        ' Anyone else needs one standout number: 15 points, 10 assists, 10 total
                        ' rebounds, 3 blocks or 3 steals. So 900 credits with 16 points passes,
                        ' but 900 credits with 12 points and 9 rebounds does not. VB And and Or
                        ' evaluate every operand, so all these stat lookups run.
                        If .Credits >= 1600 And .clsGameStatsList.Item(GameID).Minutes > 0 Then
                            bIsStat = True
                        ElseIf .clsGameStatsList.Item(GameID).Points >= 15 Or .clsGameStatsList.Item(GameID).Assists >= 10 Or (.clsGameStatsList.Item(GameID).ORebs + .clsGameStatsList.Item(GameID).DRebs) >= 10 Or .clsGameStatsList.Item(GameID).Blocks >= 3 Or .clsGameStatsList.Item(GameID).Steals >= 3 Then
                            bIsStat = True
                        End If

                        ' sResult is worded from the home side, because the home player's team is
                        ' the subject of the story.
                        If sWinner = "H" Then
                            sResult = "win over"
                        Else
                            sResult = "loss to"
                        End If

                        If bIsStat = True Then

                            ' The injury template is chosen when the player's DayInjured equals
                            ' the league's current GameDate, not the GameDate parameter; otherwise
                            ' both calls pass identical stats.
                            If .DayInjured = League.GameDate Then
                                ' Argument order matters. PrintStory writes "iScore1-iScore2", so
                                ' the home score goes first here and the opponent passed is the
                                ' visiting team. Rebounds are passed as offensive plus defensive.
                                PrintStory(.PlayerID, .clsGameStatsList.Item(GameID).Points, .clsGameStatsList.Item(GameID).Assists, (.clsGameStatsList.Item(GameID).ORebs + .clsGameStatsList.Item(GameID).DRebs), .clsGameStatsList.Item(GameID).Blocks, .clsGameStatsList.Item(GameID).Steals, .clsGameStatsList.Item(GameID).FGA, .clsGameStatsList.Item(GameID).FGM, .clsGameStatsList.Item(GameID).FTA, .clsGameStatsList.Item(GameID).FTM, .clsGameStatsList.Item(GameID).Minutes, sResult, "yes", iVisitingTeamID, iHomePts, iVisitingPts, GameID)
                            Else
                                PrintStory(.PlayerID, .clsGameStatsList.Item(GameID).Points, .clsGameStatsList.Item(GameID).Assists, (.clsGameStatsList.Item(GameID).ORebs + .clsGameStatsList.Item(GameID).DRebs), .clsGameStatsList.Item(GameID).Blocks, .clsGameStatsList.Item(GameID).Steals, .clsGameStatsList.Item(GameID).FGA, .clsGameStatsList.Item(GameID).FGM, .clsGameStatsList.Item(GameID).FTA, .clsGameStatsList.Item(GameID).FTM, .clsGameStatsList.Item(GameID).Minutes, sResult, "no", iVisitingTeamID, iHomePts, iVisitingPts, GameID)
                            End If

                        End If
                    End If
                End If

            End With
        Next i

        'THIS IS ALL ABOUT THE VISITING TEAM
        For i = 1 To TeamList.Item(iVisitingTeamID).NumPlayers Step 1
            ' Mirrors the home pass for the visiting roster. The only differences are the team ID
            ' compared, the "V" winner test, and the swapped opponent and scores.
            With PlayerList.Item(TeamList.Item(iVisitingTeamID).GetCurrentPlayers(i))


                'MAKE SURE PLAYER HAS GAME STAT
                bIsStat = False
                For iStatCounter = 1 To .clsGameStatsList.Count Step 1
                    If .clsGameStatsList.Item(iStatCounter).GetGameID = GameID Then
                        bIsStat = True
                    End If
                Next iStatCounter

                'MAKE SURE GAMESTATS CONTAIN THE APPROPRIATE TEAMID BECAUSE OF CHANGES AT TRADE DEADLINE
                If bIsStat = True Then
                    ' The same stat-line team check as on the home side, using the visiting team
                    ' ID.
                    If .clsGameStatsList.Item(GameID).TeamID = iVisitingTeamID Then
                        'WE GOT CRITERIA MET TO LOOK AT THIS GAME
                        'IF CREDITS = OR > 1600 THEN IT IS A STORY THAT HAS TO BE PRINTED
                        bIsStat = False
                        If .Credits >= 1600 And .clsGameStatsList.Item(GameID).Minutes > 0 Then
                            bIsStat = True
                        ' Visitors need the same 15 points as the home side.
                        ElseIf .clsGameStatsList.Item(GameID).Points >= 15 Or .clsGameStatsList.Item(GameID).Assists >= 10 Or (.clsGameStatsList.Item(GameID).ORebs + .clsGameStatsList.Item(GameID).DRebs) >= 10 Or .clsGameStatsList.Item(GameID).Blocks >= 3 Or .clsGameStatsList.Item(GameID).Steals >= 3 Then
                            bIsStat = True
                        End If

                        ' Visiting wording keys on "V", so with equal scores the visitors get "win
                        ' over".
                        If sWinner = "V" Then
                            sResult = "win over"
                        Else
                            sResult = "loss to"
                        End If

                        If bIsStat = True Then

                            If .DayInjured = League.GameDate Then
                                ' The visitors' score goes first and the home team is the
                                ' opponent, so a 102-98 home win reads "98-102 loss to" for a
                                ' visiting player.
                                PrintStory(.PlayerID, .clsGameStatsList.Item(GameID).Points, .clsGameStatsList.Item(GameID).Assists, (.clsGameStatsList.Item(GameID).ORebs + .clsGameStatsList.Item(GameID).DRebs), .clsGameStatsList.Item(GameID).Blocks, .clsGameStatsList.Item(GameID).Steals, .clsGameStatsList.Item(GameID).FGA, .clsGameStatsList.Item(GameID).FGM, .clsGameStatsList.Item(GameID).FTA, .clsGameStatsList.Item(GameID).FTM, .clsGameStatsList.Item(GameID).Minutes, sResult, "yes", iHomeTeamID, iVisitingPts, iHomePts, GameID)
                            Else
                                PrintStory(.PlayerID, .clsGameStatsList.Item(GameID).Points, .clsGameStatsList.Item(GameID).Assists, (.clsGameStatsList.Item(GameID).ORebs + .clsGameStatsList.Item(GameID).DRebs), .clsGameStatsList.Item(GameID).Blocks, .clsGameStatsList.Item(GameID).Steals, .clsGameStatsList.Item(GameID).FGA, .clsGameStatsList.Item(GameID).FGM, .clsGameStatsList.Item(GameID).FTA, .clsGameStatsList.Item(GameID).FTM, .clsGameStatsList.Item(GameID).Minutes, sResult, "no", iHomeTeamID, iVisitingPts, iHomePts, GameID)
                            End If

                        End If
                    End If
                End If

            End With
        Next i

    End Sub

    ''' <summary>
    ''' Writes one game-story row for a single player. It picks the team to credit, then builds
    ''' either an injury story (sinj "yes") or a performance story from randomly chosen templates.
    ''' For serious injuries it may also send a headline to the web UI. Finally it inserts the title
    ''' and story into MediaNews as StoryType 5. iScore1 must be the player's own team's score and
    ''' iOpp the opposing team ID.
    ''' </summary>
    Private Sub PrintStory(iPID As Integer, iPoints As Integer, iAssists As Integer, iRebounds As Integer, iBlocks As Integer, iSteals As Integer, iFGA As Integer, iFGM As Integer, iFTA As Integer, iFTM As Integer, iMinutes As Integer, sResult As String, sinj As String, iOpp As Integer, iScore1 As Integer, iScore2 As Integer, ByRef GameID As String)

        Dim i, iTeam As Integer
        Dim sStory As String
        Dim sTitle As String
        Dim sInjury As String
        Dim sStoryLine As String
        Dim bComma As Boolean
        Dim iCase As Integer

        Dim insertList As New List(Of insertParameterSQLite)()

        ' is free agent, do not print a story
        If PlayerList.Item(iPID).TeamID = 0 Then
            Exit Sub
        End If

        ' The credited team differs from the player's own only when his TeamID is 32 or below and
        ' the opponent's ID is above 32; then that team's AffilID is used. For example, TeamID 5
        ' against opponent 40 gives iTeam = TeamList.Item(5).AffilID, while against opponent 12
        ' iTeam stays 5. iTeam then supplies the team names, the coach, the title and the league
        ' fields below.
        If PlayerList.Item(iPID).TeamID <= 32 And iOpp > 32 Then
            iTeam = TeamList.Item(PlayerList.Item(iPID).TeamID).AffilID
        Else
            iTeam = PlayerList.Item(iPID).TeamID
        End If

        sStory = ""

        ' Injury stories draw only on the player's injury record, the credited team, and points,
        ' rebounds and assists; sResult, the opponent and the score are not used in them.
        If sinj = "yes" Then

            With PlayerList.Item(iPID)
                ' Injury wording has three bands by InjuryLength: up to 7 days, 8 to 21 days, and
                ' over 21 days; each band has five templates.
                If .InjuryLength <= 7 Then
                    ' Int(Rnd() * 5) + 1 gives 1 through 5 because Rnd returns at least 0 and
                    ' below 1; a draw of 0.63 gives Int(3.15) + 1 = 4. Every template choice in
                    ' this method works this way.
                    iCase = Int(Rnd() * 5) + 1
                    If iCase = 1 Then
                        sStory = .GetFirstName & " " & .GetLastName & " suffered an injury in last night's game. " & .GetLastName & " could miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He finished the game with " & iPoints & " points, " & iRebounds & " rebounds and " & iAssists & " assists."
                    ElseIf iCase = 2 Then
                        sStory = .GetFirstName & " " & .GetLastName & " went down with an injury last night. Early reports say that " & .GetLastName & " could miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & "."
                    ElseIf iCase = 3 Then
                        sStory = .GetFirstName & " " & .GetLastName & " came away from yesterday's game injured. initial reports state that " & .GetLastName & " could miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & "."
                    ElseIf iCase = 4 Then
                        ' Template 4 quotes the first coach of iTeam from NonPlayerList and calls
                        ' the injury day-to-day without stating its length.
                        sStory = .GetFirstName & " " & .GetLastName & " suffered an injury in last night's game. Coach " & NonPlayerList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetLastName & " did not seem too concerned in his post game press conference. He said that " & .GetLastName & " would probably be day-to-day."
                    ElseIf iCase = 5 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was injured in last night's game. A spokesman for the " & TeamList.Item(iTeam).GetTeamName & " said " & .GetLastName & " could miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He finished the game with " & iPoints & " points, " & iRebounds & " rebounds and " & iAssists & " assists."
                    End If
                ' Reached only for 8 to 21 days. Here only template 3 states the day count; the
                ' others describe the length in words.
                ElseIf .InjuryLength <= 21 Then
                    iCase = Int(Rnd() * 5) + 1
                    If iCase = 1 Then
                        sStory = .GetFirstName & " " & .GetLastName & " suffered an injury in last night's game. " & .GetLastName & " was pretty shaken up from the play and early reports state he could miss a couple of weeks with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He finished the game with " & iPoints & " points, " & iRebounds & " rebounds and " & iAssists & " assists."
                    ElseIf iCase = 2 Then
                        sStory = .GetFirstName & " " & .GetLastName & " left last night's game with an injury. " & .GetLastName & " had a rough fall and was clearly shaken up by it. initial reports put him out anywhere from 1 to 3 weeks with " & InjuryList.Item(.InjuryID).GetInjuryName & ". More tests will be peformed to verify the severity of the injury."
                    ElseIf iCase = 3 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was forced out of action last night. initial reports state that " & .GetLastName & " could miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He is scheduled to undergo further tests today."
                    ElseIf iCase = 4 Then
                        sStory = .GetFirstName & " " & .GetLastName & " suffered an injury in last night's game. Coach " & NonPlayerList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetLastName & " avoided questions on the injury after the game. He said that " & .GetLastName & " would need to be evaluated today but is definitely going to miss some time."
                    ElseIf iCase = 5 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was injured in last night's game. A team spokesman for the " & TeamList.Item(iTeam).GetTeamName & " said " & .GetLastName & " will likely miss a couple of weeks with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He finished the game with " & iPoints & " points, " & iRebounds & " rebounds and " & iAssists & " assists."
                    End If
                ' Takes every remaining length, so each injured player gets one of the five
                ' long-injury templates.
                ElseIf .InjuryLength > 21 Then
                    iCase = Int(Rnd() * 5) + 1
                    If iCase = 1 Then
                        sStory = .GetFirstName & " " & .GetLastName & " suffered an injury in last night's game. " & .GetLastName & " was in serious and visible pain and initial reports say he is out with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He finished the game with " & iPoints & " points, " & iRebounds & " rebounds and " & iAssists & " assists."
                    ElseIf iCase = 2 Then
                        sStory = .GetFirstName & " " & .GetLastName & " left last night's game with an injury. " & .GetLastName & " took a nasty spill and early reports put him out anywhere up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & ". Doctors will perform further tests today but expect " & .GetLastName & " to miss a significant chunk of time."
                    ElseIf iCase = 3 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was seriously injured last night. initial reports state that " & .GetLastName & " could miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He is scheduled to undergo further tests today but the " & TeamList.Item(iTeam).GetTeamName & " will definitely be without his services for some time."
                    ElseIf iCase = 4 Then
                        sStory = .GetFirstName & " " & .GetLastName & " suffered an injury in last night's game. Coach " & NonPlayerList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetLastName & " was very somber in discussing the injury. He said that " & .GetLastName & " would need to be evaluated today but that the injury is severe and will keep " & .GetLastName & " out an extended period of time."
                    ElseIf iCase = 5 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was injured in last night's game. A team spokesman for the " & TeamList.Item(iTeam).GetTeamName & " said " & .GetLastName & " will miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He finished the game with " & iPoints & " points, " & iRebounds & " rebounds and " & iAssists & " assists."
                    End If
                End If

                ' A headline goes to the web UI only for injuries of 14 days or more on players
                ' with at least 1200 credits, and 30 days or more says "seriously injured". For
                ' example, 20 days and 1500 credits gives "injured with", while 20 days and 1000
                ' credits sends nothing.
                If .InjuryLength >= 14 And .Credits >= 1200 Then
                    If .InjuryLength >= 30 Then
                        ' The headline uses the abbreviation of the player's own TeamID, which can
                        ' differ from iTeam when the affiliate was credited. The text is placed in
                        ' a single-quoted JavaScript string, so backslashes are doubled before
                        ' quotes are escaped; reversing that order would double the backslashes
                        ' added for the quotes.
                        sStoryLine = .GetFirstName & " " & .GetLastName & " (" & TeamList.Item(.TeamID).GetTeamAbbrev & ") seriously injured with " & InjuryList.Item(.InjuryID).GetInjuryName
                    Else
                        sStoryLine = .GetFirstName & " " & .GetLastName & " (" & TeamList.Item(.TeamID).GetTeamAbbrev & ") injured with " & InjuryList.Item(.InjuryID).GetInjuryName
                    End If
                    ' call functions to push injury update to NotifyToast
                    g_webUI.executeJavaScript("newsnotifyToast('" & Replace(Replace(sStoryLine, "\", "\\"), "'", "\'") & "')")
                End If

            End With

        Else

            ' Counts how many of points, rebounds, assists, steals and blocks reached 10. For
            ' example, 22 points, 11 rebounds, 10 assists, 2 steals and 1 block gives i = 3.
            bComma = False
            i = 0
            If iPoints >= 10 Then
                i = i + 1
            End If
            If iRebounds >= 10 Then
                i = i + 1
            End If
            If iAssists >= 10 Then
                i = i + 1
            End If
            If iSteals >= 10 Then
                i = i + 1
            End If
            If iBlocks >= 10 Then
                i = i + 1
            End If

            With PlayerList.Item(iPID)
                ' Three or more double-digit categories take the triple-double templates, which
                ' list all five stats and the score in the order the caller passed.
                If i >= 3 Then
                    iCase = Int(Rnd() * 5) + 1
                    If iCase = 1 Then
                        sStory = .GetFirstName & " " & .GetLastName & " led the " & TeamList.Item(iTeam).GetTeamName & " with a triple double in their " & iScore1 & "-" & iScore2 & " " & sResult & " the " & TeamList.Item(iOpp).GetTeamName & ". " & .GetLastName & " had " & iPoints & " points, " & iAssists & " assists and " & iRebounds & " rebounds with " & iSteals & " steals and " & iBlocks & " blocks."
                    ElseIf iCase = 2 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was outstanding for the " & TeamList.Item(iTeam).GetTeamName & " last night leading them with a triple double in their " & iScore1 & "-" & iScore2 & " " & sResult & " the " & TeamList.Item(iOpp).GetTeamName & ". " & .GetLastName & " had " & iPoints & " points, " & iAssists & " assists and " & iRebounds & " rebounds with " & iSteals & " steals and " & iBlocks & " blocks."
                    ElseIf iCase = 3 Then
                        sStory = .GetFirstName & " " & .GetLastName & " had it going on last night As he led the " & TeamList.Item(iTeam).GetTeamName & " with a triple double in their " & iScore1 & "-" & iScore2 & " " & sResult & " the " & TeamList.Item(iOpp).GetTeamName & ". " & .GetLastName & " dazzled with " & iPoints & " points, " & iAssists & " assists and " & iRebounds & " rebounds with " & iSteals & " steals and " & iBlocks & " blocks."
                    ElseIf iCase = 4 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was a force for the " & TeamList.Item(iTeam).GetTeamName & " posting a triple double in their " & iScore1 & "-" & iScore2 & " " & sResult & " the " & TeamList.Item(iOpp).GetTeamName & ". " & .GetLastName & " finished with a line of " & iPoints & " points, " & iAssists & " assists and " & iRebounds & " rebounds with " & iSteals & " steals and " & iBlocks & " blocks."
                    ElseIf iCase = 5 Then
                        ' Template 5 opens with the credited team name and the lower-cased full
                        ' position from ConvertFullPosition.
                        sStory = TeamList.Item(iTeam).GetTeamName & " " & LCase(ConvertFullPosition(.Position)) & " " & .GetFirstName & " " & .GetLastName & " wowed the fans with a triple double in a " & iScore1 & "-" & iScore2 & " " & sResult & " the " & TeamList.Item(iOpp).GetTeamName & ". " & .GetLastName & " posted " & iPoints & " points, " & iAssists & " assists and " & iRebounds & " rebounds with " & iSteals & " steals and " & iBlocks & " blocks."
                    End If
                Else

                    ' Otherwise a plain stat-line story is written. sInjury holds the scoring
                    ' phrase here, worded by points: 10 or more, 1 to 9, or zero.
                    iCase = Int(Rnd() * 5) + 1
                    If iCase = 1 Then
                        If iPoints >= 10 Then
                            sInjury = " scored " & iPoints & " points"
                        ElseIf iPoints > 0 Then
                            sInjury = " was held to just " & iPoints & " points"
                        Else
                            sInjury = " was held scoreless"
                        End If
                        ' After "added", each nonzero stat among assists, rebounds, steals and
                        ' blocks is appended in that order. bComma records whether one has been
                        ' written, so later ones get a ", " separator; with 4 assists, 0 rebounds
                        ' and 2 steals, only assists and steals appear. If all four are zero, the
                        ' text runs straight from "added" to the shooting line.
                        sStory = .GetFirstName & " " & .GetLastName & sInjury & " in the " & TeamList.Item(iTeam).GetTeamName & " " & iScore1 & "-" & iScore2 & " " & sResult & " the " & TeamList.Item(iOpp).GetTeamName & ". " & .GetLastName & " added"
                        bComma = False
                        If iAssists > 0 Then
                            sStory = sStory & " " & iAssists & " assists"
                            bComma = True
                        End If
                        If iRebounds > 0 Then
                            If bComma Then
                                sStory = sStory & ", "
                            End If
                            sStory = sStory & " " & iRebounds & " rebounds"
                            bComma = True
                        End If
                        If iSteals > 0 Then
                            If bComma Then
                                sStory = sStory & ", "
                            End If
                            sStory = sStory & " " & iSteals & " steals"
                            bComma = True
                        End If
                        If iBlocks > 0 Then
                            If bComma Then
                                sStory = sStory & ", "
                            End If
                            sStory = sStory & " " & iBlocks & " blocks"
                            bComma = True
                        End If
                        ' Shooting is reported as field goals made of attempted, for example "on 6
                        ' of 14 shooting".
                        sStory = sStory & " on " & iFGM & " of " & iFGA & " shooting."
                    ElseIf iCase = 2 Then
                        If iPoints >= 10 Then
                            sInjury = " poured in " & iPoints & " points"
                        ElseIf iPoints > 0 Then
                            sInjury = " scored only " & iPoints & " points"
                        Else
                            sInjury = " was held scoreless"
                        End If
                        ' Case 2 leaves out the score. When assists, rebounds, steals and blocks
                        ' total 5 or less, the story says the player added little; 3 assists and 2
                        ' rebounds total 5 and take that branch, while a total of 6 or more lists
                        ' the stats.
                        If iAssists + iRebounds + iSteals + iBlocks <= 5 Then
                            sStory = TeamList.Item(iTeam).GetTeamName & " " & LCase(ConvertFullPosition(.Position)) & " " & .GetFirstName & " " & .GetLastName & sInjury & " in the " & TeamList.Item(iTeam).GetTeamName & " " & sResult & " the " & TeamList.Item(iOpp).GetTeamName & " last night. " & .GetLastName & " struggled to add anything else posting a very pedestrian stat line."
                        Else
                            sStory = TeamList.Item(iTeam).GetTeamName & " " & LCase(ConvertFullPosition(.Position)) & " " & .GetFirstName & " " & .GetLastName & sInjury & " in the " & TeamList.Item(iTeam).GetTeamName & " " & sResult & " the " & TeamList.Item(iOpp).GetTeamName & " last night. " & .GetLastName & " also chipped in with"

                            bComma = False
                            If iAssists > 0 Then
                                sStory = sStory & " " & iAssists & " assists"
                                bComma = True
                            End If
                            If iRebounds > 0 Then
                                If bComma = True Then
                                    sStory = sStory & ", "
                                End If
                                sStory = sStory & " " & iRebounds & " rebounds"
                                bComma = True
                            End If
                            If iSteals > 0 Then
                                If bComma = True Then
                                    sStory = sStory & ", "
                                End If
                                sStory = sStory & " " & iSteals & " steals"
                                bComma = True
                            End If
                            If iBlocks > 0 Then
                                If bComma = True Then
                                    sStory = sStory & ", "
                                End If
                                sStory = sStory & " " & iBlocks & " blocks"
                                bComma = True
                            End If
                        End If
                    ElseIf iCase = 3 Then
                        If iPoints >= 10 Then
                            sInjury = " scored " & iPoints & " points"
                        ElseIf iPoints > 0 Then
                            sInjury = " scored only " & iPoints & " points"
                        Else
                            sInjury = " went without scoring"
                        End If
                        ' Case 3 puts shooting before the score, then lists the other stats after
                        ' "added" with the same separator rule.
                        sStory = .GetFirstName & " " & .GetLastName & sInjury & " on " & iFGM & " of " & iFGA & " shooting in the " & TeamList.Item(iTeam).GetTeamName & " " & iScore1 & "-" & iScore2 & " " & sResult & " the " & TeamList.Item(iOpp).GetTeamName & ". " & .GetLastName & " added"
                        bComma = False
                        If iAssists > 0 Then
                            sStory = sStory & " " & iAssists & " assists"
                            bComma = True
                        End If
                        If iRebounds > 0 Then
                            If bComma Then
                                sStory = sStory & ", "
                            End If
                            sStory = sStory & " " & iRebounds & " rebounds"
                            bComma = True
                        End If
                        If iSteals > 0 Then
                            If bComma Then
                                sStory = sStory & ", "
                            End If
                            sStory = sStory & " " & iSteals & " steals"
                            bComma = True
                        End If
                        If iBlocks > 0 Then
                            If bComma Then
                                sStory = sStory & ", "
                            End If
                            sStory = sStory & " " & iBlocks & " blocks"
                            bComma = True
                        End If
                    ElseIf iCase = 4 Then
                        If iPoints >= 10 Then
                            sInjury = " scored " & iPoints & " points"
                        ElseIf iPoints > 0 Then
                            sInjury = " was held to just " & iPoints & " points"
                        Else
                            sInjury = " went scoreless"
                        End If
                        ' Case 4 leads with minutes played; the scoring phrase and the stat list
                        ' follow.
                        sStory = .GetFirstName & " " & .GetLastName & " played " & iMinutes & " minutes in the " & TeamList.Item(iTeam).GetTeamName & " " & iScore1 & "-" & iScore2 & " " & sResult & " the " & TeamList.Item(iOpp).GetTeamName & ". " & .GetLastName & sInjury & " with"
                        bComma = False
                        If iAssists > 0 Then
                            sStory = sStory & " " & iAssists & " assists"
                            bComma = True
                        End If
                        If iRebounds > 0 Then
                            If bComma Then
                                sStory = sStory & ", "
                            End If
                            sStory = sStory & " " & iRebounds & " rebounds"
                            bComma = True
                        End If
                        If iSteals > 0 Then
                            If bComma Then
                                sStory = sStory & ", "
                            End If
                            sStory = sStory & " " & iSteals & " steals"
                            bComma = True
                        End If
                        If iBlocks > 0 Then
                            If bComma Then
                                sStory = sStory & ", "
                            End If
                            sStory = sStory & " " & iBlocks & " blocks"
                            bComma = True
                        End If
                    ElseIf iCase = 5 Then
                        ' Case 5 always writes the points, even zero, so the first listed stat
                        ' gets ", " directly rather than through bComma.
                        sStory = TeamList.Item(iTeam).GetTeamName & " " & LCase(ConvertFullPosition(.Position)) & " " & .GetFirstName & " " & .GetLastName & " hit " & iFGM & " of " & iFGA & " shots on his way to " & iPoints & " points"
                        bComma = False
                        If iAssists > 0 Then
                            sStory = sStory & ", " & iAssists & " assists"
                            bComma = True
                        End If
                        If iRebounds > 0 Then
                            If bComma Then
                                sStory = sStory & ", "
                            End If
                            sStory = sStory & " " & iRebounds & " rebounds"
                            bComma = True
                        End If
                        If iSteals > 0 Then
                            If bComma Then
                                sStory = sStory & ", "
                            End If
                            sStory = sStory & " " & iSteals & " steals"
                            bComma = True
                        End If
                        If iBlocks > 0 Then
                            If bComma Then
                                sStory = sStory & ", "
                            End If
                            sStory = sStory & " " & iBlocks & " blocks"
                            bComma = True
                        End If
                        ' Closes with the result and opponent but no score.
                        sStory = sStory & " as the " & TeamList.Item(iTeam).GetTeamName & " " & sResult & " the " & TeamList.Item(iOpp).GetTeamName & " last night."
                    End If
                End If

            End With

        End If

        With PlayerList.Item(iPID)
            ' The title reads first and last name, short position from ConvertPosition, then the
            ' credited team's name, joined by " - ".
            sTitle = .GetFirstName & " " & .GetLastName & " - " & ConvertPosition(.Position) & " - " & TeamList.Item(iTeam).GetTeamName
        End With

        'Write the transaction to the database
        insertList = New List(Of insertParameterSQLite)()
        ' Stories are dated to the day after the league's current GameDate.
        insertList.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 1})
        ' StoryType 5 marks game stories; in this module awards use 3 and transactions use 2.
        insertList.Add(New insertParameterSQLite With {.name = "@StoryType", .value = 5})
        insertList.Add(New insertParameterSQLite With {.name = "@Title", .value = sTitle})
        insertList.Add(New insertParameterSQLite With {.name = "@Story", .value = sStory})
        insertList.Add(New insertParameterSQLite With {.name = "@RefID", .value = PlayerList.Item(iPID).PlayerID})
        insertList.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = iTeam})
        ' MainTeam and SecondTeam both hold the credited team.
        insertList.Add(New insertParameterSQLite With {.name = "@SecondTeam", .value = iTeam})
        ' An iTeam up to League.NumTeams, or above 500, goes to league 1 with the team's
        ' DivisionID. Otherwise the player's own TeamID, not iTeam, chooses between league 2 when
        ' it is 64 or below, using the TeamList division, and league 3, whose division comes from
        ' GetEuroDivision(iTeam).
        If iTeam <= League.NumTeams Or iTeam > 500 Then
            insertList.Add(New insertParameterSQLite With {.name = "@League", .value = 1})
            insertList.Add(New insertParameterSQLite With {.name = "@Division", .value = TeamList.Item(iTeam).DivisionID})
        Else
            If PlayerList.Item(iPID).TeamID <= 64 Then
                insertList.Add(New insertParameterSQLite With {.name = "@League", .value = 2})
                insertList.Add(New insertParameterSQLite With {.name = "@Division", .value = TeamList.Item(iTeam).DivisionID})
            Else
                insertList.Add(New insertParameterSQLite With {.name = "@League", .value = 3})
                insertList.Add(New insertParameterSQLite With {.name = "@Division", .value = GetEuroDivision(iTeam)})
            End If
        End If
        ' Game stories store StoryValue 1, whereas award and transaction stories store the
        ' player's Credits.
        insertList.Add(New insertParameterSQLite With {.name = "@StoryValue", .value = 1})

        Dim sSql As String = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, SecondTeam, League, Division, StoryValue) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @League, @Division, @StoryValue)"
        ' Values travel as named parameters, so names and story text that contain quotes go into
        ' the SQL without manual escaping.
        g_gameDB.preparedInsert(sSql, insertList, Nothing)


    End Sub


    ''' <summary>
    ''' Inserts an award story (StoryType 3). sTitle is the award name, appended to the story after
    ''' "has been named"; the row's Title is built from the player's name, short position and
    ''' current team instead.
    ''' </summary>
    Sub MakeAwardStory(sTitle As String, iTeam As Integer, iPlayer As Integer)

        Dim insertList As New List(Of insertParameterSQLite)()
        Dim sSql As String

        insertList = New List(Of insertParameterSQLite)()
        insertList.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 1})
        insertList.Add(New insertParameterSQLite With {.name = "@StoryType", .value = 3})
        ' Title and story use the player's current TeamID, while MainTeam, SecondTeam and the
        ' league fields use iTeam, so the two can name different teams.
        insertList.Add(New insertParameterSQLite With {.name = "@Title", .value = PlayerList.Item(iPlayer).GetFirstName & " " & PlayerList.Item(iPlayer).GetLastName & " - " & ConvertPosition(PlayerList.Item(iPlayer).Position) & " - " & TeamList.Item(PlayerList.Item(iPlayer).TeamID).GetTeamName})
        insertList.Add(New insertParameterSQLite With {.name = "@Story", .value = TeamList.Item(PlayerList.Item(iPlayer).TeamID).GetTeamName & " " & LCase(ConvertFullPosition(PlayerList.Item(iPlayer).Position)) & " " & PlayerList.Item(iPlayer).GetFirstName & " " & PlayerList.Item(iPlayer).GetLastName & " has been named " & sTitle})
        insertList.Add(New insertParameterSQLite With {.name = "@RefID", .value = iPlayer})
        insertList.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = iTeam})
        insertList.Add(New insertParameterSQLite With {.name = "@SecondTeam", .value = iTeam})
        ' The league is chosen from iTeam alone: up to League.NumTeams is league 1, up to 64 is
        ' league 2, and anything above is league 3 with its division from GetEuroDivision. With
        ' NumTeams at 30, for example, team 45 gives league 2 and its TeamList DivisionID.
        If iTeam <= League.NumTeams Then
            insertList.Add(New insertParameterSQLite With {.name = "@League", .value = 1})
            insertList.Add(New insertParameterSQLite With {.name = "@Division", .value = TeamList.Item(iTeam).DivisionID})
        ElseIf iTeam <= 64 Then
            insertList.Add(New insertParameterSQLite With {.name = "@League", .value = 2})
            insertList.Add(New insertParameterSQLite With {.name = "@Division", .value = TeamList.Item(iTeam).DivisionID})
        Else
            insertList.Add(New insertParameterSQLite With {.name = "@League", .value = 3})
            insertList.Add(New insertParameterSQLite With {.name = "@Division", .value = GetEuroDivision(iTeam)})
        End If
        ' StoryValue carries the player's Credits.
        insertList.Add(New insertParameterSQLite With {.name = "@StoryValue", .value = PlayerList.Item(iPlayer).Credits})

        sSql = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, SecondTeam, League, Division, StoryValue) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @League, @Division, @StoryValue)"
        g_gameDB.preparedInsert(sSql, insertList, Nothing)

    End Sub

    ''' <summary>
    ''' Inserts a transaction story (StoryType 2) with caller-supplied text. The title shows "Free
    ''' Agent" when the player's TeamID is not positive, while iTeam still decides the league and
    ''' division.
    ''' </summary>
    Sub MakeTransactionStory(sStory As String, iTeam As Integer, iPlayer As Integer)
        Dim sSql As String
        Dim insertList As New List(Of insertParameterSQLite)()
        Dim sTitle As String
        Dim iLeague As Integer
        Dim iDivision As Integer

        If PlayerList.Item(iPlayer).TeamID > 0 Then
            sTitle = PlayerList.Item(iPlayer).GetFirstName & " " & PlayerList.Item(iPlayer).GetLastName & " - " & ConvertPosition(PlayerList.Item(iPlayer).Position) & " - " & TeamList.Item(PlayerList.Item(iPlayer).TeamID).GetTeamName
        Else
            sTitle = PlayerList.Item(iPlayer).GetFirstName & " " & PlayerList.Item(iPlayer).GetLastName & " - " & ConvertPosition(PlayerList.Item(iPlayer).Position) & " - " & "Free Agent"
        End If

        ' Uses the same league rule as MakeAwardStory, worked out first into iLeague and
        ' iDivision.
        If iTeam <= League.NumTeams Then
            iLeague = 1
            iDivision = TeamList.Item(iTeam).DivisionID
        ElseIf iTeam <= 64 Then
            iLeague = 2
            iDivision = TeamList.Item(iTeam).DivisionID
        Else
            iLeague = 3
            iDivision = GetEuroDivision(iTeam)
        End If

        'Write the transaction to the database
        insertList = New List(Of insertParameterSQLite)()
        ' When GameDate + 1 reaches 366, the Day is stored as 1 instead; game and award stories
        ' have no such wrap.
        If League.GameDate + 1 = 366 Then
            insertList.Add(New insertParameterSQLite With {.name = "@Day", .value = 1})
        Else
            insertList.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 1})
        End If
        insertList.Add(New insertParameterSQLite With {.name = "@StoryType", .value = 2})
        insertList.Add(New insertParameterSQLite With {.name = "@Title", .value = sTitle})
        insertList.Add(New insertParameterSQLite With {.name = "@Story", .value = sStory})
        insertList.Add(New insertParameterSQLite With {.name = "@RefID", .value = iPlayer})
        insertList.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = iTeam})
        insertList.Add(New insertParameterSQLite With {.name = "@SecondTeam", .value = iTeam})
        insertList.Add(New insertParameterSQLite With {.name = "@League", .value = iLeague})
        insertList.Add(New insertParameterSQLite With {.name = "@Division", .value = iDivision})
        ' As with awards, StoryValue is the player's Credits rather than the fixed 1 used for game
        ' stories.
        insertList.Add(New insertParameterSQLite With {.name = "@StoryValue", .value = PlayerList.Item(iPlayer).Credits})

        sSql = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, SecondTeam, League, Division, StoryValue) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @League, @Division, @StoryValue)"
        g_gameDB.preparedInsert(sSql, insertList, Nothing)

    End Sub

End Module
