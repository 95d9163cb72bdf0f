Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Writes the finished tournament game's score to its Scores row in the .trn file and puts the
    ''' winner's seed into the game it moves on to. Games 1-4 send their winner home and 5-8 away
    ''' into games 9-12 (1 and 8 meet in 9, 2 and 7 in 10, 3 and 6 in 11, 4 and 5 in 12); 9 and 12
    ''' feed 13, 10 and 11 feed 14; 13 and 14 feed the final, game 15.
    ''' </summary>
    Private Sub UpdateTournament()
        Dim sFile As String
        Dim iWinner As Integer
        Dim iNextGame As Integer
        Dim bHome As Boolean
        Dim prms As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        sFile = My.Application.Info.DirectoryPath & "\app\disk\tournaments\" & TMFile
        g_miscDB = Nothing
        g_miscDB = New ElectricUI.Au.DataAccess.SQLite(sFile, True, False)

        prms.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@HomeScore", .value = mWorking.ScoreHome})
        prms.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@AwayScore", .value = mWorking.ScoreAway})
        prms.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Region", .value = iTMRegion})
        prms.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@GameNumber", .value = iTMGameNumber})
        g_miscDB.preparedInsert("UPDATE Scores SET HomeScore = @HomeScore, AwayScore = @AwayScore WHERE Region = @Region AND GameNumber = @GameNumber", prms, Nothing)

        ' As in the summer-league tournament, the home side goes through only with the higher score.
        If mWorking.ScoreHome > mWorking.ScoreAway Then
            iWinner = iTMHomeSeed
        Else
            iWinner = iTMAwaySeed
        End If

        Select Case iTMGameNumber
            Case 1 To 4
                iNextGame = iTMGameNumber + 8
                bHome = True
            Case 5 To 8
                iNextGame = 17 - iTMGameNumber
                bHome = False
            Case 9, 10
                iNextGame = iTMGameNumber + 4
                bHome = True
            Case 11, 12
                iNextGame = 25 - iTMGameNumber
                bHome = False
            Case 13, 14
                iNextGame = 15
                bHome = (iTMGameNumber = 13)
            Case Else
                'the final has no next game
                iNextGame = 0
        End Select

        If iNextGame > 0 Then
            prms = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
            prms.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Seed", .value = iWinner})
            prms.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Region", .value = iTMRegion})
            prms.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@GameNumber", .value = iNextGame})
            If bHome Then
                g_miscDB.preparedInsert("UPDATE Scores SET Home = @Seed WHERE Region = @Region AND GameNumber = @GameNumber", prms, Nothing)
            Else
                g_miscDB.preparedInsert("UPDATE Scores SET Away = @Seed WHERE Region = @Region AND GameNumber = @GameNumber", prms, Nothing)
            End If
        End If

        Call BackupAndClean(g_miscDB, My.Application.Info.DirectoryPath & "/app/disk/tournaments/" & TMFile)
    End Sub

End Class
