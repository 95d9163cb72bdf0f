Option Strict Off
Option Explicit On

Imports ElectricUI

Partial Public Class dayschedule
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' loadShowPreview draws something only when this equals 1.
    ''' </summary>
    Dim g_iPageLoad As Integer

    ''' <summary>
    ''' Holds a game number per box and is indexed by iBox from the page.
    ''' </summary>
    Dim iGames() As Integer

    ''' <summary>
    ''' Builds the preview for the game in the chosen box. The header goes into #previewheader, and
    ''' the stat leaders, injuries and team stats go into #previewarea, after which vbPreviewGame is
    ''' called. Nothing is drawn unless g_iPageLoad is 1 and a scheduled game matches with both team
    ''' numbers positive. The function always returns Nothing.
    ''' </summary>
    Function loadShowPreview(ByVal webui As WebUI, ByVal jsonObj As Object)
        ' iBox indexes iGames to pick the game number to preview.
        Dim iBox As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iBox", Nothing)
        ' iVTeam and iHTeam start at 0 and are overwritten by each schedule entry whose GameNo
        ' matches. Everything below, including the vbPreviewGame call, uses the pair from the
        ' entry currently being processed.
        Dim iVTeam As Integer = 0
        Dim iHTeam As Integer = 0
        ' k walks the day's schedule items. i walks roster slots in the two injury reports.
        Dim k As Integer
        Dim i As Integer
        ' dVSpread and dHSpread hold each team's CalculateTeamSpread figure. The same pair decides
        ' the favourite and, summed, gives the over/under total.
        Dim dVSpread As Double
        Dim dHSpread As Double

        ' Any other value skips straight to Return Nothing, so neither #previewheader nor
        ' #previewarea is changed and vbPreviewGame is not called.
        If g_iPageLoad = 1 Then
            ' Count is read once, before the loop starts.
            Dim iCount As Integer = ScheduleList(intDay4Sim).Count()
            ' The day's schedule is read from item 1 through Count. There is no Exit For, so every
            ' game with a matching GameNo is rendered in turn, and each sends its own output to
            ' the page.
            For k = 1 To iCount
                ' ScheduleList(intDay4Sim) is the list for the day number held in intDay4Sim.
                ' iGames(iBox) is looked up again on each pass and compared with the entry's
                ' GameNo.
                If ScheduleList(intDay4Sim).Item(k).GameNo = iGames(iBox) Then
                    ' Visitor and Home are used directly as TeamList keys. Further down they also
                    ' choose between CurrentStatsList and DLeagueStatsList, so the same number
                    ' means a team position in both places.
                    iVTeam = ScheduleList(intDay4Sim).Item(k).Visitor
                    ' The home number is read from the same schedule entry, so the pair always
                    ' comes from one game.
                    iHTeam = ScheduleList(intDay4Sim).Item(k).Home

                    ' If either team number is zero, the game is not rendered.
                    If iVTeam > 0 And iHTeam > 0 Then
                        ' CalculateTeamSpread is called with the team's TeamList number. The two
                        ' results are compared to choose the favourite and added together for the
                        ' over/under.
                        dVSpread = CalculateTeamSpread(iVTeam)
                        ' The home figure is fetched unmodified here. Its bonus is applied on the
                        ' next line, before any comparison reads it.
                        dHSpread = CalculateTeamSpread(iHTeam)
                        ' The home team gets three points added before the comparison. Home is
                        ' therefore the favourite unless the visitor's raw figure beats it by more
                        ' than 3. With visitor 104 and home 102, home becomes 105 and is favoured.
                        dHSpread = dHSpread + 3
                        ' sReturnText is declared with an initializer inside the loop, so it
                        ' starts empty for each matching game.
                        Dim sReturnText As String = ""
                        ' dRandomSpread is only filled in the home and visitor branches. The tie
                        ' branch writes a fixed 1 into the text instead.
                        Dim dRandomSpread As Double
                        ' Each of the three branches below assigns sFavorite, so it is set before
                        ' the header concatenation reads it.
                        Dim sFavorite As String

                        ' The header's three columns split 6, 85 and 9 percent across the visitor
                        ' logo, the matchup text and the home logo.
                        sReturnText = "<div class='ui three column grid'>"

                        sReturnText = sReturnText & "<div class='column' style='width:6%'>"
                        sReturnText = sReturnText & "<img src='disk://graphics/logos/" & TeamList.Item(iVTeam).GetLogoPath() & "' height='50px' width='50px'>"
                        ' Closes the 6% visitor logo column.
                        sReturnText = sReturnText & "</div>"

                        ' The middle column holds one line of matchup text, for example "City Name
                        ' (12-8) @ ", with the home city, name and record appended further down.
                        sReturnText = sReturnText & "<div class='column' style='width:85%'>"
                        ' The <center> opened here is closed only by the tail of sFavorite.
                        sReturnText = sReturnText & "<center>" & TeamList.Item(iVTeam).GetCityName() & " " & TeamList.Item(iVTeam).GetTeamName() & " (" & TeamList.Item(iVTeam).Wins & "-" & TeamList.Item(iVTeam).Losses & ") @ "

                        'home
                        If dHSpread > dVSpread Then
                            ' Home spreads of 11 or more drop by 3 before the 1 to 18 clamp. So 10
                            ' shows as 10, 11 as 8, 14 as 11 and 25 as 18.
                            dRandomSpread = GetSpread(dHSpread, dVSpread)
                            ' The reduction runs before the clamp. A GetSpread result of 21
                            ' becomes 18 and stays there, while 22 becomes 19 and is then cut to
                            ' 18.
                            If dRandomSpread >= 11 Then
                                dRandomSpread = dRandomSpread - 3
                            End If
                            ' The upper bound applies after the reduction. A home result of 20
                            ' therefore turns into 17 and passes this check unchanged.
                            If dRandomSpread > 18 Then
                                dRandomSpread = 18
                            ElseIf dRandomSpread < 1 Then
                                ' A result below 1, such as 0.5, is raised to 1, so the home
                                ' favourite is shown by at least one point.
                                dRandomSpread = 1
                            End If
                            ' The over/under adds both figures, including the home team's extra 3,
                            ' and Int drops the fraction, so 104.6 and 105.8 give 210. The spread
                            ' goes in unformatted, as the Double's default text.
                            sFavorite = "FAVORITE : " & TeamList.Item(iHTeam).GetTeamAbbrev() & " (-" & dRandomSpread & ") &nbsp;&nbsp;&nbsp;&nbsp;&nbsp; OVER/UNDER : " & Int(dVSpread + dHSpread) & "</p></center>"
                        ElseIf dVSpread > dHSpread Then
                            ' A visiting favourite gets no reduction and is held between 1 and 8
                            ' points, so a raw 12 shows as 8.
                            dRandomSpread = GetSpread(dVSpread, dHSpread)
                            ' Only the upper bound differs from the home branch. With no
                            ' reduction, 8 stays 8, 8.5 becomes 8 and 0.3 becomes 1.
                            If dRandomSpread > 8 Then
                                dRandomSpread = 8
                            ElseIf dRandomSpread < 1 Then
                                ' This floor matches the home branch, so neither favourite can
                                ' show a spread under one point.
                                dRandomSpread = 1
                            End If
                            ' The text matches the home branch except for the visitor's
                            ' abbreviation. A clamped 6.5 appears as (-6.5).
                            sFavorite = "FAVORITE : " & TeamList.Item(iVTeam).GetTeamAbbrev() & " (-" & dRandomSpread & ") &nbsp;&nbsp;&nbsp;&nbsp;&nbsp; OVER/UNDER : " & Int(dVSpread + dHSpread) & "</p></center>"
                        Else
                            ' On an exact tie the home team is listed as a one-point favourite.
                            ' The over/under keeps one decimal in this branch, so 210.4 shows as
                            ' 210.4 rather than 210.
                            sFavorite = "FAVORITE : " & TeamList.Item(iHTeam).GetTeamAbbrev() & " (-1) &nbsp;&nbsp;&nbsp;&nbsp;&nbsp; OVER/UNDER : " & Format((dVSpread + dHSpread), "0.0") & "</p></center>"
                        End If

                        ' sFavorite ends by closing the <p> opened here and the <center> opened in
                        ' the visitor line, so it has to stay at the very end of this
                        ' concatenation.
                        sReturnText = sReturnText & TeamList.Item(iHTeam).GetCityName() & " " & TeamList.Item(iHTeam).GetTeamName() & " (" & TeamList.Item(iHTeam).Wins & "-" & TeamList.Item(iHTeam).Losses & ")<br><p style='font-size:12px; color:gray'>ARENA : " & TeamList.Item(iHTeam).GetArena() & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp; " & sFavorite

                        ' Closes the 85% matchup column opened before the visitor's name.
                        sReturnText = sReturnText & "</div>"

                        ' The home logo column is 9% wide and uses the same path prefix and
                        ' 50-pixel size as the visitor logo.
                        sReturnText = sReturnText & "<div class='column' style='width:9%'>"
                        sReturnText = sReturnText & "<img src='disk://graphics/logos/" & TeamList.Item(iHTeam).GetLogoPath() & "' height='50px' width='50px'>"
                        ' Closes the home logo column.
                        sReturnText = sReturnText & "</div>"

                        ' Closes the header grid. The header markup is complete only at this
                        ' point, just before it is sent.
                        sReturnText = sReturnText & "</div>"

                        ' The header is sent on its own before sReturnText is reused for the body.
                        g_webUI.html("#previewheader", sReturnText, False)

                        sReturnText = ""
                        ' The body starts with the Stat Leaders heading and a divider. From here
                        ' on, sReturnText holds only #previewarea content.
                        sReturnText = "<h5>Stat Leaders</h5><div class='ui divider'></div>"

                        ' This grid takes the visitor's three leader columns first and then, when
                        ' a points leader exists, three stat columns. The three-column grid wraps
                        ' those six into two rows, so each stat block sits under its leader's
                        ' name.
                        sReturnText = sReturnText & "<div class='ui three column grid'>"

                        ' GetLeaders fills the shared iPPGleader, iAPGleader and iRPGleader
                        ' fields. The visitor's leader and stat columns must be built from them
                        ' before the home call below overwrites them.
                        GetLeaders(iVTeam)

                        ' Each leader column is a bold 12-pixel category heading followed by the
                        ' leader's line, if there is one.
                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<div style='font-size:12px'><b>POINTS</b></div>"
                        ' Both branches close the column div, so the grid stays balanced whether
                        ' or not a leader exists.
                        If iPPGleader > 0 Then
                            With PlayerList.Item(iPPGleader)
                                ' The line shows a 15-pixel logo, "#", the jersey number and the
                                ' player's first and last name. The logo comes from iVTeam, not
                                ' from the player record.
                                sReturnText = sReturnText & "<img src='disk://graphics/logos/" & TeamList.Item(iVTeam).GetLogoPath() & "' height='15px' width='15px'>#" & .JerseyNum & " " & .GetFirstName & " " & .GetLastName
                            End With
                            ' With or without a name, only the outer column div is left to close,
                            ' because the heading div closed itself.
                            sReturnText = sReturnText & "</div>"
                        Else
                            sReturnText = sReturnText & "</div>"
                        End If

                        ' The assists column follows the same layout as the points column, filled
                        ' from iAPGleader.
                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<div style='font-size:12px'><b>ASSISTS</b></div>"
                        If iAPGleader > 0 Then
                            With PlayerList.Item(iAPGleader)
                                ' The visitor's logo is used here too, paired with the assist
                                ' leader's jersey number and name.
                                sReturnText = sReturnText & "<img src='disk://graphics/logos/" & TeamList.Item(iVTeam).GetLogoPath() & "' height='15px' width='15px'>#" & .JerseyNum & " " & .GetFirstName & " " & .GetLastName
                            End With
                            sReturnText = sReturnText & "</div>"
                        Else
                            sReturnText = sReturnText & "</div>"
                        End If

                        ' The rebounds column repeats the layout once more for the leader in
                        ' iRPGleader.
                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<div style='font-size:12px'><b>REBOUNDS</b></div>"
                        If iRPGleader > 0 Then
                            With PlayerList.Item(iRPGleader)
                                ' This is the third and last visitor leader line. After it, the
                                ' first row of the grid is complete.
                                sReturnText = sReturnText & "<img src='disk://graphics/logos/" & TeamList.Item(iVTeam).GetLogoPath() & "' height='15px' width='15px'>#" & .JerseyNum & " " & .GetFirstName & " " & .GetLastName
                            End With
                            sReturnText = sReturnText & "</div>"
                        Else
                            ' A missing rebound leader still yields an empty column, so the first
                            ' row always has three cells.
                            sReturnText = sReturnText & "</div>"
                        End If

                        'display stats
                        DummyStatsList = Nothing
                        ' Team numbers 1 to 32 and above 64 read from CurrentStatsList, and 33 to
                        ' 64 read from DLeagueStatsList. The list is chosen by the team's number,
                        ' not by the player's.
                        If iVTeam <= 32 Or iVTeam > 64 Then
                            ' For example, team 20 and team 70 read from CurrentStatsList, and
                            ' team 40 reads from DLeagueStatsList.
                            DummyStatsList = CurrentStatsList
                        Else
                            ' DummyStatsList is a shared field, so after this method it still
                            ' points at the list chosen for the last team processed.
                            DummyStatsList = DLeagueStatsList
                        End If
                        ' All three stat blocks are emitted or skipped together, keyed on
                        ' iPPGleader alone. The assist and rebound blocks then index with
                        ' iAPGleader and iRPGleader from the same GetLeaders call.
                        If iPPGleader > 0 Then
                            ' The stats lists are indexed by the same player number as PlayerList.
                            With DummyStatsList.Item(iPPGleader)
                                ' The negative top margin pulls each stat column up toward the
                                ' leader names in the row above.
                                sReturnText = sReturnText & "<div class='ui column' style='margin-top:-20px'>"
                                sReturnText = sReturnText & "<div class='ui mini inverted statistics'>"
                                ' Each statistic is a value div over a label div, nested inside
                                ' the mini inverted statistics group.
                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                sReturnText = sReturnText & Format(.PPG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "PPG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"

                                ' The second figure in the points leader's column is field goal
                                ' percentage.
                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                ' FGPct and FTPct hold fractions and are scaled to percent here,
                                ' so 0.462 shows as 46.2.
                                sReturnText = sReturnText & Format(.FGPct * 100, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "FG%"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"

                                ' Free throw percentage is scaled the same way as FG%, so 0.815
                                ' shows as 81.5.
                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                sReturnText = sReturnText & Format(.FTPct * 100, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "FT%"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                                ' These two closes end the statistics group and the column,
                                ' leaving the grid open for the next stat column.
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                            End With

                            ' The assist leader's column shows APG, TOPG and MPG from the record
                            ' at iAPGleader in the chosen stats list.
                            With DummyStatsList.Item(iAPGleader)
                                sReturnText = sReturnText & "<div class='ui column' style='margin-top:-20px'>"
                                sReturnText = sReturnText & "<div class='ui mini inverted statistics'>"
                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                ' Per-game figures are formatted to one decimal, so 7.25 shows as
                                ' 7.3 under standard rounding.
                                sReturnText = sReturnText & Format(.APG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "APG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"

                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                ' Turnovers per game take the middle slot of the assist leader's
                                ' column.
                                sReturnText = sReturnText & Format(.TOPG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "TOPG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"

                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                ' Minutes per game is the last figure for the assist leader.
                                sReturnText = sReturnText & Format(.MPG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "MPG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                            End With

                            ' The rebound leader's column shows RPG, then the dRPG and ORPG fields
                            ' under the DRPG and ORPG labels.
                            With DummyStatsList.Item(iRPGleader)
                                sReturnText = sReturnText & "<div class='ui column' style='margin-top:-20px'>"
                                sReturnText = sReturnText & "<div class='ui mini inverted statistics'>"
                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                sReturnText = sReturnText & Format(.RPG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "RPG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"

                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                ' The value comes from the dRPG field and is labelled DRPG.
                                sReturnText = sReturnText & Format(.dRPG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "DRPG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"

                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                ' The ORPG field fills the last slot of the visitor's stat row.
                                sReturnText = sReturnText & Format(.ORPG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "ORPG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                                ' Closes the rebound statistics group and its column, which
                                ' completes the second row.
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                            End With
                        End If
                        ' Closes the visitor's three-column grid opened before GetLeaders.
                        sReturnText = sReturnText & "</div>"

                        ' This break separates the visitor's grid from the home grid.
                        sReturnText = sReturnText & "<br>"

                        ' The home grid uses the same two-row layout: three leader columns, then
                        ' three stat columns when a home points leader exists.
                        sReturnText = sReturnText & "<div class='ui three column grid'>"

                        ' This overwrites the visitor's leaders, so every leader read from here on
                        ' refers to the home team.
                        GetLeaders(iHTeam)

                        ' The home leader columns repeat the visitor layout, with the logo taken
                        ' from iHTeam.
                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<div style='font-size:12px'><b>POINTS</b></div>"
                        ' iPPGleader now holds the home points leader set by GetLeaders(iHTeam).
                        If iPPGleader > 0 Then
                            With PlayerList.Item(iPPGleader)
                                sReturnText = sReturnText & "<img src=disk://graphics/logos/" & TeamList.Item(iHTeam).GetLogoPath() & " height='15px' width='15px'>#" & .JerseyNum & " " & .GetFirstName & " " & .GetLastName
                            End With
                            sReturnText = sReturnText & "</div>"
                        Else
                            sReturnText = sReturnText & "</div>"
                        End If

                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<div style='font-size:12px'><b>ASSISTS</b></div>"
                        ' The home assist leader comes from the same GetLeaders(iHTeam) call.
                        If iAPGleader > 0 Then
                            With PlayerList.Item(iAPGleader)
                                sReturnText = sReturnText & "<img src=disk://graphics/logos/" & TeamList.Item(iHTeam).GetLogoPath() & " height='15px' width='15px'>#" & .JerseyNum & " " & .GetFirstName & " " & .GetLastName
                            End With
                            sReturnText = sReturnText & "</div>"
                        Else
                            sReturnText = sReturnText & "</div>"
                        End If

                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<div style='font-size:12px'><b>REBOUNDS</b></div>"
                        ' The home rebound leader is checked on its own, as in the visitor grid.
                        If iRPGleader > 0 Then
                            With PlayerList.Item(iRPGleader)
                                ' The 15-pixel logo here is the home team's.
                                sReturnText = sReturnText & "<img src='disk://graphics/logos/" & TeamList.Item(iHTeam).GetLogoPath() & "' height='15px' width='15px'>#" & .JerseyNum & " " & .GetFirstName & " " & .GetLastName
                            End With
                            sReturnText = sReturnText & "</div>"
                        Else
                            ' An empty column still closes here, keeping the home first row at
                            ' three cells.
                            sReturnText = sReturnText & "</div>"
                        End If

                        'display stats
                        DummyStatsList = Nothing
                        ' The same team-number split is applied to the home team.
                        If iHTeam <= 32 Or iHTeam > 64 Then
                            ' For example, a home team numbered 45 reads its leaders' stats from
                            ' DLeagueStatsList, whichever list the visitor used.
                            DummyStatsList = CurrentStatsList
                        Else
                            ' This assignment replaces the visitor's choice in DummyStatsList.
                            DummyStatsList = DLeagueStatsList
                        End If

                        ' The same single check on iPPGleader decides all three home stat blocks.
                        If iPPGleader > 0 Then
                            ' These blocks read the list chosen for the home team, indexed by the
                            ' leaders that GetLeaders(iHTeam) just set.
                            With DummyStatsList.Item(iPPGleader)
                                sReturnText = sReturnText & "<div class='ui column' style='margin-top:-20px'>"
                                sReturnText = sReturnText & "<div class='ui mini inverted statistics'>"
                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                ' The home points leader's PPG is shown to one decimal.
                                sReturnText = sReturnText & Format(.PPG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "PPG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"

                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                ' Home FG% is scaled by 100 and formatted the same way as the
                                ' visitor's.
                                sReturnText = sReturnText & Format(.FGPct * 100, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "FG%"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"

                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                sReturnText = sReturnText & Format(.FTPct * 100, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "FT%"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                            End With

                            ' The home assist leader's column shows APG, TOPG and MPG.
                            With DummyStatsList.Item(iAPGleader)
                                sReturnText = sReturnText & "<div class='ui column' style='margin-top:-20px'>"
                                sReturnText = sReturnText & "<div class='ui mini inverted statistics'>"
                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                sReturnText = sReturnText & Format(.APG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "APG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"

                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                sReturnText = sReturnText & Format(.TOPG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "TOPG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"

                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                sReturnText = sReturnText & Format(.MPG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "MPG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                            End With

                            ' The home rebound leader's column shows RPG, DRPG and ORPG.
                            With DummyStatsList.Item(iRPGleader)
                                sReturnText = sReturnText & "<div class='ui column' style='margin-top:-20px'>"
                                sReturnText = sReturnText & "<div class='ui mini inverted statistics'>"
                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                sReturnText = sReturnText & Format(.RPG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "RPG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"

                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                sReturnText = sReturnText & Format(.dRPG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "DRPG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"

                                sReturnText = sReturnText & "<div class='statistic'>"
                                sReturnText = sReturnText & "<div class='value'>"
                                sReturnText = sReturnText & Format(.ORPG, "0.0")
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "<div class='label'>"
                                sReturnText = sReturnText & "ORPG"
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                                ' Closes the last home statistics group and column.
                                sReturnText = sReturnText & "</div>"
                                sReturnText = sReturnText & "</div>"
                            End With
                        End If
                        ' Closes the home team's three-column grid.
                        sReturnText = sReturnText & "</div>"

                        ' This break comes before the injury section.
                        sReturnText = sReturnText & "<br>"

                        'injury report
                        sReturnText = sReturnText & "<h5>Injury Report</h5><div class='ui divider'></div>"
                        ' One flag serves both injury reports and is reset at the start of each
                        ' team's block.
                        Dim bInjury As Boolean

                        With TeamList.Item(iVTeam)
                            ' bInjury is reset for each team, so the "No injured players" line
                            ' reflects only this roster.
                            bInjury = False
                            ' Each report opens with the team's 20-pixel logo and its bold city
                            ' and name.
                            sReturnText = sReturnText & "<img src='disk://graphics/logos/" & .GetLogoPath() & "' height='20px' width='20px'>&nbsp;&nbsp;<b>" & .GetCityName & " " & .GetTeamName & "</b>"

                            ' Roster slots run from 1 to NumPlayers, and GetCurrentPlayers gives
                            ' the PlayerList index for each slot.
                            For i = 1 To .NumPlayers
                                ' Only injury IDs from 1 to 55 are reported. A player with 0, or
                                ' with anything from 56 up, is left off the report and does not
                                ' set bInjury.
                                If PlayerList.Item(.GetCurrentPlayers(i)).InjuryID > 0 And PlayerList.Item(.GetCurrentPlayers(i)).InjuryID < 56 Then
                                    ' The flag is set as soon as one roster player passes the ID
                                    ' check, which suppresses the "No injured players" line after
                                    ' the loop.
                                    bInjury = True
                                    ' Injury codes up to 2 show as PROB, and higher codes show as
                                    ' OUT.
                                    If InjuryList.Item(PlayerList.Item(.GetCurrentPlayers(i)).InjuryID).InjuryCode <= 2 Then 'probable
                                        ' InjuryList is keyed by the player's InjuryID. A player
                                        ' with InjuryID 12 whose entry has code 1 is listed as the
                                        ' position text from ConvertPosition, the name, and "(PROB
                                        ' - " with the injury name.
                                        sReturnText = sReturnText & "<br><b>" & ConvertPosition(PlayerList.Item(.GetCurrentPlayers(i)).Position) & " - " & PlayerList.Item(.GetCurrentPlayers(i)).GetFirstName & " " & PlayerList.Item(.GetCurrentPlayers(i)).GetLastName & "</b> (PROB - " & InjuryList.Item(PlayerList.Item(.GetCurrentPlayers(i)).InjuryID).GetInjuryName & ")"
                                    Else
                                        ' Codes of 3 and above produce the same line with OUT in
                                        ' place of PROB.
                                        sReturnText = sReturnText & "<br><b>" & ConvertPosition(PlayerList.Item(.GetCurrentPlayers(i)).Position) & " - " & PlayerList.Item(.GetCurrentPlayers(i)).GetFirstName & " " & PlayerList.Item(.GetCurrentPlayers(i)).GetLastName & "</b> (OUT - " & InjuryList.Item(PlayerList.Item(.GetCurrentPlayers(i)).InjuryID).GetInjuryName & ")"
                                    End If
                                End If
                            Next
                            ' This line is printed only when no player on the roster passed the ID
                            ' check.
                            If bInjury = False Then
                                ' This line follows the team header directly, after a line break.
                                sReturnText = sReturnText & "<br>No injured players"
                            End If
                        End With

                        ' Two line breaks separate the visitor report from the home report.
                        sReturnText = sReturnText & "<br><br>"

                        ' The home report follows exactly the same ID and code rules as the
                        ' visitor's.
                        With TeamList.Item(iHTeam)
                            bInjury = False
                            ' The home report header uses the same 20-pixel logo and bold name
                            ' format.
                            sReturnText = sReturnText & "<img src='disk://graphics/logos/" & .GetLogoPath() & "' height='20px' width='20px'>&nbsp;&nbsp;<b>" & .GetCityName & " " & .GetTeamName & "</b>"

                            For i = 1 To .NumPlayers
                                ' A home player is listed only when his InjuryID is between 1 and
                                ' 55, the same range used for the visitor.
                                If PlayerList.Item(.GetCurrentPlayers(i)).InjuryID > 0 And PlayerList.Item(.GetCurrentPlayers(i)).InjuryID < 56 Then
                                    bInjury = True
                                    If InjuryList.Item(PlayerList.Item(.GetCurrentPlayers(i)).InjuryID).InjuryCode <= 2 Then 'probable
                                        ' The split between probable and out is the same as for
                                        ' the visitor: code 2 or less is PROB.
                                        sReturnText = sReturnText & "<br><b>" & ConvertPosition(PlayerList.Item(.GetCurrentPlayers(i)).Position) & " - " & PlayerList.Item(.GetCurrentPlayers(i)).GetFirstName & " " & PlayerList.Item(.GetCurrentPlayers(i)).GetLastName & "</b> (PROB - " & InjuryList.Item(PlayerList.Item(.GetCurrentPlayers(i)).InjuryID).GetInjuryName & ")"
                                    Else
                                        sReturnText = sReturnText & "<br><b>" & ConvertPosition(PlayerList.Item(.GetCurrentPlayers(i)).Position) & " - " & PlayerList.Item(.GetCurrentPlayers(i)).GetFirstName & " " & PlayerList.Item(.GetCurrentPlayers(i)).GetLastName & "</b> (OUT - " & InjuryList.Item(PlayerList.Item(.GetCurrentPlayers(i)).InjuryID).GetInjuryName & ")"
                                    End If
                                End If
                            Next
                            ' This reflects only the home roster, because the flag was reset on
                            ' entering this block.
                            If bInjury = False Then
                                sReturnText = sReturnText & "<br>No injured players"
                            End If
                        End With

                        'team stats
                        Dim dPPG As Double
                        ' These locals are shared by the visitor and home rows below, and each row
                        ' sets all of them before use.
                        Dim dPA As Double
                        Dim dFG As Double
                        Dim dBPG As Double
                        Dim dSPG As Double
                        Dim dAPG As Double
                        Dim dRPG As Double
                        ' sL10 and sStreak hold text from GetLast10 and GetStreak, or the fallback
                        ' strings when a team has no games.
                        Dim sL10 As String
                        Dim sStreak As String

                        ' This break comes before the Team Stats heading.
                        sReturnText = sReturnText & "<br>"
                        sReturnText = sReturnText & "<h5>Team Stats</h5><div class='ui divider'></div>"

                        'top bar
                        sReturnText = sReturnText & "<div class='ui ten column grid'>"
                        ' The header row and each team row are separate ten-column grids. Their
                        ' columns line up only because each row emits ten columns in this order:
                        ' team, points, points against, FG%, assists, rebounds, blocks, steals,
                        ' streak, last ten.
                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<b>TEAM</b>"
                        sReturnText = sReturnText & "</div>"

                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<b>PTS</b>"
                        sReturnText = sReturnText & "</div>"

                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<b>PA</b>"
                        sReturnText = sReturnText & "</div>"

                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<b>FG%</b>"
                        sReturnText = sReturnText & "</div>"

                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<b>AST</b>"
                        sReturnText = sReturnText & "</div>"

                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<b>REB</b>"
                        sReturnText = sReturnText & "</div>"

                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<b>BLK</b>"
                        sReturnText = sReturnText & "</div>"

                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<b>STL</b>"
                        sReturnText = sReturnText & "</div>"

                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<b>STRK</b>"
                        sReturnText = sReturnText & "</div>"

                        sReturnText = sReturnText & "<div class='ui column'>"
                        sReturnText = sReturnText & "<b>L10</b>"
                        sReturnText = sReturnText & "</div>"

                        ' Closes the header row grid.
                        sReturnText = sReturnText & "</div>"

                        'away team
                        With TeamList.Item(iVTeam)
                            ' The TeamG check keeps the per-game averages from dividing by zero
                            ' before a team has played. With 2300 points over 20 games, PPG is
                            ' 115.0.
                            If TeamStatsList.Item(.TeamID).TeamG > 0 Then
                                ' Team stats are keyed by the team's TeamID property, not by the
                                ' list index iVTeam.
                                dPPG = TeamStatsList.Item(.TeamID).TeamPoints / TeamStatsList.Item(.TeamID).TeamG
                                ' Points against is opponent points per game, so 2200 over 20
                                ' games gives 110.0.
                                dPA = TeamStatsList.Item(.TeamID).OpponentPoints / TeamStatsList.Item(.TeamID).TeamG
                                ' Field goal percentage divides by attempts rather than games, so
                                ' 850 made from 1800 tried gives 47.2.
                                dFG = (TeamStatsList.Item(.TeamID).TeamFGM / TeamStatsList.Item(.TeamID).TeamFGA) * 100
                                ' Assists, blocks and steals are totals divided by games played.
                                ' For example, 480 assists in 20 games gives 24.0.
                                dAPG = TeamStatsList.Item(.TeamID).TeamAssists / TeamStatsList.Item(.TeamID).TeamG
                                ' Offensive and defensive rebounds are added before the per-game
                                ' division.
                                dRPG = (TeamStatsList.Item(.TeamID).TeamOffRebounds + TeamStatsList.Item(.TeamID).TeamDefRebounds) / TeamStatsList.Item(.TeamID).TeamG
                                ' Blocks per game uses the same TeamG divisor as the other
                                ' averages.
                                dBPG = TeamStatsList.Item(.TeamID).TeamBlocks / TeamStatsList.Item(.TeamID).TeamG
                                dSPG = TeamStatsList.Item(.TeamID).TeamSteals / TeamStatsList.Item(.TeamID).TeamG

                                ' GetStreak and GetLast10 are called with the TeamID. Their text
                                ' goes unchanged into the STRK and L10 columns.
                                sStreak = GetStreak(.TeamID)
                                sL10 = GetLast10(.TeamID)
                            Else
                                ' Every figure is reassigned in both branches, so the home row
                                ' never shows values left over from the visitor row.
                                dPPG = 0
                                dPA = 0
                                dFG = 0
                                dAPG = 0
                                dRPG = 0
                                dBPG = 0
                                dSPG = 0
                                ' With no games played, the streak shows "-" and the last ten
                                ' shows "0-0".
                                sStreak = "-"
                                ' These fallback strings are only used while TeamG is 0.
                                sL10 = "0-0"
                            End If

                            ' Each team row opens its own ten-column grid and closes it after the
                            ' L10 column.
                            sReturnText = sReturnText & "<div class='ui ten column grid'>"
                            sReturnText = sReturnText & "<div class='ui column'>"
                            ' The TEAM column shows only a 25-pixel logo, not the team's name.
                            sReturnText = sReturnText & "<img src='disk://graphics/logos/" & .GetLogoPath() & "' height='25px' width='25px'>"
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            ' The zeros from the no-games branch appear as 0.0.
                            sReturnText = sReturnText & Format(dPPG, "0.0")
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & Format(dPA, "0.0")
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            ' Only the FG% column gets a percent sign appended, so 47.2 shows as
                            ' 47.2%.
                            sReturnText = sReturnText & Format(dFG, "0.0") & "%"
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & Format(dAPG, "0.0")
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            ' The rebounds column shows the combined offensive and defensive
                            ' per-game figure.
                            sReturnText = sReturnText & Format(dRPG, "0.0")
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & Format(dBPG, "0.0")
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & Format(dSPG, "0.0")
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            ' The streak text goes in as returned, or "-" when the team has no
                            ' games.
                            sReturnText = sReturnText & sStreak
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & sL10
                            sReturnText = sReturnText & "</div>"
                            ' Closes the visitor row grid.
                            sReturnText = sReturnText & "</div>"
                        End With

                        'home team
                        With TeamList.Item(iHTeam)
                            ' This is the same calculation as the visitor row, run against the
                            ' home team's TeamID.
                            If TeamStatsList.Item(.TeamID).TeamG > 0 Then
                                ' The home branch reassigns the same locals and replaces the
                                ' visitor's values.
                                dPPG = TeamStatsList.Item(.TeamID).TeamPoints / TeamStatsList.Item(.TeamID).TeamG
                                dPA = TeamStatsList.Item(.TeamID).OpponentPoints / TeamStatsList.Item(.TeamID).TeamG
                                dFG = (TeamStatsList.Item(.TeamID).TeamFGM / TeamStatsList.Item(.TeamID).TeamFGA) * 100
                                dAPG = TeamStatsList.Item(.TeamID).TeamAssists / TeamStatsList.Item(.TeamID).TeamG
                                ' Home rebounds are the offensive and defensive totals added
                                ' together, then divided by the home TeamG.
                                dRPG = (TeamStatsList.Item(.TeamID).TeamOffRebounds + TeamStatsList.Item(.TeamID).TeamDefRebounds) / TeamStatsList.Item(.TeamID).TeamG
                                dBPG = TeamStatsList.Item(.TeamID).TeamBlocks / TeamStatsList.Item(.TeamID).TeamG
                                dSPG = TeamStatsList.Item(.TeamID).TeamSteals / TeamStatsList.Item(.TeamID).TeamG

                                ' The home streak and last-ten text come from the home TeamID.
                                sStreak = GetStreak(.TeamID)
                                sL10 = GetLast10(.TeamID)
                            Else
                                dPPG = 0
                                dPA = 0
                                dFG = 0
                                dAPG = 0
                                dRPG = 0
                                dBPG = 0
                                dSPG = 0
                                sStreak = "-"
                                ' With no home games played, the home row shows "-" and "0-0" as
                                ' the visitor row would.
                                sL10 = "0-0"
                            End If

                            ' The home row has the same ten columns and one-decimal formatting as
                            ' the visitor row.
                            sReturnText = sReturnText & "<div class='ui ten column grid'>"
                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & "<img src='disk://graphics/logos/" & .GetLogoPath() & "' height='25px' width='25px'>"
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & Format(dPPG, "0.0")
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & Format(dPA, "0.0")
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            ' Home FG% also carries the appended percent sign.
                            sReturnText = sReturnText & Format(dFG, "0.0") & "%"
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & Format(dAPG, "0.0")
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & Format(dRPG, "0.0")
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & Format(dBPG, "0.0")
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & Format(dSPG, "0.0")
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & sStreak
                            sReturnText = sReturnText & "</div>"

                            sReturnText = sReturnText & "<div class='ui column'>"
                            sReturnText = sReturnText & sL10
                            sReturnText = sReturnText & "</div>"
                            ' Closes the home row, which is the last markup in the body.
                            sReturnText = sReturnText & "</div>"
                        End With

                        ' The body replaces #previewarea in one call. The header and body go
                        ' through the g_webUI field, while the script call below uses the webui
                        ' argument.
                        g_webUI.html("#previewarea", sReturnText, False)
                        ' This call comes after the body markup is sent. Team numbers reach the
                        ' script as quoted strings, for example vbPreviewGame('5', '12').
                        webui.executeJavaScript("vbPreviewGame('" & iVTeam & "', '" & iHTeam & "')")
                    End If
                End If
            Next
        End If

        ' Callers always receive Nothing; all output goes to the page.
        Return Nothing
    End Function

End Class
