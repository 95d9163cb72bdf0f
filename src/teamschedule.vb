' Builds a team page for the loaded team. When the page finishes loading, it fills the window
' header regions and writes a colored banner with the team's record, streak, per-game averages and
' salary figures. It also keeps the team's primary color in a field. Two public functions take the
' WebUI and a JSON object: one hands back that color, the other returns the rows of the team's
' schedule table. The color is set only in OnLoadEnd, which also changes League.TeamLoaded to 1
' when it is zero or less; both functions depend on that step having run first.
Imports ElectricUI
Imports System
Imports System.Collections.Generic

Public Class teamschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' HTML form of the loaded team's primary color. It is Nothing until OnLoadEnd runs, and
    ''' returnItems hands it out.
    ''' </summary>
    Dim sColor As String

    Public Sub New()

    End Sub

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)

        ' Records this page's form name in sActiveForm before the page content loads.
        sActiveForm = "TeamSchedule"

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

    End Sub

    ''' <summary>
    ''' Sets the center and right header regions, then writes the banner into #teambanner and caches
    ''' the team color.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)

        Dim sCenterWindow As String
        Dim sToday As String

        Dim W_L As String

        Dim PPG As Double
        Dim OPPG As Double
        Dim APG As Double
        Dim RPG As Double
        Dim sStreak As String
        Dim sSalary As String
        Dim sCapStatus As String

        sCenterWindow = League.GetLeagueName(League.LeagueLoaded)
        ' The logo image appears beside the league name only when its file exists on disk;
        ' otherwise the region shows just the name.
        If fileExists(League.GetLogoPath & League.GetLeagueLogoPath(League.LeagueLoaded)) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & "> " & sCenterWindow)
        Else
            webui.setCenterWindowRegion(sCenterWindow)
        End If

        sToday = GetToday()
        webui.setRightWindowRegion(sToday)

        ' Guards against no team being selected, so the lookup below, and loadShowSchedule
        ' afterwards, work on team 1 instead of an index of zero or less.
        If League.TeamLoaded <= 0 Then League.TeamLoaded = 1

        With TeamList(League.TeamLoaded)
            ' PrimeColor is an OLE color integer. It is turned into a Color and then an HTML color
            ' string, which paints the banner and is kept in sColor.
            sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.PrimeColor))

            ' Record as wins-losses; for example, 30 wins and 12 losses give 30-12.
            W_L = .Wins & "-" & .Losses

            '** Get Stats **'
            If .TeamID <= 32 Then
                ' Team IDs up to 32 show both salary and cap status; higher IDs show the salary
                ' and N/A for cap status. The 0,000 pattern adds thousands separators, so 85000000
                ' becomes $85,000,000.
                sSalary = "$" & Format(.TeamSalary, "0,000")
                sCapStatus = "$" & Format(.CapStatus, "0,000")
            Else
                sSalary = "$" & Format(.TeamSalary, "0,000")
                sCapStatus = "N/A"
            End If

            ' Averages are computed only when at least one game has been played, which keeps the
            ' divisions off zero. With no games, every average is 0 and the streak is a dash.
            If TeamStatsList.Item(.TeamID).TeamG > 0 Then
                ' Each average divides a season total by games played. For example, 2200 points
                ' over 20 games gives 110.0 after the 0.0 format used below.
                PPG = TeamStatsList.Item(.TeamID).TeamPoints / TeamStatsList.Item(.TeamID).TeamG
                OPPG = TeamStatsList.Item(.TeamID).OpponentPoints / TeamStatsList.Item(.TeamID).TeamG
                APG = TeamStatsList.Item(.TeamID).TeamAssists / TeamStatsList.Item(.TeamID).TeamG
                ' Offensive and defensive boards are added before dividing, so 200 and 700 over 20
                ' games give 45.0.
                RPG = (TeamStatsList.Item(.TeamID).TeamOffRebounds + TeamStatsList.Item(.TeamID).TeamDefRebounds) / TeamStatsList.Item(.TeamID).TeamG
                sStreak = GetStreak(.TeamID)
            Else
                PPG = 0
                OPPG = 0
                APG = 0
                RPG = 0
                sStreak = "-"
            End If

            '** Load Banner **'
            Dim sString As String
            ' The banner is one column with a gradient from the team color to half-transparent
            ' black. A faded logo is clipped into a 300px box at the right, and a two-column grid
            ' laid over it shows the full logo and the city and team names in capitals.
            sString = "<div class='column' style='height:114px; width:100%; background-color:" & sColor & "; background-image: linear-gradient(to right, " & sColor & " , rgba(0,0,0,0.5));'>"
            sString = sString & "<div style='overflow:hidden; position:relative; left:720px; top:-15px; width:300px; height:114px'>"
            sString = sString & "<img style='position:absolute; opacity:0.3; left:0px; top:-110px; width:300px' src=disk://graphics/logos/" & .GetLogoPath & ">"
            sString = sString & "</div>"
            sString = sString & "<div class='ui two column grid' style='margin-top:-118px'>"
            sString = sString & "<div class='column' style='width:120px'><img class='ui image' style='margin-top:-13px' src='disk://graphics/logos/" & .GetLogoPath & "'></div>"
            sString = sString & "<div class='column' style='width:1600px; margin-top:-22px'>"
            sString = sString & "<font style='color:#ffffff; font-family:Sessions; font-size:80px; letter-spacing: 1px'><b>" & UCase(.GetCityName) & "</b> " & UCase(.GetTeamName) & "</font>"
            sString = sString & "<div class='ui divider' style='margin-top:-15px'></div>"
            ' Eight stat cells follow, with widths that total 100%: record and streak at 12% each,
            ' the four averages at 9% each, and salary and cap status at 20% each.
            sString = sString & "<div class='ui eight column grid' style='margin-top:-22px'>"
            sString = sString & "<div class='column' style='width:12%'>"
            sString = sString & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & W_L & "</div><div class='label' style='color:white'>Record</div></div></div>"
            sString = sString & "<div class='column' style='width:12%'>"
            sString = sString & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sStreak & "</div><div class='label' style='color:white'>Streak</div></div></div>"
            sString = sString & "<div class='column' style='width:9%'>"
            sString = sString & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format((PPG), "0.0") & "</div><div class='label' style='color:white'>PPG</div></div></div>"
            sString = sString & "<div class='column' style='width:9%'>"
            sString = sString & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format((OPPG), "0.0") & "</div><div class='label' style='color:white'>OPPG</div></div></div>"
            sString = sString & "<div class='column' style='width:9%'>"
            sString = sString & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format((APG), "0.0") & "</div><div class='label' style='color:white'>APG</div></div></div>"
            sString = sString & "<div class='column' style='width:9%'>"
            sString = sString & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format((RPG), "0.0") & "</div><div class='label' style='color:white'>RPG</div></div></div>"
            sString = sString & "<div class='column' style='width:20%'>"
            sString = sString & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sSalary & "</div><div class='label' style='color:white'>Team Salary</div></div></div>"
            sString = sString & "<div class='column' style='width:20%'>"
            sString = sString & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sCapStatus & "</div><div class='label' style='color:white'>Cap Status</div></div></div>"
            sString = sString & "</div></div></div></div></div>"
            ' Replaces the contents of the #teambanner element with the built HTML.
            webui.html("#teambanner", sString, False)
        End With

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub

    ''' <summary>
    ''' Supplies a fixed background image for this page through ICustomPageBackground.
    ''' </summary>
    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns a dictionary holding only the cached color under the key color. Its value reflects
    ''' the last OnLoadEnd and is Nothing before one has run.
    ''' </summary>
    Public Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim Stuff As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        Stuff.Add("color", sColor)

        Return Stuff

    End Function

    ''' <summary>
    ''' Builds the thead and tbody of the loaded team's schedule as HTML, with one row per game from
    ''' the start day through day 365. Played games show a running record; upcoming games show the
    ''' opponent's record.
    ''' </summary>
    Public Function loadShowSchedule(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        ' C_ and E_ bound the day loop, and D_ walks it.
        Dim C_ As Integer
        Dim D_ As Integer
        Dim E_ As Integer

        ' X_ holds the opponent cell and Y_ the result cell of the current row.
        Dim X_ As String
        Dim Y_ As String

        ' Opponent team ID, used for the logo in each row.
        Dim Z_ As Integer

        ' Running wins and losses over the played games met so far in the loop.
        Dim W_ As Integer
        Dim HR_ As Integer

        Dim sResult As System.Text.StringBuilder
        sResult = New System.Text.StringBuilder

        ' Division of the loaded team from GetEuroDivision. It stays 0 for team numbers of 64 or
        ' less, where the comparisons that use it are never reached.
        Dim EuroComp As Integer

        ' If the team is an Euro team
        If League.TeamLoaded > 64 Then
            EuroComp = GetEuroDivision(League.TeamLoaded)
        End If


        '** Graphical Section **'
        If League.GameDate < 107 Then
            ' Before game date 107, the table starts at day 14. From 107 on, it starts at day 107,
            ' so earlier days drop out of both the rows and the running record.
            C_ = 14
            E_ = 365
        Else
            C_ = 107
            E_ = 365
        End If
        W_ = 0
        HR_ = 0

        sResult.Append("<thead><tr><th>Date</th><th>Opponent</th><th>Result</th><th>W-L</th><th>High Pts</th><th>High Ast</th><th>High Reb</th></tr></thead>")
        sResult.Append("<tbody>")
        For D_ = C_ To E_
            Dim PP_ As String
            Dim AP_ As String
            Dim RP_ As String
            Dim RS_ As String
            ' These cells are reset once per day, so rows for unplayed games leave the record and
            ' leader cells empty.
            PP_ = ""
            AP_ = ""
            RP_ = ""
            RS_ = ""

            ' Each day's games are read by index from 1 to Count.
            For I_ As Integer = 1 To ScheduleList(D_).Count
                ' And binds tighter than Or. A game is listed when the loaded team is home against
                ' a visitor above 0, or is the visitor against a home team above 0; entries with a
                ' zero opponent are skipped.
                If ScheduleList(D_).Item(I_).Home = League.TeamLoaded And ScheduleList(D_).Item(I_).Visitor > 0 Or
                        ScheduleList(D_).Item(I_).Visitor = League.TeamLoaded And ScheduleList(D_).Item(I_).Home > 0 Then

                    ' A home score above zero marks a played game; otherwise the row is an
                    ' upcoming fixture.
                    If ScheduleList(D_).Item(I_).HomeScore > 0 Then

                        If ScheduleList(D_).Item(I_).Home = League.TeamLoaded Then
                            ' Home games show the opponent in capitals; away games add @ and keep
                            ' the name's case. The teamID attribute feeds the team-link.
                            X_ = "<a teamID = " & ScheduleList(D_).Item(I_).Visitor & " class ='team-link'>" & UCase(TeamList.Item(ScheduleList(D_).Item(I_).Visitor).GetCityName & " " & TeamList.Item(ScheduleList(D_).Item(I_).Visitor).GetTeamName) & "</a>"
                            Z_ = ScheduleList(D_).Item(I_).Visitor
                        Else
                            X_ = "@ <a teamID = " & ScheduleList(D_).Item(I_).Home & " class ='team-link'>" & TeamList.Item(ScheduleList(D_).Item(I_).Home).GetCityName & " " & TeamList.Item(ScheduleList(D_).Item(I_).Home).GetTeamName & "</a>"
                            Z_ = ScheduleList(D_).Item(I_).Home
                        End If

                        If ScheduleList(D_).Item(I_).Home = League.TeamLoaded Then
                            ' Only a strictly higher score counts as a win; any other outcome adds
                            ' to the loss count in HR_.
                            If ScheduleList(D_).Item(I_).HomeScore > ScheduleList(D_).Item(I_).VisitorScore Then
                                Y_ = "W " & ScheduleList(D_).Item(I_).HomeScore & "-" & ScheduleList(D_).Item(I_).VisitorScore
                                W_ = W_ + 1
                            Else
                                Y_ = "L " & ScheduleList(D_).Item(I_).HomeScore & "-" & ScheduleList(D_).Item(I_).VisitorScore
                                HR_ = HR_ + 1
                            End If

                            ' Leaders come from the loaded team's side. Each cell links the player
                            ' as first initial, a dot and last name, followed by the stat value.
                            With PlayerList.Item(ScheduleList(D_).Item(I_).HomeHighPointsPlayer)
                                PP_ = "<a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & "</a> " & ScheduleList(D_).Item(I_).HomeHighPoints
                            End With
                            With PlayerList.Item(ScheduleList(D_).Item(I_).HomeHighAssistsPlayer)
                                AP_ = "<a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & "</a> " & ScheduleList(D_).Item(I_).HomeHighAssists
                            End With
                            With PlayerList.Item(ScheduleList(D_).Item(I_).HomeHighReboundsPlayer)
                                RP_ = "<a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & "</a> " & ScheduleList(D_).Item(I_).HomeHighRebounds
                            End With
                        Else
                            If ScheduleList(D_).Item(I_).VisitorScore > ScheduleList(D_).Item(I_).HomeScore Then
                                Y_ = "W " & ScheduleList(D_).Item(I_).VisitorScore & "-" & ScheduleList(D_).Item(I_).HomeScore
                                W_ = W_ + 1
                            Else
                                Y_ = "L " & ScheduleList(D_).Item(I_).VisitorScore & "-" & ScheduleList(D_).Item(I_).HomeScore
                                HR_ = HR_ + 1
                            End If

                            ' ****** START OF PPG ******

                            With PlayerList.Item(ScheduleList(D_).Item(I_).VisitorHighPointsPlayer)
                                ' Away games read the visitor-side leaders in the same format.
                                PP_ = "<a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & "</a> " & ScheduleList(D_).Item(I_).VisitorHighPoints
                            End With

                            With PlayerList.Item(ScheduleList(D_).Item(I_).VisitorHighAssistsPlayer)
                                AP_ = "<a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & "</a> " & ScheduleList(D_).Item(I_).VisitorHighAssists
                            End With

                            With PlayerList.Item(ScheduleList(D_).Item(I_).VisitorHighReboundsPlayer)
                                RP_ = "<a playerID=" & .PlayerID & " class='player-link'>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & "</a> " & ScheduleList(D_).Item(I_).VisitorHighRebounds
                            End With

                        End If

                        '' *** START OF RSC *** ''
                        If ScheduleList(D_).Item(I_).HomeQOT > 0 Or ScheduleList(D_).Item(I_).VisitorQOT > 0 Then
                            ' Overtime is flagged when HomeQOT or VisitorQOT is above zero.
                            Y_ = Y_ & " OT"
                        End If

                        ' Running record after this game; for example, two earlier wins and a loss
                        ' here give 2-1.
                        RS_ = CStr(W_) & "-" & CStr(HR_)


                        ' Wraps the result text in a boxscore link keyed by GameNo.
                        Y_ = "<a boxscoreID = " & ScheduleList(D_).Item(I_).GameNo & " class='boxscore-link'>" & Y_ & "</a>"


                    Else

                        ' Upcoming games show a dash unless the Euro check below replaces it.
                        Y_ = " - "

                        If ScheduleList(D_).Item(I_).Home = League.TeamLoaded Then
                            ' Days up to 26 read the opponent from SummerTeamList and show its
                            ' record with SL; later days use TeamList.
                            If D_ <= 26 Then
                                With SummerTeamList.Item(ScheduleList(D_).Item(I_).Visitor)
                                    X_ = "<a teamID = " & ScheduleList(D_).Item(I_).Visitor & " class ='team-link'>" & UCase(.GetCityName & " " & .GetTeamName) & "</a> (" & .Wins & "-" & .Losses & " SL)"
                                End With
                            Else
                                With TeamList.Item(ScheduleList(D_).Item(I_).Visitor)
                                    ' Through game date 119, only the name appears. After that
                                    ' comes the overall record plus the opponent's away record
                                    ' here, or its home record in the away branch.
                                    If League.GameDate <= 119 Then
                                        X_ = "<a teamID = " & ScheduleList(D_).Item(I_).Visitor & " class ='team-link'>" & UCase(.GetCityName & " " & .GetTeamName) & "</a>"
                                    Else
                                        X_ = "<a teamID = " & ScheduleList(D_).Item(I_).Visitor & " class ='team-link'>" & UCase(.GetCityName & " " & .GetTeamName) & "</a> (" & .Wins & "-" & .Losses & ", " & .AwayWins & "-" & .AwayLosses & " Away)"
                                    End If
                                End With
                            End If
                            Z_ = ScheduleList(D_).Item(I_).Visitor

                            ' For team numbers above 64, an opponent whose GetEuroDivision differs
                            ' from EuroComp changes the dash to # or ^, chosen by whether the
                            ' loaded team's EuroComp is 1, followed by its EuroGroup.
                            If League.TeamLoaded > 64 Then
                                If GetEuroDivision(ScheduleList(D_).Item(I_).Visitor) <> EuroComp Then
                                    If TeamList.Item(League.TeamLoaded).EuroComp = 1 Then
                                        Y_ = "#" & TeamList.Item(League.TeamLoaded).EuroGroup
                                    Else
                                        Y_ = "^" & TeamList.Item(League.TeamLoaded).EuroGroup
                                    End If
                                End If
                            End If
                        Else
                            If D_ <= 26 Then
                                With SummerTeamList.Item(ScheduleList(D_).Item(I_).Home)
                                    X_ = "@ <a teamID = " & ScheduleList(D_).Item(I_).Home & " class ='team-link'>" & .GetCityName & " " & .GetTeamName & "</a> (" & .Wins & "-" & .Losses & " SL)"
                                End With
                            Else
                                With TeamList.Item(ScheduleList(D_).Item(I_).Home)
                                    If League.GameDate <= 119 Then
                                        X_ = "@ <a teamID = " & ScheduleList(D_).Item(I_).Home & " class ='team-link'>" & .GetCityName & " " & .GetTeamName & "</a>"
                                    Else
                                        X_ = "@ <a teamID = " & ScheduleList(D_).Item(I_).Home & " class ='team-link'>" & .GetCityName & " " & .GetTeamName & "</a> (" & .Wins & "-" & .Losses & ", " & .HomeWins & "-" & .HomeLosses & " Home)"
                                    End If
                                End With
                            End If
                            Z_ = ScheduleList(D_).Item(I_).Home

                            ' Same Euro marking as for home games, keyed on the home team instead.
                            If League.TeamLoaded > 64 Then
                                If GetEuroDivision(ScheduleList(D_).Item(I_).Home) <> EuroComp Then
                                    If TeamList.Item(League.TeamLoaded).EuroComp = 1 Then
                                        Y_ = "#" & TeamList.Item(League.TeamLoaded).EuroGroup
                                    Else
                                        Y_ = "^" & TeamList.Item(League.TeamLoaded).EuroGroup
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Each matching game, played or not, becomes one row. The logo always comes
                    ' from TeamList by Z_, even on summer days.
                    sResult.Append("<tr><td data-label='Date'>" & ConvertFullDate(ScheduleList(D_).Item(I_).GameDate, False) & "</td><td data-label='Opponent'><image src='disk://graphics/logos/" & TeamList.Item(Z_).GetLogoPath() & "' height='20px' width='20px'> " & X_ & "</td><td data-label='Result'>" & Y_ & "</td><td>" & RS_ & "</td><td>" & PP_ & "</td><td>" & AP_ & "</td><td>" & RP_ & "</td></tr>")

                End If

            Next

        Next
        sResult.Append("</tbody>")

        ' The result holds only thead and tbody, with no table tags.
        loadShowSchedule = sResult.ToString

    End Function

End Class
