' Draws the draft's scrolling pick ticker, shows and dismisses the trade-made popup, keeps the
' shared table of offered draft trades, orders teams for the draft and turns a rookie's credits or
' scouted potential into a star count. All page output goes through g_webUI, which injects HTML
' into #marqueetext and #displaytradepopup and calls page functions such as vbTradeMade and
' vbShowTrades. ModGlobals.DraftTradeOffers is the shared offer table: ShowOfferedTrade fills
' slots 1 to 50, treating iTeam2 = 0 as empty, and UpdateTradeGrid empties slots once an offer is
' selected. ShowTrade resets iTradeCount to 0, loadCloseTrade raises it to at least 8, and
' loadTradeMade swaps CommentTimer for TradeTimer.
Imports ElectricUI

Partial Public Class collegedraft
    Inherits BasePageHandler
    Implements ICustomPageBackground


    ''' <summary>
    ''' Rebuilds the ticker from scratch on each call from intPick, intOrder, sFullPicks and
    ''' sColleges, since sTicker is reassigned before anything is appended.
    ''' </summary>
    Private Sub UpdateTicker()
        sTicker = UCase(ModGlobals.League.SeasonID & " " & ModGlobals.League.GetLeagueName(1) & " DRAFT presented by CynoNo")

        ' In round 1, round 1 entries are filled in up to intPick and round 2 only lists teams;
        ' otherwise round 1 is shown complete and round 2 is filled in up to intPick.
        If ModGlobals.CollegeDraftRound = 1 Then
            sTicker += "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;" & "ROUND 1" & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;"
            ' X runs from 2 to NumTeams + 1 so that X - 1 is the pick number, and a pick shows its
            ' player once intPick + 1 > X, that is intPick >= X. Example: with 10 teams and
            ' intPick 4, picks 1 to 3 show player/college and picks 4 to 10 show only the team.
            For X = 2 To (ModGlobals.League.NumTeams + 1)
                If intPick + 1 > X Then
                    ' sFullPicks and sColleges are indexed by pick within the round and then by
                    ' round, so round 1 reads column 1.
                    sTicker += CStr(X - 1) & ". " & UCase(ModGlobals.TeamList.Item(ModGlobals.intOrder(X - 1)).GetTeamName()) & " - " & sFullPicks(X - 1, 1) & "/" & sColleges(X - 1, 1) & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;"
                Else
                    sTicker += CStr(X - 1) & ". " & UCase(ModGlobals.TeamList.Item(ModGlobals.intOrder(X - 1)).GetTeamName()) & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;"
                End If
            Next

            sTicker += "     ROUND 2     "
            ' Round 2 pick numbers continue from NumTeams + 1 to 2 * NumTeams, and intOrder is
            ' indexed by this overall pick number rather than by the pick within the round.
            For X = (ModGlobals.League.NumTeams + 2) To ((ModGlobals.League.NumTeams * 2) + 1)
                sTicker += CStr(X - 1) & ". " & UCase(ModGlobals.TeamList.Item(ModGlobals.intOrder(X - 1)).GetTeamName()) & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;"
            Next
        Else

            sTicker += "     ROUND 1     "
            For X = 2 To (ModGlobals.League.NumTeams + 1)
                sTicker += CStr(X - 1) & ". " & UCase(ModGlobals.TeamList.Item(ModGlobals.intOrder(X - 1)).GetTeamName()) & " - " & sFullPicks(X - 1, 1) & "/" & sColleges(X - 1, 1) & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;"
            Next

            sTicker += "     ROUND 2     "
            For X = (ModGlobals.League.NumTeams + 2) To ((ModGlobals.League.NumTeams * 2) + 1)
                If intPick + 1 > X Then
                    ' Subtracting NumTeams turns the overall pick into a pick within round 2 for
                    ' column 2: with 10 teams, X = 12 is pick 11 and reads entry 1.
                    sTicker += CStr(X - 1) & ". " & UCase(ModGlobals.TeamList.Item(ModGlobals.intOrder(X - 1)).GetTeamName()) & " - " & sFullPicks(X - ModGlobals.League.NumTeams - 1, 2) & "/" & sColleges(X - ModGlobals.League.NumTeams - 1, 2) & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;"
                Else
                    sTicker += CStr(X - 1) & ". " & UCase(ModGlobals.TeamList.Item(ModGlobals.intOrder(X - 1)).GetTeamName()) & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;" & "&nbsp;"
                End If
            Next
        End If

        Dim sHTML As String = ""
        sHTML += "<label style='font-size:18px; color:white'>" & sTicker & "</label>"

        g_webUI.html("#marqueetext", sHTML, False)
    End Sub


    Public Sub ShowTrade(ByVal iTeam1 As Integer, ByVal iTeam2 As Integer, ByVal sTrade1 As String, ByVal sTrade2 As String)
        Dim sHTML As String
        Dim sColor As String
        Dim sColor2 As String


        ' PrimeColor is read as an OLE color value; FromOle turns it into a Color and ToHtml into
        ' a CSS color string for the label backgrounds.
        sColor = Drawing.ColorTranslator.ToHtml(Drawing.ColorTranslator.FromOle(TeamList.Item(iTeam1).PrimeColor))
        sColor2 = Drawing.ColorTranslator.ToHtml(Drawing.ColorTranslator.FromOle(TeamList.Item(iTeam2).PrimeColor))

        sHTML = "<div style='background-image:url(app://html/images/collegedraft/trademade.png); width:1217px; height:600px;'>"
        sHTML += "<div style='position:fixed; left:1505px; top:205px'>"
        sHTML += "<button type = 'button' class='ui red icon button' id='btn-closetradepopup'>"
        sHTML += "<i class='times icon'></i>"
        sHTML += "</button>"
        sHTML += "</div>"

        ' Each team's RECEIVE label sits over the other side's list: team 1 over sTrade2 and team
        ' 2 over sTrade1. Each sTrade argument therefore holds what that team gives up.
        sHTML += "<div Class='ui massive label' style='background-color:" & sColor & "; color:white; position:fixed; left:400px; top:295px'>"
        sHTML += UCase(TeamList.Item(iTeam1).GetTeamName()) & " RECEIVE"
        sHTML += "</div>"

        sHTML += "<div style='position:fixed; left:400px; top:355px'>"
        sHTML += "<h2>" & sTrade2 & "</h2>"
        sHTML += "</div>"

        sHTML += "<div class='ui massive label' style='background-color:" & sColor2 & "; color:white; position:fixed; left:400px; top:540px'>"
        sHTML += UCase(TeamList.Item(iTeam2).GetTeamName()) & " RECEIVE"
        sHTML += "</div>"

        sHTML += "<div style='position:fixed; left:400px; top:600px'>"
        sHTML += "<h2>" & sTrade1 & "</h2>"
        sHTML += "</div>"

        ' Faded copies of both team logos sit beside the two labels, with the file taken from each
        ' team's GetLogoPath.
        sHTML += "<img style='position:fixed; left:1320px; top:295px; width:200px; height:200px; opacity:0.3' src=disk://graphics/logos/" & TeamList.Item(iTeam1).GetLogoPath() & ">"
        sHTML += "<img style='position:fixed; left:1320px; top:540px; width:200px; height:200px; opacity:0.3' src=disk://graphics/logos/" & TeamList.Item(iTeam2).GetLogoPath() & ">"
        sHTML += "</div>"

        g_webUI.html("#displaytradepopup", sHTML, False)

        ' Each new popup restarts iTradeCount at 0, and vbTradeMade is called only after the popup
        ' HTML has been injected.
        iTradeCount = 0
        g_webUI.executeJavaScript("vbTradeMade()")
    End Sub

    ''' <summary>
    ''' Page callback whose WebUI and JSON arguments are not used: it stops CommentTimer, starts
    ''' TradeTimer and returns Nothing.
    ''' </summary>
    Public Function loadTradeMade(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        CommentTimer.Enabled = False
        TradeTimer.Enabled = True

        Return Nothing
    End Function

    ''' <summary>
    ''' Empties the popup and lifts iTradeCount to 8 when it is lower, leaving a larger count
    ''' unchanged, so closing never moves the count backward.
    ''' </summary>
    Public Function loadCloseTrade(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        webui.html("#displaytradepopup", "", False)
        If iTradeCount < 8 Then
            iTradeCount = 8
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores an offer in the first empty slot of DraftTradeOffers unless an earlier slot already
    ''' holds the same iTeam2 with identical sTrade text. wt1 to wt5 and tt1 to tt5 are copied
    ''' unchanged into iWeTrade1 to 5 and iTheyTrade1 to 5.
    ''' </summary>
    Public Sub ShowOfferedTrade(ByVal iTeam1 As Integer, ByVal iteam2 As Integer, ByVal sTrade As String, ByVal wt1 As Integer, ByVal wt2 As Integer, ByVal wt3 As Integer, ByVal wt4 As Integer, ByVal wt5 As Integer, ByVal tt1 As Integer, ByVal tt2 As Integer, ByVal tt3 As Integer, ByVal tt4 As Integer, ByVal tt5 As Integer)
        Dim x As Integer
        Dim iRow As Integer
        ' bDup starts True and here means "store the offer"; finding a matching offer sets it
        ' False.
        Dim bDup As Boolean = True

        For x = 1 To 50
            If ModGlobals.DraftTradeOffers(x).iTeam2 = 0 Then
                iRow = x
                ' Setting x to 50 lets Next step past the limit, so the scan stops at the first
                ' empty slot and only slots before it are compared for duplicates.
                x = 50
            Else
                If ModGlobals.DraftTradeOffers(x).iTeam2 = iteam2 Then
                    If sTrade = ModGlobals.DraftTradeOffers(x).sTrade Then
                        bDup = False
                    End If
                End If
            End If
        Next

        ' vbShowTrades is called only when a new offer was stored, so a repeated offer leaves both
        ' the table and the page unchanged.
        If bDup = True Then
            ModGlobals.DraftTradeOffers(iRow).iTeam1 = iTeam1
            ModGlobals.DraftTradeOffers(iRow).iTeam2 = iteam2
            ModGlobals.DraftTradeOffers(iRow).sTrade = sTrade
            ModGlobals.DraftTradeOffers(iRow).iWeTrade1 = wt1
            ModGlobals.DraftTradeOffers(iRow).iWeTrade2 = wt2
            ModGlobals.DraftTradeOffers(iRow).iWeTrade3 = wt3
            ModGlobals.DraftTradeOffers(iRow).iWeTrade4 = wt4
            ModGlobals.DraftTradeOffers(iRow).iWeTrade5 = wt5
            ModGlobals.DraftTradeOffers(iRow).iTheyTrade1 = tt1
            ModGlobals.DraftTradeOffers(iRow).iTheyTrade2 = tt2
            ModGlobals.DraftTradeOffers(iRow).iTheyTrade3 = tt3
            ModGlobals.DraftTradeOffers(iRow).iTheyTrade4 = tt4
            ModGlobals.DraftTradeOffers(iRow).iTheyTrade5 = tt5

            g_webUI.executeJavaScript("vbShowTrades()")
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected offer together with every other stored offer whose nonzero iWeTrade
    ''' values overlap any of the selected offer's iWeTrade1 to 5, and does nothing when
    ''' iCollegeDraftTradeSelected is 0 or less.
    ''' </summary>
    Public Sub UpdateTradeGrid(ByVal iRow As Integer)
        Dim x As Integer
        Dim bDel As Boolean

        If ModGlobals.iCollegeDraftTradeSelected > 0 Then

            ' Example: if the selected offer lists iWeTrade values 7 and 12, an offer listing 12
            ' is emptied and one listing 3 and 9 is kept. Zero entries are skipped because 0 marks
            ' an unused position and would otherwise match the selected offer's unused positions.
            For x = 1 To 50
                If x <> ModGlobals.iCollegeDraftTradeSelected Then
                    If ModGlobals.DraftTradeOffers(x).iTeam2 > 0 Then
                        bDel = False
                        If ModGlobals.DraftTradeOffers(x).iWeTrade1 > 0 Then
                            If ModGlobals.DraftTradeOffers(x).iWeTrade1 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade1 Or ModGlobals.DraftTradeOffers(x).iWeTrade1 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade2 Or ModGlobals.DraftTradeOffers(x).iWeTrade1 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade3 Or ModGlobals.DraftTradeOffers(x).iWeTrade1 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade4 Or ModGlobals.DraftTradeOffers(x).iWeTrade1 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade5 Then
                                bDel = True
                            End If

                        End If
                        If ModGlobals.DraftTradeOffers(x).iWeTrade2 > 0 Then
                            If ModGlobals.DraftTradeOffers(x).iWeTrade2 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade1 Or ModGlobals.DraftTradeOffers(x).iWeTrade2 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade2 Or ModGlobals.DraftTradeOffers(x).iWeTrade2 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade3 Or ModGlobals.DraftTradeOffers(x).iWeTrade2 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade4 Or ModGlobals.DraftTradeOffers(x).iWeTrade2 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade5 Then
                                bDel = True
                            End If

                        End If
                        If ModGlobals.DraftTradeOffers(x).iWeTrade3 > 0 Then
                            If ModGlobals.DraftTradeOffers(x).iWeTrade3 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade1 Or ModGlobals.DraftTradeOffers(x).iWeTrade3 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade2 Or ModGlobals.DraftTradeOffers(x).iWeTrade3 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade3 Or ModGlobals.DraftTradeOffers(x).iWeTrade3 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade4 Or ModGlobals.DraftTradeOffers(x).iWeTrade3 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade5 Then
                                bDel = True
                            End If

                        End If
                        If ModGlobals.DraftTradeOffers(x).iWeTrade4 > 0 Then
                            If ModGlobals.DraftTradeOffers(x).iWeTrade4 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade1 Or ModGlobals.DraftTradeOffers(x).iWeTrade4 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade2 Or ModGlobals.DraftTradeOffers(x).iWeTrade4 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade3 Or ModGlobals.DraftTradeOffers(x).iWeTrade4 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade4 Or ModGlobals.DraftTradeOffers(x).iWeTrade4 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade5 Then
                                bDel = True
                            End If

                        End If
                        If ModGlobals.DraftTradeOffers(x).iWeTrade5 > 0 Then
                            If ModGlobals.DraftTradeOffers(x).iWeTrade5 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade1 Or ModGlobals.DraftTradeOffers(x).iWeTrade5 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade2 Or ModGlobals.DraftTradeOffers(x).iWeTrade5 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade3 Or ModGlobals.DraftTradeOffers(x).iWeTrade5 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade4 Or ModGlobals.DraftTradeOffers(x).iWeTrade5 = ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade5 Then
                                bDel = True
                            End If

                        End If

                        ' Clearing sets iTeam2 to 0, which is the mark ShowOfferedTrade uses to
                        ' treat the slot as empty and reuse it.
                        If bDel = True Then
                            ModGlobals.DraftTradeOffers(x).iTeam1 = 0
                            ModGlobals.DraftTradeOffers(x).iTeam2 = 0
                            ModGlobals.DraftTradeOffers(x).sTrade = ""
                            ModGlobals.DraftTradeOffers(x).iWeTrade1 = 0
                            ModGlobals.DraftTradeOffers(x).iWeTrade2 = 0
                            ModGlobals.DraftTradeOffers(x).iWeTrade3 = 0
                            ModGlobals.DraftTradeOffers(x).iWeTrade4 = 0
                            ModGlobals.DraftTradeOffers(x).iWeTrade5 = 0
                            ModGlobals.DraftTradeOffers(x).iTheyTrade1 = 0
                            ModGlobals.DraftTradeOffers(x).iTheyTrade2 = 0
                            ModGlobals.DraftTradeOffers(x).iTheyTrade3 = 0
                            ModGlobals.DraftTradeOffers(x).iTheyTrade4 = 0
                            ModGlobals.DraftTradeOffers(x).iTheyTrade5 = 0

                        End If
                    End If
                End If
            Next


            ' The selected slot is cleared only after the loop, because the loop compares against
            ' its values; clearing it first would leave nothing to match.
            ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iTeam1 = 0
            ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iTeam2 = 0
            ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).sTrade = ""
            ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade1 = 0
            ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade2 = 0
            ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade3 = 0
            ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade4 = 0
            ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iWeTrade5 = 0
            ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iTheyTrade1 = 0
            ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iTheyTrade2 = 0
            ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iTheyTrade3 = 0
            ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iTheyTrade4 = 0
            ModGlobals.DraftTradeOffers(ModGlobals.iCollegeDraftTradeSelected).iTheyTrade5 = 0

        End If
    End Sub

    ''' <summary>
    ''' Fills sDraftOrder(1 to NumTeams) with TeamIDs as text: teams with PlayoffSeed 0 come first,
    ''' then seeded teams, each group ranked by clsSortedList on a two-digit losses value.
    ''' </summary>
    Public Sub SortTeams()
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim i As Integer

        Dim SortList As clsSortedList
        SortList = New clsSortedList

        ' Array.Clear sets every element to Nothing, including index 0 and any index past
        ' NumTeams, which the "0" fill below does not reach.
        Array.Clear(sDraftOrder, 0, sDraftOrder.Length)

        SortList.Clear()

        z = 1
        For i = 1 To ModGlobals.League.NumTeams
            If ModGlobals.TeamList.Item(i).PlayoffSeed = 0 Then
                ' A team with no wins and no losses gets "99", which ranks it as having more
                ' losses than any team with a real record below 99 losses.
                If ModGlobals.TeamList.Item(i).Losses = 0 And ModGlobals.TeamList.Item(i).Wins = 0 Then
                    SortList.Add(ModGlobals.TeamList.Item(i).TeamID, Format(99, "00"))
                Else
                    ' Padding to two digits makes the values compare as text in numeric order:
                    ' "09" comes before "10", while an unpadded "9" would come after "10".
                    SortList.Add(ModGlobals.TeamList.Item(i).TeamID, Format(ModGlobals.TeamList.Item(i).Losses, "00"))
                End If

                z = z + 1
            End If
        Next i

        ' DoEvents lets the Windows Forms message queue run before the sort.
        Application.DoEvents()

        SortList.Sort()

        For i = 1 To ModGlobals.League.NumTeams
            Me.sDraftOrder(i) = "0"
        Next i

        x = SortList.Count
        ' y keeps the size of the unseeded group, which is the offset where seeded teams start in
        ' sDraftOrder.
        y = SortList.Count

        ' Items are read from Count down to 1, so the item Sort leaves last gets pick 1. With 10
        ' teams and 6 unseeded, the unseeded teams fill slots 1 to 6 and the seeded teams fill 7
        ' to 10.
        For i = 1 To SortList.Count
            Me.sDraftOrder(i) = CStr(SortList.Item(x))
            x = x - 1
        Next i


        SortList.Clear()

        z = 1
        For i = 1 To ModGlobals.League.NumTeams
            If ModGlobals.TeamList.Item(i).PlayoffSeed > 0 Then
                SortList.Add(ModGlobals.TeamList.Item(i).TeamID, Format(ModGlobals.TeamList.Item(i).Losses, "00"))
                z = z + 1
            End If
        Next i

        Application.DoEvents()

        SortList.Sort()

        x = SortList.Count

        For i = 1 To SortList.Count
            Me.sDraftOrder(y + i) = CStr(SortList.Item(x))
            x = x - 1
        Next i

    End Sub


    ''' <summary>
    ''' Returns a star count of 0 to 5 for player iPId. iType 1 ranks the rookie's Credits from the
    ''' game database and iType 2 uses the loaded user's Scouted row. Any other iType, or iType 2
    ''' with no user loaded, returns 0.
    ''' </summary>
    Private Function GetStars(ByRef iPId As Integer, ByRef iType As Integer) As Integer
        Dim x As Integer
        Dim results As New List(Of Dictionary(Of String, Object))

        If iType = 1 Then
            results = g_gameDB.loadDataListSQL("SELECT Credits FROM Rookies WHERE RookieID = " & iPId)

            ' Thresholds are 2000 for 5, 1450 for 4, 1050 for 3, 600 for 2 and 0 for 1; for
            ' example Credits 1200 is below 1450 but at least 1050, so 3. A negative value matches
            ' no branch and leaves x at 0. results(0) expects the query to return at least one
            ' row.
            If results(0)("Credits") >= 2000 Then
                x = 5
            ElseIf results(0)("Credits") >= 1450 Then
                x = 4
            ElseIf results(0)("Credits") >= 1050 Then
                x = 3
            ElseIf results(0)("Credits") >= 600 Then
                x = 2
            ElseIf results(0)("Credits") >= 0 Then
                x = 1

            End If
        ElseIf iType = 2 Then
            If ModGlobals.UserLoaded > 0 Then
                ' Scouting data is kept per owner: g_ownerDB is indexed by the NonPlayerID of the
                ' loaded user.
                results = g_ownerDB(NonPlayerList.Item(ModGlobals.UserLoaded).NonPlayerID).loadDataListSQL("SELECT * FROM Scouted WHERE PlayerID = " & iPId)

                If results(0)("Scouted") = True Then
                    If results(0)("Potential") >= 2000 Then
                        x = 5
                    ElseIf results(0)("Potential") >= 1450 Then
                        x = 4
                    ElseIf results(0)("Potential") >= 1050 Then
                        x = 3
                    ElseIf results(0)("Potential") >= 600 Then
                        x = 2
                    ElseIf results(0)("Potential") >= 0 Then
                        x = 1

                    End If
                Else
                    ' For an unscouted player the stored OrigPotential is returned as is, without
                    ' the threshold mapping used for Potential.
                    x = CInt(results(0)("OrigPotential"))
                End If
            Else
                x = 0
            End If

        End If


        Return x
    End Function
End Class
