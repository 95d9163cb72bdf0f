''' <summary>
''' The commissioner's office jobs through commishoffice's own functions, on a small league in
''' memory: the web site, the editor database round trip and the FTP exchange.
''' </summary>
<Collection("League")>
Public Class CommishOfficeTests

    ' TestLeague's league, with two players each on teams 1 and 2 and one game to play, and a
    ' free agent; the site always writes the slots 33 to 64.
    Private Shared Sub MakeLeague(ByVal sName As String)
        Dim oPlayer As clsPlayer
        TestLeague.MakeLeague(sName)
        TeamList.Item(1).Wins = 3 : TeamList.Item(2).Losses = 3
        For p As Integer = 1 To 5
            oPlayer = New clsPlayer
            ' Worked through p = 1 to 5: TeamID comes out 1, 1, 2, 2, 0, so teams 1 and 2 get two
            ' players each and player 5 is the free agent, while Position is 2, 3, 4, 5, 1.
            oPlayer.PlayerID = p : oPlayer.TeamID = If(p < 5, (p + 1) \ 2, 0) : oPlayer.Position = 1 + p Mod 5 : oPlayer.Age = 24
            ' The "FirstN LastN" names are what the site and export tests search for, e.g. "First1
            ' Last1" for player 1.
            oPlayer.SetFirstName("First" & p) : oPlayer.SetLastName("Last" & p) : oPlayer.SetUniqueID("U" & p) : oPlayer.SetCollege("State")
            ' Every player scores 50, the baseline the database round trip expects to find
            ' unchanged on player 2.
            oPlayer.SetScoring(50, 1)
            PlayerList.Add(oPlayer)
            ' Each player gets one row in both stat lists, keyed by the same PlayerID.
            CurrentStatsList.Add(New clsStat With {.PlayerID = p})
            DLeagueStatsList.Add(New clsStat With {.PlayerID = p})
            ' The free agent (TeamID 0) is kept off every roster.
            If oPlayer.TeamID > 0 Then
                With TeamList.Item(oPlayer.TeamID)
                    ' The count is raised first and then used as the slot, so each player takes
                    ' the next slot of both the roster and the depth chart.
                    .NumPlayers = .NumPlayers + 1
                    .SetCurrentPlayers(p, .NumPlayers)
                    .SetDepthChart(p, .NumPlayers)
                End With
            End If
        Next
        ' The single game, number 1 on day 160, team 2 at team 1; the box export test fills in its
        ' result.
        ScheduleList(160).Add(New clsSchedule With {.GameNo = 1, .GameDate = 160, .Home = 1, .Visitor = 2})
    End Sub

    ''' <summary>
    ''' Pairs the arguments as key, value, key, value; no arguments give an empty dictionary, a
    ''' repeated key keeps its last value, and an odd count throws on the missing value.
    ''' </summary>
    Private Shared Function Args(ParamArray kv() As Object) As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)
        For i As Integer = 0 To kv.Length - 1 Step 2
            d(CStr(kv(i))) = kv(i + 1)
        Next
        Return d
    End Function

    <Fact>
    Public Sub PublishWritesTheSiteWithTheLeaguesTeamsAndPlayers()
        MakeLeague("CTWEB")
        Dim oCoach As New clsNonPlayer With {.NonPlayerID = 1, .IsCoach = True}
        oCoach.SetFirstName("Carl") : oCoach.SetLastName("Coach")
        NonPlayerList.Add(oCoach)
        g_webUI = New WebUI
        Dim oOffice As New commishoffice
        ' Only b4 is True; the pages checked below are read from the save's Website folder.
        oOffice.loadHTML(g_webUI, Args("b1", False, "b2", False, "b3", False, "b4", True, "b5", False))
        Dim sSite As String = Path.Combine(Saves, "CTWEB", "Website")
        Assert.Contains("First1 Last1", File.ReadAllText(Path.Combine(sSite, "C1Team1_Roster.html")))
        Assert.Contains("City2 Team2", File.ReadAllText(Path.Combine(sSite, "Standings1.html")))
        Assert.Contains("City1", File.ReadAllText(Path.Combine(sSite, "C2Team2_Schedule.html")))
        Assert.Contains("First5 Last5", File.ReadAllText(Path.Combine(sSite, "FA.html")))
        Assert.Contains("Carl Coach", File.ReadAllText(Path.Combine(sSite, "FACoach.html")))
        Assert.Equal(150, League.LastHTML)
        For Each sPage As String In Directory.GetFiles(sSite, "*.html")
            ' Captures each href value, quoted or not, up to a quote, whitespace or '>', e.g.
            ' href='FA.html' gives FA.html.
            For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(File.ReadAllText(sPage), "href\s*=\s*['""]?([^'""\s>]+)")
                Dim sLink As String = m.Groups(1).Value
                ' Links starting with http (https included) or # are skipped; any other link must
                ' name a file in the site folder, and a failure names the page and the link.
                If Not sLink.StartsWith("http") And Not sLink.StartsWith("#") Then Assert.True(File.Exists(Path.Combine(sSite, sLink)), Path.GetFileName(sPage) & " links to " & sLink)
            Next
        Next
    End Sub

    <Fact>
    Public Sub ExportEditImportChangesAPlayer()
        MakeLeague("CTDB")
        Dim oOffice As New commishoffice
        oOffice.loadExportDB(Nothing, Args())
        ' The edit is made straight in the exported editor database, and the Using block ends
        ' before the import reads it.
        Using db As New ElectricUI.Au.DataAccess.SQLite(Path.Combine(Saves, "CTDB", "DB", "CTDBedit.db"))
            db.executeSQL("UPDATE Players SET Scoring = 77, LastName = 'Edited' WHERE PlayerID = 3", Nothing)
        End Using
        Dim dResult As Dictionary(Of String, Object) = oOffice.loadImportDB(Nothing, Args())
        Assert.True(dResult("ok"))
        Assert.Equal(77, PlayerList.Item(3).GetScoring(1))
        Assert.Equal("Edited", PlayerList.Item(3).GetLastName)
        ' Player 2 was not edited, so it must keep MakeLeague's 50.
        Assert.Equal(50, PlayerList.Item(2).GetScoring(1))
    End Sub

    <Fact>
    Public Sub ExportOtherNamesTheHighScorersOfAPlayedGame()
        MakeLeague("CTBOX")
        With ScheduleList(160).Item(1)
            ' The high-scorer fields hold player IDs: 1 at home and 3 away, which the export must
            ' turn into "First1 Last1" and "First3 Last3".
            .HomeScore = 90 : .VisitorScore = 80 : .POTG = 1
            .HomeHighPointsPlayer = 1 : .HomeHighPoints = 30 : .HomeHighReboundsPlayer = 2 : .HomeHighAssistsPlayer = 2
            .VisitorHighPointsPlayer = 3 : .VisitorHighPoints = 25 : .VisitorHighReboundsPlayer = 4 : .VisitorHighAssistsPlayer = 4
        End With
        ' Call on a New expression runs the method on a throwaway instance.
        Call New commishoffice().loadExportOther(Nothing, Args())
        Using db As New ElectricUI.Au.DataAccess.SQLite(Path.Combine(Saves, "CTBOX", "DB", "CTBOXboxedit.db"))
            Dim dGame As Dictionary(Of String, Object) = Assert.Single(db.loadDataListSQL("SELECT * FROM Schedule"))
            Assert.Equal("First1 Last1", CStr(dGame("HomeHighPointsPlayer")))
            Assert.Equal("First3 Last3", CStr(dGame("VisitorHighPointsPlayer")))
        End Using
    End Sub

    <Fact>
    Public Sub ImportRefusesWhenTheFileIsMissing()
        MakeLeague("CTNOFILE")
        ' No export ran for this league, so the import has no editor file to read.
        Dim dResult As Dictionary(Of String, Object) = New commishoffice().loadImportDB(Nothing, Args())
        Assert.False(dResult("ok"))
        Assert.StartsWith("Cannot find the file", CStr(dResult("msg")))
    End Sub

    <Fact>
    Public Sub FtpUploadThenDownloadAndImportBringTheOwnersFilesBack()
        ' The process ID in the folder name keeps separate test runs apart.
        Dim sServer As String = Path.Combine(Path.GetTempPath(), "ctftp" & Diagnostics.Process.GetCurrentProcess().Id)
        ' Binding port 0 lets the system choose a free port; the listener is stopped so the FTP
        ' server can take that port.
        Dim oListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oListener.Start()
        Dim iPort As Integer = CType(oListener.LocalEndpoint, Net.IPEndPoint).Port
        oListener.Stop()
        If Directory.Exists(sServer) Then Directory.Delete(sServer, True)
        Directory.CreateDirectory(Path.Combine(sServer, "LeagueFiles"))
        ' pyftpdlib serves the temp folder on loopback, allowing writes (-w) for user gm with
        ' password secret; stderr is redirected.
        Dim oFtp As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & iPort & " -w -u gm -P secret -d " & sServer) With {.UseShellExecute = False, .RedirectStandardError = True})
        ' Reading stderr asynchronously keeps the server from stalling on a full pipe.
        oFtp.BeginErrorReadLine()
        Try
            ' Polls up to 50 times, 100 ms apart, until the server accepts a connection; if it
            ' never does, the loop simply ends.
            For i As Integer = 1 To 50
                Try
                    Using c As New Net.Sockets.TcpClient("127.0.0.1", iPort)
                    End Using
                    Exit For
                Catch ex As Net.Sockets.SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
            MakeLeague("CTMP")
            League.IsMPLeague = True
            Dim oGM As New clsNonPlayer With {.NonPlayerID = 1, .TeamID = 1, .IsGM = True, .IsHuman = True}
            oGM.SetFirstName("Gina") : oGM.SetLastName("Mann")
            NonPlayerList.Add(oGM)
            TeamList.Item(1).GMID = 1 : TeamList.Item(1).HumanOwned = True
            File.WriteAllText(Path.Combine(Saves, "CTMP.pbb"), "league file")
            ' The owner file is named after the GM, Gina_Mann.coa, and starts as a copy of the
            ' commissioner's.
            File.Copy(Path.Combine(Saves, "CTMP", "commish.coa"), Path.Combine(Saves, "CTMP", "Gina_Mann.coa"))
            g_webUI = New WebUI
            Dim oOffice As New commishoffice
            ' s2 to s5 match the server started above: host:port, user, password and remote
            ' folder.
            oOffice.loadUpdateFTP(g_webUI, Args("s1", "pw", "s2", "127.0.0.1:" & iPort, "s3", "gm", "s4", "secret", "s5", "LeagueFiles"))

            oOffice.loadUpload(g_webUI, Args())
            Assert.Equal("league file", File.ReadAllText(Path.Combine(sServer, "LeagueFiles", "CTMP.pbb")))
            Assert.True(File.Exists(Path.Combine(sServer, "LeagueFiles", "career.pbb")))
            Assert.True(File.Exists(Path.Combine(sServer, "LeagueFiles", "Gina_Mann.coa")))

            ' The GM plays on his copy: a note in his owner file, a new depth chart, and his export.
            Using db As New ElectricUI.Au.DataAccess.SQLite(Path.Combine(sServer, "LeagueFiles", "Gina_Mann.coa"))
                ' Writing the server copy directly plays the GM's side of the exchange.
                db.executeSQL("INSERT INTO CoachNotes (Notes, CoachID) VALUES ('from the GM', 1)", Nothing)
            End Using
            UserLoaded = 1
            ' Slots 1 and 2 are swapped only while the GM's export is made, then put back, so
            ' GetDepthChart(1) = 2 at the end can come only from importing that export.
            TeamList.Item(1).SetDepthChart(2, 1) : TeamList.Item(1).SetDepthChart(1, 2)
            modMultiplayer.CreateMPBinary()
            TeamList.Item(1).SetDepthChart(1, 1) : TeamList.Item(1).SetDepthChart(2, 2)

            Assert.True(oOffice.loadDownload(g_webUI, Args())("ok"))
            ' After the download, the note written on the server copy is readable through the
            ' owner database of GM 1.
            Assert.Equal(1, g_ownerDB(1).loadDataListSQL("SELECT Notes FROM CoachNotes WHERE CoachID = 1").Count)
            oOffice.loadImportFiles(g_webUI, Args())
            Assert.Equal(2, TeamList.Item(1).GetDepthChart(1))
        Finally
            oFtp.Kill()
            ' Waiting for exit lets the server release the folder before it is deleted.
            oFtp.WaitForExit()
            Directory.Delete(sServer, True)
        End Try
    End Sub

End Class
