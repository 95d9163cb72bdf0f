' Hands out monthly player awards and builds a loss-based team ordering from the global league
' lists. MonthlyActivity scans PlayerList first for the best rookie and then for the best player
' in each team group, ranking players by average monthly score. For each winner it adds a clsAward
' to AwardList, calls MakeAwardStory, and writes a notification email into the owner database when
' a human GM runs the winner's team. The player pass zeroes MonthG and MonthScore for each player
' it scans, so the rookie pass has to run before it, which it does. SortByRecord_EndSim fills
' sDraftOrder_Sim from a clsSortedList keyed by team losses, reading the list from its last entry
' to its first.
Partial Module modProcesses

    '************************************************************************************************************************
    'MonthlyActivity
    'To determine the Rookie of the month, and the Player of the Month.
    '************************************************************************************************************************
    Public Sub MonthlyActivity()
        Dim pid As Integer, i As Integer, x As Integer, TS As Integer, TG As Integer, a As Integer
        Dim ROTM As Integer, POTM As Integer, RookieID As Integer
        Dim loopstart As Integer, loopend As Integer
        Dim ThisAward As New clsAward
        Dim ROTMJobbler As New CRookieGen, DDSCBFileName As String, CivsBack As Boolean
        Dim sqlParameters As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim sSQL As String
        Dim partofliteral As String


        ' The DDSCB file is loaded into the generator only when a path is configured; the literal
        ' "none", a single space and an empty string all count as no path.
        If Not (League.GetDDSCBPath = "none" Or League.GetDDSCBPath = " " Or League.GetDDSCBPath = "") Then
            DDSCBFileName = GetDDSCBFiles()
            Call ROTMJobbler.InitDDSCB(DDSCBFileName)
        End If

        'Find Overall Rookie of the month
        ROTM = 0
        ' A rookie must have zero in experience slot 1 and a team ID from 1 to 32. The score is
        ' the floored average MonthScore/MonthG when both are positive; for example, 45 points in
        ' 4 games gives Int(11.25) = 11. Otherwise the raw MonthScore is compared. Because ROTM
        ' starts at 0 and the test is strict, a winner needs a positive score, and on a tie the
        ' earlier player in the list wins.
        For i = 1 To PlayerList.Count
            If PlayerList.Item(i).GetExperience(1) = 0 And PlayerList.Item(i).TeamID > 0 And PlayerList.Item(i).TeamID <= 32 Then
                TS = PlayerList.Item(i).MonthScore
                TG = PlayerList.Item(i).MonthG
                If TS > 0 And TG > 0 Then
                    TS = CInt(Int(TS / TG))
                End If
                If TS > ROTM Then
                    pid = PlayerList.Item(i).PlayerID
                    ROTM = TS
                End If
            End If
        Next i
        ' The winner's PlayerID is then used directly as the PlayerList index for every lookup
        ' below, and 0 means nobody qualified.
        RookieID = pid
        If RookieID > 0 Then
            PlayerList.Item(RookieID).RookieOfMonth += 1
            ThisAward = New clsAward
            ' The overall award label is the first save name plus a fixed suffix, and it is reused
            ' as the award name, the story text and the email subject.
            partofliteral = League.GetSaveName(1) & " Rookie of the Month"
            ThisAward.SetAward(partofliteral)
            ThisAward.Season = League.SeasonID
            ' Month and Week both take the current GameDate value.
            ThisAward.Month = League.GameDate
            ThisAward.Week = League.GameDate
            ThisAward.SetPlayerName(PlayerList.Item(RookieID).GetFirstName & " " & PlayerList.Item(RookieID).GetLastName)
            ThisAward.SetTeamName(TeamList.Item(PlayerList.Item(RookieID).TeamID).GetCityName & " " & TeamList.Item(PlayerList.Item(RookieID).TeamID).GetTeamName)
            ThisAward.PlayerID = RookieID
            AwardList.Add(ThisAward)
            Call MakeAwardStory(partofliteral, PlayerList.Item(RookieID).TeamID, RookieID)
            ' The email is sent only when the team is human-owned, has a positive GMID, and that
            ' non-player is flagged human. Checking GMID first keeps NonPlayerList from being
            ' indexed with 0.
            If TeamList.Item(PlayerList.Item(RookieID).TeamID).HumanOwned = True Then
                If TeamList.Item(PlayerList.Item(RookieID).TeamID).GMID > 0 Then
                    CivsBack = (NonPlayerList.Item(TeamList.Item(PlayerList.Item(RookieID).TeamID).GMID).IsHuman = True)
                Else
                    CivsBack = False
                End If
            Else
                CivsBack = False
            End If
            If CivsBack = True Then
                sqlParameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                'Create the email in their Phone System
                sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "League Commissioner"})
                sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = partofliteral})
                ' The rookie message wraps the player's name in an anchor that carries the
                ' playerID and a player-link class; the player-of-the-month message uses plain
                ' text.
                sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = "Congratulations to your organization and to <a playerID=" & PlayerList.Item(RookieID).PlayerID & " class='player-link'>" & PlayerList.Item(RookieID).GetFirstName() & " " & PlayerList.Item(RookieID).GetLastName() & "</a> for being named Rookie of the Month."})
                sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@UserID", .value = NonPlayerList.Item(TeamList.Item(PlayerList.Item(RookieID).TeamID).GMID).NonPlayerID})
                sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = NonPlayerList.Item(TeamList.Item(PlayerList.Item(RookieID).TeamID).GMID).TeamID})
                sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "rotmnotify"})

                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                ' The row goes into the GM's own database, which g_ownerDB selects by NonPlayerID.
                g_ownerDB(NonPlayerList.Item(TeamList.Item(PlayerList.Item(RookieID).TeamID).GMID).NonPlayerID).preparedInsert(sSQL, sqlParameters, Nothing)
            End If
        End If
        'End of overall rookie

        If League.IgnoreForeign = False Then
            ' Eleven groups are scanned when foreign leagues are included, and only the first two
            ' when they are ignored.
            x = 11
        Else
            x = 2
        End If
        ' Group 1 covers teams 1 to NumTeams, group 2 covers teams 33 to 64, and later groups use
        ' the eight-team blocks computed below.
        For a = 1 To x
            If a = 1 Then
                loopstart = 1
                loopend = League.NumTeams
            ElseIf a = 2 Then
                loopstart = 33
                loopend = 64
            Else
                ' Ranges from group 3 on are eight-team blocks. For example, a=3 gives teams 65 to
                ' 72 and a=11 gives 129 to 136.
                loopstart = (a - 3) * 8 + 65
                loopend = loopstart + 7
            End If
            'Find Player of the month
            ROTM = 0
            ' pid is reset for each group so that a group with no scoring player does not reuse
            ' the previous group's winner.
            pid = 0
            For i = 1 To PlayerList.Count
                ' Unlike the rookie pass, there is no experience filter here, so rookies also
                ' compete for player of the month.
                If PlayerList.Item(i).TeamID >= loopstart And PlayerList.Item(i).TeamID <= loopend Then
                    TS = PlayerList.Item(i).MonthScore
                    TG = PlayerList.Item(i).MonthG
                    If TS > 0 And TG > 0 Then
                        TS = CInt(Int(TS / TG))
                    End If
                    If TS > ROTM Then
                        pid = PlayerList.Item(i).PlayerID
                        ROTM = TS
                    End If
                    ' The monthly counters are cleared only after this player's score has been
                    ' compared. Players whose team falls outside every scanned range keep their
                    ' totals.
                    PlayerList.Item(i).MonthG = 0
                    PlayerList.Item(i).MonthScore = 0
                End If
            Next i
            POTM = pid
            If POTM > 0 Then
                ' A group 2 winner still gets an award, a story and an email, but its
                ' PlayerOfMonth counter is not incremented.
                If a <> 2 Then
                    PlayerList.Item(POTM).PlayerOfMonth += 1
                End If
                ThisAward = New clsAward
                ' Groups 1 and 2 are named by GetSaveName(a), and later groups by GetConfName(a)
                ' with the same index.
                If a <= 2 Then
                    partofliteral = League.GetSaveName(a) & " Player of the Month"
                Else
                    partofliteral = League.GetConfName(a) & " Player of the Month"
                End If
                ThisAward.SetAward(partofliteral)
                ThisAward.Season = League.SeasonID
                ThisAward.Month = League.GameDate
                ThisAward.Week = League.GameDate
                ThisAward.SetPlayerName(PlayerList.Item(POTM).GetFirstName & " " & PlayerList.Item(POTM).GetLastName)
                ThisAward.SetTeamName(TeamList.Item(PlayerList.Item(POTM).TeamID).GetCityName & " " & TeamList.Item(PlayerList.Item(POTM).TeamID).GetTeamName)
                ThisAward.PlayerID = POTM
                AwardList.Add(ThisAward)
                Call MakeAwardStory(partofliteral, PlayerList.Item(POTM).TeamID, POTM)
                ' This uses the same human-GM test as the rookie email, for the same reason.
                If TeamList.Item(PlayerList.Item(POTM).TeamID).HumanOwned = True Then
                    If TeamList.Item(PlayerList.Item(POTM).TeamID).GMID > 0 Then
                        CivsBack = (NonPlayerList.Item(TeamList.Item(PlayerList.Item(POTM).TeamID).GMID).IsHuman = True)
                    Else
                        CivsBack = False
                    End If
                Else
                    CivsBack = False
                End If
                If CivsBack = True Then
                    sqlParameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                    'Create the email in their Phone System
                    sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "League Commissioner"})
                    sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = partofliteral})
                    ' The message differs from the rookie version in its wording and in having no
                    ' player link, and the Type column below is set to potmnotify.
                    sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = "Congratulations to your organization and to " & PlayerList.Item(POTM).GetFirstName() & " " & PlayerList.Item(POTM).GetLastName() & " for being named Player of the Month."})
                    sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                    sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@UserID", .value = NonPlayerList.Item(TeamList.Item(PlayerList.Item(POTM).TeamID).GMID).NonPlayerID})
                    sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                    sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                    sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = NonPlayerList.Item(TeamList.Item(PlayerList.Item(POTM).TeamID).GMID).TeamID})
                    sqlParameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "potmnotify"})

                    sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                    ' Each winner produces at most one insert, into the database of the GM of the
                    ' winner's team.
                    g_ownerDB(NonPlayerList.Item(TeamList.Item(PlayerList.Item(POTM).TeamID).GMID).NonPlayerID).preparedInsert(sSQL, sqlParameters, Nothing)
                End If
            End If
        Next a

    End Sub

    ''' <summary>
    ''' Builds sDraftOrder_Sim, a string array indexed from 1 to NumTeams, from the season loss
    ''' totals.
    ''' </summary>
    Public Sub SortByRecord_EndSim()
        Dim i As Integer
        Dim j As Integer
        Dim temp As Integer
        Dim BestTeamCanFind As Integer
        Dim BestRecord As New clsSortedList
        'Create Sorted List by Best Record

        Array.Clear(sDraftOrder_Sim, 0, sDraftOrder_Sim.Length)

        ' The list is emptied first because it is refilled from scratch with every team's losses
        ' on each call.
        BestRecord.Clear()
        'Initialize the oder to the worst possible value
        temp = 1
        For i = 1 To League.NumTeams
            ' Each entry pairs the team's ID with its loss total formatted to two digits, so that
            ' text ordering matches numeric ordering; for example, 7 becomes "07" and sorts before
            ' "12".
            BestRecord.Add(TeamList.Item(i).TeamID, Format(TeamList.Item(i).Losses, "00"))
            temp += 1
        Next i
        'Then sort thm by key
        Application.DoEvents()
        ' The order of the final array depends entirely on this sort of the loss entries.
        BestRecord.Sort()
        ' Every slot is set to "0" before filling, so any slot past the list count keeps "0"
        ' rather than a stale value.
        For i = 1 To League.NumTeams
            sDraftOrder_Sim(i) = "0"
        Next i
        BestTeamCanFind = BestRecord.Count
        j = BestRecord.Count
        ' The list is read from its last entry down to its first, so slot 1 gets the final sorted
        ' entry. For example, with 32 teams, slot 1 takes entry 32 and slot 32 takes entry 1.
        For i = 1 To BestRecord.Count
            sDraftOrder_Sim(i) = CStr(BestRecord.Item(BestTeamCanFind))
            BestTeamCanFind -= 1
        Next i
    End Sub

End Module
