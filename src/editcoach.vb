' Backs the page where coaches and other non-player staff are picked, generated, previewed and
' edited. OnLoadEnd fills the window header and two dropdowns. The page then calls the public load
' functions with a JavaScript data object and gets back either Nothing or a dictionary of field
' values. Three fields carry state between those calls: loadEditCoach or loadNewCoach sets iNPID,
' and the photo and gender choices are kept as the user changes them. loadSaveCoach writes all of
' it into the record at iNPID, so one of the two load calls must have run first on the same
' instance.
Option Strict Off
Option Explicit On

Imports ElectricUI

Public Class editcoach
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Position in ModGlobals.NonPlayerList of the record being edited; set by loadEditCoach from
    ''' the page or by loadNewCoach, and read by loadSaveCoach.
    ''' </summary>
    Private iNPID As Integer
    ''' <summary>
    ''' Photo value written on save: the record's stored photo after loadEditCoach, or the bare file
    ''' name picked in loadChangePhoto.
    ''' </summary>
    Private sPhotoChosen As String
    ''' <summary>
    ''' Gender written on save, 0 or 1 as set by loadMale, loadFemale or loadEditCoach; loadNewCoach
    ''' resets it to 0.
    ''' </summary>
    Private iGenderUsing As Integer

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        ' Records in the shared globals which form is active.
        ModGlobals.sActiveForm = "Edit Coach"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
        'Whenever the WebUI framework clears the JavaScript context of this Web page (i.e. on navigation) this function will be called.
        'This function could be used when you wish to register or re-register COM Class instances using "RegisterComClassInstance" on a particular WebUI control.
        'For improved efficiency large JavaScript libraries can be injected here if they are not very likely to change.
    End Sub

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        'Setup form Window button text
        Dim sLeagueName, sToday As String

        sLeagueName = ModGlobals.League.GetLeagueName(ModGlobals.League.LeagueLoaded)
        If ModGlobals.fileExists(ModGlobals.League.GetLogoPath & ModGlobals.League.GetLeagueLogoPath(ModGlobals.League.LeagueLoaded)) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=" & "disk://graphics/logos/" & ModGlobals.League.GetLeagueLogoPath(ModGlobals.League.LeagueLoaded) & "> " & sLeagueName)
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If

        sToday = ModGlobals.GetToday
        webui.setRightWindowRegion(sToday)

        ' Male styles are listed first; loadFemale swaps in the female range when the page
        ' switches gender.
        webui.html("#ddselectnp", getNonPlayers, False)
        webui.html("#ddselectstyle", getStylesMale, False)
    End Sub
    Public Overrides Sub CloseDown(webui As WebUI)
        'Here we can do any shutdown tasks we wish.

    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
        'You can use this function to ask the user if they are sure they wish to quit this page. (catch window close or navigate away events)
        'If you are ready to handle closing down your UI now you can do so here, specifying cancel = false.
    End Sub

    ''' <summary>
    ''' Supplies the page background through ICustomPageBackground.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Builds the coach dropdown items as HTML div elements, one per non-player, labelled "Last,
    ''' First" plus the team abbreviation in parentheses when TeamID is above 0, and sorted by that
    ''' label. Each item's data-value is the NonPlayerID, which loadEditCoach then uses directly as
    ''' an index into NonPlayerList, so IDs must match list positions.
    ''' </summary>
    Private Function getNonPlayers()
        Dim sList As New System.Text.StringBuilder
        Dim i, j, z, iSort, iTemp As Integer
        Dim sTemp As String
        ' Arrays are used from index 1 to Count, so Count + 1 slots are declared and slot 0 stays
        ' empty.
        Dim temp(ModGlobals.NonPlayerList.Count) As String
        Dim tempid(ModGlobals.NonPlayerList.Count) As Integer
        Dim cNonPlayer As clsNonPlayer

        iSort = 0
        For i = 1 To ModGlobals.NonPlayerList.Count
            cNonPlayer = ModGlobals.NonPlayerList.Item(i)
            iSort = iSort + 1
            sTemp = cNonPlayer.GetLastName() & ", " & cNonPlayer.GetFirstName()
            If cNonPlayer.TeamID > 0 Then
                sTemp = sTemp & " (" & ModGlobals.TeamList.Item(cNonPlayer.TeamID).GetTeamAbbrev() & ")"
            End If
            temp(iSort) = sTemp
            tempid(iSort) = cNonPlayer.NonPlayerID
            cNonPlayer = Nothing
        Next i

        ' Bubble sort on the labels, swapping the id array in step so each id stays with its
        ' label; for example 'Smith, Al' ahead of 'Adams, Bo' is swapped on the first pass. With n
        ' items it always makes n passes of n - 1 comparisons.
        For i = 1 To iSort
            For j = 1 To iSort - 1
                If temp(j) > temp(j + 1) Then
                    sTemp = temp(j)
                    temp(j) = temp(j + 1)
                    temp(j + 1) = sTemp
                    iTemp = tempid(j)
                    tempid(j) = tempid(j + 1)
                    tempid(j + 1) = iTemp
                End If
            Next j
        Next i

        For z = 1 To iSort
            sList.Append("<div class='item' data-value='" & tempid(z) & "'>" & temp(z) & "</div>")
        Next z

        Return sList.ToString()
    End Function

    ''' <summary>
    ''' Male clothing style options carry the values 1 through ClothesEnd_M, which are also the file
    ''' names under clothes/.
    ''' </summary>
    Private Function getStylesMale()
        Dim i As Integer
        Dim sList As New System.Text.StringBuilder

        For i = 1 To ClothesEnd_M
            sList.Append("<div class='item' data-value='" & i & "'>" & i & "</div>")
        Next i

        Return sList.ToString()
    End Function

    ''' <summary>
    ''' Female styles use their own number range starting at 1000, matching the 1000.png default
    ''' used elsewhere; with ClothesEnd_F = 3 the values are 1000, 1001 and 1002.
    ''' </summary>
    Private Function getStylesFemale()
        Dim i As Integer
        Dim sList As New System.Text.StringBuilder

        For i = 1 To ClothesEnd_F
            ' Addition binds tighter than &, so 999 + i is computed as a number before being
            ' joined into the text.
            sList.Append("<div Class='item' data-value='" & 999 + i & "'>" & 999 + i & "</div>")
        Next i

        Return sList.ToString()
    End Function

    ''' <summary>
    ''' Switches the page to male: records gender 0, shows the male placeholder portrait and style
    ''' 1, and rebuilds the style list. It does not touch sPhotoChosen, so a previously picked photo
    ''' is still what gets saved.
    ''' </summary>
    Public Function loadMale(webui As WebUI, jsonObj As Object)
        iGenderUsing = 0
        webui.html("#imgeditpic", "<img src='disk://graphics/nonplayers/default.png' style='max-width:185px; max-height:135px;'>", False)
        webui.html("#imgeditclothes", "<img src='disk://graphics/nonplayers/clothes/1.png' style='max-width:185px; max-height:135px;'>", False)
        webui.html("#ddselectstyle", getStylesMale, False)
        Return Nothing
    End Function
    ''' <summary>
    ''' Female counterpart of loadMale, using gender 1 and style 1000.
    ''' </summary>
    Public Function loadFemale(webui As WebUI, jsonObj As Object)
        iGenderUsing = 1
        webui.html("#imgeditpic", "<img src='disk://graphics/nonplayers/defaultF.png' style='max-width:185px; max-height:135px;'>", False)
        webui.html("#imgeditclothes", "<img src='disk://graphics/nonplayers/clothes/1000.png' style='max-width:185px; max-height:135px;'>", False)
        webui.html("#ddselectstyle", getStylesFemale, False)
        Return Nothing
    End Function
    ''' <summary>
    ''' Previews the clothing style whose number arrives in i1, using that number as the file name;
    ''' CInt raises if the value is not numeric.
    ''' </summary>
    Public Function loadClothes(webui As WebUI, jsonObj As Object)
        Dim s As String

        s = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1")) & ".png"
        webui.html("#imgeditclothes", "<img src='disk://graphics/nonplayers/clothes/" & s & "' style='max-width:185px; max-height:135px;'>", False)
        Return Nothing
    End Function
    ''' <summary>
    ''' Shows a file picker over the faces folder and, unless cancelled, keeps the picked file name
    ''' for saving and previews it from the fac/ folder. OpenFileDialog is a Windows Forms control,
    ''' so it is opened through runOnUIThread rather than on the calling thread.
    ''' </summary>
    Public Function loadChangePhoto(webui As WebUI, jsonObj As Object)
        Dim sChosenFile As String = ""

        webui.runOnUIThread(Sub()
                                Dim ofd As New OpenFileDialog
                                ofd.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\graphics\nonplayers\fac\"
                                ofd.Title = "Available Photos"
                                ofd.Filter = "DDS:PB 2022 Photo Files|*.png; *.jpg; *.gif"
                                ' Cancel leaves sPhotoChosen and the preview as they were.
                                If ofd.ShowDialog() <> DialogResult.Cancel Then
                                    sChosenFile = ofd.SafeFileName
                                    sPhotoChosen = sChosenFile
                                    webui.html("#imgeditpic", "<img src='disk://graphics/nonplayers/fac/" & sChosenFile & "' style='max-width:185px; max-height:135px;'>", False)
                                End If
                            End Sub)

        Return Nothing
    End Function
    ''' <summary>
    ''' Loads the record whose list position arrives in i1, remembers it for saving, places the
    ''' portrait and clothing images, and returns the form values as a dictionary keyed by the names
    ''' the page reads.
    ''' </summary>
    Public Function loadEditCoach(webui As WebUI, jsonObj As Object)
        Dim result As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim sPhoto, sClothes As String
        Dim cnonplayer As clsNonPlayer

        iNPID = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1"))

        cnonplayer = ModGlobals.NonPlayerList.Item(iNPID)
        ' sPhotoChosen takes the stored value even when the file is missing and a default is
        ' shown, so saving without picking a photo keeps the stored name.
        sPhotoChosen = cnonplayer.GetNonPlayerPhoto()

        If ModGlobals.fileExists(ModGlobals.League.GetNonPlayerPhotoPath() & cnonplayer.GetNonPlayerPhoto()) Then
            sPhoto = "disk://graphics/nonplayers/" & cnonplayer.GetNonPlayerPhoto()
            ' Photos under fac/ are drawn with a separate clothing layer; any other photo gets an
            ' empty clothing image and cstyle 0.
            If cnonplayer.GetNonPlayerPhoto().Substring(0, 4) = "fac/" Then
                ' A stored style of 0 or less falls back to the first style of the coach's gender,
                ' 1 for gender 0 and 1000 otherwise, and that default is also returned as cstyle
                ' so the dropdown matches the picture.
                If cnonplayer.CoachStyle > 0 Then
                    sClothes = "disk://graphics/nonplayers/clothes/" & cnonplayer.CoachStyle & ".png"
                    result.Add("cstyle", cnonplayer.CoachStyle)
                Else
                    If cnonplayer.Gender = 0 Then
                        sClothes = "disk://graphics/nonplayers/clothes/1.png"
                    Else
                        sClothes = "disk://graphics/nonplayers/clothes/1000.png"
                    End If
                    result.Add("cstyle", If(cnonplayer.Gender = 0, 1, 1000))
                End If
            Else
                sClothes = ""
                result.Add("cstyle", 0)
            End If
        Else
            sPhoto = "disk://graphics/nonplayers/default.png"
            sClothes = ""
            result.Add("cstyle", 0)
        End If

        iGenderUsing = cnonplayer.Gender

        result.Add("first", cnonplayer.GetFirstName)
        result.Add("last", cnonplayer.GetLastName)
        result.Add("age", cnonplayer.Age)
        result.Add("country", cnonplayer.Country)
        result.Add("coach", cnonplayer.IsCoach)
        result.Add("gm", cnonplayer.IsGM)
        result.Add("clevel", cnonplayer.CoachLevel)

        ' Personality and greed followed by the eight philosophy values; loadSaveCoach reads them
        ' back in this order from i4 to i13.
        result.Add("pers", cnonplayer.Personality)
        result.Add("greed", cnonplayer.Greed)
        result.Add("phil1", cnonplayer.PlayerPref)
        result.Add("phil2", cnonplayer.Rotation)
        result.Add("phil3", cnonplayer.OffPace)
        result.Add("phil4", cnonplayer.CrashOffReb)
        result.Add("phil5", cnonplayer.DefIntesity)
        result.Add("phil6", cnonplayer.CrashDefReb)
        result.Add("phil7", cnonplayer.FullCtD)
        result.Add("phil8", cnonplayer.ZoneD)

        ' The rating getters take a set index; set 1 goes out under the plain keys and set 2 under
        ' the same keys ending in p.
        result.Add("evaloff", cnonplayer.GetEvalOff(1))
        result.Add("evaldef", cnonplayer.GetEvalDef(1))
        result.Add("evalpot", cnonplayer.GetEvalPot(1))
        result.Add("strategy", cnonplayer.GetStrategy(1))
        result.Add("devplayers", cnonplayer.GetDevPlayer(1))

        result.Add("evaloffp", cnonplayer.GetEvalOff(2))
        result.Add("evaldefp", cnonplayer.GetEvalDef(2))
        result.Add("evalpotp", cnonplayer.GetEvalPot(2))
        result.Add("strategyp", cnonplayer.GetStrategy(2))
        result.Add("devplayersp", cnonplayer.GetDevPlayer(2))

        webui.html("#imgeditpic", "<img src='" & sPhoto & "' style='max-width:185px; max-height:135px;'>", False)
        webui.html("#imgeditclothes", "<img src='" & sClothes & "' style='max-width:185px; max-height:135px;'>", False)

        cnonplayer = Nothing

        Return result
    End Function
    ''' <summary>
    ''' Creates a randomly generated male coach, appends it to NonPlayerList, refreshes the dropdown
    ''' and returns its position as npid so the page can load it. The level picks a rating budget,
    ''' each of the five ratings starts at 20, and the rest of the budget is spread first by a bonus
    ''' roll and then by percentage shares.
    ''' </summary>
    Public Function loadNewCoach(webui As WebUI, jsonObj As Object)
        Dim result As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim cnonplayer As New clsNonPlayer
        Dim strat(5) As Integer
        Dim lev, r, iTotal, iPer As Integer

        ' The new record sits at Count + 1 after the Add below, and the same value becomes its
        ' NonPlayerID, keeping IDs aligned with list positions.
        iNPID = ModGlobals.NonPlayerList.Count + 1

        iGenderUsing = 0

        lev = ModGlobals.RandomRange(1, 4)

        ' Higher budgets go to lower level numbers; level 1 draws 325 to 400 points, and the last
        ' branch covers every other value of lev.
        If lev = 1 Then
            iTotal = ModGlobals.RandomRange(325, 400)
        ElseIf lev = 2 Then
            iTotal = ModGlobals.RandomRange(275, 335)
        ElseIf lev = 3 Then
            iTotal = ModGlobals.RandomRange(225, 285)
        Else
            iTotal = ModGlobals.RandomRange(175, 225)
        End If

        cnonplayer = New clsNonPlayer
        With cnonplayer
            .Age = ModGlobals.RandomRange(35, 65)
            .Attitude = 100
            .CoachLevel = lev
            .ContractYears = 0
            .Country = 1
            .CrashDefReb = ModGlobals.RandomRange(2, 9)
            .CrashOffReb = ModGlobals.RandomRange(2, 9)
            .DefIntesity = ModGlobals.RandomRange(1, 10)
            .Destiny = ModGlobals.ChooseDestiny
            .FireRating = 0
            .FullCtD = ModGlobals.RandomRange(1, 5)
            .GMPlayoffs = 0
            .GMTitles = 0
            .GMWinSeasons = 0
            .Greed = ModGlobals.RandomRange(2, 9)
            .Gender = 0
            .IsCoach = True
            .IsGM = False
            .IsHuman = False
            .NonPlayerID = iNPID
            .OffPace = ModGlobals.RandomRange(2, 9)
            ' Destiny groups narrow the personality range; a destiny outside the listed groups
            ' gets the top range 8 to 10.
            If .Destiny = 10 Or .Destiny = 15 Then
                .Personality = ModGlobals.RandomRange(1, 2)
            ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Then
                .Personality = ModGlobals.RandomRange(2, 4)
            ElseIf .Destiny = 2 Or .Destiny = 6 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Then
                .Personality = ModGlobals.RandomRange(4, 7)
            ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Then
                .Personality = ModGlobals.RandomRange(6, 8)
            Else
                .Personality = ModGlobals.RandomRange(8, 10)
            End If
            .PlayerPref = ModGlobals.RandomRange(2, 9)
            .Rotation = ModGlobals.RandomRange(2, 9)
            .TeamID = 0
            ' UniqueNPID is one past League.TotalOIDs, and TotalOIDs is incremented after the Add
            ' so the next record gets the next number.
            .UniqueNPID = ModGlobals.League.TotalOIDs + 1
            .ZoneD = ModGlobals.RandomRange(2, 9)
            .SetFirstName(ModGlobals.GetFirstName(True, "US", .Gender))
            .SetLastName(ModGlobals.GetLastName(True, "US"))
            .SetEvalDef(20, 1)
            .SetDevPlayer(20, 1)
            .SetEvalOff(20, 1)
            .SetStrategy(20, 1)
            .SetEvalPot(20, 1)

            ' The five starting values of 20 use up 100 of the budget.
            iTotal = iTotal - 100

            ' Bonus roll out of 100. A roll of 5 or less spreads the whole remainder at 20 percent
            ' per rating. Each following band of 5 gives one rating, in the order defense,
            ' development, offense, strategy, potential, up to 40 points. Any higher roll gives 10
            ' to every rating, or 10 percent each and keeps half when under 50 is left. Example: a
            ' budget of 300 leaves 200, and r = 12 gives DevPlayer 60 and leaves 160.
            r = ModGlobals.RandomRange(1, 100)
            If r <= 5 Then
                .SetEvalDef(.GetEvalDef(1) + Int(iTotal * 0.2), 1)
                .SetDevPlayer(.GetDevPlayer(1) + Int(iTotal * 0.2), 1)
                .SetEvalOff(.GetEvalOff(1) + Int(iTotal * 0.2), 1)
                .SetStrategy(.GetStrategy(1) + Int(iTotal * 0.2), 1)
                .SetEvalPot(.GetEvalPot(1) + Int(iTotal * 0.2), 1)
                iTotal = 0
            ElseIf r <= 10 Then
                If iTotal >= 40 Then
                    .SetEvalDef(.GetEvalDef(1) + 40, 1)
                    iTotal = iTotal - 40
                Else
                    .SetEvalDef(.GetEvalDef(1) + iTotal, 1)
                    iTotal = 0
                End If
            ElseIf r <= 15 Then
                If iTotal >= 40 Then
                    .SetDevPlayer(.GetDevPlayer(1) + 40, 1)
                    iTotal = iTotal - 40
                Else
                    .SetDevPlayer(.GetDevPlayer(1) + iTotal, 1)
                    iTotal = 0
                End If
            ElseIf r <= 20 Then
                If iTotal >= 40 Then
                    .SetEvalOff(.GetEvalOff(1) + 40, 1)
                    iTotal = iTotal - 40
                Else
                    .SetEvalOff(.GetEvalOff(1) + iTotal, 1)
                    iTotal = 0
                End If
            ElseIf r <= 25 Then
                If iTotal >= 40 Then
                    .SetStrategy(.GetStrategy(1) + 40, 1)
                    iTotal = iTotal - 40
                Else
                    .SetStrategy(.GetStrategy(1) + iTotal, 1)
                    iTotal = 0
                End If
            ElseIf r <= 30 Then
                If iTotal >= 40 Then
                    .SetEvalPot(.GetEvalPot(1) + 40, 1)
                    iTotal = iTotal - 40
                Else
                    .SetEvalPot(.GetEvalPot(1) + iTotal, 1)
                    iTotal = 0
                End If
            Else
                If iTotal >= 50 Then
                    .SetEvalDef(.GetEvalDef(1) + 10, 1)
                    .SetDevPlayer(.GetDevPlayer(1) + 10, 1)
                    .SetEvalOff(.GetEvalOff(1) + 10, 1)
                    .SetStrategy(.GetStrategy(1) + 10, 1)
                    .SetEvalPot(.GetEvalPot(1) + 10, 1)
                    iTotal = iTotal - 50
                Else
                    .SetEvalDef(.GetEvalDef(1) + Int(iTotal * 0.1), 1)
                    .SetDevPlayer(.GetDevPlayer(1) + Int(iTotal * 0.1), 1)
                    .SetEvalOff(.GetEvalOff(1) + Int(iTotal * 0.1), 1)
                    .SetStrategy(.GetStrategy(1) + Int(iTotal * 0.1), 1)
                    .SetEvalPot(.GetEvalPot(1) + Int(iTotal * 0.1), 1)
                    iTotal = Int(iTotal * 0.5)
                End If
            End If

            ' Splits what is left as percentage shares in strat: strategy first at 15 to 45, then
            ' offense and defense in a random order with room held back for later shares, then
            ' development, with potential taking what remains. In the first bonus case iTotal is
            ' already 0, so every share adds nothing.
            If iTotal >= 0 Then
                For r = 1 To 5
                    strat(r) = 0
                Next r

                iPer = ModGlobals.RandomRange(15, 45)
                ' A share that would push a rating past 95 is cut to the percent that lands at or
                ' just under 95, and the same rule applies to every share below. Example with 160
                ' left: EvalDef 60 and a 30 percent draw would give 108, so the share becomes
                ' Int(35 / 160 * 100) = 21, which adds Int(33.6) = 33 for a total of 93.
                If .GetStrategy(1) + Int((iPer / 100) * iTotal) <= 95 Then
                    strat(1) = iPer
                Else
                    strat(1) = Int(((95 - .GetStrategy(1)) / iTotal) * 100)
                End If

                iPer = ModGlobals.RandomRange(1, 100)
                If iPer <= 50 Then
                    ' Subtracting 20 leaves room for the other of offense and defense and for the
                    ' later shares; the second draw subtracts 10.
                    iPer = ModGlobals.RandomRange(1, 100 - strat(1) - 20)
                    If .GetEvalOff(1) + Int((iPer / 100) * iTotal) <= 95 Then
                        strat(2) = iPer
                    Else
                        strat(2) = Int(((95 - .GetEvalOff(1)) / iTotal) * 100)
                    End If
                    iPer = ModGlobals.RandomRange(1, 100 - strat(1) - strat(2) - 10)
                    If .GetEvalDef(1) + Int((iPer / 100) * iTotal) <= 95 Then
                        strat(3) = iPer
                    Else
                        strat(3) = Int(((95 - .GetEvalDef(1)) / iTotal) * 100)
                    End If
                Else
                    iPer = ModGlobals.RandomRange(1, 100 - strat(1) - 20)
                    If .GetEvalDef(1) + Int((iPer / 100) * iTotal) <= 95 Then
                        strat(3) = iPer
                    Else
                        strat(3) = Int(((95 - .GetEvalDef(1)) / iTotal) * 100)
                    End If
                    iPer = ModGlobals.RandomRange(1, 100 - strat(1) - strat(3) - 10)
                    If .GetEvalOff(1) + Int((iPer / 100) * iTotal) <= 95 Then
                        strat(2) = iPer
                    Else
                        strat(2) = Int(((95 - .GetEvalOff(1)) / iTotal) * 100)
                    End If
                End If
                iPer = ModGlobals.RandomRange(1, 100 - strat(1) - strat(2) - strat(3))
                If .GetDevPlayer(1) + Int((iPer / 100) * iTotal) <= 95 Then
                    strat(4) = iPer
                Else
                    strat(4) = Int(((95 - .GetDevPlayer(1)) / iTotal) * 100)
                End If
                iPer = 100 - strat(1) - strat(2) - strat(3) - strat(4)
                If .GetEvalPot(1) + Int((iPer / 100) * iTotal) <= 95 Then
                    strat(5) = iPer
                Else
                    strat(5) = Int(((95 - .GetEvalPot(1)) / iTotal) * 100)
                End If
                ' Points freed by the caps are handed back at 20 percent per share with
                ' truncation; a leftover of 7 adds Int(1.4) = 1 to each share and drops 2.
                iPer = 100 - strat(1) - strat(2) - strat(3) - strat(4) - strat(5)
                If iPer > 0 Then
                    strat(1) = strat(1) + Int(iPer * 0.2)
                    strat(2) = strat(2) + Int(iPer * 0.2)
                    strat(3) = strat(3) + Int(iPer * 0.2)
                    strat(4) = strat(4) + Int(iPer * 0.2)
                    strat(5) = strat(5) + Int(iPer * 0.2)
                End If

                .SetEvalDef(.GetEvalDef(1) + Int(iTotal * (strat(3) / 100)), 1)
                .SetDevPlayer(.GetDevPlayer(1) + Int(iTotal * (strat(4) / 100)), 1)
                .SetEvalOff(.GetEvalOff(1) + Int(iTotal * (strat(2) / 100)), 1)
                .SetStrategy(.GetStrategy(1) + Int(iTotal * (strat(1) / 100)), 1)
                .SetEvalPot(.GetEvalPot(1) + Int(iTotal * (strat(5) / 100)), 1)
                iTotal = 0
            End If

            If .GetEvalDef(1) > 100 Then
                .SetEvalDef(100, 1)
            End If
            If .GetDevPlayer(1) > 100 Then
                .SetDevPlayer(100, 1)
            End If
            If .GetEvalOff(1) > 100 Then
                .SetEvalOff(100, 1)
            End If
            If .GetStrategy(1) > 100 Then
                .SetStrategy(100, 1)
            End If
            If .GetEvalPot(1) > 100 Then
                .SetEvalPot(100, 1)
            End If

            ' Set 2 is set 1 raised by a random percent per rating: 0 to 10 at level 1, 5 to 15 at
            ' level 2 and 0 to 15 otherwise. Example: 80 with r = 12 gives Int(89.6) = 89, and the
            ' checks below clamp set 2 to 100.
            If lev = 1 Then
                r = ModGlobals.RandomRange(0, 10)
                .SetEvalDef(Int(.GetEvalDef(1) * (1 + r / 100)), 2)
                r = ModGlobals.RandomRange(0, 10)
                .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + r / 100)), 2)
                r = ModGlobals.RandomRange(0, 10)
                .SetEvalOff(Int(.GetEvalOff(1) * (1 + r / 100)), 2)
                r = ModGlobals.RandomRange(0, 10)
                .SetStrategy(Int(.GetStrategy(1) * (1 + r / 100)), 2)
                r = ModGlobals.RandomRange(0, 10)
                .SetEvalPot(Int(.GetEvalPot(1) * (1 + r / 100)), 2)
            ElseIf lev = 2 Then
                r = ModGlobals.RandomRange(5, 15)
                .SetEvalDef(Int(.GetEvalDef(1) * (1 + r / 100)), 2)
                r = ModGlobals.RandomRange(5, 15)
                .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + r / 100)), 2)
                r = ModGlobals.RandomRange(5, 15)
                .SetEvalOff(Int(.GetEvalOff(1) * (1 + r / 100)), 2)
                r = ModGlobals.RandomRange(5, 15)
                .SetStrategy(Int(.GetStrategy(1) * (1 + r / 100)), 2)
                r = ModGlobals.RandomRange(5, 15)
                .SetEvalPot(Int(.GetEvalPot(1) * (1 + r / 100)), 2)
            Else
                r = ModGlobals.RandomRange(0, 15)
                .SetEvalDef(Int(.GetEvalDef(1) * (1 + r / 100)), 2)
                r = ModGlobals.RandomRange(0, 15)
                .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + r / 100)), 2)
                r = ModGlobals.RandomRange(0, 15)
                .SetEvalOff(Int(.GetEvalOff(1) * (1 + r / 100)), 2)
                r = ModGlobals.RandomRange(0, 15)
                .SetStrategy(Int(.GetStrategy(1) * (1 + r / 100)), 2)
                r = ModGlobals.RandomRange(0, 15)
                .SetEvalPot(Int(.GetEvalPot(1) * (1 + r / 100)), 2)
            End If

            If .GetEvalDef(2) > 100 Then
                .SetEvalDef(100, 2)
            End If
            If .GetDevPlayer(2) > 100 Then
                .SetDevPlayer(100, 2)
            End If
            If .GetEvalOff(2) > 100 Then
                .SetEvalOff(100, 2)
            End If
            If .GetStrategy(2) > 100 Then
                .SetStrategy(100, 2)
            End If
            If .GetEvalPot(2) > 100 Then
                .SetEvalPot(100, 2)
            End If

            ' Zeroes the record's history, demand and contract arrays over their index ranges of 1
            ' to 3, 1 to 136 and 1 to 7.
            For r = 1 To 3
                .SetExperience(0, r)
                .SetLosses(0, r)
                .SetPlayoffs(0, r)
                .SetTitles(0, r)
                .SetWins(0, r)
            Next r

            For r = 1 To 136
                .SetChancesLeft(0, r)
                .SetCurrentDemand(0, r)
                .SetMinimumAccepting(0, r)
                .SetMinimumYears(0, r)
                .SetYearsDemand(0, r)
            Next r

            For r = 1 To 7
                .SetContractYear(0, r)
            Next r

            ' The random photo is a bare numbered file name without the fac/ prefix, and a male
            ' style is stored alongside it.
            r = ModGlobals.RandomRange(1, CoachEnd_M)
            .SetNonPlayerPhoto(r & ".png")

            r = ModGlobals.RandomRange(1, ClothesEnd_M)
            .CoachStyle = r

            .SetNPPassword("password")
        End With

        ModGlobals.NonPlayerList.Add(cnonplayer)
        ModGlobals.League.TotalOIDs = ModGlobals.League.TotalOIDs + 1

        ' Rebuilt after the Add so the new coach appears, sorted, in the dropdown.
        webui.html("#ddselectnp", getNonPlayers, False)

        result.Add("npid", iNPID)

        Return result
    End Function
    ''' <summary>
    ''' Copies the form values into the record at iNPID, together with the remembered photo and
    ''' gender, and returns npid. Keys: i0 country, i1 style, s1 and s2 names, i2 age, b1 and b2 the
    ''' GM and coach flags, i3 level, i4 to i13 personality, greed and philosophies, and i14 to i23
    ''' the two rating sets. CInt raises on non-numeric values, so the page must send numbers for
    ''' these keys.
    ''' </summary>
    Public Function loadSaveCoach(webui As WebUI, jsonObj As Object)
        Dim result As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim sFirst, sLast, sAge As String
        Dim iStyle, iCountry, iLevel As Integer
        Dim bManager, bCoachBefore As Boolean
        Dim iPhilosophy(10) As Integer
        Dim iEvaluations(10) As Integer
        Dim r As Integer

        iCountry = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i0"))
        ' A style that compares equal to Nothing, such as a missing key, leaves iStyle at 0, which
        ' loadEditCoach treats as the gender's default style.
        If Not ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1") = Nothing Then
            iStyle = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1"))
        End If
        sFirst = CStr(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "s1"))
        sLast = CStr(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "s2"))
        sAge = CStr(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i2"))

        bManager = CBool(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "b1"))
        bCoachBefore = CBool(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "b2"))
        iLevel = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i3"))

        For r = 1 To 10
            iPhilosophy(r) = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i" & (r + 3)))
        Next r

        For r = 1 To 10
            iEvaluations(r) = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i" & (r + 13)))
        Next r

        Dim r2 As clsNonPlayer = ModGlobals.NonPlayerList.Item(iNPID)
        r2.SetNonPlayerPhoto(sPhotoChosen)
        r2.CoachStyle = iStyle
        r2.SetFirstName(sFirst)
        r2.SetLastName(sLast)
        ' Age is only changed when the text is numeric; otherwise the stored age is kept.
        If IsNumeric(sAge) Then r2.Age = CInt(sAge)
        r2.Country = iCountry
        r2.IsGM = bManager
        r2.IsCoach = bCoachBefore
        r2.CoachLevel = iLevel
        r2.Personality = iPhilosophy(1)
        r2.Greed = iPhilosophy(2)
        ' Gender comes from iGenderUsing, not from the form data.
        r2.Gender = iGenderUsing
        r2.PlayerPref = iPhilosophy(3)
        r2.Rotation = iPhilosophy(4)
        r2.OffPace = iPhilosophy(5)
        r2.CrashOffReb = iPhilosophy(6)
        r2.DefIntesity = iPhilosophy(7)
        r2.CrashDefReb = iPhilosophy(8)
        r2.FullCtD = iPhilosophy(9)
        r2.ZoneD = iPhilosophy(10)
        ' Set 1 is written in the order offense, defense, potential, strategy, development, then
        ' set 2 in the same order, mirroring the keys loadEditCoach returns.
        r2.SetEvalOff(iEvaluations(1), 1)
        r2.SetEvalDef(iEvaluations(2), 1)
        r2.SetEvalPot(iEvaluations(3), 1)
        r2.SetStrategy(iEvaluations(4), 1)
        r2.SetDevPlayer(iEvaluations(5), 1)
        r2.SetEvalOff(iEvaluations(6), 2)
        r2.SetEvalDef(iEvaluations(7), 2)
        r2.SetEvalPot(iEvaluations(8), 2)
        r2.SetStrategy(iEvaluations(9), 2)
        r2.SetDevPlayer(iEvaluations(10), 2)

        result.Add("npid", iNPID)
        Return result
    End Function
End Class
