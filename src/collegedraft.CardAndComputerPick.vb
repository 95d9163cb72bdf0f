' Builds the draft card for the most recent selection, sets which pick controls the page shows,
' and chooses the player a computer team takes. ShowCard reads the rookie's scouting text and the
' player record for iLastPlayer. It pushes three HTML blocks into the page and then hands timing
' from CommentTimer to CardTimer. CheckPickStatus toggles the page's pick buttons through
' JavaScript calls, and later calls override earlier ones. MakeComputerPick scores undrafted
' players per position for the team on the clock, writing each score into CoachCredits on the
' shared Players array. It stores the chosen PID in iCPUPick and a delay in iCPUPickTime.
Imports ElectricUI

Partial Public Class collegedraft
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Renders the card for the player in iLastPlayer. The watermark logo and jersey come from the
    ''' team at intOrder(intPick - 1), the slot just before the current pick index.
    ''' </summary>
    Private Sub ShowCard()

        Dim sLoop, sDetails, sCollege As String
        Dim dsLoop As New System.Collections.Generic.List(Of Dictionary(Of String, Object))
        Dim sCollegeLogo As String
        Dim zPlayer As clsPlayer
        Dim sClothes As String

        ' Only the first row is read below, and only for the Strengths and Weaknesses text.
        dsLoop = (g_gameDB.loadDataListSQL("SELECT * FROM Rookies WHERE RookieID = " & iLastPlayer))

        zPlayer = PlayerList.Item(iLastPlayer)

        sCollege = zPlayer.GetCollege

        ' A player with no college shows his country's flag when the country number is above 1 and
        ' the flag file exists, and no logo when that file is missing. With a country number of 1
        ' or lower he shows the default league logo.
        If sCollege = "none" Or sCollege = "None" Then
            If zPlayer.Country > 1 Then
                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/flags/" & CountryList.Item(zPlayer.Country).GetCollegeLogo) = True Then
                    sCollegeLogo = "disk://graphics/flags/" & CountryList.Item(zPlayer.Country).GetCollegeLogo
                Else
                    sCollegeLogo = ""
                End If
            Else
                sCollegeLogo = "disk://graphics/logos/DDSPB.png"
            End If
        ElseIf CollegeList.Contains(sCollege) Then
            ' A listed college shows its own logo when the file is found under the league logo
            ' path, otherwise the default league logo.
            If fileExists(League.GetLogoPath & "collegelogos/" & CollegeList.Item(sCollege).GetCollegeLogo) = True Then
                sCollegeLogo = "disk://graphics/logos/collegelogos/" & CollegeList.Item(sCollege).GetCollegeLogo
            Else
                sCollegeLogo = "disk://graphics/logos/DDSPB.png"
            End If
        Else
            ' A college name not found in CollegeList is handled like no college, except that the
            ' country number is not checked first.
            If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/flags/" & CountryList.Item(zPlayer.Country).GetCollegeLogo) = True Then
                sCollegeLogo = "disk://graphics/flags/" & CountryList.Item(zPlayer.Country).GetCollegeLogo
            Else
                sCollegeLogo = ""
            End If
        End If

        ' Generated faces (photos under fac/) and the default photo get a jersey overlay from the
        ' drafting team, or the free-agent jersey when the order entry is 0 or less. Real photos
        ' get no overlay, and sClothes stays Nothing, which concatenates as an empty src.
        If zPlayer.GetPhoto.Substring(0, 4) = "fac/" Or zPlayer.GetPhoto = "default.png" Then
            If intOrder(intPick - 1) > 0 Then
                sClothes = "disk://graphics/players/jerseys/" & TeamList.Item(intOrder(intPick - 1)).GetLogoPath
            Else
                sClothes = "disk://graphics/players/jerseys/FA.png"
            End If
        Else
            sClothes = Nothing
        End If

        sLoop = ""
        sDetails = ""

        ' The left and right side boards share the same markup and a 10%-opacity team watermark.
        ' They differ only in the label's left offset and in which scouting field is shown.
        sLoop = "<div style='background-color:" & sLastColor & "; background-image:url(app://html/images/collegedraft/large_sideboards.png); width:258px; height:356px;'>"
        sLoop = sLoop & "<div style='overflow:hidden; position:relative; width:258px; height:356px'>"
        sLoop = sLoop & "<img style='position:absolute; left:-21px; top:28px; opacity:0.1' src=disk://graphics/logos/" & sLogo(intOrder(intPick - 1)) & ">"
        sLoop = sLoop & "</div>"
        sLoop = sLoop & "<label style='position:fixed; top:208px; left:63px; padding-left:0; padding-top:0; font-size:14px; color:white; width:250px; display:block; text-align:left'><b>STRENGTHS</b><br><br>" & dsLoop(0).Item("Strengths") & "</label>"
        sLoop = sLoop & "</div>"
        g_webUI.html("#displayleftbigboard", "" & sLoop, False)

        sLoop = ""

        sLoop = "<div style='background-color:" & sLastColor & "; background-image:url(app://html/images/collegedraft/large_sideboards.png); width:258px; height:356px;'>"
        sLoop = sLoop & "<div style='overflow:hidden; position:relative; width:258px; height:356px'>"
        sLoop = sLoop & "<img style='position:absolute; left:-21px; top:28px; opacity:0.1' src=disk://graphics/logos/" & sLogo(intOrder(intPick - 1)) & ">"
        sLoop = sLoop & "</div>"
        sLoop = sLoop & "<label style='position:fixed; top:208px; left:1605px; padding-left:0; padding-top:0; font-size:14px; color:white; width:250px; display:block; text-align:left'><b>WEAKNESSES</b><br><br>" & dsLoop(0).Item("Weaknesses") & "</label>"
        sLoop = sLoop & "</div>"
        g_webUI.html("#displayrightbigboard", "" & sLoop, False)

        sLoop = ""

        sLoop = "<div style='background-color:" & sLastColor & "; background-image:url(app://html/images/collegedraft/mainboard_pick.png); width:1198px; height:182px;'>"
        sLoop = sLoop & "<img style='position:fixed; top:200px; left:400px; padding-left:0; padding-top:0; height:180px; width:180px; opacity:0.3' src='disk://graphics/logos/" & sLogo(intOrder(intPick - 1)) & "'>"
        sLoop = sLoop & "<div class='image' style='position:fixed; top:212px; left:415px; padding-left:0; padding-top:0; max-width:231px; max-height:169px;'>"
        sLoop = sLoop & "<div class='parent'>"
        sLoop = sLoop & "<div class='imgPhoto'>"
        sLoop = sLoop & "<image src='disk://graphics/players/" & zPlayer.GetPhoto & "' style='max-width:231px; max-height:169px';>"
        sLoop = sLoop & "</div>"
        sLoop = sLoop & "<div class='imgClothes'>"
        sLoop = sLoop & "<image src='" & sClothes & "' style='max-width:231px; max-height:169px'>"
        sLoop = sLoop & "</div>"
        sLoop = sLoop & "</div>"
        sLoop = sLoop & "</div>"

        ' The college or flag image is added only when a logo was chosen, so an empty sCollegeLogo
        ' leaves that spot blank.
        If sCollegeLogo <> "" Then
            sLoop = sLoop & "<img style='position:fixed; top:241px; left:1418px; padding-left:0; padding-top:0; height:99px; width:99px' src='" & sCollegeLogo & "'>"
        End If

        sLoop = sLoop & "<label style='position:fixed; top:228px; left:681px; padding-left:0; padding-top:0; font-size:20px; color:white; width:340px; display:block; text-align:center'>" & UCase(ConvertFullPosition(zPlayer.Position)) & "</label>"
        sLoop = sLoop & "<label style='position:fixed; top:228px; left:1027px; padding-left:0; padding-top:0; font-size:20px; color:white; width:340px; display:block; text-align:center'>" & UCase(zPlayer.GetDisplayHeight & "     " & zPlayer.Weight & " lbs.") & "</label>"
        sLoop = sLoop & "<label style='position:fixed; top:265px; left:681px; padding-left:0; padding-top:0; font-size:45px; color:white; width:680px; display:block; text-align:center'><b>" & UCase(zPlayer.GetFirstName & " " & zPlayer.GetLastName) & "</b></label>"
        sLoop = sLoop & "<label style='position:fixed; top:328px; left:681px; padding-left:0; padding-top:0; font-size:20px; color:white; width:680px; display:block; text-align:center'>" & UCase(zPlayer.GetCollege) & "</label>"
        sLoop = sLoop & "</div>"
        g_webUI.html("#displaymainboard_selection", "" & sLoop, False)

        zPlayer = Nothing

        ' iCardCount restarts at 0 as timing passes from CommentTimer to CardTimer.
        iCardCount = 0

        CommentTimer.Enabled = False

        CardTimer.Enabled = True

    End Sub

    ''' <summary>
    ''' Sets the CPU-pick, skip and human-pick controls for the team at intOrder(intPick). The three
    ''' branches set a base state, then the UserLoaded and round checks run last and override it, so
    ''' from round 3 on the CPU and human controls always end up hidden.
    ''' </summary>
    Private Sub CheckPickStatus()

        Dim bCash As Boolean = False

        ' A computer team whose automatic picking has not been stopped by bCPUFinish may offer
        ' skip only in rounds 1 and 2.
        If bHumanTeam(intOrder(intPick)) = False And bCPUFinish = False Then 'automated picking process
            g_webUI.executeJavaScript("vbCPUpickY()")
            If CollegeDraftRound <= 2 Then
                g_webUI.executeJavaScript("vbSKIPpickY()")
            Else
                g_webUI.executeJavaScript("vbSKIPpickN()")
            End If
            g_webUI.executeJavaScript("vbHUMANpickN()")
        ElseIf bHumanTeam(intOrder(intPick)) = False And bCPUFinish = True Then
            g_webUI.executeJavaScript("vbCPUpickN()")
            g_webUI.executeJavaScript("vbSKIPpickN()")
            g_webUI.executeJavaScript("vbHUMANpickN()")
        Else 'manual picking process
            ' For a human team the player outlook is refreshed and the pick becomes tradeable.
            g_webUI.executeJavaScript("vbCPUpickY()")
            g_webUI.executeJavaScript("vbSKIPpickN()")
            g_webUI.executeJavaScript("vbHUMANpickY()")
            RefreshPlayerOutlook()
            bTradeable = True
        End If

        ' With UserLoaded at 0 the human-pick control is shown even for computer teams, unless the
        ' round check below hides it again.
        If UserLoaded = 0 Then
            g_webUI.executeJavaScript("vbHUMANpickY()")
        End If

        If CollegeDraftRound > 2 Then
            g_webUI.executeJavaScript("vbCPUpickN()")
            g_webUI.executeJavaScript("vbHUMANpickN()")
        End If

        bCash = Nothing

    End Sub

    ''' <summary>
    ''' Chooses a player for the team at intOrder(intPick). After rating candidates per position 1
    ''' to 5, up to three tiers run in order: an outstanding player, a position of need, and finally
    ''' a fallback. Each tier runs only while bManual is still False.
    ''' </summary>
    Private Sub MakeComputerPick()

        Dim iMaxCred As Integer
        Dim intDiff As Integer
        Dim pCred(5) As Integer
        Dim pID(5) As Integer
        Dim i, iLoop, iNumP, iMinID, pFinNo As Integer
        Dim bManual As Boolean = False
        Dim iFinCreds(5) As Integer
        Dim iFinID(5) As Integer
        Dim iMaxPos As Integer

        ' Positions run 1 to 5, and index 0 of these six-element arrays is not used.
        For i = 1 To 5
            iFinCreds(i) = 0
            iFinID(i) = 0
        Next

        For i = 1 To 5

            For iLoop = 1 To intTotalPlayers

                ' Only undrafted players with a positive PID are rated. Each rating is written
                ' back into CoachCredits, so later loops read the adjusted value.
                If (Players(iLoop).PID > 0) And Players(iLoop).Drafted = False Then
                    If Players(iLoop).PositionNumber = i Then
                        Players(iLoop).CoachCredits = GetCredits(Players(iLoop).PID, intOrder(intPick))
                        ' The Defender cut-off rises with the coach's DPressure: 80 at 9 and
                        ' above, 70 at 7 or 8, and 60 at 4 to 6. A player below the cut-off loses
                        ' 10%, and Int truncates each step. Example: 1000 credits with DPressure 9
                        ' and Defender 75 gives 900, then WorkEthic 85 gives Int(900*1.05)=945.
                        If Coaches(intOrder(intPick)).DPressure >= 9 Then
                            If Players(iLoop).Defender < 80 Then
                                Players(iLoop).CoachCredits = Int(Players(iLoop).CoachCredits * 0.9)
                            End If
                        ElseIf Coaches(intOrder(intPick)).DPressure >= 7 Then
                            If Players(iLoop).Defender < 70 Then
                                Players(iLoop).CoachCredits = Int(Players(iLoop).CoachCredits * 0.9)
                            End If
                        ElseIf Coaches(intOrder(intPick)).DPressure >= 4 Then
                            If Players(iLoop).Defender < 60 Then
                                Players(iLoop).CoachCredits = Int(Players(iLoop).CoachCredits * 0.9)
                            End If
                        End If
                        If Players(iLoop).WorkEthic >= 80 Then
                            Players(iLoop).CoachCredits = Int(Players(iLoop).CoachCredits * 1.05)
                        ElseIf Players(iLoop).WorkEthic >= 60 Then
                            Players(iLoop).CoachCredits = Int(Players(iLoop).CoachCredits * 1.025)
                        ElseIf Players(iLoop).WorkEthic >= 40 Then
                            Players(iLoop).CoachCredits = Int(Players(iLoop).CoachCredits * 1)
                        ElseIf Players(iLoop).WorkEthic >= 20 Then
                            Players(iLoop).CoachCredits = Int(Players(iLoop).CoachCredits * 0.975)
                        Else
                            Players(iLoop).CoachCredits = Int(Players(iLoop).CoachCredits * 0.95)
                        End If
                        ' Strictly greater keeps the first of equal scores. A best score of 0 or
                        ' less is never recorded, which leaves iFinID at 0 for that position.
                        If Players(iLoop).CoachCredits > iFinCreds(i) Then
                            iFinCreds(i) = Players(iLoop).CoachCredits
                            iFinID(i) = Players(iLoop).PID
                        End If
                    End If
                End If

            Next iLoop

        Next i

        iMaxCred = 0
        iMinID = 0

        ' iMaxPos becomes the position holding the highest best score overall, and iMinID becomes
        ' that position's player.
        For i = 1 To 5
            If iFinCreds(i) > iMaxCred Then
                iMaxCred = iFinCreds(i)
                iMinID = iFinID(i)
                iMaxPos = i
            End If
        Next i

        For iLoop = 1 To intTotalPlayers

            If Players(iLoop).PID = iMinID Then
                ' Tier 1 takes any top player with 2000 or more credits at once, with the longest
                ' thinking times, and the longest of all for the first overall pick.
                If Players(iLoop).CoachCredits >= 2000 Then
                    bManual = True
                End If
            End If

        Next

        If bManual = True Then
            If CollegeDraftRound = 1 And intPick = 1 Then
                iCPUPickTime = RandomRange(210, 240)
            ElseIf CollegeDraftRound = 1 Then
                iCPUPickTime = RandomRange(150, 210)
            Else
                iCPUPickTime = RandomRange(45, 90)
            End If
        End If

        If bManual = False Then

            For i = 1 To 5
                ' Tier 2 subtracts the team's OtherPosCred from each position's best score. The
                ' largest margin wins, with the first position taken on ties.
                pCred(i) = iFinCreds(i) - Teams(intOrder(intPick)).OtherPosCred(i)
            Next

            iMaxCred = -1000

            pFinNo = 1

            For i = 1 To 5
                If pCred(i) > iMaxCred Then
                    iMaxCred = pCred(i)
                    pFinNo = i
                End If
            Next

            ' A margin of 300 or more takes that position's best, unless his score is below 85% of
            ' the overall best. Example: 1200 against 1500 gives 0.8, so the overall best player
            ' is taken instead.
            If pCred(pFinNo) >= 300 Then
                '<- currently hasn't needed/maxed out that position's cap)
                iMinID = iFinID(pFinNo)
                bManual = True

                If pFinNo <> iMaxPos Then
                    If iFinCreds(pFinNo) / iFinCreds(iMaxPos) < 0.85 Then
                        iMinID = iFinID(iMaxPos)
                    End If
                End If
            End If

            If bManual = True Then
                If CollegeDraftRound = 1 Then
                    iCPUPickTime = RandomRange(150, 180)
                Else
                    iCPUPickTime = RandomRange(45, 75)
                End If
            End If

        End If

        If bManual = False Then
            iMaxCred = 0

            ' Tier 3 looks only at positions whose best score beats OtherPosCred at all. It takes
            ' the highest raw score among them, with a looser 75% check against the overall best
            ' below.
            For i = 1 To 5
                If iFinCreds(i) > Teams(intOrder(intPick)).OtherPosCred(i) Then
                    If iFinCreds(i) > iMaxCred Then
                        iMaxCred = iFinCreds(i)
                        pFinNo = i
                        iMinID = iFinID(i)
                        bManual = True
                    End If
                End If
            Next

            If bManual = False Then
                ' When no position clears its OtherPosCred, the pick is flagged tradeable and the
                ' team fills depth. It tries iMaxPos first if it holds fewer than 3 players, then
                ' the first position under 3 that has a candidate, then any position that has a
                ' candidate.
                bTradeable = True
                If Teams(intOrder(intPick)).NumAtPos(iMaxPos) < 3 Then
                    iMinID = iFinID(iMaxPos)
                    bManual = True
                Else
                    For i = 1 To 5
                        If Teams(intOrder(intPick)).NumAtPos(i) < 3 Then
                            If iFinID(i) > 0 Then
                                iMinID = iFinID(i)
                                bManual = True
                                ' Setting i to 5 ends the loop after this pass, which keeps the
                                ' first match.
                                i = 5
                            End If
                        End If
                    Next
                    If bManual = False Then
                        For i = 1 To 5
                            If iFinID(i) > 0 Then
                                iMinID = iFinID(i)
                                bManual = True
                                i = 5
                            End If
                        Next
                    End If
                End If
            Else
                If pFinNo <> iMaxPos Then
                    If iFinCreds(pFinNo) / iFinCreds(iMaxPos) < 0.75 Then
                        iMinID = iFinID(iMaxPos)
                    End If
                End If
            End If

            If bManual = True Then
                If CollegeDraftRound = 1 Then
                    iCPUPickTime = RandomRange(60, 120)
                Else
                    iCPUPickTime = RandomRange(30, 60)
                End If
            End If

        End If

        ' A human-controlled team gets no delay, but iCPUPick is still set.
        If bHumanTeam(intOrder(intPick)) = True Then iCPUPickTime = 0

        iCPUPick = iMinID

        ' If no tier found a player, the whole evaluation runs again from the start.
        If bManual = False Then MakeComputerPick()

    End Sub

End Class
