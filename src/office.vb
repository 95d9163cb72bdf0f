' Fills the office page for the user's own coach, the record at
' ModGlobals.NonPlayerList(ModGlobals.UserLoaded), from shared state in ModGlobals. OnLoadEnd sets
' the header regions, photo layers, job title, team, career totals, budgets, owner goal and roster
' demand. returnItems hands the page a dictionary of skills, job security, coaching philosophy
' values and a multiplayer flag. The loadChange functions each write one philosophy value back
' into that same record, so returnItems reports them on its next call. loadUploadMP saves and
' sends multiplayer files. UserLoaded and League must be set before any of these run.
Imports ElectricUI

'***********************************************************************************************************************
'*** This is the page content handler for 'Office.html'.
'*** Each handler has several override sections that allow you to specifiy code for the specific interactions.
'*** OnLoadStart - occurs right before the HTML is loaded. Not ready dom objects specifically at this point - just file loading.
'*** OnLoadEnd - occurs after everything is done loading
'*** QueryUnload - this is where you can interogate the user for questions (like 'do you really want to leave?')
'*** OnResized - when the browser window or UI object changes size
'*** JavaScriptContextCreated - occurs after JS context is created
'*** BackPressed - when the user triggers the 'back' action
'*** *** NOTE *** - functions denoted with loadFUNCTIONNAME() are accessible by adding data-onclickFunc="FUNCTIONNAME" to tags in the HTML source.
'
'*** This class exists within a namespace to segregate app's core code from external plugin code

