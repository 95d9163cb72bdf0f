''' <summary>
''' Saving a league with modBinary's StoreBinary and loading it back with CleanStructure and
''' LoadGameBinary, on TestLeague's league (the quick start cannot build one yet); Save As's check
''' of the name.
''' </summary>
<Collection("League")>
Public Class SaveLoadTests

    <Fact>
    Public Sub SavedLeagueLoadsBackTheSame()
        Dim sFile As String = Path.Combine(Saves, "SLTRIP.pbb"), sAgain As String = Path.Combine(Saves, "SLTRIP_again.pbb")
        TestLeague.MakeLeague("SLTRIP")
        TestLeague.AddRosters()
        ' a day played: a result, a box-score line and season stats, and a human coach with his own file
        League.GameDate = 151
        With ScheduleList.Item(150).Item(1)
            .HomeScore = 101 : .VisitorScore = 97 : .HomeQ1 = 30
        End With
        TeamList.Item(1).Wins = 1 : TeamList.Item(2).Losses = 1 : TeamStatsList.Item(1).TeamPoints = 101
        PlayerList.Item(3).clsGameStatsList.Add(New clsGameStat With {.PlayerID = 3, .GameDate = 150, .Points = 21, .Minutes = 34})
        With CurrentStatsList.Item(3)
            .G = 1 : .Points = 21 : .PPG = 21
        End With
        NonPlayerList.Item(1).IsHuman = True
        Try
            StoreBinary(sFile)
            CleanStructure()
            LoadGameBinary(sFile)

            Assert.Equal("SLTRIP", League.GetSaveName(0))
            Assert.Equal(151, League.GameDate)
            Assert.Equal(2024, League.SeasonID)
            Assert.Equal({64, 24, 4, 24, 55}, {TeamList.Count, PlayerList.Count, NonPlayerList.Count, CurrentStatsList.Count, InjuryList.Count})
            Assert.Equal("City2", TeamList.Item(2).GetCityName)
            Assert.Equal(1, TeamList.Item(1).Wins)
            Assert.Equal(8, TeamList.Item(1).GetSubMatrix(3, 3))
            Assert.Equal("First13", PlayerList.Item(13).GetFirstName)
            Assert.Equal(2, PlayerList.Item(13).TeamID)
            Assert.Equal(65, PlayerList.Item(13).GetScoring(1))
            Assert.Equal(21, PlayerList.Item(3).clsGameStatsList.Item(1).Points)
            Assert.Equal(21, CurrentStatsList.Item(3).PPG)
            Assert.Equal(101, TeamStatsList.Item(1).TeamPoints)
            Assert.Equal({101, 97, 30}, {ScheduleList.Item(150).Item(1).HomeScore, ScheduleList.Item(150).Item(1).VisitorScore, ScheduleList.Item(150).Item(1).HomeQ1})
            Assert.True(g_ownerDB.ContainsKey(1))
            ' written again, the loaded league makes the same file byte for byte
            StoreBinary(sAgain)
            Assert.Equal(File.ReadAllBytes(sFile), File.ReadAllBytes(sAgain))
        Finally
            File.Delete(sFile)
            File.Delete(sAgain)
        End Try
    End Sub

    <Fact>
    Public Sub SaveAsRefusesAnEmptyName()
        Dim oResult As Object = New inc_saveas().validate("")
        Assert.False(oResult.ok)
        Assert.False(oResult.retry)
        Assert.Equal("Please enter a file name.", oResult.msg)
    End Sub

End Class
