' Schedules the play-in games for both conferences, one round per call. In round 1, four games are
' set on day 297 from the Conf1Seeds and Conf2Seeds arrays, pairing seeds 7 with 8 and 9 with 10.
' In round 2, one game per conference is set on day 298, and its teams are found in TeamList by
' PlayoffSeed values of 70 or 80 and 90 or 100. Each game takes the next League.TotalGames value
' as its number and is appended to ScheduleList under its date.
Partial Public Class CPlayoffScheduleMaker

    Private Sub SetupPlayIn(ByVal iRound As Integer)

        Dim NewGame As New clsSchedule
        Dim Team1, Team2, i As Integer

        ' Any iRound other than 1 or 2 schedules nothing.
        If iRound = 1 Then
            ' 7 seed vs 8 seed
            NewGame = New clsSchedule
            NewGame.GameDate = 297
            ' Incrementing before assigning keeps game numbers continuous, so if TotalGames was
            ' 1230, the four games here become 1231 to 1234.
            League.TotalGames += 1
            NewGame.GameNo = League.TotalGames
            NewGame.Home = Conf1Seeds(7)
            NewGame.Visitor = Conf1Seeds(8)
            ' ScheduleList is indexed by day number, so this game joins the list for day 297.
            ScheduleList(NewGame.GameDate).Add(NewGame)

            ' 9 seed vs 10 seed
            NewGame = New clsSchedule
            NewGame.GameDate = 297
            League.TotalGames += 1
            NewGame.GameNo = League.TotalGames
            NewGame.Home = Conf1Seeds(9)
            NewGame.Visitor = Conf1Seeds(10)
            ScheduleList(NewGame.GameDate).Add(NewGame)

            ' 7 seed vs 8 seed
            NewGame = New clsSchedule
            NewGame.GameDate = 297
            League.TotalGames += 1
            NewGame.GameNo = League.TotalGames
            NewGame.Home = Conf2Seeds(7)
            NewGame.Visitor = Conf2Seeds(8)
            ScheduleList(NewGame.GameDate).Add(NewGame)

            ' 9 seed vs 10 seed
            NewGame = New clsSchedule
            NewGame.GameDate = 297
            League.TotalGames += 1
            NewGame.GameNo = League.TotalGames
            NewGame.Home = Conf2Seeds(9)
            NewGame.Visitor = Conf2Seeds(10)
            ScheduleList(NewGame.GameDate).Add(NewGame)


        ElseIf iRound = 2 Then

            ' Setup seed 7/8 winner vs seed 9/10 winner
            For i = 1 To League.NumTeams
                ' If several teams match, the last one in TeamList order is kept. If none match,
                ' Team1 or Team2 keeps its earlier value.
                If (TeamList.Item(i).PlayoffSeed = 70 Or TeamList.Item(i).PlayoffSeed = 80) And TeamList.Item(i).ConferenceID = 1 Then
                    Team1 = TeamList.Item(i).TeamID
                ElseIf (TeamList.Item(i).PlayoffSeed = 90 Or TeamList.Item(i).PlayoffSeed = 100) And TeamList.Item(i).ConferenceID = 1 Then
                    Team2 = TeamList.Item(i).TeamID
                End If

            Next
            NewGame = New clsSchedule
            NewGame.GameDate = 298
            League.TotalGames += 1
            NewGame.GameNo = League.TotalGames
            ' The team with PlayoffSeed 70 or 80 is at home.
            NewGame.Home = Team1
            NewGame.Visitor = Team2
            ScheduleList(NewGame.GameDate).Add(NewGame)
            ' Setup seed 7/8 winner vs seed 9/10 winner
            For i = 1 To League.NumTeams
                ' Team1 and Team2 are not reset here, so if no team matches, the conference 1
                ' values carry over into this game.
                If (TeamList.Item(i).PlayoffSeed = 70 Or TeamList.Item(i).PlayoffSeed = 80) And TeamList.Item(i).ConferenceID = 2 Then
                    Team1 = TeamList.Item(i).TeamID
                ElseIf (TeamList.Item(i).PlayoffSeed = 90 Or TeamList.Item(i).PlayoffSeed = 100) And TeamList.Item(i).ConferenceID = 2 Then
                    Team2 = TeamList.Item(i).TeamID
                End If

            Next
            NewGame = New clsSchedule
            NewGame.GameDate = 298
            League.TotalGames += 1
            NewGame.GameNo = League.TotalGames
            NewGame.Home = Team1
            NewGame.Visitor = Team2
            ScheduleList(NewGame.GameDate).Add(NewGame)


        End If

    End Sub

End Class
