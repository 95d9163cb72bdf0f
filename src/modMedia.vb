' Turns a player event, chosen by iType, into media fallout for that player's team. GenMedia first
' skips players with no team, an injury, or an inactive flag on a league team. It then checks the
' MediaNews table and drops the event if a story with the same story value for that player is
' dated within the last 30 days. If the team is human-owned and its GM is human, it writes an
' email into that GM's owner database asking for a comment. Otherwise it rolls random outcomes
' that pick a press story and change the player's Rhythm and attitude fields, then stores the
' story in MediaNews in the shared game database.
Imports ElectricUI.Au

Module modMedia
    ''' <summary>
    ''' iPlayer is used both as the PlayerList index and as the RefID stored on MediaNews rows and
    ''' Player on emails. iType selects the event from 1 to 10; any other value leaves the story
    ''' value at 0 and matches no branch below.
    ''' </summary>
    Public Sub GenMedia(iPlayer As Integer, iType As Integer)
        Dim bNewStory As Boolean
        Dim i As Integer
        Dim x As Integer
        Dim iTeam As Integer
        Dim z As Integer
        Dim sSQL As String
        Dim iDay As Integer
        Dim sNotify As String
        Dim sSubject As String
        Dim sMessage As String
        Dim sAction As String
        Dim sStory As String
        Dim iMediaInterviewDays As Integer
        Dim insertParams As New List(Of DataAccess.insertParameterSQLite)
        Dim dbResults As New List(Of Dictionary(Of String, Object))

        ' Maps iType to the StoryValue written to MediaNews. The duplicate check further down
        ' compares against this same value, so changing a mapping also changes which earlier
        ' stories block a new one.
        If iType = 1 Then
            i = 16 'Trade Request
        ElseIf iType = 2 Then
            i = 13
        ElseIf iType = 3 Then
            i = 6
        ElseIf iType = 4 Then
            i = 8 'Hot Streak
        ElseIf iType = 5 Then
            i = 7 'Cold Streak
        ElseIf iType = 6 Then
            i = 15
        ElseIf iType = 7 Then
            i = 11 'Playing Time
        ElseIf iType = 8 Then
            i = 12
        ElseIf iType = 9 Then
            i = 9
        ElseIf iType = 10 Then
            i = 14 'Trade Rumor
        End If

        ' Players with no team or an injury get nothing. Inactive players on a league team, with
        ' TeamID no greater than NumTeams, also get nothing. For example, TeamID 0 is dropped here
        ' whatever its other flags are.
        If PlayerList(iPlayer).TeamID = 0 Or PlayerList(iPlayer).InjuryID > 0 Then
        ElseIf PlayerList(iPlayer).TeamID <= League.NumTeams And PlayerList(iPlayer).Inactive = True Then
        Else
            ' The team is captured once and used for every lookup below. The later writes to
            ' PlayerList do not move the player, so this stays consistent within the call.
            iTeam = PlayerList(iPlayer).TeamID
            bNewStory = True
            ' Loads every earlier MediaNews row about this player. Only the non-human branch at
            ' the end of this method writes MediaNews rows, so only those stories are counted
            ' here.
            dbResults = g_gameDB.loadDataListSQL("SELECT * FROM MediaNews WHERE RefID = " & iPlayer)
            For Each dataRow In dbResults
                ' The row values come back as Object and are compared through late binding. A row
                ' blocks the story when it has the same story value and its Day is at most 30
                ' behind GameDate. With GameDate 100, a row dated 75 gives 25, which blocks, while
                ' one dated 65 gives 35, which does not. Stories are stored with future days
                ' (GameDate+1 to +6), so a recent row can give a negative difference, and that
                ' also blocks.
                If dataRow("StoryValue") = i And League.GameDate - dataRow("Day") <= 30 Then
                    bNewStory = False
                End If
            Next

            ' Any single matching row is enough to suppress both the email and the press story.
            If bNewStory = False Then
            Else
                If iType = 1 Then
                    ' The toast is shown only for trade requests, and it is shown whichever branch
                    ' below handles the team.
                    sNotify = "The agent for " & PlayerList(iPlayer).GetFirstName & " " & PlayerList(iPlayer).GetLastName & " leaks trade request"
                    ' Backslashes are escaped before apostrophes so the text survives inside a
                    ' single-quoted JavaScript literal. If the order were reversed, the backslash
                    ' added for each apostrophe would be doubled and would end the string early.
                    g_webUI.executeJavaScript("newsnotifyToast('" & sNotify.Replace("\", "\\").Replace("'", "\'") & "')")
                End If

                ' Both the team flag and the GM's own IsHuman must be true for the email path.
                ' Every other team takes the Else branch, where the GM's reply is resolved
                ' randomly and published as a story.
                If TeamList(iTeam).HumanOwned = True And NonPlayerList(TeamList(iTeam).GMID).IsHuman = True Then
                    ' The sound plays only when the GM receiving the email is the user currently
                    ' loaded.
                    If EmailSoundPlay = True And UserLoaded = NonPlayerList(TeamList(iTeam).GMID).NonPlayerID Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If

                    ' z selects one of five wordings for hot and cold streaks. The other types
                    ' build a fixed message and ignore it.
                    z = RandomRange(1, 5)
                    If iType = 1 Then
                        sSubject = PlayerList(iPlayer).GetFirstName & " " & PlayerList(iPlayer).GetLastName & " demands trade"
                        ' Each message embeds an anchor tag carrying the player's ID and the
                        ' player-link class, built around the first name. The trade rumor message
                        ' uses the full name instead.
                        sMessage = "<a playerID=" & PlayerList(iPlayer).PlayerID & " class='player-link'>" & PlayerList(iPlayer).GetFirstName & "</a> told me yesterday he has had it with you and your organization and wants out. What do you think of his demand to be moved?"
                        ' sAction is stored in the email's Type column and tags which kind of
                        ' media request the email is.
                        sAction = "media_trade"
                    ElseIf iType = 2 Then

                    ElseIf iType = 3 Then

                    ElseIf iType = 4 Then
                        ' Hot and cold streak emails share this subject format and differ only in
                        ' the message text and the action tag.
                        sSubject = "Comment wanted RE: " & PlayerList(iPlayer).GetFirstName & " " & PlayerList(iPlayer).GetLastName
                        If z = 1 Then
                            sMessage = "<a playerID=" & PlayerList(iPlayer).PlayerID & " class='player-link'>" & PlayerList(iPlayer).GetFirstName & "</a> has been lights out recently and I'm going to feature him in tomorrow's column. Care to comment on his recent fantastic play?"
                        ElseIf z = 2 Then
                            sMessage = "<a playerID=" & PlayerList(iPlayer).PlayerID & " class='player-link'>" & PlayerList(iPlayer).GetFirstName & "</a> is on a tear lately and he's going to be the subject of my blog post tomorrow. Care to comment on his tremendous play?"
                        ElseIf z = 3 Then
                            sMessage = "I'm sure I don't have to tell you how good <a playerID=" & PlayerList(iPlayer).PlayerID & " class='player-link'>" & PlayerList(iPlayer).GetFirstName & "</a> has been recently. Do you have comment on his hot streak?"
                        ElseIf z = 4 Then
                            sMessage = "<a playerID=" & PlayerList(iPlayer).PlayerID & " class='player-link'>" & PlayerList(iPlayer).GetFirstName & "</a> looks really good out there lately. I will be talking about him on the podcast this week - do you have any comments?"
                        ElseIf z = 5 Then
                            sMessage = "<a playerID=" & PlayerList(iPlayer).PlayerID & " class='player-link'>" & PlayerList(iPlayer).GetFirstName & "</a> has been a total stud recently. You've gotta be pretty thrilled with his play, right?"
                        End If
                        sAction = "media_hot"
                    ElseIf iType = 5 Then
                        sSubject = "Comment wanted RE: " & PlayerList(iPlayer).GetFirstName & " " & PlayerList(iPlayer).GetLastName
                        If z = 1 Then
                            sMessage = "I hate to say it but <a playerID=" & PlayerList(iPlayer).PlayerID & " class='player-link'>" & PlayerList(iPlayer).GetFirstName & "</a> has really been struggling lately. What do you have to say about his recent poor play?"
                        ElseIf z = 2 Then
                            sMessage = "It is pretty clear that <a playerID=" & PlayerList(iPlayer).PlayerID & " class='player-link'>" & PlayerList(iPlayer).GetFirstName & "</a> is going though a rough patch here. Your comments?"
                        ElseIf z = 3 Then
                            sMessage = "I don't know a nice way to say this but <a playerID=" & PlayerList(iPlayer).PlayerID & " class='player-link'>" & PlayerList(iPlayer).GetFirstName & "</a> just stinks lately. What's going on with him?"
                        ElseIf z = 4 Then
                            sMessage = "<a playerID=" & PlayerList(iPlayer).PlayerID & " class='player-link'>" & PlayerList(iPlayer).GetFirstName & "</a> has been pretty bad recently. I'm going to be writing about him tomorrow in the paper so is there anything you have to say?"
                        ElseIf z = 5 Then
                            sMessage = "I would say that <a playerID=" & PlayerList(iPlayer).PlayerID & " class='player-link'>" & PlayerList(iPlayer).GetFirstName & "</a> has been bad lately but that would be an understatement. What do you have to say about him?"
                        End If
                        sAction = "media_cold"
                    ElseIf iType = 6 Then

                    ElseIf iType = 7 Then
                        sSubject = PlayerList(iPlayer).GetFirstName & " " & PlayerList(iPlayer).GetLastName & " blasts coach over playing time"
                        sMessage = "<a playerID=" & PlayerList(iPlayer).PlayerID & " class='player-link'>" & PlayerList(iPlayer).GetFirstName & "</a> made some very unflattering comments to me regarding his playing time after yesterday's game. Would you care to comment on them?"
                        sAction = "media_pt"
                    ElseIf iType = 8 Then

                    ElseIf iType = 9 Then

                    ElseIf iType = 10 Then
                        sSubject = "Trade rumor"
                        sMessage = "My sources tell me that you've been letting other GMs know that <a playerID=" & PlayerList(iPlayer).PlayerID & " class='player-link'>" & PlayerList(iPlayer).GetFirstName & " " & PlayerList(iPlayer).GetLastName & "</a> is on the trade block. Is that true and does he know about it?"
                        sAction = "media_rumor"
                    End If

                    ' A fresh list is built so that no parameters from an earlier use carry over
                    ' into this insert.
                    insertParams = New List(Of DataAccess.insertParameterSQLite)
                    ' The sender is shown as the team's city name followed by " News".
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@From", .value = TeamList(iTeam).GetCityName & " News"})
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@Subject", .value = sSubject})
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@Message", .value = sMessage})
                    ' The email is dated the day after the current game date.
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@Day", .value = League.GameDate + 1})
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@UserID", .value = NonPlayerList(TeamList(iTeam).GMID).NonPlayerID})
                    ' ActionNeeded 1 with ActionTaken 0 and Read 0 stores the email as unread and
                    ' still awaiting the GM's response.
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@ActionNeeded", .value = 1})
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@Read", .value = 0})
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@Player", .value = iPlayer})
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = iTeam})
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@Type", .value = sAction})

                    ' From is bracketed because FROM is an SQL keyword and would otherwise break
                    ' the statement.
                    sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    ' The email goes to the owner database indexed by the GM's NonPlayerID, not to
                    ' the shared game database used for MediaNews.
                    g_ownerDB(NonPlayerList(TeamList(iTeam).GMID).NonPlayerID).preparedInsert(sSQL, insertParams)
                Else
                    ' By default the story is dated the next day. Hot and cold streaks overwrite
                    ' this with a random offset below.
                    iDay = League.GameDate + 1
                    ' This first 1 to 100 roll picks the tone of the GM's reply in every branch.
                    ' Many branches then reuse the variable for a second, independent roll that
                    ' sets the stat changes.
                    iMediaInterviewDays = RandomRange(1, 100)

                    If iType = 1 Then
                        ' Rolls up to 15 give a conciliatory meeting, 16 to 85 give a tight-lipped
                        ' reply, and 86 and up give public criticism of the player.
                        If iMediaInterviewDays <= 15 Then
                            sStory = "General Manager " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " met with " & PlayerList(iPlayer).GetLastName & " regarding his demand to be traded. Reports are that " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " spent the meeting discussing all options and left hopeful that a trade will not be necessary."
                            ' In the second roll, up to 5 sets AttitudeO outright to 40 and 6 to
                            ' 25 adds 5. A roll of 95 or higher sets Rhythm to -2, and 26 to 94
                            ' changes nothing.
                            iMediaInterviewDays = RandomRange(1, 100)
                            If iMediaInterviewDays <= 5 Then
                                PlayerList(iPlayer).AttitudeO = 40
                            ElseIf iMediaInterviewDays <= 25 Then
                                PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO + 5
                            ElseIf iMediaInterviewDays >= 95 Then
                                PlayerList(iPlayer).Rhythm = -2
                            End If
                        ElseIf iMediaInterviewDays <= 85 Then
                            sStory = "General Manager " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " was tight lipped when questioned regarding " & PlayerList(iPlayer).GetLastName & "'s demand to be traded. " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " said that he will meet with " & PlayerList(iPlayer).GetLastName & " and his agent shortly to discuss the situation."
                            ' A tight-lipped reply costs one Rhythm point and leaves attitude as
                            ' it was.
                            PlayerList(iPlayer).Rhythm -= 1
                            PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO 'No change. 
                        Else
                            sStory = TeamList(iTeam).GetTeamName & " General Manager " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " told the media that " & PlayerList(iPlayer).GetLastName & "'s public trade demand was 'completely unprofessional' and suggested that perhaps a parting of the ways is in everyone's best interest."
                            ' Second roll after the criticism: up to 5 sets Rhythm to -3 and
                            ' AttitudeO to 1. A roll of 6 to 25 lowers Rhythm by 2 and caps
                            ' AttitudeO at 5. A roll of 26 to 95 lowers Rhythm by 1 and trims
                            ' attitude. Anything above 95 sets AttitudeO to 40.
                            iMediaInterviewDays = RandomRange(1, 100)
                            If iMediaInterviewDays <= 5 Then
                                PlayerList(iPlayer).Rhythm = -3
                                PlayerList(iPlayer).AttitudeO = 1
                            ElseIf iMediaInterviewDays <= 25 Then
                                PlayerList(iPlayer).Rhythm = PlayerList(iPlayer).Rhythm - 2
                                ' This is a cap, not a subtraction: 12 becomes 5, while 3 stays at
                                ' 3.
                                If PlayerList(iPlayer).AttitudeO > 5 Then PlayerList(iPlayer).AttitudeO = 5
                            ElseIf iMediaInterviewDays <= 95 Then
                                PlayerList(iPlayer).Rhythm -= 1
                                ' Subtracts 5 only when AttitudeO is above 5. For example, 8
                                ' becomes 3, but 4 stays at 4, so this step never drives it to
                                ' zero or below.
                                If PlayerList(iPlayer).AttitudeO > 5 Then PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO - 5
                            Else
                                PlayerList(iPlayer).AttitudeO = 40
                            End If
                        End If
                    ElseIf iType = 2 Then

                    ElseIf iType = 3 Then

                    ElseIf iType = 4 Then
                        ' z is reused here as a day offset, so the story appears 1 to 6 days
                        ' ahead. With GameDate 100 and z 4, the story is dated 104.
                        z = RandomRange(1, 6)
                        iDay = League.GameDate + z
                        If iMediaInterviewDays <= 15 Then
                            sStory = PlayerList(iPlayer).GetLastName & " has played very well recently and has received high praise from nearly everyone. However GM " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " has tried to downplay " & PlayerList(iPlayer).GetLastName & "'s recent surge. " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " said he was very happy with the recent level of play but needs to see it on a consistent basis."
                            PlayerList(iPlayer).Rhythm = PlayerList(iPlayer).Rhythm 'No change.
                            ' The downplaying reply costs one point of AttitudeO and leaves Rhythm
                            ' unchanged.
                            PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO - 1
                        ElseIf iMediaInterviewDays <= 85 Then
                            sStory = "Reporters mentioned how well " & PlayerList(iPlayer).GetLastName & " has played of late to General Manager " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & ". He agreed but did not seem as impressed. 'We expect that kind of play from " & PlayerList(iPlayer).GetFirstName & ". There's no reason he can't play like that all the time.' said " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & "."
                            PlayerList(iPlayer).Rhythm -= 1
                            PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO 'No change
                        Else
                            sStory = TeamList(iTeam).GetTeamName & " General Manager " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " couldn't say enough to reporters about " & PlayerList(iPlayer).GetLastName & "'s recent play. 'He's been rock solid lately' said " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " 'A big reason for the success we have'."
                            ' The variable is rerolled over 1 to 3 and used as the Rhythm penalty,
                            ' so Rhythm 0 with a roll of 2 becomes -2. The same branch still adds
                            ' one point of attitude.
                            iMediaInterviewDays = RandomRange(1, 3)
                            PlayerList(iPlayer).Rhythm = PlayerList(iPlayer).Rhythm - iMediaInterviewDays
                            PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO + 1
                        End If
                    ElseIf iType = 5 Then
                        ' Cold streak stories use the same 1 to 6 day offset as hot streaks.
                        z = RandomRange(1, 6)
                        iDay = League.GameDate + z
                        ' The split differs from hot streaks: up to 30 gives support, 31 to 90
                        ' gives an unconcerned reply, and 91 and up gives public criticism.
                        If iMediaInterviewDays <= 30 Then
                            sStory = PlayerList(iPlayer).GetLastName & " has really been struggling as of late and both the fans and media have noticed. To his credit GM " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " has remained positive and in supportive of " & PlayerList(iPlayer).GetLastName & ". 'He's slumping right now but he'll come around' said " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & ". 'It's just going to take some time and patience."
                            ' After a supportive reply, a second roll up to 25 adds 2 Rhythm, 26
                            ' to 50 removes 1, and the rest leave Rhythm alone. AttitudeO rises by
                            ' 1 in every case.
                            iMediaInterviewDays = RandomRange(1, 100)
                            If iMediaInterviewDays <= 25 Then
                                PlayerList(iPlayer).Rhythm = PlayerList(iPlayer).Rhythm + 2
                            ElseIf iMediaInterviewDays <= 50 Then
                                PlayerList(iPlayer).Rhythm -= 1
                            Else
                                PlayerList(iPlayer).Rhythm = PlayerList(iPlayer).Rhythm
                            End If
                            PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO + 1
                        ElseIf iMediaInterviewDays <= 90 Then
                            sStory = TeamList(iTeam).GetTeamName & " General Manager " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " was questioned on " & PlayerList(iPlayer).GetLastName & "'s recent slump but did not seem all that concerned. He should be able to get back on track shortly."
                            ' Same pattern as the supportive case but milder: up to 25 adds 1
                            ' Rhythm, 26 to 50 removes 1, and the rest change nothing.
                            iMediaInterviewDays = RandomRange(1, 100)
                            If iMediaInterviewDays <= 25 Then
                                PlayerList(iPlayer).Rhythm = PlayerList(iPlayer).Rhythm + 1
                            ElseIf iMediaInterviewDays <= 50 Then
                                PlayerList(iPlayer).Rhythm -= 1
                            Else
                                PlayerList(iPlayer).Rhythm = PlayerList(iPlayer).Rhythm
                            End If
                            PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO 'No change
                        Else
                            sStory = PlayerList(iPlayer).GetFirstName & " " & PlayerList(iPlayer).GetLastName & " has really been below his calibur of play as of late and everyone has noticed, including " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & ". 'Look, he's played poorly and he needs to pick it up here. We can't make excuses - the numbers don't lie' said " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " to media members. We'll see how those comments sit with " & PlayerList(iPlayer).GetLastName & "."
                            ' After public criticism, up to 25 adds 3 Rhythm, 26 to 50 removes 2,
                            ' and the rest remove 1. AttitudeO always drops by 1 in this branch.
                            iMediaInterviewDays = RandomRange(1, 100)
                            If iMediaInterviewDays <= 25 Then
                                PlayerList(iPlayer).Rhythm = PlayerList(iPlayer).Rhythm + 3
                            ElseIf iMediaInterviewDays <= 50 Then
                                PlayerList(iPlayer).Rhythm = PlayerList(iPlayer).Rhythm - 2
                            Else
                                PlayerList(iPlayer).Rhythm -= 1
                            End If
                            PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO - 1
                        End If
                    ElseIf iType = 6 Then

                    ElseIf iType = 7 Then
                        ' Rolls up to 30 give a meeting, 31 to 90 give a private no-comment, and
                        ' 91 and up give a public exchange. The head coach named in the story is
                        ' the one returned by GetCoachID(1).
                        If iMediaInterviewDays <= 30 Then
                            sStory = PlayerList(iPlayer).GetLastName & " has made it known to the organization that he is not happy with his playing time. General Manager " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " met with " & PlayerList(iPlayer).GetLastName & " and Head Coach " & NonPlayerList(TeamList(iTeam).GetCoachID(1)).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GetCoachID(1)).GetLastName & " and reports are that he could see some more playing time in the near future."
                            ' A second roll up to 15 costs every other rostered player one
                            ' AttitudeO point. The player himself gains a point in any case.
                            iMediaInterviewDays = RandomRange(1, 100)
                            If iMediaInterviewDays <= 15 Then 'The coach bought his line so other players will get upset
                                'Other teammates get upset team wide
                                For x = 1 To TeamList(iTeam).NumPlayers
                                    ' Teammates are compared by player ID, so the player who
                                    ' complained is skipped even though he is on the roster being
                                    ' walked.
                                    If TeamList(iTeam).GetCurrentPlayers(x) <> iPlayer Then
                                        PlayerList(TeamList(iTeam).GetCurrentPlayers(x)).AttitudeO = PlayerList(TeamList(iTeam).GetCurrentPlayers(x)).AttitudeO - 1
                                    End If
                                Next
                            End If
                            PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO + 1
                        ElseIf iMediaInterviewDays <= 90 Then
                            sStory = PlayerList(iPlayer).GetLastName & " went public with his complaints about his playing time this week but General Manager " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " didn't take the bait. 'That's something we'll discuss privately' was all the comment he would make."
                            ' A no-comment reply costs the player one AttitudeO point on a second
                            ' roll of 25 or lower, and nothing otherwise.
                            iMediaInterviewDays = RandomRange(1, 100)
                            If iMediaInterviewDays <= 25 Then
                                PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO - 1
                            End If
                        Else
                            sStory = PlayerList(iPlayer).GetLastName & " tried to use the power of social media to criticize Head Coach " & NonPlayerList(TeamList(iTeam).GetCoachID(1)).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GetCoachID(1)).GetLastName & " but General Manager " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " fired right back saying '" & PlayerList(iPlayer).GetFirstName & " gets paid to be a professional athlete. Maybe he'll start acting like one.' The very public exchange could be the beginning of fireworks here."
                            ' After the public exchange, a roll up to 15 gives every teammate
                            ' except the player one point of AttitudeO.
                            iMediaInterviewDays = RandomRange(1, 100)
                            If iMediaInterviewDays <= 15 Then
                                For x = 1 To TeamList(iTeam).NumPlayers
                                    If TeamList(iTeam).GetCurrentPlayers(x) <> iPlayer Then
                                        PlayerList(TeamList(iTeam).GetCurrentPlayers(x)).AttitudeO = PlayerList(TeamList(iTeam).GetCurrentPlayers(x)).AttitudeO + 1
                                    End If
                                Next
                            End If
                            ' A separate roll sets the player's own loss. Up to 25 costs 1, 26 to
                            ' 95 costs 2, and 96 to 98 costs 5. Rolls of 99 and up cost 15 when
                            ' AttitudeO is above 15 and otherwise set it to 1, so 20 becomes 5 and
                            ' 12 becomes 1.
                            iMediaInterviewDays = RandomRange(1, 100)
                            If iMediaInterviewDays <= 25 Then
                                PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO - 1
                            ElseIf iMediaInterviewDays <= 95 Then
                                PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO - 2
                            ElseIf iMediaInterviewDays <= 98 Then
                                PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO - 5
                            ElseIf PlayerList(iPlayer).AttitudeO > 15 Then
                                PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO - 15 'Rocket back to grunt level                             
                            Else
                                PlayerList(iPlayer).AttitudeO = 1 'Give the finger
                            End If
                        End If
                    ElseIf iType = 8 Then

                    ElseIf iType = 9 Then

                    ElseIf iType = 10 Then
                        ' Both conditions must hold for a denial. A player below 30 AttitudeO
                        ' falls through with the same roll, so a roll of 40 with AttitudeO 25
                        ' takes the no-comment branch instead.
                        If iMediaInterviewDays <= 50 And PlayerList(iPlayer).AttitudeO >= 30 Then
                            sStory = "A report surfaced yesterday that the " & TeamList(iTeam).GetTeamName & " are shopping " & PlayerList(iPlayer).GetLastName & ". General Manager " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " was questioned about it and said 'It's a flat out lie. There's no truth to that rumor'."
                            ' This caps Rhythm at -1: a value of 2 becomes -1, while -3 stays at
                            ' -3.
                            If PlayerList(iPlayer).Rhythm > -1 Then PlayerList(iPlayer).Rhythm = -1
                            iMediaInterviewDays = RandomRange(1, 100)
                            ' On a second roll of 5 or lower the denial costs 10 AttitudeO, and
                            ' there is no floor on this step.
                            If iMediaInterviewDays <= 5 Then
                                PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO - 10
                            Else
                                PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO
                            End If
                        ElseIf iMediaInterviewDays <= 80 Then
                            sStory = "Trade rumors have been flying on the internet about " & PlayerList(iPlayer).GetLastName & ". A spokesperson for the " & TeamList(iTeam).GetTeamName & " said the team has no comment on the rumors but without a denial from someone in management the rumors are likely to continue."
                            PlayerList(iPlayer).Rhythm = PlayerList(iPlayer).Rhythm
                            ' The no-comment branch costs one point of AttitudeO and leaves Rhythm
                            ' as it is.
                            PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO - 1
                        Else
                            sStory = TeamList(iTeam).GetTeamName & " General Manager " & NonPlayerList(TeamList(iTeam).GMID).GetFirstName & " " & NonPlayerList(TeamList(iTeam).GMID).GetLastName & " admitted he has had trade talks surrounding " & PlayerList(iPlayer).GetFirstName & " " & PlayerList(iPlayer).GetLastName & ". 'Yeah, we've discussed that but we discuss possibilites about many players. It doesn't mean a trade is in the works'."
                            ' This puts a floor of 1 under Rhythm: -2 becomes 1, while 3 stays at
                            ' 3.
                            If PlayerList(iPlayer).Rhythm < 1 Then PlayerList(iPlayer).Rhythm = 1
                            ' After the admission, a second roll up to 5 subtracts 10 only when
                            ' AttitudeO is above 10. A roll of 95 or higher lifts AttitudeO to at
                            ' least 30. Any other roll raises AttitudeT and AttitudeC by 5 each
                            ' instead of AttitudeO.
                            iMediaInterviewDays = RandomRange(1, 100)
                            If iMediaInterviewDays <= 5 Then
                                If PlayerList(iPlayer).AttitudeO > 10 Then PlayerList(iPlayer).AttitudeO = PlayerList(iPlayer).AttitudeO - 10
                            ElseIf iMediaInterviewDays >= 95 Then
                                If PlayerList(iPlayer).AttitudeO < 30 Then PlayerList(iPlayer).AttitudeO = 30
                            Else
                                PlayerList(iPlayer).AttitudeT = PlayerList(iPlayer).AttitudeT + 5
                                PlayerList(iPlayer).AttitudeC = PlayerList(iPlayer).AttitudeC + 5
                            End If
                        End If
                    End If

                    ' The story row is built after all stat changes, using iDay as set for this
                    ' type: the next day, or GameDate plus z for streaks.
                    insertParams = New List(Of DataAccess.insertParameterSQLite)
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@Day", .value = iDay})
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@StoryType", .value = 3})
                    If PlayerList(iPlayer).TeamID > 0 Then
                        ' The title reads first and last name, then the converted position, then
                        ' the team name for the player's current TeamID.
                        insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@Title", .value = PlayerList(iPlayer).GetFirstName & " " & PlayerList(iPlayer).GetLastName & " - " & ConvertPosition(PlayerList(iPlayer).Position) & " - " & TeamList(PlayerList(iPlayer).TeamID).GetTeamName})
                    Else
                        insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@Title", .value = PlayerList(iPlayer).GetFirstName & " " & PlayerList(iPlayer).GetLastName & " - " & ConvertPosition(PlayerList(iPlayer).Position) & " - " & "Free Agent"})
                    End If
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@Story", .value = sStory})
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@RefID", .value = iPlayer})
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@MainTeam", .value = iTeam})
                    ' MainTeam and SecondTeam both receive the player's team, because these
                    ' stories involve only one club.
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@SecondTeam", .value = iTeam})
                    ' League is derived from the team index. With NumTeams at 30, team 12 gets
                    ' league 1, team 45 gets league 2, and team 70 gets league 3, where the
                    ' division comes from GetEuroDivision rather than from TeamList.
                    If iTeam <= League.NumTeams Then
                        insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@League", .value = 1})
                        insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@Division", .value = TeamList(iTeam).DivisionID})
                    ElseIf iTeam <= 64 Then
                        insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@League", .value = 2})
                        insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@Division", .value = TeamList(iTeam).DivisionID})
                    Else
                        insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@League", .value = 3})
                        insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@Division", .value = GetEuroDivision(iTeam)})
                    End If
                    ' Storing i here is what lets the 30-day check at the top block a repeat of
                    ' this event for the same player.
                    insertParams.Add(New DataAccess.insertParameterSQLite() With {.name = "@StoryValue", .value = i})
                    sSQL = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, SecondTeam, League, Division, StoryValue) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @League, @Division, @StoryValue)"
                    ' The story goes into the shared game database, unlike the GM email, which is
                    ' written to the owner database.
                    g_gameDB.preparedInsert(sSQL, insertParams)
                End If
            End If
        End If
    End Sub
End Module
