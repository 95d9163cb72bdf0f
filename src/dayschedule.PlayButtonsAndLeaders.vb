' Runs the schedule page's web UI actions and its helpers. Callbacks show info panels, cancel a
' simulation run, or start a 2D or GC game by copying the control and jersey choices from the JSON
' payload into shared temp fields and then opening the starting lineups page. Helpers round a
' rating gap to a half-point spread, and find a team's points, assists and rebounds leaders into
' three class fields. Another helper builds the upcoming-games and record strip for the loaded
' user's team. GetLeaders is the only code that writes the leader fields, so they describe
' whichever team it was last called with.
Option Explicit On

Imports System.Math

Partial Public Class dayschedule
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Player IDs of the team leaders found by the last GetLeaders call; each is 0 when that team
    ''' had no players to rank.
    ''' </summary>
    Private iPPGleader, iAPGleader, iRPGleader As Integer ' Team Leaders
    ''' <summary>
    ''' In this file the flag is only cleared, by cancelGame.
    ''' </summary>
    Private bStopForPlay As Boolean

    ''' <summary>
    ''' Same callback shape as the other UI handlers; the payload is ignored and Nothing is
    ''' returned.
    ''' </summary>
    Public Function loadShowThree(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        ShowThreeInfo(webui)
        Return Nothing
    End Function

    Public Function loadShowDunk(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        ShowDunkInfo(webui)
        Return Nothing
    End Function

    ''' <summary>
    ''' Zeroes the remaining simulation days and the stop-for-play flag, then restores navigation,
    ''' hides the cancel button and reloads the schedule page.
    ''' </summary>
    Public Sub cancelGame()
        DaysToSim = 0
        bStopForPlay = False
        g_webUI.enableNAV()
        g_webUI.setVisible("#btncancelsim", False)
        g_webUI.GoToPage("dayschedule.html", True)
    End Sub

    Public Function loadPlay2D(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        ' A key missing from the payload gives Nothing, and CInt(Nothing) is 0, so absent choices
        ' arrive as 0 rather than failing.
        AwayControlTemp = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iActrl", Nothing))
        HomeControlTemp = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iHctrl", Nothing))
        AwayJerseyTemp = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iAjer", Nothing))
        HomeJerseyTemp = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iHjer", Nothing))

        ' The PlayType value is the only difference from loadPlayGC; it is set before navigating
        ' so the lineups page can read which mode was picked.
        PlayType = "2D"
        webui.GoToPage("startinglineups.html", True)

        Return Nothing
    End Function

    Public Function loadPlayGC(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        AwayControlTemp = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iActrl", Nothing))
        HomeControlTemp = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iHctrl", Nothing))
        AwayJerseyTemp = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iAjer", Nothing))
        HomeJerseyTemp = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iHjer", Nothing))

        PlayType = "GC"
        webui.GoToPage("startinglineups.html", True)

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the absolute gap rounded up to the next half point, and the sign is lost. Examples:
    ''' 7.6 gives 8; 7.2 and 7.5 both give 7.5 because only a fraction above 0.5 reaches the next
    ''' whole number; 7.0 stays 7.
    ''' </summary>
    Private Function GetSpread(ByVal dTeam1 As Double, ByVal dTeam2 As Double) As Double

        Dim adSpread As Double, dSpread As Double
        Dim dDecimal As Double
        Dim lTemp As Long

        dSpread = dTeam1 - dTeam2
        adSpread = Abs(dSpread)
        ' Assigning a Double to a Long in VB rounds to the nearest whole number rather than
        ' truncating, so Int drops the fraction first and dDecimal stays at 0 or above.
        lTemp = Int(adSpread)
        ' Always within 0 up to but not including 1.
        dDecimal = adSpread - lTemp
        If dDecimal > 0.5 Then
            GetSpread = lTemp + 1
        ElseIf dDecimal = 0 Then
            ' adSpread already equals lTemp here, so whole-number gaps are returned unchanged.
            GetSpread = adSpread
        Else
            GetSpread = lTemp + 0.5
        End If

    End Function

    ''' <summary>
    ''' Ranks the roster three times, once each for PPG, APG and RPG, and keeps the top player ID of
    ''' each. Teams 33 to 64 read DLeagueStatsList; every other index, including 0 and below, reads
    ''' CurrentStatsList. Each pass refills the arrays, sorts them and takes slot 1.
    ''' </summary>
    Private Sub GetLeaders(ByRef iTeam As Short) ' cached and current

        Dim i, j As Integer
        Dim iTemp As Integer
        Dim dTemp As Double
        ' Slots 1 to 20 are used and slot 0 is ignored. The team's NumPlayers must not exceed 20,
        ' or the fill loops index past the arrays.
        Dim adPts(20) As Double
        Dim aiPts(20) As Integer

        ' Or evaluates both sides; this is harmless here because both are plain comparisons.
        If iTeam <= 32 Or iTeam > 64 Then
            ' Empty slots get ID 0 and stat -1, so they sort below any real stat of zero or more
            ' and never win.
            For i = 1 To 20
                aiPts(i) = 0
                adPts(i) = -1
            Next i
            For i = 1 To TeamList.Item(iTeam).NumPlayers
                aiPts(i) = TeamList.Item(iTeam).GetCurrentPlayers(i)
                adPts(i) = CurrentStatsList.Item(TeamList.Item(iTeam).GetCurrentPlayers(i)).PPG
            Next i
            ' A bubble sort: 20 passes of 19 adjacent swaps put the stats in descending order, and
            ' each ID moves with its stat. The strict < leaves ties in roster order, so with PPGs
            ' 12, 15, 15 the first listed 15-point player ends up in slot 1.
            For i = 1 To 20
                For j = 1 To 19
                    If adPts(j) < adPts(j + 1) Then
                        dTemp = adPts(j)
                        adPts(j) = adPts(j + 1)
                        adPts(j + 1) = dTemp
                        iTemp = aiPts(j)
                        aiPts(j) = aiPts(j + 1)
                        aiPts(j + 1) = iTemp
                    End If
                Next j
            Next i
            ' An empty roster leaves ID 0 in slot 1, which becomes "no leader".
            If aiPts(1) > 0 Then
                iPPGleader = aiPts(1)
            Else
                iPPGleader = 0
            End If
            ' Same reset, fill, sort and pick steps, now for assists.
            For i = 1 To 20
                aiPts(i) = 0
                adPts(i) = -1
            Next i
            For i = 1 To TeamList.Item(iTeam).NumPlayers
                aiPts(i) = TeamList.Item(iTeam).GetCurrentPlayers(i)
                adPts(i) = CurrentStatsList.Item(TeamList.Item(iTeam).GetCurrentPlayers(i)).APG
            Next i
            For i = 1 To 20
                For j = 1 To 19
                    If adPts(j) < adPts(j + 1) Then
                        dTemp = adPts(j)
                        adPts(j) = adPts(j + 1)
                        adPts(j + 1) = dTemp
                        iTemp = aiPts(j)
                        aiPts(j) = aiPts(j + 1)
                        aiPts(j + 1) = iTemp
                    End If
                Next j
            Next i
            If aiPts(1) > 0 Then
                iAPGleader = aiPts(1)
            Else
                iAPGleader = 0
            End If
            ' Same steps again for rebounds.
            For i = 1 To 20
                aiPts(i) = 0
                adPts(i) = -1
            Next i
            For i = 1 To TeamList.Item(iTeam).NumPlayers
                aiPts(i) = TeamList.Item(iTeam).GetCurrentPlayers(i)
                adPts(i) = CurrentStatsList.Item(TeamList.Item(iTeam).GetCurrentPlayers(i)).RPG
            Next i
            For i = 1 To 20
                For j = 1 To 19
                    If adPts(j) < adPts(j + 1) Then
                        dTemp = adPts(j)
                        adPts(j) = adPts(j + 1)
                        adPts(j + 1) = dTemp
                        iTemp = aiPts(j)
                        aiPts(j) = aiPts(j + 1)
                        aiPts(j + 1) = iTemp
                    End If
                Next j
            Next i
            If aiPts(1) > 0 Then
                iRPGleader = aiPts(1)
            Else
                iRPGleader = 0
            End If

        Else 'D-League
            ' Repeats the three passes against DLeagueStatsList for teams 33 to 64.
            For i = 1 To 20
                aiPts(i) = 0
                adPts(i) = -1
            Next i
            For i = 1 To TeamList.Item(iTeam).NumPlayers
                aiPts(i) = TeamList.Item(iTeam).GetCurrentPlayers(i)
                adPts(i) = DLeagueStatsList.Item(TeamList.Item(iTeam).GetCurrentPlayers(i)).PPG
            Next i
            For i = 1 To 20
                For j = 1 To 19
                    If adPts(j) < adPts(j + 1) Then
                        dTemp = adPts(j)
                        adPts(j) = adPts(j + 1)
                        adPts(j + 1) = dTemp
                        iTemp = aiPts(j)
                        aiPts(j) = aiPts(j + 1)
                        aiPts(j + 1) = iTemp
                    End If
                Next j
            Next i
            If aiPts(1) > 0 Then
                iPPGleader = aiPts(1)
            Else
                iPPGleader = 0
            End If
            For i = 1 To 20
                aiPts(i) = 0
                adPts(i) = -1
            Next i
            For i = 1 To TeamList.Item(iTeam).NumPlayers
                aiPts(i) = TeamList.Item(iTeam).GetCurrentPlayers(i)
                adPts(i) = DLeagueStatsList.Item(TeamList.Item(iTeam).GetCurrentPlayers(i)).APG
            Next i
            For i = 1 To 20
                For j = 1 To 19
                    If adPts(j) < adPts(j + 1) Then
                        dTemp = adPts(j)
                        adPts(j) = adPts(j + 1)
                        adPts(j + 1) = dTemp
                        iTemp = aiPts(j)
                        aiPts(j) = aiPts(j + 1)
                        aiPts(j + 1) = iTemp
                    End If
                Next j
            Next i
            If aiPts(1) > 0 Then
                iAPGleader = aiPts(1)
            Else
                iAPGleader = 0
            End If
            For i = 1 To 20
                aiPts(i) = 0
                adPts(i) = -1
            Next i
            For i = 1 To TeamList.Item(iTeam).NumPlayers
                aiPts(i) = TeamList.Item(iTeam).GetCurrentPlayers(i)
                adPts(i) = DLeagueStatsList.Item(TeamList.Item(iTeam).GetCurrentPlayers(i)).RPG
            Next i
            For i = 1 To 20
                For j = 1 To 19
                    If adPts(j) < adPts(j + 1) Then
                        dTemp = adPts(j)
                        adPts(j) = adPts(j + 1)
                        adPts(j + 1) = dTemp
                        iTemp = aiPts(j)
                        aiPts(j) = aiPts(j + 1)
                        aiPts(j + 1) = iTemp
                    End If
                Next j
            Next i
            If aiPts(1) > 0 Then
                iRPGleader = aiPts(1)
            Else
                iRPGleader = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Declared as a function but returns nothing; it works by writing HTML into the #nextgames
    ''' element. It shows up to three upcoming games plus the team's record, or clears the element
    ''' when no user or no team is loaded.
    ''' </summary>
    Private Function CheckForNextGames()

        Dim sHTML As String
        Dim lTemp, j As Integer

        ' Only indices 1 to 3 are used; lTemp counts the filled entries.
        Dim iGameTeams(3) As Integer
        Dim iGameDate(3) As Integer
        Dim iGameLoc(3) As Boolean

        iGameTeams(1) = 0 : iGameTeams(2) = 0 : iGameTeams(3) = 0
        iGameDate(1) = 0 : iGameDate(2) = 0 : iGameDate(3) = 0

        lTemp = 0

        If (UserLoaded > 0) Then
            If (NonPlayerList.Item(UserLoaded).TeamID > 0) Then

                ' Scans from today's schedule day through day 365 for games where the user's team
                ' is home or visitor, recording the opponent, the day and home (True) or away.
                For i As Integer = League.GameDate To 365
                    For j = 1 To ScheduleList(i).Count
                        If ScheduleList(i).Item(j).Home = NonPlayerList.Item(UserLoaded).TeamID Then
                            lTemp = lTemp + 1
                            iGameTeams(lTemp) = ScheduleList(i).Item(j).Visitor
                            iGameDate(lTemp) = i
                            iGameLoc(lTemp) = True
                        ElseIf ScheduleList(i).Item(j).Visitor = NonPlayerList.Item(UserLoaded).TeamID Then
                            lTemp = lTemp + 1
                            iGameTeams(lTemp) = ScheduleList(i).Item(j).Home
                            iGameDate(lTemp) = i
                            iGameLoc(lTemp) = False
                        End If
                    Next j
                    ' The cap is checked only after a whole day, so it holds at three entries only
                    ' while the team has at most one game per day. Setting i to 365 ends the loop
                    ' at the next Next.
                    If lTemp >= 3 Then i = 365
                Next i

                sHTML = "<h5 style='color:#F3F4F4'>Upcoming Games</h5>"

                sHTML = sHTML & "<div style='margin-top:-10px'>"
                If lTemp > 0 Then
                    For i As Integer = 1 To lTemp
                        sHTML = sHTML & "<a class='ui mini label' style='background-color:#222222; color:white'>" 'start of click row
                        sHTML = sHTML & ConvertShortDate(iGameDate(i))
                        sHTML = sHTML & "&nbsp;&nbsp;<img class='ui right spaced avatar image' src='disk://graphics/logos/" & TeamList.Item(CInt(iGameTeams(i))).GetLogoPath() & "'>"

                        ' For teams 1 to 32 on days up to 26, the opponent's summer record from
                        ' SummerTeamList is shown, always with "vs.", since home or away is not
                        ' shown there.
                        If League.GameDate <= 26 And NonPlayerList.Item(UserLoaded).TeamID <= 32 Then
                            sHTML = sHTML & "vs. " & TeamList.Item(CInt(iGameTeams(i))).GetCityName() & " (" & SummerTeamList.Item(CInt(iGameTeams(i))).Wins & "-" & SummerTeamList.Item(CInt(iGameTeams(i))).Losses & ")"
                        Else
                            ' Home games read "vs." and away games read "@", each followed by the
                            ' opponent's season record.
                            If iGameLoc(i) Then
                                sHTML = sHTML & "vs. " & TeamList.Item(CInt(iGameTeams(i))).GetCityName() & " (" & TeamList.Item(CInt(iGameTeams(i))).Wins & "-" & TeamList.Item(CInt(iGameTeams(i))).Losses & ")"
                            Else
                                sHTML = sHTML & "@ " & TeamList.Item(CInt(iGameTeams(i))).GetCityName() & " (" & TeamList.Item(CInt(iGameTeams(i))).Wins & "-" & TeamList.Item(CInt(iGameTeams(i))).Losses & ")"
                            End If
                        End If

                        sHTML = sHTML & "</a>" 'end of click row
                    Next i
                Else
                    ' A single placeholder label stands in when nothing remains on the schedule.
                    sHTML = sHTML & "<a class='ui mini label' style='background-color:#222222; color:white'>No Games Scheduled</a>" 'start of click row
                End If

                'users team record
                With TeamList.Item(NonPlayerList.Item(UserLoaded).TeamID)
                    ' PrimeColor is an OLE color value, converted to an HTML color string for the
                    ' label background.
                    Dim sColor As String = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.PrimeColor))
                    sHTML = sHTML & "&nbsp;&nbsp;&nbsp;&nbsp;" 'start of click row
                    sHTML = sHTML & "<a class='ui mini label' style='background-color:" & sColor & "; color:white'>"
                    sHTML = sHTML & "<img class='ui right spaced avatar image' src='disk://graphics/logos/" & .GetLogoPath() & "'>"
                    sHTML = sHTML & "Your Record : " & "(" & CStr(.Wins) & "-" & CStr(.Losses) & ")"
                End With

                sHTML = sHTML & "</a>" 'end of click row

                sHTML = sHTML & "</div>" 'close off the scrolling div

            Else
                ' An empty string clears #nextgames when the loaded user has no team.
                sHTML = ""
            End If
        Else
            ' Also cleared when no user is loaded.
            sHTML = ""
        End If

        g_webUI.html("#nextgames", sHTML, False)

    End Function

End Class
