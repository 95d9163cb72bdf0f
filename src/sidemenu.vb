' Drives the game's side menu page. When loading finishes it fills the team dropdown, works out
' whether the advance control should be enabled, and pushes that status to the page script. The
' page then calls back into the public functions here: loadAdvance either advances the day or
' picks a date-specific page, loadTeamMenu switches the loaded team and reopens the current team
' screen, and the rest navigate directly. State is shared through ModGlobals (League.GameDate,
' TeamLoaded, sActiveForm, CallLoaded) and through the bPageLoaded flag, which OnLoadEnd resets so
' that the next loadTeamMenu call only arms it.
Imports ElectricUI
Imports System.Text
Imports System.IO
Imports System.Data.SQLite

Public Class sidemenu
    Implements ElectricUI.IPageIncludeHandler
    ''' <summary>
    ''' Cleared by OnLoadEnd and set by the first loadTeamMenu call after it; a team selection
    ''' navigates only once this is True.
    ''' </summary>
    Dim bPageLoaded As Boolean

    ''' <summary>The event is fired at an early stage. It allows the include-handler to customize the URL (path and query strings) before it gets queued. Note that no ActiveX-Includes are possible at this stage.</summary>
    Public Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadStart
    End Sub

    ''' <summary>The JavaScript context was created. At this stage the page is about to display. Note that no ActiveX-Includes are possible at this stage.</summary>
    Public Sub JavaScriptContextCreated(webui As ElectricUI.WebUI) Implements ElectricUI.IPageIncludeHandler.JavaScriptContextCreated

    End Sub

    ''' <summary>The include is fully loaded. Initialize widget event handlers and show stuff here.</summary>
    Public Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadEnd
        Dim sAdvance As Boolean
        Dim sCall As String
        Dim sSim As String
        Dim colCall As New List(Of Dictionary(Of String, Object))
        ' Reset on every load so the next loadTeamMenu call is treated as the page's first and
        ' does not navigate.
        bPageLoaded = False
        webui.html("#ddselectteam", getTeams(), False)
        sAdvance = ModGlobals.GetAdvance
        Dim cSet As Boolean = False
        ' A UserLoaded above zero indexes NonPlayerList to find that user's owner database, whose
        ' Calls table is scanned for a pending call.
        If ModGlobals.UserLoaded > 0 Then
            colCall = ModGlobals.g_ownerDB(ModGlobals.NonPlayerList.Item(ModGlobals.UserLoaded).NonPlayerID).loadDataListSQL("SELECT * FROM Calls")
            ' Reset before the scan so an old call id does not survive when nothing matches today.
            ModGlobals.CallLoaded = 0
            For Each advanceSet As Dictionary(Of String, Object) In colCall
                ' cSet keeps only the first untaken call dated for the current GameDate; later
                ' matches are ignored, though the loop still runs to the end.
                If cSet = False Then
                    If advanceSet("Taken") = False Then
                        If advanceSet("Day") = ModGlobals.League.GameDate Then
                            cSet = True
                            ModGlobals.CallLoaded = advanceSet("Id")
                        End If
                    End If
                End If

            Next
            ' A pending call turns advancing off and plays the meeting sound. Otherwise day 1 and
            ' day 364 turn advance on regardless of GetAdvance.
            If cSet = True Then
                sAdvance = False
                Call modAudio.PlayNonLoopSound("app\sound\meeting.mp3")
            Else
                If ModGlobals.League.GameDate = 1 Or ModGlobals.League.GameDate = 364 Then
                    sAdvance = True
                End If
            End If
        Else
            ' Without a loaded user no calls are checked, so only the day 1 / day 364 override
            ' applies.
            If ModGlobals.League.GameDate = 1 Or ModGlobals.League.GameDate = 364 Then
                sAdvance = True
            End If

        End If

        If sAdvance = True Then
            sCall = "T"
        Else
            sCall = "F"
        End If
        If ModGlobals.GetPlaySim Then
            sSim = "T"
        Else
            sSim = "F"
        End If
        ' Both flags go to the page as 'T'/'F' strings. For example, team 5 with advance on, sim
        ' off and the Roster form becomes updateSideMenuStatus(5,'T','F','Roster').
        webui.executeJavaScript("_e.include.updateSideMenuStatus(" & ModGlobals.League.TeamLoaded & ",'" & sCall & "','" & sSim & "','" & ModGlobals.sActiveForm & "')")


    End Sub
    ''' <summary>Gets called if the webui page closes down (or you navigate to another page). Usefull for stopping of a running thread, or for cleanup work.</summary>
    Public Sub CloseDown(webui As ElectricUI.WebUI) Implements ElectricUI.IPageIncludeHandler.CloseDown

    End Sub

    ''' <summary>
    ''' Builds the dropdown HTML in up to three groups: TeamList entries 1..NumTeams, then 33..64,
    ''' then 65..136 unless IgnoreForeign. Each group starts with a league header row and lists its
    ''' teams alphabetically by city. The arrays are indexed 1..73 with slot 0 unused, and the
    ''' largest group holds 72 teams.
    ''' </summary>
    Private Function getTeams()
        Dim htmlStr As New StringBuilder
        Dim t As Integer, tString As String, filteredTeamID(73) As Integer, filteredTeam(73) As String
        Dim fi As Integer, fm As Integer = 0
        Dim tName As String
        Dim i As Integer
        Dim j As Integer
        Dim x As Integer, h As Integer

        For i = 1 To 73
            filteredTeam(i) = ""
            filteredTeamID(i) = 0
        Next i


        ' The first group takes TeamList entries 1 to NumTeams in order; fm counts how many were
        ' copied.
        For x = 1 To (ModGlobals.League.NumTeams)
            fm = fm + 1
            filteredTeam(fm) = ModGlobals.TeamList.Item(x).GetCityName
            filteredTeamID(fm) = ModGlobals.TeamList.Item(x).TeamID
        Next x

        ' Bubble sort: fm passes, each comparing neighbours 1..fm-1 and swapping city name and
        ' team ID together so they stay paired. For example, Boston followed by Atlanta swaps on
        ' the first comparison, leaving Atlanta with its own ID in slot 1.
        For j = 1 To fm
            fi = fm - 1
            For h = 1 To fi
                If filteredTeam(h) > filteredTeam(h + 1) Then
                    tString = filteredTeam(h)
                    filteredTeam(h) = filteredTeam(h + 1)
                    filteredTeam(h + 1) = tString
                    t = filteredTeamID(h)
                    filteredTeamID(h) = filteredTeamID(h + 1)
                    filteredTeamID(h + 1) = t
                End If
            Next h
        Next j
        ' The header row carries data-value 0, which loadTeamMenu treats as no team change.
        htmlStr.Append("<div Class='item' data-value='" & 0 & "'><image src='disk://graphics/logos/" & ModGlobals.League.GetLeagueLogoPath(1) & "'> --" & ModGlobals.League.GetSaveName(1) & " --</div>")

        For j = 1 To fm

            tName = filteredTeam(j) & " "
            ' The logo is looked up in TeamList by the sorted team ID, not by loop position, and
            ' the city name keeps the trailing space added through tName.
            htmlStr.Append("<div Class='item' data-value='" & filteredTeamID(j) & "'><image src='disk://graphics/logos/" & ModGlobals.TeamList.Item(filteredTeamID(j)).GetLogoPath & "'> " & tName & "</div>")
        Next j
        ' Slots are cleared and fm reset so the next group starts again at index 1.
        For i = 1 To 73
            filteredTeam(i) = ""
            filteredTeamID(i) = 0
        Next i

        fm = 0

        ' The second group always covers TeamList entries 33 to 64, whatever NumTeams is.
        For x = 33 To 64

            fm = fm + 1
            filteredTeam(fm) = ModGlobals.TeamList.Item(x).GetCityName
            filteredTeamID(fm) = ModGlobals.TeamList.Item(x).TeamID
        Next x


        For j = 1 To fm
            fi = fm - 1
            For h = 1 To fi
                If filteredTeam(h) > filteredTeam(h + 1) Then
                    tString = filteredTeam(h)
                    filteredTeam(h) = filteredTeam(h + 1)
                    filteredTeam(h + 1) = tString
                    t = filteredTeamID(h)
                    filteredTeamID(h) = filteredTeamID(h + 1)
                    filteredTeamID(h + 1) = t
                End If
            Next h
        Next j
        htmlStr.Append("<div Class='item' data-value='" & 0 & "'><image src='disk://graphics/logos/" & ModGlobals.League.GetLeagueLogoPath(2) & "'> --" & ModGlobals.League.GetSaveName(2) & " --</div>")
        For j = 1 To fm
            tName = filteredTeam(j) & " "
            htmlStr.Append("<div Class='item' data-value='" & filteredTeamID(j) & "'><image src='disk://graphics/logos/" & ModGlobals.TeamList.Item(filteredTeamID(j)).GetLogoPath & "'> " & tName & "</div>")

        Next j
        ' The third group, 72 entries from TeamList 65..136, is added only when foreign leagues
        ' are not ignored.
        If ModGlobals.League.IgnoreForeign = False Then
            For i = 1 To 73
                filteredTeam(i) = ""
                filteredTeamID(i) = 0
            Next i

            fm = 0

            For x = 1 To 72

                fm = fm + 1
                filteredTeam(fm) = ModGlobals.TeamList.Item(x + 64).GetCityName
                filteredTeamID(fm) = ModGlobals.TeamList.Item(x + 64).TeamID
            Next x


            For j = 1 To fm
                fi = fm - 1
                For h = 1 To fi
                    If filteredTeam(h) > filteredTeam(h + 1) Then
                        tString = filteredTeam(h)
                        filteredTeam(h) = filteredTeam(h + 1)
                        filteredTeam(h + 1) = tString
                        t = filteredTeamID(h)
                        filteredTeamID(h) = filteredTeamID(h + 1)
                        filteredTeamID(h + 1) = t
                    End If
                Next h
            Next j
            htmlStr.Append("<div Class='item' data-value='" & 0 & "'><image src='disk://graphics/logos/" & ModGlobals.League.GetLeagueLogoPath(3) & "'> --" & ModGlobals.League.GetSaveName(3) & " --</div>")
            For j = 1 To fm
                tName = filteredTeam(j) & " "
                htmlStr.Append("<div Class='item' data-value='" & filteredTeamID(j) & "'><image src='disk://graphics/logos/" & ModGlobals.TeamList.Item(filteredTeamID(j)).GetLogoPath & "'> " & tName & "</div>")

            Next j
        End If
        Return htmlStr.ToString
    End Function
    ''' <summary>
    ''' Returns a dictionary for the page. When AdvanceClick reports an advance, it holds reload
    ''' True with an empty nextpage. Otherwise it holds reload False and, on recognised dates,
    ''' action False plus the page to open. On dates that match no branch, only the reload key is
    ''' present.
    ''' </summary>
    Public Function loadAdvance(webui As WebUI, jsonObj As Object)
        Dim oNext As New Dictionary(Of String, Object)
        Dim nextPage As String = "misc/news.html"
        Dim bAction As Boolean

        ' AdvanceClick runs first; the date-specific pages are chosen only when it returns False.
        If modProcesses.AdvanceClick(webui) Then
            oNext.Add("action", True)
            oNext.Add("reload", True)
            oNext.Add("nextpage", "")
        Else
            oNext.Add("reload", False)
            If ModGlobals.League.GameDate = 108 Then
                bAction = False

                oNext.Add("action", bAction)
                ' A g_iSound of 1 selects the cutscene version of the same screen; any other value
                ' opens the plain page.
                If ModGlobals.g_iSound = 1 Then
                    nextPage = "html/cutscenes/cs_dlgdraft.html"
                Else
                    nextPage = "html/dlgdraft.html"
                End If

                oNext.Add("nextpage", nextPage)

            ElseIf ModGlobals.League.GameDate = 119 Then
                bAction = False

                oNext.Add("action", bAction)
                nextPage = "html/setuprookies.html"

                oNext.Add("nextpage", nextPage)
            ElseIf ModGlobals.League.GameDate = 353 Then
                bAction = False

                oNext.Add("action", bAction)
                If ModGlobals.g_iSound = 1 Then
                    nextPage = "html/cutscenes/cs_lottery.html"
                Else
                    nextPage = "html/lottery.html"
                End If

                oNext.Add("nextpage", nextPage)
            ElseIf ModGlobals.League.GameDate = 363 Then
                bAction = False

                oNext.Add("action", bAction)
                If ModGlobals.g_iSound = 1 Then
                    nextPage = "html/cutscenes/cs_awards.html"
                Else
                    nextPage = "html/awards.html"
                End If

                oNext.Add("nextpage", nextPage)
            ElseIf ModGlobals.League.GameDate >= 2 And ModGlobals.League.GameDate <= 7 Then
                ' Days 2 through 7 inclusive all open offseason coach hiring.
                bAction = False

                oNext.Add("action", bAction)
                nextPage = "html/coachhireoffseason.html"

                oNext.Add("nextpage", nextPage)
            ElseIf ModGlobals.League.GameDate = 8 Then
                bAction = False

                oNext.Add("action", bAction)
                nextPage = "html/workouts.html"

                oNext.Add("nextpage", nextPage)
            ElseIf ModGlobals.League.GameDate = 9 Then
                'check for full coach staff
                If DraftCheck() Then
                    bAction = False

                    oNext.Add("action", bAction)
                    If ModGlobals.g_iSound = 1 Then
                        nextPage = "html/cutscenes/cs_draft.html"
                    Else
                        nextPage = "html/collegedraft.html"
                    End If

                    oNext.Add("nextpage", nextPage)
                Else
                    ' A coaching gap leaves action True with an empty nextpage, and a toast
                    ' explains why the day cannot proceed.
                    oNext.Add("action", True)
                    oNext.Add("nextpage", "")
                    ModGlobals.g_webUI.executeJavaScript("_e.include.msgboxToast('One or more teams does not have a full coaching staff! You will not be able to proceed until all coaching spots are filled. You can save your game and login as the commissioner to fill coaching spots')")

                End If
            ElseIf ModGlobals.League.GameDate = 12 Then
                bAction = False

                oNext.Add("action", bAction)
                nextPage = "html/setupschedule.html"

                oNext.Add("nextpage", nextPage)
            ElseIf ModGlobals.League.GameDate = 13 Then
                'check for all teams assigning own players
                If SummerCheck() Then
                    bAction = False

                    oNext.Add("action", bAction)
                    nextPage = "html/summerinvites.html"

                    oNext.Add("nextpage", nextPage)
                Else
                    ' A failed summer check likewise keeps action True with no page, so the user
                    ' stays put until the rosters are filled.
                    oNext.Add("action", True)
                    oNext.Add("nextpage", "")
                    ModGlobals.g_webUI.executeJavaScript("_e.include.msgboxToast('One or more teams have not assigned their own players to their summer league team. You will not be able to proceed to inviting non-roster players until each team has invited its own players first')")

                End If
            ElseIf ModGlobals.League.GameDate >= 27 And ModGlobals.League.GameDate <= 46 Then
                ' Days 27 to 46 inclusive route to offseason free agency.
                bAction = False

                oNext.Add("action", bAction)
                nextPage = "html/freeagentsoffseason.html"

                oNext.Add("nextpage", nextPage)
            ElseIf ModGlobals.League.GameDate = 106 Then
                bAction = False

                oNext.Add("action", bAction)
                nextPage = "html/trainingcamp.html"

                oNext.Add("nextpage", nextPage)
            ElseIf ModGlobals.League.GameDate = 0 Then
                ' Day 0 opens the fantasy draft.
                bAction = False

                oNext.Add("action", bAction)
                nextPage = "html/fantasydraft.html"

                oNext.Add("nextpage", nextPage)
            End If
        End If
        Return oNext
    End Function
    Public Function loadDaySchedule(webui As WebUI, jsonObj As Object)

        ' Cleared before the day schedule opens.
        ModGlobals.CanUsePriorSimDay = False
        webui.GoToPage("dayschedule.html", True)

    End Function
    Public Function loadNextPage(webui As WebUI, jsonObj As Object)
        ' Takes the nextpage value from the script object, such as the one loadAdvance returned.
        Dim nextPage As String = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "nextpage", Nothing)

        webui.GoToPage(nextPage, True)

    End Function
    Public Function loadTeamMenu(webui As WebUI, jsonObj As Object)
        Dim nextPage As Integer = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        ' An i1 of 0, which the header rows send, leaves TeamLoaded unchanged but still reopens
        ' the active screen.
        If nextPage <> 0 Then
            ModGlobals.League.TeamLoaded = nextPage
        End If
        ' The first call after OnLoadEnd only sets the flag. Later calls reopen the page that
        ' matches sActiveForm, and an unlisted form name opens nothing.
        If bPageLoaded = True Then
            If ModGlobals.sActiveForm = "Dashboard" Then
                webui.GoToPage("html/dashboard.html", True)
            ElseIf ModGlobals.sActiveForm = "Staff" Then
                webui.GoToPage("html/staff.html", True)
            ElseIf ModGlobals.sActiveForm = "Roster" Then
                webui.GoToPage("html/teamroster.html", True)
            ElseIf ModGlobals.sActiveForm = "Stats" Then
                webui.GoToPage("html/teamstats.html", True)
            ElseIf ModGlobals.sActiveForm = "Contracts" Then
                webui.GoToPage("html/teamcontracts.html", True)
            ElseIf ModGlobals.sActiveForm = "Depth" Then
                webui.GoToPage("html/depth.html", True)
            ElseIf ModGlobals.sActiveForm = "Strategy" Then
                webui.GoToPage("html/strategy.html", True)
            ElseIf ModGlobals.sActiveForm = "Insights" Then
                webui.GoToPage("html/insights.html", True)
            ElseIf ModGlobals.sActiveForm = "TeamSchedule" Then
                webui.GoToPage("html/teamschedule.html", True)
            ElseIf ModGlobals.sActiveForm = "TeamInfo" Then
                webui.GoToPage("html/teaminfo.html", True)
            ElseIf ModGlobals.sActiveForm = "TeamHistory" Then
                webui.GoToPage("html/teamhistory.html", True)
            End If
        Else
            bPageLoaded = True
        End If


    End Function
    ''' <summary>
    ''' True only when every team 1..NumTeams has a non-zero coach ID in each of slots 1..4.
    ''' Scanning continues past the first gap, but the result is the same.
    ''' </summary>
    Private Function DraftCheck() As Boolean
        Dim t As Integer, c As Integer
        Dim bOK As Boolean = True
        For t = 1 To ModGlobals.League.NumTeams

            For c = 1 To 4
                If (ModGlobals.TeamList.Item(t).GetCoachID(c) = 0) Then bOK = False
            Next c
        Next t
        Return bOK
    End Function
    ''' <summary>
    ''' Passes unless a human-owned team has an empty summer roster while still holding an eligible
    ''' player. Computer teams are skipped, and once a failure is recorded the loop stops at the
    ''' next team.
    ''' </summary>
    Private Function SummerCheck() As Boolean
        Dim t As Integer, c As Integer
        Dim bOK As Boolean = True
        For t = 1 To ModGlobals.League.NumTeams
            If bOK = False Then Exit For
            If ModGlobals.TeamList.Item(t).HumanOwned = True Then
                ' An empty summer roster sets bOK False only briefly; it is then reset to True so
                ' that the eligible roster players decide the outcome.
                If ModGlobals.SummerTeamList.Item(t).NumPlayers = 0 Then bOK = False
                If bOK = False Then
                    bOK = True

                    For c = 1 To ModGlobals.TeamList.Item(t).NumPlayers
                        ' Zero entries in the current player slots are skipped.
                        If ModGlobals.TeamList.Item(t).GetCurrentPlayers(c) > 0 Then

                            Dim rPlayer As clsPlayer = ModGlobals.PlayerList.Item(ModGlobals.TeamList.Item(t).GetCurrentPlayers(c))
                            ' Eligible means age 27 or under, experience at index 1 of at most 3,
                            ' either under 1750 credits or no experience, and either contract
                            ' years left or drafted this season. For example, a 22-year-old with 0
                            ' experience drafted in this SeasonID qualifies, so that team fails
                            ' the check.
                            If rPlayer.Age <= 27 And rPlayer.GetExperience(1) <= 3 And (rPlayer.Credits < 1750 Or rPlayer.GetExperience(1) = 0) And (rPlayer.ContractYearsLeft > 0 Or rPlayer.DraftYear = ModGlobals.League.SeasonID) Then
                                bOK = False
                            End If
                            rPlayer = Nothing
                        End If
                    Next c
                End If
            End If
        Next t
        Return bOK
    End Function
End Class
