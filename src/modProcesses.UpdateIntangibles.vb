' Runs one pass of random morale changes for every processed team, then a pass over the trading
' block. For each team it compares every pair of playable roster players. CheckDestinyProblem and
' CheckDestinyFriends on their Destiny values decide whether a pair risks an incident, may bond,
' or only drifts by personality; the drift is collected in per-slot arrays, then applied and
' clamped once all pairs are done. Each player is then compared with the head coach (coach slot 1)
' to adjust AttitudeC through rare complaints, friendship or a leadership score built from the
' coach's experience. On human-owned teams, incidents and complaints become rows in the Emails
' table of the human's database in g_ownerDB. Finally each TradeBlock player on teams 1 to
' League.NumTeams has a small chance of triggering GenMedia.
Imports RALROLIX.ModGlobals

Partial Module modProcesses

    ''' <summary>
    ''' Has no parameters and returns nothing: it changes AttitudeT and AttitudeC on the shared
    ''' PlayerList records in place and inserts email rows as a side effect. Every outcome is drawn
    ''' through RandomRange, so two calls on the same league state can give different results.
    ''' AttitudeT ends in 1 to 100 for every roster slot of a processed team.
    ''' </summary>
    Sub UpdateIntangibles()

        'Processes incidents, inc/dec of team chemistry and the trading block

        Dim i, j, x, y As Integer
        ' Recipient of the current email: the GM's ID when that NonPlayerList record is human,
        ' otherwise the head coach's ID when that one is human. It is written to @UserID and also
        ' used as the NonPlayerList index that supplies the @TeamID column.
        Dim GMID As Integer
        ' Net pairwise drift for each roster slot of the current team. Slots 1 to 17 are used and
        ' index 0 is never touched, so the pair loops and the apply loop rely on rosters of at
        ' most 17 current players. Values can pass +1 or -1 here because they are only capped when
        ' applied.
        Dim FizzlePlayer(0 To 17) As Integer
        Dim luckyNum As Integer
        ' Set for a pair or a single player that must skip the generic drift step, either because
        ' a player is injured, retired or inactive, or because the friendship branch has already
        ' handled them.
        Dim Fizzle As Boolean
        ' Stays True for a slot until that player is in a team incident during this pass. Once
        ' False, the slot's accumulated FizzlePlayer total is never applied, although pairs
        ' involving it can still add drift to the partner.
        Dim FizzleStatus(0 To 17) As Boolean
        Dim TeamID As Integer
        Dim TestText As String
        ' Reused for two purposes: as the upper bound N of a one-in-N incident draw, and as a
        ' personality sum or gap that a draw is compared against.
        Dim ProbabilityI As Integer
        ' Head coach score derived from experience and compared with each player's Personality;
        ' set to 0 when the team has no head coach.
        Dim Leadership As Integer
        ' Chooses between two wordings of the second-tier coach complaint: one addressed to a
        ' human GM, or one addressed to the coach directly.
        Dim GMIsHuman As Boolean
        ' Parameter list for a prepared insert. A new list is created before each email, so
        ' parameters from one email never reach the next.
        Dim fields As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim sql As String

        ' Walks every team slot but only processes those whose index is within League.NumTeams or
        ' above 64; the slots in between are skipped. Later lookups go through TeamList(TeamID),
        ' so the TeamID stored in entry i selects the roster that is worked on.
        For i = 1 To TeamList.Count
            If i <= League.NumTeams Or i > 64 Then
                TeamID = TeamList(i).TeamID

                'Get chemistry changes out of the way
                For j = 1 To 17
                    FizzlePlayer(j) = 0
                    FizzleStatus(j) = True
                Next

                'First see if we have two players that want to
                'mix it up or be best buddies
                For x = 1 To TeamList(TeamID).NumPlayers - 1
                    For y = x + 1 To TeamList(TeamID).NumPlayers

                        ' Inside this With, a leading dot refers to player x. Player y is looked
                        ' up again through GetCurrentPlayers(y) each time it is needed.
                        With PlayerList(TeamList(TeamID).GetCurrentPlayers(x))
                            ' Reset for each pair, because the friendship branch of the previous
                            ' pair may have left it True.
                            Fizzle = False
                            'Check if either player is injured or retired...in which case ignore this stuff
                            If .InjuryID >= enumInjury.Sore_1 And .InjuryID <= enumInjury.Retired_Permanent Then
                                Fizzle = True
                            ElseIf PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).InjuryID >= enumInjury.Sore_1 And PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).InjuryID <= enumInjury.Retired_Permanent Then
                                Fizzle = True
                            ElseIf TeamID <= 32 And (PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).Inactive Or .Inactive) Then
                                Fizzle = True
                            End If

                            ' Compares player x's PlayerID with player y's roster entry, so a
                            ' player listed in two slots is never paired with himself.
                            If Fizzle = False And (.PlayerID = TeamList(TeamID).GetCurrentPlayers(y)) = False Then
                                Fizzle = False

                                ' A clashing pair may produce an incident. If neither roll hits,
                                ' Fizzle stays False, so the pair still goes through the generic
                                ' drift step below.
                                If CheckDestinyProblem(.Destiny, PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).Destiny) = True Then
                                    'Randomly check for major chemistry breakdowns (fisticuffs)
                                    If .AttitudeT > 80 Then
                                        ProbabilityI = 1000
                                    ElseIf .AttitudeT > 50 Then
                                        ProbabilityI = 2000
                                    Else
                                        ProbabilityI = 3000
                                    End If
                                    luckyNum = RandomRange(1, ProbabilityI)
                                    If luckyNum = 1 Then
                                        'Minor fisticuffs
                                        .AttitudeT = Int(.AttitudeT * 0.95) - 5
                                        PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).AttitudeT = Int(PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).AttitudeT * 0.95) - 5
                                        ' Every other teammate j gets two independent checks, one
                                        ' against x and one against y. Each check fails when a
                                        ' draw from 1 to 200 exceeds the two players' combined
                                        ' Personality, and a failed check costs j one point. With
                                        ' a combined Personality of 100, roughly half the draws
                                        ' fail; at 200 or more, none do.
                                        For j = 1 To TeamList(TeamID).NumPlayers
                                            If j <> x And j <> y Then
                                                ProbabilityI = .Personality + PlayerList(TeamList(TeamID).GetCurrentPlayers(j)).Personality
                                                luckyNum = RandomRange(1, 200)
                                                If luckyNum > ProbabilityI Then
                                                    .AttitudeT = (.AttitudeT - 0)
                                                    PlayerList(TeamList(TeamID).GetCurrentPlayers(j)).AttitudeT = PlayerList(TeamList(TeamID).GetCurrentPlayers(j)).AttitudeT - 1
                                                End If

                                                ProbabilityI = PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).Personality + PlayerList(TeamList(TeamID).GetCurrentPlayers(j)).Personality
                                                luckyNum = RandomRange(1, 200)
                                                If luckyNum > ProbabilityI Then
                                                    PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).AttitudeT = (PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).AttitudeT - 0)
                                                    PlayerList(TeamList(TeamID).GetCurrentPlayers(j)).AttitudeT = PlayerList(TeamList(TeamID).GetCurrentPlayers(j)).AttitudeT - 1
                                                End If
                                            End If
                                        Next
                                        ' Emails are only created for human-owned teams. The toast
                                        ' appears only when the loaded user is this team's GM.
                                        If TeamList(TeamID).HumanOwned Then
                                            If UserLoaded = TeamList(TeamID).GMID Then
                                                Dim poptext As String
                                                poptext = "You have a team incident email that needs handling in your inbox!"
                                                g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" & poptext & "')")
                                            End If
                                            ' The GM takes precedence over the head coach as the
                                            ' recipient. The same precedence is repeated when the
                                            ' row is inserted, so the @UserID value and the target
                                            ' database match.
                                            If NonPlayerList(TeamList(TeamID).GMID).IsHuman Then
                                                GMID = TeamList(TeamID).GMID
                                            ElseIf NonPlayerList(TeamList(TeamID).GetCoachID(1)).IsHuman Then
                                                GMID = TeamList(TeamID).GetCoachID(1)
                                            End If

                                            fields = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

                                            ' The sender is the coach in slot 2, shown by last
                                            ' name, and the same name signs the message body.
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@From",
                                        .value = "Coach " & NonPlayerList(TeamList(TeamID).GetCoachID(2)).GetLastName
                                    })

                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Subject",
                                        .value = "Team Incident Report"
                                    })

                                            'Prepare the email
                                            Dim TextOne As String = "<a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>"
                                            Dim TextTwo As String = "<a playerID=" & PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).PlayerID & " class='player-link'>" & PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).GetFirstName & " " & PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).GetLastName & "</a>"
                                            Dim luckyNum2 As Integer
                                            ' One of five texts is chosen at random. Draws 1 to 4
                                            ' select a specific text, and any other result falls
                                            ' to the Else text.
                                            luckyNum2 = RandomRange(1, 5)
                                            If luckyNum2 = 1 Then
                                                TestText = "I hate to bring this up but you should know before the media does. " & TextOne & " and " & TextTwo & " got into it over a card game. You know how competitive these guys get - better give them a call and straighten this out." & "<br><br>Both player's attitudes have dropped as a result of this incident.<br><br><br>Coach " & NonPlayerList(TeamList(TeamID).GetCoachID(2)).GetLastName
                                            ElseIf luckyNum2 = 2 Then
                                                TestText = "Apparently " & TextOne & " took offense to something " & TextTwo & " said and the F bombs were flying. I hope its nothing but you may want to address it with the guys. Maybe you should give them a call." & "<br><br>Both player's attitudes have dropped as a result of this incident.<br><br><br>Coach " & NonPlayerList(TeamList(TeamID).GetCoachID(2)).GetLastName
                                            ElseIf luckyNum2 = 3 Then
                                                TestText = "Figured I should let you know that " & TextOne & " and " & TextTwo & " have been exchanging tweets and they're dogging each other pretty good. You should call them and tell them to grow up." & "<br><br>Both player's attitudes have dropped as a result of this incident.<br><br><br>Coach " & NonPlayerList(TeamList(TeamID).GetCoachID(2)).GetLastName
                                            ElseIf luckyNum2 = 4 Then
                                                TestText = "I just wanted to bring this to your attention but I was walking by and overheard " & TextOne & " and " & TextTwo & " having a loud argument. I don't know how serious it was but I figured it was best to bring it to your attention so you can talk with the guys about this. Maybe you should give them a call." & "<br><br>Both player's attitudes have dropped as a result of this incident.<br><br><br>Coach " & NonPlayerList(TeamList(TeamID).GetCoachID(2)).GetLastName
                                            Else
                                                TestText = "So the rumor is that " & TextOne & " and " & TextTwo & " were arguing a bit but cooler heads finally prevailed. Still it might not be a bad idea to keep an eye on this situation." &
                                            "<br><br>Both player's attitudes have dropped as a result of this incident.<br><br><br>Coach " & NonPlayerList(TeamList(TeamID).GetCoachID(2)).GetLastName
                                            End If

                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Message",
                                        .value = TestText
                                    })

                                            ' The email is dated with the current League.GameDate,
                                            ' not the real-world clock.
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Day",
                                        .value = League.GameDate
                                    })
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@UserID",
                                        .value = GMID
                                    })
                                            ' Team incidents are stored with ActionNeeded = 1,
                                            ' unlike the coach complaints further down, which use
                                            ' 0. ActionTaken and Read both start at 0.
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@ActionNeeded",
                                        .value = 1
                                    })
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@ActionTaken",
                                        .value = 0
                                    })
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Read",
                                        .value = 0
                                    })

                                            ' Player is 0 because a team incident involves two
                                            ' players; both are referenced inside the message HTML
                                            ' instead.
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Player",
                                        .value = 0
                                    })

                                            ' The team column comes from the recipient's
                                            ' NonPlayerList record rather than from the TeamID
                                            ' loop variable.
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@TeamID",
                                        .value = NonPlayerList(GMID).TeamID
                                    })
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Type",
                                        .value = "incident"
                                    })

                                            ' Every value, including the generated HTML message,
                                            ' is passed as a named parameter instead of being
                                            ' concatenated into the SQL text.
                                            sql = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                                            ' The row goes into the database keyed by the
                                            ' recipient's NonPlayerID. When neither the GM nor the
                                            ' head coach is human, no row is inserted.
                                            If NonPlayerList(TeamList(TeamID).GMID).IsHuman Then
                                                g_ownerDB(NonPlayerList(TeamList(TeamID).GMID).NonPlayerID).preparedInsert(sql, fields, Nothing)
                                            ElseIf NonPlayerList(TeamList(TeamID).GetCoachID(1)).IsHuman Then
                                                g_ownerDB(NonPlayerList(TeamList(TeamID).GetCoachID(1)).NonPlayerID).preparedInsert(sql, fields, Nothing)
                                            End If
                                            ' The email sound plays when the loaded user is either
                                            ' the head coach or the GM, whichever of them received
                                            ' the row.
                                            If NonPlayerList(TeamList(TeamID).GetCoachID(1)).NonPlayerID = UserLoaded Or NonPlayerList(TeamList(TeamID).GMID).NonPlayerID = UserLoaded Then
                                                PlayNonLoopSound("app\sound\email.wav")
                                            End If
                                        End If
                                        ' Both players are marked as having had an incident. This
                                        ' stops their own FizzlePlayer totals from being applied
                                        ' in the apply loop, whatever later pairs add to them.
                                        FizzleStatus(x) = False
                                        FizzleStatus(y) = False
                                    Else
                                        'Major fisticuffs
                                        If .AttitudeT > 80 Then
                                            ProbabilityI = 5000
                                        ElseIf .AttitudeT > 50 Then
                                            ProbabilityI = 7000
                                        Else
                                            ProbabilityI = 10000
                                        End If
                                        luckyNum = RandomRange(1, ProbabilityI)
                                        If luckyNum = 1 Then
                                            ' Takes 20% off with truncation, then subtracts 20
                                            ' more. For example, 80 gives 64 - 20 = 44, and 30
                                            ' gives 24 - 20 = 4.
                                            .AttitudeT = Int(.AttitudeT * 0.8) - 20
                                            PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).AttitudeT = Int(PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).AttitudeT * 0.8) - 20
                                            ' Bystanders use the same two personality checks as in
                                            ' the minor case, but each failed check costs 3
                                            ' points, so a single teammate can lose up to 6.
                                            For j = 1 To TeamList(TeamID).NumPlayers
                                                If j <> x And j <> y Then
                                                    ProbabilityI = .Personality + PlayerList(TeamList(TeamID).GetCurrentPlayers(j)).Personality
                                                    luckyNum = RandomRange(1, 200)
                                                    If luckyNum > ProbabilityI Then
                                                        .AttitudeT = (.AttitudeT - 0)
                                                        PlayerList(TeamList(TeamID).GetCurrentPlayers(j)).AttitudeT = PlayerList(TeamList(TeamID).GetCurrentPlayers(j)).AttitudeT - 3
                                                    End If

                                                    ProbabilityI = PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).Personality + PlayerList(TeamList(TeamID).GetCurrentPlayers(j)).Personality
                                                    luckyNum = RandomRange(1, 200)
                                                    If luckyNum > ProbabilityI Then
                                                        PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).AttitudeT = (PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).AttitudeT - 0)
                                                        PlayerList(TeamList(TeamID).GetCurrentPlayers(j)).AttitudeT = PlayerList(TeamList(TeamID).GetCurrentPlayers(j)).AttitudeT - 3
                                                    End If
                                                End If
                                            Next
                                            ' This email follows the same recipient, parameter and
                                            ' sound steps as the minor incident. Only the subject
                                            ' line and the five message texts differ.
                                            If TeamList(TeamID).HumanOwned Then
                                                If UserLoaded = TeamList(TeamID).GMID Then
                                                    Dim poptext As String
                                                    poptext = "You have a team incident email that needs handling in your inbox!"
                                                    g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" & poptext & "')")
                                                End If
                                                If NonPlayerList(TeamList(TeamID).GMID).IsHuman Then
                                                    GMID = TeamList(TeamID).GMID
                                                ElseIf NonPlayerList(TeamList(TeamID).GetCoachID(1)).IsHuman Then
                                                    GMID = TeamList(TeamID).GetCoachID(1)
                                                End If
                                                fields = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                            .name = "@From",
                                            .value = "Coach " & NonPlayerList(TeamList(TeamID).GetCoachID(2)).GetLastName
                                        })
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                            .name = "@Subject",
                                            .value = "Major Team Incident Report"
                                        })
                                                'Prepare the email
                                                Dim TextOne As String = "<a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a>"
                                                Dim TextTwo As String = "<a playerID=" & PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).PlayerID & " class='player-link'>" & PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).GetFirstName & " " & PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).GetLastName & "</a>"
                                                Dim luckyNum2 As Integer
                                                ' One of five harsher texts is chosen, with the Else
                                                ' text covering every draw other than 1 to 4.
                                                luckyNum2 = RandomRange(1, 5)
                                                If luckyNum2 = 1 Then
                                                    TestText = "Geez I hate to have to break this to you but " & TextOne & " and " & TextTwo & " just got done duking it out. I don't know if there's hope of fixing this but you can try giving them a call." & "<br><br>Both player's attitudes have dropped significantly as a result of this incident.<br><br><br>Coach " & NonPlayerList(TeamList(TeamID).GetCoachID(2)).GetLastName
                                                ElseIf luckyNum2 = 2 Then
                                                    TestText = TextOne & " just took a cheap shot at " & TextTwo & " in the locker room. It's already all over social media. Good luck trying to sort this out." & "<br><br>Both player's attitudes have dropped significantly as a result of this incident.<br><br><br>Coach " & NonPlayerList(TeamList(TeamID).GetCoachID(2)).GetLastName
                                                ElseIf luckyNum2 = 3 Then
                                                    TestText = "A bunch of guys just had to separate " & TextOne & " and " & TextTwo & ". Clearly these two don't like each other and it may be time to take drastic action to fix this." & "<br><br>Both player's attitudes have dropped significantly as a result of this incident.<br><br><br>Coach " & NonPlayerList(TeamList(TeamID).GetCoachID(2)).GetLastName
                                                ElseIf luckyNum2 = 4 Then
                                                    TestText = "I just wanted to let you know but I was walking by and overheard " & TextOne & " and " & TextTwo & " having a very heated argument. I don't what started it but I had to bring it to your attention so you can talk with the guys about this. Maybe you should give them a call." & "<br><br>Both player's attitudes have dropped significantly as a result of this incident.<br><br><br>Coach " & NonPlayerList(TeamList(TeamID).GetCoachID(2)).GetLastName
                                                Else
                                                    TestText = "You know I don't know if we're running a basketball team or a day care. " & TextOne & " and " & TextTwo & " just had a shoving match over a video game. I wish they showed that kind of passion on the floor. Anyway maybe there's hope to sort this out but we might need to clear these guys out of here to help the locker room morale." & "<br><br>Both player's attitudes have dropped significantly as a result of this incident.<br><br><br>Coach " & NonPlayerList(TeamList(TeamID).GetCoachID(2)).GetLastName
                                                End If

                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                            .name = "@Message",
                                            .value = TestText
                                        })
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                            .name = "@Day",
                                            .value = League.GameDate
                                        })
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                            .name = "@UserID",
                                            .value = GMID
                                        })
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                            .name = "@ActionNeeded",
                                            .value = 1
                                        })
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                            .name = "@ActionTaken",
                                            .value = 0
                                        })
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                            .name = "@Read",
                                            .value = 0
                                        })
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                            .name = "@Player",
                                            .value = 0
                                        })
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                            .name = "@TeamID",
                                            .value = NonPlayerList(GMID).TeamID
                                        })
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                            .name = "@Type",
                                            .value = "incident"
                                        })

                                                sql = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                                                ' Uses the same GM-then-head-coach precedence as the
                                                ' GMID choice, so the row lands in the matching
                                                ' owner's database.
                                                If NonPlayerList(TeamList(TeamID).GMID).IsHuman Then
                                                    g_ownerDB(NonPlayerList(TeamList(TeamID).GMID).NonPlayerID).preparedInsert(sql, fields, Nothing)
                                                ElseIf NonPlayerList(TeamList(TeamID).GetCoachID(1)).IsHuman Then
                                                    g_ownerDB(NonPlayerList(TeamList(TeamID).GetCoachID(1)).NonPlayerID).preparedInsert(sql, fields, Nothing)
                                                End If
                                                If NonPlayerList(TeamList(TeamID).GetCoachID(1)).NonPlayerID = UserLoaded Or NonPlayerList(TeamList(TeamID).GMID).NonPlayerID = UserLoaded Then
                                                    PlayNonLoopSound("app\sound\email.wav")
                                                End If
                                            End If
                                            ' Both players are excluded from having their drift
                                            ' applied, exactly as after a minor incident.
                                            FizzleStatus(x) = False
                                            FizzleStatus(y) = False
                                        End If
                                    End If
                                ElseIf CheckDestinyFriends(.Destiny, PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).Destiny) Then
                                    'Best buddies
                                    Fizzle = True
                                    ' Friendly pairs skip the generic drift because Fizzle is now
                                    ' True. Both players gain 1 point when a draw from 1 to 500 is
                                    ' below their combined Personality; a sum of 100 gives about
                                    ' 99 chances in 500. This gain goes straight onto AttitudeT,
                                    ' so it is not subject to the -1 to +1 cap on drift.
                                    ProbabilityI = .Personality + PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).Personality
                                    luckyNum = RandomRange(1, 500)
                                    If luckyNum < ProbabilityI Then
                                        .AttitudeT = .AttitudeT + 1
                                        PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).AttitudeT = PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).AttitudeT + 1
                                    End If
                                End If

                                ' Drift applies to pairs that are neither skipped nor friends, as
                                ' long as at least one of the two has not had an incident.
                                If (FizzleStatus(x) = True Or FizzleStatus(y) = True) And Fizzle = False Then
                                    ProbabilityI = .Personality + PlayerList(TeamList(TeamID).GetCurrentPlayers(y)).Personality
                                    ' The draw is compared with the pair's combined Personality. A
                                    ' draw at or below the sum can lead to a gain, a draw more
                                    ' than 100 above it leads to a loss, and anything in between
                                    ' changes nothing.
                                    luckyNum = RandomRange(1, 200)
                                    If luckyNum <= ProbabilityI Then
                                        luckyNum = RandomRange(1, 100)
                                        ' Draws from 80 to 100 are 21 values out of 100, so a
                                        ' favourable first draw turns into +1 for both slots only
                                        ' about a fifth of the time.
                                        If luckyNum >= 80 Then
                                            FizzlePlayer(x) = FizzlePlayer(x) + 1
                                            FizzlePlayer(y) = FizzlePlayer(y) + 1
                                        End If
                                    Else
                                        ' Example: with a combined Personality of 60, draws from
                                        ' 161 to 200 cost both slots 1, which is about 40 in 200.
                                        ' With a sum of 100 or more, no draw can exceed it by more
                                        ' than 100, so this loss never happens.
                                        If luckyNum > (ProbabilityI + 100) Then
                                            FizzlePlayer(x) = (FizzlePlayer(x) - 1)
                                            FizzlePlayer(y) = (FizzlePlayer(y) - 1)
                                        End If
                                    End If
                                End If

                            End If

                        End With
                    Next y
                Next x

                'Process any changes
                For x = 1 To TeamList(TeamID).NumPlayers
                    With PlayerList(TeamList(TeamID).GetCurrentPlayers(x))
                        If FizzleStatus(x) = True Then
                            ' Whatever the number of pairs, drift moves a player by at most one
                            ' point per call. For example, a total of 3 becomes +1 and -4 becomes
                            ' -1.
                            If FizzlePlayer(x) > 1 Then
                                FizzlePlayer(x) = 1
                            ElseIf FizzlePlayer(x) < -1 Then
                                FizzlePlayer(x) = -1
                            End If
                            .AttitudeT = .AttitudeT + FizzlePlayer(x)
                        End If
                        ' Every roster slot is clamped to 1 to 100, including players skipped as
                        ' injured or inactive and players hit by incidents. A value of zero or
                        ' below becomes 1, never 0.
                        If .AttitudeT <= 0 Then
                            .AttitudeT = 1
                        ElseIf .AttitudeT > 100 Then
                            .AttitudeT = 100
                        End If

                    End With
                Next

                'Now check each player's relationship with the head coach
                For x = 1 To TeamList(TeamID).NumPlayers
                    With PlayerList(TeamList(TeamID).GetCurrentPlayers(x))
                        Fizzle = False
                        ' Uses the same injury range and team-32 inactive rule as the pair stage,
                        ' now applied to a single player.
                        If .InjuryID >= enumInjury.Sore_1 And .InjuryID <= enumInjury.Retired_Permanent Then
                            Fizzle = True
                        ElseIf TeamID <= 32 And .Inactive Then
                            Fizzle = True
                        End If

                        If Fizzle = False Then
                            Fizzle = False
                            ' When player and head coach clash, a first-tier complaint is
                            ' possible. If it does not fire, a rarer second-tier complaint is
                            ' tried. Fizzle stays False either way, so the leadership drift below
                            ' still runs for this player.
                            If CheckDestinyProblem(.Destiny, NonPlayerList(TeamList(TeamID).GetCoachID(1)).Destiny) = True Then
                                'Randomly check for player bitching to coach
                                luckyNum = RandomRange(1, 600)
                                If luckyNum = 1 Then
                                    ' The penalty grows with the coach's Personality: a third of
                                    ' it truncated, plus 2. For example, a coach Personality of 60
                                    ' costs Int(20) + 2 = 22 points, and 0 costs 2.
                                    .AttitudeC = .AttitudeC - (Int(NonPlayerList(TeamList(TeamID).GetCoachID(1)).Personality / 3) + 2)
                                    If TeamList(TeamID).HumanOwned Then
                                        If NonPlayerList(TeamList(TeamID).GMID).IsHuman Then
                                            GMID = TeamList(TeamID).GMID
                                        ElseIf NonPlayerList(TeamList(TeamID).GetCoachID(1)).IsHuman Then
                                            GMID = TeamList(TeamID).GetCoachID(1)
                                        End If

                                        fields = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

                                        ' Complaints come from the player himself, so the sender
                                        ' is the player's full name rather than a coach.
                                        fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@From",
                                        .value = PlayerList(TeamList(TeamID).GetCurrentPlayers(x)).GetFirstName & " " & PlayerList(TeamList(TeamID).GetCurrentPlayers(x)).GetLastName
                                    })
                                        fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Subject",
                                        .value = "Problem With Coach " & NonPlayerList(TeamList(TeamID).GetCoachID(1)).GetLastName
                                    })
                                        Dim luckyNum2 As Integer
                                        ' One of five texts is picked, each signed with the
                                        ' player's name. The fourth text names the head coach by
                                        ' last name.
                                        luckyNum2 = RandomRange(1, 5)
                                        If luckyNum2 = 1 Then
                                            TestText = "I just wanted to let you know I'm not very happy with my relationship with coach. I know there's been some rough patches but maybe you can call him and ask him to change his personality up some so we do not clash." & "<br><br><br>" & .GetFirstName & " " & .GetLastName
                                        ElseIf luckyNum2 = 2 Then
                                            TestText = "Look, I think coach has it out for me and that's not cool. Can you either call him and ask him to act differently or maybe even get a new coach here that would be better to play for?" & "<br><br><br>" & .GetFirstName & " " & .GetLastName
                                        ElseIf luckyNum2 = 3 Then
                                            TestText = "I have to tell you I really don't get along well with coach. I think we really need a new head coach here." & "<br><br><br>" & .GetFirstName & " " & .GetLastName
                                        ElseIf luckyNum2 = 4 Then
                                            TestText = "I don't think things are going to work out for me here with " & NonPlayerList(TeamList(TeamID).GetCoachID(1)).GetLastName & " in charge. He complains about everything I do. You might need to make some changes there if you know what I mean." & "<br><br><br>" & .GetFirstName & " " & .GetLastName
                                        ElseIf luckyNum2 = 5 Then
                                            TestText = "I try not to complain about these things but I just don't seem to get along with coach. Maybe you should give him a call and ask him to change up some things about himself if you want to keep me here." & "<br><br><br>" & .GetFirstName & " " & .GetLastName
                                        End If
                                        fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Message",
                                        .value = TestText
                                    })
                                        fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Day",
                                        .value = League.GameDate
                                    })
                                        fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@UserID",
                                        .value = GMID
                                    })
                                        ' Complaints are stored with ActionNeeded = 0, unlike team
                                        ' incidents.
                                        fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@ActionNeeded",
                                        .value = 0
                                    })
                                        fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@ActionTaken",
                                        .value = 0
                                    })
                                        fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Read",
                                        .value = 0
                                    })

                                        ' The complaining player's ID is stored in the Player
                                        ' column, so the row is tied to one player.
                                        fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Player",
                                        .value = PlayerList(TeamList(TeamID).GetCurrentPlayers(x)).PlayerID
                                    })

                                        fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@TeamID",
                                        .value = NonPlayerList(GMID).TeamID
                                    })
                                        fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Type",
                                        .value = "player_incident1"
                                    })

                                        sql = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                                        ' Uses the same recipient precedence as for team
                                        ' incidents. No toast is shown for complaints; only the
                                        ' sound below plays.
                                        If NonPlayerList(TeamList(TeamID).GMID).IsHuman Then
                                            g_ownerDB(NonPlayerList(TeamList(TeamID).GMID).NonPlayerID).preparedInsert(sql, fields, Nothing)
                                        ElseIf NonPlayerList(TeamList(TeamID).GetCoachID(1)).IsHuman Then
                                            g_ownerDB(NonPlayerList(TeamList(TeamID).GetCoachID(1)).NonPlayerID).preparedInsert(sql, fields, Nothing)
                                        End If
                                        If NonPlayerList(TeamList(TeamID).GetCoachID(1)).NonPlayerID = UserLoaded Or NonPlayerList(TeamList(TeamID).GMID).NonPlayerID = UserLoaded Then
                                            PlayNonLoopSound("app\sound\email.wav")
                                        End If
                                    End If
                                Else
                                    ' The second tier is only tried when the 1-in-600 draw missed,
                                    ' and it needs a 1 out of 4000.
                                    luckyNum = RandomRange(1, 4000)
                                    If luckyNum = 1 Then
                                        ' A larger penalty than the first tier: 65% of the coach's
                                        ' Personality truncated, plus 2. For example, a coach
                                        ' Personality of 60 costs Int(39) + 2 = 41 points.
                                        .AttitudeC = .AttitudeC - (Int(NonPlayerList(TeamList(TeamID).GetCoachID(1)).Personality * 0.65) + 2)
                                        If TeamList(TeamID).HumanOwned Then
                                            If NonPlayerList(TeamList(TeamID).GMID).IsHuman Then
                                                GMID = TeamList(TeamID).GMID
                                                ' GMIsHuman records which of the two received the
                                                ' email, so the wording below addresses either the
                                                ' GM or the human coach.
                                                GMIsHuman = True
                                            ElseIf NonPlayerList(TeamList(TeamID).GetCoachID(1)).IsHuman Then
                                                GMID = TeamList(TeamID).GetCoachID(1)
                                                GMIsHuman = False
                                            End If

                                            fields = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@From",
                                    .value = PlayerList(TeamList(TeamID).GetCurrentPlayers(x)).GetFirstName & " " & PlayerList(TeamList(TeamID).GetCurrentPlayers(x)).GetLastName
                                })

                                            ' A human GM receives a message about the coach, while
                                            ' a human head coach receives one written to him
                                            ' directly. Both are signed with the player's name.
                                            If GMIsHuman Then
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Subject",
                                        .value = "Problems With Coach"
                                    })
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Message",
                                        .value = "I'm just letting you know that I can't take much more of this coach. I'm willing to take criticism but he's just relentless. Not everything can be my fault and this needs to change or I'm outta here." & "<br><br><br>" & PlayerList(TeamList(TeamID).GetCurrentPlayers(x)).GetFirstName & " " & PlayerList(TeamList(TeamID).GetCurrentPlayers(x)).GetLastName
                                    })
                                            Else
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Subject",
                                        .value = "Our Relationship"
                                    })
                                                fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                        .name = "@Message",
                                        .value = "Coach - I'm tired of the way you've been disrespecting me in front of the team lately. I'm willing to take criticism but I'm not going to just put up with you saying that kind of stuff to me." & "<br><br><br>" & PlayerList(TeamList(TeamID).GetCurrentPlayers(x)).GetFirstName & " " & PlayerList(TeamList(TeamID).GetCurrentPlayers(x)).GetLastName
                                    })
                                            End If

                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Day",
                                    .value = League.GameDate
                                })
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@UserID",
                                    .value = GMID
                                })
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@ActionNeeded",
                                    .value = 0
                                })
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@ActionTaken",
                                    .value = 0
                                })
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Read",
                                    .value = 0
                                })

                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Player",
                                    .value = PlayerList(TeamList(TeamID).GetCurrentPlayers(x)).PlayerID
                                })

                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@TeamID",
                                    .value = NonPlayerList(GMID).TeamID
                                })
                                            ' This type value separates second-tier complaints
                                            ' from the first tier's player_incident1.
                                            fields.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Type",
                                    .value = "player_incident2"
                                })

                                            sql = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                                            If NonPlayerList(TeamList(TeamID).GMID).IsHuman Then
                                                g_ownerDB(NonPlayerList(TeamList(TeamID).GMID).NonPlayerID).preparedInsert(sql, fields, Nothing)
                                            ElseIf NonPlayerList(TeamList(TeamID).GetCoachID(1)).IsHuman Then
                                                g_ownerDB(NonPlayerList(TeamList(TeamID).GetCoachID(1)).NonPlayerID).preparedInsert(sql, fields, Nothing)
                                            End If
                                            If NonPlayerList(TeamList(TeamID).GetCoachID(1)).NonPlayerID = UserLoaded Or NonPlayerList(TeamList(TeamID).GMID).NonPlayerID = UserLoaded Then
                                                PlayNonLoopSound("app\sound\email.wav")
                                            End If
                                        End If
                                    End If
                                End If
                            ElseIf CheckDestinyFriends(.Destiny, NonPlayerList(TeamList(TeamID).GetCoachID(1)).Destiny) Then
                                ' A friendly player skips the leadership drift. He gains 1
                                ' AttitudeC only when a draw from 1 to 500 is below 10, which is
                                ' nine values, or about 9 chances in 500.
                                Fizzle = True
                                luckyNum = RandomRange(1, 500)
                                If luckyNum < 10 Then
                                    .AttitudeC = (.AttitudeC + 1)
                                End If
                            End If
                            ' Leadership drift covers every playable player who is not a friend of
                            ' the coach, including those who clash with him.
                            If Fizzle = False Then
                                luckyNum = RandomRange(1, 100)
                                ' A head coach ID of 0 or less counts as no coach, and Leadership
                                ' is then 0.
                                If TeamList(TeamID).GetCoachID(1) > 0 Then
                                    ' Multiplication binds first, so this is 90 minus seven times
                                    ' the three experience values added together. For example,
                                    ' values of 2, 3 and 1 give 90 - 42 = 48; a total of 13 or
                                    ' more makes the score negative.
                                    Leadership = 100 - (NonPlayerList(TeamList(TeamID).GetCoachID(1)).GetExperience(1) + NonPlayerList(TeamList(TeamID).GetCoachID(1)).GetExperience(2) + NonPlayerList(TeamList(TeamID).GetCoachID(1)).GetExperience(3)) * 7 - 10
                                Else
                                    Leadership = 0
                                End If
                                ' Players whose Personality is at or below the score risk losing
                                ' attitude. With Leadership 48 and Personality 30, the gap is 18:
                                ' draws 1 to 18 take 1 to 3 points, draws 19 to 36 add 1, and
                                ' higher draws change nothing.
                                If .Personality <= Leadership Then
                                    ProbabilityI = Leadership - .Personality
                                    If luckyNum <= ProbabilityI Then
                                        .AttitudeC = (.AttitudeC - RandomRange(1, 3))
                                    Else
                                        If luckyNum <= (ProbabilityI * 2) Then
                                            .AttitudeC = (.AttitudeC + 1)
                                        End If
                                    End If
                                Else
                                    ' Players above the score tend to gain. With Personality 70
                                    ' and Leadership 48, the gap is 22, so about 22 draws in 100
                                    ' add 1. Otherwise a fresh draw of 1 or 2 out of 100 takes 1
                                    ' point.
                                    ProbabilityI = .Personality - Leadership
                                    If luckyNum <= ProbabilityI Then
                                        .AttitudeC = (.AttitudeC + 1)
                                    Else
                                        luckyNum = RandomRange(1, 100)
                                        If luckyNum <= 2 Then .AttitudeC = (.AttitudeC - 1)
                                    End If
                                End If
                            End If
                            ' AttitudeC is clamped to 1 to 100 only for players that passed the
                            ' injury and inactive checks. Skipped players keep their value
                            ' unchanged.
                            If .AttitudeC <= 0 Then
                                .AttitudeC = 1
                            ElseIf .AttitudeC > 100 Then
                                .AttitudeC = 100
                            End If
                        End If
                    End With
                Next
            End If
        Next

        'Now process the trading block
        For i = 1 To League.NumTeams
            With TeamList(i)
                For x = 1 To .NumPlayers
                    If PlayerList(.GetCurrentPlayers(x)).TradeBlock Then
                        luckyNum = RandomRange(1, 100)
                        ' Draws 1 and 2 out of 100 call GenMedia with the player's ID and the
                        ' value 10, so each listed player has about a 2% chance per call.
                        If luckyNum <= 2 Then
                            GenMedia(.GetCurrentPlayers(x), 10)

                        End If
                    End If
                Next
            End With
        Next
    End Sub
End Module
