' Renders the three-point contest onto the day-schedule page: a first-round card for each flagged
' contestant, second-round cards for the three finalists, and a champion card. Each card is built
' as a markup string and pushed into a fixed element id through webui.html. While the first loop
' runs, it collects the top three first-round scores as player IDs. The second loop and the
' champion pick read those IDs back as PlayerList indexes, so the first loop must finish before
' either of them runs. After every card is written, the page script vbShowThree is invoked.
Imports ElectricUI
Imports ElectricUI.CustomExtensions

Partial Public Class dayschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Sub ShowThreeInfo(ByVal webui As WebUI)
        Dim j As Integer
        Dim k As Integer
        Dim ctxt As String
        Dim sPath As String
        Dim z As Integer
        ' Slots 1 to 3 hold the finalists in rank order, and slot 0 of each array is never read. A
        ' slot that no contestant fills keeps ID 0 and score 0.
        Dim PlayerIDList(3) As Integer
        Dim PlayerScoreList(3) As Integer
        For j = 1 To 3
            PlayerIDList(j) = 0
            PlayerScoreList(j) = 0
        Next
        k = 0
        ' PlayerList is walked from index 1. k counts only flagged contestants, so the k-th
        ' contestant fills the element ids ending in _k whatever its position in the list.
        For j = 1 To PlayerList.Count
            If PlayerList(j).ThreeContestant = True Then
                k += 1
                ctxt = ""
                If PlayerList(j).TeamID > 0 Then
                    ' The faded team logo moves 215px right per slot, starting at 215px, so k=3
                    ' gives 215+2*215=645px. A contestant past the eighth gets no logo but still
                    ' gets a card.
                    If k = 1 Then
                        ctxt = ctxt & "<image src='disk://graphics/logos/" & TeamList(PlayerList(j).TeamID).GetLogoPath() & "' style='position:fixed; top:353px; left:215px; height:185px; width:185px; opacity:0.1'>"
                    ElseIf k = 2 Then
                        ctxt = ctxt & "<image src='disk://graphics/logos/" & TeamList(PlayerList(j).TeamID).GetLogoPath() & "' style='position:fixed; top:353px; left:430px; height:185px; width:185px; opacity:0.1'>"
                    ElseIf k = 3 Then
                        ctxt = ctxt & "<image src='disk://graphics/logos/" & TeamList(PlayerList(j).TeamID).GetLogoPath() & "' style='position:fixed; top:353px; left:645px; height:185px; width:185px; opacity:0.1'>"
                    ElseIf k = 4 Then
                        ctxt = ctxt & "<image src='disk://graphics/logos/" & TeamList(PlayerList(j).TeamID).GetLogoPath() & "' style='position:fixed; top:353px; left:860px; height:185px; width:185px; opacity:0.1'>"
                    ElseIf k = 5 Then
                        ctxt = ctxt & "<image src='disk://graphics/logos/" & TeamList(PlayerList(j).TeamID).GetLogoPath() & "' style='position:fixed; top:353px; left:1075px; height:185px; width:185px; opacity:0.1'>"
                    ElseIf k = 6 Then
                        ctxt = ctxt & "<image src='disk://graphics/logos/" & TeamList(PlayerList(j).TeamID).GetLogoPath() & "' style='position:fixed; top:353px; left:1290px; height:185px; width:185px; opacity:0.1'>"
                    ElseIf k = 7 Then
                        ctxt = ctxt & "<image src='disk://graphics/logos/" & TeamList(PlayerList(j).TeamID).GetLogoPath() & "' style='position:fixed; top:353px; left:1505px; height:185px; width:185px; opacity:0.1'>"
                    ElseIf k = 8 Then
                        ctxt = ctxt & "<image src='disk://graphics/logos/" & TeamList(PlayerList(j).TeamID).GetLogoPath() & "' style='position:fixed; top:353px; left:1720px; height:185px; width:185px; opacity:0.1'>"
                    End If
                End If

                ctxt = ctxt & "<div class='image' style='max-width:69px; max-height:95px;'>"
                ctxt = ctxt & "<div class='parent'>"
                ctxt = ctxt & "<div class='imgPhoto'>"
                ctxt = ctxt & "<image src='disk://graphics/players/" & PlayerList(j).GetPhoto() & "' style='max-width:69px; max-height:95px;'>"
                ctxt = ctxt & "</div>"
                ctxt = ctxt & "<div class='imgJersey'>"
                ' Only generic photos (paths starting with fac/, or default.png) get a jersey
                ' overlay. It uses the team's logo file name under the jerseys folder, or FA.png
                ' when there is no team. For any other photo sPath is Nothing, which concatenates
                ' as an empty src.
                If (PlayerList(j).GetPhoto().Substring(0, 4) = "fac/") Or (PlayerList(j).GetPhoto() = "default.png") Then
                    If PlayerList(j).TeamID > 0 Then
                        sPath = "disk://graphics/players/jerseys/" & TeamList(PlayerList(j).TeamID).GetLogoPath()
                    Else
                        sPath = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    sPath = Nothing
                End If

                ctxt = ctxt & "<image src='" & sPath & "' style='max-width:69px; max-height:95px;'>"

                ctxt = ctxt & "</div>"
                ctxt = ctxt & "</div>"
                ctxt = ctxt & "</div>"
                webui.html("#3ptRnd1Img_" & CStr(k), ctxt, False)

                'Info
                ctxt = "<h4>" & PlayerList(j).GetFirstName() & " " & PlayerList(j).GetLastName() & " - " & ConvertPosition(PlayerList(j).Position) & "</h4>"
                ctxt = ctxt & "<h3>Score : " & PlayerList(j).ThreeScore1 & "</h3>"
                webui.html("#3ptRnd1_" & CStr(k), ctxt, False)

                ' Inserts into the ranked top three, where a higher score shifts the lower slots
                ' down one. With scores 15, 20, 18 in list order the slots go [15,0,0], then
                ' [20,15,0], then [20,18,15]. Comparisons are strict, so on a tie the earlier
                ' contestant keeps the higher slot, and a score of 0 never enters.
                If PlayerList(j).ThreeScore1 > PlayerScoreList(1) Then
                    PlayerScoreList(3) = PlayerScoreList(2)
                    PlayerIDList(3) = PlayerIDList(2)

                    PlayerScoreList(2) = PlayerScoreList(1)
                    PlayerIDList(2) = PlayerIDList(1)

                    PlayerScoreList(1) = PlayerList(j).ThreeScore1
                    PlayerIDList(1) = PlayerList(j).PlayerID
                ElseIf PlayerList(j).ThreeScore1 > PlayerScoreList(2) Then
                    PlayerScoreList(3) = PlayerScoreList(2)
                    PlayerIDList(3) = PlayerIDList(2)

                    PlayerScoreList(2) = PlayerList(j).ThreeScore1
                    PlayerIDList(2) = PlayerList(j).PlayerID
                ElseIf PlayerList(j).ThreeScore1 > PlayerScoreList(3) Then
                    PlayerScoreList(3) = PlayerList(j).ThreeScore1
                    PlayerIDList(3) = PlayerList(j).PlayerID
                End If
            End If

        Next

        k = 0
        ' z runs from 8 to 10 so that z - 7 gives finalist slots 1 to 3. k carries the same 1 to 3
        ' into the round-two element ids.
        For z = 8 To 10
            k += 1
            ctxt = ""
            ' The stored PlayerID is used directly as the PlayerList index, here and in the rest
            ' of the method.
            If PlayerList(PlayerIDList(z - 7)).TeamID > 0 Then
                If k = 1 Then
                    ' Round-two logos sit at three fixed offsets (535, 1120 and 1720px) rather
                    ' than the even 215px step of round one.
                    ctxt = ctxt & "<image src='disk://graphics/logos/" & TeamList(PlayerList(PlayerIDList(z - 7)).TeamID).GetLogoPath() & "' style='position:fixed; top:558px; left:535px; height:185px; width:185px; opacity:0.1'>"
                ElseIf k = 2 Then
                    ctxt = ctxt & "<image src='disk://graphics/logos/" & TeamList(PlayerList(PlayerIDList(z - 7)).TeamID).GetLogoPath() & "' style='position:fixed; top:558px; left:1120px; height:185px; width:185px; opacity:0.1'>"
                ElseIf k = 3 Then
                    ctxt = ctxt & "<image src='disk://graphics/logos/" & TeamList(PlayerList(PlayerIDList(z - 7)).TeamID).GetLogoPath() & "' style='position:fixed; top:558px; left:1720px; height:185px; width:185px; opacity:0.1'>"
                End If
            End If

            ctxt = ctxt & "<div Class='image' style='max-width:69px; max-height:95px;'>"
            ctxt = ctxt & "<div class='parent'>"
            ctxt = ctxt & "<div class='imgPhoto'>"
            ctxt = ctxt & "<image src='disk://graphics/players/" & PlayerList(PlayerIDList(z - 7)).GetPhoto() & "' style='max-width:69px; max-height:95px;'>"
            ctxt = ctxt & "</div>"
            ctxt = ctxt & "<div class='imgJersey'>"
            ' Applies the same jersey rule as round one: a generic photo gets the team jersey or
            ' FA.png, and any other photo gets an empty src.
            If (PlayerList(PlayerIDList(z - 7)).GetPhoto().Substring(0, 4) = "fac/") Or (PlayerList(PlayerIDList(z - 7)).GetPhoto() = "default.png") Then
                If PlayerList(PlayerIDList(z - 7)).TeamID > 0 Then
                    sPath = "disk://graphics/players/jerseys/" & TeamList(PlayerList(PlayerIDList(z - 7)).TeamID).GetLogoPath()
                Else
                    sPath = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sPath = Nothing
            End If

            ctxt = ctxt & "<image src='" & sPath & "' style='max-width:69px; max-height:95px;'>"
            ctxt = ctxt & "</div>"
            ctxt = ctxt & "</div>"
            ctxt = ctxt & "</div>"


            webui.html("#3ptRnd2Img_" & CStr(k), ctxt, False)

            'Info
            ctxt = "<h4>" & PlayerList(PlayerIDList(z - 7)).GetFirstName() & " " & PlayerList(PlayerIDList(z - 7)).GetLastName() & "</h4>"
            ctxt = ctxt & "<h3>Score : " & PlayerList(PlayerIDList(z - 7)).ThreeScore2 & "</h3>"
            webui.html("#3ptRnd2_" & CStr(k), ctxt, False)


        Next
        ' Finalist 1 is champion with a second-round score at least finalist 2's and strictly above
        ' finalist 3's; finalist 2 only with a score strictly above both others; every other
        ' outcome picks finalist 3.
        If PlayerList(PlayerIDList(1)).ThreeScore2 >= PlayerList(PlayerIDList(2)).ThreeScore2 And PlayerList(PlayerIDList(1)).ThreeScore2 > PlayerList(PlayerIDList(3)).ThreeScore2 Then
            z = 1
        ElseIf PlayerList(PlayerIDList(2)).ThreeScore2 > PlayerList(PlayerIDList(1)).ThreeScore2 And PlayerList(PlayerIDList(2)).ThreeScore2 > PlayerList(PlayerIDList(3)).ThreeScore2 Then
            z = 2
        Else
            z = 3
        End If

        ctxt = ""

        ' z now holds the champion's finalist slot, and the card repeats the photo and jersey
        ' markup of the earlier rounds.
        ctxt = "<div class='image' style='max-width:69px; max-height:95px;'>"
            ctxt = ctxt & "<div class='parent'>"
            ctxt = ctxt & "<div class='imgPhoto'>"
            ctxt = ctxt & "<image src='disk://graphics/players/" & PlayerList(PlayerIDList(z)).GetPhoto() & "' style='max-width:69px; max-height:95px;'>"
            ctxt = ctxt & "</div>"
            ctxt = ctxt & "<div class='imgJersey'>"
            If (PlayerList(PlayerIDList(z)).GetPhoto().Substring(0, 4) = "fac/") Or (PlayerList(PlayerIDList(z)).GetPhoto() = "default.png") Then
                If PlayerList(PlayerIDList(z)).TeamID > 0 Then
                    sPath = "disk://graphics/players/jerseys/" & TeamList(PlayerList(PlayerIDList(z)).TeamID).GetLogoPath()
                Else
                    sPath = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sPath = Nothing
            End If

            ctxt = ctxt & "<image src='" & sPath & "' style='max-width:69px; max-height:95px;'>"
            ctxt = ctxt & "</div>"
            ctxt = ctxt & "</div>"
            ctxt = ctxt & "</div>"
        webui.html("#3ptChampImg", ctxt, False)

        'Info
        ctxt = "<h3>" & PlayerList(PlayerIDList(z)).GetFirstName() & " " & PlayerList(PlayerIDList(z)).GetLastName() & "</h4>"
        ' The champion's team logo is drawn at 150px and full opacity, unlike the faded 185px
        ' logos of the rounds. A champion without a team gets no logo.
        If PlayerList(PlayerIDList(z)).TeamID > 0 Then
            ctxt = ctxt & "<image src='disk://graphics/logos/" & TeamList(PlayerList(PlayerIDList(z)).TeamID).GetLogoPath() & "' style='position:fixed; top:860px; left:1715px; height:150px; width:150px; opacity:1.0'>"
        End If
        ctxt = ctxt & "<img src='exe://dayschedule/threepoint.png' style='position:fixed; top:880px; left:260px'></center>"
        webui.html("#3ptChamp", ctxt, False)

        ' Called only after every round and champion element has been written, so the page script
        ' runs against the finished markup.
        webui.executeJavaScript("vbShowThree()")
        MessagePumpSet(2500)
    End Sub




End Class
