' Runs the post-game bookkeeping for the simulation engine: it adjusts player attitudes after a
' finished game and records a championship result. UpdatePlayerIntangibles reads the final score
' from mWorking, the box score from mStats and the lineup from mPlayers for both sides and twelve
' slots each, and changes player records in PlayerList. It can queue media items, show an in-app
' toast, insert incident emails into an owner database and play a sound. A second loop then clamps
' every attitude into range. UpdateDB writes one Champions row to the game database using HomeID,
' so HomeID must be set before it is called.
Imports ElectricUI.Au.DataAccess
Imports ElectricUI.Au.Media
Imports QlmLicenseLib

Partial Public Class CSimEngine

    ''' <summary>
    ''' Sets the league for UpdateDB: 1 to 32 gives LeagueID 1, 33 to 64 gives 2, anything higher
    ''' gives 3, and only above 64 does the champion name get a conference suffix.
    ''' </summary>
    Public HomeID As Integer
#Region "Post Game Processing"
    ''' <summary>
    ''' Works out three attitude values per player: AttitudeO from the result, AttitudeT from
    ''' locker-room conflict with the position's primary player, and AttitudeC from minutes played
    ''' against what the player expected; the values are clamped only after every player has been
    ''' processed.
    ''' </summary>
    Private Sub UpdatePlayerIntangibles()

        'Here we handle intangibles that are situational to the game itself.

        Dim DBCommand As String
        ' Reused for every incident email and replaced with a fresh list before each one, so
        ' parameters from an earlier email never carry over.
        Dim Parameters As New List(Of insertParameterSQLite)

        Dim i As Integer
        Dim j As Integer
        Dim rnd As Integer
        ' Expected seconds on court for the current player; set in the Credits block and read both
        ' by the grievance check and by the AttitudeC change further down.
        Dim intResult As Integer
        Dim intChange As Integer
        Dim boolEligible As Boolean
        Dim tempAttitude As Integer

        ' Side 0 is scored as the home team and side 1 as the away team in every score comparison
        ' below; slots run 1 to 12.
        For i = 0 To 1
            For j = 1 To 12
                Dim tPlayer As clsPlayer = PlayerList.Item(mPlayers(i, j).PlayerID)

                ' A roll at or under PlayForWinner moves AttitudeO by one, so PlayForWinner 30
                ' gives a 30% chance; a tied score falls into the Else branch, the same as an away
                ' win.
                rnd = RandomRange(1, 100)
                If rnd <= tPlayer.PlayForWinner Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        If i = 0 Then
                            tPlayer.AttitudeO += 1
                        Else
                            tPlayer.AttitudeO -= 1
                        End If
                    Else
                        If i = 1 Then
                            tPlayer.AttitudeO += 1
                        Else
                            tPlayer.AttitudeO -= 1
                        End If
                    End If
                End If

                ' Only players with at least 930 Credits get the minutes expectation, the
                ' grievance check and the AttitudeC change; everyone else gets just the AttitudeO
                ' roll and the clamping.
                If tPlayer.Credits >= 930 Then
                    ' PlayingTime bands become expected seconds: 80 or more gives 1800, 60 to 79
                    ' gives 900, 40 to 59 gives 600, 20 to 39 gives 180, and below 20 gives 0.
                    If tPlayer.PlayingTime >= 80 Then
                        intResult = 1800
                    ElseIf tPlayer.PlayingTime >= 60 And tPlayer.PlayingTime < 80 Then
                        intResult = 900
                    ElseIf tPlayer.PlayingTime >= 40 And tPlayer.PlayingTime < 60 Then
                        intResult = 600
                    ElseIf tPlayer.PlayingTime >= 20 And tPlayer.PlayingTime < 40 Then
                        intResult = 180
                    Else
                        intResult = 0
                    End If

                    ' An injured player expects nothing, and a healthy player aged 25 or younger
                    ' expects half, truncated: PlayingTime 70 gives 900, which becomes 450.
                    If tPlayer.InjuryID > 0 Then
                        intResult = 0
                    ElseIf tPlayer.Age <= 25 Then
                        intResult = Int(intResult * 0.5)
                    End If

                    intChange = 0
                    boolEligible = False
                    ' A grievance needs a loss for this player's side, fewer seconds than expected
                    ' and at most four fouls; with an expectation of 0 the seconds test can only
                    ' pass for a negative SecondsPlayed.
                    If i = 0 Then
                        If mWorking.ScoreHome < mWorking.ScoreAway And mStats(i, j).SecondsPlayed < intResult And mStats(i, j).Fouls <= 4 Then
                            boolEligible = True
                        End If
                    Else
                        If mWorking.ScoreAway < mWorking.ScoreHome And mStats(i, j).SecondsPlayed < intResult And mStats(i, j).Fouls <= 4 Then
                            boolEligible = True
                        End If
                    End If

                    If boolEligible = True Then
                        rnd = RandomRange(1, 100)
                        ' The chance of a postgame quote is (100 - Personality) / 4, truncated:
                        ' Personality 20 gives 20 in 100, Personality 100 gives none.
                        If rnd <= Int((100 - PlayerList.Item(mPlayers(i, j).PlayerID).Personality) / 4) Then
                            GenMedia(mPlayers(i, j).PlayerID, eMediaType.Quote_Postgame)
                        End If

                        'Compare the primary striker for this position to this player.
                        If mPlayers(i, j).PlayerID <> TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1) Then
                            ' This runs only when the player is not the entry in column 1 of the
                            ' team's sub matrix for his position; that entry is the rival used in
                            ' both incident branches.
                            Dim playerDestiny = tPlayer.Destiny
                            Dim strikerDestiny = PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).Destiny

                            ' The destiny comparison picks the branch: a problem always produces
                            ' the harsher incident, otherwise a personality roll decides whether
                            ' one happens.
                            Dim problem = CheckDestinyProblem(playerDestiny, strikerDestiny)

                            If problem Then
                                'Nice job buying the wrong guy!!!
                                tPlayer.AttitudeT = Int(tPlayer.AttitudeT * 0.97) - 3
                                ' The player loses 3% and then 3 more points, so 60 becomes 58 and
                                ' then 55; the rival only loses 3%, so 60 becomes 58.
                                PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).AttitudeT = Int(PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).AttitudeT * 0.97)

                                'create issue, email, drama etc. always happen when the reserve is fighting with the starter. 
                                If TeamList.Item(mTeam(i).TeamID).HumanOwned = True Then
                                    ' The toast appears only when the loaded user is this team's
                                    ' GM, but the email below is written whenever the team is
                                    ' human-owned.
                                    If UserLoaded = TeamList.Item(mTeam(i).TeamID).GMID Then
                                        Dim strMsg2 As String = "You have a team incident email that needs handling in your inbox!"
                                        g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" & strMsg2 & "')")
                                    End If

                                    Parameters = New List(Of insertParameterSQLite)
                                    ' The sender line uses the last name of the coach returned by
                                    ' GetCoachID(2), while the routing below checks GetCoachID(1).
                                    Parameters.Add(New insertParameterSQLite() With {.name = "@From", .value = "Coach " & NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetCoachID(2)).GetLastName})
                                    Parameters.Add(New insertParameterSQLite() With {.name = "@Subject", .value = "Post Game Incident Report"})
                                    Parameters.Add(New insertParameterSQLite() With {.name = "@Message", .value = "I think you need to know about something that happened after you left the locker room. Apparently " & PlayerList.Item(mPlayers(i, j).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(i, j).PlayerID).GetLastName & " started yelling at " & PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).GetFirstName & " " & PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).GetLastName & ". He accused him of costing us this game and claimed he could do a far better job if given the chance. I'll leave it up to you to handle this one but be careful, this probably won't be the only instance like this." & vbNewLine & vbNewLine & PlayerList.Item(mPlayers(i, j).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(i, j).PlayerID).GetLastName & "'s attitude towards his teammates has dropped because of this incident."})
                                    Parameters.Add(New insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                                    Parameters.Add(New insertParameterSQLite() With {.name = "@UserID", .value = TeamList.Item(mTeam(i).TeamID).GMID})
                                    Parameters.Add(New insertParameterSQLite() With {.name = "@ActionNeeded", .value = 1})
                                    Parameters.Add(New insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                                    Parameters.Add(New insertParameterSQLite() With {.name = "@Read", .value = 0})
                                    Parameters.Add(New insertParameterSQLite() With {.name = "@Player", .value = 0})
                                    ' The email's TeamID comes from the GM's own record, not from
                                    ' mTeam.
                                    Parameters.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GMID).TeamID})
                                    Parameters.Add(New insertParameterSQLite() With {.name = "@Type", .value = "incident3"})
                                    DBCommand = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                    ' The email goes into the GM's owner database if the GM is
                                    ' human, otherwise into the coach's if GetCoachID(1) is human;
                                    ' if neither is human, nothing is inserted.
                                    If NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GMID).IsHuman Then
                                        g_ownerDB(NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GMID).NonPlayerID).preparedInsert(DBCommand, Parameters, Nothing)
                                    ElseIf NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).IsHuman Then
                                        g_ownerDB(NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).NonPlayerID).preparedInsert(DBCommand, Parameters, Nothing)
                                    End If


                                    ' The sound plays when the loaded user is either the coach or
                                    ' the GM, which is a wider test than the one used for the
                                    ' toast.
                                    If NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).NonPlayerID = UserLoaded Or NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GMID).NonPlayerID = UserLoaded Then
                                        PlayNonLoopSound("app\sound\email.wav")
                                    End If
                                End If


                            Else
                                'consider the actual players personality and the personality of the starting striker.
                                tempAttitude = tPlayer.Personality + PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).Personality

                                ' The roll runs from 1 to 200 and must beat the combined
                                ' personality plus 125: a combined 50 needs more than 175, a 25 in
                                ' 200 chance, and any combined total of 75 or more can never
                                ' trigger.
                                If RandomRange(1, 200) > tempAttitude + 125 Then
                                    'high chance that this issue will result in a fight that generates
                                    'drama events, bad media events, pr issues. 
                                    tPlayer.AttitudeT = Int(tPlayer.AttitudeT * 0.97)

                                    ' Same notification and routing as the destiny incident, with
                                    ' a different message; only the player's AttitudeT is cut, and
                                    ' only by 3% with no extra points.
                                    If TeamList.Item(mTeam(i).TeamID).HumanOwned = True Then
                                        If UserLoaded = TeamList.Item(mTeam(i).TeamID).GMID Then
                                            Dim strMsg2 As String = "You have a team incident email that needs handling in your inbox!"
                                            g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" & strMsg2 & "')")
                                        End If

                                        Parameters = New List(Of insertParameterSQLite)
                                        Parameters.Add(New insertParameterSQLite() With {.name = "@From", .value = "Coach " & NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetCoachID(2)).GetLastName})
                                        Parameters.Add(New insertParameterSQLite() With {.name = "@Subject", .value = "Post Game Incident Report"})
                                        Parameters.Add(New insertParameterSQLite() With {.name = "@Message", .value = "I think you need to know about something that happened after you left the locker room. A couple of the guys came to me and said that " & PlayerList.Item(mPlayers(i, j).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(i, j).PlayerID).GetLastName & " was mouthing off about " & PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).GetFirstName & " " & PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).GetLastName & ". He was saying the usual stuff about how you don't like him and we would be so much better if you played him instead. I'll leave it up to you to handle this one but be careful, this probably won't be the only instance like this." & vbNewLine & vbNewLine & PlayerList.Item(mPlayers(i, j).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(i, j).PlayerID).GetLastName & "'s attitude towards his teammates has dropped because of this incident."})
                                        Parameters.Add(New insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                                        Parameters.Add(New insertParameterSQLite() With {.name = "@UserID", .value = TeamList.Item(mTeam(i).TeamID).GMID})
                                        Parameters.Add(New insertParameterSQLite() With {.name = "@ActionNeeded", .value = 1})
                                        Parameters.Add(New insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                                        Parameters.Add(New insertParameterSQLite() With {.name = "@Read", .value = 0})
                                        Parameters.Add(New insertParameterSQLite() With {.name = "@Player", .value = 0})
                                        Parameters.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GMID).TeamID})
                                        Parameters.Add(New insertParameterSQLite() With {.name = "@Type", .value = "incident3"})
                                        DBCommand = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                        If NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GMID).IsHuman Then
                                            g_ownerDB(NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GMID).NonPlayerID).preparedInsert(DBCommand, Parameters, Nothing)
                                        ElseIf NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).IsHuman Then
                                            g_ownerDB(NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).NonPlayerID).preparedInsert(DBCommand, Parameters, Nothing)
                                        End If


                                        If NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).NonPlayerID = UserLoaded Or NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GMID).NonPlayerID = UserLoaded Then
                                            PlayNonLoopSound("app\sound\email.wav")
                                        End If
                                    End If



                                End If

                            End If
                        End If
                    End If


                    ' The change is computed only for uninjured players; injured ones keep 0,
                    ' which still reaches the add in the Else branch below and has no effect.
                    intChange = 0
                    If tPlayer.InjuryID = 0 Then 'Changed this because the playercard was telling you that your team captain's
                        'attitude improved, but the value didn't change. same with alternates. It should affect all players not injured.
                        If i = 0 Then
                            If mWorking.ScoreHome > mWorking.ScoreAway Then
                                ' After a win, meeting the expectation adds a base of +1 plus
                                ' RandomRange(0, 1) while AttitudeC is under 100, and falling
                                ' short gives a base of -1 plus that roll.
                                If mStats(i, j).SecondsPlayed >= intResult And tPlayer.AttitudeC < 100 Then
                                    intChange = RandomRange(0, 1) + 1
                                ElseIf mStats(i, j).SecondsPlayed < intResult Then
                                    intChange = RandomRange(0, 1) - 1
                                End If
                            Else
                                ' After a loss or a tie, falling short gives a base of -2 plus
                                ' RandomRange(0, 1), and meeting the expectation gives -1 plus
                                ' that roll; both need AttitudeC above 0.
                                If mStats(i, j).SecondsPlayed < intResult And tPlayer.AttitudeC > 0 Then
                                    intChange = RandomRange(0, 1) - 2
                                ElseIf mStats(i, j).SecondsPlayed >= intResult And tPlayer.AttitudeC > 0 Then
                                    intChange = RandomRange(0, 1) - 1
                                End If
                            End If
                        Else
                            ' Mirror of the home branch, with the away score counted as the win.
                            If mWorking.ScoreAway > mWorking.ScoreHome Then
                                If mStats(i, j).SecondsPlayed >= intResult And tPlayer.AttitudeC < 100 Then
                                    intChange = RandomRange(0, 1) + 1
                                ElseIf mStats(i, j).SecondsPlayed < intResult Then
                                    intChange = RandomRange(0, 1) - 1
                                End If
                            Else
                                If mStats(i, j).SecondsPlayed < intResult And tPlayer.AttitudeC > 0 Then
                                    intChange = RandomRange(0, 1) - 2
                                ElseIf mStats(i, j).SecondsPlayed >= intResult And tPlayer.AttitudeC > 0 Then
                                    intChange = RandomRange(0, 1) - 1
                                End If
                            End If
                        End If
                    End If
                    ' Only the third roll is kept for the personality gate below; the first two
                    ' only draw from the generator.
                    rnd = RandomRange(1, 100)
                    rnd = RandomRange(1, 100)
                    rnd = RandomRange(1, 100)

                    ' A negative change is applied only if the kept roll passes at least one
                    ' band's personality and roll thresholds, so a roll under 20 never applies it;
                    ' zero or positive changes always apply.
                    If intChange < 0 Then
                        'RULE, If Player's personality is high, and his attitude is negative, then he will work it out with his coach.

                        If tPlayer.Personality >= 80 And rnd >= 70 Then
                            tPlayer.AttitudeC += intChange
                        ElseIf tPlayer.Personality >= 60 And rnd >= 60 Then
                            tPlayer.AttitudeC += intChange
                        ElseIf tPlayer.Personality >= 40 And rnd >= 45 Then
                            tPlayer.AttitudeC += intChange
                        ElseIf tPlayer.Personality >= 20 And rnd >= 30 Then
                            tPlayer.AttitudeC += intChange
                        ElseIf tPlayer.Personality >= 0 And rnd >= 20 Then
                            tPlayer.AttitudeC += intChange
                        End If
                    Else
                        tPlayer.AttitudeC += intChange
                    End If
                End If
                tPlayer = Nothing
            Next
        Next

        ' Second pass, run after every player has been changed, so each value reflects all of this
        ' game's adjustments.
        For i = 0 To 1
            For j = 1 To 12
                ' AttitudeT is capped at 100 and raised to 1 if it fell to 0 or below; players
                ' with 1230 Credits or fewer also get a floor of 30, so 12 becomes 30 at 1000
                ' Credits but stays 12 at 1500.
                If PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeT > 100 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeT = 100
                ElseIf PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeT <= 0 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeT = 1
                ElseIf PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeT <= 30 And PlayerList.Item(mPlayers(i, j).PlayerID).Credits <= 1230 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeT = 30
                End If

                ' AttitudeC follows the same rules as AttitudeT: a cap of 100, a minimum of 1, and
                ' a floor of 30 for players with 1230 Credits or fewer.
                If PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeC > 100 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeC = 100
                ElseIf PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeC <= 0 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeC = 1
                ElseIf PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeC <= 30 And PlayerList.Item(mPlayers(i, j).PlayerID).Credits <= 1230 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeC = 30
                End If

                ' AttitudeO has a lower floor of 25 that applies only at 930 Credits or fewer.
                If PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO > 100 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO = 100
                ElseIf PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO <= 0 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO = 1
                ElseIf PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO <= 25 And PlayerList.Item(mPlayers(i, j).PlayerID).Credits <= 930 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO = 25
                End If

                ' Checked after clamping, so a player held at the floor of 25 never reaches 20;
                ' only players with more than 930 Credits can trigger this incident.
                If PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO <= 20 Then
                    GenMedia(mPlayers(i, j).PlayerID, eMediaType.Incident_IRate)
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Writes the season's champion and runner-up to the shared game database and then sets the
    ''' winning GM's FireRating to -10; both arguments are TeamList keys.
    ''' </summary>
    Private Sub UpdateDB(ByRef intWinner As Integer, ByRef intLoser As Integer)

        Dim DBCommand As String
        Dim Parameters As New List(Of insertParameterSQLite)
        Parameters = New List(Of insertParameterSQLite)

        Parameters.Add(New insertParameterSQLite() With {.name = "@SeasonID", .value = League.SeasonID})
        ' The league is chosen by HomeID, not by the teams passed in, so HomeID has to belong to
        ' this final's league.
        If HomeID <= 32 Then
            Parameters.Add(New insertParameterSQLite() With {.name = "@LeagueID", .value = 1})
        ElseIf HomeID <= 64 Then
            Parameters.Add(New insertParameterSQLite() With {.name = "@LeagueID", .value = 2})
        Else
            Parameters.Add(New insertParameterSQLite() With {.name = "@LeagueID", .value = 3})
        End If
        Parameters.Add(New insertParameterSQLite() With {.name = "@ChampID", .value = TeamList.Item(intWinner).TeamID})
        If HomeID <= 64 Then
            ' Up to HomeID 64 only the city is stored; above that, the conference name comes from
            ' GetEuroDivision(HomeID) minus 10 and is added in parentheses.
            Parameters.Add(New insertParameterSQLite() With {.name = "@Champs", .value = TeamList.Item(intWinner).GetCityName()})
        Else
            Parameters.Add(New insertParameterSQLite() With {.name = "@Champs", .value = TeamList.Item(intWinner).GetCityName & " (" & League.GetConfName(GetEuroDivision(HomeID) - 10) & ")"})
        End If

        'Indivitual team information
        Parameters.Add(New insertParameterSQLite() With {.name = "@Loser", .value = TeamList.Item(intLoser).GetCityName()})
        ' Each team's PlayoffWins is stored as its side of the final series result.
        Parameters.Add(New insertParameterSQLite() With {.name = "@ChampWins", .value = TeamList.Item(intWinner).PlayoffWins})
        Parameters.Add(New insertParameterSQLite() With {.name = "@LoserWins", .value = TeamList.Item(intLoser).PlayoffWins})
        DBCommand = "INSERT INTO Champions (SeasonID, LeagueID, ChampID, Champs, Loser, ChampWins, LoserWins) VALUES (@SeasonID, @LeagueID, @ChampID, @Champs, @Loser, @ChampWins, @LoserWins)"
        ' Unlike the incident emails, this row goes into the shared game database, so every owner
        ' sees it.
        g_gameDB.preparedInsert(DBCommand, Parameters, Nothing)
        'Now for the stuff I really came here to do.
        NonPlayerList.Item(TeamList.Item(intWinner).GMID).FireRating = -10

    End Sub
#End Region

End Class
