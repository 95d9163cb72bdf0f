' Backs a page for picking a team, then a player, and editing that player's bio, photo, shooting
' tendencies and ratings. OnLoadEnd fills the header and both dropdowns, and loadTeamPlayers
' rebuilds the player dropdown for a chosen team. loadEditPlayer or loadNewPlayer sets iPID, and
' loadSavePlayer then writes the submitted form back to PlayerList at that same index, so a save
' must follow one of them. The three fields carry state between these calls. A photo picked with
' loadChangePhoto is applied on save until the next loadEditPlayer resets it.
Imports System.Text
Imports ElectricUI

Public Class editplayer
    Inherits BasePageHandler
    Implements ICustomPageBackground

#Region "Variables"
    ''' <summary>
    ''' Index into PlayerList of the player being edited. loadEditPlayer sets it from the selection
    ''' and loadNewPlayer sets it to Count + 1. loadSavePlayer reads it without checking it.
    ''' </summary>
    Dim iPID As Integer
    ''' <summary>
    ''' File name picked in the photo dialog, or "notset" after loadEditPlayer. That value tells
    ''' loadSavePlayer to keep the player's current photo.
    ''' </summary>
    Dim sPhotoChosen As String
    ''' <summary>
    ''' Team filter for getPlayers: 0 lists every player, and any other value lists only that team's
    ''' roster.
    ''' </summary>
    Dim iTeamChosen As Integer
#End Region

#Region "General"
    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As Specialized.NameValueCollection)
        'This runs after your custom page has been loaded. You still have full access to the webui object.
        sActiveForm = "Edit Player"

    End Sub

    'This function is called once new context has been created (next page is loaded and we create a new javascript function).
    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

        'The javascript engine has been created.
        'You still have access to the currently loaded page so run whatever modifications you need to make before ElectricUI
        'starts parsing anything.

    End Sub


    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As Specialized.NameValueCollection)
        'This runs after the new page HTML has been loaded and parsed. In this exmaple we will change the title based on selection.
        Dim sLeagueName As String, sToday As String

        sLeagueName = League.GetLeagueName(League.LeagueLoaded)
        ' The logo image is added to the header only when its file exists on disk; otherwise the
        ' header shows the league name as plain text.
        If fileExists(League.GetLogoPath & League.GetLeagueLogoPath(League.LeagueLoaded)) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & "> " & sLeagueName)
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If

        sToday = GetToday()
        webui.setRightWindowRegion(sToday)

        iTeamChosen = 0

        webui.html("#ddselecttm", getTeams())
        webui.html("#ddselectpyr", getPlayers())
    End Sub

    'This occurs once the page is about to be closed. Use this time to destroy anything needed.
    Public Overrides Sub CloseDown(ByVal webui As WebUI)

    End Sub

    'this occurs just before the page is closed. Use it if you need to prevent the page from closing, for example when trying to quit
    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub

    'This will be used to set to change the background of the page. No javascript will run on the page when this property is set. [Optional]
    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return ("app://backgrounds/bg.png")
    End Function
#End Region


