' Advances two cup competitions by one stage each time UpdateCup runs on a matching
' League.GameDate. The competitions are held among TeamList entries 65 to 136 and told apart by an
' EuroComp value of 1 or 2. On date 206 it ranks each first-round group by ConfWins, draws the
' qualifiers at random into new groups, and writes their TeamIDs over placeholder entries already
' in ScheduleList dates 226 to 262. On 262 it ranks those groups again and schedules knockout
' ties; on 282, 290 and 316 it reads finished results to schedule later rounds, including games
' between losers. Each branch reads what an earlier branch wrote into TeamList or ScheduleList, so
' the dates must be reached in order, and the ConfWins reset at the end must come after the reads
' it clears.
Partial Public Class CPlayoffScheduleMaker
    Public Sub UpdateCup()
        ' Index 0 of every array is unused and slots start at 1. EuroTeams is the drawn seed
        ' table, Euro2Teams the ordered list of qualifiers or winners, EuroWins and EuroWinsB are
        ' parallel TeamID and ConfWins slots per group block, and EuroComp is the running member
        ' count per group.
        Dim EuroTeams(16) As Integer
        Dim Euro2Teams(16) As Integer
        Dim EuroWins(32) As Integer
        Dim EuroWinsB(32) As Integer
        Dim EuroComp(8) As Integer
        Dim i, j, Cnt, c2, GameLines, Finals, tIndex, tSeed As Integer
        Dim Start, Finish, Temp As Integer
        Dim AddGame As Boolean
        Dim addSchedule As New clsSchedule

        For i = 1 To 16
            EuroTeams(i) = 0
            Euro2Teams(i) = 0
        Next i

        If League.GameDate = 206 Then ' Initialize lists if first loop
            For i = 1 To 32
                EuroWins(i) = 0
                EuroWinsB(i) = 0
            Next i

            For i = 1 To 8
                EuroComp(i) = 0
            Next i

            ' Group A fills slots 1 to 6, B 7 to 12, C 13 to 18 and D 19 to 24, at offset (group -
            ' 1) * 6, with EuroComp(g) as the running count. A group with more than six members
            ' would spill into the next block. Teams outside A to D, or not in competition 1, are
            ' skipped.
            For i = 65 To 136 ' Load teams into either team 1 list
                If (TeamList.Item(i).EuroComp = 1) And (TeamList.Item(i).EuroGroup = "A") Then
                    EuroComp(1) = EuroComp(1) + 1
                    EuroWins(EuroComp(1) + 0) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(1) + 0) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 1) And (TeamList.Item(i).EuroGroup = "B") Then
                    EuroComp(2) = EuroComp(2) + 1
                    EuroWins(EuroComp(2) + 6) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(2) + 6) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 1) And (TeamList.Item(i).EuroGroup = "C") Then
                    EuroComp(3) = EuroComp(3) + 1
                    EuroWins(EuroComp(3) + 12) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(3) + 12) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 1) And (TeamList.Item(i).EuroGroup = "D") Then
                    EuroComp(4) = EuroComp(4) + 1
                    EuroWins(EuroComp(4) + 18) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(4) + 18) = TeamList.Item(i).ConfWins
                End If
            Next i

            ' Bubble sort inside each six-slot block, descending by ConfWins, moving TeamID and
            ' ConfWins together. Six passes are enough for six items. Swaps happen only on a
            ' strict less-than, so tied teams keep their load order (ascending TeamList index),
            ' and empty zero slots never rise above a loaded team.
            For j = 1 To 4
                Start = (j - 1) * 6 + 1
                Finish = j * 6

                For Cnt = Start To Finish
                    For c2 = Start To Finish - 1
                        If EuroWinsB(c2) < EuroWinsB(c2 + 1) Then
                            Temp = EuroWins(c2)
                            EuroWins(c2) = EuroWins(c2 + 1)
                            EuroWins(c2 + 1) = Temp
                            Temp = EuroWinsB(c2)
                            EuroWinsB(c2) = EuroWinsB(c2 + 1)
                            EuroWinsB(c2 + 1) = Temp
                        End If
                    Next c2
                Next Cnt
            Next j

            GameLines = 0

            ' Finish = j * 6 - 2 keeps the top four of each block; for j = 2 that is slots 7 to
            ' 10. Euro2Teams ends with A's top four in 1 to 4, B's in 5 to 8, C's in 9 to 12 and
            ' D's in 13 to 16.
            For j = 1 To 4
                Start = (j - 1) * 6 + 1
                Finish = j * 6 - 2

                For Cnt = Start To Finish
                    GameLines = GameLines + 1
                    Euro2Teams(GameLines) = EuroWins(Cnt)
                Next Cnt
            Next j

            ' Random draw by rejection: a seed is picked and retried if already taken, so each
            ' team lands in a distinct slot. The i-th team waits until RandomRange returns one of
            ' the 17 - i free seeds, so this relies on RandomRange covering every value from 1 to
            ' 16.
            For i = 1 To 16
                AddGame = False
                Do While AddGame = False
                    tSeed = RandomRange(1, 16)

                    If EuroTeams(tSeed) = 0 Then
                        AddGame = True
                        ' Euro2Teams holds TeamIDs but is used as the TeamList index, so this
                        ' assumes each team's TeamID equals its position in TeamList.
                        EuroTeams(tSeed) = TeamList.Item(Euro2Teams(i)).TeamID

                        ' Seed blocks of four become the new groups: 1 to 4 is E, 5 to 8 F, 9 to
                        ' 12 G and 13 to 16 H. For example, seed 10 puts the team in G. The letter
                        ' written here is what the date-262 branch reads back.
                        If tSeed <= 4 Then
                            TeamList.Item(Euro2Teams(i)).EuroGroup = "E"
                        ElseIf tSeed <= 8 Then
                            TeamList.Item(Euro2Teams(i)).EuroGroup = "F"
                        ElseIf tSeed <= 12 Then
                            TeamList.Item(Euro2Teams(i)).EuroGroup = "G"
                        ElseIf tSeed <= 16 Then
                            TeamList.Item(Euro2Teams(i)).EuroGroup = "H"
                        End If
                    End If
                Loop
            Next i

            ' Entries on dates 226 to 262 may hold placeholders between 1001 and 1999. Each one is
            ' replaced by the team drawn to seed (value - 1024), so a Home of 1027 becomes
            ' EuroTeams(3). This pass must run before EuroTeams is cleared below.
            For i = 226 To 262
                ' Items are read from 1 to Count, so ScheduleList entries are 1-based here, and
                ' the list index is the game date.
                Finals = ScheduleList(i).Count
                GameLines = 1

                Do While GameLines <= Finals
                    If (ScheduleList(i).Item(GameLines).Home > 1000) And (ScheduleList(i).Item(GameLines).Home < 2000) Then
                        ScheduleList(i).Item(GameLines).Home = EuroTeams(ScheduleList(i).Item(GameLines).Home - 1024)
                    End If

                    If (ScheduleList(i).Item(GameLines).Visitor > 1000) And (ScheduleList(i).Item(GameLines).Visitor < 2000) Then
                        ScheduleList(i).Item(GameLines).Visitor = EuroTeams(ScheduleList(i).Item(GameLines).Visitor - 1024)
                    End If

                    GameLines = GameLines + 1
                Loop
            Next i

            ' The competition 2 draw treats a zero EuroTeams slot as free. Without this reset
            ' every slot would look taken and the draw loop would never end.
            For i = 1 To 16
                EuroTeams(i) = 0
                Euro2Teams(i) = 0
            Next i

            For i = 1 To 32
                EuroWins(i) = 0
                EuroWinsB(i) = 0
            Next i

            For i = 1 To 8
                EuroComp(i) = 0
            Next i

            ' Competition 2 uses eight groups, A to H, of four slots each at offset (group - 1) *
            ' 4. A takes slots 1 to 4 and H takes 29 to 32, filling all 32 slots.
            For i = 65 To 136 ' Load teams into either team 2 list
                If (TeamList.Item(i).EuroComp = 2) And (TeamList.Item(i).EuroGroup = "A") Then
                    EuroComp(1) = EuroComp(1) + 1
                    EuroWins(EuroComp(1) + 0) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(1) + 0) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 2) And (TeamList.Item(i).EuroGroup = "B") Then
                    EuroComp(2) = EuroComp(2) + 1
                    EuroWins(EuroComp(2) + 4) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(2) + 4) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 2) And (TeamList.Item(i).EuroGroup = "C") Then
                    EuroComp(3) = EuroComp(3) + 1
                    EuroWins(EuroComp(3) + 8) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(3) + 8) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 2) And (TeamList.Item(i).EuroGroup = "D") Then
                    EuroComp(4) = EuroComp(4) + 1
                    EuroWins(EuroComp(4) + 12) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(4) + 12) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 2) And (TeamList.Item(i).EuroGroup = "E") Then
                    EuroComp(5) = EuroComp(5) + 1
                    EuroWins(EuroComp(5) + 16) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(5) + 16) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 2) And (TeamList.Item(i).EuroGroup = "F") Then
                    EuroComp(6) = EuroComp(6) + 1
                    EuroWins(EuroComp(6) + 20) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(6) + 20) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 2) And (TeamList.Item(i).EuroGroup = "G") Then
                    EuroComp(7) = EuroComp(7) + 1
                    EuroWins(EuroComp(7) + 24) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(7) + 24) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 2) And (TeamList.Item(i).EuroGroup = "H") Then
                    EuroComp(8) = EuroComp(8) + 1
                    EuroWins(EuroComp(8) + 28) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(8) + 28) = TeamList.Item(i).ConfWins
                End If
            Next i

            ' The same descending, tie-stable bubble sort, now over eight blocks of four with four
            ' passes each.
            For j = 1 To 8
                Start = (j - 1) * 4 + 1
                Finish = j * 4

                For Cnt = Start To Finish
                    For c2 = Start To Finish - 1
                        If EuroWinsB(c2) < EuroWinsB(c2 + 1) Then
                            Temp = EuroWins(c2)
                            EuroWins(c2) = EuroWins(c2 + 1)
                            EuroWins(c2 + 1) = Temp
                            Temp = EuroWinsB(c2)
                            EuroWinsB(c2) = EuroWinsB(c2 + 1)
                            EuroWinsB(c2 + 1) = Temp
                        End If
                    Next c2
                Next Cnt
            Next j

            GameLines = 0

            ' Finish = j * 4 - 2 keeps the top two per group. A's pair goes to Euro2Teams 1 and 2,
            ' B's to 3 and 4, and so on up to H's at 15 and 16.
            For j = 1 To 8
                Start = (j - 1) * 4 + 1
                Finish = j * 4 - 2

                For Cnt = Start To Finish
                    GameLines = GameLines + 1
                    Euro2Teams(GameLines) = EuroWins(Cnt)
                Next Cnt
            Next j

            For i = 1 To 16
                AddGame = False
                Do While AddGame = False
                    tSeed = RandomRange(1, 16)
                    If EuroTeams(tSeed) = 0 Then
                        AddGame = True
                        EuroTeams(tSeed) = TeamList.Item(Euro2Teams(i)).TeamID

                        If tSeed <= 4 Then
                            TeamList.Item(Euro2Teams(i)).EuroGroup = "I"
                        ElseIf tSeed <= 8 Then
                            TeamList.Item(Euro2Teams(i)).EuroGroup = "J"
                        ElseIf tSeed <= 12 Then
                            TeamList.Item(Euro2Teams(i)).EuroGroup = "K"
                        ElseIf tSeed <= 16 Then
                            TeamList.Item(Euro2Teams(i)).EuroGroup = "L"
                        End If
                    End If
                Loop
            Next i

            ' Placeholders above 2000 map to seed (value - 2032), so 2033 is seed 1 and 2048 is
            ' seed 16.
            For i = 226 To 262
                Finals = ScheduleList(i).Count
                GameLines = 1

                Do While GameLines <= Finals
                    If ScheduleList(i).Item(GameLines).Home > 2000 Then
                        ScheduleList(i).Item(GameLines).Home = EuroTeams(ScheduleList(i).Item(GameLines).Home - 2032)
                    End If

                    If ScheduleList(i).Item(GameLines).Visitor > 2000 Then
                        ScheduleList(i).Item(GameLines).Visitor = EuroTeams(ScheduleList(i).Item(GameLines).Visitor - 2032)
                    End If

                    GameLines = GameLines + 1
                Loop
            Next i
        ElseIf League.GameDate = 262 Then ' Schedule Day 1 of group play
            ' Rebuilds standings from the groups E to H set by the date-206 draw. ConfWins here
            ' count only the games since this method last cleared them.
            For i = 1 To 32
                EuroWins(i) = 0
                EuroWinsB(i) = 0
            Next i

            For i = 1 To 8
                EuroComp(i) = 0
            Next i

            ' Groups E to H use four-slot blocks at offsets 0, 4, 8 and 12.
            For i = 65 To 136 ' Load teams into either team 1 list
                If (TeamList.Item(i).EuroComp = 1) And (TeamList.Item(i).EuroGroup = "E") Then
                    EuroComp(1) = EuroComp(1) + 1
                    EuroWins(EuroComp(1) + 0) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(1) + 0) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 1) And (TeamList.Item(i).EuroGroup = "F") Then
                    EuroComp(2) = EuroComp(2) + 1
                    EuroWins(EuroComp(2) + 4) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(2) + 4) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 1) And (TeamList.Item(i).EuroGroup = "G") Then
                    EuroComp(3) = EuroComp(3) + 1
                    EuroWins(EuroComp(3) + 8) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(3) + 8) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 1) And (TeamList.Item(i).EuroGroup = "H") Then
                    EuroComp(4) = EuroComp(4) + 1
                    EuroWins(EuroComp(4) + 12) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(4) + 12) = TeamList.Item(i).ConfWins
                End If
            Next i

            For j = 1 To 4
                Start = (j - 1) * 4 + 1
                Finish = j * 4

                For Cnt = Start To Finish
                    For c2 = Start To Finish - 1
                        If EuroWinsB(c2) < EuroWinsB(c2 + 1) Then
                            Temp = EuroWins(c2)
                            EuroWins(c2) = EuroWins(c2 + 1)
                            EuroWins(c2 + 1) = Temp
                            Temp = EuroWinsB(c2)
                            EuroWinsB(c2) = EuroWinsB(c2 + 1)
                            EuroWinsB(c2 + 1) = Temp
                        End If
                    Next c2
                Next Cnt
            Next j

            GameLines = 0

            ' The top two of each group fill Euro2Teams in group order: 1 is E's first, 2 E's
            ' second, 3 F's first, 4 F's second, then 5 and 6 for G and 7 and 8 for H.
            For j = 1 To 4
                Start = (j - 1) * 4 + 1
                Finish = j * 4 - 2

                For Cnt = Start To Finish
                    GameLines = GameLines + 1
                    Euro2Teams(GameLines) = EuroWins(Cnt)
                Next Cnt
            Next j

            ' Pairings cross adjacent groups: 1 v 4 and 3 v 2 match E with F, and 5 v 8 and 7 v 6
            ' match G with H. Each first-placed team therefore meets the other group's second.
            ' Every game takes the next League.TotalGames as its GameNo and is appended to the
            ' list for its GameDate.
            addSchedule = New clsSchedule
            addSchedule.GameDate = 276
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(1)
            addSchedule.Visitor = Euro2Teams(4)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 276
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(3)
            addSchedule.Visitor = Euro2Teams(2)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 276
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(5)
            addSchedule.Visitor = Euro2Teams(8)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 276
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(7)
            addSchedule.Visitor = Euro2Teams(6)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            ' Each tie is written across five dates. Dates 276 and 281 are hosted by the
            ' first-placed team, 283 and 288 by the second, and 290 by the first again. All five
            ' are scheduled up front, and the date-290 branch later picks the side with three
            ' ConfWins.
            addSchedule = New clsSchedule
            addSchedule.GameDate = 281
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(1)
            addSchedule.Visitor = Euro2Teams(4)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 281
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(3)
            addSchedule.Visitor = Euro2Teams(2)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 281
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(5)
            addSchedule.Visitor = Euro2Teams(8)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 281
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(7)
            addSchedule.Visitor = Euro2Teams(6)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 283
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(4)
            addSchedule.Visitor = Euro2Teams(1)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 283
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(2)
            addSchedule.Visitor = Euro2Teams(3)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 283
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(8)
            addSchedule.Visitor = Euro2Teams(5)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 283
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(6)
            addSchedule.Visitor = Euro2Teams(7)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 288
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(4)
            addSchedule.Visitor = Euro2Teams(1)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 288
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(2)
            addSchedule.Visitor = Euro2Teams(3)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 288
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(8)
            addSchedule.Visitor = Euro2Teams(5)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 288
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(6)
            addSchedule.Visitor = Euro2Teams(7)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 290
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(1)
            addSchedule.Visitor = Euro2Teams(4)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 290
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(3)
            addSchedule.Visitor = Euro2Teams(2)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 290
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(5)
            addSchedule.Visitor = Euro2Teams(8)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 290
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(7)
            addSchedule.Visitor = Euro2Teams(6)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            ' Reset before gathering competition 2. EuroComp must restart at zero because the load
            ' step uses it as a running slot counter.
            For i = 1 To 16
                EuroTeams(i) = 0
                Euro2Teams(i) = 0
            Next i

            For i = 1 To 32
                EuroWins(i) = 0
                EuroWinsB(i) = 0
            Next i

            For i = 1 To 8
                EuroComp(i) = 0
            Next i

            For i = 65 To 136 ' Load teams into either team 2 list
                If (TeamList.Item(i).EuroComp = 2) And (TeamList.Item(i).EuroGroup = "I") Then
                    EuroComp(1) = EuroComp(1) + 1
                    EuroWins(EuroComp(1) + 0) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(1) + 0) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 2) And (TeamList.Item(i).EuroGroup = "J") Then
                    EuroComp(2) = EuroComp(2) + 1
                    EuroWins(EuroComp(2) + 4) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(2) + 4) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 2) And (TeamList.Item(i).EuroGroup = "K") Then
                    EuroComp(3) = EuroComp(3) + 1
                    EuroWins(EuroComp(3) + 8) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(3) + 8) = TeamList.Item(i).ConfWins
                ElseIf (TeamList.Item(i).EuroComp = 2) And (TeamList.Item(i).EuroGroup = "L") Then
                    EuroComp(4) = EuroComp(4) + 1
                    EuroWins(EuroComp(4) + 12) = TeamList.Item(i).TeamID
                    EuroWinsB(EuroComp(4) + 12) = TeamList.Item(i).ConfWins
                End If
            Next i

            For j = 1 To 4
                Start = (j - 1) * 4 + 1
                Finish = j * 4

                For Cnt = Start To Finish
                    For c2 = Start To Finish - 1
                        If EuroWinsB(c2) < EuroWinsB(c2 + 1) Then
                            Temp = EuroWins(c2)
                            EuroWins(c2) = EuroWins(c2 + 1)
                            EuroWins(c2 + 1) = Temp
                            Temp = EuroWinsB(c2)
                            EuroWinsB(c2) = EuroWinsB(c2 + 1)
                            EuroWinsB(c2 + 1) = Temp
                        End If
                    Next c2
                Next Cnt
            Next j

            GameLines = 0

            For j = 1 To 4
                Start = (j - 1) * 4 + 1
                Finish = j * 4 - 2

                For Cnt = Start To Finish
                    GameLines = GameLines + 1
                    Euro2Teams(GameLines) = EuroWins(Cnt)
                Next Cnt
            Next j

            ' Competition 2 ties are single games, all on date 282, added in order from tie 1 to
            ' tie 4. The date-282 branch depends on that order.
            addSchedule = New clsSchedule
            addSchedule.GameDate = 282
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(1)
            addSchedule.Visitor = Euro2Teams(4)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 282
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(3)
            addSchedule.Visitor = Euro2Teams(2)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 282
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(5)
            addSchedule.Visitor = Euro2Teams(8)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 282
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(7)
            addSchedule.Visitor = Euro2Teams(6)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
        ElseIf League.GameDate = 282 Then ' Schedule week-to week matches
            ' Collects the winners of the games played on 282, in list order. Only games whose
            ' Home exceeds 64 count, matching the 65 to 136 team range, so this assumes the four
            ' cup games are the only such entries that day. A level score goes to the visitor
            ' because the test is a strict greater-than.
            tIndex = 0

            For Cnt = 1 To ScheduleList(282).Count
                If ScheduleList(282).Item(Cnt).Home > 64 Then
                    tIndex = tIndex + 1

                    If ScheduleList(282).Item(Cnt).HomeScore > ScheduleList(282).Item(Cnt).VisitorScore Then
                        Euro2Teams(tIndex) = ScheduleList(282).Item(Cnt).Home
                    Else
                        Euro2Teams(tIndex) = ScheduleList(282).Item(Cnt).Visitor
                    End If
                End If
            Next Cnt

            ' Date 289 pairs Euro2Teams(1), the winner of the 1 v 4 tie, with (4), the winner of
            ' the 7 v 6 tie. The 3 v 2 and 5 v 8 winners meet in the other game.
            addSchedule = New clsSchedule
            addSchedule.GameDate = 289
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(1)
            addSchedule.Visitor = Euro2Teams(4)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 289
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(3)
            addSchedule.Visitor = Euro2Teams(2)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
        ElseIf League.GameDate = 290 Then ' Schedule next round of group play
            ' Competition 1 series winners are found from their opening games on 276, which list
            ' each tie exactly once. The home side is taken as winner if its ConfWins equals 3,
            ' else the visitor. This only works because the reset at 282 spared competition 1
            ' teams and the date-290 reset runs after this read.
            tIndex = 0

            For Cnt = 1 To ScheduleList(276).Count
                If ScheduleList(276).Item(Cnt).Home > 64 Then
                    tIndex = tIndex + 1

                    ' TeamList is indexed by the Home TeamID here, the same TeamID-equals-position
                    ' assumption as in the draw.
                    If TeamList.Item(ScheduleList(276).Item(Cnt).Home).ConfWins = 3 Then
                        Euro2Teams(tIndex) = ScheduleList(276).Item(Cnt).Home
                    Else
                        Euro2Teams(tIndex) = ScheduleList(276).Item(Cnt).Visitor
                    End If
                End If
            Next Cnt

            ' Competition 1's next round is a single game per pairing on 316, pairing the winners
            ' of ties 1 and 4, then 3 and 2.
            addSchedule = New clsSchedule
            addSchedule.GameDate = 316
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(1)
            addSchedule.Visitor = Euro2Teams(4)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 316
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(3)
            addSchedule.Visitor = Euro2Teams(2)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            ' Clears the competition 1 list so Euro2Teams can be reused for competition 2 winners
            ' and losers.
            For i = 1 To 16
                EuroTeams(i) = 0
                Euro2Teams(i) = 0
            Next i
            tIndex = 0

            ' Each game on 289 fills two slots: the winner at the odd index and the loser at the
            ' even one. With two games, Euro2Teams ends as 1 = first winner, 2 = first loser, 3 =
            ' second winner and 4 = second loser. A level score again goes to the visitor.
            For Cnt = 1 To ScheduleList(289).Count
                If ScheduleList(289).Item(Cnt).Home > 64 Then
                    tIndex = tIndex + 2

                    If ScheduleList(289).Item(Cnt).HomeScore > ScheduleList(289).Item(Cnt).VisitorScore Then
                        Euro2Teams(tIndex - 1) = ScheduleList(289).Item(Cnt).Home
                        Euro2Teams(tIndex) = ScheduleList(289).Item(Cnt).Visitor
                    Else
                        Euro2Teams(tIndex - 1) = ScheduleList(289).Item(Cnt).Visitor
                        Euro2Teams(tIndex) = ScheduleList(289).Item(Cnt).Home
                    End If
                End If
            Next Cnt

            ' Date 296 pairs the two winners (1 v 3) and the two losers (2 v 4).
            addSchedule = New clsSchedule
            addSchedule.GameDate = 296
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(1)
            addSchedule.Visitor = Euro2Teams(3)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 296
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(2)
            addSchedule.Visitor = Euro2Teams(4)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
        ElseIf League.GameDate = 316 Then
            ' The same winner and loser split for competition 1's games on 316, giving a winners'
            ' game and a losers' game on 318.
            tIndex = 0

            For Cnt = 1 To ScheduleList(316).Count
                If ScheduleList(316).Item(Cnt).Home > 64 Then
                    tIndex = tIndex + 2

                    If ScheduleList(316).Item(Cnt).HomeScore > ScheduleList(316).Item(Cnt).VisitorScore Then
                        Euro2Teams(tIndex - 1) = ScheduleList(316).Item(Cnt).Home
                        Euro2Teams(tIndex) = ScheduleList(316).Item(Cnt).Visitor
                    Else
                        Euro2Teams(tIndex - 1) = ScheduleList(316).Item(Cnt).Visitor
                        Euro2Teams(tIndex) = ScheduleList(316).Item(Cnt).Home
                    End If
                End If
            Next Cnt

            addSchedule = New clsSchedule
            addSchedule.GameDate = 318
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(1)
            addSchedule.Visitor = Euro2Teams(3)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
            addSchedule = New clsSchedule
            addSchedule.GameDate = 318
            League.TotalGames = League.TotalGames + 1
            addSchedule.GameNo = League.TotalGames
            addSchedule.Home = Euro2Teams(2)
            addSchedule.Visitor = Euro2Teams(4)
            ScheduleList(addSchedule.GameDate).Add(addSchedule)
        End If

        ' This reset runs after the branch above, so every ranking and ConfWins test has already
        ' read its values. Dates below 282, which include 206 and 262, and date 290 clear every
        ' team from 65 to 136.
        If (League.GameDate < 282) Or (League.GameDate = 290) Then ' Clear out the team1/2 wins/losses
            For i = 65 To 136
                TeamList.Item(i).ConfWins = 0
                TeamList.Item(i).ConfLosses = 0
            Next i
        ElseIf League.GameDate = 282 Then
            ' At 282, competition 1 teams keep their counts because their series runs from 276 to
            ' 290 and is judged on ConfWins at 290. All other teams restart.
            For i = 65 To 136
                If TeamList.Item(i).EuroComp <> 1 Then
                    TeamList.Item(i).ConfWins = 0
                    TeamList.Item(i).ConfLosses = 0
                End If
            Next i
        ElseIf League.GameDate = 316 Then
            ' At 316, competition 2 teams keep their counts and all other teams restart.
            For i = 65 To 136
                If TeamList.Item(i).EuroComp <> 2 Then
                    TeamList.Item(i).ConfWins = 0
                    TeamList.Item(i).ConfLosses = 0
                End If
            Next i
        End If

        ' No ConfWins reset applies on dates 287 and 289, so UpdateCupBrackets runs with the
        ' counts as they stand.
        If (League.GameDate = 287) Or (League.GameDate = 289) Then
            UpdateCupBrackets()
        End If

    End Sub
End Class
