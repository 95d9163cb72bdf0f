''' <summary>
''' Saving a league with modBinary's StoreBinary and loading it back with CleanStructure and
''' LoadGameBinary, on TestLeague's league (the quick start cannot build one yet); Save As's check
''' of an empty name through the page host; Continue and restoring a backup, on a quick-start league.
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
    Public Sub ContinueBringsBackTheLeagueSavedUnderANewName()
        Dim sName As String = "CQ" & Guid.NewGuid().ToString("N").Substring(0, 8), sNew As String = "CN" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim sSaved As String = Path.Combine(Saves, sNew & "_mem.pbb"), sLoaded As String = Path.Combine(Saves, sNew & "_again.pbb")
        Dim oLast As Object = LastSave()
        Dim webui As WebUI = QuickStartLeague(sName)
        Try
            League.GameDate += 1
            webui.Execute("call doSave " & sNew)
            StoreBinary(sSaved)
            Call New mainmenu().loadContinueGame(webui, Fields())

            Assert.Equal(sNew, League.GetSaveName(0))
            Assert.Contains("=== page office.html", webui.Execute("show"))
            Assert.Equal("Pat", NonPlayerList.Item(UserLoaded).GetFirstName)
            StoreBinary(sLoaded)
            Assert.Equal(File.ReadAllBytes(sSaved), File.ReadAllBytes(sLoaded))
        Finally
            LastSave(oLast)
            File.Delete(sSaved) : File.Delete(sLoaded)
            RemoveSave(sName) : RemoveSave(sNew)
            Directory.Delete(Path.Combine(Saves, "backups", sNew), True)
        End Try
    End Sub

    <Fact>
    Public Sub RestoringABackupBringsBackTheBackedUpLeague()
        Dim sName As String = "RQ" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim sFirst As String = Path.Combine(Saves, sName & "_first.pbb"), sLoaded As String = Path.Combine(Saves, sName & "_again.pbb")
        Dim oLast As Object = LastSave()
        Dim webui As WebUI = QuickStartLeague(sName)
        ' The file dialog is answered from a timer, which ticks inside the dialog's loop.
        Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                                    If f Is Nothing Then Return
                                    oTimer.Stop()
                                    Controls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = Path.Combine(Saves, "backups", sName, sName & ".pbb")
                                    Controls(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                                End Sub
        Try
            webui.Execute("call doSave " & sName)
            File.Copy(Path.Combine(Saves, sName & ".pbb"), sFirst)
            League.GameDate += 1
            webui.Execute("call doSave " & sName)
            oTimer.Start()
            Call New mainmenu().loadRestore(webui, Fields())
            Call New mainmenu().loadContinueGame(webui, Fields())

            Assert.Equal(sName, League.GetSaveName(0))
            StoreBinary(sLoaded)
            Assert.Equal(File.ReadAllBytes(sFirst), File.ReadAllBytes(sLoaded))
        Finally
            oTimer.Stop()
            LastSave(oLast)
            File.Delete(sFirst) : File.Delete(sLoaded)
            RemoveSave(sName)
            Directory.Delete(Path.Combine(Saves, "backups", sName), True)
        End Try
    End Sub

    ''' <summary>The Settings table's LastSave; given a value, it is written back.</summary>
    Private Shared Function LastSave(Optional ByVal oValue As Object = Nothing) As Object
        Using db As New ElectricUI.Au.DataAccess.SQLite(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "app", "data", "gamesettings.db"))
            If oValue Is Nothing Then Return db.loadDataListSQL("SELECT LastSave FROM Settings").First()("LastSave")
            db.executeSQL("UPDATE Settings SET LastSave = @p", New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite) From {New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@p", .value = oValue}})
            Return Nothing
        End Using
    End Function

    Private Shared Function Controls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Controls(x)))
    End Function

    <Fact>
    Public Sub SaveAsRefusesAnEmptyName()
        TestLeague.MakeLeague("SLEMPTY")
        Dim webui As WebUI = OpenShippedData()
        Try
            ' the Save-As box's name field left empty, as a user calls its check
            webui.Execute("go help.html")
            Assert.Contains("""ok"":false,""retry"":false,""msg"":""Please enter a file name.""", webui.Execute("call validate"))
        Finally
            RemoveSave("SLEMPTY")
        End Try
    End Sub

End Class
