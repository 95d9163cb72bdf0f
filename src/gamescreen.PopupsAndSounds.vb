' Drives the in-game presentation layer of the game screen: it sets whether each side's timeout
' button is available, plays sound effects, shows player info toasts and answers page callbacks
' with settings and box-score HTML. All of it reads shared class state: mWorking gives the side
' with the ball (Possession), the defending side (Defenders) and the ball handler's slot
' (PlayerWithBall); mInGame and mInGameStats hold on-court players and their stats by side and
' slot. Output reaches the web page through g_webUI.executeJavaScript or through the values
' returned to callbacks. returnItems loads GameSounds from the settings database, and
' PlayGameSound checks that flag before playing anything.
Imports System.Data.SQLite
Imports System.Text

Imports ElectricUI

Public Partial Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    '-------------------------------
    '-------------------------------
    '----------------------------------
    'Has to be at this level so it's accessible to certain functions
    '----------------------------------

    '----------------------------------
    ' MODULE  : Game UI
    ' Desc    : This file contains all the front end ui items for the scoreboard tab
    '----------------------------------
    '----------------------------------

    Private Sub DeadballItems()
        ' Both flags start as "N", so a side whose control value is not 1 always reports that no
        ' timeout is available.
        Dim sHome As String = "N"
        Dim sVis As String = "N"

        ' Home is side 0. It gets "Y" only when HomeControl is 1, home has the ball and at least
        ' one timeout is left. For example, Possession 0 with HomeTimeOuts 2 gives "Y", while
        ' HomeTimeOuts 0 or Possession 1 gives "N".
        If HomeControl = 1 Then
            If mWorking.Possession = 0 Then
                If mWorking.HomeTimeOuts > 0 Then
                    sHome = "Y"
                Else
                    sHome = "N"
                End If
            Else
                sHome = "N"
            End If
        End If

        ' This mirrors the home check for the visitor, which is side 1, so the visitor can be
        ' offered a timeout only while Possession is 1.
        If VisitorControl = 1 Then
            If mWorking.Possession = 1 Then
                If mWorking.AwayTimeOuts > 0 Then
                    sVis = "Y"
                Else
                    sVis = "N"
                End If
            Else
                sVis = "N"
            End If
        End If

        ' Both flags go to the page in a single call. They are always the literal Y or N, so they
        ' can sit inside the quoted JavaScript arguments as they are.
        g_webUI.executeJavaScript("vbUpdateTimeout('" & sHome & "', '" & sVis & "')")


    End Sub
    '----------------------------------
    'Stand Alone APIs
    '----------------------------------
    Private Sub PlayGameSound(ByRef sSound As String)
        ' Nothing plays while fast-forwarding or while GameSounds is off. An unrecognised key
        ' falls through every branch and plays nothing.
        If GameSounds = True And FastForward = False Then
            If sSound = "buzzer" Then
                g_webUI.Audio.play("ingame\buzzer.wav", False)
            ElseIf sSound = "horn" Then
                g_webUI.Audio.play("ingame\horn.wav", False)
            ElseIf sSound = "whistle" Then
                g_webUI.Audio.play("ingame\whistle.wav", False)
            ElseIf sSound = "dunk" Then
                ' For a home basket (Possession 0), a dunk, layup or made shot recurses to add the
                ' crowd cheer and the ball handler's name clip. The recursion goes only one level,
                ' because "cheer" and "homeplayer" make no further calls.
                g_webUI.Audio.play("ingame\dunk.wav", False)
                If mWorking.Possession = 0 Then
                    Call PlayGameSound("cheer")
                    Call PlayGameSound("homeplayer")
                End If
            ElseIf sSound = "layup" Then
                ' A layup plays the same clip as a dunk.
                g_webUI.Audio.play("ingame\dunk.wav", False)
                If mWorking.Possession = 0 Then
                    Call PlayGameSound("cheer")
                    Call PlayGameSound("homeplayer")
                End If
            ElseIf sSound = "make" Then
                g_webUI.Audio.play("ingame\made1.wav", False)
                If mWorking.Possession = 0 Then
                    Call PlayGameSound("cheer")
                    Call PlayGameSound("homeplayer")
                End If
            ElseIf sSound = "miss" Then
                g_webUI.Audio.play("ingame\miss4.wav", False)
            ElseIf sSound = "ftmake" Then
                g_webUI.Audio.play("ingame\ftmade.wav", False)
            ElseIf sSound = "ftmiss" Then
                g_webUI.Audio.play("ingame\ftmiss.wav", False)
            ElseIf sSound = "cheer" Then
                g_webUI.Audio.play("ingame\cheers1.wav", False)
            ElseIf sSound = "boo" Then
                g_webUI.Audio.play("ingame\boos1.wav", False)
            ElseIf sSound = "ohh" Then
                g_webUI.Audio.play("ingame\ohh.wav", False)
            ElseIf sSound = "chant" Then
                ' Chants are skipped for GamePlayType 0, 6 and 100. Otherwise a chant plays only
                ' when the first draw from RandomRange(1, 10) is 1 or 2, so most calls stay
                ' silent.
                If (GamePlayType <> 0 And GamePlayType <> 6 And GamePlayType <> 100) Then
                    Dim iPick As Integer = RandomRange(1, 10)
                    If iPick <= 2 Then
                        ' A second draw chooses the clip: 1 or 2 gives chant1, 3 or 4 gives
                        ' chant2, and 5 gives a team chant or the defense clip.
                        iPick = RandomRange(1, 5)
                        If iPick = 1 Then
                            g_webUI.Audio.play("ingame\chant1.wav", False)
                        ElseIf iPick = 2 Then
                            g_webUI.Audio.play("ingame\chant1.wav", False)
                        ElseIf iPick = 3 Then
                            g_webUI.Audio.play("ingame\chant2.wav", False)
                        ElseIf iPick = 4 Then
                            g_webUI.Audio.play("ingame\chant2.wav", False)
                        ElseIf iPick = 5 Then
                            ' When home has the ball, the team chant file name is built from the
                            ' abbreviation of the team at mTeam index 0. The file is checked on
                            ' disk first, and chant1 plays if it is missing. When the visitor has
                            ' the ball, the defense clip plays instead.
                            If mWorking.Possession = 0 Then
                                If fileExists(My.Application.Info.DirectoryPath & "/app/sound/ingame/team" & TeamList.Item(mTeam.ElementAt(0).TeamID).GetTeamAbbrev & "chant.wav") Then
                                    g_webUI.Audio.play("ingame\team" & TeamList.Item(mTeam.ElementAt(0).TeamID).GetTeamAbbrev & "chant.wav", False)
                                Else
                                    g_webUI.Audio.play("ingame\chant1.wav", False)
                                End If
                            Else
                                g_webUI.Audio.play("ingame\defense.wav", False)
                            End If
                        End If
                    End If
                End If
            ElseIf sSound = "homeplayer" Then
                ' The name clip is the ball handler's first and last name, lowercased and joined
                ' by an underscore. For example, FirstName "ABC" with LastName "DEF" gives
                ' abc_def.wav. The clip plays only if that file exists, and the player comes from
                ' the side in possession.
                If fileExists(My.Application.Info.DirectoryPath & "/app/sound/audio/ingame/" & LCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName) & "_" & LCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName) & ".wav") = True Then
                    g_webUI.Audio.play("ingame\" & LCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName) & "_" & LCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName) & ".wav", False)
                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' Shows a toast for the player tied to the event: the scorer, a blocker, the rebounder or the
    ''' free-throw shooter. The toast holds position, jersey, name, team logo and a stat line.
    ''' Scoring, rebound and free-throw popups read the player at Possession and PlayerWithBall, so
    ''' those must already point at that player when this is called.
    ''' </summary>
    Private Sub ShowPopup(ByVal sType As String)
        Dim sColorVar As String
        Dim sLogo As String
        Dim sPos As String
        Dim sJersey As String
        Dim sFirst As String
        Dim sLast As String
        Dim sExtra As String

        Dim iRand As Integer

        ' No popup appears during fast-forward.
        If FastForward = False Then
            If sType = "2 Points" Then
                ' The team's PrimeColor is stored as an OLE colour value and is converted here to
                ' an HTML hex string.
                sColorVar = ColorTranslator.ToHtml(ColorTranslator.FromOle(CInt(mTeam.ElementAt(mWorking.Possession).PrimeColor)))
                sLogo = "disk://graphics/logos/" & mTeam.ElementAt(mWorking.Possession).LogoPath
                sPos = ConvertPosition(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position)
                sJersey = mInGame(mWorking.Possession, mWorking.PlayerWithBall).JerseyNumber
                sFirst = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName)
                sLast = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName)
                ' The stat line joins its parts with &nbsp; runs because the page renders it as
                ' HTML. For example, 12 points on 5 of 9 shooting gives "12
                ' Points&nbsp;&nbsp;&nbsp;&nbsp;5/9 FG".
                sExtra = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points & " Points&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM & "/" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA & " FG"
                ' One extra stat is added at random from six choices, so repeated popups for the
                ' same player can show different details.
                iRand = RandomRange(1, 6)
                If iRand = 1 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists & " Assists"
                ElseIf iRand = 2 Then
                    ' In VB, + binds tighter than &, so the two rebound counts are added before
                    ' concatenation. For example, DRebs 3 and ORebs 4 give "7 Rebounds", not "34".
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs & " Rebounds"
                ElseIf iRand = 3 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " Fouls"
                ElseIf iRand = 4 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers & " Turnovers"
                ElseIf iRand = 5 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Steals & " Steals"
                ElseIf iRand = 6 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Blocks & " Blocks"
                End If

            ElseIf sType = "3 Points" Then
                sColorVar = ColorTranslator.ToHtml(ColorTranslator.FromOle(CInt(mTeam.ElementAt(mWorking.Possession).PrimeColor)))
                sLogo = "disk://graphics/logos/" & mTeam.ElementAt(mWorking.Possession).LogoPath
                sPos = ConvertPosition(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position)
                sJersey = mInGame(mWorking.Possession, mWorking.PlayerWithBall).JerseyNumber
                sFirst = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName)
                sLast = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName)
                ' A three-point popup uses the same layout as a two-point one, with FGM3/FGA3 in
                ' place of the overall field-goal counts.
                sExtra = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points & " Points&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM3 & "/" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 & " 3P"
                iRand = RandomRange(1, 6)
                If iRand = 1 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists & " Assists"
                ElseIf iRand = 2 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs & " Rebounds"
                ElseIf iRand = 3 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " Fouls"
                ElseIf iRand = 4 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers & " Turnovers"
                ElseIf iRand = 5 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Steals & " Steals"
                ElseIf iRand = 6 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Blocks & " Blocks"
                End If

            ElseIf sType = "Block" Then
                ' Block popups use the defending side, mWorking.Defenders, and the slot in
                ' intDefender. "Block2" is the same popup built from intDefender2.
                sColorVar = ColorTranslator.ToHtml(ColorTranslator.FromOle(CInt(mTeam.ElementAt(mWorking.Defenders).PrimeColor)))
                sLogo = "disk://graphics/logos/" & mTeam.ElementAt(mWorking.Defenders).LogoPath
                sPos = ConvertPosition(mInGame(mWorking.Defenders, intDefender).Position)
                sJersey = mInGame(mWorking.Defenders, intDefender).JerseyNumber
                sFirst = UCase(mInGame(mWorking.Defenders, intDefender).FirstName)
                sLast = UCase(mInGame(mWorking.Defenders, intDefender).LastName)
                sExtra = mInGameStats(mWorking.Defenders, intDefender).Points & " Points&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Defenders, intDefender).Blocks & " Blocks"

            ElseIf sType = "Block2" Then
                sColorVar = ColorTranslator.ToHtml(ColorTranslator.FromOle(CInt(mTeam.ElementAt(mWorking.Defenders).PrimeColor)))
                sLogo = "disk://graphics/logos/" & mTeam.ElementAt(mWorking.Defenders).LogoPath
                sPos = ConvertPosition(mInGame(mWorking.Defenders, intDefender2).Position)
                sJersey = mInGame(mWorking.Defenders, intDefender2).JerseyNumber
                sFirst = UCase(mInGame(mWorking.Defenders, intDefender2).FirstName)
                sLast = UCase(mInGame(mWorking.Defenders, intDefender2).LastName)
                sExtra = mInGameStats(mWorking.Defenders, intDefender2).Points & " Points&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Defenders, intDefender2).Blocks & " Blocks"

            ElseIf sType = "DReb" Or sType = "OReb" Then
                ' A rebound popup reads the side in possession and the ball handler, so the
                ' rebounder must already be recorded there before the call.
                sColorVar = ColorTranslator.ToHtml(ColorTranslator.FromOle(CInt(mTeam.ElementAt(mWorking.Possession).PrimeColor)))
                sLogo = "disk://graphics/logos/" & mTeam.ElementAt(mWorking.Possession).LogoPath
                sPos = ConvertPosition(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position)
                sJersey = mInGame(mWorking.Possession, mWorking.PlayerWithBall).JerseyNumber
                sFirst = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName)
                sLast = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName)
                sExtra = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points & " Points"
                ' A defensive rebound shows total rebounds, while an offensive rebound shows only
                ' the offensive count.
                If sType = "DReb" Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs & " Rebounds"
                ElseIf sType = "OReb" Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs & " Off Rebounds"
                End If


            ElseIf sType = "FT" Then
                sColorVar = ColorTranslator.ToHtml(ColorTranslator.FromOle(CInt(mTeam.ElementAt(mWorking.Possession).PrimeColor)))
                sLogo = "disk://graphics/logos/" & mTeam.ElementAt(mWorking.Possession).LogoPath
                sPos = ConvertPosition(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position)
                sJersey = mInGame(mWorking.Possession, mWorking.PlayerWithBall).JerseyNumber
                sFirst = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName)
                sLast = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName)
                ' The free-throw line shows made over attempted, for example "4/6 FT", followed by
                ' one random extra stat.
                sExtra = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points & " Points&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTM & "/" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTA & " FT"
                iRand = RandomRange(1, 6)
                If iRand = 1 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists & " Assists"
                ElseIf iRand = 2 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs & " Rebounds"
                ElseIf iRand = 3 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " Fouls"
                ElseIf iRand = 4 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers & " Turnovers"
                ElseIf iRand = 5 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Steals & " Steals"
                ElseIf iRand = 6 Then
                    sExtra = sExtra & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Blocks & " Blocks"
                End If

            End If

            ' First and last names pass through JsText before they go inside the single-quoted
            ' JavaScript arguments of showInfoToast.
            g_webUI.executeJavaScript("showInfoToast('" & sPos & " - #" & sJersey & "  " & JsText(sFirst) & " " & JsText(sLast) & "', '" & sExtra & "', '" & sLogo & "')")
        End If
    End Sub


    '----------------------------------
    '----------------------------------
    'Button driven functions
    '----------------------------------

    Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object)
        ' Callback that gives the page its control flags and current settings as a dictionary. The
        ' key names are what the page reads.
        Dim dictionaryOfItems As New Dictionary(Of String, Object)

        ' The control values reported here come from HomeControlTemp and AwayControlTemp, not from
        ' the HomeControl and VisitorControl flags that DeadballItems uses.
        dictionaryOfItems.Add("homecontrol", HomeControlTemp)
        dictionaryOfItems.Add("visitorcontrol", AwayControlTemp)

        Dim settingsDb As String
        ' The settings come from a SQLite file kept in the app's data folder.
        settingsDb = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"

        Dim settingAdapter As New SQLiteCommand
        settingAdapter.CommandText = "Select * From Settings"
        settingAdapter.Connection = New SQLiteConnection(settingsDb)
        settingAdapter.Connection.Open()
        ' Columns are read by position: 2 is AutoSub, 3 PauseAtStops, 4 ShowHalf, 5 GameSimSpeed
        ' and 6 GameSounds. If the table has several rows, the last row read wins. If it has none,
        ' the class keeps its earlier values.
        Dim sQLDataSet As SQLiteDataReader = settingAdapter.ExecuteReader()

        'Settings
        If sQLDataSet.HasRows Then
            While sQLDataSet.Read()
                If sQLDataSet.Item(2) = True Then AutoSub = True Else AutoSub = False
                If sQLDataSet.Item(3) = True Then PauseAtStops = True Else PauseAtStops = False
                If sQLDataSet.Item(4) = True Then ShowHalf = True Else ShowHalf = False
                GameSimSpeed = sQLDataSet.Item(5)
                If sQLDataSet.Item(6) = True Then GameSounds = True Else GameSounds = False
            End While
        End If

        ' The reader is closed before the connection, and then the command is disposed.
        sQLDataSet.Close()
        settingAdapter.Connection.Close()
        settingAdapter.Dispose()

        ' These entries are added after the read, so they report the database values, or the
        ' unchanged earlier values when no row was found.
        dictionaryOfItems.Add("autosub", AutoSub)
        dictionaryOfItems.Add("pauseatstops", PauseAtStops)
        dictionaryOfItems.Add("showhalf", ShowHalf)
        dictionaryOfItems.Add("gamesounds", GameSounds)
        dictionaryOfItems.Add("gamespeed", GameSimSpeed)

        ' The function has no As clause, so it returns Object, and the page gets the dictionary
        ' directly.
        returnItems = dictionaryOfItems

    End Function


    ''' <summary>
    ''' Builds the home team's box score as table header and body HTML and returns it as a string.
    ''' Only players currently on the court get a row.
    ''' </summary>
    Function loadShowHomeStats(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim stringToReturn As New StringBuilder
        Dim iRow As Integer, iCol As Integer

        stringToReturn.Append("<thead><tr><th>#</th><th>Player</th><th>FLS</th><th>PTS</th><th>AST</th><th>REB</th><th>STL</th><th>BLK</th><th>FG</th></tr></thead>")
        stringToReturn.Append("<tbody>")

        ' Each of the 12 roster slots for side 0 is compared by PlayerID with the five on-court
        ' slots. Rows follow roster order, but each row's stats come from mInGameStats at the
        ' matching on-court slot.
        For iRow = 1 To 12
            For iCol = 1 To 5
                If mPlayers(0, iRow).PlayerID = mInGame(0, iCol).PlayerID Then
                    ' The player cell shows the trimmed first initial and the last name, for
                    ' example "A. Smith". Rebounds are ORebs plus DRebs, added before
                    ' concatenation. Field goals appear as made-attempted, such as "4-10".
                    stringToReturn.Append("<tr><td>" & mPlayers(0, iRow).JerseyNumber & "</td><td>" & Trim(Mid(mPlayers(0, iRow).FirstName, 1, 1)) & ". " & mPlayers(0, iRow).LastName & "</td><td>" & mInGameStats(0, iCol).Fouls & "</td><td>" & mInGameStats(0, iCol).Points & "</td><td>" & mInGameStats(0, iCol).Assists & "</td><td>" & mInGameStats(0, iCol).ORebs + mInGameStats(0, iCol).DRebs & "</td><td>" & mInGameStats(0, iCol).Steals & "</td><td>" & mInGameStats(0, iCol).Blocks & "</td><td>" & mInGameStats(0, iCol).FGM & "-" & mInGameStats(0, iCol).FGA & "</td></tr>")
                End If
            Next
        Next

        stringToReturn.Append("</tbody>")
        loadShowHomeStats = stringToReturn.ToString

    End Function

    ''' <summary>
    ''' Builds the same box-score HTML as loadShowHomeStats, but for the away team, side 1.
    ''' </summary>
    Function loadShowAwayStats(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim stringToReturn As New StringBuilder
        Dim iRow As Integer, iCol As Integer

        stringToReturn.Append("<thead><tr><th>#</th><th>Player</th><th>FLS</th><th>PTS</th><th>AST</th><th>REB</th><th>STL</th><th>BLK</th><th>FG</th></tr></thead>")
        stringToReturn.Append("<tbody>")

        ' Roster slot 1 to 12 is matched against on-court slot 1 to 5 by PlayerID, so players on
        ' the bench are left out of the table.
        For iRow = 1 To 12
            For iCol = 1 To 5
                If mPlayers(1, iRow).PlayerID = mInGame(1, iCol).PlayerID Then
                    stringToReturn.Append("<tr><td>" & mPlayers(1, iRow).JerseyNumber & "</td><td>" & Trim(Mid(mPlayers(1, iRow).FirstName, 1, 1)) & ". " & mPlayers(1, iRow).LastName & "</td><td>" & mInGameStats(1, iCol).Fouls & "</td><td>" & mInGameStats(1, iCol).Points & "</td><td>" & mInGameStats(1, iCol).Assists & "</td><td>" & mInGameStats(1, iCol).ORebs + mInGameStats(1, iCol).DRebs & "</td><td>" & mInGameStats(1, iCol).Steals & "</td><td>" & mInGameStats(1, iCol).Blocks & "</td><td>" & mInGameStats(1, iCol).FGM & "-" & mInGameStats(1, iCol).FGA & "</td></tr>")
                End If
            Next
        Next

        stringToReturn.Append("</tbody>")
        loadShowAwayStats = stringToReturn.ToString

    End Function


End Class
