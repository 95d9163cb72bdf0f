' Runs the page for hiring free-agent coaches onto the loaded team's four staff slots. returnItems
' resets the shared selection and offer fields, and it says whether any slot is empty during the
' hiring window. loadShowCoaches lists unattached coaches. loadShowCoachToHire stores the chosen
' coach and works out interest, yearly salary and years into the class fields. loadHire then reads
' those fields to write the contract, fill the slot and log a transaction, so loadShowCoachToHire
' must run for the same coach before loadHire.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports System.Collections.Specialized
Imports ElectricUI
Imports ElectricUI.HelperLib

Public Class coachFA
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Index into NonPlayerList of the coach being viewed or hired; 0 means no coach is selected.
    ''' </summary>
    Private intSelectedCoach As Integer
    ''' <summary>
    ''' Set by returnItems when at least one of the staff slots 1 to 4 has coach ID 0; while it is
    ''' False, loadShowCoachToHire always answers interest "N".
    ''' </summary>
    Private bNeed As Boolean
    ''' <summary>
    ''' Yearly salary worked out by loadShowCoachToHire and written into each contract year by
    ''' loadHire.
    ''' </summary>
    Private lAmount As Integer
    ''' <summary>
    ''' Contract length worked out by loadShowCoachToHire; loadHire writes this many years, so a
    ''' value of 0 writes none.
    ''' </summary>
    Private intYears As Integer

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As NameValueCollection)
        'called when the page is loaded but the DOM is ready, use to run js
        sActiveForm = "Staff"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)
        'called when the DOM is ready
    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As NameValueCollection)
        'Fill in the Center part of the header with the current league, team and season.

        Dim sLabelText As String
        Dim sLeague As String
        Dim sCurrDate As String

        'Get the league name
        sLeague = League.GetLeagueName(League.LeagueLoaded)


        ' The logo markup is used only when the file exists at the logo folder plus the league's
        ' logo path; otherwise only the league name is shown.
        If (fileExists(League.GetLogoPath & League.GetLeagueLogoPath(League.LeagueLoaded))) Then
            sLabelText = "<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & "> " & sLeague
            webui.setCenterWindowRegion(sLabelText)

        Else
            webui.setCenterWindowRegion(sLeague)
        End If

        'get the current date
        sCurrDate = GetToday()
        webui.setRightWindowRegion(sCurrDate)
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)
        'called when page is unloaded, use to do things like clean up
    End Sub


    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
        'called when page is unloading, change cancel to true to stop
    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"

    End Function

    Public Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim myitems As New Dictionary(Of String, Object)()

        ' All four shared fields are cleared here so that an offer or selection from an earlier
        ' visit does not reach loadHire.
        intSelectedCoach = 0
        bNeed = False
        lAmount = 0
        intYears = 0
        'if we have a position that needs hiring show those else nothing


        If (League.GameDate >= 9) And (League.GameDate <= 352) Then

            ' Slot 1 is head coach and slots 2 to 4 are assistants, and a single empty slot is
            ' enough to open hiring. Outside game dates 9 to 352, bNeed stays False, so the page
            ' is inactive even if slots are empty.
            For i = 1 To 4
                If TeamList(League.TeamLoaded).GetCoachID(i) = 0 Then
                    bNeed = True
                End If
            Next

            If bNeed Then
                ' The position dropdown gets only the slots that are empty, as built by getNeeds.
                webui.html("#ddselectcoachpos", CStr(getNeeds), False)
                myitems.Add("active", "Y")
            Else
                myitems.Add("active", "N")
            End If
        Else
            myitems.Add("active", "N")
        End If


        Return myitems

    End Function

    ''' <summary>
    ''' Each empty slot becomes one item whose data-value is its slot number, which comes back later
    ''' as "level". For example, a team with only a head coach and a 2nd assistant gets items 2 and
    ''' 4.
    ''' </summary>
    Private Function getNeeds()
        Dim sOutput As New StringBuilder

        'hc
        For i = 1 To 4
            If TeamList(League.TeamLoaded).GetCoachID(i) = 0 Then
                If i = 1 Then
                    sOutput.Append("<div Class='item' data-value='1'> Head Coach</div>")
                ElseIf i = 2 Then
                    sOutput.Append("<div Class='item' data-value='2'> 1st Assistant</div>")
                ElseIf i = 3 Then
                    sOutput.Append("<div Class='item' data-value='3'> 2nd Assistant</div>")
                ElseIf i = 4 Then
                    sOutput.Append("<div Class='item' data-value='4'> 3rd Assistant</div>")
                End If
            End If
        Next

        Return sOutput.ToString()

    End Function

    ''' <summary>
    ''' Reads the four level checkboxes b1 to b4 and returns table head and body markup as one
    ''' string.
    ''' </summary>
    Public Function loadShowCoaches(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim bFilter As Boolean
        Dim i As Integer
        Dim k As Integer
        Dim sOutput As New StringBuilder
        Dim SW As Boolean()
        Dim LStrat As Integer
        Dim dPct As Double

        ' Index 0 is left unused so that indexes 1 to 4 match the slot levels.
        ReDim SW(4)

        SW(1) = CBool(getValueFromJSDataObject(jsonObj, "b1", Nothing))
        SW(2) = CBool(getValueFromJSDataObject(jsonObj, "b2", Nothing))
        SW(3) = CBool(getValueFromJSDataObject(jsonObj, "b3", Nothing))
        SW(4) = CBool(getValueFromJSDataObject(jsonObj, "b4", Nothing))

        sOutput.Append("<thead><tr><th>NPID</th><th>Name</th><th>Age</th><th>Experience</th><th>Eval Off</th><th>Eval Def</th><th>Eval Pot</th><th>Player Dev</th><th>Strategy</th></tr></thead>")
        sOutput.Append("<tbody>")

        For i = 1 To _
            NonPlayerList.Count

            'only get free agent coaches
            If NonPlayerList(i).TeamID = 0 And NonPlayerList(i).IsCoach And Not NonPlayerList(i).IsHuman Then

                ' A coach passes if any ticked level k is at most his CoachLevel. For example, a
                ' level-3 coach shows when b1, b2 or b3 is ticked, but not when only b4 is ticked.
                bFilter = False
                For k = 1 To 4
                    If SW(k) Then
                        If NonPlayerList(i).CoachLevel >= k Then
                            bFilter = True
                        End If
                    End If
                Next k

                'hire an hc if he was a bad asst but is otherwise suitable an hc
                If NonPlayerList(i).CoachLevel = 1 And SW(2) Then
                    ' A level-1 coach is also listed for 1st assistant if he has under 400 wins
                    ' and a win rate below 0.6. With no wins the rate is set to 0, which avoids
                    ' dividing by zero when he also has no losses. For example, 120 wins and 100
                    ' losses gives 0.545, so he is listed.
                    If NonPlayerList(i).GetWins(1) > 0 Then
                        dPct = NonPlayerList(i).GetWins(1) / (NonPlayerList(i).GetWins(1) + NonPlayerList(i).GetLosses(1))
                    Else
                        dPct = 0
                    End If
                    If (NonPlayerList(i).GetWins(1) < 400) And (dPct < 0.6) Then
                        bFilter = True
                    End If
                End If

                If bFilter Then
                    With NonPlayerList(i)


                        ' Chooses the experience column: league 1 uses 1, league 2 uses 2, and any
                        ' higher league uses 3. If LeagueLoaded is 0 or less, LStrat stays 0.
                        If League.LeagueLoaded = 1 Then
                            LStrat = 1
                        ElseIf League.LeagueLoaded = 2 Then
                            LStrat = 2
                        ElseIf League.LeagueLoaded > 2 Then
                            LStrat = 3
                        End If
                        ' The evaluation columns always use index 1, and only Experience depends
                        ' on the league.
                        sOutput.Append("<tr><td>" & .NonPlayerID & "</td><td><a nonplayerID=" & .NonPlayerID & " class='nonplayer-link'>" & .GetFirstName & " " & .GetLastName & "</a></td><td data-label='Age'>" & .Age & "</td><td data-label='Experience'>" & .GetExperience(LStrat) & "</td><td data-label='Eval Off'>" & .GetEvalOff(1) & "</td><td data-label='Eval Def'>" & .GetEvalDef(1) & "</td><td data-label='Eval Pot'>" & .GetEvalPot(1) & "</td><td data-label='Player Dev'>" & .GetDevPlayer(1) & "</td><td data-label='Strategy'>" & .GetStrategy(1) & "</td></tr>")
                    End With
                End If
            End If
        Next i

        sOutput.Append("</tbody>")

        Return sOutput.ToString()

    End Function

    Public Function loadShowCoachToHire(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim bInterest As Boolean
        Dim myitems As New Dictionary(Of String, Object)()
        Dim dPct As Double
        Dim iLevel As Integer

        ' The npID is used straight away as a NonPlayerList index here and in loadHire.
        intSelectedCoach = getValueFromJSDataObject(jsonObj, "npID", Nothing)

        ' An empty level becomes 0, and since CoachLevel is then never below it, the coach counts
        ' as interested.
        If CStr(getValueFromJSDataObject(jsonObj, "level", Nothing)) = "" Then
            iLevel = 0
        Else
            iLevel = CInt(getValueFromJSDataObject(jsonObj, "level", Nothing))
        End If

        If intSelectedCoach > 0 Then
            bInterest = True

            ' Uses the same rule as the list filter: he is interested only if CoachLevel is at
            ' least the requested slot. For example, a level-2 coach is willing for slot 3 but not
            ' for slot 1.
            If NonPlayerList(intSelectedCoach).CoachLevel < iLevel Then
                bInterest = False

                'OK, hire an hc if he was a bad asst but is otherwise suitable an hc
                If NonPlayerList(intSelectedCoach).CoachLevel = 1 And iLevel = 2 Then

                    If NonPlayerList(intSelectedCoach).GetWins(1) > 0 Then
                        dPct = NonPlayerList(intSelectedCoach).GetWins(1) / (NonPlayerList(intSelectedCoach).GetWins(1) + NonPlayerList(intSelectedCoach).GetLosses(1))
                    Else
                        dPct = 0
                    End If

                    If (NonPlayerList(intSelectedCoach).GetWins(1) < 400) And (dPct < 0.6) Then
                        bInterest = True
                    End If


                End If
            End If

            If Not bInterest Then
                lAmount = 0
                intYears = 0
                webui.html("#contractoffer", "<div classs='vertical-center'><h3>Not Interested</h3></div>", False)
            Else

                ' Teams numbered above NumTeams skip the coach's own demands and get the flat
                ' offer below.
                If (League.TeamLoaded <= League.NumTeams) Then

                    lAmount = NonPlayerList(intSelectedCoach).GetCurrentDemand(League.TeamLoaded)
                    If (iLevel = 2) And (NonPlayerList(intSelectedCoach).CoachLevel = 1) Then
                        ' A head-coach-level coach taking the 1st assistant slot asks half. For
                        ' example, 300000 becomes 150000, and Int truncates any half dollar.
                        lAmount = Int(lAmount / 2)
                    End If
                    intYears = NonPlayerList(intSelectedCoach).GetYearsDemand(League.TeamLoaded)
                    webui.html("#contractoffer", "<div classs='vertical-center'><h3 style='color:#D5D6D7'>Asking : $" + Format(lAmount, "0,000") + " per year / " & intYears & " years</h3></div>", False)
                Else
                    ' The flat offer drops 20000 per level. For example, level 3 gives 100000 -
                    ' 60000 = 40000 for one year, and level 0 gives 100000.
                    lAmount = 100000 - (iLevel * 20000)
                    intYears = 1
                    webui.html("#contractoffer", "<div classs='vertical-center'><h3 style='color:#D5D6D7'>Asking : $" + Format(lAmount, "0,000") + " per year / " & intYears & " years</h3></div>", False)
                End If

            End If
        Else
            bInterest = False
            lAmount = 0
            intYears = 0
            ' The empty label clears any offer shown for an earlier selection.
            webui.html("#contractoffer", "<label></label>", False)

        End If

        ' Interest is reported only when returnItems found an empty slot earlier in this instance.
        If Not bNeed Then
            myitems.Add("interest", "N")
        Else

            If bInterest Then
                myitems.Add("interest", "Y")
            Else
                myitems.Add("interest", "N")
            End If
        End If

        Return myitems

    End Function

    ''' <summary>
    ''' Applies the hire using lAmount and intYears from the last loadShowCoachToHire call, not
    ''' values sent by the page.
    ''' </summary>
    Public Function loadHire(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim iLevel As Integer
        Dim NP As clsNonPlayer
        Dim sCoachLevel As String
        Dim sAction As String
        Dim T As New clsTransaction
        Dim y As Integer

        intSelectedCoach = getValueFromJSDataObject(jsonObj, "npID", Nothing)

        ' A missing position stops the call with a toast before anything is changed.
        If CStr(getValueFromJSDataObject(jsonObj, "level", Nothing)) = "" Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You did not select the position to hire this coach for!')")
            Return Nothing

        End If

        iLevel = CInt(getValueFromJSDataObject(jsonObj, "level", Nothing))

        sCoachLevel = ""

        If intSelectedCoach > 0 Then

            ' The contract is written directly only outside multiplayer leagues or when UserLoaded
            ' is 0; otherwise the user only gets a toast and nothing changes.
            If Not League.IsMPLeague Or UserLoaded = 0 Then
                NP = NonPlayerList(intSelectedCoach)
                'create contract
                For y = 1 To intYears
                    NP.SetContractYear(lAmount, y)
                Next y
                NP.ContractYears = intYears
                NP.TeamID = League.TeamLoaded
                ' The coach's level is overwritten with the slot he is hired for, so a level-1
                ' coach hired as 1st assistant becomes level 2.
                NP.CoachLevel = iLevel
                NP.Attitude = 100
                NP = Nothing
                ' Points the team's slot iLevel at this coach, so getNeeds and returnItems no
                ' longer see that slot as empty.
                TeamList(League.TeamLoaded).SetCoachID(intSelectedCoach, CInt(iLevel))
                Dim saltreal As Long = (lAmount * intYears)

                If iLevel = 1 Then
                    sCoachLevel = "head coach"
                ElseIf iLevel = 2 Then
                    sCoachLevel = "1st assistant coach"
                ElseIf iLevel = 3 Then
                    sCoachLevel = "2nd assistant coach"
                ElseIf iLevel = 4 Then
                    sCoachLevel = "3rd assistant coach"
                End If

                Dim CoachToHire As String = "The " & TeamList(League.TeamLoaded).GetTeamName & " have hired " & NonPlayerList(intSelectedCoach).GetFirstName & " " & NonPlayerList(intSelectedCoach).GetLastName & " as their " & sCoachLevel
                ' The logged action carries the same nonplayer-link markup used in the coach
                ' table.
                sAction = "The " & TeamList(League.TeamLoaded).GetTeamName & " have hired <a nonplayerID=" & NonPlayerList(intSelectedCoach).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList(intSelectedCoach).GetFirstName & " " & NonPlayerList(intSelectedCoach).GetLastName & "</a> as their " & sCoachLevel

                ' The transaction is stamped with the current game date, team and season before it
                ' is added to the list.
                T = New clsTransaction
                T.GameDate = League.GameDate
                T.TeamID = TeamList(League.TeamLoaded).TeamID
                T.Season = League.SeasonID
                T.SetAction(sAction)
                TransactionList.Add(T)

            Else
                g_webUI.executeJavaScript("_e.include.msgboxToast('To hire this coach please email your commissioner')")
            End If
        End If

        ' Returns to the staff page whether the hire was applied or refused; only a missing
        ' position returns earlier.
        webui.GoToPage("staff.html", True)
        Return Nothing

    End Function

    Public Function loadCancelHire(ByVal webui As WebUI, ByVal jsonObj As Object)
        'go back
        webui.GoToPage("staff.html", True)
        Return Nothing

    End Function


End Class
