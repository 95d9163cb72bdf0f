Imports System.IO
Imports System.Text
Imports ElectricUI
Imports ElectricUI.Au
Imports ElectricUI.Au.DataAccess

Public Class commishoffice
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Private sContractType As String


    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As Specialized.NameValueCollection)
        sActiveForm = "CommishOffice"

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As Specialized.NameValueCollection)
        If EmptyBackStack = True Then
            webui.clearHistory()
            EmptyBackStack = False
        End If

        Dim sLeagueName As String = League.GetLeagueName(League.LeagueLoaded)
        If fileExists(League.GetLogoPath & League.GetLeagueLogoPath(League.LeagueLoaded)) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & "> " & sLeagueName)
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If

        Dim sDate As String = GetToday()

        webui.setRightWindowRegion(sDate)

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    Function loadPageItems(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim dicResult As New Dictionary(Of String, Object)
        Dim lstResults As New List(Of Dictionary(Of String, Object))

        If League.IsMPLeague = True Then
            lstResults = g_commishDB.loadDataListSQL("SELECT Password FROM Commish")
            dicResult.Add("ismplg", True)
            dicResult.Add("commishpw", lstResults(0).Item("Password"))
        Else
            dicResult.Add("ismplg", False)
            dicResult.Add("commishpw", "")
        End If

        dicResult.Add("ftpsite", League.GetFTPSite)
        dicResult.Add("ftpuser", League.GetFTPUser)
        dicResult.Add("ftppw", League.GetFTPPassword)
        dicResult.Add("ftppath", League.GetFTPPath)

        If League.IsMPLeague = True Then
            webui.html("#ddgmselect", getGMs, False)
            webui.html("#ddchangeteamsselect", getTeams, False)
        End If


        If (League.GameDate = 1 And (League.NumTeams >= 22 And League.NumTeams < 32)) Then
            dicResult.Add("canexpand", True)
        Else
            dicResult.Add("canexpand", False)
        End If

        dicResult.Add("traderest", League.ConsecutivePicksRule)
        If League.RatingMode = 1 Then
            dicResult.Add("ratingmode", "ten")
        Else
            dicResult.Add("ratingmode", "hundred")
        End If
        dicResult.Add("salcap", League.SalaryCap)
        dicResult.Add("luxcap", League.LuxuryCap)

        Return dicResult
    End Function

    Private Function getGMs()
        Dim strGMList As New StringBuilder
        Dim arrGMName(200) As String
        Dim arrGMID(200) As Integer

        Dim intIdx As Integer
        Dim intTempInt As Integer
        Dim strTempString As String
        Dim intPass As Integer
        Dim intItemPosition As Integer = 0

        For intIdx = 1 To NonPlayerList.Count
            If NonPlayerList.Item(intIdx).IsHuman = True And NonPlayerList.Item(intIdx).IsGM = True Then
                intItemPosition = intItemPosition + 1
                arrGMName(intItemPosition) = NonPlayerList.Item(intIdx).GetFirstName & " " & NonPlayerList.Item(intIdx).GetLastName
                arrGMID(intItemPosition) = NonPlayerList.Item(intIdx).NonPlayerID
            End If
        Next

        'sort the array
        For intIdx = 1 To (intItemPosition)
            For intPass = 1 To intItemPosition - 1
                If (arrGMName(intPass) > arrGMName(intPass + 1)) Then
                    strTempString = arrGMName(intPass)
                    arrGMName(intPass) = arrGMName(intPass + 1)
                    arrGMName(intPass + 1) = strTempString
                    intTempInt = arrGMID(intPass)
                    arrGMID(intPass) = arrGMID(intPass + 1)
                    arrGMID(intPass + 1) = intTempInt
                End If
            Next
        Next

        'load the string builder
        For intIdx = 1 To intItemPosition
            strGMList.Append("<div class='item' data-value='" & arrGMID(intIdx) & "'>" & arrGMName(intIdx) & "</div>")
        Next

        Return strGMList.ToString
    End Function

    Private Function getTeams()
        Dim strGMList As New StringBuilder
        Dim arrTeamName(136) As String
        Dim arrTeamID(136) As Integer

        Dim intIdx As Integer
        Dim intTempInt As Integer
        Dim strTempString As String
        Dim intPass As Integer
        Dim intItemPosition As Integer = 0

        For intIdx = 1 To League.NumTeams
            intItemPosition = intItemPosition + 1
            arrTeamName(intIdx) = TeamList.Item(intIdx).GetCityName & " " & TeamList.Item(intIdx).GetTeamName
            arrTeamID(intIdx) = TeamList.Item(intIdx).TeamID
        Next

        For intIdx = 33 To 64
            intItemPosition = intItemPosition + 1
            arrTeamName(intItemPosition) = TeamList.Item(intIdx).GetCityName & " " & TeamList.Item(intIdx).GetTeamName
            arrTeamID(intItemPosition) = TeamList.Item(intIdx).TeamID
        Next

        If League.IgnoreForeign = False Then
            For intIdx = 65 To 136
                intItemPosition = intItemPosition + 1
                arrTeamName(intItemPosition) = TeamList.Item(intIdx).GetCityName & " " & TeamList.Item(intIdx).GetTeamName
                arrTeamID(intItemPosition) = TeamList.Item(intIdx).TeamID
            Next
        End If


        'sort the array
        For intIdx = 1 To (intItemPosition)
            For intPass = 1 To intItemPosition - 1
                If (arrTeamName(intPass) > arrTeamName(intPass + 1)) Then
                    strTempString = arrTeamName(intPass)
                    arrTeamName(intPass) = arrTeamName(intPass + 1)
                    arrTeamName(intPass + 1) = strTempString
                    intTempInt = arrTeamID(intPass)
                    arrTeamID(intPass) = arrTeamID(intPass + 1)
                    arrTeamID(intPass + 1) = intTempInt
                End If
            Next
        Next

        'load the string builder
        For intIdx = 1 To intItemPosition
            strGMList.Append("<div class='item' data-value='" & arrTeamID(intIdx) & "'>" & arrTeamName(intIdx) & "</div>")
        Next

        Return strGMList.ToString
    End Function

    Function loadUpdateFTP(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim result As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)

        If League.IsMPLeague = True Then
            Dim sParam1 As New insertParameterSQLite
            sParam1.name = "@Password"
            sParam1.value = getValueFromJSDataObject(jsonObj, "s1")
            result.Add(sParam1)
            Dim strSQL As String = "UPDATE Commish SET Password = @Password"
            g_commishDB.preparedInsert(strSQL, result)
        End If
        League.SetFTPSite(getValueFromJSDataObject(jsonObj, "s2"))
        League.SetFTPUser(getValueFromJSDataObject(jsonObj, "s3"))
        League.SetFTPPassword(getValueFromJSDataObject(jsonObj, "s4"))
        League.SetFTPPath(getValueFromJSDataObject(jsonObj, "s5"))

        Return Nothing

    End Function

    Function loadUpdateNewGM(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim newNonPlayer As New clsNonPlayer
        Dim intIdx As Integer
        Dim intPass As Integer
        Dim arrBoolean(5) As Integer
        Dim intChance As Integer
        Dim intNewNPNo As Integer

        intNewNPNo = NonPlayerList.Count + 1

        Dim fname As String = getValueFromJSDataObject(jsonObj, "s1")
        Dim lname As String = getValueFromJSDataObject(jsonObj, "s2")

        Dim strSaveFolder As String = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName(0)
        If Not IsFileInFolder(strSaveFolder, strSaveFolder & "/" & fname & "_" & lname & ".coa") Then
            Throw New ArgumentException("The GM name cannot contain path characters.")
        End If

        intPass = 4

        '======= Create the Owner record ==========
        newNonPlayer = New clsNonPlayer

        With newNonPlayer
            .Age = 30
            .Attitude = 100
            .CoachLevel = intPass
            .ContractYears = 0
            .Country = 1
            .CrashDefReb = 5
            .CrashOffReb = 5
            .DefIntesity = 5
            .Destiny = ChooseDestiny()
            .FireRating = 0
            .FullCtD = 5
            .GMPlayoffs = 0
            .GMTitles = 0
            .GMWinSeasons = 0
            .Greed = 5
            .Gender = 0
            .IsCoach = False
            .IsGM = True
            .IsHuman = True
            .NonPlayerID = intNewNPNo
            .OffPace = 5
            .Personality = 5
            .PlayerPref = 5
            .Rotation = 5
            .TeamID = 0
            .UniqueNPID = .NonPlayerID
            .ZoneD = 5

            .SetFirstName(fname)
            .SetLastName(lname)

            'Not currently using these development arrays
            .SetEvalDef(50, 1)
            .SetDevPlayer(50, 1)
            .SetEvalOff(50, 1)
            .SetStrategy(50, 1)
            .SetEvalPot(50, 1)
            .SetEvalDef(60, 2)
            .SetDevPlayer(60, 2)
            .SetEvalOff(60, 2)
            .SetStrategy(60, 2)
            .SetEvalPot(60, 2)

            For intIdx = 1 To 3
                .SetExperience(0, intIdx)
                .SetLosses(0, intIdx)
                .SetPlayoffs(0, intIdx)
                .SetTitles(0, intIdx)
                .SetWins(0, intIdx)
            Next

            'player personalities arrays
            For intIdx = 1 To 136
                .SetChancesLeft(0, intIdx)
                .SetCurrentDemand(0, intIdx)
                .SetMinimumAccepting(0, intIdx)
                .SetMinimumYears(0, intIdx)
                .SetYearsDemand(0, intIdx)

            Next

            'contracts set up
            For intIdx = 1 To 7
                .SetContractYear(0, intIdx)
            Next

            intChance = RandomRange(1, CoachEnd_M)
            .SetNonPlayerPhoto(intChance & ".png")
            intChance = RandomRange(1, ClothesEnd_M)

            .CoachStyle = intChance
            .SetNPPassword("password")

        End With

        NonPlayerList.Add(newNonPlayer)
        League.TotalOIDs = League.TotalOIDs + 1

        'now make a copy of the db and add it to the nonplayerDB collection
        FileCopy(My.Application.Info.DirectoryPath & "/app/data/user.db", My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName(0) & "/" & fname & "_" & lname & ".coa")
        Dim strNewGMDB As String = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName(0) & "/" & fname & "_" & lname & ".coa"
        g_ownerDB.Add(intNewNPNo, New SQLite(strNewGMDB, True, False))

        webui.html("#ddgmselect", getGMs, False)

        Return Nothing

    End Function

    Private Function IsFileInFolder(ByVal strFolder As String, ByVal strFile As String) As Boolean
        Dim strFullFolder As String = Path.GetFullPath(strFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        Dim strParent As String = Path.GetDirectoryName(Path.GetFullPath(strFile))
        Return String.Equals(strFullFolder, strParent, StringComparison.OrdinalIgnoreCase)
    End Function

    Function loadHuman(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim dicResult As New Dictionary(Of String, Object)
        Dim intNonPlayerID As Integer = getValueFromJSDataObject(jsonObj, "i1")

        dicResult.Add("password", NonPlayerList.Item(intNonPlayerID).GetNPPassword)
        dicResult.Add("teamid", NonPlayerList.Item(intNonPlayerID).TeamID)

        Return dicResult
    End Function

    Function loadEditContract(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim dicResult As New Dictionary(Of String, Object)
        Dim strTemp As String
        Dim intTemp As Integer
        sContractType = getValueFromJSDataObject(jsonObj, "s1")

        If sContractType = "min0" Then
            intTemp = League.GetLeagueMin(0)
        ElseIf sContractType = "min1" Then
            intTemp = League.GetLeagueMin(1)
        ElseIf sContractType = "min2" Then
            intTemp = League.GetLeagueMin(2)
        ElseIf sContractType = "min3" Then
            intTemp = League.GetLeagueMin(3)
        ElseIf sContractType = "min4" Then
            intTemp = League.GetLeagueMin(4)
        ElseIf sContractType = "min5" Then
            intTemp = League.GetLeagueMin(5)
        ElseIf sContractType = "min6" Then
            intTemp = League.GetLeagueMin(6)
        ElseIf sContractType = "min7" Then
            intTemp = League.GetLeagueMin(7)
        ElseIf sContractType = "min8" Then
            intTemp = League.GetLeagueMin(8)
        ElseIf sContractType = "min9" Then
            intTemp = League.GetLeagueMin(9)
        ElseIf sContractType = "min10" Then
            intTemp = League.GetLeagueMin(10)
        ElseIf sContractType = "max0" Then
            intTemp = League.GetLeagueMax(0)
        ElseIf sContractType = "max1" Then
            intTemp = League.GetLeagueMax(1)
        ElseIf sContractType = "max2" Then
            intTemp = League.GetLeagueMax(2)
        ElseIf sContractType = "max3" Then
            intTemp = League.GetLeagueMax(3)
        ElseIf sContractType = "max4" Then
            intTemp = League.GetLeagueMax(4)
        ElseIf sContractType = "max5" Then
            intTemp = League.GetLeagueMax(5)
        ElseIf sContractType = "max6" Then
            intTemp = League.GetLeagueMax(6)
        ElseIf sContractType = "max7" Then
            intTemp = League.GetLeagueMax(7)
        ElseIf sContractType = "max8" Then
            intTemp = League.GetLeagueMax(8)
        ElseIf sContractType = "max9" Then
            intTemp = League.GetLeagueMax(9)
        ElseIf sContractType = "max10" Then
            intTemp = League.GetLeagueMax(10)
        Else
            strTemp = sContractType.Remove(0, 1)
            intTemp = League.GetRookie(CInt(strTemp))
        End If

        dicResult.Add("contract", intTemp)
        Return dicResult

    End Function

    Function loadUpdateContract(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim intConNum As Integer = getValueFromJSDataObject(jsonObj, "i1")
        Dim strTemp As String

        If sContractType = "min0" Then
            League.SetLeagueMin(intConNum, 0)
        ElseIf sContractType = "min1" Then
            League.SetLeagueMin(intConNum, 1)
        ElseIf sContractType = "min2" Then
            League.SetLeagueMin(intConNum, 2)
        ElseIf sContractType = "min3" Then
            League.SetLeagueMin(intConNum, 3)
        ElseIf sContractType = "min4" Then
            League.SetLeagueMin(intConNum, 4)
        ElseIf sContractType = "min5" Then
            League.SetLeagueMin(intConNum, 5)
        ElseIf sContractType = "min6" Then
            League.SetLeagueMin(intConNum, 6)
        ElseIf sContractType = "min7" Then
            League.SetLeagueMin(intConNum, 7)
        ElseIf sContractType = "min8" Then
            League.SetLeagueMin(intConNum, 8)
        ElseIf sContractType = "min9" Then
            League.SetLeagueMin(intConNum, 9)
        ElseIf sContractType = "min10" Then
            League.SetLeagueMin(intConNum, 10)
        ElseIf sContractType = "max0" Then
            League.SetLeagueMax(intConNum, 0)
        ElseIf sContractType = "max1" Then
            League.SetLeagueMax(intConNum, 1)
        ElseIf sContractType = "max2" Then
            League.SetLeagueMax(intConNum, 2)
        ElseIf sContractType = "max3" Then
            League.SetLeagueMax(intConNum, 3)
        ElseIf sContractType = "max4" Then
            League.SetLeagueMax(intConNum, 4)
        ElseIf sContractType = "max5" Then
            League.SetLeagueMax(intConNum, 5)
        ElseIf sContractType = "max6" Then
            League.SetLeagueMax(intConNum, 6)
        ElseIf sContractType = "max7" Then
            League.SetLeagueMax(intConNum, 7)
        ElseIf sContractType = "max8" Then
            League.SetLeagueMax(intConNum, 8)
        ElseIf sContractType = "max9" Then
            League.SetLeagueMax(intConNum, 9)
        ElseIf sContractType = "max10" Then
            League.SetLeagueMax(intConNum, 10)
        Else
            strTemp = sContractType.Remove(0, 1)
            League.SetRookie(intConNum, CInt(strTemp))
        End If


        Return Nothing
    End Function


    Function loadUpdateHumanPW(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim intNPID As Integer = getValueFromJSDataObject(jsonObj, "i1")
        Dim strPWIn As String = getValueFromJSDataObject(jsonObj, "s1")

        NonPlayerList.Item(intNPID).SetNPPassword(strPWIn)

        Return Nothing
    End Function

    Function loadUpdateChangeTeam(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim dicResult As New Dictionary(Of String, Object)
        Dim intNonPlayerID As Integer
        Dim intTeamID As Integer
        Dim intIdx As Integer
        Dim blnOk As Boolean
        Dim msg As String

        intNonPlayerID = getValueFromJSDataObject(jsonObj, "i1")
        intTeamID = getValueFromJSDataObject(jsonObj, "i2")
        If intTeamID > 0 Then
            If NonPlayerList.Item(intNonPlayerID).TeamID > 0 Then
                blnOk = False
                msg = NonPlayerList.Item(intNonPlayerID).GetLastName & " is already the GM of the " & TeamList.Item(NonPlayerList.Item(intNonPlayerID).TeamID).GetTeamName
            Else
                'Ok, move the new GM to the desired team and set up the contracts
                For intIdx = 1 To 7
                    NonPlayerList.Item(intNonPlayerID).SetContractYear(NonPlayerList.Item(TeamList.Item(intTeamID).GMID).GetContractYear(intIdx), intIdx)
                Next
                NonPlayerList.Item(intNonPlayerID).ContractYears = NonPlayerList.Item(TeamList.Item(intTeamID).GMID).ContractYears

                NonPlayerList.Item(intNonPlayerID).TeamID = intTeamID
                If TeamList.Item(intTeamID).GMID <> TeamList.Item(intTeamID).GetCoachID(1) Then
                    NonPlayerList.Item(TeamList.Item(intTeamID).GMID).TeamID = 0
                    For intIdx = 1 To 7
                        NonPlayerList.Item(TeamList.Item(intTeamID).GMID).SetContractYear(0, intIdx)
                    Next
                    NonPlayerList.Item(TeamList.Item(intTeamID).GMID).ContractYears = 0
                End If
                TeamList.Item(intTeamID).GMID = NonPlayerList.Item(intNonPlayerID).NonPlayerID

                TeamList.Item(intTeamID).HumanOwned = True
                blnOk = True
                msg = NonPlayerList.Item(intNonPlayerID).GetLastName & " has been assigned to the " & TeamList.Item(intTeamID).GetTeamName
            End If
        Else
            blnOk = False
            msg = "You did not select a team to assign this GM to!"
        End If
        dicResult.Add("ok", blnOk)
        dicResult.Add("msg", msg)

        Return dicResult
    End Function

    Function loadRemoveHuman(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim intNonPlayerID As Integer

        intNonPlayerID = getValueFromJSDataObject(jsonObj, "i1")

        If NonPlayerList.Item(intNonPlayerID).TeamID > 0 Then
            TeamList.Item(NonPlayerList.Item(intNonPlayerID).TeamID).HumanOwned = False
        End If

        NonPlayerList.Item(intNonPlayerID).IsHuman = False
        NonPlayerList.Item(intNonPlayerID).FireRating = 0

        webui.html("#ddgmselect", getGMs, False)

        Return Nothing

    End Function

    Function loadHTML(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim boolIsAllPages As Boolean = getValueFromJSDataObject(jsonObj, "b1")
        Dim boolIsSamePoss As Boolean = getValueFromJSDataObject(jsonObj, "b2")
        Dim boolIsStandings As Boolean = getValueFromJSDataObject(jsonObj, "b3")
        Dim boolIsStatistics As Boolean = getValueFromJSDataObject(jsonObj, "b4")
        Dim boolIsGameStats As Boolean = getValueFromJSDataObject(jsonObj, "b5")

        modReports.CreateWebPages(boolIsAllPages, boolIsSamePoss, boolIsStandings, boolIsStatistics, boolIsGameStats)
        League.LastHTML = League.GameDate

        Return Nothing
    End Function

    Function loadUpdateOptions(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim tempCap As Long
        Dim tempLux As Long

        League.ConsecutivePicksRule = getValueFromJSDataObject(jsonObj, "b1")
        League.ThirtyDayRule = League.ConsecutivePicksRule
        League.SixtyDayRule = League.ConsecutivePicksRule
        League.NinetyDayRule = League.ConsecutivePicksRule

        If getValueFromJSDataObject(jsonObj, "b4") = True Then
            League.RatingMode = 1
        Else
            League.RatingMode = 2
        End If

        If IsNumeric(getValueFromJSDataObject(jsonObj, "i1")) = False Then
            tempCap = 112414000
        ElseIf getValueFromJSDataObject(jsonObj, "i1") > 1000000000 Then
            tempCap = 112414000
        Else
            tempCap = getValueFromJSDataObject(jsonObj, "i1")
        End If
        If IsNumeric(getValueFromJSDataObject(jsonObj, "i2")) = False Then
            tempLux = 136606000
        ElseIf getValueFromJSDataObject(jsonObj, "i2") > 1000000000 Then
            tempLux = 136606000
        Else
            tempLux = getValueFromJSDataObject(jsonObj, "i2")
        End If

        League.SalaryCap = tempCap
        League.LuxuryCap = tempLux

        SetDisplayedRatings(True)

        Return Nothing
    End Function

    Function loadExpansion(ByVal webui As WebUI, ByVal jsonObj As Object)

        webui.GoToPage("expansion.html", True)

        Return Nothing
    End Function

    Function loadEditCoach(ByVal webui As WebUI, ByVal jsonObj As Object)

        webui.GoToPage("editcoach.html", True)

        Return Nothing
    End Function

    Function loadEditPlayer(ByVal webui As WebUI, ByVal jsonObj As Object)

        webui.GoToPage("editplayer.html", True)

        Return Nothing
    End Function

    Function loadUpload(ByVal webui As WebUI, ByVal jsonObj As Object)
        modMultiplayer.UploadGameFiles(League.GetSaveName(0) & ".pbb", League.GetSaveName(0) & ".pbb", 1)

        'upload all the owners' data
        modMultiplayer.UploadGameFiles(League.GetSaveName(0) & "/career.pbb", "career.pbb", 2)
        Dim intIdx, intLimit As Integer
        intLimit = NonPlayerList.Count
        For intIdx = 1 To intLimit
            If NonPlayerList.Item(intIdx).IsHuman = True Then
                modMultiplayer.UploadGameFiles(League.GetSaveName(0) & "/" & NonPlayerList.Item(intIdx).GetFirstName & "_" & NonPlayerList.Item(intIdx).GetLastName & ".coa", NonPlayerList.Item(intIdx).GetFirstName & "_" & NonPlayerList.Item(intIdx).GetLastName & ".coa", 3)
            End If
        Next
        Return Nothing
    End Function

    Function loadDownload(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim dicResult As New Dictionary(Of String, Object)
        'if a site was entered, download all
        If League.GetFTPSite <> "none" Then
            'Download all files from the FTP site
            modMultiplayer.DownloadFiles()

            'Download all game files from the FTP site
            modMultiplayer.DownloadGameFiles(3)
            g_ownerDB = Nothing
            g_ownerDB = New Dictionary(Of Short, SQLite)
            Dim srcDB As String
            Dim intIdx, intLimit As Integer
            intLimit = NonPlayerList.Count
            For intIdx = 1 To intLimit
                If NonPlayerList.Item(intIdx).IsHuman = True Then
                    srcDB = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName(0) & "/" & NonPlayerList.Item(intIdx).GetFirstName & "_" & NonPlayerList.Item(intIdx).GetLastName & ".coa"
                    g_ownerDB.Add(NonPlayerList.Item(intIdx).NonPlayerID, New SQLite(srcDB, True))
                End If
            Next
            dicResult.Add("ok", True)
        Else
            dicResult.Add("ok", False)
        End If
        Return dicResult
    End Function

    Function loadImportFiles(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim intIdx, intLimit As Integer

        intLimit = League.NumTeams
        For intIdx = 1 To intLimit
            modMultiplayer.ReadMPBinary(TeamList.Item(intIdx).TeamID)
            modMultiplayer.ReadMPSuggestionBinary(TeamList.Item(intIdx).TeamID)
        Next

        For intIdx = 33 To 64
            modMultiplayer.ReadMPBinary(TeamList.Item(intIdx).TeamID)
            modMultiplayer.ReadMPSuggestionBinary(TeamList.Item(intIdx).TeamID)
        Next

        If League.IgnoreForeign = False Then
            For intIdx = 65 To 136
                modMultiplayer.ReadMPBinary(TeamList.Item(intIdx).TeamID)
                modMultiplayer.ReadMPSuggestionBinary(TeamList.Item(intIdx).TeamID)
            Next
        End If
        Return Nothing
    End Function

    Function loadExportDB(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim db2 As SQLite
        Dim result As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)
        Dim strSQL As String

        Dim dicResult As New Dictionary(Of String, Object)

        'Check that there is a DB directory in the saves directory - create if it doesn't
        If Dir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\", vbDirectory) = "" Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\")
        End If
        'Check that there isn't an editor.db file in the saves directory - if there is then delete it
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\" & League.GetSaveName(0) & "edit.db") Then
            Kill(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\" & League.GetSaveName(0) & "edit.db")
        End If
        'Copy the editor.db file to the saves directory
        FileCopy(My.Application.Info.DirectoryPath & "\app\data\editor.db", My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\" & League.GetSaveName(0) & "edit.db")
        db2 = New SQLite(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\" & League.GetSaveName(0) & "edit.db")

        For intidx As Integer = 1 To PlayerList.Count
            result = New List(Of insertParameterSQLite)
            result.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(intidx).PlayerID})
            result.Add(New insertParameterSQLite With {.name = "@UniqueID", .value = PlayerList.Item(intidx).GetUniqueID})
            result.Add(New insertParameterSQLite With {.name = "@TeamID", .value = PlayerList.Item(intidx).TeamID})
            If (PlayerList.Item(intidx).TeamID > 0 And PlayerList.Item(intidx).TeamID < 500) Then
                result.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList.Item(PlayerList.Item(intidx).TeamID).GetTeamAbbrev})
            ElseIf PlayerList.Item(intidx).TeamID = 0 Then
                result.Add(New insertParameterSQLite With {.name = "@Team", .value = "FA"})
            ElseIf PlayerList.Item(intidx).TeamID = 500 Then
                result.Add(New insertParameterSQLite With {.name = "@Team", .value = "Draft"})
            Else
                result.Add(New insertParameterSQLite With {.name = "@Team", .value = "FA"})
            End If
            result.Add(New insertParameterSQLite With {.name = "@FirstName", .value = PlayerList.Item(intidx).GetFirstName})
            result.Add(New insertParameterSQLite With {.name = "@LastName", .value = PlayerList.Item(intidx).GetLastName})
            result.Add(New insertParameterSQLite With {.name = "@Position", .value = PlayerList.Item(intidx).Position})
            result.Add(New insertParameterSQLite With {.name = "@DepthPG", .value = PlayerList.Item(intidx).DepthPG})
            result.Add(New insertParameterSQLite With {.name = "@DepthSG", .value = PlayerList.Item(intidx).DepthSG})
            result.Add(New insertParameterSQLite With {.name = "@DepthSF", .value = PlayerList.Item(intidx).DepthSF})
            result.Add(New insertParameterSQLite With {.name = "@DepthPF", .value = PlayerList.Item(intidx).DepthPF})
            result.Add(New insertParameterSQLite With {.name = "@DepthC", .value = PlayerList.Item(intidx).DepthC})
            result.Add(New insertParameterSQLite With {.name = "@Age", .value = PlayerList.Item(intidx).Age})
            result.Add(New insertParameterSQLite With {.name = "@Country", .value = PlayerList.Item(intidx).Country})
            result.Add(New insertParameterSQLite With {.name = "@ProExperience", .value = PlayerList.Item(intidx).GetExperience(1)})
            result.Add(New insertParameterSQLite With {.name = "@JerseyNum", .value = PlayerList.Item(intidx).JerseyNum})
            result.Add(New insertParameterSQLite With {.name = "@Feet", .value = Int(PlayerList.Item(intidx).Height / 12)})
            result.Add(New insertParameterSQLite With {.name = "@Inches", .value = (PlayerList.Item(intidx).Height) - (Int(PlayerList.Item(intidx).Height / 12) * 12)})
            result.Add(New insertParameterSQLite With {.name = "@Weight", .value = PlayerList.Item(intidx).Weight})
            result.Add(New insertParameterSQLite With {.name = "@College", .value = PlayerList.Item(intidx).GetCollege})
            result.Add(New insertParameterSQLite With {.name = "@DraftRound", .value = PlayerList.Item(intidx).DraftRound})
            result.Add(New insertParameterSQLite With {.name = "@DraftPick", .value = PlayerList.Item(intidx).DraftPick})
            result.Add(New insertParameterSQLite With {.name = "@Motivation", .value = PlayerList.Item(intidx).Motivation})
            result.Add(New insertParameterSQLite With {.name = "@AttitudeC", .value = PlayerList.Item(intidx).AttitudeC})
            result.Add(New insertParameterSQLite With {.name = "@AttitudeO", .value = PlayerList.Item(intidx).AttitudeO})
            result.Add(New insertParameterSQLite With {.name = "@AttitudeT", .value = PlayerList.Item(intidx).AttitudeT})
            result.Add(New insertParameterSQLite With {.name = "@Consistency", .value = PlayerList.Item(intidx).Consistency})
            result.Add(New insertParameterSQLite With {.name = "@Greed", .value = PlayerList.Item(intidx).Greed})
            result.Add(New insertParameterSQLite With {.name = "@Loyalty", .value = PlayerList.Item(intidx).Loyalty})
            result.Add(New insertParameterSQLite With {.name = "@PlayForWinner", .value = PlayerList.Item(intidx).PlayForWinner})
            result.Add(New insertParameterSQLite With {.name = "@PlayingTime", .value = PlayerList.Item(intidx).PlayingTime})
            result.Add(New insertParameterSQLite With {.name = "@Personality", .value = PlayerList.Item(intidx).Personality})
            result.Add(New insertParameterSQLite With {.name = "@Durability", .value = PlayerList.Item(intidx).Durability})
            result.Add(New insertParameterSQLite With {.name = "@WorkEthic", .value = PlayerList.Item(intidx).WorkEthic})
            result.Add(New insertParameterSQLite With {.name = "@DunkRate", .value = PlayerList.Item(intidx).DunkRate})
            result.Add(New insertParameterSQLite With {.name = "@RARate", .value = PlayerList.Item(intidx).RARate})
            result.Add(New insertParameterSQLite With {.name = "@CS", .value = PlayerList.Item(intidx).GetPrefCS(1)})
            result.Add(New insertParameterSQLite With {.name = "@Pass", .value = PlayerList.Item(intidx).GetPrefPass(1)})
            result.Add(New insertParameterSQLite With {.name = "@DriveKick", .value = PlayerList.Item(intidx).GetPrefDriveKick(1)})
            result.Add(New insertParameterSQLite With {.name = "@DriveShot", .value = PlayerList.Item(intidx).GetPrefDriveShot(1)})
            result.Add(New insertParameterSQLite With {.name = "@PostUp", .value = PlayerList.Item(intidx).GetPrefPostUp(1)})
            result.Add(New insertParameterSQLite With {.name = "@PullUp", .value = PlayerList.Item(intidx).GetPrefPullUp(1)})
            result.Add(New insertParameterSQLite With {.name = "@LocATB", .value = PlayerList.Item(intidx).GetLocATB(1)})
            result.Add(New insertParameterSQLite With {.name = "@LocCorner", .value = PlayerList.Item(intidx).GetLocCorner(1)})
            result.Add(New insertParameterSQLite With {.name = "@LocMidrange", .value = PlayerList.Item(intidx).GetLocMidrange(1)})
            result.Add(New insertParameterSQLite With {.name = "@LocPaint", .value = PlayerList.Item(intidx).GetLocPaint(1)})
            result.Add(New insertParameterSQLite With {.name = "@FG_MID", .value = PlayerList.Item(intidx).GetFG_MID(1)})
            result.Add(New insertParameterSQLite With {.name = "@FT", .value = PlayerList.Item(intidx).GetFT(1)})
            result.Add(New insertParameterSQLite With {.name = "@FG_ITP", .value = PlayerList.Item(intidx).GetFG_ITP(1)})
            result.Add(New insertParameterSQLite With {.name = "@FG_RA", .value = PlayerList.Item(intidx).GetFG_RA(1)})
            result.Add(New insertParameterSQLite With {.name = "@FG_COR", .value = PlayerList.Item(intidx).GetFG_COR(1)})
            result.Add(New insertParameterSQLite With {.name = "@FG_ATB", .value = PlayerList.Item(intidx).GetFG_ATB(1)})
            result.Add(New insertParameterSQLite With {.name = "@Scoring", .value = PlayerList.Item(intidx).GetScoring(1)})
            result.Add(New insertParameterSQLite With {.name = "@Passing", .value = PlayerList.Item(intidx).GetPassing(1)})
            result.Add(New insertParameterSQLite With {.name = "@Handling", .value = PlayerList.Item(intidx).GetHandling(1)})
            result.Add(New insertParameterSQLite With {.name = "@OReb", .value = PlayerList.Item(intidx).GetOReb(1)})
            result.Add(New insertParameterSQLite With {.name = "@DReb", .value = PlayerList.Item(intidx).GetDReb(1)})
            result.Add(New insertParameterSQLite With {.name = "@Block", .value = PlayerList.Item(intidx).GetBlock(1)})
            result.Add(New insertParameterSQLite With {.name = "@Steal", .value = PlayerList.Item(intidx).GetSteal(1)})
            result.Add(New insertParameterSQLite With {.name = "@Defender", .value = PlayerList.Item(intidx).GetDefender(1)})
            result.Add(New insertParameterSQLite With {.name = "@Discipline", .value = PlayerList.Item(intidx).GetDiscipline(1)})
            result.Add(New insertParameterSQLite With {.name = "@DrawFoul", .value = PlayerList.Item(intidx).GetDrawFoul(1)})
            result.Add(New insertParameterSQLite With {.name = "@BballIQ", .value = PlayerList.Item(intidx).GetBballIQ(1)})
            result.Add(New insertParameterSQLite With {.name = "@Endurance", .value = PlayerList.Item(intidx).Endurance})
            result.Add(New insertParameterSQLite With {.name = "@FG_MID_POT", .value = PlayerList.Item(intidx).GetFG_MID(2)})
            result.Add(New insertParameterSQLite With {.name = "@FT_POT", .value = PlayerList.Item(intidx).GetFT(2)})
            result.Add(New insertParameterSQLite With {.name = "@FG_ITP_POT", .value = PlayerList.Item(intidx).GetFG_ITP(2)})
            result.Add(New insertParameterSQLite With {.name = "@FG_RA_POT", .value = PlayerList.Item(intidx).GetFG_RA(2)})
            result.Add(New insertParameterSQLite With {.name = "@FG_COR_POT", .value = PlayerList.Item(intidx).GetFG_COR(2)})
            result.Add(New insertParameterSQLite With {.name = "@FG_ATB_POT", .value = PlayerList.Item(intidx).GetFG_ATB(2)})
            result.Add(New insertParameterSQLite With {.name = "@Scoring_POT", .value = PlayerList.Item(intidx).GetScoring(2)})
            result.Add(New insertParameterSQLite With {.name = "@Passing_POT", .value = PlayerList.Item(intidx).GetPassing(2)})
            result.Add(New insertParameterSQLite With {.name = "@Handling_POT", .value = PlayerList.Item(intidx).GetHandling(2)})
            result.Add(New insertParameterSQLite With {.name = "@OReb_POT", .value = PlayerList.Item(intidx).GetOReb(2)})
            result.Add(New insertParameterSQLite With {.name = "@DReb_POT", .value = PlayerList.Item(intidx).GetDReb(2)})
            result.Add(New insertParameterSQLite With {.name = "@Block_POT", .value = PlayerList.Item(intidx).GetBlock(2)})
            result.Add(New insertParameterSQLite With {.name = "@Steal_POT", .value = PlayerList.Item(intidx).GetSteal(2)})
            result.Add(New insertParameterSQLite With {.name = "@Defender_POT", .value = PlayerList.Item(intidx).GetDefender(2)})
            result.Add(New insertParameterSQLite With {.name = "@Discipline_POT", .value = PlayerList.Item(intidx).GetDiscipline(2)})
            result.Add(New insertParameterSQLite With {.name = "@DrawFoul_POT", .value = PlayerList.Item(intidx).GetDrawFoul(2)})
            result.Add(New insertParameterSQLite With {.name = "@BballIQ_POT", .value = PlayerList.Item(intidx).GetBballIQ(2)})
            result.Add(New insertParameterSQLite With {.name = "@TimeInjured", .value = PlayerList.Item(intidx).TimeInjured})
            result.Add(New insertParameterSQLite With {.name = "@InjuryID", .value = PlayerList.Item(intidx).InjuryID})
            result.Add(New insertParameterSQLite With {.name = "@ContractYears", .value = PlayerList.Item(intidx).ContractYears})
            result.Add(New insertParameterSQLite With {.name = "@ContractYearsLeft", .value = PlayerList.Item(intidx).ContractYearsLeft})
            result.Add(New insertParameterSQLite With {.name = "@ContractYear1", .value = PlayerList.Item(intidx).GetContractYear(1)})
            result.Add(New insertParameterSQLite With {.name = "@ContractYear2", .value = PlayerList.Item(intidx).GetContractYear(2)})
            result.Add(New insertParameterSQLite With {.name = "@ContractYear3", .value = PlayerList.Item(intidx).GetContractYear(3)})
            result.Add(New insertParameterSQLite With {.name = "@ContractYear4", .value = PlayerList.Item(intidx).GetContractYear(4)})
            result.Add(New insertParameterSQLite With {.name = "@ContractYear5", .value = PlayerList.Item(intidx).GetContractYear(5)})
            result.Add(New insertParameterSQLite With {.name = "@ContractYear6", .value = PlayerList.Item(intidx).GetContractYear(6)})
            result.Add(New insertParameterSQLite With {.name = "@ContractYear7", .value = PlayerList.Item(intidx).GetContractYear(7)})
            result.Add(New insertParameterSQLite With {.name = "@OptionYear1", .value = PlayerList.Item(intidx).GetOptionType(1)})
            result.Add(New insertParameterSQLite With {.name = "@OptionYear2", .value = PlayerList.Item(intidx).GetOptionType(2)})
            result.Add(New insertParameterSQLite With {.name = "@OptionYear3", .value = PlayerList.Item(intidx).GetOptionType(3)})
            result.Add(New insertParameterSQLite With {.name = "@OptionYear4", .value = PlayerList.Item(intidx).GetOptionType(4)})
            result.Add(New insertParameterSQLite With {.name = "@OptionYear5", .value = PlayerList.Item(intidx).GetOptionType(5)})
            result.Add(New insertParameterSQLite With {.name = "@OptionYear6", .value = PlayerList.Item(intidx).GetOptionType(6)})
            result.Add(New insertParameterSQLite With {.name = "@OptionYear7", .value = PlayerList.Item(intidx).GetOptionType(7)})
            result.Add(New insertParameterSQLite With {.name = "@Exception", .value = PlayerList.Item(intidx).Exception})
            result.Add(New insertParameterSQLite With {.name = "@BirdYears", .value = PlayerList.Item(intidx).BirdYears})
            result.Add(New insertParameterSQLite With {.name = "@RightsHeld", .value = PlayerList.Item(intidx).RightsHeld})
            strSQL = "INSERT INTO Players (PlayerID, UniqueID, TeamID, Team, FirstName, LastName, Position, DepthPG, DepthSG, DepthSF, DepthPF, DepthC, Age, Country, ProExperience, JerseyNum, Feet, Inches, Weight, College, DraftRound, DraftPick, Motivation, AttitudeC, AttitudeO, AttitudeT, Consistency, Greed, Loyalty, PlayForWinner, PlayingTime, Personality, Durability, WorkEthic, DunkRate, RARate, CS, Pass, DriveKick, DriveShot, PostUp, PullUp, LocATB, LocCorner, LocMidrange, LocPaint, FG_MID, FT, FG_ITP, FG_RA, FG_COR, FG_ATB, Scoring, Passing, Handling, OReb, DReb, Block, Steal, Defender, Discipline, DrawFoul, BballIQ, Endurance, FG_MID_POT, FT_POT, FG_ITP_POT, FG_RA_POT, FG_COR_POT, FG_ATB_POT, Scoring_POT, Passing_POT, Handling_POT, OReb_POT, DReb_POT, Block_POT, Steal_POT, Defender_POT, Discipline_POT, DrawFoul_POT, BballIQ_POT, TimeInjured, InjuryID, ContractYears, ContractYearsLeft, ContractYear1, ContractYear2, ContractYear3, ContractYear4, ContractYear5, ContractYear6, ContractYear7, OptionYear1, OptionYear2, OptionYear3, OptionYear4, OptionYear5, OptionYear6, OptionYear7, Exception, BirdYears, RightsHeld) VALUES (@PlayerID, @UniqueID, @TeamID, @Team, @FirstName, @LastName, @Position, @DepthPG, @DepthSG, @DepthSF, @DepthPF, @DepthC, @Age, @Country, @ProExperience, @JerseyNum, @Feet, @Inches, @Weight, @College, @DraftRound, @DraftPick, @Motivation, @AttitudeC, @AttitudeO, @AttitudeT, @Consistency, @Greed, @Loyalty, @PlayForWinner, @PlayingTime, @Personality, @Durability, @WorkEthic, @DunkRate, @RARate, @CS, @Pass, @DriveKick, @DriveShot, @PostUp, @PullUp, @LocATB, @LocCorner, @LocMidrange, @LocPaint, @FG_MID, @FT, @FG_ITP, @FG_RA, @FG_COR, @FG_ATB, @Scoring, @Passing, @Handling, @OReb, @DReb, @Block, @Steal, @Defender, @Discipline, @DrawFoul, @BballIQ, @Endurance, @FG_MID_POT, @FT_POT, @FG_ITP_POT, @FG_RA_POT, @FG_COR_POT, @FG_ATB_POT, @Scoring_POT, @Passing_POT, @Handling_POT, @OReb_POT, @DReb_POT, @Block_POT, @Steal_POT, @Defender_POT, @Discipline_POT, @DrawFoul_POT, @BballIQ_POT, @TimeInjured, @InjuryID, @ContractYears, @ContractYearsLeft, @ContractYear1, @ContractYear2, @ContractYear3, @ContractYear4, @ContractYear5, @ContractYear6, @ContractYear7, @OptionYear1, @OptionYear2, @OptionYear3, @OptionYear4, @OptionYear5, @OptionYear6, @OptionYear7, @Exception, @BirdYears, @RightsHeld)"
            db2.preparedInsert(strSQL, result)
        Next

        For intIdx As Integer = 1 To NonPlayerList.Count
            result = New List(Of insertParameterSQLite)
            result.Add(New insertParameterSQLite With {.name = "@CoachID", .value = NonPlayerList.Item(intIdx).NonPlayerID})
            result.Add(New insertParameterSQLite With {.name = "@FirstName", .value = NonPlayerList.Item(intIdx).GetFirstName})
            result.Add(New insertParameterSQLite With {.name = "@LastName", .value = NonPlayerList.Item(intIdx).GetLastName})
            result.Add(New insertParameterSQLite With {.name = "@TeamID", .value = NonPlayerList.Item(intIdx).TeamID})
            If (NonPlayerList.Item(intIdx).TeamID > 0 And NonPlayerList.Item(intIdx).TeamID < 500) Then
                result.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList.Item(NonPlayerList.Item(intIdx).TeamID).GetTeamAbbrev})
            Else
                result.Add(New insertParameterSQLite With {.name = "@Team", .value = "FA"})
            End If
            result.Add(New insertParameterSQLite With {.name = "@Level", .value = NonPlayerList.Item(intIdx).CoachLevel})
            result.Add(New insertParameterSQLite With {.name = "@CoachAge", .value = NonPlayerList.Item(intIdx).Age})
            result.Add(New insertParameterSQLite With {.name = "@CoachPrefFullCtD", .value = NonPlayerList.Item(intIdx).FullCtD})
            result.Add(New insertParameterSQLite With {.name = "@CoachPrefHalfCtZoneD", .value = NonPlayerList.Item(intIdx).ZoneD})
            result.Add(New insertParameterSQLite With {.name = "@CoachPrefPressure", .value = NonPlayerList.Item(intIdx).DefIntesity})
            result.Add(New insertParameterSQLite With {.name = "@CoachPrefTempo", .value = NonPlayerList.Item(intIdx).OffPace})
            result.Add(New insertParameterSQLite With {.name = "@CoachPrefRotation", .value = NonPlayerList.Item(intIdx).Rotation})
            result.Add(New insertParameterSQLite With {.name = "@CoachPrefPlayers", .value = NonPlayerList.Item(intIdx).PlayerPref})
            result.Add(New insertParameterSQLite With {.name = "@CoachPrefCrashOReb", .value = NonPlayerList.Item(intIdx).CrashOffReb})
            result.Add(New insertParameterSQLite With {.name = "@CoachPrefCrashDReb", .value = NonPlayerList.Item(intIdx).CrashDefReb})
            result.Add(New insertParameterSQLite With {.name = "@Personality", .value = NonPlayerList.Item(intIdx).Personality})
            result.Add(New insertParameterSQLite With {.name = "@Strategy", .value = NonPlayerList.Item(intIdx).GetStrategy(1)})
            result.Add(New insertParameterSQLite With {.name = "@Strategy_POT", .value = NonPlayerList.Item(intIdx).GetStrategy(2)})
            result.Add(New insertParameterSQLite With {.name = "@EvalOff", .value = NonPlayerList.Item(intIdx).GetEvalOff(1)})
            result.Add(New insertParameterSQLite With {.name = "@EvalDef", .value = NonPlayerList.Item(intIdx).GetEvalDef(1)})
            result.Add(New insertParameterSQLite With {.name = "@EvalPot", .value = NonPlayerList.Item(intIdx).GetEvalPot(1)})
            result.Add(New insertParameterSQLite With {.name = "@EvalOff_POT", .value = NonPlayerList.Item(intIdx).GetEvalOff(2)})
            result.Add(New insertParameterSQLite With {.name = "@EvalDef_POT", .value = NonPlayerList.Item(intIdx).GetEvalDef(2)})
            result.Add(New insertParameterSQLite With {.name = "@EvalPot_POT", .value = NonPlayerList.Item(intIdx).GetEvalPot(2)})
            result.Add(New insertParameterSQLite With {.name = "@DevPlayers", .value = NonPlayerList.Item(intIdx).GetDevPlayer(1)})
            result.Add(New insertParameterSQLite With {.name = "@DevPlayers_POT", .value = NonPlayerList.Item(intIdx).GetDevPlayer(2)})
            result.Add(New insertParameterSQLite With {.name = "@CoachAttitude", .value = NonPlayerList.Item(intIdx).Attitude})
            result.Add(New insertParameterSQLite With {.name = "@CoachGreed", .value = NonPlayerList.Item(intIdx).Greed})
            strSQL = "INSERT INTO Coaches (CoachID, FirstName, LastName, TeamID, Team, Level, CoachAge, CoachPrefFullCtD, CoachPrefHalfCtZoneD, CoachPrefPressure, CoachPrefTempo, CoachPrefRotation, CoachPrefPlayers, CoachPrefCrashOReb, CoachPrefCrashDReb, Personality, Strategy, Strategy_POT, EvalOff, EvalDef, EvalPot, EvalOff_POT, EvalDef_POT, EvalPot_POT, DevPlayers, DevPlayers_POT, CoachAttitude, CoachGreed) VALUES (@CoachID, @FirstName, @LastName, @TeamID, @Team, @Level, @CoachAge, @CoachPrefFullCtD, @CoachPrefHalfCtZoneD, @CoachPrefPressure, @CoachPrefTempo, @CoachPrefRotation, @CoachPrefPlayers, @CoachPrefCrashOReb, @CoachPrefCrashDReb, @Personality, @Strategy, @Strategy_POT, @EvalOff, @EvalDef, @EvalPot, @EvalOff_POT, @EvalDef_POT, @EvalPot_POT, @DevPlayers, @DevPlayers_POT, @CoachAttitude, @CoachGreed)"
            db2.preparedInsert(strSQL, result)
        Next

        For intIdx As Integer = 1 To TeamList.Count
            result = New List(Of insertParameterSQLite)
            result.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(intIdx).TeamID})
            result.Add(New insertParameterSQLite With {.name = "@CityName", .value = TeamList.Item(intIdx).GetCityName})
            result.Add(New insertParameterSQLite With {.name = "@TeamName", .value = TeamList.Item(intIdx).GetTeamName})
            result.Add(New insertParameterSQLite With {.name = "@TeamAbbrev", .value = TeamList.Item(intIdx).GetTeamAbbrev})
            result.Add(New insertParameterSQLite With {.name = "@Arena", .value = TeamList.Item(intIdx).GetArena})
            result.Add(New insertParameterSQLite With {.name = "@Capacity", .value = TeamList.Item(intIdx).Capacity})
            result.Add(New insertParameterSQLite With {.name = "@YearBuilt", .value = TeamList.Item(intIdx).YearBuilt})
            result.Add(New insertParameterSQLite With {.name = "@ExecutiveSeats", .value = TeamList.Item(intIdx).ExecutiveSeats})
            result.Add(New insertParameterSQLite With {.name = "@TeamFansPct", .value = TeamList.Item(intIdx).TeamFansPct})
            result.Add(New insertParameterSQLite With {.name = "@OwnerName", .value = TeamList.Item(intIdx).GetOwnerName})
            result.Add(New insertParameterSQLite With {.name = "@OwnerSpend", .value = TeamList.Item(intIdx).OwnerSpend})
            result.Add(New insertParameterSQLite With {.name = "@OwnerWin", .value = TeamList.Item(intIdx).OwnerWin})
            result.Add(New insertParameterSQLite With {.name = "@OwnerPatience", .value = TeamList.Item(intIdx).OwnerPatience})
            result.Add(New insertParameterSQLite With {.name = "@OwnerStar", .value = TeamList.Item(intIdx).OwnerStar})
            result.Add(New insertParameterSQLite With {.name = "@TeamWins", .value = TeamList.Item(intIdx).TeamWins})
            result.Add(New insertParameterSQLite With {.name = "@TeamLosses", .value = TeamList.Item(intIdx).TeamLosses})
            result.Add(New insertParameterSQLite With {.name = "@TeamChampionships", .value = TeamList.Item(intIdx).TeamChampionships})
            result.Add(New insertParameterSQLite With {.name = "@TeamPlayoffs", .value = TeamList.Item(intIdx).TeamPlayoffs})
            strSQL = "INSERT INTO Teams (TeamID, CityName, TeamName, TeamAbbrev, Arena, Capacity, YearBuilt, ExecutiveSeats, TeamFansPct, OwnerName, OwnerSpend, OwnerWin, OwnerPatience, OwnerStar, TeamWins, TeamLosses, TeamChampionships, TeamPlayoffs) VALUES (@TeamID, @CityName, @TeamName, @TeamAbbrev, @Arena, @Capacity, @YearBuilt, @ExecutiveSeats, @TeamFansPct, @OwnerName, @OwnerSpend, @OwnerWin, @OwnerPatience, @OwnerStar, @TeamWins, @TeamLosses, @TeamChampionships, @TeamPlayoffs)"
            db2.preparedInsert(strSQL, result)
        Next

        db2.Dispose()

        dicResult.Add("msg", "Your export is complete and can be found at " & My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\" & League.GetSaveName(0) & "edit.db")
        dicResult.Add("msg2", "WARNING: DO NOT ADD OR DELETE ENTRIES IF YOU PLAN ON IMPORTING YOUR CHANGES. Simply edit the info that is there or else your file will become corrupt. Also, do not edit the first ID column for any table - you may edit other IDs in the tables in order to reference the proper field of another table.")
        Return dicResult

    End Function

    Function loadImportDB(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim dicResult As New Dictionary(Of String, Object)
        Dim db As SQLite
        Dim dsList As New List(Of Dictionary(Of String, Object))
        Dim boolFileExists As Boolean


        'Check if a db file exists in the saves directory
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\" & League.GetSaveName(0) & "edit.db") Then
            boolFileExists = True
        Else
            boolFileExists = False
        End If

        'If no file exists the give an error message
        If boolFileExists = False Then
            dicResult.Add("msg", "Cannot find the file " & My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\" & League.GetSaveName(0) & "edit.db")
            dicResult.Add("ok", False)
        Else
            dicResult.Add("msg", "Your league data has been imported!")
            dicResult.Add("ok", True)
            'Read the db file and import the data
            db = New SQLite(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\" & League.GetSaveName(0) & "edit.db")

            dsList = db.loadDataListSQL("SELECT * FROM Players ORDER BY PlayerID")
            For Each drv As Dictionary(Of String, Object) In dsList

                With PlayerList.Item(drv("PlayerID"))
                    .PlayerID = drv("PlayerID")
                    .SetUniqueID(drv("UniqueID"))
                    .SetFirstName(drv("FirstName"))
                    .SetLastName(drv("LastName"))
                    .Position = drv("Position")
                    .DepthPG = drv("DepthPG")
                    .DepthSG = drv("DepthSG")
                    .DepthSF = drv("DepthSF")
                    .DepthPF = drv("DepthPF")
                    .DepthC = drv("DepthC")
                    .Age = drv("Age")
                    .Country = drv("Country")
                    .SetExperience(drv("ProExperience"), 1)
                    .JerseyNum = drv("JerseyNum")
                    .Height = CInt(drv("Feet") * 12 + drv("Inches"))
                    .SetDisplayHeight(CStr(drv("Feet") & "-" & drv("Inches")))
                    .Weight = drv("Weight")
                    .SetCollege(drv("College"))
                    .DraftRound = drv("DraftRound")
                    .DraftPick = drv("DraftPick")
                    .Motivation = drv("Motivation")
                    .AttitudeC = drv("AttitudeC")
                    .AttitudeO = drv("AttitudeO")
                    .AttitudeT = drv("AttitudeT")
                    .Consistency = drv("Consistency")
                    .Greed = drv("Greed")
                    .Loyalty = drv("Loyalty")
                    .PlayForWinner = drv("PlayForWinner")
                    .PlayingTime = drv("PlayingTime")
                    .Personality = drv("Personality")
                    .Durability = drv("Durability")
                    .WorkEthic = drv("WorkEthic")
                    .DunkRate = drv("DunkRate")
                    .RARate = drv("RARate")
                    .SetPrefPass(drv("Pass"), 1)
                    .SetPrefDriveKick(drv("DriveKick"), 1)
                    .SetPrefDriveShot(drv("DriveShot"), 1)
                    .SetPrefCS(drv("CS"), 1)
                    .SetPrefPullUp(drv("PullUp"), 1)
                    .SetPrefPostUp(drv("PostUp"), 1)
                    .SetLocATB(drv("LocATB"), 1)
                    .SetLocCorner(drv("LocCorner"), 1)
                    .SetLocMidrange(drv("LocMidrange"), 1)
                    .SetLocPaint(drv("LocPaint"), 1)
                    .SetFG_MID(drv("FG_MID"), 1)
                    .SetFT(drv("FT"), 1)
                    .SetFG_ITP(drv("FG_ITP"), 1)
                    .SetFG_RA(drv("FG_RA"), 1)
                    .SetFG_COR(drv("FG_COR"), 1)
                    .SetFG_ATB(drv("FG_ATB"), 1)
                    .SetScoring(drv("Scoring"), 1)
                    .SetPassing(drv("Passing"), 1)
                    .SetHandling(drv("Handling"), 1)
                    .SetOReb(drv("OReb"), 1)
                    .SetDReb(drv("DReb"), 1)
                    .SetBlock(drv("Block"), 1)
                    .SetSteal(drv("Steal"), 1)
                    .SetDefender(drv("Defender"), 1)
                    .SetDiscipline(drv("Discipline"), 1)
                    .SetDrawFoul(drv("DrawFoul"), 1)
                    .SetBballIQ(drv("BBallIQ"), 1)
                    .Endurance = drv("Endurance")
                    .SetPrefPass(drv("Pass"), 2)
                    .SetPrefDriveKick(drv("DriveKick"), 2)
                    .SetPrefDriveShot(drv("DriveShot"), 2)
                    .SetPrefCS(drv("CS"), 2)
                    .SetPrefPullUp(drv("PullUp"), 2)
                    .SetPrefPostUp(drv("PostUp"), 2)
                    .SetLocATB(drv("LocATB"), 2)
                    .SetLocCorner(drv("LocCorner"), 2)
                    .SetLocMidrange(drv("LocMidrange"), 2)
                    .SetLocPaint(drv("LocPaint"), 2)
                    .SetFG_MID(drv("FG_MID_POT"), 2)
                    .SetFT(drv("FT_POT"), 2)
                    .SetFG_ITP(drv("FG_ITP_POT"), 2)
                    .SetFG_RA(drv("FG_RA_POT"), 2)
                    .SetFG_COR(drv("FG_COR_POT"), 2)
                    .SetFG_ATB(drv("FG_ATB_POT"), 2)
                    .SetScoring(drv("Scoring_POT"), 2)
                    .SetPassing(drv("Passing_POT"), 2)
                    .SetHandling(drv("Handling_POT"), 2)
                    .SetOReb(drv("OReb_POT"), 2)
                    .SetDReb(drv("DReb_POT"), 2)
                    .SetBlock(drv("Block_POT"), 2)
                    .SetSteal(drv("Steal_POT"), 2)
                    .SetDefender(drv("Defender_POT"), 2)
                    .SetDiscipline(drv("Discipline_POT"), 2)
                    .SetDrawFoul(drv("DrawFoul_POT"), 2)
                    .SetBballIQ(drv("BBallIQ_POT"), 2)
                    .ContractYears = drv("ContractYears")
                    .ContractYearsLeft = drv("ContractYearsLeft")
                    .SetContractYear(drv("ContractYear1"), 1)
                    .SetContractYear(drv("ContractYear2"), 2)
                    .SetContractYear(drv("ContractYear3"), 3)
                    .SetContractYear(drv("ContractYear4"), 4)
                    .SetContractYear(drv("ContractYear5"), 5)
                    .SetContractYear(drv("ContractYear6"), 6)
                    .SetContractYear(drv("ContractYear7"), 7)
                    .SetOptionType(drv("OptionYear1"), 1)
                    .SetOptionType(drv("OptionYear2"), 2)
                    .SetOptionType(drv("OptionYear3"), 3)
                    .SetOptionType(drv("OptionYear4"), 4)
                    .SetOptionType(drv("OptionYear5"), 5)
                    .SetOptionType(drv("OptionYear6"), 6)
                    .SetOptionType(drv("OptionYear7"), 7)
                    .Exception = drv("Exception")
                    .BirdYears = drv("BirdYears")
                    .RightsHeld = drv("RightsHeld")
                End With
            Next

            dsList = db.loadDataListSQL("SELECT * FROM Coaches ORDER BY CoachID")
            For Each drv As Dictionary(Of String, Object) In dsList
                With NonPlayerList.Item(drv("CoachID"))
                    .SetFirstName(drv("FirstName"))
                    .SetLastName(drv("LastName"))
                    .CoachLevel = drv("Level")
                    .Age = drv("CoachAge")
                    .FullCtD = drv("CoachPrefFullCtD")
                    .ZoneD = drv("CoachPrefHalfCtZoneD")
                    .DefIntesity = drv("CoachPrefPressure")
                    .OffPace = drv("CoachPrefTempo")
                    .Rotation = drv("CoachPrefRotation")
                    .PlayerPref = drv("CoachPrefPlayers")
                    .CrashOffReb = drv("CoachPrefCrashOReb")
                    .CrashDefReb = drv("CoachPrefCrashDReb")
                    .Personality = drv("Personality")
                    .SetStrategy(drv("Strategy"), 1)
                    .SetStrategy(drv("Strategy_POT"), 2)
                    .SetEvalOff(drv("EvalOff"), 1)
                    .SetEvalDef(drv("EvalDef"), 1)
                    .SetEvalPot(drv("EvalPot"), 1)
                    .SetEvalOff(drv("EvalOff_POT"), 2)
                    .SetEvalDef(drv("EvalDef_POT"), 2)
                    .SetEvalPot(drv("EvalPot_POT"), 2)
                    .SetDevPlayer(drv("DevPlayers"), 1)
                    .SetDevPlayer(drv("DevPlayers_POT"), 2)
                    .Attitude = drv("CoachAttitude")
                    .Greed = drv("CoachGreed")
                End With
            Next

            dsList = db.loadDataListSQL("SELECT * FROM Teams ORDER BY TeamID")
            For Each drv As Dictionary(Of String, Object) In dsList
                If drv("TeamID") <= League.NumTeams Or drv("TeamID") > 32 Then
                    With TeamList.Item(drv("TeamID"))
                        .SetCityName(drv("CityName"))
                        .SetTeamName(drv("TeamName"))
                        .SetTeamAbbrev(drv("TeamAbbrev"))
                        .SetArena(drv("Arena"))
                        .Capacity = drv("Capacity")
                        .YearBuilt = drv("YearBuilt")
                        .ExecutiveSeats = drv("ExecutiveSeats")
                        .TeamFansPct = drv("TeamFansPct")
                        .SetOwnerName(drv("OwnerName"))
                        .TeamWins = drv("TeamWins")
                        .TeamLosses = drv("TeamLosses")
                        .TeamChampionships = drv("TeamChampionships")
                        .TeamPlayoffs = drv("TeamPlayoffs")
                    End With
                End If
            Next

            db.Dispose()
        End If

        Return dicResult
    End Function

    Function loadExportOther(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim db2 As SQLite
        Dim result As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)
        Dim strSQL As String

        Dim dicResult As New Dictionary(Of String, Object)

        'Check that there is a DB directory in the saves directory - create if it doesn't
        If Dir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\", vbDirectory) = "" Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\")
        End If
        'Check that there isn't a boxedit.db file in the saves directory - if there is then delete it
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\" & League.GetSaveName(0) & "boxedit.db") Then
            Kill(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\" & League.GetSaveName(0) & "boxedit.db")
        End If
        'Copy the boxeditor.db file to the saves directory
        FileCopy(My.Application.Info.DirectoryPath & "\app\data\boxeditor.db", My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\" & League.GetSaveName(0) & "boxedit.db")
        db2 = New SQLite(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\" & League.GetSaveName(0) & "boxedit.db")

        'export schedule and boxscore data
        For intIdx As Integer = 107 To 365
            For intSched As Integer = 1 To ScheduleList(intIdx).Count
                With ScheduleList(intIdx).Item(intSched)
                    'Check to make sure teams with invalid numbers don't get entered in here
                    If .Home > 0 And .Home <= League.NumTeams And .Visitor > 0 And .Visitor <= League.NumTeams Then
                        result = New List(Of insertParameterSQLite)
                        result.Add(New insertParameterSQLite With {.name = "@GameNo", .value = ScheduleList(intIdx).Item(intSched).GameNo})
                        result.Add(New insertParameterSQLite With {.name = "@Day", .value = ConvertFullDate(ScheduleList(intIdx).Item(intSched).GameDate, False)})
                        result.Add(New insertParameterSQLite With {.name = "@Visitor", .value = TeamList.Item(ScheduleList(intIdx).Item(intSched).Visitor).GetCityName & " " & TeamList.Item(ScheduleList(intIdx).Item(intSched).Visitor).GetTeamName})
                        result.Add(New insertParameterSQLite With {.name = "@Home", .value = TeamList.Item(ScheduleList(intIdx).Item(intSched).Home).GetCityName & " " & TeamList.Item(ScheduleList(intIdx).Item(intSched).Home).GetTeamName})
                        If .HomeScore > 0 Then 'If the game has been played, export box score and stats data
                            result.Add(New insertParameterSQLite With {.name = "@HomeScore", .value = ScheduleList(intIdx).Item(intSched).HomeScore})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorScore", .value = ScheduleList(intIdx).Item(intSched).VisitorScore})
                            result.Add(New insertParameterSQLite With {.name = "@Attendance", .value = ScheduleList(intIdx).Item(intSched).Attendance})
                            result.Add(New insertParameterSQLite With {.name = "@POTG", .value = PlayerList.Item(ScheduleList(intIdx).Item(intSched).POTG).GetFirstName & " " & PlayerList.Item(ScheduleList(intIdx).Item(intSched).POTG).GetLastName})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorHighPointsPlayer", .value = PlayerList.Item(ScheduleList(intIdx).Item(intSched).VisitorHighPointsPlayer).GetFirstName & " " & PlayerList.Item(ScheduleList(intIdx).Item(intSched).VisitorHighPointsPlayer).GetLastName})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorHighPoints", .value = ScheduleList(intIdx).Item(intSched).VisitorHighPoints})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorHighReboundsPlayer", .value = PlayerList.Item(ScheduleList(intIdx).Item(intSched).VisitorHighReboundsPlayer).GetFirstName & " " & PlayerList.Item(ScheduleList(intIdx).Item(intSched).VisitorHighReboundsPlayer).GetLastName})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorHighRebounds", .value = ScheduleList(intIdx).Item(intSched).VisitorHighRebounds})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorHighAssistsPlayer", .value = PlayerList.Item(ScheduleList(intIdx).Item(intSched).VisitorHighAssistsPlayer).GetFirstName & " " & PlayerList.Item(ScheduleList(intIdx).Item(intSched).VisitorHighAssistsPlayer).GetLastName})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorHighAssists", .value = ScheduleList(intIdx).Item(intSched).VisitorHighAssists})
                            result.Add(New insertParameterSQLite With {.name = "@HomeHighPointsPlayer", .value = PlayerList.Item(ScheduleList(intIdx).Item(intSched).HomeHighPointsPlayer).GetFirstName & " " & PlayerList.Item(ScheduleList(intIdx).Item(intSched).HomeHighPointsPlayer).GetLastName})
                            result.Add(New insertParameterSQLite With {.name = "@HomeHighPoints", .value = ScheduleList(intIdx).Item(intSched).HomeHighPoints})
                            result.Add(New insertParameterSQLite With {.name = "@HomeHighReboundsPlayer", .value = PlayerList.Item(ScheduleList(intIdx).Item(intSched).HomeHighReboundsPlayer).GetFirstName & " " & PlayerList.Item(ScheduleList(intIdx).Item(intSched).HomeHighReboundsPlayer).GetLastName})
                            result.Add(New insertParameterSQLite With {.name = "@HomeHighRebounds", .value = ScheduleList(intIdx).Item(intSched).HomeHighRebounds})
                            result.Add(New insertParameterSQLite With {.name = "@HomeHighAssistsPlayer", .value = PlayerList.Item(ScheduleList(intIdx).Item(intSched).HomeHighAssistsPlayer).GetFirstName & " " & PlayerList.Item(ScheduleList(intIdx).Item(intSched).HomeHighAssistsPlayer).GetLastName})
                            result.Add(New insertParameterSQLite With {.name = "@HomeHighAssists", .value = ScheduleList(intIdx).Item(intSched).HomeHighAssists})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorQ1", .value = ScheduleList(intIdx).Item(intSched).VisitorQ1})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorQ2", .value = ScheduleList(intIdx).Item(intSched).VisitorQ2})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorQ3", .value = ScheduleList(intIdx).Item(intSched).VisitorQ3})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorQ4", .value = ScheduleList(intIdx).Item(intSched).VisitorQ4})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorOT", .value = ScheduleList(intIdx).Item(intSched).VisitorQOT})
                            result.Add(New insertParameterSQLite With {.name = "@HomeQ1", .value = ScheduleList(intIdx).Item(intSched).HomeQ1})
                            result.Add(New insertParameterSQLite With {.name = "@HomeQ2", .value = ScheduleList(intIdx).Item(intSched).HomeQ2})
                            result.Add(New insertParameterSQLite With {.name = "@HomeQ3", .value = ScheduleList(intIdx).Item(intSched).HomeQ3})
                            result.Add(New insertParameterSQLite With {.name = "@HomeQ4", .value = ScheduleList(intIdx).Item(intSched).HomeQ4})
                            result.Add(New insertParameterSQLite With {.name = "@HomeOT", .value = ScheduleList(intIdx).Item(intSched).HomeQOT})
                        Else 'This game has not been played (or simmed), so enter only schedule data
                            result.Add(New insertParameterSQLite With {.name = "@HomeScore", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorScore", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@Attendance", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@POTG", .value = ""})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorHighPointsPlayer", .value = ""})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorHighPoints", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorHighReboundsPlayer", .value = ""})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorHighRebounds", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorHighAssistsPlayer", .value = ""})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorHighAssists", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@HomeHighPointsPlayer", .value = ""})
                            result.Add(New insertParameterSQLite With {.name = "@HomeHighPoints", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@HomeHighReboundsPlayer", .value = ""})
                            result.Add(New insertParameterSQLite With {.name = "@HomeHighRebounds", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@HomeHighAssistsPlayer", .value = ""})
                            result.Add(New insertParameterSQLite With {.name = "@HomeHighAssists", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorQ1", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorQ2", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorQ3", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorQ4", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@VisitorOT", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@HomeQ1", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@HomeQ2", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@HomeQ3", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@HomeQ4", .value = 0})
                            result.Add(New insertParameterSQLite With {.name = "@HomeOT", .value = 0})
                        End If
                        strSQL = "INSERT INTO Schedule (GameNo, Day, Visitor, Home, HomeScore, VisitorScore, Attendance, POTG, VisitorHighPointsPlayer, VisitorHighPoints, VisitorHighReboundsPlayer, VisitorHighRebounds, VisitorHighAssistsPlayer, VisitorHighAssists, HomeHighPointsPlayer, HomeHighPoints, HomeHighReboundsPlayer, HomeHighRebounds, HomeHighAssistsPlayer, HomeHighAssists, VisitorQ1, VisitorQ2, VisitorQ3, VisitorQ4, VisitorOT, HomeQ1, HomeQ2, HomeQ3, HomeQ4, HomeOT) VALUES (@GameNo, @Day, @Visitor, @Home, @HomeScore, @VisitorScore, @Attendance, @POTG, @VisitorHighPointsPlayer, @VisitorHighPoints, @VisitorHighReboundsPlayer, @VisitorHighRebounds, @VisitorHighAssistsPlayer, @VisitorHighAssists, @HomeHighPointsPlayer, @HomeHighPoints, @HomeHighReboundsPlayer, @HomeHighRebounds, @HomeHighAssistsPlayer, @HomeHighAssists, @VisitorQ1, @VisitorQ2, @VisitorQ3, @VisitorQ4, @VisitorOT, @HomeQ1, @HomeQ2, @HomeQ3, @HomeQ4, @HomeOT)"
                        db2.preparedInsert(strSQL, result)
                    End If
                End With
            Next
        Next

        'moves data to player game tracking db
        For intIdx As Integer = 1 To PlayerList.Count
            For intSt As Integer = 1 To PlayerList.Item(intIdx).clsGameStatsList.Count
                result = New List(Of insertParameterSQLite)
                result.Add(New insertParameterSQLite With {.name = "@GameNo", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).GetGameID})
                result.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).PlayerID})
                result.Add(New insertParameterSQLite With {.name = "@Minutes", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).Minutes})
                result.Add(New insertParameterSQLite With {.name = "@FGA", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).FGA})
                result.Add(New insertParameterSQLite With {.name = "@FGM", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).FGM})
                result.Add(New insertParameterSQLite With {.name = "@FTA", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).FTA})
                result.Add(New insertParameterSQLite With {.name = "@FTM", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).FTM})
                result.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).FG3PA})
                result.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).FG3PM})
                result.Add(New insertParameterSQLite With {.name = "@Points", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).Points})
                result.Add(New insertParameterSQLite With {.name = "@Assists", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).Assists})
                result.Add(New insertParameterSQLite With {.name = "@ORebs", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).ORebs})
                result.Add(New insertParameterSQLite With {.name = "@DRebs", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).DRebs})
                result.Add(New insertParameterSQLite With {.name = "@Steals", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).Steals})
                result.Add(New insertParameterSQLite With {.name = "@Blocks", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).Blocks})
                result.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).Turnovers})
                result.Add(New insertParameterSQLite With {.name = "@Fouls", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).Fouls})
                result.Add(New insertParameterSQLite With {.name = "@PlusMinus", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).PlusMinus})
                result.Add(New insertParameterSQLite With {.name = "@Position", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).Position})
                result.Add(New insertParameterSQLite With {.name = "@Starter", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).Starter})
                result.Add(New insertParameterSQLite With {.name = "@StartingPosition", .value = PlayerList.Item(intIdx).clsGameStatsList.Item(intSt).StartingPosition})

                strSQL = "INSERT INTO BoxScore (GameNo, PlayerID, Minutes, FGA, FGM, FTA, FTM, FG3PA, FG3PM, Points, Assists, ORebs, DRebs, Steals, Blocks, Turnovers, Fouls, PlusMinus, Position, Starter, StartingPosition) VALUES (@GameNo, @PlayerID, @Minutes, @FGA, @FGM, @FTA, @FTM, @FG3PA, @FG3PM, @Points, @Assists, @ORebs, @DRebs, @Steals, @Blocks, @Turnovers, @Fouls, @PlusMinus, @Position, @Starter, @StartingPosition)"
                db2.preparedInsert(strSQL, result)
            Next
        Next

        db2.Dispose()

        dicResult.Add("msg", "Your export is complete and can be found at " & My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\DB\" & League.GetSaveName(0) & "boxedit.db")

        Return dicResult


    End Function

End Class
