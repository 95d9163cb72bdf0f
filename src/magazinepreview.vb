' Builds a season-preview page that shows one conference at a time: a strip of team logos in
' conference-rank order and a detail view of one team from that conference. OnLoadEnd fills the
' header regions, counts teams per conference into iConfCount, then starts at conference 1, rank 1
' by calling SetupConf. SetupConf draws the conference banner and logo strip and then calls
' ShowTeam. ShowTeam reads that team's SeasonPrev row and writes both the left column (team facts,
' key additions and subtractions, bench) and the right column (five projected starters over a
' court image). The public load* functions change the current conference or rank and redraw, and
' they rely on the counts set in OnLoadEnd.
Imports ElectricUI

Public Class magazinepreview : Inherits BasePageHandler : Implements ICustomPageBackground
    ''' <summary>
    ''' Conference being shown, 1 or 2. It picks the SeasonPrev rows in SetupConf and ShowTeam, and
    ''' the iConfCount entry used as the navigation bound.
    ''' </summary>
    Private iCurrentConf As Integer
    ''' <summary>
    ''' Conference rank of the team in the detail view, used as ConfRank in ShowTeam's query.
    ''' Navigation keeps it between 1 and iConfCount(iCurrentConf).
    ''' </summary>
    Private iCurrentTeam As Integer
    ''' <summary>
    ''' Team count per conference, indexed by ConferenceID 1 and 2; slot 0 is never read. A team
    ''' whose ConferenceID is outside 0 to 2 makes the tally in OnLoadEnd throw.
    ''' </summary>
    Private iConfCount(2) As Integer

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        ' Records this page's form name in the shared sActiveForm as soon as loading starts.
        sActiveForm = "Magazine_Preview"
    End Sub
    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim sStr, sHead, sLogo As String

        ' The centre region shows the league name. The logo image is put in front of it only when
        ' the logo file exists, so a missing file never shows a broken image.
        sHead = League.GetLeagueName(League.LeagueLoaded)
        If fileExists(League.GetLogoPath & League.GetLeagueLogoPath(League.LeagueLoaded)) Then
            sLogo = "<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & "> " & sHead
            webui.setCenterWindowRegion(sLogo)
        Else
            webui.setCenterWindowRegion(sHead)
        End If
        ' The right region shows whatever string GetToday returns.
        sStr = GetToday()
        webui.setRightWindowRegion(sStr)

        ' Zeroes both counters so the tally below starts from nothing each time the page finishes
        ' loading.
        For i = 1 To 2
            iConfCount(i) = 0
        Next
        ' TeamList is read with 1-based keys up to NumTeams. For example, 30 teams split 15 and 15
        ' leave iConfCount(1)=15 and iConfCount(2)=15, which become the wrap points for
        ' previous/next navigation.
        For i = 1 To League.NumTeams
            iConfCount(TeamList.Item(i).ConferenceID) += 1
        Next

        ' The first view is conference 1, rank 1. These values must be set before SetupConf,
        ' because ShowTeam queries with them.
        iCurrentConf = 1
        iCurrentTeam = 1
        SetupConf()
    End Sub

    Public Overrides Sub CloseDown(webui As WebUI) : End Sub
    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean) : End Sub

    ''' <summary>
    ''' Supplies the fixed background image URL that the page host asks for through
    ''' ICustomPageBackground.
    ''' </summary>
    Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Redraws everything tied to the current conference. That means the switch button naming the
    ''' other conference, the conference logo and title, and logo slots #logo1 to #logo16 filled in
    ''' ConfRank order. It then resets the rank and shows the top team. The two branches are
    ''' identical apart from the conference number, the button colour (red while viewing 1, blue
    ''' while viewing 2) and the logo file.
    ''' </summary>
    Private Sub SetupConf()
        Dim sStr As String
        Dim hsList As New List(Of Dictionary(Of String, Object)), hsKeys As Dictionary(Of String, Object)
        Dim i, j As Integer

        ' The button text always names the conference that is not currently shown, so one button
        ' toggles between the two.
        If iCurrentConf = 1 Then
            sStr = "<button type = 'button' Class='ui labeled icon fluid red button' id='btnconfswitch'>"
            sStr = sStr & "<i class='basketball ball icon'></i>"
            sStr = sStr & "View " & League.GetConfName(2) & " Conference"
            sStr = sStr & "</button>"
            g_webUI.html("#confswap", sStr, False)
            sStr = "<img style='position:absolute; left:0px; top:-32px; width:125px; height:125px' src='disk://graphics/logos/conf1logo.png'>"
            g_webUI.html("#conflogo", sStr, False)
            sStr = "<div class='.vertical-center'>"
            sStr = sStr & "<h2 style='color:#F3F4F4'>" & UCase(League.GetConfName(1) & " Conference") & "</h2>"
            sStr = sStr & "<div>"
            g_webUI.html("#confname", sStr, False)
            ' i counts the rows placed, so each logo gets slot N and id clickteamN, where N is its
            ' position in the ConfRank ordering. That position matches ConfRank only when ranks
            ' run 1, 2, 3 without gaps.
            i = 0
            hsList = g_gameDB.loadDataListSQL("SELECT * FROM SeasonPrev WHERE ConfID = 1 ORDER BY ConfRank")
            For Each hsKeys In hsList
                i += 1
                sStr = "<img style='position:absolute; left:5px; top:0px; width:50px; height:50px' src='disk://graphics/logos/" & TeamList.Item(hsKeys("TeamID")).GetLogoPath & "' id='clickteam" & i & "'>"
                g_webUI.html("#logo" & i, sStr, False)
            Next
            ' Clears the slots left over after the last team, so logos from the other conference
            ' do not linger after a switch. With 15 teams, i becomes 16 and only #logo16 is
            ' emptied; with 16 teams nothing is cleared.
            If i < 16 Then
                i += 1
                For j = i To 16
                    sStr = ""
                    g_webUI.html("#logo" & j, sStr, False)
                Next
            End If
        Else
            ' Mirror of the conference 1 branch for conference 2, with a blue button that offers
            ' the way back to conference 1.
            sStr = "<button type = 'button' Class='ui labeled icon fluid blue button' id='btnconfswitch'>"
            sStr = sStr & "<i class='basketball ball icon'></i>"
            sStr = sStr & "View " & League.GetConfName(1) & " Conference"
            sStr = sStr & "</button>"
            g_webUI.html("#confswap", sStr, False)
            sStr = "<img style='position:absolute; left:0px; top:-32px; width:125px; height:125px' src=disk://graphics/logos/conf2logo.png>"
            g_webUI.html("#conflogo", sStr, False)
            sStr = "<div class='.vertical-center'>"
            sStr = sStr & "<h2 style='color:#F3F4F4'>" & UCase(League.GetConfName(2) & " Conference") & "</h2>"
            sStr = sStr & "<div>"
            g_webUI.html("#confname", sStr, False)
            ' Same counting as the other branch. The logo ids again follow row position, not the
            ' team id.
            i = 0
            hsList = g_gameDB.loadDataListSQL("SELECT * FROM SeasonPrev WHERE ConfID = 2 ORDER BY ConfRank")
            For Each hsKeys In hsList
                i += 1
                sStr = "<img style='position:absolute; left:5px; top:0px; width:50px; height:50px' src='disk://graphics/logos/" & TeamList.Item(hsKeys("TeamID")).GetLogoPath & "' id='clickteam" & i & "'>"
                g_webUI.html("#logo" & i, sStr, False)
            Next
            ' Same blanking of unused slots as above, so a switch from the larger conference
            ' leaves no stale logos.
            If i < 16 Then
                i += 1
                For j = i To 16
                    sStr = ""
                    g_webUI.html("#logo" & j, sStr, False)
                Next
            End If
        End If

        ' Any conference change starts again at the top-ranked team before the detail view is
        ' drawn.
        iCurrentTeam = 1

        ShowTeam()
    End Sub
    ''' <summary>
    ''' Renders the detail view for the team at ConfRank iCurrentTeam in conference iCurrentConf. It
    ''' writes #leftcol and #rightcol in full, replacing whatever the previous team left there.
    ''' </summary>
    Private Sub ShowTeam()
        Dim sStr, sPrime, sSecond, sName, sTeam1, sJersey As String
        Dim hsList As New List(Of Dictionary(Of String, Object))
        Dim j, k As Integer, iTeamID As Integer
        Dim bFound As Boolean
        ' Slots 1 to 12 mirror PlayerID1 to PlayerID12 of the preview row; slot 0 is unused. Slots
        ' 1 to 5 are drawn below as PG, SG, SF, PF and C, and slots 6 to 9 as the bench.
        Dim iPlayerList(12) As Integer
        Dim sKeyAdd, sKeySub As String

        ' A row must exist for this conference and rank; an empty result makes hsList(0) fail.
        ' Only the first row is used.
        hsList = g_gameDB.loadDataListSQL("SELECT * FROM SeasonPrev WHERE ConfID = " & iCurrentConf & " AND ConfRank = " & iCurrentTeam)
        iTeamID = hsList(0)("TeamID")

        ' A zero in the first last-year slot is taken to mean no last-year roster, so both lists
        ' stay NONE and the comparison is skipped.
        If TeamList.Item(iTeamID).GetLastYearPlayers(1) = 0 Then
            sKeyAdd = "NONE"
            sKeySub = "NONE"
        Else
            'Get the key additions
            sKeyAdd = "NONE"
            sKeySub = "NONE"

            ' Copies the twelve current player ids so both comparison loops can index them by
            ' number.
            iPlayerList(1) = hsList(0)("PlayerID1")
            iPlayerList(2) = hsList(0)("PlayerID2")
            iPlayerList(3) = hsList(0)("PlayerID3")
            iPlayerList(4) = hsList(0)("PlayerID4")
            iPlayerList(5) = hsList(0)("PlayerID5")
            iPlayerList(6) = hsList(0)("PlayerID6")
            iPlayerList(7) = hsList(0)("PlayerID7")
            iPlayerList(8) = hsList(0)("PlayerID8")
            iPlayerList(9) = hsList(0)("PlayerID9")
            iPlayerList(10) = hsList(0)("PlayerID10")
            iPlayerList(11) = hsList(0)("PlayerID11")
            iPlayerList(12) = hsList(0)("PlayerID12")

            With TeamList.Item(iTeamID)
                j = 0
                ' Key additions are current players not found in any of the 20 last-year slots
                ' whose CalcCredits result is at least 930. The first one replaces NONE and later
                ' ones are appended after a line break. Setting K1 to 20 makes the inner loop end
                ' after that pass once a match is found.
                For k = 1 To 12
                    bFound = False
                    For K1 = 1 To 20
                        If iPlayerList(k) = .GetLastYearPlayers(K1) Then
                            bFound = True
                            K1 = 20
                        End If
                    Next
                    If bFound = False Then
                        If CalcCredits(iPlayerList(k)) >= 930 Then
                            j += 1
                            If j = 1 Then
                                ' A player whose GetExperience(1) is zero is marked with " (R)".
                                ' For example, an unmatched player with 950 credits and zero
                                ' experience appears as "First Last (R)".
                                If PlayerList.Item(iPlayerList(k)).GetExperience(1) = 0 Then
                                    sKeyAdd = PlayerList.Item(iPlayerList(k)).GetFirstName & " " & PlayerList.Item(iPlayerList(k)).GetLastName & " (R)"
                                Else
                                    sKeyAdd = PlayerList.Item(iPlayerList(k)).GetFirstName & " " & PlayerList.Item(iPlayerList(k)).GetLastName
                                End If
                            Else
                                If PlayerList.Item(iPlayerList(k)).GetExperience(1) = 0 Then
                                    sKeyAdd = sKeyAdd & "<br />" & PlayerList.Item(iPlayerList(k)).GetFirstName & " " & PlayerList.Item(iPlayerList(k)).GetLastName & " (R)"
                                Else
                                    sKeyAdd = sKeyAdd & "<br />" & PlayerList.Item(iPlayerList(k)).GetFirstName & " " & PlayerList.Item(iPlayerList(k)).GetLastName
                                End If
                            End If
                        End If
                    End If
                Next
                'Cycle through to check for those players that left from last year
                'Make sure not to count the new players that were just added
                j = 0
                ' Key subtractions walk the 20 last-year slots, skipping empty (zero) slots. A
                ' player counts only if he is absent from the current twelve, has GetExperience(1)
                ' above zero, and has a CalcCredits result of at least 930. The counter j is reset
                ' so the first one found replaces NONE.
                For k = 1 To 20
                    bFound = False
                    If .GetLastYearPlayers(k) > 0 Then
                        For K1 = 1 To 12
                            If .GetLastYearPlayers(k) = iPlayerList(K1) Then
                                CalcCredits(.GetLastYearPlayers(k))
                                bFound = True
                                K1 = 12
                            End If
                        Next
                        If bFound = False And PlayerList.Item(.GetLastYearPlayers(k)).GetExperience(1) > 0 Then
                            If CalcCredits(.GetLastYearPlayers(k)) >= 930 Then
                                j += 1
                                If j = 1 Then
                                    sKeySub = PlayerList.Item(.GetLastYearPlayers(k)).GetFirstName & " " & PlayerList.Item(.GetLastYearPlayers(k)).GetLastName
                                Else
                                    sKeySub = sKeySub & "<br />" & PlayerList.Item(.GetLastYearPlayers(k)).GetFirstName & " " & PlayerList.Item(.GetLastYearPlayers(k)).GetLastName
                                End If
                            End If
                        End If
                    End If
                Next
            End With
        End If
        ' The bench text covers slots 6 to 9. Each entry is the name, " (R)" for zero experience,
        ' and the converted position, plus a PPG/APG/RPG line when that slot's PPG is not DBNull.
        ' A zero id leaves its entry empty, but the blank-line separators are still added, so the
        ' later entries keep their spacing.
        sTeam1 = ""
        If hsList(0)("PlayerID6") <> 0 Then
            If PlayerList.Item(hsList(0)("PlayerID6")).GetExperience(1) = 0 Then
                sName = PlayerList.Item(hsList(0)("PlayerID6")).GetFirstName & " " & PlayerList.Item(hsList(0)("PlayerID6")).GetLastName & " (R)"
            Else
                sName = PlayerList.Item(hsList(0)("PlayerID6")).GetFirstName & " " & PlayerList.Item(hsList(0)("PlayerID6")).GetLastName
            End If
            sTeam1 = sName & " (" & ConvertPosition(PlayerList.Item(hsList(0)("PlayerID6")).Position) & ")"
            If IsDBNull(hsList(0)("PPG6")) Then
                sTeam1 = sTeam1
            Else
                ' Only PPG is checked for DBNull, so APG and RPG for the same slot are expected to
                ' be present whenever PPG is.
                sTeam1 = sTeam1 & " - " & Format(hsList(0)("PPG6"), "0.0") & " PPG  /  " & Format(hsList(0)("APG6"), "0.0") & " APG  /  " & Format(hsList(0)("RPG6"), "0.0") & " RPG"
            End If
        End If
        sTeam1 = sTeam1 & "<br /><br />"
        If hsList(0)("PlayerID7") <> 0 Then
            If PlayerList.Item(hsList(0)("PlayerID7")).GetExperience(1) = 0 Then
                sName = PlayerList.Item(hsList(0)("PlayerID7")).GetFirstName & " " & PlayerList.Item(hsList(0)("PlayerID7")).GetLastName & " (R)"
            Else
                sName = PlayerList.Item(hsList(0)("PlayerID7")).GetFirstName & " " & PlayerList.Item(hsList(0)("PlayerID7")).GetLastName
            End If
            sTeam1 = sTeam1 & sName & " (" & ConvertPosition(PlayerList.Item(hsList(0)("PlayerID7")).Position) & ")"
            If IsDBNull(hsList(0)("PPG7")) Then
                sTeam1 = sTeam1
            Else
                sTeam1 = sTeam1 & " - " & Format(hsList(0)("PPG7"), "0.0") & " PPG  /  " & Format(hsList(0)("APG7"), "0.0") & " APG  /  " & Format(hsList(0)("RPG7"), "0.0") & " RPG"
            End If
        End If
        sTeam1 = sTeam1 & "<br /><br />"
        If hsList(0)("PlayerID8") <> 0 Then
            If PlayerList.Item(hsList(0)("PlayerID8")).GetExperience(1) = 0 Then
                sName = PlayerList.Item(hsList(0)("PlayerID8")).GetFirstName & " " & PlayerList.Item(hsList(0)("PlayerID8")).GetLastName & " (R)"
            Else
                sName = PlayerList.Item(hsList(0)("PlayerID8")).GetFirstName & " " & PlayerList.Item(hsList(0)("PlayerID8")).GetLastName
            End If
            sTeam1 = sTeam1 & sName & " (" & ConvertPosition(PlayerList.Item(hsList(0)("PlayerID8")).Position) & ")"
            If IsDBNull(hsList(0)("PPG8")) Then
                sTeam1 = sTeam1
            Else
                sTeam1 = sTeam1 & " - " & Format(hsList(0)("PPG8"), "0.0") & " PPG  /  " & Format(hsList(0)("APG8"), "0.0") & " APG  /  " & Format(hsList(0)("RPG8"), "0.0") & " RPG"
            End If
        End If
        sTeam1 = sTeam1 & "<br /><br />"
        If hsList(0)("PlayerID9") <> 0 Then
            If PlayerList.Item(hsList(0)("PlayerID9")).GetExperience(1) = 0 Then
                sName = PlayerList.Item(hsList(0)("PlayerID9")).GetFirstName & " " & PlayerList.Item(hsList(0)("PlayerID9")).GetLastName & " (R)"
            Else
                sName = PlayerList.Item(hsList(0)("PlayerID9")).GetFirstName & " " & PlayerList.Item(hsList(0)("PlayerID9")).GetLastName
            End If
            sTeam1 = sTeam1 & sName & " (" & ConvertPosition(PlayerList.Item(hsList(0)("PlayerID9")).Position) & ")"
            If IsDBNull(hsList(0)("PPG9")) Then
                sTeam1 = sTeam1
            Else
                sTeam1 = sTeam1 & " - " & Format(hsList(0)("PPG9"), "0.0") & " PPG  /  " & Format(hsList(0)("APG9"), "0.0") & " APG  /  " & Format(hsList(0)("RPG9"), "0.0") & " RPG"
            End If
        End If

        ' Team colours are stored as OLE colour integers and turned into HTML colour strings. The
        ' prime colour fills the bars and gradient, and the second colour is used for text and
        ' labels drawn on them.
        sPrime = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iTeamID).PrimeColor))
        sSecond = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iTeamID).SecondColor))

        'Recolor the font, header, and their background colors
        sStr = "<div class='ui column' style='background-color:" & sPrime & "; height:50px; margin-top:10px'>"
        sStr = sStr & "<b><p style='color:" & sSecond & "; text-align:center; width:472px; font-size:20px; position:fixed; top:272px; left:214px'>" & UCase(TeamList.Item(iTeamID).GetCityName & " " & TeamList.Item(iTeamID).GetTeamName) & "</p></b>"
        sStr = sStr & "</div>"
        sStr = sStr & "<div class='ui column' style='background-color:" & sPrime & "; background-image: linear-gradient(" & sPrime & ", black); color:white; height:500px'>"
        sStr = sStr & "<img style='position:fixed; left:250px; top:363px; width:400px; height:400px; opacity:.1' src='disk://graphics/logos/" & TeamList.Item(iTeamID).GetLogoPath & "'>"
        sStr = sStr & "<br />"
        sStr = sStr & "<font size='4'>"
        ' A CoachID of zero or less shows NONE instead of looking up a non-player record.
        If hsList(0)("CoachID") > 0 Then
            sStr = sStr & "<b>Head Coach :</b> " & NonPlayerList.Item(hsList(0)("CoachID")).GetFirstName & " " & NonPlayerList.Item(hsList(0)("CoachID")).GetLastName & "<br /><br /><br />"
        Else
            sStr = sStr & "<b>Head Coach :</b> NONE<br /><br /><br />"
        End If
        sStr = sStr & "<b>Division Rank :</b> #" & hsList(0)("DivRank") & "<br /><br />"
        sStr = sStr & "<b>Conference Rank :</b> #" & hsList(0)("ConfRank") & "<br /><br />"
        ' The record label spans the season before SeasonID up to SeasonID. For example, SeasonID
        ' 5 gives "4-5 Record".
        sStr = sStr & "<b>" & League.SeasonID - 1 & "-" & League.SeasonID & " Record : </b> " & hsList(0)("Wins") & "-" & hsList(0)("Losses") & "<br /><br />"
        sStr = sStr & "<b>Points Scored (Rank) :</b> " & hsList(0)("PtsScored") & " (" & hsList(0)("PtsScoredRank") & ")<br /><br />"
        sStr = sStr & "<b>Points Allowed (Rank) :</b> " & hsList(0)("PtsAllowed") & " (" & hsList(0)("PtsAllowedRank") & ")<br /><br /><br />"
        sStr = sStr & "<div class='ui two column grid'>"
        sStr = sStr & "<div class='ui column'>"
        sStr = sStr & "<b>Key Additions</b><br />"
        sStr = sStr & sKeyAdd
        sStr = sStr & "</div>"
        sStr = sStr & "<div class='ui column'>"
        sStr = sStr & "<b>Key Subtractions</b><br />"
        sStr = sStr & sKeySub
        sStr = sStr & "</div>"
        sStr = sStr & "</div>"
        sStr = sStr & "</font>"
        sStr = sStr & "</div>"

        sStr = sStr & "<br />"
        sStr = sStr & "<div class='ui column' style='background-color:" & sPrime & "; height:50px; margin-top:10px'>"
        sStr = sStr & "<p style='color:white; font-size:20px; position:fixed; top:852px; left:226px'>Key Bench Players</p>"
        sStr = sStr & "</div>"
        sStr = sStr & "<div class='ui column' style='background-color:#222222; color:white; height:171px'>"
        sStr = sStr & "<br />"
        sStr = sStr & sTeam1
        sStr = sStr & "</div>"

        ' Writes the finished left column in one call, replacing the previous team's content.
        g_webUI.html("#leftcol", sStr, False)

        sStr = "<div class='ui column' style='background-color:" & sPrime & "; height:50px; margin-top:10px'>"
        ' The starters header names the season from SeasonID to SeasonID + 1, one season after the
        ' record shown on the left.
        sStr = sStr & "<p style='color:white; font-size:20px; position:fixed; top:272px; left:745px'>" & League.SeasonID & " - " & (League.SeasonID + 1) & " Projected Starters</p>"
        sStr = sStr & "</div>"
        sStr = sStr & "<div style = 'overflow:hidden; position:relative; width:1200px; height:750px'>"
        ' The court image is rotated by the rotate90 class and offset inside a 1200 by 750
        ' container whose hidden overflow crops it.
        sStr = sStr & "<img style='position:absolute; left:-347px; top:280px; width:1864px; height:1172px' src='disk://graphics/courts/" & TeamList.Item(iTeamID).GetCourtPath & "' class='rotate90'>"
        sStr = sStr & "</div>"

        'Starters
        'PG
        With PlayerList.Item(hsList(0)("PlayerID1"))

            ' The team jersey is layered over the photo only for photos under fac/ or the default
            ' image; otherwise the overlay image gets an empty source.
            If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                sJersey = "disk://graphics/players/jerseys/" & TeamList.Item(iTeamID).GetLogoPath
            Else
                sJersey = ""
            End If

            sStr = sStr & "<div style = 'position:fixed; left:1325px; top:800px'>"
            sStr = sStr & "<div class='image'>"
            sStr = sStr & "<div class='parent'>"
            sStr = sStr & "<div class='imgPhoto'>"
            sStr = sStr & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:185px; max-height:135px';>"
            sStr = sStr & "</div>"
            sStr = sStr & "<div class='imgJersey'>"
            sStr = sStr & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px'>"
            sStr = sStr & "</div>"
            sStr = sStr & "</div>"
            sStr = sStr & "</div>"

            sStr = sStr & "<div style = 'background-color:" & sSecond & "; height:30px; width:40px; position:fixed; left:1290px; top:905px'>"
            sStr = sStr & "<p style='color:" & sPrime & "; font-size:25px; position:fixed; left:1294px; top:902px'><b>PG</b></p>"
            sStr = sStr & "</div>"

            sStr = sStr & "<div style = 'background-color:" & sPrime & "; height:35px; width:220px; position:fixed; left:1290px; top:935px'>"
            sStr = sStr & "<p style='color:white; font-size:14px; position:fixed; left:1294px; top:942px'>" & .GetFirstName & " <b>" & .GetLastName & "</b></p>"
            sStr = sStr & "</div>"
            ' The stats bar is added only when PPG1 is not DBNull, so a starter without stats
            ' shows only the name bar.
            If Not IsDBNull(hsList(0)("PPG1")) Then
                sStr = sStr & "<div style = 'background-color:" & sSecond & "; height:35px; width:220px; position:fixed; left:1290px; top:970px'>"
                sStr = sStr & "<p style='color:" & sPrime & "; font-size:12px; position:fixed; left:1294px; top:979px'>" & Format(hsList(0)("PPG1"), "0.0") & " PPG / " & Format(hsList(0)("APG1"), "0.0") & " APG / " & Format(hsList(0)("RPG1"), "0.0") & " RPG</p>"
                sStr = sStr & "</div>"
            End If
            sStr = sStr & "</div>"
        End With

        'SG
        With PlayerList.Item(hsList(0)("PlayerID2"))

            If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                sJersey = "disk://graphics/players/jerseys/" & TeamList.Item(iTeamID).GetLogoPath
            Else
                sJersey = ""
            End If

            sStr = sStr & "<div style = 'position:fixed; left:975px; top:695px'>"
            sStr = sStr & "<div class='image'>"
            sStr = sStr & "<div class='parent'>"
            sStr = sStr & "<div class='imgPhoto'>"
            sStr = sStr & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:185px; max-height:135px';>"
            sStr = sStr & "</div>"
            sStr = sStr & "<div class='imgJersey'>"
            sStr = sStr & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px'>"
            sStr = sStr & "</div>"
            sStr = sStr & "</div>"
            sStr = sStr & "</div>"

            sStr = sStr & "<div style = 'background-color:" & sSecond & "; height:30px; width:40px; position:fixed; left:940px; top:800px'>"
            sStr = sStr & "<p style='color:" & sPrime & "; font-size:25px; position:fixed; left:944px; top:797px'><b>SG</b></p>"
            sStr = sStr & "</div>"

            sStr = sStr & "<div style = 'background-color:" & sPrime & "; height:35px; width:220px; position:fixed; left:940px; top:830px'>"
            sStr = sStr & "<p style='color:white; font-size:14px; position:fixed; left:944px; top:837px'>" & .GetFirstName & " <b>" & .GetLastName & "</b></p>"
            sStr = sStr & "</div>"
            If Not IsDBNull(hsList(0)("PPG2")) Then
                sStr = sStr & "<div style = 'background-color:" & sSecond & "; height:35px; width:220px; position:fixed; left:940px; top:865px'>"
                sStr = sStr & "<p style='color:" & sPrime & "; font-size:12px; position:fixed; left:944px; top:872px'>" & Format(hsList(0)("PPG2"), "0.0") & " PPG / " & Format(hsList(0)("APG2"), "0.0") & " APG / " & Format(hsList(0)("RPG2"), "0.0") & " RPG</p>"
                sStr = sStr & "</div>"
            End If
            sStr = sStr & "</div>"
        End With

        'SF
        With PlayerList.Item(hsList(0)("PlayerID3"))

            If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                sJersey = "disk://graphics/players/jerseys/" & TeamList.Item(iTeamID).GetLogoPath
            Else
                sJersey = ""
            End If

            sStr = sStr & "<div style = 'position:fixed; left:1570px; top:570px'>"
            sStr = sStr & "<div class='image'>"
            sStr = sStr & "<div class='parent'>"
            sStr = sStr & "<div class='imgPhoto'>"
            sStr = sStr & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:185px; max-height:135px';>"
            sStr = sStr & "</div>"
            sStr = sStr & "<div class='imgJersey'>"
            sStr = sStr & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px'>"
            sStr = sStr & "</div>"
            sStr = sStr & "</div>"
            sStr = sStr & "</div>"

            sStr = sStr & "<div style = 'background-color:" & sSecond & "; height:30px; width:40px; position:fixed; left:1535px; top:675px'>"
            sStr = sStr & "<p style='color:" & sPrime & "; font-size:25px; position:fixed; left:1539px; top:672px'><b>SF</b></p>"
            sStr = sStr & "</div>"

            sStr = sStr & "<div style = 'background-color:" & sPrime & "; height:35px; width:220px; position:fixed; left:1535px; top:705px'>"
            sStr = sStr & "<p style='color:white; font-size:14px; position:fixed; left:1539px; top:712px'>" & .GetFirstName & " <b>" & .GetLastName & "</b></p>"
            sStr = sStr & "</div>"
            If Not IsDBNull(hsList(0)("PPG3")) Then
                sStr = sStr & "<div style = 'background-color:" & sSecond & "; height:35px; width:220px; position:fixed; left:1535px; top:735px'>"
                sStr = sStr & "<p style='color:" & sPrime & "; font-size:12px; position:fixed; left:1539px; top:742px'>" & Format(hsList(0)("PPG3"), "0.0") & " PPG / " & Format(hsList(0)("APG3"), "0.0") & " APG / " & Format(hsList(0)("RPG3"), "0.0") & " RPG</p>"
                sStr = sStr & "</div>"
            End If
            sStr = sStr & "</div>"
        End With

        'PF
        With PlayerList.Item(hsList(0)("PlayerID4"))

            If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                sJersey = "disk://graphics/players/jerseys/" & TeamList.Item(iTeamID).GetLogoPath
            Else
                sJersey = ""
            End If

            sStr = sStr & "<div style = 'position:fixed; left:935px; top:365px'>"
            sStr = sStr & "<div class='image'>"
            sStr = sStr & "<div class='parent'>"
            sStr = sStr & "<div class='imgPhoto'>"
            sStr = sStr & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:185px; max-height:135px';>"
            sStr = sStr & "</div>"
            sStr = sStr & "<div class='imgJersey'>"
            sStr = sStr & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px'>"
            sStr = sStr & "</div>"
            sStr = sStr & "</div>"
            sStr = sStr & "</div>"

            sStr = sStr & "<div style = 'background-color:" & sSecond & "; height:30px; width:40px; position:fixed; left:900px; top:470px'>"
            sStr = sStr & "<p style='color:" & sPrime & "; font-size:25px; position:fixed; left:904px; top:467px'><b>PF</b></p>"
            sStr = sStr & "</div>"

            sStr = sStr & "<div style = 'background-color:" & sPrime & "; height:35px; width:220px; position:fixed; left:900px; top:500px'>"
            sStr = sStr & "<p style='color:white; font-size:14px; position:fixed; left:904px; top:507px'>" & .GetFirstName & " <b>" & .GetLastName & "</b></p>"
            sStr = sStr & "</div>"
            If Not IsDBNull(hsList(0)("PPG4")) Then
                sStr = sStr & "<div style = 'background-color:" & sSecond & "; height:35px; width:220px; position:fixed; left:900px; top:530px'>"
                sStr = sStr & "<p style='color:" & sPrime & "; font-size:12px; position:fixed; left:904px; top:537px'>" & Format(hsList(0)("PPG4"), "0.0") & " PPG / " & Format(hsList(0)("APG4"), "0.0") & " APG / " & Format(hsList(0)("RPG4"), "0.0") & " RPG</p>"
                sStr = sStr & "</div>"
            End If
            sStr = sStr & "</div>"
        End With

        'C
        With PlayerList.Item(hsList(0)("PlayerID5"))

            If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                sJersey = "disk://graphics/players/jerseys/" & TeamList.Item(iTeamID).GetLogoPath
            Else
                sJersey = ""
            End If

            sStr = sStr & "<div style = 'position:fixed; left:1375px; top:395px'>"
            sStr = sStr & "<div class='image'>"
            sStr = sStr & "<div class='parent'>"
            sStr = sStr & "<div class='imgPhoto'>"
            sStr = sStr & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:185px; max-height:135px';>"
            sStr = sStr & "</div>"
            sStr = sStr & "<div class='imgJersey'>"
            sStr = sStr & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px'>"
            sStr = sStr & "</div>"
            sStr = sStr & "</div>"
            sStr = sStr & "</div>"

            sStr = sStr & "<div style = 'background-color:" & sSecond & "; height:30px; width:40px; position:fixed; left:1340px; top:500px'>"
            sStr = sStr & "<p style='color:" & sPrime & "; font-size:25px; position:fixed; left:1350px; top:497px'><b>C</b></p>"
            sStr = sStr & "</div>"

            sStr = sStr & "<div style = 'background-color:" & sPrime & "; height:35px; width:220px; position:fixed; left:1340px; top:530px'>"
            sStr = sStr & "<p style='color:white; font-size:14px; position:fixed; left:1344px; top:537px'>" & .GetFirstName & " <b>" & .GetLastName & "</b></p>"
            sStr = sStr & "</div>"
            If Not IsDBNull(hsList(0)("PPG5")) Then
                sStr = sStr & "<div style = 'background-color:" & sSecond & "; height:35px; width:220px; position:fixed; left:1340px; top:560px'>"
                sStr = sStr & "<p style='color:" & sPrime & "; font-size:12px; position:fixed; left:1344px; top:567px'>" & Format(hsList(0)("PPG5"), "0.0") & " PPG / " & Format(hsList(0)("APG5"), "0.0") & " APG / " & Format(hsList(0)("RPG5"), "0.0") & " RPG</p>"
                sStr = sStr & "</div>"
            End If
            sStr = sStr & "</div>"
        End With
        ' Writes all five starters and the court into the right column in one call.
        g_webUI.html("#rightcol", sStr, False)

    End Sub
    ''' <summary>
    ''' Toggles between conference 1 and 2 and redraws the banner, logo strip and top-ranked team
    ''' through SetupConf. Returns Nothing because no value goes back to the caller.
    ''' </summary>
    Public Function loadSwitchConf(webui As WebUI, jsonObj As Object) As Object
        If iCurrentConf = 1 Then
            iCurrentConf = 2
        Else
            iCurrentConf = 1
        End If
        ' SetupConf sets the rank to 1 as well, so the reset here has no extra effect.
        iCurrentTeam = 1
        SetupConf()
        Return Nothing
    End Function

    ''' <summary>
    ''' Steps to the previous rank and wraps from the first team to the last. With 15 teams, rank 1
    ''' becomes 0 and then 15.
    ''' </summary>
    Public Function loadLastTeam(webui As WebUI, jsonObj As Object) As Object
        iCurrentTeam -= 1
        If iCurrentTeam = 0 Then
            iCurrentTeam = iConfCount(iCurrentConf)
        End If
        ShowTeam()
        Return Nothing
    End Function

    ''' <summary>
    ''' Steps to the next rank and wraps from the last team to the first. With 15 teams, rank 15
    ''' becomes 16, which exceeds the count, so it becomes 1.
    ''' </summary>
    Public Function loadNextTeam(webui As WebUI, jsonObj As Object) As Object
        iCurrentTeam += 1
        If iCurrentTeam > iConfCount(iCurrentConf) Then
            iCurrentTeam = 1
        End If
        ShowTeam()
        Return Nothing
    End Function

    ''' <summary>
    ''' Shows the team at the rank passed as iTeam in the script data object, such as a clicked
    ''' logo's position. Values above the current conference's team count are ignored and nothing is
    ''' redrawn.
    ''' </summary>
    Public Function loadShowMagTeam(webui As WebUI, jsonObj As Object) As Object
        Dim iTeam As Integer

        ' A missing iTeam yields the Nothing default, which CType turns into 0.
        iTeam = CType(HelperLib.getValueFromJSDataObject(jsonObj, "iTeam", Nothing), Integer)
        If iTeam <= iConfCount(iCurrentConf) Then
            iCurrentTeam = iTeam
            ShowTeam()
        End If
        Return Nothing
    End Function
End Class
