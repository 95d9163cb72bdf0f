Partial Module ModGlobals
    Public g_webUI As ElectricUI.WebUI
    Public g_defaultDB As ElectricUI.Au.DataAccess.SQLite
    Public g_playercreationDB As ElectricUI.Au.DataAccess.SQLite
    Public g_miscDB As ElectricUI.Au.DataAccess.SQLite
    Public g_commishDB As ElectricUI.Au.DataAccess.SQLite

    ''' <summary>
    ''' Indexed by game day. The container always exists; loading and resetting a league only
    ''' replaces the day lists.
    ''' </summary>
    Public ScheduleList As New clsScheduleMasterList
    ''' <summary>
    ''' The stats lists run in PlayerList order, so the same index is the same player.
    ''' </summary>
    Public CurrentStatsList As clsStatsList
    Public PlayoffStatsList As clsStatsList
    Public DummyStatsList As clsStatsList
    Public TeamStatsList As clsTeamStatsList
    Public FAList As clsFAList
    Public TransactionList As clsTransactionList
    Public InjuryList As clsInjuryList
    Public AwardList As clsAwardList
    Public CountryList As clsCollegeList
    Public DummyTeamList As clsTeamList
    Public TeamSeasonRecordList As clsTeamRecordList
    Public TeamCareerRecordList As clsTeamRecordList
    Public LeagueSeasonRecordList As clsTeamRecordList
    Public LeagueCareerRecordList As clsTeamRecordList
    Public TeamGameRecordList As clsTeamRecordList
    Public LeagueGameRecordList As clsTeamRecordList
    ''' <summary>
    ''' The list counts of the saved league and its UniqueIDs, as the save file holds them.
    ''' </summary>
    Public Config As Config_Input
    Public UniqueList As List(Of Unique_Input)

    Public DraftTradeOffers(50) As typOffer

    ''' <summary>
    ''' Name of the page shown last ("Dashboard", "Staff" ...), read by the side and user menus.
    ''' </summary>
    Public sActiveForm As String
    Public EmptyBackStack As Boolean
    Public UseCardOrder As Boolean
    Public g_IsDemo As Boolean
    Public CallLoaded As Integer

    ''' <summary>
    ''' 1 shows the cutscene version of the draft, lottery and awards pages.
    ''' </summary>
    Public g_iSound As Integer
    Public EmailSoundPlay As Boolean

    ' Choices of the create-league pages, read when the league is built.
    Public CV_Mode As Integer
    Public CV_RosterType As Integer
    Public CV_RosterSource As String
    Public CV_NumTeams As String
    Public CV_StartYear As String
    Public CV_CommPW As String
    Public CV_Fictionalize As Boolean
    Public CV_Offseason As Boolean
    Public CV_DisableEuro As Boolean
    Public CV_RandomClass As Boolean
    Public CV_ResetPicks As Boolean
    Public CV_DeleteData As Boolean
    Public CV_ClearInjuries As Boolean
    Public CV_RandomPotential As Boolean
    Public CV_RandomOwner As Boolean
    Public CV_RandomFaces As Boolean

    Private ReadOnly mRandom As New Random()

    ''' <summary>
    ''' A whole number from iLow to iHigh, both included.
    ''' </summary>
    Public Function RandomRange(ByVal iLow As Integer, ByVal iHigh As Integer) As Integer
        SyncLock mRandom
            Return iLow + CInt(Math.Floor(mRandom.NextDouble() * (CDbl(iHigh) - iLow + 1)))
        End SyncLock
    End Function

    ''' <summary>
    ''' A percent roll, 1 to 100.
    ''' </summary>
    Private Function GetRand() As Integer
        Return RandomRange(1, 100)
    End Function

    Public Function IsOdd(ByVal iValue As Integer) As Boolean
        Return iValue Mod 2 <> 0
    End Function

    ''' <summary>
    ''' True when the file exists. A name with * or ? is true when any file in its folder matches.
    ''' </summary>
    Public Function fileExists(ByVal sPath As String) As Boolean
        If sPath Is Nothing OrElse sPath = "" Then Return False
        sPath = sPath.Replace("\"c, IO.Path.DirectorySeparatorChar)
        If sPath.IndexOfAny({"*"c, "?"c}) < 0 Then Return IO.File.Exists(sPath)
        Dim sDir As String = IO.Path.GetDirectoryName(sPath)
        Return IO.Directory.Exists(sDir) AndAlso IO.Directory.GetFiles(sDir, IO.Path.GetFileName(sPath)).Length > 0
    End Function

    ''' <summary>
    ''' Lets the window handle its waiting messages; does nothing on a thread without a message loop.
    ''' </summary>
    Public Sub PSDoevents()
        If Application.MessageLoop Then Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Waits iMilliseconds while the window keeps handling its messages.
    ''' </summary>
    Public Sub MessagePumpSet(ByVal iMilliseconds As Integer)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do
            PSDoevents()
            Threading.Thread.Sleep(1)
        Loop While sw.ElapsedMilliseconds < iMilliseconds
    End Sub

    ' First names keyed "F|country|gender" and last names keyed "L|country", read once from the
    ' Names table of playercreation.db.
    Private mNames As Dictionary(Of String, List(Of String))

    Private Function PickName(ByVal sKey As String, ByVal sUSKey As String) As String
        If mNames Is Nothing Then
            Dim dNames As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
            For Each row In g_playercreationDB.loadDataListSQL("SELECT Country, Gender, NameType, Name FROM Names")
                If CStr(row("NameType")) = "F" Then
                    AddName(dNames, "F|" & CStr(row("Country")) & "|" & CStr(row("Gender")), row("Name"))
                Else
                    AddName(dNames, "L|" & CStr(row("Country")), row("Name"))
                End If
            Next
            mNames = dNames
        End If
        ' A country without names of its own takes a US name.
        If Not mNames.ContainsKey(sKey) Then sKey = sUSKey
        If Not mNames.ContainsKey(sKey) Then Return ""
        Return mNames(sKey)(RandomRange(0, mNames(sKey).Count - 1))
    End Function

    Private Sub AddName(ByVal dNames As Dictionary(Of String, List(Of String)), ByVal sKey As String, ByVal oName As Object)
        If IsDBNull(oName) OrElse oName Is Nothing OrElse CStr(oName) = "" Then Exit Sub
        If Not dNames.ContainsKey(sKey) Then dNames.Add(sKey, New List(Of String))
        dNames(sKey).Add(CStr(oName))
    End Sub

    ''' <summary>
    ''' A random first name of the country (its name as in the Countries table); gender 0 male, 1
    ''' female. bUS takes a US name whatever the country.
    ''' </summary>
    Public Function GetFirstName(ByVal bUS As Boolean, ByVal sCountry As String, ByVal iGender As Integer) As String
        If bUS Then sCountry = "US"
        Return PickName("F|" & sCountry & "|" & iGender, "F|US|" & iGender)
    End Function

    Public Function GetLastName(ByVal bUS As Boolean, ByVal sCountry As String) As String
        If bUS Then sCountry = "US"
        Return PickName("L|" & sCountry, "L|US")
    End Function

    ''' <summary>
    ''' A new UniqueID from the names: five letters of the last name, two of the first and a
    ''' two-digit number, the lowest one that no player in PlayerList and no SeasonStats row holds.
    ''' </summary>
    Public Function ChooseUnique(ByVal sFirstName As String, ByVal sLastName As String) As String
        Dim sBase As String = Left(LettersOf(sLastName) & "xxxxx", 5) & Left(LettersOf(sFirstName) & "xx", 2)
        Dim n As Integer = 1
        Do While UniqueTaken(sBase & Format(n, "00"))
            n += 1
        Loop
        Return sBase & Format(n, "00")
    End Function

    Private Function LettersOf(ByVal sName As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In LCase(sName)
            If c >= "a"c And c <= "z"c Then sb.Append(c)
        Next
        Return sb.ToString
    End Function

    Private Function UniqueTaken(ByVal sID As String) As Boolean
        Dim i As Integer
        For i = 1 To PlayerList.Count
            If PlayerList.Item(i) IsNot Nothing Then
                If PlayerList.Item(i).GetUniqueID = sID Then Return True
            End If
        Next i
        ' Retired players keep their history under their UniqueID.
        If g_gameDB IsNot Nothing Then
            Using cmd As New System.Data.SQLite.SQLiteCommand("SELECT COUNT(*) FROM SeasonStats WHERE PlayerID = @PlayerID", g_gameDB.Connection)
                cmd.Parameters.AddWithValue("@PlayerID", sID)
                If CLng(cmd.ExecuteScalar()) > 0 Then Return True
            End Using
        End If
        Return False
    End Function

    ' Portrait and clothing ranges, counted once from the graphics folders: players/fac holds
    ' 1.png on (BlackEnd), 1000.png on (WhiteEnd) and 2000.png on (AsianEnd); nonplayers/fac and
    ' nonplayers/clothes hold the male set from 1.png and the female set from 1000.png.
    Private mRanges As Dictionary(Of String, Integer)

    Private Function ImageRange(ByVal sFolder As String, ByVal iFirst As Integer) As Integer
        If mRanges Is Nothing Then mRanges = New Dictionary(Of String, Integer)
        Dim sKey As String = sFolder & iFirst
        If Not mRanges.ContainsKey(sKey) Then
            Dim sPath As String = My.Application.Info.DirectoryPath & "/app/disk/graphics/" & sFolder & "/"
            Dim n As Integer = 0
            Do While IO.File.Exists(sPath & (iFirst + n) & ".png")
                n += 1
            Loop
            mRanges(sKey) = n
        End If
        Return mRanges(sKey)
    End Function

    Public ReadOnly Property BlackEnd As Integer
        Get
            Return ImageRange("players/fac", 1)
        End Get
    End Property

    Public ReadOnly Property WhiteEnd As Integer
        Get
            Return ImageRange("players/fac", 1000)
        End Get
    End Property

    Public ReadOnly Property AsianEnd As Integer
        Get
            Return ImageRange("players/fac", 2000)
        End Get
    End Property

    Public ReadOnly Property CoachEnd_M As Integer
        Get
            Return ImageRange("nonplayers/fac", 1)
        End Get
    End Property

    Public ReadOnly Property CoachEnd_F As Integer
        Get
            Return ImageRange("nonplayers/fac", 1000)
        End Get
    End Property

    Public ReadOnly Property ClothesEnd_M As Integer
        Get
            Return ImageRange("nonplayers/clothes", 1)
        End Get
    End Property

    Public ReadOnly Property ClothesEnd_F As Integer
        Get
            Return ImageRange("nonplayers/clothes", 1000)
        End Get
    End Property

    ''' <summary>
    ''' Position numbers 1 to 5 as "PG", "SG", "SF", "PF" and "C"; anything else gives "".
    ''' </summary>
    Public Function ConvertPosition(ByVal iPosition As Integer) As String
        Select Case iPosition
            Case 1 : Return "PG"
            Case 2 : Return "SG"
            Case 3 : Return "SF"
            Case 4 : Return "PF"
            Case 5 : Return "C"
            Case Else : Return ""
        End Select
    End Function

    Public Function ConvertFullPosition(ByVal iPosition As Integer) As String
        Select Case iPosition
            Case 1 : Return "Point Guard"
            Case 2 : Return "Shooting Guard"
            Case 3 : Return "Small Forward"
            Case 4 : Return "Power Forward"
            Case 5 : Return "Center"
            Case Else : Return ""
        End Select
    End Function

    Public Function ConvertShortPosition(ByVal iPosition As Integer) As String
        Return ConvertPosition(iPosition)
    End Function

    Public Function ConvertIndivPosition(ByVal iPosition As Integer) As String
        Return ConvertFullPosition(iPosition)
    End Function

    ''' <summary>
    ''' 11 for teams 1 to 32, 12 for 33 to 64, and for the European clubs 13 upward, one number
    ''' for each run of eight TeamIDs from 65 (65-72 give 13, 129-136 give 21). Less 10 it is the
    ''' LeagueID and the GetConfName index.
    ''' </summary>
    Public Function GetEuroDivision(ByVal iTeam As Integer) As Integer
        If iTeam <= 32 Then Return 11
        If iTeam <= 64 Then Return 12
        Return 13 + (iTeam - 65) \ 8
    End Function

    ''' <summary>
    ''' The team's played games, latest first, True for a win; at most iMax. Days up to 26 hold
    ''' the summer league and are left out.
    ''' </summary>
    Private Function RecentResults(ByVal iTeam As Integer, ByVal iMax As Integer) As List(Of Boolean)
        Dim lResults As New List(Of Boolean)
        Dim d As Integer, g As Integer
        For d = Math.Min(League.GameDate, 365) To 27 Step -1
            For g = ScheduleList(d).Count To 1 Step -1
                With ScheduleList(d).Item(g)
                    ' A home score of 0 means the game is not played yet.
                    If .HomeScore > 0 And (.Home = iTeam Or .Visitor = iTeam) Then
                        lResults.Add((.Home = iTeam) = (.HomeScore > .VisitorScore))
                        If lResults.Count >= iMax Then Return lResults
                    End If
                End With
            Next g
        Next d
        Return lResults
    End Function

    ''' <summary>
    ''' Current run of wins or losses, as "W3" or "L2"; "-" before the first game.
    ''' </summary>
    Public Function GetStreak(ByVal iTeam As Integer) As String
        Dim lResults As List(Of Boolean) = RecentResults(iTeam, 200)
        If lResults.Count = 0 Then Return "-"
        Dim n As Integer = 1
        Do While n < lResults.Count AndAlso lResults(n) = lResults(0)
            n += 1
        Loop
        Return If(lResults(0), "W", "L") & n
    End Function

    ''' <summary>
    ''' Wins and losses of the last ten games, as "7-3".
    ''' </summary>
    Public Function GetLast10(ByVal iTeam As Integer) As String
        Dim lResults As List(Of Boolean) = RecentResults(iTeam, 10)
        Dim iWins As Integer = lResults.FindAll(Function(b) b).Count
        Return iWins & "-" & (lResults.Count - iWins)
    End Function

    ''' <summary>
    ''' The points the team is expected to score, for the betting line: its scoring plus half its
    ''' margin once it has played, before that a figure from its roster strength (PowerRankTeam).
    ''' </summary>
    Public Function CalculateTeamSpread(ByVal iTeam As Integer) As Double
        If TeamStatsList IsNot Nothing AndAlso TeamStatsList.Item(iTeam) IsNot Nothing AndAlso TeamStatsList.Item(iTeam).TeamG > 0 Then
            With TeamStatsList.Item(iTeam)
                Return (.TeamPoints + (.TeamPoints - .OpponentPoints) / 2) / .TeamG
            End With
        End If
        Return 95 + PowerRankTeam(iTeam) / 800
    End Function
End Module