#Region "'User Defined Functions"
    ''' <summary>
    ''' Builds the team dropdown HTML: an "ALL PLAYERS" entry with value 0, then up to three groups
    ''' of teams split by dividers. Each group is sorted by "City Team" name, and each item's
    ''' data-value is the team ID.
    ''' </summary>
    Private Function getTeams()
        Dim i As Integer, j As Integer
        Dim item() As String
        Dim iTeamID() As Integer
        Dim sTeamList As New StringBuilder
        ' Both arrays run from index 0 to 73 and are used from 1. Index 0 stays unused, so each
        ' group can hold at most 73 teams.
        ReDim item(73), iTeamID(73)

        ' Clears both arrays before the first group fills them.
        For i = 1 To 73
            item(i) = ""
            iTeamID(i) = 0
        Next i

        Dim iHold As Integer, iSwap As Integer, sHold As String

        ' First group: TeamList positions 1 to League.NumTeams. NumTeams must not exceed 73, or
        ' item(iHold) runs past the array bound.
        For i = 1 To League.NumTeams
            iHold = iHold + 1
            item(iHold) = TeamList(i).GetCityName & " " & TeamList(i).GetTeamName
            iTeamID(iHold) = TeamList(i).TeamID
        Next i

        ' Bubble sort on the display names. Every swap also swaps iTeamID at the same positions,
        ' so each name keeps its ID. For example, "Boston X" and "Atlanta Y" at positions 1 and 2
        ' trade places together with their IDs.
        For i = 1 To iHold
            For j = 1 To iHold - 1
                If item(j) > item(j + 1) Then
                    sHold = item(j)
                    item(j) = item(j + 1)
                    item(j + 1) = sHold
                    iSwap = iTeamID(j)
                    iTeamID(j) = iTeamID(j + 1)
                    iTeamID(j + 1) = iSwap
                End If
            Next j
        Next i

        ' The value 0 here is what loadTeamPlayers stores in iTeamChosen to mean "no team filter".
        sTeamList.Append("<div Class='item' data-value='" & 0 & "'> -- ALL PLAYERS -- </div>")
        sTeamList.Append("<div class='ui divider'></div>")
        For i = 1 To iHold
            sHold = item(i) & " "
            ' The logo is fetched with TeamList(iTeamID(i)), so this relies on each team's ID
            ' being equal to its position in TeamList.
            sTeamList.Append("<div Class='item' data-value='" & iTeamID(i) & "'><image src='disk://graphics/logos/" & TeamList(iTeamID(i)).GetLogoPath & "'> " & sHold & "</div>")
        Next i

        ' Clears the arrays and restarts iHold at 0 so the second group is counted and sorted on
        ' its own.
        For i = 1 To 73
            item(i) = ""
            iTeamID(i) = 0
        Next i
        iHold = 0
        ' Second group: exactly 32 teams at TeamList positions 33 to 64, whatever NumTeams is.
        For i = 1 To 32
            iHold = iHold + 1
            item(iHold) = TeamList(i + 32).GetCityName & " " & TeamList(i + 32).GetTeamName
            iTeamID(iHold) = TeamList(i + 32).TeamID
        Next i
        For i = 1 To iHold
            For j = 1 To iHold - 1
                If item(j) > item(j + 1) Then
                    sHold = item(j)
                    item(j) = item(j + 1)
                    item(j + 1) = sHold
                    iSwap = iTeamID(j)
                    iTeamID(j) = iTeamID(j + 1)
                    iTeamID(j + 1) = iSwap
                End If
            Next j
        Next i
        sTeamList.Append("<div class='ui divider'></div>")
        For i = 1 To iHold
            sHold = item(i) & " "
            sTeamList.Append("<div Class='item' data-value='" & iTeamID(i) & "'><image src='disk://graphics/logos/" & TeamList(iTeamID(i)).GetLogoPath & "'> " & sHold & "</div>")
        Next i


        ' Third group: added only when the league does not ignore foreign teams.
        If League.IgnoreForeign = False Then
            For i = 1 To 73
                item(i) = ""
                iTeamID(i) = 0
            Next i
            iHold = 0
            ' 72 teams at TeamList positions 65 to 136. This fits under the array bound of 73.
            For i = 1 To 72
                iHold = iHold + 1
                item(iHold) = TeamList(i + 64).GetCityName & " " & TeamList(i + 64).GetTeamName
                iTeamID(iHold) = TeamList(i + 64).TeamID
            Next i
            For i = 1 To iHold
                For j = 1 To iHold - 1
                    If item(j) > item(j + 1) Then
                        sHold = item(j)
                        item(j) = item(j + 1)
                        item(j + 1) = sHold
                        iSwap = iTeamID(j)
                        iTeamID(j) = iTeamID(j + 1)
                        iTeamID(j + 1) = iSwap
                    End If
                Next j
            Next i
            sTeamList.Append("<div class='ui divider'></div>")
            For i = 1 To iHold
                sHold = item(i) & " "
                sTeamList.Append("<div Class='item' data-value='" & iTeamID(i) & "'><image src='disk://graphics/logos/" & TeamList(iTeamID(i)).GetLogoPath & "'> " & sHold & "</div>")
            Next i
        End If
        Return sTeamList.ToString()

    End Function

    ''' <summary>
    ''' Builds the player dropdown HTML from PlayerList, filtered by iTeamChosen. Entries read
    ''' "Last, First (ABBR)" and are sorted by that text; each item's data-value is the player ID.
    ''' </summary>
    Private Function getPlayers()
        Dim i As Integer, y As Integer
        Dim sHold As String
        Dim item() As String
        Dim iPlayerID() As Integer
        Dim sPlayerList As New StringBuilder
        ' One slot per player plus the unused index 0. The arrays are filled from 1 up to i, the
        ' number of players kept.
        ReDim item(PlayerList.Count + 0), iPlayerID(PlayerList.Count + 0)

        i = 0
        Dim player As clsPlayer
        ' Unfiltered branch: every player except those whose last name is exactly "rookie".
        If iTeamChosen = 0 Then
            For y = 1 To PlayerList.Count
                player = PlayerList.Item(y)
                If Not player.GetLastName() = "rookie" Then
                    i = i + 1
                    sHold = player.GetLastName() & ", " & player.GetFirstName()
                    ' Team IDs 1 to 499 get the team abbreviation and ID 500 gets "(DRAFT)". Any
                    ' other ID, such as 0, gets no suffix.
                    If player.TeamID > 0 And player.TeamID < 500 Then
                        sHold = sHold & " (" & TeamList.Item(player.TeamID).GetTeamAbbrev & ")"
                    ElseIf player.TeamID = 500 Then
                        sHold = sHold & " (DRAFT)"
                    End If
                    item(i) = sHold
                    iPlayerID(i) = player.PlayerID
                End If
                player = Nothing
            Next y
        Else
            Dim question As clsPlayer
            For y = 1 To PlayerList.Count
                question = PlayerList.Item(y)
                ' Filtered branch: only players on the chosen team, with no "rookie" exclusion.
                ' The abbreviation is always added because the chosen ID came from the team list.
                If question.TeamID = iTeamChosen Then
                    i = i + 1
                    sHold = question.GetLastName() & ", " & question.GetFirstName()
                    sHold = sHold & " (" & TeamList.Item(question.TeamID).GetTeamAbbrev & ")"
                    item(i) = sHold
                    iPlayerID(i) = question.PlayerID
                End If
                question = Nothing
            Next y
        End If

        Dim iHold As Integer
        ' Bubble sort on the full display text, which is last name first. So "Adams, Zed (BOS)"
        ' sorts before "Baker, Al (ATL)". iPlayerID is swapped in step to keep IDs aligned.
        For y = 1 To i
            For j As Integer = 1 To i - 1
                If item(j) > item(j + 1) Then
                    sHold = item(j)
                    item(j) = item(j + 1)
                    item(j + 1) = sHold
                    iHold = iPlayerID(j)
                    iPlayerID(j) = iPlayerID(j + 1)
                    iPlayerID(j + 1) = iHold
                End If
            Next
        Next

        For y = 1 To i
            ' Each item's data-value is the player's ID, and the visible text is the sorted
            ' display string.
            sPlayerList.Append("<div class='item' data-value='" & iPlayerID(y) & "'>" & item(y) & "</div>")
        Next

        Return sPlayerList.ToString()
    End Function
#End Region

#Region "Button Action Functions"
    ''' <summary>
    ''' Lets the user choose a photo file and previews it. The result is kept in sPhotoChosen for
    ''' loadSavePlayer instead of being returned.
    ''' </summary>
    Public Function loadChangePhoto(ByVal webui As WebUI, jsonObj As Object)
        Dim strname As String = ""

        ' OpenFileDialog is a Windows Forms dialog, so it is created and shown inside the callback
        ' run on the UI thread.
        webui.runOnUIThread(Sub()
                                Dim OFD As New OpenFileDialog

                                OFD.InitialDirectory = My.Application.Info.DirectoryPath + "\app\disk\graphics\players\fac\"
                                OFD.Title = "Available Photos"
                                OFD.Filter = "DDS:PB 2022 Photo Files|*.png; *.jpg; *.gif"
                                If OFD.ShowDialog <> System.Windows.Forms.DialogResult.Cancel Then
                                    strname = OFD.SafeFileName ' returns fielname only without path
                                    sPhotoChosen = strname
                                    webui.html("#imgeditpic", "<img src='disk://graphics/players/fac/" + strname & "' style='max-width:185px; max-height:135px;'>")
                                End If
                            End Sub)
        ' The JS caller gets no data back; the visible change is the preview HTML set inside the
        ' callback.
        Return Nothing

    End Function

    ''' <summary>
    ''' Reads the team ID chosen in the team dropdown ("i1"), stores it as the filter and rebuilds
    ''' the player dropdown.
    ''' </summary>
    Public Function loadTeamPlayers(ByVal webui As WebUI, jsonObj As Object)
        iTeamChosen = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i1"))
        webui.html("#ddselectpyr", getPlayers())
        Return Nothing

    End Function

    ''' <summary>
    ''' Loads player "i1" into the form. It sets iPID, resets the photo choice, shows the photo and
    ''' jersey previews, and returns a dictionary of every editable field to the JS caller.
    ''' </summary>
    Public Function loadEditPlayer(ByVal webui As WebUI, jsonObj As Object)
        Dim infoToSend As New Dictionary(Of String, Object)
        Dim pplyr As clsPlayer
        Dim sPhoto As String, sJersey As String

        iPID = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i1"))
        ' The received ID is used directly as the PlayerList index. This matches the data-value
        ' that getPlayers emits only if each player's ID equals its position.
        pplyr = PlayerList.Item(iPID)

        ' The sentinel means the save keeps the stored photo unless loadChangePhoto picks a new
        ' one after this call.
        sPhotoChosen = "notset"
        sPhoto = "disk://graphics/players/" & pplyr.GetPhoto
        ' A jersey image is layered only for face photos ("fac/" prefix) or the default photo. A
        ' team-specific jersey is used for team IDs 1 to 499, and FA.png is used otherwise.
        ' Substring(0, 4) requires the photo string to have at least 4 characters, and VB's Or
        ' evaluates both sides.
        If pplyr.GetPhoto.Substring(0, 4) = "fac/" Or pplyr.GetPhoto = "default.png" Then
            If pplyr.TeamID > 0 And pplyr.TeamID < 500 Then
                sJersey = "disk://graphics/players/jerseys/" & TeamList.Item(pplyr.TeamID).GetLogoPath
            Else
                sJersey = "disk://graphics/players/jerseys/FA.png"
            End If
        Else
            sJersey = ""
        End If

        infoToSend.Add("first", pplyr.GetFirstName())
        infoToSend.Add("last", pplyr.GetLastName())
        infoToSend.Add("age", pplyr.Age)
        infoToSend.Add("pos", pplyr.Position)
        infoToSend.Add("jersey", pplyr.JerseyNum)
        ' Height is stored in inches and sent as feet and inches. For example, 79 gives Int(79/12)
        ' = 6 feet and 79 - 72 = 7 inches.
        infoToSend.Add("feet", Int(pplyr.Height / 12))
        infoToSend.Add("inch", pplyr.Height - (Int(pplyr.Height / 12) * 12))
        infoToSend.Add("wt", pplyr.Weight)
        infoToSend.Add("college", pplyr.GetCollege())
        infoToSend.Add("country", pplyr.Country)
        infoToSend.Add("personality", pplyr.Destiny)
        ' The form gets only a yes/no injury flag, derived from a nonzero InjuryID.
        If pplyr.InjuryID > 0 Then infoToSend.Add("injured", True) Else infoToSend.Add("injured", False)

        ' Tendency and shooting values come from slot 1 and are sent under plain keys.
        infoToSend.Add("pspass", pplyr.GetPrefPass(1))
        infoToSend.Add("psdrvpas", pplyr.GetPrefDriveKick(1))
        infoToSend.Add("psdrvsht", pplyr.GetPrefDriveShot(1))
        infoToSend.Add("pspost", pplyr.GetPrefPostUp(1))
        infoToSend.Add("pspull", pplyr.GetPrefPullUp(1))
        infoToSend.Add("pscs", pplyr.GetPrefCS(1))

        infoToSend.Add("frpost", pplyr.GetLocPaint(1))
        infoToSend.Add("frmid", pplyr.GetLocMidrange(1))
        infoToSend.Add("frcor", pplyr.GetLocCorner(1))
        infoToSend.Add("fratb", pplyr.GetLocATB(1))

        infoToSend.Add("dunkrate", pplyr.DunkRate)

        infoToSend.Add("fgra", pplyr.GetFG_RA(1))
        infoToSend.Add("fgitp", pplyr.GetFG_ITP(1))
        infoToSend.Add("fgmid", pplyr.GetFG_MID(1))
        infoToSend.Add("fgcor", pplyr.GetFG_COR(1))
        infoToSend.Add("fgatb", pplyr.GetFG_ATB(1))
        infoToSend.Add("ft", pplyr.GetFT(1))
        infoToSend.Add("scr", pplyr.GetScoring(1))
        infoToSend.Add("pas", pplyr.GetPassing(1))
        infoToSend.Add("hdl", pplyr.GetHandling(1))
        infoToSend.Add("orb", pplyr.GetOReb(1))
        infoToSend.Add("drb", pplyr.GetDReb(1))
        infoToSend.Add("blk", pplyr.GetBlock(1))
        infoToSend.Add("stl", pplyr.GetSteal(1))
        infoToSend.Add("def", pplyr.GetDefender(1))
        infoToSend.Add("drfl", pplyr.GetDrawFoul(1))
        infoToSend.Add("iq", pplyr.GetBballIQ(1))

        ' The same ratings from slot 2 are sent under keys ending in "p". loadSavePlayer reads
        ' these back as ratings 28 to 43.
        infoToSend.Add("fgrap", pplyr.GetFG_RA(2))
        infoToSend.Add("fgitpp", pplyr.GetFG_ITP(2))
        infoToSend.Add("fgmidp", pplyr.GetFG_MID(2))
        infoToSend.Add("fgcorp", pplyr.GetFG_COR(2))
        infoToSend.Add("fgatbp", pplyr.GetFG_ATB(2))
        infoToSend.Add("ftp", pplyr.GetFT(2))
        infoToSend.Add("scrp", pplyr.GetScoring(2))
        infoToSend.Add("pasp", pplyr.GetPassing(2))
        infoToSend.Add("hdlp", pplyr.GetHandling(2))
        infoToSend.Add("orbp", pplyr.GetOReb(2))
        infoToSend.Add("drbp", pplyr.GetDReb(2))
        infoToSend.Add("blkp", pplyr.GetBlock(2))
        infoToSend.Add("stlp", pplyr.GetSteal(2))
        infoToSend.Add("defp", pplyr.GetDefender(2))
        infoToSend.Add("drflp", pplyr.GetDrawFoul(2))
        infoToSend.Add("iqp", pplyr.GetBballIQ(2))

        webui.html("#imgeditpic", "<img src='" + sPhoto & "' style='max-width:185px; max-height:135px;'>")
        ' When sJersey is empty, the clothes preview gets an img with an empty src.
        webui.html("#imgeditclothes", "<img src='" + sJersey & "' style='max-width:185px; max-height:135px;'>")
        pplyr = Nothing


        'send the data back to the js caller
        Return infoToSend
    End Function

    ''' <summary>
    ''' Starts a new player: it sets iPID to the next PlayerList index, runs the rookie generator
    ''' with a random value, refreshes the player dropdown and returns the new pid.
    ''' </summary>
    Public Function loadNewPlayer(ByVal webui As WebUI, jsonObj As Object)
        Dim infoToSend As New Dictionary(Of String, Object)
        Dim dplayer As New CRookieGen
        Dim newPlayer As New clsPlayer

        ' Set before generation, so a later loadSavePlayer fetches PlayerList.Item(Count + 1).
        ' That entry must exist by then.
        iPID = PlayerList.Count + 1
        Dim rand As Integer = RandomRange(1, 5)

        'Step 2) Generate player

        dplayer.FictionalDLPlayer(rand)

        ' Rebuilt after generation so the list reflects PlayerList as it stands now, still under
        ' the current team filter.
        webui.html("#ddselectpyr", getPlayers())
        infoToSend.Add("pid", iPID)

        'send the data back to the js caller
        'json allows the interop between c# and js to handle most known datatypes
        Return infoToSend


    End Function

    ''' <summary>
    ''' Writes the submitted form to the player at iPID. When League.DynamicRatings is False, it
    ''' also rebuilds rating slots 3 and 4 from slots 1 and 2 and rescales them for the league's
    ''' rating mode. It returns the pid.
    ''' </summary>
    Public Function loadSavePlayer(ByVal webui As WebUI, jsonObj As Object)
        Dim infoToSend As New Dictionary(Of String, Object)
        ' ratings is indexed 0 to 43 and used from 1, matching the 43 rating keys read below.
        Dim ratings(43) As Integer, bInjured As Boolean, iHold As Double, iRnd As Integer

        Dim destiny As Integer, firstname As String, lastname As String, age As String, jerseyNum As Integer, position As Integer, college As String, feet As Integer
        Dim inches As Integer, weight As Integer, country As Integer, y As Integer

        ' Key layout: p1 personality, i1 country, s1/s2 first/last name, i2 age, i3 jersey number,
        ' i4 position, s3 college, i5/i6 feet/inches, i7 weight.
        destiny = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "p1"))
        country = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i1"))
        firstname = CStr(HelperLib.getValueFromJSDataObject(jsonObj, "s1"))
        lastname = CStr(HelperLib.getValueFromJSDataObject(jsonObj, "s2"))
        age = CStr(HelperLib.getValueFromJSDataObject(jsonObj, "i2"))
        jerseyNum = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i3"))
        position = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i4"))
        college = CStr(HelperLib.getValueFromJSDataObject(jsonObj, "s3"))
        feet = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i5"))
        inches = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i6"))
        weight = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i7"))

        ' Keys i8 to i50 fill ratings(1) to ratings(43); for example, key "i8" lands in ratings(1)
        ' and "i50" in ratings(43).
        For y = 1 To 43
            ratings(y) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i" & (y + 7)))
        Next y

        bInjured = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "bInjured"))

        ' Fetches the player chosen by the last loadEditPlayer or loadNewPlayer. If neither ran,
        ' iPID is still 0.
        Dim bPlayer As clsPlayer = PlayerList.Item(iPID)
        bPlayer.SetFirstName(firstname)
        bPlayer.SetLastName(lastname)
        bPlayer.Country = country
        bPlayer.Age = CInt(age)
        bPlayer.JerseyNum = jerseyNum
        bPlayer.Position = position
        bPlayer.SetCollege(college)
        ' For example, 6 feet 7 inches stores Height 79 and display height "6-7".
        bPlayer.Height = (feet * 12) + inches
        bPlayer.SetDisplayHeight(CStr(feet) & "-" & CStr(inches))
        bPlayer.Weight = weight
        bPlayer.Destiny = destiny

        ' Ratings 1 to 6 are the six play-style tendencies. They are written with the same value
        ' to both slot 1 and slot 2.
        For y = 1 To 2
            bPlayer.SetPrefPass(ratings(1), y)
            bPlayer.SetPrefDriveKick(ratings(2), y)
            bPlayer.SetPrefDriveShot(ratings(3), y)
            bPlayer.SetPrefPostUp(ratings(4), y)
            bPlayer.SetPrefPullUp(ratings(5), y)
            bPlayer.SetPrefCS(ratings(6), y)
        Next y

        ' Ratings 7 to 10 (shot locations) and 11 (dunk rate) are written to slot 1 only.
        bPlayer.SetLocPaint(ratings(7), 1)
        bPlayer.SetLocMidrange(ratings(8), 1)
        bPlayer.SetLocCorner(ratings(9), 1)
        bPlayer.SetLocATB(ratings(10), 1)
        bPlayer.DunkRate = ratings(11)
        ' Ratings 12 to 27 go to slot 1, in the same order loadEditPlayer sends fgra through iq.
        bPlayer.SetFG_RA(ratings(12), 1)
        bPlayer.SetFG_ITP(ratings(13), 1)
        bPlayer.SetFG_MID(ratings(14), 1)
        bPlayer.SetFG_COR(ratings(15), 1)
        bPlayer.SetFG_ATB(ratings(16), 1)
        bPlayer.SetFT(ratings(17), 1)
        bPlayer.SetScoring(ratings(18), 1)
        bPlayer.SetPassing(ratings(19), 1)
        bPlayer.SetHandling(ratings(20), 1)
        bPlayer.SetOReb(ratings(21), 1)
        bPlayer.SetDReb(ratings(22), 1)
        bPlayer.SetBlock(ratings(23), 1)
        bPlayer.SetSteal(ratings(24), 1)
        bPlayer.SetDefender(ratings(25), 1)
        bPlayer.SetDrawFoul(ratings(26), 1)
        bPlayer.SetBballIQ(ratings(27), 1)

        ' Ratings 28 to 43 go to slot 2, matching the "p"-suffixed keys fgrap through iqp.
        bPlayer.SetFG_RA(ratings(28), 2)
        bPlayer.SetFG_ITP(ratings(29), 2)
        bPlayer.SetFG_MID(ratings(30), 2)
        bPlayer.SetFG_COR(ratings(31), 2)
        bPlayer.SetFG_ATB(ratings(32), 2)
        bPlayer.SetFT(ratings(33), 2)
        bPlayer.SetScoring(ratings(34), 2)
        bPlayer.SetPassing(ratings(35), 2)
        bPlayer.SetHandling(ratings(36), 2)
        bPlayer.SetOReb(ratings(37), 2)
        bPlayer.SetDReb(ratings(38), 2)
        bPlayer.SetBlock(ratings(39), 2)
        bPlayer.SetSteal(ratings(40), 2)
        bPlayer.SetDefender(ratings(41), 2)
        bPlayer.SetDrawFoul(ratings(42), 2)
        bPlayer.SetBballIQ(ratings(43), 2)

        ' Only a photo picked since the last loadEditPlayer replaces the stored one.
        If sPhotoChosen <> "notset" Then
            bPlayer.SetPhoto(sPhotoChosen)
        End If

        ' Clearing the flag wipes all four injury fields. Leaving it set keeps the existing injury
        ' data as it was and never creates one.
        If bInjured = False Then
            bPlayer.InjuryID = 0
            bPlayer.TimeInjured = 0
            bPlayer.InjuryLength = 0
            bPlayer.DayInjured = 0
        End If

        ' Credits are recalculated only after every edited field has been written to the player.
        bPlayer.Credits = CalcCredits(iPID)

        ' For non-dynamic leagues, slot 3 is rebuilt as a copy of slot 1 on every save. Because of
        ' that, the rescaling further down never compounds across saves.
        If League.DynamicRatings = False Then
            bPlayer.SetBballIQ(bPlayer.GetBballIQ(1), 3)
            bPlayer.SetBlock(bPlayer.GetBlock(1), 3)
            bPlayer.SetDefender(bPlayer.GetDefender(1), 3)
            ' Discipline is not on this form, so its stored slot 1 value is copied as is.
            bPlayer.SetDiscipline(bPlayer.GetDiscipline(1), 3)
            bPlayer.SetDReb(bPlayer.GetDReb(1), 3)
            bPlayer.SetHandling(bPlayer.GetHandling(1), 3)
            bPlayer.SetOReb(bPlayer.GetOReb(1), 3)
            bPlayer.SetPassing(bPlayer.GetPassing(1), 3)
            bPlayer.SetScoring(bPlayer.GetScoring(1), 3)
            bPlayer.SetSteal(bPlayer.GetSteal(1), 3)
            bPlayer.SetDrawFoul(bPlayer.GetDrawFoul(1), 3)

            bPlayer.SetFG_RA(bPlayer.GetFG_RA(1), 3)
            bPlayer.SetFG_ITP(bPlayer.GetFG_ITP(1), 3)
            bPlayer.SetFG_MID(bPlayer.GetFG_MID(1), 3)
            bPlayer.SetFG_COR(bPlayer.GetFG_COR(1), 3)
            bPlayer.SetFG_ATB(bPlayer.GetFG_ATB(1), 3)

            bPlayer.SetFT(bPlayer.GetFT(1), 3)

            ' This block runs only when DynamicRatings is False, so this test always passes here
            ' and iHold is 1. Slot 4 then equals slot 2 before the floor and rescale steps.
            If bPlayer.GetExperience(1) >= 5 Or bPlayer.Age >= 25 Or League.DynamicRatings = False Then
                iHold = 1
            Else
                ' Roll 1 to 1000: up to 3 allows ±20%, up to 50 allows ±10%, up to 320 allows ±5%,
                ' and the rest allow ±2%. For example, a roll of 40 with RandomRange giving 8
                ' makes iHold 1.08.
                iRnd = RandomRange(1, 1000)
                If iRnd <= 3 Then
                    iHold = 1 + (RandomRange(-20, 20) / 100)
                ElseIf iRnd <= 50 Then
                    iHold = 1 + RandomRange(-10, 10) / 100
                ElseIf iRnd <= 320 Then
                    iHold = 1 + RandomRange(-5, 5) / 100
                Else
                    iHold = 1 + RandomRange(-2, 2) / 100
                End If
            End If
            ' Slot 4 is slot 2 scaled by iHold and rounded with CInt, which rounds halves to even.
            ' For example, 70 × 1.05 = 73.5 becomes 74, and 65 × 1.1 = 71.5 becomes 72.
            bPlayer.SetBballIQ(CInt(bPlayer.GetBballIQ(2) * iHold), 4)
            bPlayer.SetBlock(CInt(bPlayer.GetBlock(2) * iHold), 4)
            bPlayer.SetDefender(CInt(bPlayer.GetDefender(2) * iHold), 4)
            bPlayer.SetDiscipline(CInt(bPlayer.GetDiscipline(2) * iHold), 4)
            bPlayer.SetDReb(CInt(bPlayer.GetDReb(2) * iHold), 4)
            bPlayer.SetHandling(CInt(bPlayer.GetHandling(2) * iHold), 4)
            bPlayer.SetOReb(CInt(bPlayer.GetOReb(2) * iHold), 4)
            bPlayer.SetPassing(CInt(bPlayer.GetPassing(2) * iHold), 4)
            bPlayer.SetScoring(CInt(bPlayer.GetScoring(2) * iHold), 4)
            bPlayer.SetSteal(CInt(bPlayer.GetSteal(2) * iHold), 4)

            ' A separate multiplier, at most ±5%, applies to draw foul, field-goal and free-throw
            ' ratings.
            If bPlayer.GetExperience(1) >= 5 Or bPlayer.Age >= 25 Or League.DynamicRatings = False Then
                iHold = 1
            Else
                iHold = 1 + RandomRange(-5, 5) / 100
            End If
            bPlayer.SetDrawFoul(CInt(bPlayer.GetDrawFoul(2) * iHold), 4)

            bPlayer.SetFG_RA(CInt(bPlayer.GetFG_RA(2) * iHold), 4)
            bPlayer.SetFG_ITP(CInt(bPlayer.GetFG_ITP(2) * iHold), 4)
            bPlayer.SetFG_MID(CInt(bPlayer.GetFG_MID(2) * iHold), 4)
            bPlayer.SetFG_COR(CInt(bPlayer.GetFG_COR(2) * iHold), 4)
            bPlayer.SetFG_ATB(CInt(bPlayer.GetFG_ATB(2) * iHold), 4)

            bPlayer.SetFT(CInt(bPlayer.GetFT(2) * iHold), 4)

            ' Slot 4 is never allowed below slot 3. Any slot 4 value under it is raised to the
            ' slot 3 value.
            If bPlayer.GetBballIQ(4) < bPlayer.GetBballIQ(3) Then bPlayer.SetBballIQ(bPlayer.GetBballIQ(3), 4)
            If bPlayer.GetBlock(4) < bPlayer.GetBlock(3) Then bPlayer.SetBlock(bPlayer.GetBlock(3), 4)
            If bPlayer.GetDefender(4) < bPlayer.GetDefender(3) Then bPlayer.SetDefender(bPlayer.GetDefender(3), 4)
            If bPlayer.GetDiscipline(4) < bPlayer.GetDiscipline(3) Then bPlayer.SetDiscipline(bPlayer.GetDiscipline(3), 4)
            If bPlayer.GetDReb(4) < bPlayer.GetDReb(3) Then bPlayer.SetDReb(bPlayer.GetDReb(3), 4)
            If bPlayer.GetHandling(4) < bPlayer.GetHandling(3) Then bPlayer.SetHandling(bPlayer.GetHandling(3), 4)
            If bPlayer.GetOReb(4) < bPlayer.GetOReb(3) Then bPlayer.SetOReb(bPlayer.GetOReb(3), 4)
            If bPlayer.GetPassing(4) < bPlayer.GetPassing(3) Then bPlayer.SetPassing(bPlayer.GetPassing(3), 4)
            If bPlayer.GetScoring(4) < bPlayer.GetScoring(3) Then bPlayer.SetScoring(bPlayer.GetScoring(3), 4)
            If bPlayer.GetSteal(4) < bPlayer.GetSteal(3) Then bPlayer.SetSteal(bPlayer.GetSteal(3), 4)
            If bPlayer.GetDrawFoul(4) < bPlayer.GetDrawFoul(3) Then bPlayer.SetDrawFoul(bPlayer.GetDrawFoul(3), 4)

            If bPlayer.GetFG_RA(4) < bPlayer.GetFG_RA(3) Then bPlayer.SetFG_RA(bPlayer.GetFG_RA(3), 4)
            If bPlayer.GetFG_ITP(4) < bPlayer.GetFG_ITP(3) Then bPlayer.SetFG_ITP(bPlayer.GetFG_ITP(3), 4)
            If bPlayer.GetFG_MID(4) < bPlayer.GetFG_MID(3) Then bPlayer.SetFG_MID(bPlayer.GetFG_MID(3), 4)
            If bPlayer.GetFG_COR(4) < bPlayer.GetFG_COR(3) Then bPlayer.SetFG_COR(bPlayer.GetFG_COR(3), 4)
            If bPlayer.GetFG_ATB(4) < bPlayer.GetFG_ATB(3) Then bPlayer.SetFG_ATB(bPlayer.GetFG_ATB(3), 4)

            If bPlayer.GetFT(4) < bPlayer.GetFT(3) Then bPlayer.SetFT(bPlayer.GetFT(3), 4)

            ' RatingMode 1 maps slots 3 and 4 to a 1 to 10 scale with Int((v - 20) / 7.3). For
            ' example, 75 becomes Int(7.53) = 7, and 20 becomes 0, which the clamp below raises to
            ' 1.
            If League.RatingMode = 1 Then
                For y = 3 To 4
                    bPlayer.SetScoring(Int((bPlayer.GetScoring(y) - 20) / 7.3), y)
                    bPlayer.SetPassing(Int((bPlayer.GetPassing(y) - 20) / 7.3), y)
                    bPlayer.SetHandling(Int((bPlayer.GetHandling(y) - 20) / 7.3), y)
                    bPlayer.SetOReb(Int((bPlayer.GetOReb(y) - 20) / 7.3), y)
                    bPlayer.SetDReb(Int((bPlayer.GetDReb(y) - 20) / 7.3), y)
                    bPlayer.SetBlock(Int((bPlayer.GetBlock(y) - 20) / 7.3), y)
                    bPlayer.SetSteal(Int((bPlayer.GetSteal(y) - 20) / 7.3), y)
                    bPlayer.SetDefender(Int((bPlayer.GetDefender(y) - 20) / 7.3), y)
                    bPlayer.SetDiscipline(Int((bPlayer.GetDiscipline(y) - 20) / 7.3), y)
                    ' Draw foul uses its own formula, Int(v / 25 * 10), so 50 becomes 20. It is
                    ' not clamped in this branch.
                    bPlayer.SetDrawFoul(Int(bPlayer.GetDrawFoul(y) / 25 * 10), y)

                    bPlayer.SetBballIQ(Int((bPlayer.GetBballIQ(y) - 20) / 7.3), y)
                    ' Free throws are converted but not clamped afterwards. The five field-goal
                    ' ratings are left on their original scale.
                    bPlayer.SetFT(Int((bPlayer.GetFT(y) - 20) / 7.3), y)

                    ' Clamps each converted rating to 1 to 10. For example, 100 gives Int(10.96) =
                    ' 10 and stays, and an input of 5 gives -2 and becomes 1.
                    If bPlayer.GetScoring(y) > 10 Then
                        bPlayer.SetScoring(10, y)
                    ElseIf bPlayer.GetScoring(y) < 1 Then
                        bPlayer.SetScoring(1, y)
                    End If
                    If bPlayer.GetPassing(y) > 10 Then
                        bPlayer.SetPassing(10, y)
                    ElseIf bPlayer.GetPassing(y) < 1 Then
                        bPlayer.SetPassing(1, y)
                    End If
                    If bPlayer.GetHandling(y) > 10 Then
                        bPlayer.SetHandling(10, y)
                    ElseIf bPlayer.GetHandling(y) < 1 Then
                        bPlayer.SetHandling(1, y)
                    End If
                    If bPlayer.GetOReb(y) > 10 Then
                        bPlayer.SetOReb(10, y)
                    ElseIf bPlayer.GetOReb(y) < 1 Then
                        bPlayer.SetOReb(1, y)
                    End If
                    If bPlayer.GetDReb(y) > 10 Then
                        bPlayer.SetDReb(10, y)
                    ElseIf bPlayer.GetDReb(y) < 1 Then
                        bPlayer.SetDReb(1, y)
                    End If
                    If bPlayer.GetBlock(y) > 10 Then
                        bPlayer.SetBlock(10, y)
                    ElseIf bPlayer.GetBlock(y) < 1 Then
                        bPlayer.SetBlock(1, y)
                    End If
                    If bPlayer.GetSteal(y) > 10 Then
                        bPlayer.SetSteal(10, y)
                    ElseIf bPlayer.GetSteal(y) < 1 Then
                        bPlayer.SetSteal(1, y)
                    End If
                    If bPlayer.GetDefender(y) > 10 Then
                        bPlayer.SetDefender(10, y)
                    ElseIf bPlayer.GetDefender(y) < 1 Then
                        bPlayer.SetDefender(1, y)
                    End If
                    If bPlayer.GetDiscipline(y) > 10 Then
                        bPlayer.SetDiscipline(10, y)
                    ElseIf bPlayer.GetDiscipline(y) < 1 Then
                        bPlayer.SetDiscipline(1, y)
                    End If

                    If bPlayer.GetBballIQ(y) > 10 Then
                        bPlayer.SetBballIQ(10, y)
                    ElseIf bPlayer.GetBballIQ(y) < 1 Then
                        bPlayer.SetBballIQ(1, y)
                    End If
                Next y
            Else
                ' Other rating modes keep the original scale. Draw foul is multiplied by 4 through
                ' Int(v / 2.5 * 10); for example, 12 becomes 48, and 30 becomes 120, which is then
                ' capped at 100.
                For y = 3 To 4
                    bPlayer.SetDrawFoul(Int(bPlayer.GetDrawFoul(y) / 2.5 * 10), y)

                    ' The ratings below are clamped to 10 to 100. Free throws and field-goal
                    ' ratings are not clamped in this branch.
                    If bPlayer.GetScoring(y) > 100 Then
                        bPlayer.SetScoring(100, y)
                    ElseIf bPlayer.GetScoring(y) < 10 Then
                        bPlayer.SetScoring(10, y)
                    End If
                    If bPlayer.GetPassing(y) > 100 Then
                        bPlayer.SetPassing(100, y)
                    ElseIf bPlayer.GetPassing(y) < 10 Then
                        bPlayer.SetPassing(10, y)
                    End If
                    If bPlayer.GetHandling(y) > 100 Then
                        bPlayer.SetHandling(100, y)
                    ElseIf bPlayer.GetHandling(y) < 10 Then
                        bPlayer.SetHandling(10, y)
                    End If
                    If bPlayer.GetOReb(y) > 100 Then
                        bPlayer.SetOReb(100, y)
                    ElseIf bPlayer.GetOReb(y) < 10 Then
                        bPlayer.SetOReb(10, y)
                    End If
                    If bPlayer.GetDReb(y) > 100 Then
                        bPlayer.SetDReb(100, y)
                    ElseIf bPlayer.GetDReb(y) < 10 Then
                        bPlayer.SetDReb(10, y)
                    End If
                    If bPlayer.GetBlock(y) > 100 Then
                        bPlayer.SetBlock(100, y)
                    ElseIf bPlayer.GetBlock(y) < 10 Then
                        bPlayer.SetBlock(10, y)
                    End If
                    If bPlayer.GetSteal(y) > 100 Then
                        bPlayer.SetSteal(100, y)
                    ElseIf bPlayer.GetSteal(y) < 10 Then
                        bPlayer.SetSteal(10, y)
                    End If
                    If bPlayer.GetDefender(y) > 100 Then
                        bPlayer.SetDefender(100, y)
                    ElseIf bPlayer.GetDefender(y) < 10 Then
                        bPlayer.SetDefender(10, y)
                    End If
                    If bPlayer.GetDiscipline(y) > 100 Then
                        bPlayer.SetDiscipline(100, y)
                    ElseIf bPlayer.GetDiscipline(y) < 10 Then
                        bPlayer.SetDiscipline(10, y)
                    End If
                    If bPlayer.GetDrawFoul(y) > 100 Then
                        bPlayer.SetDrawFoul(100, y)
                    ElseIf bPlayer.GetDrawFoul(y) < 10 Then
                        bPlayer.SetDrawFoul(10, y)
                    End If
                    ' Basketball IQ has a floor of 1 here, not 10 like the other ratings.
                    If bPlayer.GetBballIQ(y) > 100 Then
                        bPlayer.SetBballIQ(100, y)
                    ElseIf bPlayer.GetBballIQ(y) < 1 Then
                        bPlayer.SetBballIQ(1, y)
                    End If
                Next y
            End If
        End If

        bPlayer = Nothing

        ' The same pid is returned whether the player was edited or newly generated.
        infoToSend.Add("pid", iPID)
        'send the data back to the js caller
        'json allows the interop between c# and js to handle most known datatypes
        Return infoToSend


    End Function
#End Region
End Class
