' Builds one HTML recap of the finished summer league and mails it into every human owner's
' database. The same two top-ten arrays are reset and refilled five times from DLeagueStatsList,
' once each for points, assists, rebounds, blocks and steals per game, and each filled ranking is
' appended as an HTML section to a single string. Only after all five sections exist does the
' mailing loop run, because every message embeds that same text. The champion comes from game 1 of
' ScheduleList(26), and each message is written as an Emails row through the recipient's own
' g_ownerDB connection.
Partial Module modProcesses
    ''' <summary>
    ''' Reads DLeagueStatsList, PlayerList, TeamList, NonPlayerList and ScheduleList(26) and changes
    ''' none of them; its only writes are the inserted email rows.
    ''' </summary>
    Public Sub SummerLeagueRecap()
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim sSQL As String
        Dim strNewMessage As String
        ' This first list is never filled; a fresh one replaces it for each recipient before any
        ' insert.
        Dim parameters As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        ' Slots 1 to 10 hold ranks 1 to 10 and slot 0 is never used. A PlayerID of 0 marks an
        ' empty slot, and both arrays are reused for every stat, not just points.
        Dim ppgID(0 To 10) As Integer
        Dim ppgTotal(0 To 10) As Double

        ' Empty slots total 0, so the first ten positive values always get in.
        For j = 1 To 10
            ppgID(j) = 0
            ppgTotal(j) = 0
        Next

        For j = 1 To DLeagueStatsList.Count()
            With DLeagueStatsList.Item(j)
                ' Cheap gate: only a value strictly above the current tenth place can enter. A
                ' player at 0.0 or below never enters, so a list can end with fewer than ten
                ' names.
                If .PPG > ppgTotal(10) Then
                    For k = 1 To 10
                        ' Picks the first rank the value strictly beats, so on a tie the player
                        ' met earlier in DLeagueStatsList keeps the higher rank.
                        If .PPG > ppgTotal(k) Then
                            ' Shifts ranks k to 9 down one place, overwriting rank 10. Example:
                            ' totals 20, 18, 15 and a new 19 give k = 2; slot 3 takes 18, and slot
                            ' 2 is then freed for 19.
                            For l = 10 To k + 1 Step -1
                                ppgID(l) = ppgID(l - 1)
                                ppgTotal(l) = ppgTotal(l - 1)
                            Next l
                            ppgID(k) = .PlayerID
                            ppgTotal(k) = CDbl(.PPG)
                            ' Without this the value would also be written into every lower rank
                            ' it beats.
                            Exit For
                        End If
                    Next k
                End If
            End With
        Next j

        ' Accumulates all five leader sections, whatever the variable's name suggests.
        Dim strPPGLeaders As String = "<b>Points Per Game Leaders</b><br><hr><br>"
        For j = 1 To 10
            ' Empty slots are skipped, so short lists print only real entries.
            If ppgID(j) > 0 Then
                ' The stored PlayerID is used directly as a PlayerList key, so stats IDs must
                ' match PlayerList keys.
                With PlayerList.Item(ppgID(j))
                    ' A player with a team shows that team's logo; TeamID 0 or below falls back to
                    ' the league logo at GetLeagueLogoPath(1).
                    If .TeamID > 0 Then
                        ' The "0.0" format rounds to one decimal, so 18.46 prints as 18.5. The
                        ' playerID attribute and player-link class let the message viewer link the
                        ' name.
                        strPPGLeaders = strPPGLeaders & "<image src ='disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath() & "' height='15px' width='15px'>&nbsp;<a playerID=" & ppgID(j) & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> - " & Format(ppgTotal(j), "0.0") & "<br>"
                    Else
                        strPPGLeaders = strPPGLeaders & "<image src ='disk://graphics/logos/" & League.GetLeagueLogoPath(1) & "' height='15px' width='15px'>&nbsp;<a playerID=" & ppgID(j) & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> - " & Format(ppgTotal(j), "0.0") & "<br>"
                    End If
                End With
            End If
        Next j

        ' Must clear before the next stat, otherwise the points values left here would block lower
        ' assist numbers at the gate.
        For j = 1 To 10
            ppgID(j) = 0
            ppgTotal(j) = 0
        Next

        For j = 1 To DLeagueStatsList.Count()
            With DLeagueStatsList.Item(j)
                ' Same insertion as for points, keyed on assists per game.
                If .APG > ppgTotal(10) Then
                    For k = 1 To 10
                        If .APG > ppgTotal(k) Then
                            For l = 10 To k + 1 Step -1
                                ppgID(l) = ppgID(l - 1)
                                ppgTotal(l) = ppgTotal(l - 1)
                            Next l
                            ppgID(k) = .PlayerID
                            ppgTotal(k) = CDbl(.APG)
                            Exit For
                        End If
                    Next k
                End If
            End With
        Next j

        ' The leading break separates each new section from the previous list.
        strPPGLeaders = strPPGLeaders & "<br><b>Assists Per Game Leaders</b><br><hr><br>"
        For j = 1 To 10
            If ppgID(j) > 0 Then
                With PlayerList.Item(ppgID(j))
                    If .TeamID > 0 Then
                        strPPGLeaders = strPPGLeaders & "<image src ='disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath() & "' height='15px' width='15px'>&nbsp;<a playerID=" & ppgID(j) & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> - " & Format(ppgTotal(j), "0.0") & "<br>"
                    Else
                        strPPGLeaders = strPPGLeaders & "<image src ='disk://graphics/logos/" & League.GetLeagueLogoPath(1) & "' height='15px' width='15px'>&nbsp;<a playerID=" & ppgID(j) & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> - " & Format(ppgTotal(j), "0.0") & "<br>"
                    End If
                End With
            End If
        Next j

        ' Reset again so the rebound ranking starts empty.
        For j = 1 To 10
            ppgID(j) = 0
            ppgTotal(j) = 0
        Next

        For j = 1 To DLeagueStatsList.Count()
            With DLeagueStatsList.Item(j)
                ' Same ranking pass on rebounds per game.
                If .RPG > ppgTotal(10) Then
                    For k = 1 To 10
                        If .RPG > ppgTotal(k) Then
                            For l = 10 To k + 1 Step -1
                                ppgID(l) = ppgID(l - 1)
                                ppgTotal(l) = ppgTotal(l - 1)
                            Next l
                            ppgID(k) = .PlayerID
                            ppgTotal(k) = CDbl(.RPG)
                            Exit For
                        End If
                    Next k
                End If
            End With
        Next j

        ' Rebound section heading, appended after the assists list.
        strPPGLeaders = strPPGLeaders & "<br><b>Rebounds Per Game Leaders</b><br><hr><br>"
        For j = 1 To 10
            If ppgID(j) > 0 Then
                With PlayerList.Item(ppgID(j))
                    If .TeamID > 0 Then
                        strPPGLeaders = strPPGLeaders & "<image src ='disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath() & "' height='15px' width='15px'>&nbsp;<a playerID=" & ppgID(j) & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> - " & Format(ppgTotal(j), "0.0") & "<br>"
                    Else
                        strPPGLeaders = strPPGLeaders & "<image src ='disk://graphics/logos/" & League.GetLeagueLogoPath(1) & "' height='15px' width='15px'>&nbsp;<a playerID=" & ppgID(j) & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> - " & Format(ppgTotal(j), "0.0") & "<br>"
                    End If
                End With
            End If
        Next j

        ' Reset before ranking blocks.
        For j = 1 To 10
            ppgID(j) = 0
            ppgTotal(j) = 0
        Next

        For j = 1 To DLeagueStatsList.Count()
            With DLeagueStatsList.Item(j)
                ' Same ranking pass on blocks per game.
                If .BPG > ppgTotal(10) Then
                    For k = 1 To 10
                        If .BPG > ppgTotal(k) Then
                            For l = 10 To k + 1 Step -1
                                ppgID(l) = ppgID(l - 1)
                                ppgTotal(l) = ppgTotal(l - 1)
                            Next l
                            ppgID(k) = .PlayerID
                            ppgTotal(k) = CDbl(.BPG)
                            Exit For
                        End If
                    Next k
                End If
            End With
        Next j

        ' Blocks section heading.
        strPPGLeaders = strPPGLeaders & "<br><b>Blocks Per Game Leaders</b><br><hr><br>"
        For j = 1 To 10
            If ppgID(j) > 0 Then
                With PlayerList.Item(ppgID(j))
                    If .TeamID > 0 Then
                        strPPGLeaders = strPPGLeaders & "<image src ='disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath() & "' height='15px' width='15px'>&nbsp;<a playerID=" & ppgID(j) & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> - " & Format(ppgTotal(j), "0.0") & "<br>"
                    Else
                        strPPGLeaders = strPPGLeaders & "<image src ='disk://graphics/logos/" & League.GetLeagueLogoPath(1) & "' height='15px' width='15px'>&nbsp;<a playerID=" & ppgID(j) & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> - " & Format(ppgTotal(j), "0.0") & "<br>"
                    End If
                End With
            End If
        Next j

        ' Reset before ranking steals, the last stat.
        For j = 1 To 10
            ppgID(j) = 0
            ppgTotal(j) = 0
        Next

        For j = 1 To DLeagueStatsList.Count()
            With DLeagueStatsList.Item(j)
                ' Same ranking pass on steals per game.
                If .SPG > ppgTotal(10) Then
                    For k = 1 To 10
                        If .SPG > ppgTotal(k) Then
                            For l = 10 To k + 1 Step -1
                                ppgID(l) = ppgID(l - 1)
                                ppgTotal(l) = ppgTotal(l - 1)
                            Next l
                            ppgID(k) = .PlayerID
                            ppgTotal(k) = CDbl(.SPG)
                            Exit For
                        End If
                    Next k
                End If
            End With
        Next j

        ' Steals is the final section, and the string is complete after this loop.
        strPPGLeaders = strPPGLeaders & "<br><b>Steals Per Game Leaders</b><br><hr><br>"
        For j = 1 To 10
            If ppgID(j) > 0 Then
                With PlayerList.Item(ppgID(j))
                    If .TeamID > 0 Then
                        strPPGLeaders = strPPGLeaders & "<image src ='disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath() & "' height='15px' width='15px'>&nbsp;<a playerID=" & ppgID(j) & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> - " & Format(ppgTotal(j), "0.0") & "<br>"
                    Else
                        strPPGLeaders = strPPGLeaders & "<image src ='disk://graphics/logos/" & League.GetLeagueLogoPath(1) & "' height='15px' width='15px'>&nbsp;<a playerID=" & ppgID(j) & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> - " & Format(ppgTotal(j), "0.0") & "<br>"
                    End If
                End With
            End If
        Next j

        ' Only entries flagged IsHuman get a message; every other entry is skipped.
        For j = 1 To NonPlayerList.Count()
            If NonPlayerList.Item(j).IsHuman Then
                ' The sound plays only when email sounds are on and this recipient is the loaded
                ' user, so it plays at most once per loaded user rather than once per message.
                If EmailSoundPlay And UserLoaded = NonPlayerList.Item(j).NonPlayerID Then
                    PlayNonLoopSound("app\sound\email.wav")
                End If

                'send summer league recap message
                If ScheduleList(26).Item(1).HomeScore > ScheduleList(26).Item(1).VisitorScore Then
                    ' The home team is the winner only with a strictly higher score, so a tie
                    ' falls to the Else branch and names the visitor. The winner's city and team
                    ' name are given, but only the loser's city. The winner's score is printed
                    ' first, e.g. home 98, visitor 95 gives "98-95".
                    strNewMessage = "The summer league has now concluded. Here is a recap of the exciting action in this year's summer league. Congratulations to the " & TeamList.Item(ScheduleList(26).Item(1).Home).GetCityName & " " & TeamList.Item(ScheduleList(26).Item(1).Home).GetTeamName & " who defeated " & TeamList.Item(ScheduleList(26).Item(1).Visitor).GetCityName & " by a score of " & ScheduleList(26).Item(1).HomeScore & "-" & ScheduleList(26).Item(1).VisitorScore & " to win the summer league championship.<br><br>" & strPPGLeaders
                Else
                    ' Visitor branch; the scores are reversed so the winner's score is still
                    ' printed first.
                    strNewMessage = "The summer league has now concluded. Here is a recap of the exciting action in this year's summer league. Congratulations to the " & TeamList.Item(ScheduleList(26).Item(1).Visitor).GetCityName & " " & TeamList.Item(ScheduleList(26).Item(1).Visitor).GetTeamName & " who defeated " & TeamList.Item(ScheduleList(26).Item(1).Home).GetCityName & " by a score of " & ScheduleList(26).Item(1).VisitorScore & "-" & ScheduleList(26).Item(1).HomeScore & " to win the summer league championship.<br><br>" & strPPGLeaders
                End If
                ' A new list per recipient keeps parameters from the previous owner's message out
                ' of this insert.
                parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "League Commissioner"})
                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Summer League Recap"})
                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = strNewMessage})
                ' The day is fixed at 27 rather than taken from any current-day value.
                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = 27})
                ' UserID and TeamID come from the recipient, so each row belongs to that owner and
                ' their team.
                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@UserID", .value = NonPlayerList.Item(j).NonPlayerID})
                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = NonPlayerList.Item(j).TeamID})
                ' Tags the row with the recap type so it can be told apart from other emails.
                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "slrecap"})
                ' From is bracketed because it is an SQL keyword; every value goes in through the
                ' named parameters above.
                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                ' Each recipient's row goes to the database indexed by their own NonPlayerID, so
                ' owners never share an Emails table.
                g_ownerDB(NonPlayerList.Item(j).NonPlayerID).preparedInsert(sSQL, parameters, Nothing)
            End If
        Next j
    End Sub
End Module