'***********************************************************************************************************************
Public Class office
    Inherits BasePageHandler
    Implements ICustomPageBackground
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        'this line is important as it tells the app what 'active' screen is loaded
        'it is used by calling functions that need to pass data to the current screen
        'ie. changing a non-player via the 'Ctrl-e' dialog
        ModGlobals.sActiveForm = "Office"

    End Sub
    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)


    End Sub
    ''' <summary>
    ''' Every visible field is rebuilt from the coach record. The text variables start blank, so an
    ''' unemployed coach, or a team above ID 32, shows empty budget, goal and demand cells rather
    ''' than leftover text.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim sPhotoPath As String
        Dim lBudget As Long
        Dim lStaffBudget As Long
        Dim strJob As String
        Dim lCredits As Integer
        Dim iBestPlayer As Integer
        Dim iTemp As Integer
        Dim iJobSec As Integer
        Dim iCount As Integer
        Dim strCoachBudget As String
        Dim strStaffBudget As String
        Dim strTOG As String
        Dim strRosterDemand As String
        Dim strBT As String

        ' EmptyBackStack is a one-shot flag: history is cleared once and the flag is reset, so
        ' later loads keep their history.
        If ModGlobals.EmptyBackStack = True Then
            webui.clearHistory()
            ModGlobals.EmptyBackStack = False
        End If

        'Gather common user info (names, leagues, logos, custom photos, etc.)

        strBT = ModGlobals.League.GetLeagueName(ModGlobals.League.LeagueLoaded)
        If ModGlobals.fileExists(ModGlobals.League.GetLogoPath & ModGlobals.League.GetLeagueLogoPath(ModGlobals.League.LeagueLoaded)) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & ModGlobals.League.GetLeagueLogoPath(ModGlobals.League.LeagueLoaded) & "> " & strBT)
        Else
            webui.setCenterWindowRegion(strBT)
        End If
        ' get date
        strBT = ModGlobals.GetToday
        webui.setRightWindowRegion(strBT)

        Dim coach As clsNonPlayer = ModGlobals.NonPlayerList(ModGlobals.UserLoaded)

        ' A custom photo is used only if its file exists under GetNonPlayerPhotoPath. Otherwise a
        ' default picture chosen by gender is shown, and the clothes layer is cleared.
        If ModGlobals.fileExists(ModGlobals.League.GetNonPlayerPhotoPath & coach.GetNonPlayerPhoto) Then
            sPhotoPath = "disk://graphics/nonplayers/" & coach.GetNonPlayerPhoto
            webui.html("#imguserpic", "<img src='" & sPhotoPath & "' style='max-width:190px; max-height:135px';>", False)
            ' Only photos whose name starts with "fac/" get a clothes layer in #imgclothespic.
            ' CoachStyle picks the file, so style 3 gives clothes/3.png, and a style of 0 or less
            ' falls back to clothes/1.png.
            If coach.GetNonPlayerPhoto.Substring(0, 4) = "fac/" Then
                If coach.CoachStyle > 0 Then
                    sPhotoPath = ModGlobals.NonPlayerList(ModGlobals.UserLoaded).CoachStyle & ".png"
                    webui.html("#imgclothespic", "<img src='disk://graphics/nonplayers/clothes/" & sPhotoPath & "' style='max-width:190px; max-height:135px'>", False)
                Else
                    webui.html("#imgclothespic", "<img src='disk://graphics/nonplayers/clothes/1.png' style='max-width:190px; max-height:135px'>", False)
                End If
            Else
                webui.html("#imgclothespic", "<img src=''>", False)
            End If
        Else
            ' Gender 0 gets default.png; any other value gets defaultF.png.
            If coach.Gender = 0 Then
                webui.html("#imguserpic", "<img src='disk://graphics/nonplayers/default.png' style='max-width:190px; max-height:135px'>", False)
            Else
                webui.html("#imguserpic", "<img src='disk://graphics/nonplayers/defaultF.png' style='max-width:190px; max-height:135px'>", False)
            End If
            webui.html("#imgclothespic", "<img src=''>", False)
        End If
        ' The nonplayerID attribute carries the coach's ID on a nonplayer-link anchor, next to the
        ' displayed first and last name.
        webui.html("#user", "<a nonplayerID=" & coach.NonPlayerID & " class='nonplayer-link'>" & coach.GetFirstName & " " & coach.GetLastName & "</a>", False)
        strJob = "Unemployed"
        strBT = ""
        strCoachBudget = ""
        strStaffBudget = ""
        strTOG = ""
        strRosterDemand = ""

        ' The role checks run in order (coach slot 1, then GM, then both), and a later match
        ' overwrites an earlier one. A coach who holds both posts ends as "GM/Head Coach". A coach
        ' with a TeamID but neither post stays "Unemployed".
        If coach.TeamID > 0 Then
            If ModGlobals.TeamList(coach.TeamID).GetCoachID(1) > 0 Then
                If ModGlobals.TeamList(coach.TeamID).GetCoachID(1) = coach.NonPlayerID Then strJob = "Head Coach"
            End If
            If ModGlobals.TeamList(coach.TeamID).GMID > 0 Then
                If ModGlobals.TeamList(coach.TeamID).GMID = coach.NonPlayerID Then strJob = "General Manager"
            End If
            If ModGlobals.TeamList(coach.TeamID).GetCoachID(1) > 0 And ModGlobals.TeamList(coach.TeamID).GMID > 0 Then
                If ModGlobals.TeamList(coach.TeamID).GetCoachID(1) = coach.NonPlayerID And ModGlobals.TeamList(coach.TeamID).GMID = coach.NonPlayerID Then strJob = "GM/Head Coach"
            End If
            strBT = ModGlobals.TeamList(coach.TeamID).GetCityName & " " & ModGlobals.TeamList(coach.TeamID).GetTeamName
            webui.html("#imgteamlogo", "<img src=disk://graphics/logos/" & ModGlobals.TeamList(coach.TeamID).GetLogoPath & ">", False)
            ' Budgets, owner goal and roster demand are computed only for team IDs up to 32.
            ' Higher IDs still get a team name and logo.
            If coach.TeamID <= 32 Then
                lBudget = ModGlobals.CalculatePlayerBudget(coach.TeamID)
                lStaffBudget = ModGlobals.CalculateStaffBudget(coach.TeamID)
                ' The "0,000" format groups thousands and forces four digits, so 12500000 shows as
                ' "$12,500,000" and 500 as "$0,500".
                strCoachBudget = "$" & Format(lBudget, "0,000")
                strStaffBudget = "$" & Format(lStaffBudget, "0,000")
                ' PlanWin values 0 to 5 map to goal text. Any other value leaves the goal cell
                ' blank.
                If ModGlobals.TeamList(coach.TeamID).PlanWin = 0 Then
                    strTOG = "OK WITH REBUILDING"
                ElseIf ModGlobals.TeamList(coach.TeamID).PlanWin = 1 Then
                    strTOG = "WORK TOWARDS PLAYOFFS"
                ElseIf ModGlobals.TeamList(coach.TeamID).PlanWin = 2 Then
                    strTOG = "MAKE THE PLAYOFFS"
                ElseIf ModGlobals.TeamList(coach.TeamID).PlanWin = 3 Then
                    strTOG = "WIN THE DIVISION"
                ElseIf ModGlobals.TeamList(coach.TeamID).PlanWin = 4 Then
                    strTOG = "MAKE A DEEP PLAYOFF RUN"
                ElseIf ModGlobals.TeamList(coach.TeamID).PlanWin = 5 Then
                    strTOG = "WIN THE CHAMPIONSHIP"
                End If
                ' OwnerStar sets the credit threshold the roster is measured against: 1 means no
                ' demand, and 2 to 5 give 630, 1250, 1950 and 2140. Any other value leaves
                ' lCredits at its default of 0.
                If ModGlobals.TeamList(coach.TeamID).OwnerStar = 1 Then
                    lCredits = 0
                    strRosterDemand = "NO ROSTER DEMANDS"
                Else
                    If ModGlobals.TeamList(coach.TeamID).OwnerStar = 2 Then
                        lCredits = 630
                    ElseIf ModGlobals.TeamList(coach.TeamID).OwnerStar = 3 Then
                        lCredits = 1250
                    ElseIf ModGlobals.TeamList(coach.TeamID).OwnerStar = 4 Then
                        lCredits = 1950
                    ElseIf ModGlobals.TeamList(coach.TeamID).OwnerStar = 5 Then
                        lCredits = 2140
                    End If
                    iBestPlayer = 0
                    iJobSec = 0
                    ' Finds the player with the highest CalcCredits score, reusing iJobSec to hold
                    ' the best score. The strict ">" keeps the first player on a tie. If no score
                    ' is above 0, iBestPlayer stays 0.
                    For iCount = 1 To ModGlobals.TeamList(coach.TeamID).NumPlayers
                        iTemp = ModGlobals.CalcCredits(ModGlobals.TeamList(coach.TeamID).GetCurrentPlayers(iCount))
                        If iTemp > iJobSec Then
                            iBestPlayer = ModGlobals.TeamList(coach.TeamID).GetCurrentPlayers(iCount)
                            iJobSec = iTemp
                        End If
                    Next
                    ' A best player above the threshold produces a keep demand. For example, with
                    ' OwnerStar 3 (threshold 1250) and a best score of 1400, the demand is "KEEP"
                    ' plus his name. Otherwise the threshold picks the text, and 630 or 0 fall
                    ' through to "IMPROVE THE ROSTER".
                    If iJobSec > lCredits Then
                        strRosterDemand = "KEEP " & UCase(ModGlobals.PlayerList(iBestPlayer).GetFirstName & " " & ModGlobals.PlayerList(iBestPlayer).GetLastName)
                    ElseIf lCredits = 2140 Then
                        strRosterDemand = "GET AN ELITE PLAYER"
                    ElseIf lCredits = 1950 Then
                        strRosterDemand = "GET A 4 STAR PLAYER"
                    ElseIf lCredits = 1250 Then
                        strRosterDemand = "GET A 3 STAR PLAYER"
                    Else
                        strRosterDemand = "IMPROVE THE ROSTER"
                    End If
                End If

            End If
        Else
            webui.html("#imgteamlogo", "<img src=''>", False)
        End If
        webui.html("#userjob", strJob, False)
        webui.html("#userteam", strBT, False)
        webui.html("#age", "<i class='birthday cake icon'></i>" & coach.Age & " years old", False)
        ' "+" binds tighter than "&", so the three head-coach experience values are summed before
        ' concatenation. For example, 2, 1 and 0 display as "HC-3 yr".
        webui.html("#experience", "<i class='briefcase icon'></i>GM-" & coach.GMExperience & " yr, HC-" & coach.GetExperience(1) + coach.GetExperience(2) + coach.GetExperience(3) & " yr", False)
        webui.html("#gmwins", coach.GMWinSeasons, False)
        webui.html("#gmplayoffs", coach.GMPlayoffs, False)
        webui.html("#gmchampionships", coach.GMTitles, False)

        ' The same precedence gives a win-loss string of summed totals across indices 1 to 3, such
        ' as "45-37".
        webui.html("#coachrecord", coach.GetWins(1) + coach.GetWins(2) + coach.GetWins(3) & "-" & coach.GetLosses(1) + coach.GetLosses(2) + coach.GetLosses(3), False)
        webui.html("#coachplayoffs", coach.GetPlayoffs(1) + coach.GetPlayoffs(2) + coach.GetPlayoffs(3), False)
        webui.html("#coachchampionships", coach.GetTitles(1) + coach.GetTitles(2) + coach.GetTitles(3), False)

        webui.html("#playerbudget", strCoachBudget, False)
        webui.html("#staffbudget", strStaffBudget, False)
        webui.html("#teamgoals", strTOG, False)
        webui.html("#rosterdemand", strRosterDemand, False)
        coach = Nothing
    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    ''' <summary>
    ''' Supplies the page background for ICustomPageBackground.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL

        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Builds the name/value data for the page. skill1 to skill5 read index 1 of each evaluation
    ''' getter, and phil1 to phil8 mirror the fields written by the loadChange functions below.
    ''' </summary>
    Public Function returnItems(webui As WebUI, jsonObj As Object) As Object
        Dim items As New Dictionary(Of String, Object)
        Dim tempCoach As clsNonPlayer
        tempCoach = ModGlobals.NonPlayerList(ModGlobals.UserLoaded)
        items.Add("skill1", tempCoach.GetEvalOff(1))
        items.Add("skill2", tempCoach.GetEvalDef(1))
        items.Add("skill3", tempCoach.GetEvalPot(1))
        items.Add("skill4", tempCoach.GetDevPlayer(1))
        items.Add("skill5", tempCoach.GetStrategy(1))
        If tempCoach.TeamID > 0 Then
            ' Job security falls 20 points per FireRating step from 1 to 5, so rating 2 gives 60
            ' and rating 5 gives 0. A rating of 0 or less gives 100, above 5 gives 0, and a coach
            ' without a team gets 0.
            If tempCoach.FireRating <= 5 And tempCoach.FireRating > 0 Then
                items.Add("jobsec", Int(100 - (tempCoach.FireRating * 20)))
            ElseIf tempCoach.FireRating <= 0 Then
                items.Add("jobsec", 100)
            Else
                items.Add("jobsec", 0)
            End If
        Else
            items.Add("jobsec", 0)
        End If
        items.Add("phil1", tempCoach.PlayerPref)
        items.Add("phil2", tempCoach.Rotation)
        items.Add("phil3", tempCoach.OffPace)
        items.Add("phil4", tempCoach.CrashOffReb)
        items.Add("phil5", tempCoach.DefIntesity)
        items.Add("phil6", tempCoach.CrashDefReb)
        items.Add("phil7", tempCoach.FullCtD)
        items.Add("phil8", tempCoach.ZoneD)
        ' "T" is sent only for a multiplayer league whose GameType is 2; every other case sends
        ' "F".
        If ModGlobals.League.IsMPLeague = True And ModGlobals.League.GameType = 2 Then
            items.Add("mp", "T")
        Else
            items.Add("mp", "F")
        End If
        tempCoach = Nothing
        Return items
    End Function
    ''' <summary>
    ''' Reads "i1" from the page data, converts it to Integer on assignment and stores it unchanged
    ''' as PlayerPref, which returnItems reports as phil1.
    ''' </summary>
    Public Function loadChangePlayerPref(webui As WebUI, jsonObj As Object) As Object
        Dim iNum As Integer
        iNum = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        ModGlobals.NonPlayerList(ModGlobals.UserLoaded).PlayerPref = iNum
        Return Nothing
    End Function

    ''' <summary>
    ''' Same pattern as loadChangePlayerPref, writing Rotation, which is reported as phil2.
    ''' </summary>
    Public Function loadChangeRotation(webui As WebUI, jsonObj As Object) As Object
        Dim iNum As Integer
        iNum = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        ModGlobals.NonPlayerList(ModGlobals.UserLoaded).Rotation = iNum
        Return Nothing
    End Function
    ''' <summary>
    ''' Same pattern, writing OffPace, which is reported as phil3.
    ''' </summary>
    Public Function loadChangePace(webui As WebUI, jsonObj As Object) As Object
        Dim iNum As Integer
        iNum = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        ModGlobals.NonPlayerList(ModGlobals.UserLoaded).OffPace = iNum
        Return Nothing
    End Function
    ''' <summary>
    ''' Same pattern, writing CrashOffReb, which is reported as phil4.
    ''' </summary>
    Public Function loadChangeOffCrash(webui As WebUI, jsonObj As Object) As Object
        Dim iNum As Integer
        iNum = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        ModGlobals.NonPlayerList(ModGlobals.UserLoaded).CrashOffReb = iNum
        Return Nothing
    End Function
    ''' <summary>
    ''' Same pattern, writing DefIntesity, which is reported as phil5.
    ''' </summary>
    Public Function loadChangeDefIntensity(webui As WebUI, jsonObj As Object) As Object
        Dim iNum As Integer
        iNum = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        ModGlobals.NonPlayerList(ModGlobals.UserLoaded).DefIntesity = iNum
        Return Nothing
    End Function
    ''' <summary>
    ''' Same pattern, writing CrashDefReb, which is reported as phil6.
    ''' </summary>
    Public Function loadChangeDefCrash(webui As WebUI, jsonObj As Object) As Object
        Dim iNum As Integer
        iNum = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        ModGlobals.NonPlayerList(ModGlobals.UserLoaded).CrashDefReb = iNum
        Return Nothing
    End Function
    ''' <summary>
    ''' Same pattern, writing FullCtD, which is reported as phil7.
    ''' </summary>
    Public Function loadChangeFullCtD(webui As WebUI, jsonObj As Object) As Object
        Dim iNum As Integer
        iNum = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        ModGlobals.NonPlayerList(ModGlobals.UserLoaded).FullCtD = iNum
        Return Nothing
    End Function
    ''' <summary>
    ''' Same pattern, writing ZoneD, which is reported as phil8.
    ''' </summary>
    Public Function loadChangeZoneD(webui As WebUI, jsonObj As Object) As Object
        Dim iNum As Integer
        iNum = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        ModGlobals.NonPlayerList(ModGlobals.UserLoaded).ZoneD = iNum
        Return Nothing
    End Function
    ''' <summary>
    ''' Acts only when the league is multiplayer, the user has a team and the user is its GM;
    ''' otherwise it does nothing. The order is autoSave, then CreateMPBinary, then either the
    ''' upload or the offline reminder.
    ''' </summary>
    Public Function loadUploadMP(webui As WebUI, jsonObj As Object) As Object
        'MULTIPLAYER - MOVE NON MP FILES TO SAVE NAME WHEN UPLOADING
        If ModGlobals.League.IsMPLeague = True And ModGlobals.NonPlayerList(ModGlobals.UserLoaded).TeamID > 0 And ModGlobals.NonPlayerList(ModGlobals.UserLoaded).IsGM = True Then
            ModMain.autoSave()
            modMultiplayer.CreateMPBinary()
            ' An FTP site of "none" marks offline play: nothing is uploaded, and the toast asks
            ' the user to send the .coa file by hand.
            If ModGlobals.League.GetFTPSite = "none" Then
                ModGlobals.g_webUI.executeJavaScript("_e.include.msgbox2Toast('Since you are providing your files offline be sure to send the commissioner the .coa file for your coach in addition to your export file(s)')")
            Else
                ' The coach file is "First_Last.coa" in the save folder from GetSaveName(0), and
                ' it is uploaded under the same file name.
                modMultiplayer.UploadGameFiles(ModGlobals.League.GetSaveName(0) & "\" & ModGlobals.NonPlayerList(ModGlobals.UserLoaded).GetFirstName & "_" & ModGlobals.NonPlayerList(ModGlobals.UserLoaded).GetLastName & ".coa", ModGlobals.NonPlayerList(ModGlobals.UserLoaded).GetFirstName & "_" & ModGlobals.NonPlayerList(ModGlobals.UserLoaded).GetLastName & ".coa", 3)
            End If
        End If
        ' Returns Nothing in every case, so the page gets no result data.
        Return Nothing
    End Function
End Class
