Option Strict Off
Option Explicit On

''' <summary>
''' The file exchange of a multiplayer league over the FTP server of the league's FTP settings
''' (site, user, password, path); a site of "none" means the files travel by hand. The game files
''' (the league's .pbb, career.pbb and every human's First_Last.coa) lie in the path itself, the
''' owners' exchange files in its MP folder: &lt;TeamID&gt;.mpb (the team's settings and its
''' owner's staff record) and &lt;TeamID&gt;.mps (the owner's player instructions). Locally these
''' lie in the save's MP folder.
''' </summary>
Module modMultiplayer

    ''' <summary>
    ''' Uploads app/disk/saves/sLocal as sRemote; iType 1 is the league file, 2 career.pbb, 3 an
    ''' owner's .coa.
    ''' </summary>
    Public Sub UploadGameFiles(ByVal sLocal As String, ByVal sRemote As String, ByVal iType As Integer)
        If League.GetFTPSite = "none" Then Exit Sub
        FtpPut(SavesFolder() & sLocal, sRemote, False)
    End Sub

    ''' <summary>
    ''' Fetches the game files of one kind (iType as in UploadGameFiles) into the save. A file the
    ''' server does not hold is skipped.
    ''' </summary>
    Public Sub DownloadGameFiles(ByVal iType As Integer)
        If League.GetFTPSite = "none" Then Exit Sub
        If iType = 1 Then
            FtpGet(League.GetSaveName(0) & ".pbb", SavesFolder() & League.GetSaveName(0) & ".pbb")
        ElseIf iType = 2 Then
            FtpGet("career.pbb", SavesFolder() & League.GetSaveName(0) & "/career.pbb")
        Else
            For i As Integer = 1 To NonPlayerList.Count
                With NonPlayerList.Item(i)
                    If .IsHuman Then FtpGet(.GetFirstName & "_" & .GetLastName & ".coa", SavesFolder() & League.GetSaveName(0) & "/" & .GetFirstName & "_" & .GetLastName & ".coa")
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' Takes every owner exchange file off the server into the save's MP folder, for the import.
    ''' </summary>
    Public Sub DownloadFiles()
        Dim sNames As New List(Of String)
        If League.GetFTPSite = "none" Then Exit Sub
        Try
            Using oResp As Net.WebResponse = FtpRequest(FtpUri("MP/"), Net.WebRequestMethods.Ftp.ListDirectory).GetResponse(), oReader As New IO.StreamReader(oResp.GetResponseStream())
                Do While oReader.Peek() >= 0
                    sNames.Add(IO.Path.GetFileName(oReader.ReadLine().Trim()))
                Loop
            End Using
        Catch ex As Net.WebException When IsMissing(ex)
            Exit Sub
        End Try
        For Each sName As String In sNames
            If sName <> "" Then
                FtpGet("MP/" & sName, MPFolder() & sName)
                FtpRequest(FtpUri("MP/" & sName), Net.WebRequestMethods.Ftp.DeleteFile).GetResponse().Close()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the logged-in owner's team settings and staff record (the save's own records) to
    ''' MP/&lt;TeamID&gt;.mpb and sends them, with his instructions, to the server.
    ''' </summary>
    Public Sub CreateMPBinary()
        Dim iTeam As Integer = NonPlayerList.Item(UserLoaded).TeamID
        Dim rT As New Team_Input, rNP As New NonPlayer_Input
        Dim n As Integer = FreeFile()
        Dim sFile As String = MPFolder() & iTeam & ".mpb"
        rT.Initialize() : rNP.Initialize()
        XMPRecords(TeamList.Item(iTeam), rT, NonPlayerList.Item(UserLoaded), rNP, True)
        If IO.File.Exists(sFile) Then Kill(sFile)
        FileOpen(n, sFile, OpenMode.Binary, OpenAccess.Write)
        FilePut(n, rT)
        FilePut(n, rNP)
        ' The depth page's player settings follow: positions played, substitution pattern, inactive.
        For i As Integer = 1 To rT.NumPlayers
            With PlayerList.Item(rT.CurrentPlayers(i))
                FilePut(n, .PlayerID) : FilePut(n, .DepthPG) : FilePut(n, .DepthSG) : FilePut(n, .DepthSF)
                FilePut(n, .DepthPF) : FilePut(n, .DepthC) : FilePut(n, .SubOut) : FilePut(n, .Inactive)
            End With
        Next
        FileClose(n)
        If League.GetFTPSite = "none" Then Exit Sub
        FtpPut(sFile, "MP/" & iTeam & ".mpb", False)
        ' Instructions are appended on the server, so none is lost before the commissioner takes them.
        If IO.File.Exists(MPFolder() & iTeam & ".mps") Then
            FtpPut(MPFolder() & iTeam & ".mps", "MP/" & iTeam & ".mps", True)
            Kill(MPFolder() & iTeam & ".mps")
        End If
    End Sub

    ''' <summary>
    ''' Takes over what the owner of iTeam set (depth chart, substitutions, defence, plays,
    ''' strategy, scouting, training camp, his players' positions and his coaching preferences) and
    ''' removes the file.
    ''' </summary>
    Public Sub ReadMPBinary(ByVal iTeam As Integer)
        Dim sFile As String = MPFolder() & iTeam & ".mpb"
        Dim rT As New Team_Input, rNP As New NonPlayer_Input, rCur As New Team_Input, rCurNP As New NonPlayer_Input
        Dim n, iPlayer, iSubOut As Integer
        Dim bPG, bSG, bSF, bPF, bC, bInactive As Boolean
        If Not IO.File.Exists(sFile) Then Exit Sub
        rT.Initialize() : rNP.Initialize() : rCur.Initialize() : rCurNP.Initialize()
        n = FreeFile()
        FileOpen(n, sFile, OpenMode.Binary, OpenAccess.Read)
        FileGet(n, rT)
        FileGet(n, rNP)
        For i As Integer = 1 To rT.NumPlayers
            FileGet(n, iPlayer) : FileGet(n, bPG) : FileGet(n, bSG) : FileGet(n, bSF) : FileGet(n, bPF) : FileGet(n, bC) : FileGet(n, iSubOut) : FileGet(n, bInactive)
            If rT.TeamID = iTeam And PlayerList.Item(iPlayer).TeamID = iTeam Then
                With PlayerList.Item(iPlayer)
                    .DepthPG = bPG : .DepthSG = bSG : .DepthSF = bSF : .DepthPF = bPF : .DepthC = bC : .SubOut = iSubOut : .Inactive = bInactive
                End With
            End If
        Next
        FileClose(n)
        If rT.TeamID = iTeam And rNP.NonPlayerID > 0 And rNP.NonPlayerID <= NonPlayerList.Count Then
            XMPRecords(TeamList.Item(iTeam), rCur, NonPlayerList.Item(rNP.NonPlayerID), rCurNP, True)
            rCur.DepthChart = rT.DepthChart : rCur.SubMatrix = rT.SubMatrix : rCur.LockedMatrix = rT.LockedMatrix
            rCur.DefDepth = rT.DefDepth : rCur.DefAssign = rT.DefAssign : rCur.DefMatchup = rT.DefMatchup
            rCur.OffPlays = rT.OffPlays : rCur.OffStrat = rT.OffStrat : rCur.DefM2MStrat = rT.DefM2MStrat
            rCur.UseCoachSetting = rT.UseCoachSetting : rCur.ManageDLRoster = rT.ManageDLRoster : rCur.ManageDLLineup = rT.ManageDLLineup
            rCur.ScoutRegion = rT.ScoutRegion : rCur.RookieFollow = rT.RookieFollow : rCur.Targets = rT.Targets
            rCur.TC_Pos_Hdl = rT.TC_Pos_Hdl : rCur.TC_Pos_Pass = rT.TC_Pos_Pass : rCur.TC_Pos_Reb = rT.TC_Pos_Reb
            rCur.TC_Pos_Def = rT.TC_Pos_Def : rCur.TC_Pos_Off = rT.TC_Pos_Off : rCur.TC_Team_Scrimmage = rT.TC_Team_Scrimmage
            rCur.TC_Team_Film = rT.TC_Team_Film : rCur.TC_Team_Running = rT.TC_Team_Running : rCur.TC_Team_OffSet = rT.TC_Team_OffSet
            rCur.TC_Team_DefSet = rT.TC_Team_DefSet : rCur.TC_Team_Strategy = rT.TC_Team_Strategy
            rCurNP.Rotation = rNP.Rotation : rCurNP.PlayerPref = rNP.PlayerPref : rCurNP.OffPace = rNP.OffPace
            rCurNP.FullCtD = rNP.FullCtD : rCurNP.ZoneD = rNP.ZoneD : rCurNP.DefIntesity = rNP.DefIntesity
            rCurNP.CrashDefReb = rNP.CrashDefReb : rCurNP.CrashOffReb = rNP.CrashOffReb
            XMPRecords(TeamList.Item(iTeam), rCur, NonPlayerList.Item(rNP.NonPlayerID), rCurNP, False)
        End If
        Kill(sFile)
    End Sub

    ''' <summary>
    ''' Appends one player instruction of an owner to MP/&lt;TeamID&gt;.mps, to be applied by the
    ''' commissioner's import as strategy applies it in a single-player league.
    ''' </summary>
    Public Sub CreateMPSuggestion(ByVal iLength As Integer, ByVal iPlayer As Integer, ByVal iSuggestedBy As Integer, ByVal iSuggestedTo As Integer, ByVal iSuggestionID As Integer, ByVal iTeam As Integer, ByVal iTimeExpired As Integer, ByVal nExpense As Integer, ByVal nFocus As Integer)
        Dim r As New Suggestion_Input
        Dim n As Integer = FreeFile()
        r.Length = iLength : r.Player = iPlayer : r.SuggestedBy = iSuggestedBy : r.SuggestedTo = iSuggestedTo
        r.SuggestionID = iSuggestionID : r.TeamID = iTeam : r.TimeExpired = iTimeExpired
        FileOpen(n, MPFolder() & iTeam & ".mps", OpenMode.Binary, OpenAccess.ReadWrite)
        FilePut(n, r, LOF(n) + 1)
        FilePut(n, nExpense)
        FilePut(n, nFocus)
        FileClose(n)
    End Sub

    ''' <summary>
    ''' Adds the owner's instructions for iTeam to the league, with strategy's rules: one running
    ''' instruction per player and focus, the preference shift of up to 5 points from the expense
    ''' to the focus, and the attitude cost of a long one. Removes the file.
    ''' </summary>
    Public Sub ReadMPSuggestionBinary(ByVal iTeam As Integer)
        Dim sFile As String = MPFolder() & iTeam & ".mps"
        Dim r As Suggestion_Input
        Dim oSug As clsSuggestion
        Dim oPlayer As clsPlayer
        Dim n, nExpense, nFocus, nShift, i As Integer
        Dim bRunning As Boolean
        If Not IO.File.Exists(sFile) Then Exit Sub
        n = FreeFile()
        FileOpen(n, sFile, OpenMode.Binary, OpenAccess.Read)
        Do While Loc(n) < LOF(n)
            FileGet(n, r)
            FileGet(n, nExpense)
            FileGet(n, nFocus)
            bRunning = False
            For i = 1 To SuggestionList.Count
                If SuggestionList(i).Player = r.Player And SuggestionList(i).Length > SuggestionList(i).TimeExpired And Int(SuggestionList(i).SuggestionID / 10) = nFocus Then bRunning = True
            Next
            If Not bRunning Then
                oSug = New clsSuggestion
                oSug.Length = r.Length : oSug.Player = r.Player : oSug.SuggestedBy = r.SuggestedBy : oSug.SuggestedTo = r.SuggestedTo
                oSug.SuggestionID = r.SuggestionID : oSug.TeamID = r.TeamID : oSug.TimeExpired = r.TimeExpired
                SuggestionList.Add(oSug)
                oPlayer = PlayerList.Item(r.Player)
                nShift = 5
                If nExpense >= 1 And nExpense <= 5 AndAlso GetPref(oPlayer, nExpense) < 5 Then nShift = GetPref(oPlayer, nExpense)
                AddPref(oPlayer, nFocus, nShift)
                AddPref(oPlayer, nExpense, -nShift)
                If r.Length \ 7 > 1 AndAlso RandomRange(1, 90) > oPlayer.Personality Then oPlayer.AttitudeC = oPlayer.AttitudeC - (r.Length \ 7 - 1)
            End If
        Loop
        FileClose(n)
        Kill(sFile)
    End Sub

    ' Shot types of the instructions: 1 post-up, 2 catch and shoot, 3 pull-up, 4 drive and shoot, 5 drive and kick.
    Private Function GetPref(ByVal oPlayer As clsPlayer, ByVal iType As Integer) As Integer
        Select Case iType
            Case 1 : Return oPlayer.GetPrefPostUp(2)
            Case 2 : Return oPlayer.GetPrefCS(2)
            Case 3 : Return oPlayer.GetPrefPullUp(2)
            Case 4 : Return oPlayer.GetPrefDriveShot(2)
            Case 5 : Return oPlayer.GetPrefDriveKick(2)
        End Select
        Return 0
    End Function

    Private Sub AddPref(ByVal oPlayer As clsPlayer, ByVal iType As Integer, ByVal iAdd As Integer)
        Select Case iType
            Case 1 : oPlayer.SetPrefPostUp(oPlayer.GetPrefPostUp(2) + iAdd, 2)
            Case 2 : oPlayer.SetPrefCS(oPlayer.GetPrefCS(2) + iAdd, 2)
            Case 3 : oPlayer.SetPrefPullUp(oPlayer.GetPrefPullUp(2) + iAdd, 2)
            Case 4 : oPlayer.SetPrefDriveShot(oPlayer.GetPrefDriveShot(2) + iAdd, 2)
            Case 5 : oPlayer.SetPrefDriveKick(oPlayer.GetPrefDriveKick(2) + iAdd, 2)
        End Select
    End Sub

    Private Function SavesFolder() As String
        Return My.Application.Info.DirectoryPath & "/app/disk/saves/"
    End Function

    Private Function MPFolder() As String
        Dim sFolder As String = SavesFolder() & League.GetSaveName(0) & "/MP/"
        If Not IO.Directory.Exists(sFolder) Then IO.Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    Private Function FtpBase() As String
        Dim sSite As String = League.GetFTPSite.Trim().TrimEnd("/"c)
        If Not sSite.ToLower().StartsWith("ftp://") Then sSite = "ftp://" & sSite
        Return sSite & "/"
    End Function

    ''' <summary>
    ''' ftp://site/path/sName; the site may carry a port (host:2121) and may start with ftp://.
    ''' </summary>
    Private Function FtpUri(ByVal sName As String) As String
        Dim sPath As String = League.GetFTPPath.Trim().Trim("/"c)
        Return FtpBase() & If(sPath = "", "", sPath & "/") & sName
    End Function

    Private Function FtpRequest(ByVal sUri As String, ByVal sMethod As String) As Net.FtpWebRequest
        Dim oReq As Net.FtpWebRequest = CType(Net.WebRequest.Create(sUri), Net.FtpWebRequest)
        oReq.Method = sMethod
        oReq.Credentials = New Net.NetworkCredential(League.GetFTPUser, League.GetFTPPassword)
        oReq.UseBinary = True
        oReq.KeepAlive = False
        Return oReq
    End Function

    Private Function IsMissing(ByVal ex As Net.WebException) As Boolean
        Return TypeOf ex.Response Is Net.FtpWebResponse AndAlso CType(ex.Response, Net.FtpWebResponse).StatusCode = Net.FtpStatusCode.ActionNotTakenFileUnavailable
    End Function

    ''' <summary>
    ''' Sends a local file, making the remote folders it needs; bAppend adds to the remote file.
    ''' </summary>
    Private Sub FtpPut(ByVal sLocal As String, ByVal sName As String, ByVal bAppend As Boolean)
        Dim bData() As Byte = IO.File.ReadAllBytes(sLocal)
        Dim sParts() As String = FtpUri(sName).Substring(FtpBase().Length).Split("/"c)
        Dim sDir As String = FtpBase()
        Dim oReq As Net.FtpWebRequest
        For i As Integer = 0 To sParts.Length - 2
            sDir = sDir & sParts(i) & "/"
            Try
                FtpRequest(sDir, Net.WebRequestMethods.Ftp.MakeDirectory).GetResponse().Close()
            Catch ex As Net.WebException
                ' The folder is there already.
            End Try
        Next
        oReq = FtpRequest(FtpUri(sName), If(bAppend, Net.WebRequestMethods.Ftp.AppendFile, Net.WebRequestMethods.Ftp.UploadFile))
        oReq.ContentLength = bData.Length
        Using oStream As IO.Stream = oReq.GetRequestStream()
            oStream.Write(bData, 0, bData.Length)
        End Using
        oReq.GetResponse().Close()
    End Sub

    ''' <summary>
    ''' Fetches a remote file into sLocal; a file the server does not hold leaves sLocal as it is.
    ''' </summary>
    Private Sub FtpGet(ByVal sName As String, ByVal sLocal As String)
        Dim oData As New IO.MemoryStream
        Try
            Using oResp As Net.WebResponse = FtpRequest(FtpUri(sName), Net.WebRequestMethods.Ftp.DownloadFile).GetResponse(), oStream As IO.Stream = oResp.GetResponseStream()
                oStream.CopyTo(oData)
            End Using
        Catch ex As Net.WebException When IsMissing(ex)
            Exit Sub
        End Try
        IO.File.WriteAllBytes(sLocal, oData.ToArray())
    End Sub

End Module

Partial Module modBinary

    ''' <summary>
    ''' The team and staff records of the multiplayer exchange files, copied as the save copies them.
    ''' </summary>
    Friend Sub XMPRecords(ByVal oT As clsTeam, ByRef rT As Team_Input, ByVal oNP As clsNonPlayer, ByRef rNP As NonPlayer_Input, ByVal b As Boolean)
        XTeam(oT, rT, b)
        XNonPlayer(oNP, rNP, b)
    End Sub

End Module
