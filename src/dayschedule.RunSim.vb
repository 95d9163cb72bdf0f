Imports System.Data.SQLite
Imports ElectricUI
Imports Steamworks

Partial Public Class dayschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' RunSim works through the day at intDay4Sim in two passes. The first pass sims every
    ''' unwatched, unplayed game. The second pass finds the first watched game, builds its matchup
    ''' screen, sets bStopForPlay and returns early. The end-of-day steps at the bottom run only on
    ''' a call where no watched game is left to stop for.
    ''' </summary>
    Private Sub RunSim(webui As WebUI)

        ' The date string goes to the right window region before the demo check. A call that stops
        ' early for the demo limit still leaves that region showing today's date.
        Dim sToday As String = GetToday()
        webui.setRightWindowRegion(sToday)
        ' This is set only in the watch pass. It holds the upper-cased arena name for games below
        ' 500 and an empty string for summer games. It ends up as the h3 heading under the matchup
        ' grids, so a summer matchup shows a blank heading.
        Dim nextplaceholder As String
        ' The progress label is built from League.GameDate, not from intDay4Sim. The text
        ' therefore follows whatever date the league holds when each entry is visited, and it is
        ' rebuilt for every entry.
        Dim updatetext As String

        ' Demo builds stop at GameDate 242 by zeroing DaysToSim and setting bKillSim before
        ' anything is simmed.
        If g_IsDemo Then
            '**** Demo Check
            If League.GameDate >= 242 Then
                ' Only DaysToSim and bKillSim change before the early exit. g_iStartSim,
                ' iProgress2, iIncrements2 and the page are left as they were, so whatever reads
                ' bKillSim decides what happens next.
                DaysToSim = 0
                bKillSim = True
                Exit Sub
            End If
        End If

        ' One-time setup for a sim run. g_iStartSim is set to 1 at the end, so a repeat call after
        ' a watched game does not reset iProgress2 or iIncrements2.
        If g_iStartSim = 0 Then
            'trivia/fun statistic
            iProgress2 = 0

            '** Pre Day Processes
            updatetext = "Simulating Games - " & ConvertFullDate(League.GameDate)
            ' The bar is reset to 0 before the games are counted, so a new run starts from an
            ' empty bar even if the previous run ended at 99. The percent goes out as a bare
            ' number here, not a quoted one.
            webui.executeJavaScript("updateProgress(0, '" & updatetext & "')")

            '** Count Games that need to be played for the day
            iIncrements2 = 0

            ' The For bound is fixed when the loop starts. DaysToSim can be set to 0 further down
            ' in this method.
            Dim DaysToSimX As Integer = DaysToSim
            ' This is only the loop counter. It indexes ScheduleList by day number, the same way
            ' intDay4Sim does in the rest of the method.
            Dim intDaycloop As Integer
            ' This is a running total of schedule entries over all days of the run. It counts
            ' entries, not games still to sim, so watched games and games that already have a
            ' score are included. That matches how iIncrements2 is advanced, which is once per
            ' visited entry in the first pass.
            Dim iGamesToSim As Integer = 0
            ' Counts games across every day being simmed, not just today. For example, intDay4Sim
            ' 100 with DaysToSim 3 counts days 100, 101 and 102. Days whose entry is Nothing add
            ' nothing, and DaysToSim 0 counts none.
            For intDaycloop = intDay4Sim To (intDay4Sim + DaysToSimX - 1)
                ' A day with no schedule list adds nothing instead of throwing. Later code reads
                ' ScheduleList.Item(intDay4Sim).Count with no such check, so today's entry is
                ' expected to be present by the time the loop below runs.
                If ScheduleList.Item(intDaycloop) IsNot Nothing Then
                    iGamesToSim = iGamesToSim + ScheduleList.Item(intDaycloop).Count
                End If
            Next

            ' The denominator never drops below 2, so the division in the progress step never
            ' divides by zero. With 0 or 1 games, it is 2.
            If iGamesToSim > 1 Then
                ' Example: DaysToSim 3 with 5, 0 and 4 entries gives 9, so each visited entry
                ' moves the bar by about 11 points until the cap. While g_iStartSim stays 1,
                ' iIncrements2 is not cleared between calls, so the bar tracks the whole run
                ' against this single denominator.
                iProgress2 = iGamesToSim
            Else
                iProgress2 = 2
            End If

            ' This method never sets g_iStartSim back to 0. While it stays 1, later calls skip
            ' this block and keep adding to iIncrements2 against the same iProgress2.
            g_iStartSim = 1
        End If

        ' Pumps messages so the initial progress text can draw before the first game runs.
        Call ModGlobals.PSDoevents()

        ' Schedule entries are indexed from 1 to Count. The count is taken once, before the loop.
        Dim tempProgress As Integer = ScheduleList.Item(intDay4Sim).Count

        Dim iCount As Integer
        ' GameVal encodes the result for each entry. A value of 1 or more is the index to sim. -1
        ' means the roster check failed. -2 marks a watched game in the first pass, or an entry
        ' with nothing to play in the second. -3 means nothing to do. Only values of 0 and up
        ' reach the engine or the matchup screen.
        Dim GameVal As Integer

        ' Entries are read from index 1, so the loop runs while iCount is at most the count taken
        ' above. A day with a count of 0 never enters the loop body and goes straight to the
        ' second pass.
        iCount = 1
        Do While iCount <= tempProgress
            ' iLastToFix is cleared at the top of every entry, before the roster check. Each entry
            ' therefore starts with it at 0, whatever the previous entry left.
            iLastToFix = 0
            'Process games for the ScheduleList.Item(intDay4Sim)

            'Starting with home team
            '***test if CPU is sim to get ball rolling
            If ScheduleList.Item(intDay4Sim).Item(iCount).PlayWatch = False And ScheduleList.Item(intDay4Sim).Item(iCount).VisitorScore = 0 Then

                ' Only games that are not PlayWatch and still have VisitorScore 0 get here. A
                ' visitor score of 0 is what marks a game as not yet simmed.
                Dim bGoodtoSim As Boolean = CheckForValidRosters(iCount)

                ' On success GameVal is just the current entry index. Every later lookup through
                ' GameVal reads the same schedule entry that iCount points at.
                If bGoodtoSim = True Then
                    GameVal = iCount
                Else
                    GameVal = -1

                    'MAP Message
                    g_webUI.executeJavaScript("_e.include.msgboxToast('" & sMessage & "')")
                    ' The toast shows whatever sMessage holds after CheckForValidRosters returns.
                    ' The pump call here uses 1000, while the same failure in the watch pass uses
                    ' 2000.
                    Call MessagePumpSet(1000)
                    ' Moving iCount to the last index ends the loop after this pass. That also
                    ' makes the ElseIf below match, which zeroes DaysToSim and calls vbSetupDay.
                    iCount = ScheduleList.Item(intDay4Sim).Count
                    ' This method sets bKillSim but never reads it. Within this pass, the stop is
                    ' carried out by the ElseIf near the bottom of the loop, which zeroes
                    ' DaysToSim and calls vbSetupDay.
                    bKillSim = True
                End If
            ElseIf ScheduleList.Item(intDay4Sim).Item(iCount).PlayWatch = True Then
                'call simwatch
                GameVal = -2
            Else
                'Nothing to Play Or bad to sim
                GameVal = -3
            End If

            '*** Fun Progress Percentage
            iIncrements2 = iIncrements2 + 1

            ' The label is rebuilt from League.GameDate on every entry. Each progress step
            ' therefore sends the same kind of text as the update sent before the count.
            updatetext = "Simulating Games - " & ConvertFullDate(League.GameDate)
            ' iIncrements2 counts every schedule entry visited, including watched and
            ' already-played games. Once it reaches the denominator the bar is held at 99, and
            ' this step never sends 100. Example: 3 of 8 gives Int(0.375 * 100) = 37.
            If iIncrements2 >= iProgress2 Then
                ' Example: with iProgress2 8, entries 1 to 7 send 12, 25, 37, 50, 62, 75 and 87,
                ' and entry 8 hits the cap and sends 99. A later call after a watched game keeps
                ' counting from 9, so every step on that call sends 99.
                webui.executeJavaScript("updateProgress(99, '" & updatetext & "')")
            Else
                ' The division is done in floating point and Int drops the fraction. The result is
                ' quoted in the call below, so updateProgress gets a string such as '37', unlike
                ' the bare 0 and 99 sent elsewhere.
                Dim iSimProgress As Integer = Int((iIncrements2 / iProgress2) * 100)
                webui.executeJavaScript("updateProgress('" & iSimProgress & "', '" & updatetext & "')")
            End If

            ' Only an unwatched, unplayed entry whose rosters passed the check gets here. Watched
            ' entries (-2) and entries that already have a visitor score (-3) do nothing after the
            ' progress step. The ElseIf below matches only a roster failure that moved iCount to
            ' the last index.
            If GameVal >= 0 Then
                'Simming Game
                If ScheduleList.Item(intDay4Sim).Item(GameVal).Home < 500 Then
                    'Create Sim Engine
                    g_iProgress = 0
                    ' g_iProgress is cleared before the engine is created, because the wait loop
                    ' below ends as soon as it is nonzero. If a previous game's value were left in
                    ' it, the wait would end immediately.
                    SimGame = New CSimEngine

                    ' The schedule position and game number go into shared fields before
                    ' Initialize is called. The summer branch and the watch pass set them in the
                    ' same order.
                    GamePosition = GameVal

                    ' GameNo is copied from the entry itself, so GamePlayedID identifies the game
                    ' independently of its position in the day's list.
                    GamePlayedID = ScheduleList.Item(intDay4Sim).Item(GameVal).GameNo

                    ' IDs below 500 are used as they are. The panel below uses the same IDs as
                    ' TeamList indexes for colors, logos and records.
                    SimGame.HomeID = ScheduleList.Item(intDay4Sim).Item(GameVal).Home
                    SimGame.VisitorID = ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor

                    ' Home IDs up to 64 pick the type from GameDate alone. Higher IDs below 500
                    ' use the day of the week. Keep this in step with the matching GamePlayType
                    ' block in the watch pass.
                    If SimGame.HomeID <= 64 Then
                        ' Examples with HomeID 10: GameDate 20 gives RegularSeason, 150 gives
                        ' PostSeason and 300 gives Draft. GameDate 26 is still RegularSeason, and
                        ' 297 is the first value that gives Draft.
                        If (League.GameDate <= 26) Then
                            SimGame.GameType = GameTypes.RegularSeason
                        Else
                            If (League.GameDate < 297) Then
                                SimGame.GameType = GameTypes.PostSeason
                            Else
                                SimGame.GameType = GameTypes.Draft
                            End If
                        End If
                    Else
                        '***SCHEDULE SECTION
                        Dim iValue As Integer = Int(League.GameDate / 7)
                        ' Day of week is GameDate mod 7. Example: GameDate 100 gives Int(14.28) =
                        ' 14, and 100 - 98 = 2, which is below 5, so the long JSON type is used.
                        Dim iDayofWeek As Integer = (League.GameDate) - (7 * iValue)

                        '*** Now deal with it
                        If League.GameDate < 335 Then
                            If iDayofWeek < 5 Then
                                SimGame.GameType = GameTypes.MPLLongJsonSim
                            Else
                                SimGame.GameType = GameTypes.MPLJsonSim
                            End If
                        Else
                            ' From GameDate 335 on, the weekday no longer matters. GameDate 340
                            ' gives MPLPostSeason. GameDate 334 gives 334 - 329 = 5, which is not
                            ' below 5, so it gets MPLJsonSim.
                            SimGame.GameType = GameTypes.MPLPostSeason
                        End If
                    End If

                    'Initialize Playing Game
                    SimGame.Initialize()

                    ' Busy-waits, pumping messages, until the engine sets g_iProgress. The scores
                    ' and top-player arrays read below are only valid after this point.
                    Do While g_iProgress = 0
                        ' PSDoevents runs on every spin, so the application keeps processing
                        ' messages while this method waits for the engine to report.
                        Call ModGlobals.PSDoevents()
                    Loop

                    'Now close
                    SimGame = Nothing

                    '***HACK BOX


                    Dim tempHomeHTML As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor).PrimeColor))
                    ' The names are crossed: tempHomeHTML holds the visitor's color and
                    ' tempAwayHTML holds the home team's. The visitor is drawn on the left, so the
                    ' panels below pair each variable with the side it actually colors. PrimeColor
                    ' is an OLE color, converted to an HTML hex string.
                    Dim tempAwayHTML As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home).PrimeColor))

                    ' Each panel string is built from scratch and sent in one webui.html call, so
                    ' the page only ever receives a finished panel.
                    Dim updateslider As String = ""

                    ' Score panel columns from left to right: spacer 67, visitor logo 320, visitor
                    ' score 400, home score 400, home logo 320, spacer 67, for 1574px in total.
                    updateslider = "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    ' The visitor logo column fades from 50% black on its left edge into the
                    ' visitor color. The home logo column fades the other way, so both dark edges
                    ' sit on the outer sides of the panel.
                    updateslider &= "<div class='column' style='width:320px; background-color:" & tempHomeHTML & "; background-image: linear-gradient(to right, rgba(0,0,0,0.5), " & tempHomeHTML & ");'>"
                    updateslider &= "<img src='disk://graphics/logos/" & TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor).GetLogoPath & "' height='300px' width='300px'>"
                    updateslider &= "</div>"

                    ' This is the visitor's middle column, 400px wide in the visitor color. It
                    ' stacks the upper-cased city, a divider image, the final score in 160px type
                    ' and the record in brackets.
                    updateslider &= "<div class='column' style='width:400px; background-color:" & tempHomeHTML & "; padding-left:0'>"
                    updateslider &= "<center><label style='font-family:League Spartan; font-size:30px; color:white'>" & UCase(TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor).GetCityName) & "</label></center>"
                    updateslider &= "<center><img src='exe://dayschedule/divider.png' style='padding-left:0'></center>"
                    ' g_AwayScore and g_HomeScore are read after the engine has finished, so they
                    ' hold the final score of the game just simmed.
                    updateslider &= "<center><label style='font-family:League Spartan; font-size:160px; color:white'>" & g_AwayScore & "</label></center>"
                    ' Before GameDate 120 the record shown is taken from SummerTeamList, at the
                    ' same team index used for TeamList.
                    If League.GameDate < 120 Then
                        updateslider &= "<center><label style='font-family:League Spartan; font-size:20px; color:white'>(" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor).Wins & "-" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor).Losses & ")</label></center>"
                    Else
                        updateslider &= "<center><label style='font-family:League Spartan; font-size:20px; color:white'>(" & TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor).Wins & "-" & TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor).Losses & ")</label></center>"
                    End If
                    updateslider &= "</div>"

                    ' This mirrors the visitor column for the home team, using g_HomeScore and the
                    ' home record under the same GameDate 120 rule.
                    updateslider &= "<div class='column' style='width:400px; background-color:" & tempAwayHTML & "; padding-left:0'>"
                    updateslider &= "<center><label style='font-family:League Spartan; font-size:30px; color:white'>" & UCase(TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home).GetCityName) & "</label></center>"
                    updateslider &= "<center><img src='exe://dayschedule/divider.png' style='padding-left:0'></center>"
                    updateslider &= "<center><label style='font-family:League Spartan; font-size:160px; color:white'>" & g_HomeScore & "</label></center>"
                    If League.GameDate < 120 Then
                        updateslider &= "<center><label style='font-family:League Spartan; font-size:20px; color:white'>(" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home).Wins & "-" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home).Losses & ")</label></center>"
                    Else
                        updateslider &= "<center><label style='font-family:League Spartan; font-size:20px; color:white'>(" & TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home).Wins & "-" & TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home).Losses & ")</label></center>"
                    End If
                    updateslider &= "</div>"

                    ' This gradient runs from the home color to 50% black, so it darkens toward
                    ' the panel's right border.
                    updateslider &= "<div class='column' style='width:320px; background-color: " & tempAwayHTML & "; background-image: linear-gradient(to right, " & tempAwayHTML & ", rgba(0,0,0,0.5));'>"
                    updateslider &= "<img src='disk://graphics/logos/" & TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home).GetLogoPath & "' height='300px' width='300px'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    ' Each call overwrites the panel, so only the latest simmed game is shown.
                    webui.html("#simarea", updateslider, False)


                    ' The string is cleared before reuse. The next three strings fill the three
                    ' leader rows.
                    updateslider = ""

                    ' Each leader row is a 67px spacer, two 720px cards and another 67px spacer,
                    ' 1574px in total, so the rows line up under the score panel. Each card is a
                    ' 135px photo column beside a text column holding the name and stat line.
                    updateslider = "<div class='column' style='width:67px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:720px;'>"
                    updateslider &= "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                    updateslider &= "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px;'>"
                    updateslider &= "<div class='image' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "<div class='parent'>"

                    ' The photo sits in imgPhoto and the jersey overlay in imgJersey, under the
                    ' same parent. Both are capped at 130 by 95px so the overlay covers the photo
                    ' area.
                    updateslider &= "<div class='imgPhoto'>"
                    ' Top players are used in pairs: 1 with 4, 2 with 5, and 3 with 6. Slots 1 to
                    ' 3 take the visitor's color and jersey, and slots 4 to 6 take the home
                    ' team's. g_TopPlayers must hold valid PlayerList indexes in slots 1 to 6.
                    updateslider &= "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(1)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='imgJersey'>"

                    Dim playerJersey As String

                    ' The jersey overlay is drawn only for photos under "fac/" or the default
                    ' photo. GetPhoto must be at least 4 characters long, or Substring throws.
                    If (PlayerList.Item(g_TopPlayers(1)).GetPhoto.Substring(0, 4) = "fac/") Or (PlayerList.Item(g_TopPlayers(1)).GetPhoto = ("default.png")) Then
                        playerJersey = "disk://graphics/players/jerseys/" & TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor).GetLogoPath
                    Else
                        ' Concatenating Nothing gives an empty string, so the image tag is written
                        ' with src=''.
                        playerJersey = Nothing
                    End If

                    ' When playerJersey is Nothing, the tag is still written, so every card has
                    ' the same structure whether or not an overlay applies.
                    updateslider &= "<image src='" & playerJersey & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "<div class='ui column' style='width:554px;box-shadow:none'>"
                    updateslider &= "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(1)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(1)).GetLastName) & "</label><br />"
                    ' The bar under the name takes the visitor color for slots 1 to 3 and the home
                    ' color for slots 4 to 6. Its text is g_TopLines at the same slot as
                    ' g_TopPlayers.
                    updateslider &= "<div style='background-color:" & tempHomeHTML & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(1) & "</b></label></div>"
                    updateslider &= "</div>"

                    updateslider &= "</div>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:720px'>"
                    updateslider &= "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                    updateslider &= "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"
                    updateslider &= "<div class='image' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "<div class='parent'>"

                    updateslider &= "<div class='imgPhoto'>"
                    ' Slot 4 is the home player paired with slot 1. This card takes the home
                    ' jersey path and the home color.
                    updateslider &= "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(4)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='imgJersey'>"

                    If (PlayerList.Item(g_TopPlayers(4)).GetPhoto.Substring(0, 4) = "fac/") Or (PlayerList.Item(g_TopPlayers(4)).GetPhoto = ("default.png")) Then
                        playerJersey = "disk://graphics/players/jerseys/" & TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home).GetLogoPath
                    Else
                        playerJersey = Nothing
                    End If

                    updateslider &= "<image src='" & playerJersey & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "<div class='ui column' style='width:554px;box-shadow: none'>"
                    updateslider &= "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(4)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(4)).GetLastName) & "</label><br />"
                    updateslider &= "<div style='background-color:" & tempAwayHTML & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(4) & "</b></label></div>"
                    updateslider &= "</div>"

                    updateslider &= "</div>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    ' #simleader holds slots 1 and 4, #simleader2 holds slots 2 and 5, and
                    ' #simleader3 holds slots 3 and 6. Each call replaces that row, as with
                    ' #simarea, so only the latest game's leaders are shown.
                    webui.html("#simleader", updateslider, False)


                    updateslider = ""

                    updateslider = "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:720px'>"
                    updateslider &= "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                    updateslider &= "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"
                    updateslider &= "<div class='image' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "<div class='parent'>"

                    updateslider &= "<div class='imgPhoto'>"
                    updateslider &= "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(2)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='imgJersey'>"

                    If (PlayerList.Item(g_TopPlayers(2)).GetPhoto.Substring(0, 4) = "fac/") Or (PlayerList.Item(g_TopPlayers(2)).GetPhoto = ("default.png")) Then
                        ' The visitor's logo path is reused under the jerseys folder, so the
                        ' overlay file name is the same as the logo file name.
                        playerJersey = "disk://graphics/players/jerseys/" & TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor).GetLogoPath
                    Else
                        playerJersey = Nothing
                    End If

                    updateslider &= "<image src='" & playerJersey & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "<div class='ui column' style='width:554px;box-shadow: none'>"
                    updateslider &= "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(2)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(2)).GetLastName) & "</label><br />"
                    updateslider &= "<div style='background-color:" & tempHomeHTML & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(2) & "</b></label></div>"
                    updateslider &= "</div>"

                    updateslider &= "</div>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:720px'>"
                    updateslider &= "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                    updateslider &= "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"
                    updateslider &= "<div class='image' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "<div class='parent'>"

                    updateslider &= "<div class='imgPhoto'>"
                    updateslider &= "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(5)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='imgJersey'>"

                    If (PlayerList.Item(g_TopPlayers(5)).GetPhoto.Substring(0, 4) = "fac/") Or (PlayerList.Item(g_TopPlayers(5)).GetPhoto = ("default.png")) Then
                        playerJersey = "disk://graphics/players/jerseys/" & TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home).GetLogoPath
                    Else
                        playerJersey = Nothing
                    End If

                    updateslider &= "<image src='" & playerJersey & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "<div class='ui column' style='width:554px;box-shadow: none'>"
                    updateslider &= "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(5)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(5)).GetLastName) & "</label><br />"
                    updateslider &= "<div style='background-color:" & tempAwayHTML & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(5) & "</b></label></div>"
                    updateslider &= "</div>"

                    updateslider &= "</div>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    ' This is the second leader row: visitor slot 2 on the left and home slot 5 on
                    ' the right.
                    webui.html("#simleader2", updateslider, False)

                    updateslider = ""

                    updateslider = "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:720px'>"
                    updateslider &= "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                    updateslider &= "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"
                    updateslider &= "<div class='image' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "<div class='parent'>"

                    updateslider &= "<div class='imgPhoto'>"
                    updateslider &= "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(3)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='imgJersey'>"

                    If (PlayerList.Item(g_TopPlayers(3)).GetPhoto.Substring(0, 4) = "fac/") Or (PlayerList.Item(g_TopPlayers(3)).GetPhoto = ("default.png")) Then
                        playerJersey = "disk://graphics/players/jerseys/" & TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor).GetLogoPath
                    Else
                        playerJersey = Nothing
                    End If

                    updateslider &= "<image src='" & playerJersey & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "<div class='ui column' style='width:554px;box-shadow: none'>"
                    updateslider &= "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(3)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(3)).GetLastName) & "</label><br />"
                    updateslider &= "<div style='background-color:" & tempHomeHTML & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(3) & "</b></label></div>"
                    updateslider &= "</div>"

                    updateslider &= "</div>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:720px'>"
                    updateslider &= "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                    updateslider &= "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"
                    updateslider &= "<div class='image' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "<div class='parent'>"

                    updateslider &= "<div class='imgPhoto'>"
                    updateslider &= "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(6)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='imgJersey'>"

                    If (PlayerList.Item(g_TopPlayers(6)).GetPhoto.Substring(0, 4) = "fac/") Or (PlayerList.Item(g_TopPlayers(6)).GetPhoto = ("default.png")) Then
                        playerJersey = "disk://graphics/players/jerseys/" & TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home).GetLogoPath
                    Else
                        playerJersey = Nothing
                    End If

                    updateslider &= "<image src='" & playerJersey & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "<div class='ui column' style='width:534px;box-shadow: none'>"
                    updateslider &= "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(6)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(6)).GetLastName) & "</label><br />"
                    updateslider &= "<div style='background-color:" & tempAwayHTML & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(6) & "</b></label></div>"
                    updateslider &= "</div>"

                    updateslider &= "</div>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    ' This is the last leader row: visitor slot 3 and home slot 6. After this, the
                    ' result toasts and the pacing step below run the same way for main and summer
                    ' games.
                    webui.html("#simleader3", updateslider, False)
                Else
                    'Create Sim Engine
                    g_iProgress = 0
                    ' The summer branch sets up the engine the same way as the main branch,
                    ' including clearing g_iProgress before the engine is created.
                    SimGame = New CSimEngine

                    GamePosition = GameVal

                    GamePlayedID = ScheduleList.Item(intDay4Sim).Item(GameVal).GameNo

                    ' Schedule IDs of 500 and up are shifted down by 468 to index SummerTeamList.
                    ' For example, 470 becomes index 2.
                    SimGame.HomeID = ScheduleList.Item(intDay4Sim).Item(GameVal).Home - 468
                    ' After the shift, both IDs are SummerTeamList indexes. Every SummerTeamList
                    ' lookup in this branch repeats the - 468.
                    SimGame.VisitorID = ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor - 468
                    ' Summer games use SummerSim whatever the date, with no weekday or GameDate
                    ' checks.
                    SimGame.GameType = GameTypes.SummerSim

                    'Initialize Playing Game
                    SimGame.Initialize()
                    ' This is the same wait as in the main branch. g_AwayScore, g_HomeScore and
                    ' the top-player arrays are read only after it ends.
                    Do While g_iProgress = 0
                        Call ModGlobals.PSDoevents()
                    Loop
                    'Now close
                    SimGame = Nothing

                    '***HACK BOX
                    Dim tempHomeHTML As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor - 468).PrimeColor))
                    ' As in the main branch, the "home" color variable holds the visitor's color
                    ' and the "away" variable holds the home team's.
                    Dim tempAwayHTML As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home - 468).PrimeColor))

                    ' The summer score panel uses the same 1574px layout. Its colors, logos, names
                    ' and records come from SummerTeamList at the shifted index.
                    Dim updateslider As String = ""

                    updateslider = "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:320px; background-color:" & tempHomeHTML & "; background-image: linear-gradient(to right, rgba(0,0,0,0.5), " & tempHomeHTML & ");'>"
                    updateslider &= "<img src='disk://graphics/logos/" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor - 468).GetLogoPath & "' height='300px' width='300px'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:400px; background-color:" & tempHomeHTML & "; padding-left:0'>"
                    ' Summer panels show the team name instead of the city, and always show the
                    ' SummerTeamList record.
                    updateslider &= "<center><label style='font-family:League Spartan; font-size:30px; color:white'>" & UCase(SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor - 468).GetTeamName) & "</label></center>"
                    updateslider &= "<center><img src='exe://dayschedule/divider.png' style='padding-left:0'></center>"
                    ' The scores come from the same g_AwayScore and g_HomeScore globals that the
                    ' main branch reads.
                    updateslider &= "<center><label style='font-family:League Spartan; font-size:160px; color:white'>" & g_AwayScore & "</label></center>"
                    updateslider &= "<center><label style='font-family:League Spartan; font-size:20px; color:white'>(" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor - 468).Wins & "-" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor - 468).Losses & ")</label></center>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:400px; background-color:" & tempAwayHTML & "; padding-left:0'>"
                    updateslider &= "<center><label style='font-family:League Spartan; font-size:30px; color:white'>" & UCase(SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home - 468).GetTeamName) & "</label></center>"
                    updateslider &= "<center><img src='exe://dayschedule/divider.png' style='padding-left:0'></center>"
                    updateslider &= "<center><label style='font-family:League Spartan; font-size:160px; color:white'>" & g_HomeScore & "</label></center>"
                    updateslider &= "<center><label style='font-family:League Spartan; font-size:20px; color:white'>(" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home - 468).Wins & "-" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home - 468).Losses & ")</label></center>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:320px; background-color: " & tempAwayHTML & "; background-image: linear-gradient(to right, " & tempAwayHTML & ", rgba(0,0,0,0.5));'>"
                    updateslider &= "<img src='disk://graphics/logos/" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home - 468).GetLogoPath & "' height='300px' width='300px'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    ' This writes to the same #simarea panel as main games, so main and summer
                    ' results share one display slot.
                    webui.html("#simarea", updateslider, False)


                    updateslider = ""

                    updateslider = "<div class='column' style='width:67px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:720px'>"
                    updateslider &= "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                    updateslider &= "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"
                    updateslider &= "<div class='image' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "<div class='parent'>"

                    updateslider &= "<div class='imgPhoto'>"
                    updateslider &= "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(1)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='imgJersey'>"

                    ' playerJersey is declared again here because each branch is its own block
                    ' scope.
                    Dim playerJersey As String

                    If (PlayerList.Item(g_TopPlayers(1)).GetPhoto.Substring(0, 4) = "fac/") Or (PlayerList.Item(g_TopPlayers(1)).GetPhoto = ("default.png")) Then
                        ' The jersey overlay uses the SummerTeamList logo path at the shifted
                        ' visitor index. Player photos and names still come from PlayerList.
                        playerJersey = "disk://graphics/players/jerseys/" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor - 468).GetLogoPath
                    Else
                        playerJersey = Nothing
                    End If

                    updateslider &= "<image src='" & playerJersey & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "<div class='ui column' style='width:554px;box-shadow: none'>"
                    updateslider &= "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(1)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(1)).GetLastName) & "</label><br />"
                    updateslider &= "<div style='background-color:" & tempHomeHTML & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(1) & "</b></label></div>"
                    updateslider &= "</div>"

                    updateslider &= "</div>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:720px'>"
                    updateslider &= "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                    updateslider &= "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"
                    updateslider &= "<div class='image' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "<div class='parent'>"

                    updateslider &= "<div class='imgPhoto'>"
                    updateslider &= "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(4)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='imgJersey'>"

                    If (PlayerList.Item(g_TopPlayers(4)).GetPhoto.Substring(0, 4) = "fac/") Or (PlayerList.Item(g_TopPlayers(4)).GetPhoto = ("default.png")) Then
                        playerJersey = "disk://graphics/players/jerseys/" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home - 468).GetLogoPath
                    Else
                        playerJersey = Nothing
                    End If

                    updateslider &= "<image src='" & playerJersey & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "<div class='ui column' style='width:554px;box-shadow: none'>"
                    updateslider &= "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(4)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(4)).GetLastName) & "</label><br />"
                    updateslider &= "<div style='background-color:" & tempAwayHTML & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(4) & "</b></label></div>"
                    updateslider &= "</div>"

                    updateslider &= "</div>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    ' Summer leader rows use the same three targets and the same slot pairs as the
                    ' main branch.
                    webui.html("#simleader", updateslider, False)


                    updateslider = ""

                    updateslider = "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:720px'>"
                    updateslider &= "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                    updateslider &= "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"
                    updateslider &= "<div class='image' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "<div class='parent'>"

                    updateslider &= "<div class='imgPhoto'>"
                    updateslider &= "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(2)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='imgJersey'>"

                    If (PlayerList.Item(g_TopPlayers(2)).GetPhoto.Substring(0, 4) = "fac/") Or (PlayerList.Item(g_TopPlayers(2)).GetPhoto = ("default.png")) Then
                        playerJersey = "disk://graphics/players/jerseys/" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor - 468).GetLogoPath
                    Else
                        playerJersey = Nothing
                    End If

                    updateslider &= "<image src='" & playerJersey & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "<div class='ui column' style='width:554px;box-shadow: none'>"
                    updateslider &= "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(2)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(2)).GetLastName) & "</label><br />"
                    updateslider &= "<div style='background-color:" & tempHomeHTML & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(2) & "</b></label></div>"
                    updateslider &= "</div>"

                    updateslider &= "</div>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:720px'>"
                    updateslider &= "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                    updateslider &= "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"
                    updateslider &= "<div class='image' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "<div class='parent'>"

                    updateslider &= "<div class='imgPhoto'>"
                    updateslider &= "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(5)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='imgJersey'>"

                    If (PlayerList.Item(g_TopPlayers(5)).GetPhoto.Substring(0, 4) = "fac/") Or (PlayerList.Item(g_TopPlayers(5)).GetPhoto = ("default.png")) Then
                        playerJersey = "disk://graphics/players/jerseys/" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home - 468).GetLogoPath
                    Else
                        playerJersey = Nothing
                    End If

                    updateslider &= "<image src='" & playerJersey & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "<div class='ui column' style='width:554px;box-shadow: none'>"
                    updateslider &= "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(5)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(5)).GetLastName) & "</label><br />"
                    updateslider &= "<div style='background-color:" & tempAwayHTML & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(5) & "</b></label></div>"
                    updateslider &= "</div>"

                    updateslider &= "</div>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    ' The second summer leader row holds visitor slot 2 and home slot 5.
                    webui.html("#simleader2", updateslider, False)

                    updateslider = ""

                    updateslider = "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:720px'>"
                    updateslider &= "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                    updateslider &= "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"
                    updateslider &= "<div class='image' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "<div class='parent'>"

                    updateslider &= "<div class='imgPhoto'>"
                    updateslider &= "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(3)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='imgJersey'>"

                    If (PlayerList.Item(g_TopPlayers(3)).GetPhoto.Substring(0, 4) = "fac/") Or (PlayerList.Item(g_TopPlayers(3)).GetPhoto = ("default.png")) Then
                        playerJersey = "disk://graphics/players/jerseys/" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor - 468).GetLogoPath
                    Else
                        playerJersey = Nothing
                    End If

                    updateslider &= "<image src='" & playerJersey & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "<div class='ui column' style='width:554px;box-shadow: none'>"
                    updateslider &= "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(3)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(3)).GetLastName) & "</label><br />"
                    updateslider &= "<div style='background-color:" & tempHomeHTML & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(3) & "</b></label></div>"
                    updateslider &= "</div>"

                    updateslider &= "</div>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:720px'>"
                    updateslider &= "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                    updateslider &= "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"
                    updateslider &= "<div class='image' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "<div class='parent'>"

                    updateslider &= "<div class='imgPhoto'>"
                    updateslider &= "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(6)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='imgJersey'>"

                    If (PlayerList.Item(g_TopPlayers(6)).GetPhoto.Substring(0, 4) = "fac/") Or (PlayerList.Item(g_TopPlayers(6)).GetPhoto = ("default.png")) Then
                        playerJersey = "disk://graphics/players/jerseys/" & SummerTeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home - 468).GetLogoPath
                    Else
                        playerJersey = Nothing
                    End If

                    updateslider &= "<image src='" & playerJersey & "' style='max-width:130px; max-height:95px;'>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "</div>"
                    updateslider &= "<div class='ui column' style='width:554px;box-shadow: none'>"
                    updateslider &= "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(6)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(6)).GetLastName) & "</label><br />"
                    updateslider &= "<div style='background-color:" & tempAwayHTML & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(6) & "</b></label></div>"
                    updateslider &= "</div>"

                    updateslider &= "</div>"
                    updateslider &= "</div>"

                    updateslider &= "<div class='column' style='width:67px'>"
                    updateslider &= "</div>"

                    ' The last summer leader row holds visitor slot 3 and home slot 6.
                    webui.html("#simleader3", updateslider, False)
                End If

                '*** Strike One - NO Record Yet
                If (League.IsMPLeague = False) Then
                    ' Result toasts are skipped entirely when IsMPLeague is set. The With block
                    ' refers to the schedule entry just simmed.
                    With ScheduleList.Item(intDay4Sim).Item(GameVal)

                        ' Home ownership is checked first, so when both sides are human-owned only
                        ' the home toast is shown. In every branch a tie falls to the Else: a loss
                        ' for a human home team and a win for a human visitor.
                        If .Home < 500 Then
                            'MPL
                            If (TeamList.Item(.Home).HumanOwned = True) Then
                                'If Home is Human and Game affects Playoffs

                                If (.HomeScore > .VisitorScore) Then
                                    'If Human Won

                                    'Row1 = First, Row2 = Extra
                                    Dim Row1 As String
                                    ' Row1 is the headline and Row2 the stat line. Both are quoted
                                    ' inside the script call, so they reach gamewonToast or
                                    ' gamelostToast as two string arguments.
                                    Dim Row2 As String

                                    If League.GameDate < 120 Then
                                        ' Example: "104-98 WIN vs. CITY [Record : 10 -5]". The
                                        ' human team's score is always written first. The record
                                        ' is looked up the same way as on the score panel.
                                        Row1 = .HomeScore & "-" & .VisitorScore & " WIN vs. " & TeamList.Item(.Visitor).GetCityName & " [Record : " & SummerTeamList.Item(.Home).Wins & " -" & SummerTeamList.Item(.Home).Losses & "]"
                                    Else
                                        ' From GameDate 120 on, the record comes from TeamList.
                                        ' Example: home 104 and visitor 98 gives "104-98 WIN vs. "
                                        ' followed by the visitor city and the home team's record.
                                        Row1 = .HomeScore & "-" & .VisitorScore & " WIN vs. " & TeamList.Item(.Visitor).GetCityName & " [Record : " & TeamList.Item(.Home).Wins & " -" & TeamList.Item(.Home).Losses & "]"
                                    End If

                                    ' This HTML is placed inside the toast's second row and lists
                                    ' the stat leaders on the human team's side.
                                    Row2 = PlayerList.Item(.HomeHighPointsPlayer).GetLastName & " " & .HomeHighPoints & " pts &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                        PlayerList.Item(.HomeHighAssistsPlayer).GetLastName & " " & .HomeHighAssists & " ast &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                        PlayerList.Item(.HomeHighReboundsPlayer).GetLastName & " " & .HomeHighRebounds & " reb"

                                    ' Row2 separates the three leaders, with points, assists and
                                    ' rebounds, using &nbsp; entities and a dash.
                                    g_webUI.executeJavaScript("gamewonToast('" & Row1 & "', '" & Row2 & "')")
                                Else
                                    'If Human loss

                                    'Row1 = First, Row2 = Extra
                                    Dim Row1 As String
                                    Dim Row2 As String

                                    If League.GameDate < 120 Then
                                        Row1 = .HomeScore & "-" & .VisitorScore & " LOSS vs. " & TeamList.Item(.Visitor).GetCityName & " [Record : " & SummerTeamList.Item(.Home).Wins & " -" & SummerTeamList.Item(.Home).Losses & "]"
                                    Else
                                        Row1 = .HomeScore & "-" & .VisitorScore & " LOSS vs. " & TeamList.Item(.Visitor).GetCityName & " [Record : " & TeamList.Item(.Home).Wins & " -" & TeamList.Item(.Home).Losses & "]"
                                    End If

                                    ' The stat line is built the same way as on a win. Only Row1's
                                    ' word and the toast function change.
                                    Row2 = PlayerList.Item(.HomeHighPointsPlayer).GetLastName & " " & .HomeHighPoints & " pts &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                    PlayerList.Item(.HomeHighAssistsPlayer).GetLastName & " " & .HomeHighAssists & " ast &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                    PlayerList.Item(.HomeHighReboundsPlayer).GetLastName & " " & .HomeHighRebounds & " reb"

                                    ' gamelostToast takes the same two rows as gamewonToast.
                                    g_webUI.executeJavaScript("gamelostToast('" & Row1 & "', '" & Row2 & "')")
                                End If

                            ElseIf (TeamList.Item(.Visitor).HumanOwned = True) Then
                                'If Visitor is Human and Game affects Playoffs
                                If (.HomeScore > .VisitorScore) Then
                                    'If Human Lost

                                    'Row1 = First, Row2 = Extra
                                    Dim Row1 As String
                                    Dim Row2 As String

                                    If League.GameDate < 120 Then
                                        ' Example: visitor 98 at home 104 gives "98-104 LOSS @ "
                                        ' followed by the home city. The human visitor's score
                                        ' comes first, and "@" replaces "vs." for road games.
                                        Row1 = .VisitorScore & "-" & .HomeScore & " LOSS @ " & TeamList.Item(.Home).GetCityName & " [Record : " & SummerTeamList.Item(.Visitor).Wins & " -" & SummerTeamList.Item(.Visitor).Losses & "]"
                                    Else
                                        Row1 = .VisitorScore & "-" & .HomeScore & " LOSS @ " & TeamList.Item(.Home).GetCityName & " [Record : " & TeamList.Item(.Visitor).Wins & " -" & TeamList.Item(.Visitor).Losses & "]"
                                    End If

                                    ' The stat line uses the Visitor high fields, so the leaders
                                    ' shown are from the human side, not the winner's.
                                    Row2 = PlayerList.Item(.VisitorHighPointsPlayer).GetLastName & " " & .VisitorHighPoints & " pts &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                    PlayerList.Item(.VisitorHighAssistsPlayer).GetLastName & " " & .VisitorHighAssists & " ast &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                    PlayerList.Item(.VisitorHighReboundsPlayer).GetLastName & " " & .VisitorHighRebounds & " reb"

                                    g_webUI.executeJavaScript("gamelostToast('" & Row1 & "', '" & Row2 & "')")
                                Else
                                    'If Human Won

                                    'Row1 = First, Row2 = Extra
                                    Dim Row1 As String
                                    Dim Row2 As String

                                    If League.GameDate < 120 Then
                                        Row1 = .VisitorScore & "-" & .HomeScore & " WIN @ " & TeamList.Item(.Home).GetCityName & " [Record : " & SummerTeamList.Item(.Visitor).Wins & " -" & SummerTeamList.Item(.Visitor).Losses & "]"
                                    Else
                                        ' From GameDate 120 on, the visitor's record comes from
                                        ' TeamList, as in the home case.
                                        Row1 = .VisitorScore & "-" & .HomeScore & " WIN @ " & TeamList.Item(.Home).GetCityName & " [Record : " & TeamList.Item(.Visitor).Wins & " -" & TeamList.Item(.Visitor).Losses & "]"
                                    End If

                                    Row2 = PlayerList.Item(.VisitorHighPointsPlayer).GetLastName & " " & .VisitorHighPoints & " pts &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                    PlayerList.Item(.VisitorHighAssistsPlayer).GetLastName & " " & .VisitorHighAssists & " ast &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                    PlayerList.Item(.VisitorHighReboundsPlayer).GetLastName & " " & .VisitorHighRebounds & " reb"

                                    ' A visitor win, including a tied score, is shown with
                                    ' gamewonToast.
                                    g_webUI.executeJavaScript("gamewonToast('" & Row1 & "', '" & Row2 & "')")
                                End If

                            End If
                        Else
                            'Summer
                            If (TeamList.Item(.Home - 468).HumanOwned = True) Then
                                'If Home is Human and Game affects Playoffs
                                If (.HomeScore > .VisitorScore) Then
                                    'If Human Won

                                    'Row1 = First, Row2 = Extra
                                    Dim Row1 As String
                                    Dim Row2 As String

                                    ' Summer headlines put the result first, then the opponent
                                    ' city and the score, with no record. Example: home 104,
                                    ' visitor 98 gives "WIN vs. " followed by the city and
                                    ' "104-98".
                                    Row1 = "WIN vs. " & TeamList.Item(.Visitor - 468).GetCityName & " " & .HomeScore & "-" & .VisitorScore

                                    Row2 = PlayerList.Item(.HomeHighPointsPlayer).GetLastName & " " & .HomeHighPoints & " pts &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                        PlayerList.Item(.HomeHighAssistsPlayer).GetLastName & " " & .HomeHighAssists & " ast &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                        PlayerList.Item(.HomeHighReboundsPlayer).GetLastName & " " & .HomeHighRebounds & " reb"

                                    g_webUI.executeJavaScript("gamewonToast('" & Row1 & "', '" & Row2 & "')")
                                Else
                                    'If Human loss
                                    'Row1 = First, Row2 = Extra
                                    Dim Row1 As String
                                    Dim Row2 As String

                                    ' The same format as the summer win, with LOSS in front.
                                    Row1 = "LOSS vs. " & TeamList.Item(.Visitor - 468).GetCityName & " " & .HomeScore & "-" & .VisitorScore

                                    Row2 = PlayerList.Item(.HomeHighPointsPlayer).GetLastName & " " & .HomeHighPoints & " pts &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                    PlayerList.Item(.HomeHighAssistsPlayer).GetLastName & " " & .HomeHighAssists & " ast &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                    PlayerList.Item(.HomeHighReboundsPlayer).GetLastName & " " & .HomeHighRebounds & " reb"

                                    g_webUI.executeJavaScript("gamelostToast('" & Row1 & "', '" & Row2 & "')")
                                End If

                            ElseIf (TeamList.Item(.Visitor - 468).HumanOwned = True) Then
                                'If Visitor is Human and Game affects Playoffs
                                If (.HomeScore > .VisitorScore) Then
                                    'If Human Lost

                                    'Row1 = First, Row2 = Extra
                                    Dim Row1 As String
                                    Dim Row2 As String

                                    ' For a human visitor in summer the word is still "vs.", and
                                    ' the visitor's score comes first. Example: visitor 98, home
                                    ' 104 gives "LOSS vs. " followed by the city and "98-104".
                                    Row1 = "LOSS vs. " & TeamList.Item(.Home - 468).GetCityName & " " & .VisitorScore & "-" & .HomeScore

                                    Row2 = PlayerList.Item(.VisitorHighPointsPlayer).GetLastName & " " & .VisitorHighPoints & " pts &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                    PlayerList.Item(.VisitorHighAssistsPlayer).GetLastName & " " & .VisitorHighAssists & " ast &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                    PlayerList.Item(.VisitorHighReboundsPlayer).GetLastName & " " & .VisitorHighRebounds & " reb"

                                    g_webUI.executeJavaScript("gamelostToast('" & Row1 & "', '" & Row2 & "')")
                                Else
                                    'If Human Won
                                    'Row1 = First, Row2 = Extra
                                    Dim Row1 As String
                                    Dim Row2 As String

                                    ' The summer visitor win keeps the visitor's score first.
                                    Row1 = "WIN vs. " & TeamList.Item(.Home - 468).GetCityName & " " & .VisitorScore & "-" & .HomeScore

                                    Row2 = PlayerList.Item(.VisitorHighPointsPlayer).GetLastName & " " & .VisitorHighPoints & " pts &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                    PlayerList.Item(.VisitorHighAssistsPlayer).GetLastName & " " & .VisitorHighAssists & " ast &nbsp;&nbsp;-&nbsp;&nbsp; " &
                                    PlayerList.Item(.VisitorHighReboundsPlayer).GetLastName & " " & .VisitorHighRebounds & " reb"

                                    ' Summer toasts use the same two page functions as main-league
                                    ' toasts.
                                    g_webUI.executeJavaScript("gamewonToast('" & Row1 & "', '" & Row2 & "')")
                                End If
                            End If

                        End If
                    End With
                End If

                'process proceed method
                SimProceed = False
                ' PartialSim pauses after every game. SkipNotMyGames pauses only for games
                ' involving a human-owned team. Any other style does not pause.
                If League.SimStyle = SimSpeed.PartialSim Then
                    ' PartialSim calls MessagePumpSet(2500) after every simmed game, whoever plays
                    ' in it.
                    Call MessagePumpSet(2500)
                    SimProceed = True
                ElseIf League.SimStyle = SimSpeed.SkipNotMyGames Then
                    ' Team lookups split on the same 500 boundary as the sim branches: a direct
                    ' TeamList index below 500, and a shift of 468 otherwise.
                    If ScheduleList.Item(intDay4Sim).Item(GameVal).Home < 500 Then
                        If TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home).HumanOwned = True Or TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor).HumanOwned = True Then
                            Call MessagePumpSet(2500)
                        End If
                        ' SimProceed is set to True whether or not the pause happened, so games
                        ' without a human-owned team go on at once.
                        SimProceed = True
                    Else
                        If TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Home - 468).HumanOwned = True Or TeamList.Item(ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor - 468).HumanOwned = True Then
                            Call MessagePumpSet(2500)
                        End If
                        SimProceed = True
                    End If

                Else
                    ' Any other sim style goes straight on with no pause.
                    SimProceed = True
                End If

                ' Each branch above sets SimProceed to True before this point, so the loop only
                ' spins if something resets it while messages are pumped.
                Do While SimProceed = False
                    ' PSDoevents pumps messages on every spin of this wait.
                    Call ModGlobals.PSDoevents()
                Loop

            ElseIf GameVal = -1 And iCount = ScheduleList.Item(intDay4Sim).Count() Then
                'interupt loop
                DaysToSim = 0

                ' Reached when the roster check failed, because iCount was moved to the last
                ' index. Zeroing DaysToSim stops any further days from being simmed.
                webui.executeJavaScript("vbSetupDay()")


            End If
            ' After a roster failure iCount was moved to the last index, so this step puts it past
            ' tempProgress and the first pass ends.
            iCount = iCount + 1
        Loop


        '**** Now Run Everything left that is unplayed

        Dim iCount2 As Integer
        ' The second pass runs over the same day and only looks for a PlayWatch game that is still
        ' at VisitorScore 0.
        iCount = ScheduleList.Item(intDay4Sim).Count()

        ' These locals hold the pieces of the matchup screen for the one watched game handled on
        ' this call. updatehome_bg holds the home team name, and JerseyOptions_Away and
        ' JerseyOptions_Home hold logo paths, as the assignments below show.
        Dim updatehome As String
        Dim updateaway As String
        Dim updaterowtwo As String
        Dim updateaway_bg As String
        Dim updatehome_record As String
        Dim JerseyOptions_Away As String
        Dim Jersey_AwayPath As String
        Dim Jersey_AwayPathAlt As String
        Dim HasAwayHuman As Boolean
        Dim HasAwayAlternate As Boolean
        Dim Jersey_Away As String
        Dim updatehome_bg As String
        Dim Jersey_HomeAwayPath As String
        Dim HasHomeHuman As Boolean
        Dim JerseyOptions_HomePath As String
        Dim JerseyOptions_Home As String
        Dim Jersey_HomePathAlt As String
        Dim HasHomeAlternate As Boolean


        ' Entries are scanned in order, so the earliest watched entry that is still at
        ' VisitorScore 0 is the one taken up on this call.
        iCount2 = 1
        Do While iCount2 <= iCount

            'PROCESS GAME


            If ScheduleList.Item(intDay4Sim).Item(iCount2).PlayWatch = True And ScheduleList.Item(intDay4Sim).Item(iCount2).VisitorScore = 0 Then

                ' This runs the same roster check as the first pass, on the watched entry's index.
                Dim bGoodtoSim As Boolean = CheckForValidRosters(iCount2)

                If bGoodtoSim = True Then
                    ' GameVal points at the watched entry even though iCount2 is moved to the end
                    ' just below.
                    GameVal = iCount2
                Else
                    GameVal = -1

                    'MAP Message
                    g_webUI.executeJavaScript("_e.include.msgboxToast('" & sMessage & "')")
                    ' On failure the same toast is shown as in the first pass, followed by
                    ' MessagePumpSet(2000).
                    Call MessagePumpSet(2000)

                    ' As in the first pass, bKillSim is set but not read here. The ElseIf below
                    ' zeroes DaysToSim and calls vbSetupDay.
                    bKillSim = True

                End If
                ' Jumping to the end means only the first watched game is handled on each call.
                ' Later watched games wait for a later call. If the roster check failed here, the
                ' ElseIf below matches and stops the run.
                iCount2 = ScheduleList.Item(intDay4Sim).Count
            Else
                'Nothing to Play Or bad to sim
                GameVal = -2
            End If


            ' Only a watched entry that passed the roster check gets here. The block always ends
            ' by exiting the method.
            If GameVal >= 0 Then
                'Set Jerseys to Default

                HomeJerseyTemp = 0
                ' The defaults match the dropdown data-values built below: 0 is the home jersey
                ' and 1 is the away jersey.
                AwayJerseyTemp = 1

                ' The same 500 boundary decides whether TeamList or SummerTeamList supplies
                ' everything that follows.
                If ScheduleList.Item(intDay4Sim).Item(GameVal).Home < 500 Then

                    ' IDs below 500 index TeamList directly. They are also the team IDs passed on
                    ' as HomeTeamTemp and AwayTeamTemp.
                    HomeTeamTemp = ScheduleList.Item(intDay4Sim).Item(GameVal).Home
                    ' HomeTeamTemp, AwayTeamTemp and the jersey and control temps stay set after
                    ' this method returns.
                    AwayTeamTemp = ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor

                    'Create HTML -- Return to Playing Area --
                    '******************************************************************************************
                    '******************************************************************************************
                    '******************************************************************************************
                    '******************************************************************************************

                    'Spot Relative to Schedule List
                    g_iProgress = 0
                    ' No engine is created in this pass. g_iProgress is cleared, and the position
                    ' and game number are stored in the shared fields, which keep these values
                    ' when the method exits below.
                    GamePosition = GameVal

                    '*** HACK MPL Only - Unique GameID
                    GamePlayedID = ScheduleList.Item(intDay4Sim).Item(GameVal).GameNo


                    'Away Text Assignment
                    With TeamList.Item(AwayTeamTemp)
                        updateaway = .GetCityName
                        ' updaterowtwo holds the away team name, shown in bold under the city.
                        updaterowtwo = .GetTeamName

                        '*** Season Wins Line
                        If League.GameDate < 120 Then
                            ' Before GameDate 120 the record comes from SummerTeamList at the same
                            ' index as TeamList. This matches the score panel and the toasts.
                            updateaway_bg = "(" & SummerTeamList.Item(AwayTeamTemp).Wins & "-" & SummerTeamList.Item(AwayTeamTemp).Losses & ")"
                        Else
                            updateaway_bg = "(" & .Wins & "-" & .Losses & ")"
                        End If


                        'Away Logo - Automatically Defined
                        JerseyOptions_Away = "disk://graphics/logos/" & .GetLogoPath

                        '*** Check for LMT on Team
                        If NonPlayerList.Item(.GetCoachID(1)).IsHuman Or NonPlayerList.Item(.GMID).IsHuman And (League.LocalMode = False) Then
                            ' A control value of 1 adds the Human Control item to the dropdown and
                            ' is sent to vbPrepGame as the side's default.
                            AwayControlTemp = 1
                            ' HasAwayHuman decides whether the Human Control item is added to the
                            ' away dropdown.
                            HasAwayHuman = True
                        Else
                            ' With 0, the away side goes to vbPrepGame as AI and the dropdown
                            ' offers only AI Control.
                            AwayControlTemp = 0
                            HasAwayHuman = False
                        End If

                        '***Set all Jerseys For Away Team
                        Jersey_AwayPath = "disk://graphics/jerseys/" & .GetHomeJerseyPath

                        ' Jersey_AwayPath is the team's home jersey and Jersey_Away its away
                        ' jersey. They become data-values 0 and 1 in the away jersey dropdown.
                        Jersey_Away = "disk://graphics/jerseys/" & .GetAwayJerseyPath

                        ' "n_a.gif" marks a team with no alternate jersey. In that case the
                        ' data-value 2 option is left out of the dropdown.
                        If .GetAltJerseyPath <> "n_a.gif" Then
                            HasAwayAlternate = True
                            Jersey_AwayPathAlt = "disk://graphics/jerseys/" & .GetAltJerseyPath
                        Else
                            HasAwayAlternate = False
                            ' The path is cleared so the matchup string never carries a stale
                            ' alternate jersey from an earlier call.
                            Jersey_AwayPathAlt = ""
                        End If


                    End With

                    'Home Text Assignment
                    With TeamList.Item(HomeTeamTemp)
                        updatehome = .GetCityName
                        ' updatehome_bg holds the home team name, shown in bold under the home
                        ' city.
                        updatehome_bg = .GetTeamName

                        'Season Wins Line
                        If League.GameDate < 120 Then
                            updatehome_record = "(" & SummerTeamList.Item(HomeTeamTemp).Wins & "-" & SummerTeamList.Item(HomeTeamTemp).Losses & ")"
                        Else
                            updatehome_record = "(" & .Wins & "-" & .Losses & ")"
                        End If

                        'Home Logo - Automatically Set 
                        JerseyOptions_Home = "disk://graphics/logos/" & .GetLogoPath

                        '*** Check for LMT on Team
                        If NonPlayerList.Item(.GetCoachID(1)).IsHuman Or NonPlayerList.Item(.GMID).IsHuman And (League.LocalMode = False) Then
                            ' This uses the same human test as the away side. HasHomeHuman adds
                            ' the Human Control item to the home dropdown.
                            HomeControlTemp = 1
                            HasHomeHuman = True
                        Else
                            HomeControlTemp = 0
                            HasHomeHuman = False
                        End If

                        '***Set all Jerseys For Home Team
                        JerseyOptions_HomePath = "disk://graphics/jerseys/" & .GetHomeJerseyPath

                        ' JerseyOptions_HomePath is the home team's home jersey and
                        ' Jersey_HomeAwayPath its away jersey, offered as data-values 0 and 1.
                        Jersey_HomeAwayPath = "disk://graphics/jerseys/" & .GetAwayJerseyPath

                        If .GetAltJerseyPath <> "n_a.gif" Then
                            HasHomeAlternate = True
                            Jersey_HomePathAlt = "disk://graphics/jerseys/" & .GetAltJerseyPath
                        Else
                            HasHomeAlternate = False
                            Jersey_HomePathAlt = ""
                        End If

                        'place holder for arena
                        nextplaceholder = UCase(.GetArena)

                    End With

                    ' Same date rules as the sim pass, but with the Play game types.
                    If HomeTeamTemp <= 64 Then
                        ' Example with HomeTeamTemp 10: GameDate 20 gives RegularSeason, 150 gives
                        ' PostSeasonPlay and 300 gives DraftPlay. The regular-season type is the
                        ' same in both passes.
                        If (League.GameDate <= 26) Then
                            GamePlayType = GameTypes.RegularSeason
                        Else
                            If (League.GameDate < 297) Then
                                GamePlayType = GameTypes.PostSeasonPlay
                            Else
                                GamePlayType = GameTypes.DraftPlay
                            End If
                        End If
                    Else
                        '***SCHEDULE SECTION
                        Dim iValue As Integer = Int(League.GameDate / 7)
                        ' Example: GameDate 100 gives 2, which is below 5, so MPLLongJsonPlay.
                        ' GameDate 334 gives 5, so MPLJsonPlay.
                        Dim iDayofWeek As Integer = (League.GameDate) - (7 * iValue)

                        If League.GameDate < 335 Then
                            If iDayofWeek < 5 Then
                                GamePlayType = GameTypes.MPLLongJsonPlay
                            Else
                                GamePlayType = GameTypes.MPLJsonPlay
                            End If
                        Else
                            ' From GameDate 335 on, watched games above 64 get MPLPostSeasonPlay
                            ' whatever the weekday.
                            GamePlayType = GameTypes.MPLPostSeasonPlay
                        End If
                    End If

                Else
                    'Summer League Game

                    'Create Game Engine Variables
                    HomeTeamTemp = ScheduleList.Item(intDay4Sim).Item(GameVal).Home - 468
                    ' The same 468 shift is applied as in the sim pass. Both temp IDs hold
                    ' SummerTeamList indexes from here on.
                    AwayTeamTemp = ScheduleList.Item(intDay4Sim).Item(GameVal).Visitor - 468


                    'Create HTML -- Return to Playing Area --
                    '******************************************************************************************
                    '******************************************************************************************
                    '******************************************************************************************
                    '******************************************************************************************

                    'Spot Relative to Schedule List
                    g_iProgress = 0
                    ' As in the main branch, no engine is created here, and the shared fields keep
                    ' these values after the exit.
                    GamePosition = GameVal

                    '*** HACK MPL Only - Unique GameID
                    GamePlayedID = ScheduleList.Item(intDay4Sim).Item(GameVal).GameNo


                    'Away Text Assignment
                    With SummerTeamList.Item(AwayTeamTemp)

                        updateaway = .GetCityName
                        ' The summer away name comes from SummerTeamList at the shifted index.
                        updaterowtwo = .GetTeamName
                        ' Summer matchups show no record line and offer neither an alternate
                        ' jersey nor Human Control.
                        updateaway_bg = ""


                        'Away Logo - Automatically Defined
                        JerseyOptions_Away = "disk://graphics/logos/" & .GetLogoPath

                        ' Summer sides are set to AI on both ends. Neither dropdown gets the Human
                        ' Control item, and vbPrepGame receives 0 and 0.
                        AwayControlTemp = 0
                        HasAwayHuman = False

                        HasAwayAlternate = False

                        'away jerseys
                        Jersey_AwayPath = "disk://graphics/jerseys/" & .GetHomeJerseyPath
                        Jersey_Away = "disk://graphics/jerseys/" & .GetAwayJerseyPath

                        ' With HasAwayAlternate False, this empty path is never written into the
                        ' dropdown.
                        Jersey_AwayPathAlt = ""


                    End With

                    'Home Text Assignment
                    With SummerTeamList.Item(HomeTeamTemp)
                        updatehome = .GetCityName
                        updatehome_bg = .GetTeamName

                        'Season Wins Line
                        updatehome_record = ""

                        'Home Logo - Automatically Set 
                        JerseyOptions_Home = "disk://graphics/logos/" & .GetLogoPath

                        ' This matches the away side: no human control and no alternate jersey for
                        ' the summer home team.
                        HomeControlTemp = 0
                        HasHomeHuman = False
                        HasHomeAlternate = False

                        'home jerseys
                        JerseyOptions_HomePath = "disk://graphics/jerseys/" & .GetHomeJerseyPath
                        Jersey_HomeAwayPath = "disk://graphics/jerseys/" & .GetAwayJerseyPath
                        ' Only the home and away jerseys are offered for summer games.
                        Jersey_HomePathAlt = ""

                        'place holder for arena
                        nextplaceholder = ""

                    End With

                    'Automatically Resets to AI Team
                    GamePlayType = GameTypes.SummerLeague
                End If

                ' The matchup screen is two three-column grids, away on top and home below,
                ' separated by a divider. Each grid is a 160px logo, a 526px text column and a
                ' 250px dropdown column, 936px in all.
                Dim updateslider As String

                '*** MATCH UP VS DETAILS OF TEAMS
                updateslider = "<div class='ui three column grid'>"

                updateslider &= "<div class='ui column' style='width:160px'>"
                ' The 150px image is the team logo, from the path stored in JerseyOptions_Away.
                updateslider &= "<img style = 'width:150px; height:150px' src='" & JerseyOptions_Away & "'>"
                updateslider &= "</div>"

                updateslider &= "<div class='ui column' style='width:526px'>"
                ' The away block shows the city, then the team name in bold, then the record line,
                ' which is empty for summer games.
                updateslider &= "<font size='6'>" & updateaway & "</font><br />"
                updateslider &= "<font size='7'><b>" & updaterowtwo & "</b></font><br />"
                updateslider &= "<font size='5'>" & updateaway_bg & "</font>"

                updateslider &= "</div>"

                updateslider &= "<div class='ui column' style='width:250px'>"

                updateslider &= "<br />"

                ' Control dropdown: data-value 0 is AI and 1 is Human. The Human item exists only
                ' when that side has a human.
                updateslider &= "<div class='ui selection fluid inverted dropdown' id='awaycontrolselect'>"
                ' The hidden input holds the chosen data-value under the name selectedawaycontrol.
                ' The other three dropdowns follow the same pattern with their own names.
                updateslider &= "<input type='hidden' name='selectedawaycontrol'>"
                updateslider &= "<i class='dropdown icon'></i>"
                updateslider &= "<div class='default text'>Select Control</div>"
                updateslider &= "<div id='ddselectawaycontrol' class='menu'>"
                updateslider &= "<div class='item' data-value='0'><i class='laptop icon'></i>AI Control</div>"
                ' The AI item is always present, and the Human item only when HasAwayHuman is set.
                If HasAwayHuman = True Then
                    updateslider &= "<div class='item' data-value='1'><i class='user icon'></i>Human Control</div>"
                End If
                updateslider &= "</div>"
                updateslider &= "</div>"

                updateslider &= "<br /><br />"

                updateslider &= "<div class='ui selection fluid inverted dropdown' id='awayjerseyselect'>"
                updateslider &= "<input type='hidden' name='selectedawayjersey'>"
                updateslider &= "<i class='dropdown icon'></i>"
                updateslider &= "<div class='default text'>Select Jersey</div>"
                updateslider &= "<div id='ddselectawayjersey' class='menu'>"
                ' The jersey dropdown data-values are 0 home, 1 away and 2 alternate, matching the
                ' default jersey values set above.
                updateslider &= "<div class='item' data-value='0'><image src='" & Jersey_AwayPath & "'> Home Jersey </div>"
                ' The away team's away jersey is data-value 1, the same value AwayJerseyTemp was
                ' given as its default.
                updateslider &= "<div class='item' data-value='1'><image src='" & Jersey_Away & "'> Away Jersey </div>"
                ' The alternate item is added only when the team has a path other than "n_a.gif".
                If HasAwayAlternate = True Then
                    updateslider &= "<div class='item' data-value='2'><image src='" & Jersey_AwayPathAlt & "'> Alternate Jersey </div>"
                End If
                updateslider &= "</div>"
                updateslider &= "</div>"

                updateslider &= "</div>"
                updateslider &= "</div>"

                ' The divider separates the away grid above from the home grid below.
                updateslider &= "<div class='ui divider'></div>"

                updateslider &= "<div class='ui three column grid'>"

                updateslider &= "<div class='ui column' style='width:160px'>"
                ' The home logo is drawn the same way as the away logo, at 150px.
                updateslider &= "<img style = 'width:150px; height:150px' src='" & JerseyOptions_Home & "'>"
                updateslider &= "</div>"

                updateslider &= "<div class='ui column' style='width:526px'>"
                updateslider &= "<font size='6'>" & updatehome & "</font><br />"
                updateslider &= "<font size='7'><b>" & updatehome_bg & "</b></font><br />"
                ' updatehome_record is the bracketed record, or empty for summer games.
                updateslider &= "<font size='5'>" & updatehome_record & "</font>"

                updateslider &= "</div>"

                updateslider &= "<div class='ui column' style='width:250px'>"

                updateslider &= "<br />"

                ' The home control dropdown mirrors the away one, with the ids homecontrolselect
                ' and selectedhomecontrol.
                updateslider &= "<div class='ui selection fluid inverted dropdown' id='homecontrolselect'>"
                updateslider &= "<input type='hidden' name='selectedhomecontrol'>"
                updateslider &= "<i class='dropdown icon'></i>"
                updateslider &= "<div class='default text'>Select Control</div>"
                updateslider &= "<div id='ddselecthomecontrol' class='menu'>"
                updateslider &= "<div class='item' data-value='0'><i class='laptop icon'></i>AI Control</div>"
                If HasHomeHuman = True Then
                    updateslider &= "<div class='item' data-value='1'><i class='user icon'></i>Human Control</div>"
                End If
                updateslider &= "</div>"
                updateslider &= "</div>"

                updateslider &= "<br /><br />"

                updateslider &= "<div class='ui selection fluid inverted dropdown' id='homejerseyselect'>"
                updateslider &= "<input type='hidden' name='selectedhomejersey'>"
                updateslider &= "<i class='dropdown icon'></i>"
                updateslider &= "<div class='default text'>Select Jersey</div>"
                updateslider &= "<div id='ddselecthomejersey' class='menu'>"
                ' The home team's home jersey is data-value 0, matching the default of 0 in
                ' HomeJerseyTemp.
                updateslider &= "<div class='item' data-value='0'><image src='" & JerseyOptions_HomePath & "'> Home Jersey </div>"
                updateslider &= "<div class='item' data-value='1'><image src='" & Jersey_HomeAwayPath & "'> Away Jersey </div>"
                ' The alternate item appears only when HasHomeAlternate was set from the team's
                ' alternate path.
                If HasHomeAlternate = True Then
                    updateslider &= "<div class='item' data-value='2'><image src='" & Jersey_HomePathAlt & "'> Alternate Jersey </div>"
                End If
                updateslider &= "</div>"
                updateslider &= "</div>"

                updateslider &= "</div>"

                updateslider &= "<br />"
                ' The arena name closes the screen. For summer games nextplaceholder is empty, so
                ' the h3 is blank.
                updateslider &= "<h3>" & nextplaceholder & "</h3>"

                updateslider &= "</div>"

                ' The matchup HTML is written through g_webUI, while the progress updates and
                ' vbPrepGame use the webui parameter.
                g_webUI.html("#matchuparea", updateslider, False)

                ' Both control values are passed as quoted strings. Each is 0 unless that side
                ' qualified for human control.
                webui.executeJavaScript("vbPrepGame('" & AwayControlTemp & "', '" & HomeControlTemp & "')")


                ' The method returns here, so RunDunk, RunThree, CheckEndSimDay and
                ' CheckForNextGames are left for a later call. g_iStartSim stays 1, so that call
                ' keeps the progress counters. Its first pass also skips games that already have a
                ' visitor score.
                bStopForPlay = True

                ' Exiting here skips the rest of the scan, so later watched entries are not looked
                ' at on this call.
                Exit Sub
            ElseIf GameVal = -1 And iCount2 = iCount Then
                'interupt loop
                DaysToSim = 0

                ' This is reached only when the roster check failed for the watched entry, because
                ' iCount2 was moved to the last index. It stops the run the same way as the first
                ' pass.
                webui.executeJavaScript("vbSetupDay()")

            End If
            ' When no watched entry is pending, the scan runs to the end and falls through to the
            ' end-of-day steps below.
            iCount2 = iCount2 + 1
        Loop

        ' Runs only when the day just processed is 242. Messages are pumped between RunDunk and
        ' RunThree and again after RunThree.
        If intDay4Sim = 242 Then
            ' RunDunk runs before RunThree, and both run before CheckEndSimDay, so whatever they
            ' produce is in place when the day's checks run.
            Call RunDunk(webui)

            ' Messages are pumped once between the two calls.
            Call g_webUI.messagePumpAll(1)

            Call RunThree(webui)

            ' Messages are pumped again before the post-game checks.
            Call g_webUI.messagePumpAll(1)
        End If

        '*** Post Game Checking
        Call modProcesses.CheckEndSimDay()

        ' Next games are built only when UserLoaded is above 0.
        If UserLoaded > 0 Then
            'build next game if regular season
            Call CheckForNextGames()
        End If

    End Sub
End Class
