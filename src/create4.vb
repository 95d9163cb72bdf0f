' Builds the page where a human user sets up a new clsNonPlayer and adds it to NonPlayerList. The
' page first calls loadPageItems to fill the style and league dropdowns, then the other public
' handlers as the user picks gender, clothes, league, team and difficulty. Each handler reads its
' input from the JavaScript data object and writes HTML back through webui.html. UserImage,
' CoachStyle and iGenderUsing carry those picks between calls; OnLoadEnd, loadMale and loadFemale
' reset them to matching defaults, and loadClothes overwrites CoachStyle. loadSavePlayer then
' combines the form values with that state, appends the new record and calls FinalizeJob only when
' a team was chosen.
Partial Public Class create4
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Photo file name passed to SetNonPlayerPhoto on save; OnLoadEnd, loadMale and loadFemale each
    ''' set it to their default picture.
    ''' </summary>
    Private UserImage As String
    ''' <summary>
    ''' Selected clothes style number: 1 to ClothesEnd_M for male styles, and from 1000 upward for
    ''' female styles. It doubles as the clothes image file name, for example 1000 becomes 1000.png.
    ''' </summary>
    Private CoachStyle As Integer

    ''' <summary>
    ''' League number set by loadTeams and read by getTeams; only 1, 2 and 3 produce any team items.
    ''' </summary>
    Private LeagueChosen As Integer
    ''' <summary>
    ''' Set on save to NonPlayerList.Count + 1, the same value given to the new record's
    ''' NonPlayerID.
    ''' </summary>
    Private intUser As Integer

    ''' <summary>
    ''' 0 after loadMale and 1 after loadFemale. As an Integer field it starts at 0, so the record
    ''' is saved with 0 if neither handler runs.
    ''' </summary>
    Private iGenderUsing As Integer

    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub

    ''' <summary>
    ''' Runs on every load, so the saved image and style start as the male defaults. These match the
    ''' male style list that loadPageItems puts in the dropdown.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)

        UserImage = "default.png"
        CoachStyle = 1

        webui.setCenterWindowRegion(" ")

    End Sub

    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)
    End Sub

    ' ##### ICustomPageBackground #####

    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/createbg.jpg"
    End Function

    'Create Page
    Public Function loadPageItems(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim hash As New Dictionary(Of String, Object)

        webui.html("#ddselectstyle", getStylesMale(), False)
        webui.html("#ddselectleague", getLeagues(), False)

        If CV_Mode = 2 Or CV_Mode = 3 Then
            hash.Add("MP", True)
        Else
            hash.Add("MP", False)
        End If

        If League.LocalMode = True Then
            hash.Add("Local", True)
        Else
            hash.Add("Local", False)
        End If
        Return hash
    End Function

    ''' <summary>
    ''' Emits one item per male style, with values 1 to ClothesEnd_M. If ClothesEnd_M is below 1 the
    ''' loop never runs and an empty string is returned.
    ''' </summary>
    Private Function getStylesMale()
        Dim o As New System.Text.StringBuilder
        Dim i As Integer

        For i = 1 To ClothesEnd_M
            o.Append("<div Class='item' data-value='" & i & "'>" & i & "</div>")
        Next i
        Return o.ToString()
    End Function

    ''' <summary>
    ''' Female style values are shifted by 999 so they cannot overlap male ones. With ClothesEnd_F =
    ''' 3 the items are 1000, 1001 and 1002, and the first matches the 1000 default set by
    ''' loadFemale.
    ''' </summary>
    Private Function getStylesFemale()
        Dim o As New System.Text.StringBuilder
        Dim i As Integer

        For i = 1 To ClothesEnd_F
            o.Append("<div Class='item' data-value='" & 999 + i & "'>" & 999 + i & "</div>")
        Next i
        Return o.ToString()
    End Function

    ''' <summary>
    ''' Leagues 1 and 2 are always listed; league 3 appears only when League.IgnoreForeign is False.
    ''' The data-value numbers are the same ones getTeams branches on.
    ''' </summary>
    Private Function getLeagues()
        Dim o As New System.Text.StringBuilder

        o.Append("<div Class='item' data-value='1'><image src='disk://graphics/logos/" & League.GetLeagueLogoPath(1) & "'> " & League.GetLeagueName(1) & "</div>")
        o.Append("<div Class='item' data-value='2'><image src='disk://graphics/logos/" & League.GetLeagueLogoPath(2) & "'> " & League.GetLeagueName(2) & "</div>")
        If League.IgnoreForeign = False Then
            o.Append("<div Class='item' data-value='3'><image src='disk://graphics/logos/" & League.GetLeagueLogoPath(3) & "'>" & League.GetLeagueName(3) & "</div>")
        End If

        Return o.ToString()
    End Function

    Public Function loadClothes(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        ' The picked style number becomes the image name. Style 1001 shows clothes/1001.png and is
        ' also the CoachStyle stored on save.
        CoachStyle = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1")
        ' clothes
        Dim strpic As String = CStr(CoachStyle & ".png")
        webui.html("#imgclothes", "<img src=disk://graphics/nonplayers/clothes/" & strpic & ">", False)
        Return Nothing
    End Function

    Public Function loadMale(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        ' Switching gender resets the picture, the style and the style list together, so a male
        ' record is never saved with a female style number, and the reverse holds in loadFemale.
        iGenderUsing = 0

        'player pic
        UserImage = "default.png"
        CoachStyle = 1

        webui.html("#imguser", "<img src=disk://graphics/nonplayers/default.png>", False)
        webui.html("#imgclothes", "<img src=disk://graphics/nonplayers/clothes/1.png>", False)
        webui.html("#ddselectstyle", getStylesMale(), False)

        Return Nothing

    End Function

    Public Function loadFemale(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)

        iGenderUsing = 1

        'player pic
        UserImage = "defaultF.png"
        CoachStyle = 1000

        webui.html("#imguser", "<img src=disk://graphics/nonplayers/defaultF.png>", False)
        webui.html("#imgclothes", "<img src=disk://graphics/nonplayers/clothes/1000.png>", False)
        webui.html("#ddselectstyle", getStylesFemale(), False)
        Return Nothing
    End Function

    Public Function loadChangePhoto(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim strPic As String = ""
        webui.runOnUIThread(Sub() 'note: You will need to carry the reference *OUTSIDE* the invokeUIThread sub. If this was DirectCast()'d to String the value would not change ever. 
                                ' The picked path is cut down to its file name only. When the
                                ' dialog returns Nothing, strPic keeps its empty starting value.
                                Dim path As String = RALROLIX.PFG.File.showFileDialog("")
                                If path IsNot Nothing Then
                                    strPic = IO.Path.GetFileName(path)
                                End If
                            End Sub)

        Return Nothing
    End Function

    Public Function loadTeams(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        ' The league must be stored before getTeams runs, because getTeams reads the field instead
        ' of taking an argument.
        LeagueChosen = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1")

        webui.html("#ddselectteam", getTeams(), False)
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the team dropdown for LeagueChosen: league 1 reads TeamList 1 to CV_NumTeams, league
    ''' 2 reads 33 to 64, and league 3 reads 65 to 136. Human-owned teams are skipped. Any other
    ''' league value returns an empty string.
    ''' </summary>
    Private Function getTeams()

        Dim o As New System.Text.StringBuilder
        ' Slot 0 is unused, so indexes 1 to 73 hold entries. League 3 fills at most 72 of them.
        Dim sortc(73) As String
        Dim sorti(73) As Integer
        Dim i As Integer
        Dim x As Integer
        Dim temp As String
        Dim temp2 As Integer
        Dim strCity As String

        If LeagueChosen = 1 Then
            Dim a As Integer = 0

            ' The counter a packs the kept teams into slots 1 to a with no gaps, so a is the
            ' number of listed teams.
            For i = 1 To CV_NumTeams
                If TeamList(i).HumanOwned = False Then
                    a = a + 1
                    sortc(a) = TeamList(i).GetCityName & " " & TeamList(i).GetTeamName
                    sorti(a) = TeamList(i).TeamID

                End If
            Next i

            'sort
            For i = 1 To a
                For x = 1 To a - 1
                    If sortc(x) > sortc(x + 1) Then
                        ' swap team names
                        temp = sortc(x)
                        sortc(x) = sortc(x + 1)
                        sortc(x + 1) = temp
                        ' swap teamids
                        temp2 = sorti(x)
                        sorti(x) = sorti(x + 1)
                        sorti(x + 1) = temp2
                    End If
                Next x
            Next i
            ' Value 0 stands for no team. loadTeamLogo shows an empty image for it, and
            ' loadSavePlayer then saves the record as neither coach nor GM.
            o.Append("<div Class='item' data-value='" & 0 & "'>-NO TEAM-</div>")
            For i = 1 To a
                strCity = sortc(i) & " "

                ' The logo is looked up through the sorted ID, not the loop index, because sorting
                ' has moved entries away from their TeamList positions.
                o.Append("<div Class='item' data-value='" & sorti(i) & "'><image src='disk://graphics/logos/" & TeamList(sorti(i)).GetLogoPath & "'> " & strCity & "</div>")

            Next i

        ElseIf LeagueChosen = 2 Then

            Dim a As Integer = 0

            For i = 1 To 32
                ' The offset of 32 maps i = 1 to TeamList(33) and i = 32 to TeamList(64).
                If TeamList(i + 32).HumanOwned = False Then
                    a += 1
                    sortc(a) = TeamList(i + 32).GetCityName & " " & TeamList(i + 32).GetTeamName
                    sorti(a) = TeamList(i + 32).TeamID
                End If
            Next i
            'sort
            For i = 1 To a
                For x = 1 To a - 1
                    If sortc(x) > sortc(x + 1) Then
                        ' swap team names
                        temp = sortc(x)
                        sortc(x) = sortc(x + 1)
                        sortc(x + 1) = temp
                        ' swap teamids
                        temp2 = sorti(x)
                        sorti(x) = sorti(x + 1)
                        sorti(x + 1) = temp2
                    End If
                Next x
            Next i
            o.Append("<div Class='item' data-value='" & 0 & "'>-NO TEAM-</div>")
            For i = 1 To a
                strCity = sortc(i) & " "
                o.Append("<div Class='item' data-value='" & sorti(i) & "'><image src='disk://graphics/logos/" & TeamList(sorti(i)).GetLogoPath & "'> " & strCity & "</div>")
            Next i

        ElseIf LeagueChosen = 3 Then
            Dim a As Integer = 0
            For i = 1 To 72

                ' The offset of 64 maps i = 1 to TeamList(65) and i = 72 to TeamList(136). The 136
                ' limit in the loops of loadSavePlayer reaches the same last index.
                If TeamList(i + 64).HumanOwned = False Then
                    a += 1
                    sortc(a) = TeamList(i + 64).GetCityName & " " & TeamList(i + 64).GetTeamName
                    sorti(a) = TeamList(i + 64).TeamID
                End If
            Next i
            'sort
            For i = 1 To a
                For x = 1 To a - 1
                    If sortc(x) > sortc(x + 1) Then
                        ' swap team names
                        temp = sortc(x)
                        sortc(x) = sortc(x + 1)
                        sortc(x + 1) = temp
                        ' swap teamids
                        temp2 = sorti(x)
                        sorti(x) = sorti(x + 1)
                        sorti(x + 1) = temp2
                    End If
                Next x
            Next i
            o.Append("<div Class='item' data-value='" & 0 & "'>-NO TEAM-</div>")
            For i = 1 To a
                strCity = sortc(i) & " "
                o.Append("<div Class='item' data-value='" & sorti(i) & "'><image src='disk://graphics/logos/" & TeamList(sorti(i)).GetLogoPath & "'> " & strCity & "</div>")
            Next i
        End If

        Return o.ToString

    End Function
    Public Function loadTeamLogo(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)

        Dim i As Integer

        ' The value is a team ID from the dropdown, so it indexes TeamList directly; 0 is the
        ' no-team entry.
        i = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1")

        If i = 0 Then
            webui.html("#imgselectedlogo", "<img src='' width='300px' height='300px'>", False)
        Else
            webui.html("#imgselectedlogo", "<img src='disk://graphics/logos/" & TeamList(i).GetLogoPath & "' width='300px' height='300px'>", False)
        End If
        Return Nothing
    End Function

    Public Function loadDifficulty(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)

        Dim o As New Dictionary(Of String, Object)
        Dim i As Integer
        ' Slots 1 to 5 are current values returned as c1 to c5, and slots 6 to 10 are the matching
        ' potentials returned as p1 to p5. Slot 0 is unused. A level outside 0 to 5 returns all
        ' zeros.
        Dim c(10) As Integer 'color and pot

        i = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1")
        ' randomize
        If i = 0 Then
            c(1) = RandomRange(60, 89)
            c(2) = RandomRange(60, 89)
            c(3) = RandomRange(60, 89)
            c(4) = RandomRange(60, 89)
            c(5) = RandomRange(60, 89)

            ' Each potential is its current value plus a random step whose upper bound is 100
            ' minus that value. For example, a current value of 70 gets a step drawn from 5 to 30.
            c(6) = Val(c(1)) + RandomRange(5, 100 - Val(c(1)))
            c(7) = Val(c(2)) + RandomRange(5, 100 - Val(c(2)))
            c(8) = Val(c(3)) + RandomRange(5, 100 - Val(c(3)))
            c(9) = Val(c(4)) + RandomRange(5, 100 - Val(c(4)))
            c(10) = Val(c(5)) + RandomRange(5, 100 - Val(c(5)))

        ElseIf i = 1 Then 'easy
            c(1) = RandomRange(50, 69)
            c(2) = RandomRange(50, 69)
            c(3) = RandomRange(50, 69)
            c(4) = RandomRange(50, 69)
            c(5) = RandomRange(50, 69)

            ' Easy caps the step at 90 minus the current value. A current value of 69 gets a step
            ' from 10 to 21.
            c(6) = Val(c(1)) + RandomRange(10, 90 - Val(c(1)))
            c(7) = Val(c(2)) + RandomRange(10, 90 - Val(c(2)))
            c(8) = Val(c(3)) + RandomRange(10, 90 - Val(c(3)))
            c(9) = Val(c(4)) + RandomRange(10, 90 - Val(c(4)))
            c(10) = Val(c(5)) + RandomRange(10, 90 - Val(c(5)))

        ElseIf i = 2 Then 'medium
            c(1) = RandomRange(50, 59)
            c(2) = RandomRange(50, 59)
            c(3) = RandomRange(50, 59)
            c(4) = RandomRange(50, 59)
            c(5) = RandomRange(50, 59)

            ' Only medium draws potentials independently of the current values. The 60 to 79 range
            ' lies entirely above the 50 to 59 current range.
            c(6) = RandomRange(60, 79)
            c(7) = RandomRange(60, 79)
            c(8) = RandomRange(60, 79)
            c(9) = RandomRange(60, 79)
            c(10) = RandomRange(60, 79)

        ElseIf i = 3 Then 'hard
            c(1) = RandomRange(40, 59)
            c(2) = RandomRange(40, 59)
            c(3) = RandomRange(40, 59)
            c(4) = RandomRange(40, 59)
            c(5) = RandomRange(40, 59)

            ' Hard caps the step at 85 minus the current value. At 59 the step is drawn from 10 to
            ' 26.
            c(6) = Val(c(1)) + RandomRange(10, 85 - Val(c(1)))
            c(7) = Val(c(2)) + RandomRange(10, 85 - Val(c(2)))
            c(8) = Val(c(3)) + RandomRange(10, 85 - Val(c(3)))
            c(9) = Val(c(4)) + RandomRange(10, 85 - Val(c(4)))
            c(10) = Val(c(5)) + RandomRange(10, 85 - Val(c(5)))

        ElseIf i = 4 Then 'very hard
            c(1) = RandomRange(30, 59)
            c(2) = RandomRange(30, 59)
            c(3) = RandomRange(30, 59)
            c(4) = RandomRange(30, 59)
            c(5) = RandomRange(30, 59)

            ' Very hard and insane share the cap of 80 minus the current value. Insane starts from
            ' the lower 30 to 49 range, so at 49 the step is drawn from 10 to 31.
            c(6) = Val(c(1)) + RandomRange(10, 80 - Val(c(1)))
            c(7) = Val(c(2)) + RandomRange(10, 80 - Val(c(2)))
            c(8) = Val(c(3)) + RandomRange(10, 80 - Val(c(3)))
            c(9) = Val(c(4)) + RandomRange(10, 80 - Val(c(4)))
            c(10) = Val(c(5)) + RandomRange(10, 80 - Val(c(5)))

        ElseIf i = 5 Then 'insane
            c(1) = RandomRange(30, 49)
            c(2) = RandomRange(30, 49)
            c(3) = RandomRange(30, 49)
            c(4) = RandomRange(30, 49)
            c(5) = RandomRange(30, 49)

            c(6) = Val(c(1)) + RandomRange(10, 80 - Val(c(1)))
            c(7) = Val(c(2)) + RandomRange(10, 80 - Val(c(2)))
            c(8) = Val(c(3)) + RandomRange(10, 80 - Val(c(3)))
            c(9) = Val(c(4)) + RandomRange(10, 80 - Val(c(4)))
            c(10) = Val(c(5)) + RandomRange(10, 80 - Val(c(5)))

        End If

        o.Add("c1", c(1))
        o.Add("c2", c(2))
        o.Add("c3", c(3))
        o.Add("c4", c(4))
        o.Add("c5", c(5))
        o.Add("p1", c(6))
        o.Add("p2", c(7))
        o.Add("p3", c(8))
        o.Add("p4", c(9))
        o.Add("p5", c(10))

        Return o
    End Function

    'save player
    Public Function loadSavePlayer(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim u As New clsNonPlayer
        Dim teamid As Integer

        ' An empty "i3" means no team was picked, so the record is saved with TeamID 0.
        If CStr(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i3")) = "" Then
            teamid = 0
        Else
            teamid = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i3")
        End If

        ' The new ID is the list count plus one, read before the Add below. Saving with 5 existing
        ' entries produces ID 6.
        intUser = NonPlayerList.Count + 1
        With u
            .Age = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1")
            .Attitude = 100
            .CoachLevel = 1
            ' CoachStyle, UserImage and iGenderUsing come from the page state, not from the
            ' submitted form.
            .CoachStyle = CoachStyle
            .Country = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i2")
            .CrashDefReb = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i9")
            .CrashOffReb = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i7")
            .DefIntesity = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i8")
            .Destiny = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i0")
            .FireRating = 0
            .FullCtD = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i10")
            .GMExperience = 0
            .GMPlayoffs = 0
            .GMTitles = 0
            .GMWinSeasons = 0
            .Greed = 5

            .Gender = iGenderUsing
            ' The coach and GM flags are read only when a team is attached; otherwise both are
            ' forced to False.
            If teamid > 0 Then
                .IsCoach = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "b2")
                .IsGM = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "b1")
            Else
                .IsCoach = False
                .IsGM = False
            End If
            .IsHuman = 1
            .NonPlayerID = NonPlayerList.Count + 1
            .OffPace = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i6")
            .Personality = 8
            .PlayerPref = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i4")
            .Rotation = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i5")

            ' Each Set call with slot 1 or 2 takes a value from its own form key: i12 to i16 go to
            ' slot 1 and i17 to i21 go to slot 2.
            .SetDevPlayer(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i15"), 1)
            .SetDevPlayer(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i20"), 2)
            .SetEvalDef(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i13"), 1)
            .SetEvalDef(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i18"), 2)
            .SetEvalOff(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i12"), 1)
            .SetEvalOff(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i17"), 2)
            .SetEvalPot(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i14"), 1)
            .SetEvalPot(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i19"), 2)
            .SetFirstName(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "st1"))
            .SetLastName(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "st2"))
            .SetNonPlayerPhoto(UserImage)
            .SetStrategy(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i16"), 1)
            .SetStrategy(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i21"), 2)
            .TeamID = teamid
            ' Copied after NonPlayerID is set earlier in this With block, so both IDs hold the
            ' same value.
            .UniqueNPID = u.NonPlayerID
            .ZoneD = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i11")

            .SetNPPassword(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "st3"))

            ' init salary side
            For q As Integer = 1 To 3
                .SetExperience(0, q)
                .SetLosses(0, q)
                .SetPlayoffs(0, q)
                .SetTitles(0, q)
                .SetWins(0, q)
            Next q

            ' Zeroes the demand fields for indexes 1 to 136, the full range of team indexes that
            ' getTeams reads.
            For q As Integer = 1 To 136
                .SetChancesLeft(0, q)
                .SetCurrentDemand(0, q)
                .SetMinimumAccepting(0, q)
                .SetMinimumYears(0, q)
                .SetYearsDemand(0, q)
            Next q
        End With
        NonPlayerList.Add(u)
        ' The record is added and the league counter goes up on every save, with or without a
        ' team.
        League.TotalOIDs += 1

        ' FinalizeJob runs only for a record attached to a team; a record saved with no team just
        ' stays in NonPlayerList.
        If teamid > 0 Then
            ' complete create job
            FinalizeJob()
        End If
        Return Nothing
    End Function

End Class
