Partial Public Class gamescreen

#Region "From the simulation engine"

    ''' <summary>
    ''' Rolls for an offensive foul by the ball handler on the defender at the ball spot; on a call
    ''' the possession ends and the foul is charged.
    ''' </summary>
    Function CheckForOffFoul() As Boolean
        Dim Value As Boolean
        Dim RandomNumber As Integer
        Dim Num As Integer
        Dim Defender As Integer
        ' FoulOnPlay is cleared first, so a no-call or a play with no defender at the spot leaves
        ' it False when the function returns.
        mWorking.FoulOnPlay = False
        ' The base roll comes from RandomRange(1, 90) and is then scaled and shifted by the
        ' modifiers below. A foul is called when the final roll reaches 100 minus a quarter of the
        ' defender's Rating_Defender.
        RandomNumber = RandomRange(1, 90)
        ' The defender is whoever DefenseLocation lists at the ball's spot, and 0 means nobody is
        ' there.
        Defender = mWorking.DefenseLocation(mWorking.BallPosition)
        If Defender > 0 Then
            ' Discipline bands scale the roll, so more disciplined ball handlers foul less. A
            ' rating of 85 and up keeps 85%, 70 to 84 keeps 90%, 60 to 69 is unchanged, 45 to 59
            ' gets 2.5% more and anything lower gets 5% more. Example: a roll of 80 with
            ' discipline 90 becomes Int(68.0) = 68.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 85 Then
                RandomNumber = CInt(Int(RandomNumber * 0.85))
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 70 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 85 Then
                RandomNumber = CInt(Int(RandomNumber * 0.9))
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 60 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 70 Then
                RandomNumber = Int(RandomNumber * 1)
            ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 45 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 60 Then
                RandomNumber = CInt(Int(RandomNumber * 1.025))
            Else
                RandomNumber = CInt(Int(RandomNumber * 1.05))
            End If
            ' Ball spots 12, 13 and 15 or higher add another 10% after the discipline scaling, so
            ' 68 becomes Int(74.8) = 74.
            If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition >= 15 Then
                RandomNumber = CInt(Int(RandomNumber * 1.1))
            End If
        Else
            ' With no defender at the spot, the roll is pushed to -1000. The later additions would
            ' have to exceed a thousand points to produce a call.
            RandomNumber = -1000
        End If

        ' This fatigue term takes the missing energy times 5 and divides it by 50. Example:
        ' CurrentEnergy 60 gives Int(40) * 5 = 200, and 200 / 50 = 4 is added. The division yields
        ' a Double that is rounded back into the Integer Num with halves going to even, so energy
        ' 95 gives 25 / 50 = 0.5, which rounds to 0.
        Num = Int(100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) * 5
        Num = Num / 50
        RandomNumber = RandomNumber + Num
        ' FoulRate 10 is neutral, and each point away from it shifts the roll by 0.35, floored.
        ' FoulRate 20 adds Int(3.5) = 3, and FoulRate 0 adds Int(-3.5) = -4 because Int rounds
        ' toward negative infinity.
        RandomNumber = RandomNumber + Int((mRef.FoulRate - 10) * 0.35)
        ' The referee's favor terms depend on which side has the ball. Side 0 adds HomeFavor minus
        ' VisitorFavor and side 1 adds the reverse, so equal favors cancel out.
        If mWorking.Possession = 0 Then
            RandomNumber = RandomNumber + mRef.HomeFavor - mRef.VisitorFavor
        Else
            RandomNumber = RandomNumber + mRef.VisitorFavor - mRef.HomeFavor
        End If
        ' A ball handler on exactly five fouls has the roll cut to 65%, which makes a call less
        ' likely. Any other foul count leaves the roll alone.
        If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls = 5 Then
            RandomNumber = Int(RandomNumber * 0.65)
        End If
        ' Ball handlers with Rating_Scoring of 85 or more get a further 15% cut, applied after
        ' every additive modifier above.
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 85 Then
            RandomNumber = Int(RandomNumber * 0.85)
        End If
        ' With no minutes and under five seconds left, the roll is forced to 0. It then passes
        ' only if the threshold is 0 or less.
        If mWorking.Minutes = 0 And mWorking.Seconds < 5 Then
            RandomNumber = 0
        End If
        ' The threshold uses floating division. A Rating_Defender of 80 gives 100 - 20 = 80, so
        ' the roll must be 80 or more, and better defenders lower the bar.
        If RandomNumber >= 100 - mInGame(mWorking.Defenders, Defender).Rating_Defender / 4 Then
            Value = True
            mWorking.FoulOnPlay = True
            ' On a call the ball becomes dead: the shot clock is reset, the inbound and timeout
            ' flags are cleared, and the new-possession and new-play flags are set for the
            ' engine's next step.
            ResetShotClock(True)
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.IsNewPossession = True
            mPossession.NewPlayStarted = True
        Else
            Value = False
            mWorking.FoulOnPlay = False
        End If
        If Value = True Then
            ' Under GamePlayType 5 the offender's foul count stops at 5. Every other play type
            ' increments it with no cap.
            If GamePlayType = 5 Then
                If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls < 5 Then
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls += 1
                End If
            Else
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls += 1
            End If
            ' The defender goes into the shared intDefender field before DisplayPBP("OffFoul") is
            ' called, so the field holds this play's defender at that point.
            intDefender = Defender
            DisplayPBP("OffFoul")
        End If
        Return Value
    End Function

    ''' <summary>
    ''' Rolls once for an injury to the ball handler (durability, training staff, league factor).
    ''' </summary>
    Function CheckForInjury() As Boolean
        Dim Value As Boolean
        Dim RandomNumber As Integer
        Dim tempmod As Double
        ' Durability sets the base odds as a one-in-N range. A durability of 80 and up gives 650,
        ' 60 to 79 gives 450, 40 to 59 gives 300, 20 to 39 gives 180 and anything lower gives 80,
        ' so sturdier ball handlers are injured less often.
        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 80 Then
            RandomNumber = 650
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 60 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 80 Then
            RandomNumber = 450
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 40 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 60 Then
            RandomNumber = 300
        ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 20 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 40 Then
            RandomNumber = 180
        Else
            RandomNumber = 80
        End If
        ' TrainingStaff levels 1 to 5 scale the range from 0.9 to 1.1. A higher level widens the
        ' range and so lowers the chance of injury.
        If TeamList.Item(mTeam(mWorking.Possession).TeamID).TrainingStaff = 1 Then
            tempmod = 0.9
        ElseIf TeamList.Item(mTeam(mWorking.Possession).TeamID).TrainingStaff = 2 Then
            tempmod = 0.95
        ElseIf TeamList.Item(mTeam(mWorking.Possession).TeamID).TrainingStaff = 3 Then
            tempmod = 1
        ElseIf TeamList.Item(mTeam(mWorking.Possession).TeamID).TrainingStaff = 4 Then
            tempmod = 1.05
        ElseIf TeamList.Item(mTeam(mWorking.Possession).TeamID).TrainingStaff = 5 Then
            tempmod = 1.1
        End If
        ' Example: durability 85 and staff level 4 give Int(650 * 1.05) = 682.
        RandomNumber = CInt(Int(RandomNumber * tempmod))
        ' InjuryFactor works as a percentage of the normal rate, and dividing by InjuryFactor /
        ' 100 shrinks the range as the factor rises. A factor of 200 halves the range and doubles
        ' the chance, while 50 turns 682 into 1364. A factor of 0 or less skips the roll and
        ' reports no injury.
        If League.InjuryFactor > 0 Then
            RandomNumber = Int(RandomNumber / (League.InjuryFactor / 100))
            ' An injury happens only when the roll over 1 to the range lands exactly on 1. The
            ' play-by-play is told about it before True is returned.
            If RandomRange(1, RandomNumber) = 1 Then
                Value = True
                DisplayPBP("Injury")
            Else
                Value = False
            End If
        Else
            Value = False
        End If
        Return Value
    End Function

    ''' <summary>
    ''' Adjusts the players' attitudes from the result and their minutes against the time they
    ''' expect, with quotes and incident e-mails for unhappy players.
    ''' </summary>
    Private Sub UpdatePlayerIntangibles()
        Dim DBCommand As String
        Dim Parameters As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        Dim i As Integer
        Dim j As Integer
        Dim rnd As Integer
        Dim intResult As Integer
        Dim intChange As Integer
        Dim boolEligible As Boolean
        Dim tempAttitude As Integer

        ' Side index 0 is compared with ScoreHome and side 1 with ScoreAway throughout, and slots
        ' 1 to 12 of each roster are visited. All attitude changes for both sides are made first,
        ' and the clamping pass further down runs only after that.
        For i = 0 To 1
            For j = 1 To 12
                Dim tPlayer As clsPlayer = PlayerList.Item(mPlayers(i, j).PlayerID)

                ' PlayForWinner acts as a percent chance. When the 1 to 100 roll is at or below
                ' it, AttitudeO goes up by one for the winning side and down by one for the losing
                ' side.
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

                ' Only players with Credits of 930 or more go through the playing-time and
                ' AttitudeC logic. Other players get only the PlayForWinner change above and the
                ' clamping pass.
                If tPlayer.Credits >= 930 Then
                    ' intResult is the number of seconds the player expects to play, taken from
                    ' PlayingTime. A value of 80 and up expects 1800, 60 to 79 expects 900, 40 to
                    ' 59 expects 600, 20 to 39 expects 180 and anything lower expects nothing.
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
                    ' expects half, so 900 becomes 450. With an expectation of 0, any
                    ' SecondsPlayed counts as meeting it.
                    If tPlayer.InjuryID > 0 Then
                        intResult = 0
                    ElseIf tPlayer.Age <= 25 Then
                        intResult = Int(intResult * 0.5)
                    End If

                    intChange = 0
                    boolEligible = False
                    ' A player is eligible for a complaint only when his side lost, he played
                    ' fewer seconds than expected and he had four fouls or fewer. Minutes lost to
                    ' fouling out are therefore not counted as being held back.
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
                        ' The chance of a post-game quote is a quarter of the distance from
                        ' Personality to 100. For example, Personality 40 gives Int(60 / 4) = 15,
                        ' so rolls of 15 or less produce the quote.
                        If rnd <= Int((100 - PlayerList.Item(mPlayers(i, j).PlayerID).Personality) / 4) Then
                            GenMedia(mPlayers(i, j).PlayerID, eMediaType.Quote_Postgame)
                        End If

                        ' GetSubMatrix(position, 1) gives the player listed first at this player's
                        ' position. The incident logic runs only when the unhappy player is not
                        ' that player, and it then compares the two of them.
                        If mPlayers(i, j).PlayerID <> TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1) Then
                            Dim playerDestiny = tPlayer.Destiny
                            Dim strikerDestiny = PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).Destiny

                            ' CheckDestinyProblem picks between the two incident paths. When it
                            ' returns True the harsher path below runs; otherwise a personality
                            ' roll decides.
                            Dim problem = CheckDestinyProblem(playerDestiny, strikerDestiny)

                            If problem Then
                                ' Both players' AttitudeT drops by 3%, floored, and the complainer
                                ' loses 3 more. An AttitudeT of 60 becomes Int(58.2) - 3 = 55 for
                                ' him and 58 for the other player. Values may fall below 1 here,
                                ' and the clamping pass afterwards brings them back into range.
                                tPlayer.AttitudeT = Int(tPlayer.AttitudeT * 0.97) - 3
                                PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).AttitudeT = Int(PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).AttitudeT * 0.97)

                                ' Emails go only to teams with HumanOwned set. The on-screen toast
                                ' shows only when the loaded user is that team's GM.
                                If TeamList.Item(mTeam(i).TeamID).HumanOwned = True Then
                                    If UserLoaded = TeamList.Item(mTeam(i).TeamID).GMID Then
                                        Dim strMsg2 As String = "You have a team incident email that needs handling in your inbox!"
                                        g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" & strMsg2 & "')")
                                    End If

                                    ' A fresh parameter list is built for each email, so named
                                    ' parameters from an earlier insert in this loop are not sent
                                    ' again.
                                    Parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                    Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@From", .value = "Coach " & NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetCoachID(2)).GetLastName})
                                    Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Subject", .value = "Post Game Incident Report"})
                                    Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Message", .value = "I think you need to know about something that happened after you left the locker room. Apparently " & PlayerList.Item(mPlayers(i, j).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(i, j).PlayerID).GetLastName & " started yelling at " & PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).GetFirstName & " " & PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).GetLastName & ". He accused him of costing us this game and claimed he could do a far better job if given the chance. I'll leave it up to you to handle this one but be careful, this probably won't be the only instance like this." & vbNewLine & vbNewLine & PlayerList.Item(mPlayers(i, j).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(i, j).PlayerID).GetLastName & "'s attitude towards his teammates has dropped because of this incident."})
                                    Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                                    Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@UserID", .value = TeamList.Item(mTeam(i).TeamID).GMID})
                                    Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionNeeded", .value = 1})
                                    Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                                    Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Read", .value = 0})
                                    Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Player", .value = 0})
                                    ' @TeamID is read from the GM's NonPlayer record rather than
                                    ' from mTeam(i).
                                    Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GMID).TeamID})
                                    Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Type", .value = "incident3"})
                                    DBCommand = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                    ' The row goes into the GM's own database when the GM is
                                    ' human, otherwise into the first coach's database when that
                                    ' coach is human. If neither is human, no email row is stored.
                                    If NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GMID).IsHuman Then
                                        g_ownerDB(NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GMID).NonPlayerID).preparedInsert(DBCommand, Parameters, Nothing)
                                    ElseIf NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).IsHuman Then
                                        g_ownerDB(NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).NonPlayerID).preparedInsert(DBCommand, Parameters, Nothing)
                                    End If

                                    ' The email sound plays when the loaded user is either the
                                    ' first coach or the GM, whichever database received the row.
                                    If NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetCoachID(1)).NonPlayerID = UserLoaded Or NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GMID).NonPlayerID = UserLoaded Then
                                        PlayNonLoopSound("app\sound\email.wav")
                                    End If
                                End If
                            Else
                                ' Without a destiny problem, the two personalities are summed, and
                                ' an incident happens only on a 1 to 200 roll above that sum plus
                                ' 125. A sum of 50 needs more than 175, and a sum of 75 or more
                                ' would need more than 200.
                                tempAttitude = tPlayer.Personality + PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).Personality

                                If RandomRange(1, 200) > tempAttitude + 125 Then
                                    ' This milder path lowers only the complainer's AttitudeT by
                                    ' 3%, with no extra penalty, and leaves the other player
                                    ' untouched.
                                    tPlayer.AttitudeT = Int(tPlayer.AttitudeT * 0.97)

                                    If TeamList.Item(mTeam(i).TeamID).HumanOwned = True Then
                                        If UserLoaded = TeamList.Item(mTeam(i).TeamID).GMID Then
                                            Dim strMsg2 As String = "You have a team incident email that needs handling in your inbox!"
                                            g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" & strMsg2 & "')")
                                        End If

                                        Parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@From", .value = "Coach " & NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetCoachID(2)).GetLastName})
                                        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Subject", .value = "Post Game Incident Report"})
                                        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Message", .value = "I think you need to know about something that happened after you left the locker room. A couple of the guys came to me and said that " & PlayerList.Item(mPlayers(i, j).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(i, j).PlayerID).GetLastName & " was mouthing off about " & PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).GetFirstName & " " & PlayerList.Item(TeamList.Item(mTeam(i).TeamID).GetSubMatrix(mPlayers(i, j).Position, 1)).GetLastName & ". He was saying the usual stuff about how you don't like him and we would be so much better if you played him instead. I'll leave it up to you to handle this one but be careful, this probably won't be the only instance like this." & vbNewLine & vbNewLine & PlayerList.Item(mPlayers(i, j).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(i, j).PlayerID).GetLastName & "'s attitude towards his teammates has dropped because of this incident."})
                                        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                                        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@UserID", .value = TeamList.Item(mTeam(i).TeamID).GMID})
                                        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionNeeded", .value = 1})
                                        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                                        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Read", .value = 0})
                                        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Player", .value = 0})
                                        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = NonPlayerList.Item(TeamList.Item(mTeam(i).TeamID).GMID).TeamID})
                                        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Type", .value = "incident3"})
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

                    intChange = 0
                    If tPlayer.InjuryID = 0 Then 'Changed this because the playercard was telling you that your team captain's
                        ' intChange stays 0 for injured players. After a win, meeting the expected
                        ' seconds adds RandomRange(0, 1) + 1 while AttitudeC is under 100, and
                        ' falling short adds RandomRange(0, 1) - 1. After any other result,
                        ' falling short adds RandomRange(0, 1) - 2 and meeting it adds
                        ' RandomRange(0, 1) - 1, both only while AttitudeC is above 0.
                        If i = 0 Then
                            If mWorking.ScoreHome > mWorking.ScoreAway Then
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
                        Else
                            ' The same rules apply to side 1, judged by ScoreAway.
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
                    rnd = RandomRange(1, 100)
                    rnd = RandomRange(1, 100)
                    rnd = RandomRange(1, 100)

                    ' A drop is applied only when one of the Personality and roll pairs below
                    ' holds. The ElseIf chain tests them from the highest band down, so when a
                    ' pair fails on the roll, the lower bands' pairs are still tried. A change of
                    ' zero or more is applied with no roll.
                    If intChange < 0 Then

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
                ' The local reference is cleared before the next slot is read.
                tPlayer = Nothing
            Next
        Next

        For i = 0 To 1
            For j = 1 To 12
                ' This clamping pass keeps AttitudeT within 1 to 100: values above 100 become 100
                ' and values of 0 or less become 1. Players with Credits of 1230 or less are also
                ' lifted to 30 when at 30 or below, so 22 becomes 30 with Credits 1000 but stays
                ' 22 with Credits 1500.
                If PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeT > 100 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeT = 100
                ElseIf PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeT <= 0 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeT = 1
                ElseIf PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeT <= 30 And PlayerList.Item(mPlayers(i, j).PlayerID).Credits <= 1230 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeT = 30
                End If

                ' AttitudeC uses the same bounds and the same 30 floor for Credits of 1230 or
                ' less.
                If PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeC > 100 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeC = 100
                ElseIf PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeC <= 0 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeC = 1
                ElseIf PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeC <= 30 And PlayerList.Item(mPlayers(i, j).PlayerID).Credits <= 1230 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeC = 30
                End If

                ' AttitudeO has a lower floor of 25, and it applies only to Credits of 930 or
                ' less.
                If PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO > 100 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO = 100
                ElseIf PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO <= 0 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO = 1
                ElseIf PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO <= 25 And PlayerList.Item(mPlayers(i, j).PlayerID).Credits <= 930 Then
                    PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO = 25
                End If

                ' The incident media item is generated after clamping, for any AttitudeO of 20 or
                ' less. A value that was 0 or below was set to 1, so it still triggers the item,
                ' while players lifted to the 25 floor do not.
                If PlayerList.Item(mPlayers(i, j).PlayerID).AttitudeO <= 20 Then
                    GenMedia(mPlayers(i, j).PlayerID, eMediaType.Incident_IRate)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes the champion and the runner-up of the final into the Champions table.
    ''' </summary>
    Private Sub UpdateDB(ByRef intWinner As Integer, ByRef intLoser As Integer)
        Dim DBCommand As String
        Dim Parameters As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        ' The winner and loser arguments index TeamList for the champion and the runner-up. Both
        ' are passed ByRef but are only read.
        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@SeasonID", .value = League.SeasonID})
        ' LeagueID comes from the home team's ID range: 32 or less is 1, 33 to 64 is 2 and
        ' anything higher is 3.
        If HomeID <= 32 Then
            Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@LeagueID", .value = 1})
        ElseIf HomeID <= 64 Then
            Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@LeagueID", .value = 2})
        Else
            Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@LeagueID", .value = 3})
        End If
        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ChampID", .value = TeamList.Item(intWinner).TeamID})
        ' At 64 or below the city name alone is stored. For higher IDs, a conference name in
        ' parentheses follows the champion's city, looked up with GetEuroDivision(HomeID) minus
        ' 10.
        If HomeID <= 64 Then
            Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Champs", .value = TeamList.Item(intWinner).GetCityName()})
        Else
            Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Champs", .value = TeamList.Item(intWinner).GetCityName & " (" & League.GetConfName(GetEuroDivision(HomeID) - 10) & ")"})
        End If

        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Loser", .value = TeamList.Item(intLoser).GetCityName()})
        ' Series wins for both finalists are read from their PlayoffWins totals as they stand when
        ' this runs.
        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ChampWins", .value = TeamList.Item(intWinner).PlayoffWins})
        Parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@LoserWins", .value = TeamList.Item(intLoser).PlayoffWins})
        DBCommand = "INSERT INTO Champions (SeasonID, LeagueID, ChampID, Champs, Loser, ChampWins, LoserWins) VALUES (@SeasonID, @LeagueID, @ChampID, @Champs, @Loser, @ChampWins, @LoserWins)"
        ' This row goes into the shared game database g_gameDB, unlike the incident emails, which
        ' go into a per-owner database.
        g_gameDB.preparedInsert(DBCommand, Parameters, Nothing)
        ' After the row is written, the champion's GM has FireRating set to -10, replacing
        ' whatever value it held.
        NonPlayerList.Item(TeamList.Item(intWinner).GMID).FireRating = -10
    End Sub

#End Region

End Class
