Option Strict Off
Option Explicit On
''' <summary>
''' The league's save file, app/disk/saves/&lt;name&gt;.pbb: a binary dump (FilePut) of the
''' modUserTypes records. Config_Input (the list counts) comes first, then League_Input, the players
''' (each followed by its GamesStored game lines), staff, teams, summer teams, the three stats
''' lists, injuries, transactions, suggestions, colleges, countries, rookies, free agents, awards
''' and unique IDs; then the lists Config_Input has no count for, each as a count and its records:
''' team stats, the schedule day by day (0 to 365) and the six record books. The history, owner
''' and commissioner databases are SQLite files in the save's folder (career.pbb, *.coa).
''' </summary>
Module modBinary

    ' The save folder whose databases are open now.
    Private msOpenFolder As String

    ''' <summary>
    ''' Empties every league list before a save is loaded, as mainmenu's multiplayer update does.
    ''' </summary>
    Public Sub CleanStructure()
        ' Each list is released (set to Nothing), not emptied. Until LoadGameBinary builds new
        ' ones, code reading a list gets Nothing; this module's Cnt counts a Nothing list as zero
        ' records.
        Config = Nothing
        PlayerList = Nothing
        NonPlayerList = Nothing
        TeamList = Nothing
        SummerTeamList = Nothing
        CurrentStatsList = Nothing
        DLeagueStatsList = Nothing
        PlayoffStatsList = Nothing
        InjuryList = Nothing
        ' The ScheduleList array keeps its slots for days 0 to 365; only each day's list is
        ' released. StoreBinary and LoadGameBinary walk the same 0 to 365 range, so all three
        ' ranges must stay equal.
        For i As Integer = 0 To 365
            ScheduleList(i) = Nothing
        Next
        ' StoreBinary copies League and calls SaveFolder, and OpenLeagueFiles builds its folder
        ' from League. With League at Nothing, neither can run until a load sets it again.
        League = Nothing
        TeamStatsList = Nothing
        TransactionList = Nothing
        CollegeList = Nothing
        CountryList = Nothing
        SuggestionList = Nothing
        AwardList = Nothing
        RookieList = Nothing
        FAList = Nothing
        TeamGameRecordList = Nothing
        TeamSeasonRecordList = Nothing
        TeamCareerRecordList = Nothing
        LeagueGameRecordList = Nothing
        LeagueSeasonRecordList = Nothing
        LeagueCareerRecordList = Nothing
        ' With UniqueList at Nothing, a later StoreBinary leaves lUniquePIDs at zero and writes no
        ' unique-ID records.
        UniqueList = Nothing
        UserLoaded = Nothing
    End Sub

    ''' <summary>
    ''' Writes the league in memory to sFile, replacing it. The league's databases then follow the
    ''' save's folder, so after Save As under a new name the history goes on in the new folder.
    ''' </summary>
    Public Sub StoreBinary(ByVal sFile As String)
        Dim n, i, j As Integer
        Dim c As Config_Input
        Dim rP As Player_Input, rG As GameStat_Input, rNP As NonPlayer_Input, rT As Team_Input, rS As Stat_Input
        Dim rI As Injury_Input, rX As Transaction_Input, rSg As Suggestion_Input, rC As College_Input
        Dim rRk As Rookie_Input, rFA As FA_Input, rA As Award_Input, rTS As TeamStat_Input, rSc As Schedule_Input
        Dim rL As League_Input

        ' Callers may pass Windows-style paths. Each backslash becomes the platform's separator,
        ' which on Windows is the backslash itself, so there the path is unchanged.
        sFile = sFile.Replace("\"c, IO.Path.DirectorySeparatorChar)
        ' Cnt turns a list that is Nothing into a count of zero. These counts drive both the write
        ' loops below and LoadGameBinary's read loops, so each count must equal the number of
        ' records actually put. For example, 450 players gives c.iPlayers = 450, and the player
        ' loop then puts 450 Player_Input records, each followed by its game lines.
        c.iPlayers = Cnt(PlayerList) : c.iNonPlayers = Cnt(NonPlayerList) : c.iTeams = Cnt(TeamList)
        c.iSummerTeams = Cnt(SummerTeamList) : c.iCurrentStats = Cnt(CurrentStatsList)
        c.iDLeagueStats = Cnt(DLeagueStatsList) : c.iPlayoffStats = Cnt(PlayoffStatsList) : c.iInjuries = Cnt(InjuryList)
        c.iTransactions = Cnt(TransactionList) : c.iSuggestions = Cnt(SuggestionList) : c.iColleges = Cnt(CollegeList)
        c.iCountries = Cnt(CountryList) : c.iRookies = Cnt(RookieList) : c.iFAs = Cnt(FAList) : c.iAwards = Cnt(AwardList)
        ' c starts as a fresh structure, so lUniquePIDs stays zero when UniqueList is Nothing, and
        ' the unique-ID loop below then runs no times.
        If UniqueList IsNot Nothing Then c.lUniquePIDs = UniqueList.Count

        ' FileOpen in Binary mode writes over an existing file's bytes in place without cutting it
        ' short. Without the delete, a save shorter than the old file would keep the old file's
        ' tail after the new data.
        If IO.File.Exists(sFile) Then Kill(sFile)
        ' FreeFile hands out a file number not in use. n is the handle for every FilePut here,
        ' including those inside PutBooks.
        n = FreeFile()
        FileOpen(n, sFile, OpenMode.Binary, OpenAccess.Write)
        ' Config_Input goes first so a reader knows every list count before it meets the records
        ' those counts describe.
        FilePut(n, c)
        ' Records whose copy routine loops over indexed fields get Initialize before their X copy.
        ' The types filled without it (game lines, injuries, transactions, suggestions, colleges,
        ' awards) have copy routines with no indexed fields here.
        rL = New League_Input : rL.Initialize() : XLeague(League, rL, True) : FilePut(n, rL)
        For i = 1 To c.iPlayers
            rP = New Player_Input : rP.Initialize() : XPlayer(PlayerList.Item(i), rP, True)
            ' XPlayer does not copy GamesStored, so it is set here from the player's game list.
            ' The loader reads exactly this many GameStat_Input records straight after the player
            ' record.
            rP.GamesStored = PlayerList.Item(i).clsGameStatsList.Count
            FilePut(n, rP)
            ' Game lines are interleaved right after their own player rather than stored as a
            ' separate block, so the player and game-line order here must match LoadGameBinary's
            ' nested loop.
            For j = 1 To rP.GamesStored
                rG = New GameStat_Input : XGameStat(PlayerList.Item(i).clsGameStatsList.Item(j), rG, True) : FilePut(n, rG)
            Next
        Next
        ' Non-players follow the last player's last game line.
        For i = 1 To c.iNonPlayers
            rNP = New NonPlayer_Input : rNP.Initialize() : XNonPlayer(NonPlayerList.Item(i), rNP, True) : FilePut(n, rNP)
        Next
        ' Teams and summer teams share Team_Input and are written back to back. The loader reads
        ' them in one loop and splits them at c.iTeams.
        For i = 1 To c.iTeams
            rT = New Team_Input : rT.Initialize() : XTeam(TeamList.Item(i), rT, True) : FilePut(n, rT)
        Next
        For i = 1 To c.iSummerTeams
            rT = New Team_Input : rT.Initialize() : XTeam(SummerTeamList.Item(i), rT, True) : FilePut(n, rT)
        Next
        ' The three stat lists are written in a fixed order: current, D-League, then playoff. The
        ' loader pairs them with iCurrentStats, iDLeagueStats and iPlayoffStats in that order.
        ' Cnt(oList) here is the same count stored in c above.
        For Each oList As clsStatsList In {CurrentStatsList, DLeagueStatsList, PlayoffStatsList}
            For i = 1 To Cnt(oList)
                rS = New Stat_Input : rS.Initialize() : XStat(oList.Item(i), rS, True) : FilePut(n, rS)
            Next
        Next
        For i = 1 To c.iInjuries
            rI = New Injury_Input : XInjury(InjuryList.Item(i), rI, True) : FilePut(n, rI)
        Next
        For i = 1 To c.iTransactions
            rX = New Transaction_Input : XTransaction(TransactionList.Item(i), rX, True) : FilePut(n, rX)
        Next
        For i = 1 To c.iSuggestions
            rSg = New Suggestion_Input : XSuggestion(SuggestionList.Item(i), rSg, True) : FilePut(n, rSg)
        Next
        ' Colleges and countries both use College_Input. They are written colleges first, and the
        ' loader splits them at c.iColleges.
        For Each oList As clsCollegeList In {CollegeList, CountryList}
            For i = 1 To Cnt(oList)
                rC = New College_Input : XCollege(oList.Item(i), rC, True) : FilePut(n, rC)
            Next
        Next
        For i = 1 To c.iRookies
            rRk = New Rookie_Input : rRk.Initialize() : XRookie(RookieList.Item(i), rRk, True) : FilePut(n, rRk)
        Next
        For i = 1 To c.iFAs
            rFA = New FA_Input : rFA.Initialize() : XFA(FAList.Item(i), rFA, True) : FilePut(n, rFA)
        Next
        For i = 1 To c.iAwards
            rA = New Award_Input : XAward(AwardList.Item(i), rA, True) : FilePut(n, rA)
        Next
        ' UniqueList is a 0-based List, unlike the 1-based league lists, so the loop runs 0 to
        ' count - 1. Its items are Unique_Input records already and are put as they are, with no X
        ' copy. A count of zero makes the upper bound -1 and the loop is skipped.
        For i = 0 To CInt(c.lUniquePIDs) - 1
            FilePut(n, UniqueList(i))
        Next
        ' From here on, Config_Input has no counts, so each list carries its own leading count.
        ' Cnt returns an Integer, and the loader reads it back into an Integer variable; FileGet
        ' reads as many bytes as the target variable's type, so these types must match.
        FilePut(n, Cnt(TeamStatsList))
        For i = 1 To Cnt(TeamStatsList)
            rTS = New TeamStat_Input : rTS.Initialize() : XTeamStat(TeamStatsList.Item(i), rTS, True) : FilePut(n, rTS)
        Next
        ' Every one of the 366 days gets a count, even an empty day (count 0). The loader
        ' therefore always reads exactly 366 counts, whether or not a day has games.
        For j = 0 To 365
            FilePut(n, Cnt(ScheduleList(j)))
            For i = 1 To Cnt(ScheduleList(j))
                rSc = New Schedule_Input : rSc.Initialize() : XSchedule(ScheduleList(j).Item(i), rSc, True) : FilePut(n, rSc)
            Next
        Next
        ' The six record books go in this fixed order. LoadGameBinary assigns its six GetBooks
        ' results in the same order, so reordering either side mixes up the books.
        For Each oBooks As clsTeamRecordList In {TeamGameRecordList, TeamSeasonRecordList, TeamCareerRecordList,
                                                 LeagueGameRecordList, LeagueSeasonRecordList, LeagueCareerRecordList}
            PutBooks(n, oBooks)
        Next
        FileClose(n)
        ' Databases reopen only when the save folder differs from the one open now. SaveFolder is
        ' built from save name slot 0, so after Save As under a new name the folder differs and
        ' OpenLeagueFiles runs. A new folder gets copies of the app/data templates. When no folder
        ' has been opened yet, msOpenFolder is Nothing, which VB compares as an empty string, so
        ' the files open then too.
        If msOpenFolder <> SaveFolder() Then OpenLeagueFiles()
    End Sub

    ''' <summary>
    ''' Reads the save sFile into the league lists (CleanStructure runs first) and opens the
    ''' league's databases. The league takes the file's base name, from which every path is built.
    ''' </summary>
    Public Sub LoadGameBinary(ByVal sFile As String)
        ' k serves twice: first as the stat-list index, then as the Integer that receives each
        ' stored count. It must stay Integer to read the 4 bytes StoreBinary wrote for those
        ' counts.
        Dim n, i, j, k As Integer
        Dim c As Config_Input
        Dim rP As Player_Input, rG As GameStat_Input, rNP As NonPlayer_Input, rT As Team_Input, rS As Stat_Input
        Dim rI As Injury_Input, rX As Transaction_Input, rSg As Suggestion_Input, rC As College_Input
        Dim rRk As Rookie_Input, rFA As FA_Input, rA As Award_Input, rTS As TeamStat_Input, rSc As Schedule_Input
        Dim rL As League_Input, rU As Unique_Input
        Dim oP As clsPlayer, oG As clsGameStat, oNP As clsNonPlayer, oT As clsTeam, oS As clsStat, oI As clsInjury
        Dim oX As clsTransaction, oSg As clsSuggestion, oC As clsCollege, oRk As clsRookie, oFA As clsFA, oA As clsAward
        Dim oTS As clsTeamStat, oSc As clsSchedule

        sFile = sFile.Replace("\"c, IO.Path.DirectorySeparatorChar)
        n = FreeFile()
        ' The file must already exist, because it is opened for reading only.
        FileOpen(n, sFile, OpenMode.Binary, OpenAccess.Read)
        ' FileGet reads each record in the exact byte layout FilePut wrote. Any change to a
        ' modUserTypes record, or to the order of reads below, makes existing saves read as
        ' misaligned data.
        FileGet(n, c)
        Config = c
        ' League is rebuilt right after the counts, before any list, so the save name it gets next
        ' is available to later code.
        rL = New League_Input : rL.Initialize() : FileGet(n, rL)
        League = New clsLeague : XLeague(League, rL, False)
        ' The save name in slot 0 comes from the file's base name, not from the record. A save
        ' renamed on disk therefore loads under its new name. For example, saves\MyLeague.pbb
        ' gives "MyLeague", and SaveFolder then points at app/disk/saves/MyLeague/.
        League.SetSaveName(IO.Path.GetFileNameWithoutExtension(sFile), 0)
        ' Each list is created new here, so any earlier contents are dropped whether or not
        ' CleanStructure ran first.
        PlayerList = New clsPlayerList
        For i = 1 To c.iPlayers
            rP = New Player_Input : rP.Initialize() : FileGet(n, rP)
            ' The player's game lines are read straight after it and added to its clsGameStatsList
            ' before the player joins PlayerList, mirroring StoreBinary's nesting.
            oP = New clsPlayer : XPlayer(oP, rP, False)
            For j = 1 To rP.GamesStored
                rG = New GameStat_Input : FileGet(n, rG)
                oG = New clsGameStat : XGameStat(oG, rG, False) : oP.clsGameStatsList.Add(oG)
            Next
            PlayerList.Add(oP)
        Next
        NonPlayerList = New clsNonPlayerList
        For i = 1 To c.iNonPlayers
            rNP = New NonPlayer_Input : rNP.Initialize() : FileGet(n, rNP)
            oNP = New clsNonPlayer : XNonPlayer(oNP, rNP, False) : NonPlayerList.Add(oNP)
        Next
        TeamList = New clsTeamList
        SummerTeamList = New clsTeamList
        ' One loop covers both team lists. With iTeams = 30 and iSummerTeams = 24, records 1 to 30
        ' go to TeamList and records 31 to 54 go to SummerTeamList.
        For i = 1 To c.iTeams + c.iSummerTeams
            rT = New Team_Input : rT.Initialize() : FileGet(n, rT)
            oT = New clsTeam : XTeam(oT, rT, False)
            If i <= c.iTeams Then TeamList.Add(oT) Else SummerTeamList.Add(oT)
        Next
        CurrentStatsList = New clsStatsList
        DLeagueStatsList = New clsStatsList
        PlayoffStatsList = New clsStatsList
        ' The paired arrays match each stat list with its count, in the order StoreBinary wrote
        ' them: current, D-League, playoff.
        Dim oStats() As clsStatsList = {CurrentStatsList, DLeagueStatsList, PlayoffStatsList}
        Dim iStats() As Integer = {c.iCurrentStats, c.iDLeagueStats, c.iPlayoffStats}
        For k = 0 To 2
            For i = 1 To iStats(k)
                rS = New Stat_Input : rS.Initialize() : FileGet(n, rS)
                oS = New clsStat : XStat(oS, rS, False) : oStats(k).Add(oS)
            Next
        Next
        InjuryList = New clsInjuryList
        For i = 1 To c.iInjuries
            rI = New Injury_Input : FileGet(n, rI)
            oI = New clsInjury : XInjury(oI, rI, False) : InjuryList.Add(oI)
        Next
        TransactionList = New clsTransactionList
        For i = 1 To c.iTransactions
            rX = New Transaction_Input : FileGet(n, rX)
            oX = New clsTransaction : XTransaction(oX, rX, False) : TransactionList.Add(oX)
        Next
        SuggestionList = New clsSuggestionList
        For i = 1 To c.iSuggestions
            rSg = New Suggestion_Input : FileGet(n, rSg)
            oSg = New clsSuggestion : XSuggestion(oSg, rSg, False) : SuggestionList.Add(oSg)
        Next
        CollegeList = New clsCollegeList
        CountryList = New clsCollegeList
        ' The same split as the teams: the first iColleges records become colleges and the rest
        ' become countries.
        For i = 1 To c.iColleges + c.iCountries
            rC = New College_Input : FileGet(n, rC)
            oC = New clsCollege : XCollege(oC, rC, False)
            If i <= c.iColleges Then CollegeList.Add(oC) Else CountryList.Add(oC)
        Next
        RookieList = New clsRookieList
        For i = 1 To c.iRookies
            rRk = New Rookie_Input : rRk.Initialize() : FileGet(n, rRk)
            oRk = New clsRookie : XRookie(oRk, rRk, False) : RookieList.Add(oRk)
        Next
        FAList = New clsFAList
        For i = 1 To c.iFAs
            rFA = New FA_Input : rFA.Initialize() : FileGet(n, rFA)
            oFA = New clsFA : XFA(oFA, rFA, False) : FAList.Add(oFA)
        Next
        AwardList = New clsAwardList
        For i = 1 To c.iAwards
            rA = New Award_Input : FileGet(n, rA)
            oA = New clsAward : XAward(oA, rA, False) : AwardList.Add(oA)
        Next
        ' Unique IDs are kept as raw Unique_Input records, read with no copy into a data class.
        UniqueList = New List(Of Unique_Input)
        For i = 1 To CInt(c.lUniquePIDs)
            rU = New Unique_Input : FileGet(n, rU) : UniqueList.Add(rU)
        Next
        TeamStatsList = New clsTeamStatsList
        ' The team-stats count is the Integer StoreBinary wrote with FilePut(n,
        ' Cnt(TeamStatsList)).
        FileGet(n, k)
        For i = 1 To k
            rTS = New TeamStat_Input : rTS.Initialize() : FileGet(n, rTS)
            oTS = New clsTeamStat : XTeamStat(oTS, rTS, False) : TeamStatsList.Add(oTS)
        Next
        ' Each of the 366 day slots gets a new list, even when its count is 0. After a load no day
        ' slot is Nothing.
        For j = 0 To 365
            ScheduleList(j) = New clsScheduleList
            FileGet(n, k)
            For i = 1 To k
                rSc = New Schedule_Input : rSc.Initialize() : FileGet(n, rSc)
                oSc = New clsSchedule : XSchedule(oSc, rSc, False) : ScheduleList(j).Add(oSc)
            Next
        Next
        ' The order of these six calls must match the array of books in StoreBinary's For Each.
        TeamGameRecordList = GetBooks(n)
        TeamSeasonRecordList = GetBooks(n)
        TeamCareerRecordList = GetBooks(n)
        LeagueGameRecordList = GetBooks(n)
        LeagueSeasonRecordList = GetBooks(n)
        LeagueCareerRecordList = GetBooks(n)
        FileClose(n)
        ' This runs after every load, unlike StoreBinary's folder check, so the previous league's
        ' databases are always replaced. It comes last because it needs League for the folder and
        ' NonPlayerList to find the human staff.
        OpenLeagueFiles()
    End Sub

    ''' <summary>
    ''' The path uses forward slashes and ends with one, so callers append a file name directly. For
    ''' example, save name "MyLeague" gives &lt;program folder&gt;/app/disk/saves/MyLeague/. League
    ''' must not be Nothing.
    ''' </summary>
    Private Function SaveFolder() As String
        SaveFolder = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName(0) & "/"
    End Function

    ''' <summary>
    ''' Opens the save folder's career.pbb (g_gameDB), commish.coa (g_commishDB) and one
    ''' First_Last.coa per human staff member (g_ownerDB); a missing one is made from its template.
    ''' </summary>
    Friend Sub OpenLeagueFiles()
        Dim sFolder As String = SaveFolder()
        Dim sCoa As String

        ' Templates are copied only when a file is missing, so an existing folder keeps its
        ' history and user databases. A new folder starts from the app/data templates.
        If Not IO.Directory.Exists(sFolder) Then MkDir(sFolder)
        If Not fileExists(sFolder & "career.pbb") Then FileCopy(My.Application.Info.DirectoryPath & "/app/data/career.db", sFolder & "career.pbb")
        If Not fileExists(sFolder & "commish.coa") Then FileCopy(My.Application.Info.DirectoryPath & "/app/data/user.db", sFolder & "commish.coa")
        ' Every open handle is disposed before new ones open, even when the folder has not
        ' changed, so no database is held by two objects.
        If g_gameDB IsNot Nothing Then g_gameDB.Dispose()
        If g_commishDB IsNot Nothing Then g_commishDB.Dispose()
        If g_ownerDB IsNot Nothing Then
            For Each oDB As ElectricUI.Au.DataAccess.SQLite In g_ownerDB.Values
                oDB.Dispose()
            Next
        End If
        g_gameDB = New ElectricUI.Au.DataAccess.SQLite(sFolder & "career.pbb", True, False)
        g_commishDB = New ElectricUI.Au.DataAccess.SQLite(sFolder & "commish.coa", True, False)
        ' The owner dictionary is rebuilt from scratch, keyed by NonPlayerID. Dictionary.Add
        ' throws if two human staff share a NonPlayerID.
        g_ownerDB = New Dictionary(Of Short, ElectricUI.Au.DataAccess.SQLite)
        ' NonPlayerList must already be loaded (not Nothing), and is walked 1-based. Only staff
        ' with IsHuman set get a database.
        For i As Integer = 1 To NonPlayerList.Count
            With NonPlayerList.Item(i)
                If .IsHuman = True Then
                    ' The file name is built from the staff member's current first name, an
                    ' underscore and the last name, plus ".coa". A renamed human therefore maps to
                    ' a different file, made from the user template if it does not exist.
                    sCoa = sFolder & .GetFirstName & "_" & .GetLastName & ".coa"
                    If Not fileExists(sCoa) Then FileCopy(My.Application.Info.DirectoryPath & "/app/data/user.db", sCoa)
                    g_ownerDB.Add(.NonPlayerID, New ElectricUI.Au.DataAccess.SQLite(sCoa, True, False))
                End If
            End With
        Next
        ' The folder is recorded only after everything opened. If an earlier step throws,
        ' msOpenFolder keeps its old value, and StoreBinary's next check still sees a difference.
        msOpenFolder = sFolder
    End Sub

    ''' <summary>
    ''' Option Strict Off lets oList.Count() be late-bound, so any of the league list classes, or a
    ''' List, can be passed as Object. Nothing gives 0; for example, Cnt(ScheduleList(12)) on a
    ''' released day returns 0.
    ''' </summary>
    Private Function Cnt(ByVal oList As Object) As Integer
        If oList Is Nothing Then Return 0
        Return oList.Count()
    End Function

    ''' <summary>
    ''' b = True copies the object's value into the record (save); False copies the record's value
    ''' into the object (load). Both arguments are ByRef. When a member passed in is a property, VB
    ''' passes a temporary and writes it back through the setter after the call, so the load
    ''' direction reaches properties as well as fields. T is shared, so the record field and the
    ''' object member must be of types VB can infer as one T.
    ''' </summary>
    Private Sub Cp(Of T)(ByVal b As Boolean, ByRef tRec As T, ByRef tObj As T)
        If b Then tRec = tObj Else tObj = tRec
    End Sub

    ''' <summary>
    ''' A record book list: its count, then per book its TeamID, the number of record names and one
    ''' TeamRecord_Input per name (ID = the book's TeamID, slots 0 to 30, the name in FirstName(31)).
    ''' </summary>
    Private Sub PutBooks(ByVal n As Integer, ByVal oBooks As clsTeamRecordList)
        ' Each book has 31 slots, indexed 0 to 30, and each slot holds values under record names.
        ' The file stores one TeamRecord_Input per name, carrying that name's values from all 31
        ' slots.
        Dim r As TeamRecord_Input
        Dim sNames As List(Of String)
        FilePut(n, Cnt(oBooks))
        For i As Integer = 1 To Cnt(oBooks)
            sNames = New List(Of String)
            ' The names of all 31 slots are merged with no duplicates, in first-seen order. If
            ' slot 0 has Points and Assists and slot 5 has Points and Blocks, the list is Points,
            ' Assists, Blocks, and three records are written.
            For k As Integer = 0 To 30
                For Each sName As String In oBooks.Item(i)(k).GetRecordNames()
                    If Not sNames.Contains(sName) Then sNames.Add(sName)
                Next
            Next
            ' TeamID and then the name count precede the name records; GetBooks reads them in this
            ' order.
            FilePut(n, oBooks.Item(i).TeamID)
            FilePut(n, sNames.Count)
            For Each sName As String In sNames
                r = New TeamRecord_Input : r.Initialize()
                r.ID = oBooks.Item(i).TeamID
                ' The name rides in element 31, one past the last slot index. GetBooks reads the
                ' key back from there.
                r.FirstName(31) = sName
                For k As Integer = 0 To 30
                    With oBooks.Item(i)(k)
                        ' Each slot answers for the name through its getters, whether or not the
                        ' name came from that slot.
                        r.FirstName(k) = .GetRecordFirstName(sName) : r.LastName(k) = .GetRecordLastName(sName)
                        r.dValue(k) = .GetRecordValue(sName) : r.iTeam(k) = .GetRecordTeam(sName)
                        r.iYear(k) = .GetRecordYear(sName) : r.iOpp(k) = .GetRecordOpp(sName) : r.iHome(k) = .GetRecordHome(sName)
                    End With
                Next
                FilePut(n, r)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Mirrors PutBooks. For each book it reads TeamID and a name count, then one record per name,
    ''' and spreads each record's 31 values back over slots 0 to 30 under the name stored in element
    ''' 31.
    ''' </summary>
    Private Function GetBooks(ByVal n As Integer) As clsTeamRecordList
        Dim r As TeamRecord_Input
        Dim oBook As clsTeamRecord
        Dim iBooks, iNames As Integer
        ' The function's own name holds the result, so a stored count of zero returns an empty
        ' list, not Nothing.
        GetBooks = New clsTeamRecordList
        FileGet(n, iBooks)
        For i As Integer = 1 To iBooks
            oBook = New clsTeamRecord
            ' CascadeRecords works on the slots themselves, so all 31 must exist.
            For k As Integer = 0 To 30
                oBook(k) = New clsTeamRecordInd
            Next
            ' TeamID is read in place through ByRef; if it is a property, VB writes the value back
            ' through its setter after FileGet.
            FileGet(n, oBook.TeamID)
            FileGet(n, iNames)
            For j As Integer = 1 To iNames
                r = New TeamRecord_Input : r.Initialize() : FileGet(n, r)
                For k As Integer = 0 To 30
                    With oBook(k)
                        ' The key from element 31 is set on every slot, so after loading each of
                        ' the 31 slots holds an entry for every stored name.
                        .SetRecordFirstName(r.FirstName(31), r.FirstName(k)) : .SetRecordLastName(r.FirstName(31), r.LastName(k))
                        .SetRecordValue(r.FirstName(31), r.dValue(k)) : .SetRecordTeam(r.FirstName(31), r.iTeam(k))
                        .SetRecordYear(r.FirstName(31), r.iYear(k)) : .SetRecordOpp(r.FirstName(31), r.iOpp(k))
                        .SetRecordHome(r.FirstName(31), r.iHome(k))
                    End With
                Next
            Next
            GetBooks.Add(oBook)
        Next
    End Function

    ' Field-by-field copies between a data class and its record: b = True fills the record from
    ' the object (save), False fills the object from the record (load).

    Private Sub XLeague(ByVal o As clsLeague, ByRef r As League_Input, ByVal b As Boolean)
        ' Plain members go through Cp; strings and arrays go through Get/Set pairs chosen by b. A
        ' member left out here is not saved and is not restored on load.
        Dim i As Integer
        Cp(b, r.GameType, o.GameType) : Cp(b, r.TotalPIDs, o.TotalPIDs) : Cp(b, r.TotalOIDs, o.TotalOIDs)
        Cp(b, r.TotalGames, o.TotalGames) : Cp(b, r.SeasonID, o.SeasonID) : Cp(b, r.GameDate, o.GameDate)
        Cp(b, r.TeamLoaded, o.TeamLoaded) : Cp(b, r.LeagueLoaded, o.LeagueLoaded)
        Cp(b, r.NumDivisions, o.NumDivisions) : Cp(b, r.NumTeams, o.NumTeams) : Cp(b, r.FinanceModel, o.FinanceModel)
        Cp(b, r.SalaryCap, o.SalaryCap) : Cp(b, r.LuxuryCap, o.LuxuryCap) : Cp(b, r.LocalMode, o.LocalMode)
        Cp(b, r.InitialDraft, o.InitialDraft) : Cp(b, r.NinetyDayRule, o.NinetyDayRule)
        Cp(b, r.SixtyDayRule, o.SixtyDayRule) : Cp(b, r.ThirtyDayRule, o.ThirtyDayRule)
        Cp(b, r.ConsecutivePicksRule, o.ConsecutivePicksRule) : Cp(b, r.UseOutsideRookies, o.UseOutsideRookies)
        Cp(b, r.SimReminder, o.SimReminder) : Cp(b, r.StopOnInjury, o.StopOnInjury)
        Cp(b, r.StopOnEmail, o.StopOnEmail) : Cp(b, r.OutputPBP, o.OutputPBP) : Cp(b, r.AutoSim, o.AutoSim)
        Cp(b, r.AutoDepth, o.AutoDepth) : Cp(b, r.AutoManage, o.AutoManage) : Cp(b, r.AutoOffseason, o.AutoOffseason)
        Cp(b, r.AutoSave, o.AutoSave) : Cp(b, r.UseForeign, o.UseForeign) : Cp(b, r.UseHighSchool, o.UseHighSchool)
        Cp(b, r.IsMPLeague, o.IsMPLeague) : Cp(b, r.ThreePointDone, o.ThreePointDone) : Cp(b, r.DunkDone, o.DunkDone)
        Cp(b, r.RookieGameDone, o.RookieGameDone) : Cp(b, r.ASGDone, o.ASGDone) : Cp(b, r.LastHTML, o.LastHTML)
        Cp(b, r.CanBeFired, o.CanBeFired) : Cp(b, r.IgnoreForeign, o.IgnoreForeign)
        Cp(b, r.UseInteraction, o.UseInteraction) : Cp(b, r.UseInflation, o.UseInflation)
        Cp(b, r.RandomTraits, o.RandomTraits) : Cp(b, r.RatingMode, o.RatingMode)
        Cp(b, r.DynamicRatings, o.DynamicRatings) : Cp(b, r.Historical, o.Historical)
        Cp(b, r.MakeGameLogs, o.MakeGameLogs) : Cp(b, r.RandomDraftClass, o.RandomDraftClass)
        Cp(b, r.InjuryFactor, o.InjuryFactor) : Cp(b, r.ThreeFactor, o.ThreeFactor)
        Cp(b, r.PaceAdjustment, o.PaceAdjustment) : Cp(b, r.ShowPriorSimDay, o.ShowPriorSimDay)
        Cp(b, r.SimStyle, o.SimStyle) : Cp(b, r.LotteryType, o.LotteryType)
        Cp(b, r.AllowSummerInjuries, o.AllowSummerInjuries) : Cp(b, r.IgnoreMilestones, o.IgnoreMilestones)
        Cp(b, r.DisableTrades, o.DisableTrades)
        ' Path, site and password strings are copied through the getters and setters with no
        ' change, in both directions.
        If b Then r.DDSCBPath = o.GetDDSCBPath() Else o.SetDDSCBPath(r.DDSCBPath)
        If b Then r.PlayoffType = o.GetPlayoffType() Else o.SetPlayoffType(r.PlayoffType)
        If b Then r.FTPSite = o.GetFTPSite() Else o.SetFTPSite(r.FTPSite)
        If b Then r.FTPUser = o.GetFTPUser() Else o.SetFTPUser(r.FTPUser)
        If b Then r.FTPPath = o.GetFTPPath() Else o.SetFTPPath(r.FTPPath)
        If b Then r.FTPPassword = o.GetFTPPassword() Else o.SetFTPPassword(r.FTPPassword)
        If b Then r.LogoPath = o.GetLogoPath() Else o.SetLogoPath(r.LogoPath)
        If b Then r.CourtPath = o.GetCourtPath() Else o.SetCourtPath(r.CourtPath)
        If b Then r.PhotoPath = o.GetPhotoPath() Else o.SetPhotoPath(r.PhotoPath)
        If b Then r.NonPlayerPhotoPath = o.GetNonPlayerPhotoPath() Else o.SetNonPlayerPhotoPath(r.NonPlayerPhotoPath)
        If b Then r.OwnerPhotoPath = o.GetOwnerPhotoPath() Else o.SetOwnerPhotoPath(r.OwnerPhotoPath)
        If b Then r.JerseyPath = o.GetJerseyPath() Else o.SetJerseyPath(r.JerseyPath)
        ' The loop bounds must stay within the League_Input arrays and the getters' index ranges:
        ' 4 names, 12 conferences, 13 divisions, 5 champion names, 11 min/max pairs and 33 rookie
        ' entries.
        For i = 0 To 3
            If b Then r.LeagueName(i) = o.GetLeagueName(i) Else o.SetLeagueName(r.LeagueName(i), i)
            ' On load, slot 0 written here is replaced afterwards by the file's base name in
            ' LoadGameBinary. On save, slot 0 is what SaveFolder uses.
            If b Then r.SaveName(i) = o.GetSaveName(i) Else o.SetSaveName(r.SaveName(i), i)
            If b Then r.LeagueLogoPath(i) = o.GetLeagueLogoPath(i) Else o.SetLeagueLogoPath(r.LeagueLogoPath(i), i)
        Next
        For i = 0 To 11
            If b Then r.ConfName(i) = o.GetConfName(i) Else o.SetConfName(r.ConfName(i), i)
        Next
        For i = 0 To 12
            If b Then r.DivName(i) = o.GetDivName(i) Else o.SetDivName(r.DivName(i), i)
        Next
        For i = 0 To 4
            If b Then r.ChampName(i) = o.GetChampName(i) Else o.SetChampName(r.ChampName(i), i)
        Next
        For i = 0 To 10
            If b Then r.LeagueMin(i) = o.GetLeagueMin(i) Else o.SetLeagueMin(r.LeagueMin(i), i)
            If b Then r.LeagueMax(i) = o.GetLeagueMax(i) Else o.SetLeagueMax(r.LeagueMax(i), i)
        Next
        For i = 0 To 32
            If b Then r.Rookie(i) = o.GetRookie(i) Else o.SetRookie(r.Rookie(i), i)
        Next
    End Sub

    ''' <summary>
    ''' GamesStored is not copied here; StoreBinary sets it from the game list and LoadGameBinary
    ''' reads it to know how many game lines follow.
    ''' </summary>
    Private Sub XPlayer(ByVal o As clsPlayer, ByRef r As Player_Input, ByVal b As Boolean)
        Dim i As Integer
        Cp(b, r.PlayerID, o.PlayerID) : Cp(b, r.TeamID, o.TeamID) : Cp(b, r.Destiny, o.Destiny)
        Cp(b, r.Country, o.Country) : Cp(b, r.DepthPG, o.DepthPG) : Cp(b, r.DepthSG, o.DepthSG)
        Cp(b, r.DepthSF, o.DepthSF) : Cp(b, r.DepthPF, o.DepthPF) : Cp(b, r.DepthC, o.DepthC)
        Cp(b, r.Inactive, o.Inactive) : Cp(b, r.Position, o.Position) : Cp(b, r.Age, o.Age)
        Cp(b, r.JerseyNum, o.JerseyNum) : Cp(b, r.Height, o.Height) : Cp(b, r.Weight, o.Weight)
        Cp(b, r.DraftRound, o.DraftRound) : Cp(b, r.DraftPick, o.DraftPick) : Cp(b, r.DraftYear, o.DraftYear)
        Cp(b, r.AttitudeC, o.AttitudeC) : Cp(b, r.AttitudeT, o.AttitudeT) : Cp(b, r.AttitudeO, o.AttitudeO)
        Cp(b, r.Motivation, o.Motivation) : Cp(b, r.Consistency, o.Consistency) : Cp(b, r.Rhythm, o.Rhythm)
        Cp(b, r.Greed, o.Greed) : Cp(b, r.Loyalty, o.Loyalty) : Cp(b, r.PlayForWinner, o.PlayForWinner)
        Cp(b, r.PlayingTime, o.PlayingTime) : Cp(b, r.Personality, o.Personality) : Cp(b, r.Durability, o.Durability)
        Cp(b, r.WorkEthic, o.WorkEthic) : Cp(b, r.DunkRate, o.DunkRate) : Cp(b, r.RARate, o.RARate)
        Cp(b, r.Endurance, o.Endurance) : Cp(b, r.EnduranceMax, o.EnduranceMax) : Cp(b, r.TimeInjured, o.TimeInjured)
        Cp(b, r.InjuryLength, o.InjuryLength) : Cp(b, r.DayInjured, o.DayInjured) : Cp(b, r.InjuryID, o.InjuryID)
        Cp(b, r.SubOut, o.SubOut) : Cp(b, r.Credits, o.Credits) : Cp(b, r.AllStarStarter, o.AllStarStarter)
        Cp(b, r.AllStarReserve, o.AllStarReserve) : Cp(b, r.RookieStarter, o.RookieStarter)
        Cp(b, r.RookieReserve, o.RookieReserve) : Cp(b, r.SophStarter, o.SophStarter)
        Cp(b, r.SophReserve, o.SophReserve) : Cp(b, r.ThreeContestant, o.ThreeContestant)
        Cp(b, r.DunkContestant, o.DunkContestant) : Cp(b, r.ThreeScore1, o.ThreeScore1)
        Cp(b, r.ThreeScore2, o.ThreeScore2) : Cp(b, r.DunkScore1, o.DunkScore1) : Cp(b, r.DunkScore2, o.DunkScore2)
        Cp(b, r.BoomYear, o.BoomYear) : Cp(b, r.BustYear, o.BustYear) : Cp(b, r.BreakdownAge, o.BreakdownAge)
        Cp(b, r.ContractYears, o.ContractYears) : Cp(b, r.ContractYearsLeft, o.ContractYearsLeft)
        Cp(b, r.ContractValue, o.ContractValue) : Cp(b, r.ContractPitch, o.ContractPitch)
        Cp(b, r.Exception, o.Exception) : Cp(b, r.BirdYears, o.BirdYears) : Cp(b, r.LastTeamID, o.LastTeamID)
        Cp(b, r.CanBeExtended, o.CanBeExtended) : Cp(b, r.RookieOptionAvailable, o.RookieOptionAvailable)
        Cp(b, r.RookieOptionTaken, o.RookieOptionTaken) : Cp(b, r.IsRFA, o.IsRFA)
        Cp(b, r.NinetyDayNoTrade, o.NinetyDayNoTrade) : Cp(b, r.SixtyDayNoTrade, o.SixtyDayNoTrade)
        Cp(b, r.ThirtyDayNoTrade, o.ThirtyDayNoTrade) : Cp(b, r.DaysLeftUntilTradeable, o.DaysLeftUntilTradeable)
        Cp(b, r.NotTradeable, o.NotTradeable) : Cp(b, r.TradeBlock, o.TradeBlock) : Cp(b, r.OwnedBy, o.OwnedBy)
        Cp(b, r.RightsHeld, o.RightsHeld) : Cp(b, r.OnTwoWay, o.OnTwoWay) : Cp(b, r.ServiceDays, o.ServiceDays)
        Cp(b, r.CurrentDemand, o.CurrentDemand) : Cp(b, r.MinimumAccepting, o.MinimumAccepting)
        Cp(b, r.YearsDemand, o.YearsDemand) : Cp(b, r.MinimumYears, o.MinimumYears)
        Cp(b, r.RaiseDemand, o.RaiseDemand) : Cp(b, r.MinimumRaise, o.MinimumRaise)
        Cp(b, r.ChancesLeft, o.ChancesLeft) : Cp(b, r.HighPoints, o.HighPoints)
        Cp(b, r.HighRebounds, o.HighRebounds) : Cp(b, r.HighAssists, o.HighAssists)
        Cp(b, r.HighBlocks, o.HighBlocks) : Cp(b, r.HighSteals, o.HighSteals) : Cp(b, r.CareerPoints, o.CareerPoints)
        Cp(b, r.CareerRebounds, o.CareerRebounds) : Cp(b, r.CareerAssists, o.CareerAssists)
        Cp(b, r.CareerBlocks, o.CareerBlocks) : Cp(b, r.CareerSteals, o.CareerSteals)
        Cp(b, r.HallOfFame, o.HallOfFame) : Cp(b, r.PlayerOfGame, o.PlayerOfGame)
        Cp(b, r.PlayerOfWeek, o.PlayerOfWeek) : Cp(b, r.PlayerOfMonth, o.PlayerOfMonth)
        Cp(b, r.RookieOfMonth, o.RookieOfMonth) : Cp(b, r.TitlesWon, o.TitlesWon)
        Cp(b, r.DoubleDoubles, o.DoubleDoubles) : Cp(b, r.TripleDoubles, o.TripleDoubles)
        Cp(b, r.WeekScore, o.WeekScore) : Cp(b, r.WeekG, o.WeekG) : Cp(b, r.MonthScore, o.MonthScore)
        Cp(b, r.MonthG, o.MonthG) : Cp(b, r.InNextDraft, o.InNextDraft) : Cp(b, r.TC_FT, o.TC_FT)
        Cp(b, r.TC_FGD, o.TC_FGD) : Cp(b, r.TC_FGI, o.TC_FGI) : Cp(b, r.TC_FGJ, o.TC_FGJ) : Cp(b, r.TC_3PT, o.TC_3PT)
        Cp(b, r.TC_Agility, o.TC_Agility) : Cp(b, r.TC_WeightTrain, o.TC_WeightTrain)
        Cp(b, r.TC_FreeTime, o.TC_FreeTime)
        If b Then r.FirstName = o.GetFirstName() Else o.SetFirstName(r.FirstName)
        If b Then r.LastName = o.GetLastName() Else o.SetLastName(r.LastName)
        If b Then r.Photo = o.GetPhoto() Else o.SetPhoto(r.Photo)
        If b Then r.UniqueID = o.GetUniqueID() Else o.SetUniqueID(r.UniqueID)
        If b Then r.DisplayHeight = o.GetDisplayHeight() Else o.SetDisplayHeight(r.DisplayHeight)
        If b Then r.College = o.GetCollege() Else o.SetCollege(r.College)
        ' Three values per preference and shot location, five per rating, eight contract years;
        ' each count must match the arrays in Player_Input.
        For i = 0 To 2
            If b Then r.Experience(i) = o.GetExperience(i) Else o.SetExperience(r.Experience(i), i)
            If b Then r.PrefPass(i) = o.GetPrefPass(i) Else o.SetPrefPass(r.PrefPass(i), i)
            If b Then r.PrefDriveKick(i) = o.GetPrefDriveKick(i) Else o.SetPrefDriveKick(r.PrefDriveKick(i), i)
            If b Then r.PrefDriveShot(i) = o.GetPrefDriveShot(i) Else o.SetPrefDriveShot(r.PrefDriveShot(i), i)
            If b Then r.PrefPullUp(i) = o.GetPrefPullUp(i) Else o.SetPrefPullUp(r.PrefPullUp(i), i)
            If b Then r.PrefCS(i) = o.GetPrefCS(i) Else o.SetPrefCS(r.PrefCS(i), i)
            If b Then r.PrefPostUp(i) = o.GetPrefPostUp(i) Else o.SetPrefPostUp(r.PrefPostUp(i), i)
            If b Then r.LocPaint(i) = o.GetLocPaint(i) Else o.SetLocPaint(r.LocPaint(i), i)
            If b Then r.LocMidrange(i) = o.GetLocMidrange(i) Else o.SetLocMidrange(r.LocMidrange(i), i)
            If b Then r.LocCorner(i) = o.GetLocCorner(i) Else o.SetLocCorner(r.LocCorner(i), i)
            If b Then r.LocATB(i) = o.GetLocATB(i) Else o.SetLocATB(r.LocATB(i), i)
        Next
        For i = 0 To 4
            If b Then r.ScoutedCredits(i) = o.GetScoutedCredits(i) Else o.SetScoutedCredits(r.ScoutedCredits(i), i)
            If b Then r.ScoutedPotential(i) = o.GetScoutedPotential(i) Else o.SetScoutedPotential(r.ScoutedPotential(i), i)
            If b Then r.Scoring(i) = o.GetScoring(i) Else o.SetScoring(r.Scoring(i), i)
            If b Then r.Passing(i) = o.GetPassing(i) Else o.SetPassing(r.Passing(i), i)
            If b Then r.Handling(i) = o.GetHandling(i) Else o.SetHandling(r.Handling(i), i)
            If b Then r.OReb(i) = o.GetOReb(i) Else o.SetOReb(r.OReb(i), i)
            If b Then r.DReb(i) = o.GetDReb(i) Else o.SetDReb(r.DReb(i), i)
            If b Then r.Block(i) = o.GetBlock(i) Else o.SetBlock(r.Block(i), i)
            If b Then r.Steal(i) = o.GetSteal(i) Else o.SetSteal(r.Steal(i), i)
            If b Then r.Defender(i) = o.GetDefender(i) Else o.SetDefender(r.Defender(i), i)
            If b Then r.Discipline(i) = o.GetDiscipline(i) Else o.SetDiscipline(r.Discipline(i), i)
            If b Then r.DrawFoul(i) = o.GetDrawFoul(i) Else o.SetDrawFoul(r.DrawFoul(i), i)
            If b Then r.BballIQ(i) = o.GetBballIQ(i) Else o.SetBballIQ(r.BballIQ(i), i)
            If b Then r.FG_RA(i) = o.GetFG_RA(i) Else o.SetFG_RA(r.FG_RA(i), i)
            If b Then r.FG_ITP(i) = o.GetFG_ITP(i) Else o.SetFG_ITP(r.FG_ITP(i), i)
            If b Then r.FG_MID(i) = o.GetFG_MID(i) Else o.SetFG_MID(r.FG_MID(i), i)
            If b Then r.FG_COR(i) = o.GetFG_COR(i) Else o.SetFG_COR(r.FG_COR(i), i)
            If b Then r.FG_ATB(i) = o.GetFG_ATB(i) Else o.SetFG_ATB(r.FG_ATB(i), i)
            If b Then r.FT(i) = o.GetFT(i) Else o.SetFT(r.FT(i), i)
        Next
        For i = 0 To 7
            If b Then r.ContractYear(i) = o.GetContractYear(i) Else o.SetContractYear(r.ContractYear(i), i)
            If b Then r.OptionType(i) = o.GetOptionType(i) Else o.SetOptionType(r.OptionType(i), i)
        Next
    End Sub

    ''' <summary>
    ''' IsHuman copied here decides, after a load, which staff members get a .coa database in
    ''' OpenLeagueFiles.
    ''' </summary>
    Private Sub XNonPlayer(ByVal o As clsNonPlayer, ByRef r As NonPlayer_Input, ByVal b As Boolean)
        Dim i As Integer
        Cp(b, r.NonPlayerID, o.NonPlayerID) : Cp(b, r.UniqueNPID, o.UniqueNPID) : Cp(b, r.TeamID, o.TeamID)
        Cp(b, r.Country, o.Country) : Cp(b, r.Destiny, o.Destiny) : Cp(b, r.CoachLevel, o.CoachLevel)
        Cp(b, r.IsGM, o.IsGM) : Cp(b, r.IsCoach, o.IsCoach) : Cp(b, r.CoachStyle, o.CoachStyle)
        Cp(b, r.Gender, o.Gender) : Cp(b, r.Age, o.Age) : Cp(b, r.GMExperience, o.GMExperience)
        Cp(b, r.GMWinSeasons, o.GMWinSeasons) : Cp(b, r.GMPlayoffs, o.GMPlayoffs) : Cp(b, r.GMTitles, o.GMTitles)
        Cp(b, r.ContractYears, o.ContractYears) : Cp(b, r.Attitude, o.Attitude) : Cp(b, r.FireRating, o.FireRating)
        Cp(b, r.IsHuman, o.IsHuman) : Cp(b, r.Personality, o.Personality) : Cp(b, r.Greed, o.Greed)
        Cp(b, r.Rotation, o.Rotation) : Cp(b, r.PlayerPref, o.PlayerPref) : Cp(b, r.FullCtD, o.FullCtD)
        Cp(b, r.ZoneD, o.ZoneD) : Cp(b, r.DefIntesity, o.DefIntesity) : Cp(b, r.CrashDefReb, o.CrashDefReb)
        Cp(b, r.CrashOffReb, o.CrashOffReb) : Cp(b, r.OffPace, o.OffPace)
        ' NPPassword is stored in the record just as the getter returns it.
        If b Then r.NPPassword = o.GetNPPassword() Else o.SetNPPassword(r.NPPassword)
        If b Then r.FirstName = o.GetFirstName() Else o.SetFirstName(r.FirstName)
        If b Then r.LastName = o.GetLastName() Else o.SetLastName(r.LastName)
        If b Then r.NonPlayerPhoto = o.GetNonPlayerPhoto() Else o.SetNonPlayerPhoto(r.NonPlayerPhoto)
        For i = 0 To 3
            If b Then r.Experience(i) = o.GetExperience(i) Else o.SetExperience(r.Experience(i), i)
            If b Then r.Wins(i) = o.GetWins(i) Else o.SetWins(r.Wins(i), i)
            If b Then r.Losses(i) = o.GetLosses(i) Else o.SetLosses(r.Losses(i), i)
            If b Then r.Playoffs(i) = o.GetPlayoffs(i) Else o.SetPlayoffs(r.Playoffs(i), i)
            If b Then r.Titles(i) = o.GetTitles(i) Else o.SetTitles(r.Titles(i), i)
        Next
        For i = 0 To 7
            If b Then r.ContractYear(i) = o.GetContractYear(i) Else o.SetContractYear(r.ContractYear(i), i)
        Next
        For i = 0 To 2
            If b Then r.EvalOff(i) = o.GetEvalOff(i) Else o.SetEvalOff(r.EvalOff(i), i)
            If b Then r.EvalDef(i) = o.GetEvalDef(i) Else o.SetEvalDef(r.EvalDef(i), i)
            If b Then r.EvalPot(i) = o.GetEvalPot(i) Else o.SetEvalPot(r.EvalPot(i), i)
            If b Then r.DevPlayer(i) = o.GetDevPlayer(i) Else o.SetDevPlayer(r.DevPlayer(i), i)
            If b Then r.Strategy(i) = o.GetStrategy(i) Else o.SetStrategy(r.Strategy(i), i)
        Next
        ' These five arrays have 137 entries, indexes 0 to 136, the same range used for the team
        ' and free-agent per-index arrays below.
        For i = 0 To 136
            If b Then r.CurrentDemand(i) = o.GetCurrentDemand(i) Else o.SetCurrentDemand(r.CurrentDemand(i), i)
            If b Then r.MinimumAccepting(i) = o.GetMinimumAccepting(i) Else o.SetMinimumAccepting(r.MinimumAccepting(i), i)
            If b Then r.YearsDemand(i) = o.GetYearsDemand(i) Else o.SetYearsDemand(r.YearsDemand(i), i)
            If b Then r.MinimumYears(i) = o.GetMinimumYears(i) Else o.SetMinimumYears(r.MinimumYears(i), i)
            If b Then r.ChancesLeft(i) = o.GetChancesLeft(i) Else o.SetChancesLeft(r.ChancesLeft(i), i)
        Next
    End Sub

    ''' <summary>
    ''' Team and summer team records both pass through this routine, so a field added here is saved
    ''' for both lists.
    ''' </summary>
    Private Sub XTeam(ByVal o As clsTeam, ByRef r As Team_Input, ByVal b As Boolean)
        Dim i, j As Integer
        Cp(b, r.TeamID, o.TeamID) : Cp(b, r.OrigID, o.OrigID) : Cp(b, r.AffilID, o.AffilID)
        Cp(b, r.Country, o.Country) : Cp(b, r.Overall, o.Overall) : Cp(b, r.GMID, o.GMID)
        Cp(b, r.DivisionID, o.DivisionID) : Cp(b, r.ConferenceID, o.ConferenceID) : Cp(b, r.Wins, o.Wins)
        Cp(b, r.Losses, o.Losses) : Cp(b, r.WinPct, o.WinPct) : Cp(b, r.HomeWins, o.HomeWins)
        Cp(b, r.HomeLosses, o.HomeLosses) : Cp(b, r.AwayWins, o.AwayWins) : Cp(b, r.AwayLosses, o.AwayLosses)
        Cp(b, r.ConfWins, o.ConfWins) : Cp(b, r.ConfLosses, o.ConfLosses) : Cp(b, r.DivWins, o.DivWins)
        Cp(b, r.DivLosses, o.DivLosses) : Cp(b, r.Capacity, o.Capacity) : Cp(b, r.YearBuilt, o.YearBuilt)
        Cp(b, r.ExecutiveSeats, o.ExecutiveSeats) : Cp(b, r.Cash, o.Cash) : Cp(b, r.CityID, o.CityID)
        Cp(b, r.TeamFansPct, o.TeamFansPct) : Cp(b, r.RankLast, o.RankLast) : Cp(b, r.RankCurrent, o.RankCurrent)
        Cp(b, r.TeamSalary, o.TeamSalary) : Cp(b, r.TotalCutSalary, o.TotalCutSalary)
        Cp(b, r.MLEAmount, o.MLEAmount) : Cp(b, r.CapStatus, o.CapStatus) : Cp(b, r.PitchesLeft, o.PitchesLeft)
        Cp(b, r.UsedLowException, o.UsedLowException) : Cp(b, r.UsedMidException, o.UsedMidException)
        Cp(b, r.OfferedLowException, o.OfferedLowException) : Cp(b, r.OfferedMidException, o.OfferedMidException)
        Cp(b, r.NumPlayers, o.NumPlayers) : Cp(b, r.NumInactive, o.NumInactive) : Cp(b, r.HumanOwned, o.HumanOwned)
        Cp(b, r.OwnerSpend, o.OwnerSpend) : Cp(b, r.OwnerWin, o.OwnerWin) : Cp(b, r.OwnerPatience, o.OwnerPatience)
        Cp(b, r.OwnerStar, o.OwnerStar) : Cp(b, r.YearsOwned, o.YearsOwned) : Cp(b, r.TrainingStaff, o.TrainingStaff)
        Cp(b, r.PlanSpend, o.PlanSpend) : Cp(b, r.PlanWin, o.PlanWin) : Cp(b, r.ManageDLRoster, o.ManageDLRoster)
        Cp(b, r.ManageDLLineup, o.ManageDLLineup) : Cp(b, r.EuroComp, o.EuroComp) : Cp(b, r.EuroGroup, o.EuroGroup)
        Cp(b, r.PlayoffSeed, o.PlayoffSeed) : Cp(b, r.PlayoffWins, o.PlayoffWins)
        Cp(b, r.PlayoffLosses, o.PlayoffLosses) : Cp(b, r.StillInPlayoffs, o.StillInPlayoffs)
        Cp(b, r.DraftRank, o.DraftRank) : Cp(b, r.GamesPlayed, o.GamesPlayed) : Cp(b, r.TotalAttend, o.TotalAttend)
        Cp(b, r.AvgAttend, o.AvgAttend) : Cp(b, r.TeamWins, o.TeamWins) : Cp(b, r.TeamLosses, o.TeamLosses)
        Cp(b, r.TeamChampionships, o.TeamChampionships) : Cp(b, r.TeamPlayoffs, o.TeamPlayoffs)
        Cp(b, r.UseCoachSetting, o.UseCoachSetting) : Cp(b, r.OffStrat, o.OffStrat)
        Cp(b, r.DefM2MStrat, o.DefM2MStrat) : Cp(b, r.PrimeColor, o.PrimeColor) : Cp(b, r.SecondColor, o.SecondColor)
        Cp(b, r.HomeNoColor, o.HomeNoColor) : Cp(b, r.AwayNoColor, o.AwayNoColor) : Cp(b, r.AltNoColor, o.AltNoColor)
        Cp(b, r.TC_Team_Scrimmage, o.TC_Team_Scrimmage) : Cp(b, r.TC_Team_Film, o.TC_Team_Film)
        Cp(b, r.TC_Team_Running, o.TC_Team_Running) : Cp(b, r.TC_Team_OffSet, o.TC_Team_OffSet)
        Cp(b, r.TC_Team_DefSet, o.TC_Team_DefSet) : Cp(b, r.TC_Team_Strategy, o.TC_Team_Strategy)
        If b Then r.CityName = o.GetCityName() Else o.SetCityName(r.CityName)
        If b Then r.TeamName = o.GetTeamName() Else o.SetTeamName(r.TeamName)
        If b Then r.TeamAbbrev = o.GetTeamAbbrev() Else o.SetTeamAbbrev(r.TeamAbbrev)
        If b Then r.Arena = o.GetArena() Else o.SetArena(r.Arena)
        If b Then r.OwnerName = o.GetOwnerName() Else o.SetOwnerName(r.OwnerName)
        ' Saving reads GetOwnerPhotoPath and loading calls SetOwnerPhoto, and both pair with the
        ' record's OwnerPhoto field; changing one side means checking the other still refers to
        ' the same value.
        If b Then r.OwnerPhoto = o.GetOwnerPhotoPath() Else o.SetOwnerPhoto(r.OwnerPhoto)
        If b Then r.LogoPath = o.GetLogoPath() Else o.SetLogoPath(r.LogoPath)
        If b Then r.CourtPath = o.GetCourtPath() Else o.SetCourtPath(r.CourtPath)
        If b Then r.HomeJerseyPath = o.GetHomeJerseyPath() Else o.SetHomeJerseyPath(r.HomeJerseyPath)
        If b Then r.AwayJerseyPath = o.GetAwayJerseyPath() Else o.SetAwayJerseyPath(r.AwayJerseyPath)
        If b Then r.AltJerseyPath = o.GetAltJerseyPath() Else o.SetAltJerseyPath(r.AltJerseyPath)
        If b Then r.RetiredJerseyPath = o.GetRetiredJerseyPath() Else o.SetRetiredJerseyPath(r.RetiredJerseyPath)
        If b Then r.JerseyFont = o.GetJerseyFont() Else o.SetJerseyFont(r.JerseyFont)
        For i = 0 To 4
            If b Then r.CoachID(i) = o.GetCoachID(i) Else o.SetCoachID(r.CoachID(i), i)
            If b Then r.CoachOffering(i) = o.GetCoachOffering(i) Else o.SetCoachOffering(r.CoachOffering(i), i)
            If b Then r.CoachOfferSalary(i) = o.GetCoachOfferSalary(i) Else o.SetCoachOfferSalary(r.CoachOfferSalary(i), i)
            If b Then r.CoachOfferYears(i) = o.GetCoachOfferYears(i) Else o.SetCoachOfferYears(r.CoachOfferYears(i), i)
        Next
        For i = 0 To 136
            If b Then r.vsTeamW(i) = o.GetvsTeamW(i) Else o.SetvsTeamW(r.vsTeamW(i), i)
            If b Then r.vsTeamL(i) = o.GetvsTeamL(i) Else o.SetvsTeamL(r.vsTeamL(i), i)
        Next
        For i = 0 To 7
            If b Then r.CutSalary(i) = o.GetCutSalary(i) Else o.SetCutSalary(r.CutSalary(i), i)
        Next
        For i = 0 To 50
            If b Then r.Targets(i) = o.GetTargets(i) Else o.SetTargets(r.Targets(i), i)
        Next
        For i = 0 To 6
            If b Then r.DraftPicks(i) = o.GetDraftPicks(i) Else o.SetDraftPicks(r.DraftPicks(i), i)
            If b Then r.OffPlays(i) = o.GetOffPlays(i) Else o.SetOffPlays(r.OffPlays(i), i)
        Next
        For i = 0 To 15
            If b Then r.DepthChart(i) = o.GetDepthChart(i) Else o.SetDepthChart(r.DepthChart(i), i)
        Next
        For i = 0 To 20
            If b Then r.CurrentPlayers(i) = o.GetCurrentPlayers(i) Else o.SetCurrentPlayers(r.CurrentPlayers(i), i)
            If b Then r.LastYearPlayers(i) = o.GetLastYearPlayers(i) Else o.SetLastYearPlayers(r.LastYearPlayers(i), i)
        Next
        ' Two 6 by 27 grids, so 162 entries each, copied cell by cell in both directions.
        For i = 0 To 5
            For j = 0 To 26
                If b Then r.SubMatrix(i, j) = o.GetSubMatrix(i, j) Else o.SetSubMatrix(r.SubMatrix(i, j), i, j)
                If b Then r.LockedMatrix(i, j) = o.GetLockedMatrix(i, j) Else o.SetLockedMatrix(r.LockedMatrix(i, j), i, j)
            Next
        Next
        For i = 0 To 5
            If b Then r.DefDepth(i) = o.GetDefDepth(i) Else o.SetDefDepth(r.DefDepth(i), i)
            If b Then r.DefAssign(i) = o.GetDefAssign(i) Else o.SetDefAssign(r.DefAssign(i), i)
            If b Then r.DefMatchup(i) = o.GetDefMatchup(i) Else o.SetDefMatchup(r.DefMatchup(i), i)
            If b Then r.TC_Pos_Hdl(i) = o.GetTC_Pos_Hdl(i) Else o.SetTC_Pos_Hdl(r.TC_Pos_Hdl(i), i)
            If b Then r.TC_Pos_Pass(i) = o.GetTC_Pos_Pass(i) Else o.SetTC_Pos_Pass(r.TC_Pos_Pass(i), i)
            If b Then r.TC_Pos_Reb(i) = o.GetTC_Pos_Reb(i) Else o.SetTC_Pos_Reb(r.TC_Pos_Reb(i), i)
            If b Then r.TC_Pos_Def(i) = o.GetTC_Pos_Def(i) Else o.SetTC_Pos_Def(r.TC_Pos_Def(i), i)
            If b Then r.TC_Pos_Off(i) = o.GetTC_Pos_Off(i) Else o.SetTC_Pos_Off(r.TC_Pos_Off(i), i)
        Next
        For i = 0 To 2
            If b Then r.TwoWayPlayers(i) = o.GetTwoWayPlayers(i) Else o.SetTwoWayPlayers(r.TwoWayPlayers(i), i)
        Next
        For i = 0 To 100
            If b Then r.RookieFollow(i) = o.GetRookieFollow(i) Else o.SetRookieFollow(r.RookieFollow(i), i)
        Next
        For i = 0 To 12
            If b Then r.ScoutRegion(i) = o.GetScoutRegion(i) Else o.SetScoutRegion(r.ScoutRegion(i), i)
        Next
    End Sub

    ''' <summary>
    ''' Rookies share many per-index loops with XPlayer but have no scouting, contract or option
    ''' arrays.
    ''' </summary>
    Private Sub XRookie(ByVal o As clsRookie, ByRef r As Rookie_Input, ByVal b As Boolean)
        Dim i As Integer
        Cp(b, r.RookieID, o.RookieID) : Cp(b, r.Country, o.Country) : Cp(b, r.Destiny, o.Destiny)
        Cp(b, r.Rank, o.Rank) : Cp(b, r.LastRank, o.LastRank) : Cp(b, r.DepthPG, o.DepthPG)
        Cp(b, r.DepthSG, o.DepthSG) : Cp(b, r.DepthSF, o.DepthSF) : Cp(b, r.DepthPF, o.DepthPF)
        Cp(b, r.DepthC, o.DepthC) : Cp(b, r.Position, o.Position) : Cp(b, r.Age, o.Age)
        Cp(b, r.Experience, o.Experience) : Cp(b, r.Height, o.Height) : Cp(b, r.Weight, o.Weight)
        Cp(b, r.Consistency, o.Consistency) : Cp(b, r.Greed, o.Greed) : Cp(b, r.Loyalty, o.Loyalty)
        Cp(b, r.PlayForWinner, o.PlayForWinner) : Cp(b, r.PlayingTime, o.PlayingTime)
        Cp(b, r.Personality, o.Personality) : Cp(b, r.Durability, o.Durability) : Cp(b, r.WorkEthic, o.WorkEthic)
        Cp(b, r.DunkRate, o.DunkRate) : Cp(b, r.RARate, o.RARate) : Cp(b, r.Credits, o.Credits) : Cp(b, r.PPG, o.PPG)
        Cp(b, r.RPG, o.RPG) : Cp(b, r.APG, o.APG) : Cp(b, r.SPG, o.SPG) : Cp(b, r.BPG, o.BPG) : Cp(b, r.TOPG, o.TOPG)
        Cp(b, r.MPG, o.MPG) : Cp(b, r.FGAPG, o.FGAPG) : Cp(b, r.FG3APG, o.FG3APG) : Cp(b, r.FGPercent, o.FGPercent)
        Cp(b, r.FG3Percent, o.FG3Percent) : Cp(b, r.FTPercent, o.FTPercent) : Cp(b, r.FPG, o.FPG)
        If b Then r.FirstName = o.GetFirstName() Else o.SetFirstName(r.FirstName)
        If b Then r.LastName = o.GetLastName() Else o.SetLastName(r.LastName)
        ' The photo is saved from GetEndPhoto and restored with SetPhoto.
        If b Then r.Photo = o.GetEndPhoto() Else o.SetPhoto(r.Photo)
        If b Then r.DisplayHeight = o.GetDisplayHeight() Else o.SetDisplayHeight(r.DisplayHeight)
        If b Then r.College = o.GetCollege() Else o.SetCollege(r.College)
        For i = 0 To 2
            If b Then r.PrefPass(i) = o.GetPrefPass(i) Else o.SetPrefPass(r.PrefPass(i), i)
            If b Then r.PrefDriveKick(i) = o.GetPrefDriveKick(i) Else o.SetPrefDriveKick(r.PrefDriveKick(i), i)
            If b Then r.PrefDriveShot(i) = o.GetPrefDriveShot(i) Else o.SetPrefDriveShot(r.PrefDriveShot(i), i)
            If b Then r.PrefPullUp(i) = o.GetPrefPullUp(i) Else o.SetPrefPullUp(r.PrefPullUp(i), i)
            If b Then r.PrefCS(i) = o.GetPrefCS(i) Else o.SetPrefCS(r.PrefCS(i), i)
            If b Then r.PrefPostUp(i) = o.GetPrefPostUp(i) Else o.SetPrefPostUp(r.PrefPostUp(i), i)
            If b Then r.LocPaint(i) = o.GetLocPaint(i) Else o.SetLocPaint(r.LocPaint(i), i)
            If b Then r.LocMidrange(i) = o.GetLocMidrange(i) Else o.SetLocMidrange(r.LocMidrange(i), i)
            If b Then r.LocCorner(i) = o.GetLocCorner(i) Else o.SetLocCorner(r.LocCorner(i), i)
            If b Then r.LocATB(i) = o.GetLocATB(i) Else o.SetLocATB(r.LocATB(i), i)
        Next
        For i = 0 To 4
            If b Then r.Scoring(i) = o.GetScoring(i) Else o.SetScoring(r.Scoring(i), i)
            If b Then r.Passing(i) = o.GetPassing(i) Else o.SetPassing(r.Passing(i), i)
            If b Then r.Handling(i) = o.GetHandling(i) Else o.SetHandling(r.Handling(i), i)
            If b Then r.OReb(i) = o.GetOReb(i) Else o.SetOReb(r.OReb(i), i)
            If b Then r.DReb(i) = o.GetDReb(i) Else o.SetDReb(r.DReb(i), i)
            If b Then r.Block(i) = o.GetBlock(i) Else o.SetBlock(r.Block(i), i)
            If b Then r.Steal(i) = o.GetSteal(i) Else o.SetSteal(r.Steal(i), i)
            If b Then r.Defender(i) = o.GetDefender(i) Else o.SetDefender(r.Defender(i), i)
            If b Then r.Discipline(i) = o.GetDiscipline(i) Else o.SetDiscipline(r.Discipline(i), i)
            If b Then r.DrawFoul(i) = o.GetDrawFoul(i) Else o.SetDrawFoul(r.DrawFoul(i), i)
            If b Then r.BballIQ(i) = o.GetBballIQ(i) Else o.SetBballIQ(r.BballIQ(i), i)
            If b Then r.FG_RA(i) = o.GetFG_RA(i) Else o.SetFG_RA(r.FG_RA(i), i)
            If b Then r.FG_ITP(i) = o.GetFG_ITP(i) Else o.SetFG_ITP(r.FG_ITP(i), i)
            If b Then r.FG_MID(i) = o.GetFG_MID(i) Else o.SetFG_MID(r.FG_MID(i), i)
            If b Then r.FG_COR(i) = o.GetFG_COR(i) Else o.SetFG_COR(r.FG_COR(i), i)
            If b Then r.FG_ATB(i) = o.GetFG_ATB(i) Else o.SetFG_ATB(r.FG_ATB(i), i)
            If b Then r.FT(i) = o.GetFT(i) Else o.SetFT(r.FT(i), i)
        Next
    End Sub

    ''' <summary>
    ''' Used for all three stat lists, so current, D-League and playoff lines share one layout.
    ''' </summary>
    Private Sub XStat(ByVal o As clsStat, ByRef r As Stat_Input, ByVal b As Boolean)
        Dim i As Integer
        Cp(b, r.SeasonID, o.SeasonID) : Cp(b, r.PlayerID, o.PlayerID) : Cp(b, r.G, o.G) : Cp(b, r.GS, o.GS)
        Cp(b, r.Minutes, o.Minutes) : Cp(b, r.MPG, o.MPG) : Cp(b, r.FGA, o.FGA) : Cp(b, r.FGM, o.FGM)
        Cp(b, r.FGPct, o.FGPct) : Cp(b, r.FTA, o.FTA) : Cp(b, r.FTM, o.FTM) : Cp(b, r.FTPct, o.FTPct)
        Cp(b, r.FG3PA, o.FG3PA) : Cp(b, r.FG3PM, o.FG3PM) : Cp(b, r.FG3PPct, o.FG3PPct) : Cp(b, r.Points, o.Points)
        Cp(b, r.PPG, o.PPG) : Cp(b, r.Assists, o.Assists) : Cp(b, r.APG, o.APG) : Cp(b, r.ORebs, o.ORebs)
        Cp(b, r.DRebs, o.DRebs) : Cp(b, r.ORPG, o.ORPG) : Cp(b, r.DRPG, o.DRPG) : Cp(b, r.RPG, o.RPG)
        Cp(b, r.Steals, o.Steals) : Cp(b, r.SPG, o.SPG) : Cp(b, r.Blocks, o.Blocks) : Cp(b, r.BPG, o.BPG)
        Cp(b, r.Turnovers, o.Turnovers) : Cp(b, r.TOPG, o.TOPG) : Cp(b, r.DQ, o.DQ)
        Cp(b, r.DoubleDoubles, o.DoubleDoubles) : Cp(b, r.TripleDoubles, o.TripleDoubles)
        Cp(b, r.Ejections, o.Ejections) : Cp(b, r.Fouls, o.Fouls) : Cp(b, r.Touches, o.Touches)
        Cp(b, r.OnFloor, o.OnFloor) : Cp(b, r.OffFloor, o.OffFloor) : Cp(b, r.DrivesFaced, o.DrivesFaced)
        Cp(b, r.DrivesStopped, o.DrivesStopped) : Cp(b, r.ShotsFaced, o.ShotsFaced)
        Cp(b, r.PointsAllowed, o.PointsAllowed) : Cp(b, r.TOForced, o.TOForced) : Cp(b, r.Charges, o.Charges)
        Cp(b, r.Techs, o.Techs)
        If b Then r.Team = o.GetTeam() Else o.SetTeam(r.Team)
        ' 17 shot-location entries, indexes 0 to 16, for both attempts and makes.
        For i = 0 To 16
            If b Then r.FGLocA(i) = o.GetFGLocA(i) Else o.SetFGLocA(r.FGLocA(i), i)
            If b Then r.FGLocM(i) = o.GetFGLocM(i) Else o.SetFGLocM(r.FGLocM(i), i)
        Next
    End Sub

    ''' <summary>
    ''' Each day's games are copied one record at a time; the day itself is not in this copy but is
    ''' given by the slot index the record is stored under.
    ''' </summary>
    Private Sub XSchedule(ByVal o As clsSchedule, ByRef r As Schedule_Input, ByVal b As Boolean)
        Dim i As Integer
        Cp(b, r.GameDate, o.GameDate) : Cp(b, r.Home, o.Home) : Cp(b, r.GameNo, o.GameNo)
        Cp(b, r.Visitor, o.Visitor) : Cp(b, r.HomeScore, o.HomeScore) : Cp(b, r.VisitorScore, o.VisitorScore)
        Cp(b, r.Attendance, o.Attendance) : Cp(b, r.POTG, o.POTG) : Cp(b, r.Promotion, o.Promotion)
        Cp(b, r.PlayWatch, o.PlayWatch) : Cp(b, r.HomeHighPointsPlayer, o.HomeHighPointsPlayer)
        Cp(b, r.HomeHighPoints, o.HomeHighPoints) : Cp(b, r.HomeHighAssistsPlayer, o.HomeHighAssistsPlayer)
        Cp(b, r.HomeHighAssists, o.HomeHighAssists) : Cp(b, r.HomeHighReboundsPlayer, o.HomeHighReboundsPlayer)
        Cp(b, r.HomeHighRebounds, o.HomeHighRebounds) : Cp(b, r.VisitorHighPointsPlayer, o.VisitorHighPointsPlayer)
        Cp(b, r.VisitorHighPoints, o.VisitorHighPoints)
        Cp(b, r.VisitorHighAssistsPlayer, o.VisitorHighAssistsPlayer)
        Cp(b, r.VisitorHighAssists, o.VisitorHighAssists)
        Cp(b, r.VisitorHighReboundsPlayer, o.VisitorHighReboundsPlayer)
        Cp(b, r.VisitorHighRebounds, o.VisitorHighRebounds) : Cp(b, r.HomeQ1, o.HomeQ1) : Cp(b, r.HomeQ2, o.HomeQ2)
        Cp(b, r.HomeQ3, o.HomeQ3) : Cp(b, r.HomeQ4, o.HomeQ4) : Cp(b, r.HomeQOT, o.HomeQOT)
        Cp(b, r.VisitorQ1, o.VisitorQ1) : Cp(b, r.VisitorQ2, o.VisitorQ2) : Cp(b, r.VisitorQ3, o.VisitorQ3)
        Cp(b, r.VisitorQ4, o.VisitorQ4) : Cp(b, r.VisitorQOT, o.VisitorQOT) : Cp(b, r.LeadChanges, o.LeadChanges)
        Cp(b, r.Ties, o.Ties) : Cp(b, r.HomePointsInPaint, o.HomePointsInPaint)
        Cp(b, r.HomeSecondChancePoints, o.HomeSecondChancePoints)
        Cp(b, r.HomeFastBreakPoints, o.HomeFastBreakPoints) : Cp(b, r.HomeBiggestLead, o.HomeBiggestLead)
        Cp(b, r.VisitorPointsInPaint, o.VisitorPointsInPaint)
        Cp(b, r.VisitorSecondChancePoints, o.VisitorSecondChancePoints)
        Cp(b, r.VisitorFastBreakPoints, o.VisitorFastBreakPoints) : Cp(b, r.VisitorBiggestLead, o.VisitorBiggestLead)
        ' 21 entries, indexes 0 to 20, per side.
        For i = 0 To 20
            If b Then r.HomeInc(i) = o.GetHomeInc(i) Else o.SetHomeInc(r.HomeInc(i), i)
            If b Then r.VisitorInc(i) = o.GetVisitorInc(i) Else o.SetVisitorInc(r.VisitorInc(i), i)
        Next
    End Sub

    ''' <summary>
    ''' A team-stat record is large: 6 × 501 lineup cells plus 23 × 501 stat cells, 14,529 values,
    ''' all copied cell by cell.
    ''' </summary>
    Private Sub XTeamStat(ByVal o As clsTeamStat, ByRef r As TeamStat_Input, ByVal b As Boolean)
        Dim i, j As Integer
        Cp(b, r.TeamID, o.TeamID) : Cp(b, r.TeamG, o.TeamG) : Cp(b, r.TeamFGA, o.TeamFGA)
        Cp(b, r.TeamFGM, o.TeamFGM) : Cp(b, r.TeamFTA, o.TeamFTA) : Cp(b, r.TeamFTM, o.TeamFTM)
        Cp(b, r.TeamFG3PA, o.TeamFG3PA) : Cp(b, r.TeamFG3PM, o.TeamFG3PM) : Cp(b, r.TeamPoints, o.TeamPoints)
        Cp(b, r.TeamAssists, o.TeamAssists) : Cp(b, r.TeamOffRebounds, o.TeamOffRebounds)
        Cp(b, r.TeamDefRebounds, o.TeamDefRebounds) : Cp(b, r.TeamSteals, o.TeamSteals)
        Cp(b, r.TeamBlocks, o.TeamBlocks) : Cp(b, r.TeamTurnovers, o.TeamTurnovers)
        Cp(b, r.OpponentFGA, o.OpponentFGA) : Cp(b, r.OpponentFGM, o.OpponentFGM)
        Cp(b, r.OpponentFTA, o.OpponentFTA) : Cp(b, r.OpponentFTM, o.OpponentFTM)
        Cp(b, r.OpponentFG3PA, o.OpponentFG3PA) : Cp(b, r.OpponentFG3PM, o.OpponentFG3PM)
        Cp(b, r.OpponentPoints, o.OpponentPoints) : Cp(b, r.OpponentAssists, o.OpponentAssists)
        Cp(b, r.OpponentOffRebounds, o.OpponentOffRebounds) : Cp(b, r.OpponentDefRebounds, o.OpponentDefRebounds)
        Cp(b, r.OpponentSteals, o.OpponentSteals) : Cp(b, r.OpponentBlocks, o.OpponentBlocks)
        Cp(b, r.OpponentTurnovers, o.OpponentTurnovers)
        For i = 0 To 5
            For j = 0 To 500
                If b Then r.LineupCombo(i, j) = o.GetLineupCombo(i, j) Else o.SetLineupCombo(r.LineupCombo(i, j), i, j)
            Next
        Next
        For i = 0 To 22
            For j = 0 To 500
                If b Then r.LineupStat(i, j) = o.GetLineupStat(i, j) Else o.SetLineupStat(r.LineupStat(i, j), i, j)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The offer grid is 137 × 8, 1,096 cells, filled for both salary and option offers; the
    ''' per-index block below covers the same 137 indexes.
    ''' </summary>
    Private Sub XFA(ByVal o As clsFA, ByRef r As FA_Input, ByVal b As Boolean)
        Dim i, j As Integer
        Cp(b, r.PlayerID, o.PlayerID) : Cp(b, r.BestOffer, o.BestOffer) : Cp(b, r.SalaryDemand, o.SalaryDemand)
        Cp(b, r.YearsDemand, o.YearsDemand) : Cp(b, r.RFADaysLeft, o.RFADaysLeft)
        Cp(b, r.DaysAvailable, o.DaysAvailable)
        For i = 0 To 136
            For j = 0 To 7
                If b Then r.SalaryOffer(i, j) = o.GetSalaryOffer(i, j) Else o.SetSalaryOffer(r.SalaryOffer(i, j), i, j)
                If b Then r.OptionOffer(i, j) = o.GetOptionOffer(i, j) Else o.SetOptionOffer(r.OptionOffer(i, j), i, j)
            Next
        Next
        For i = 0 To 136
            If b Then r.TotalSalary(i) = o.GetTotalSalary(i) Else o.SetTotalSalary(r.TotalSalary(i), i)
            If b Then r.AvgSalary(i) = o.GetAvgSalary(i) Else o.SetAvgSalary(r.AvgSalary(i), i)
            If b Then r.SalaryYears(i) = o.GetSalaryYears(i) Else o.SetSalaryYears(r.SalaryYears(i), i)
            If b Then r.WillPlayFor(i) = o.GetWillPlayFor(i) Else o.SetWillPlayFor(r.WillPlayFor(i), i)
            If b Then r.Exception(i) = o.GetException(i) Else o.SetException(r.Exception(i), i)
            If b Then r.HadMeeting(i) = o.GetHadMeeting(i) Else o.SetHadMeeting(r.HadMeeting(i), i)
            If b Then r.PitchMade(i) = o.GetPitchMade(i) Else o.SetPitchMade(r.PitchMade(i), i)
        Next
    End Sub

    ''' <summary>
    ''' Only GameID goes through a getter/setter; every other game-line field is a plain Cp copy.
    ''' </summary>
    Private Sub XGameStat(ByVal o As clsGameStat, ByRef r As GameStat_Input, ByVal b As Boolean)
        Cp(b, r.GameDate, o.GameDate) : Cp(b, r.PlayerID, o.PlayerID) : Cp(b, r.TeamID, o.TeamID)
        Cp(b, r.OpponentID, o.OpponentID) : Cp(b, r.HomeID, o.HomeID) : Cp(b, r.VisitorID, o.VisitorID)
        Cp(b, r.Minutes, o.Minutes) : Cp(b, r.FGA, o.FGA) : Cp(b, r.FGM, o.FGM) : Cp(b, r.FTA, o.FTA)
        Cp(b, r.FTM, o.FTM) : Cp(b, r.FG3PA, o.FG3PA) : Cp(b, r.FG3PM, o.FG3PM) : Cp(b, r.Points, o.Points)
        Cp(b, r.Assists, o.Assists) : Cp(b, r.ORebs, o.ORebs) : Cp(b, r.DRebs, o.DRebs) : Cp(b, r.Steals, o.Steals)
        Cp(b, r.Blocks, o.Blocks) : Cp(b, r.Turnovers, o.Turnovers) : Cp(b, r.Fouls, o.Fouls)
        Cp(b, r.PlusMinus, o.PlusMinus) : Cp(b, r.Position, o.Position) : Cp(b, r.Starter, o.Starter)
        Cp(b, r.Rookie, o.Rookie) : Cp(b, r.StartingPosition, o.StartingPosition)
        If b Then r.GameID = o.GetGameID() Else o.SetGameID(r.GameID)
    End Sub

    ''' <summary>
    ''' No indexed fields, so StoreBinary and LoadGameBinary skip Initialize for this record.
    ''' </summary>
    Private Sub XInjury(ByVal o As clsInjury, ByRef r As Injury_Input, ByVal b As Boolean)
        Cp(b, r.InjuryID, o.InjuryID) : Cp(b, r.InjuryCode, o.InjuryCode) : Cp(b, r.EffShooting, o.EffShooting)
        If b Then r.InjuryName = o.GetInjuryName() Else o.SetInjuryName(r.InjuryName)
    End Sub

    ''' <summary>
    ''' Used for both colleges and countries; the list a record belongs to is decided by its
    ''' position in the file, not by any field here.
    ''' </summary>
    Private Sub XCollege(ByVal o As clsCollege, ByRef r As College_Input, ByVal b As Boolean)
        Cp(b, r.NumDrafted, o.NumDrafted) : Cp(b, r.HighestDrafted, o.HighestDrafted)
        Cp(b, r.NumFirstPicks, o.NumFirstPicks) : Cp(b, r.NumTopFivePicks, o.NumTopFivePicks)
        Cp(b, r.Prestige, o.Prestige)
        If b Then r.CollegeName = o.GetCollegeName() Else o.SetCollegeName(r.CollegeName)
        If b Then r.CollegeLogo = o.GetCollegeLogo() Else o.SetCollegeLogo(r.CollegeLogo)
    End Sub

    ''' <summary>
    ''' The player and team names are stored as text with the award, beside the PlayerID.
    ''' </summary>
    Private Sub XAward(ByVal o As clsAward, ByRef r As Award_Input, ByVal b As Boolean)
        Cp(b, r.PlayerID, o.PlayerID) : Cp(b, r.Season, o.Season) : Cp(b, r.Month, o.Month) : Cp(b, r.Week, o.Week)
        If b Then r.PlayerName = o.GetPlayerName() Else o.SetPlayerName(r.PlayerName)
        If b Then r.TeamName = o.GetTeamName() Else o.SetTeamName(r.TeamName)
        If b Then r.Award = o.GetAward() Else o.SetAward(r.Award)
    End Sub

    ''' <summary>
    ''' A transaction is its season, game date, team and action text.
    ''' </summary>
    Private Sub XTransaction(ByVal o As clsTransaction, ByRef r As Transaction_Input, ByVal b As Boolean)
        Cp(b, r.Season, o.Season) : Cp(b, r.GameDate, o.GameDate) : Cp(b, r.TeamID, o.TeamID)
        If b Then r.Action = o.GetAction() Else o.SetAction(r.Action)
    End Sub

    ''' <summary>
    ''' All fields are plain Cp copies; there are no strings or arrays to route through getters.
    ''' </summary>
    Private Sub XSuggestion(ByVal o As clsSuggestion, ByRef r As Suggestion_Input, ByVal b As Boolean)
        Cp(b, r.SuggestionID, o.SuggestionID) : Cp(b, r.TeamID, o.TeamID) : Cp(b, r.SuggestedBy, o.SuggestedBy)
        Cp(b, r.SuggestedTo, o.SuggestedTo) : Cp(b, r.Player, o.Player) : Cp(b, r.Length, o.Length)
        Cp(b, r.TimeExpired, o.TimeExpired)
    End Sub
End Module

Partial Module ModGlobals
    ' Set by Save As (inc_saveas.doSave): IsSaved once the league is written, InProcessSaving while
    ' it is being written.
    Public IsSaved As Boolean
    ''' <summary>
    ''' This flag is true only while the save is being written, so other code can tell that a write
    ''' is in progress.
    ''' </summary>
    Public InProcessSaving As Boolean
End Module
