' Runs a draft lottery for a league screen and reveals its results one pick at a time. SortTeams
' fills sDraftOrder with team IDs, with unseeded teams first and playoff-seeded teams after them.
' RunLotto turns that order plus the intLottoBall entries into intPickPosition, the team ID
' holding each pick from 1 up to the league size. loadShowPick is then called repeatedly; each
' call reveals the pick in intCurrentPick and counts it down until it reports that none remain.
' loadEndLottery writes each team's pick number into its DraftRank, advances the date and leaves
' the page, so SortTeams and RunLotto must both run before any reveal.
Imports ElectricUI

Partial Public Class lottery
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Number of the next pick to reveal. loadShowPick shows this pick and then lowers it by one,
    ''' so it must start at the highest pick to be shown, and it reaches 0 once pick 1 has been
    ''' revealed. It is declared without a type, so it holds an Object.
    ''' </summary>
    Dim intCurrentPick
    ''' <summary>
    ''' Draw pool of team IDs, read at indexes 1 to 1000. The more of these entries hold a team's
    ''' ID, the more draws can land on that team.
    ''' </summary>
    Dim intLottoBall() As Integer
    ''' <summary>
    ''' Result of the lottery: entry i is the team ID that holds pick i, indexed from 1 up to the
    ''' league's team count.
    ''' </summary>
    Dim intPickPosition() As Integer
    ''' <summary>
    ''' Team IDs as strings in pre-lottery order, as SortTeams writes them. Unseeded teams come
    ''' first and playoff-seeded teams follow.
    ''' </summary>
    Dim sDraftOrder() As String
    ''' <summary>
    ''' Per draft slot, the team ID that the slot's pick goes to. Where it differs from sDraftOrder
    ''' at the same index, the reveal label adds a "[To ...]" note with that team's abbreviation.
    ''' </summary>
    Dim sUpdatedOrder() As String
    ''' <summary>
    ''' Display text per draft slot, indexed like sDraftOrder, used as the body of each pick label.
    ''' </summary>
    Dim sTeamLabel() As String

    ''' <summary>
    ''' Fills intPickPosition from sDraftOrder and intLottoBall. Each listed league size has a fixed
    ''' count N: the top iNumLottery picks are drawn from the ball pool, the remaining picks up to N
    ''' go to the undrawn teams of sDraftOrder(1..N) in that order, and picks N+1 onward copy
    ''' sDraftOrder unchanged. A team count not listed in the Select Case leaves intPickPosition as
    ''' it was.
    ''' </summary>
    Private Sub RunLotto()

        Dim i As Integer, j As Integer

        Dim x As Integer
        Dim bOK As Boolean
        Dim iNumLottery As Integer

        ' LotteryType 1 draws four picks at random; any other value draws three.
        If League.LotteryType = 1 Then
            iNumLottery = 4
        Else
            iNumLottery = 3
        End If

        ' Each Case repeats the same three steps with a different N. The split only lines up with
        ' SortTeams when exactly N teams have no playoff seed, because SortTeams places those
        ' teams in slots 1 to N.
        Select Case League.NumTeams

            ' Example with N = 16 and LotteryType 1: suppose the draws land on the teams in
            ' sDraftOrder slots 3, 1, 7 and 2. Picks 5, 6 and 7 then go to slots 4, 5 and 6, and
            ' pick 8 goes to slot 8, skipping drawn slot 7, continuing through pick 16. Picks 17
            ' to 32 copy slots 17 to 32.
            Case 32
                'lottery picks
                For i = 1 To iNumLottery  'select lottery picks 1-4
                    ' Reset so the Do loop draws at least once for this pick.
                    bOK = False
                    ' A draw is repeated until it lands on a team not yet placed, so each team can
                    ' win at most one lottery pick. The loop only ends if the pool holds an ID
                    ' that is not already in slots 1 to 16.
                    Do While bOK = False
                        x = RandomRange(1, 1000)
                        bOK = True
                        For j = 1 To 16
                            ' The scan covers every slot from 1 to 16, not just those filled so
                            ' far in this run, so an ID found anywhere in that range is rejected.
                            If intPickPosition(j) = intLottoBall(x) Then
                                bOK = False
                            End If
                        Next j
                    Loop
                    ' x still holds the accepted index here, since the loop exits right after the
                    ' draw that passed the check.
                    intPickPosition(i) = intLottoBall(x)
                Next i
                'playoff teams ordered by record
                For i = iNumLottery + 1 To 16  'select playoff picks 5-16
                    ' For each remaining pick, scan sDraftOrder from slot 1 and take the first
                    ' team not already in picks 1 to i-1. With the drawn teams skipped, the rest
                    ' keep their sDraftOrder order.
                    For j = 1 To 16
                        bOK = True
                        ' x is reused as a counter here; the drawn index from the lottery phase is
                        ' not read after this point.
                        For x = 1 To i - 1
                            ' CDbl turns the stored string into a number so it can be compared
                            ' with the Integer team IDs.
                            If CDbl(sDraftOrder(j)) = intPickPosition(x) Then
                                bOK = False
                            End If
                        Next x
                        If bOK = True Then
                            ' CShort raises an exception for a slot holding a non-numeric string
                            ' or a value outside the Short range.
                            intPickPosition(i) = CShort(sDraftOrder(j))
                            ' Setting the loop variable to its end value makes Next step past 16
                            ' and ends the scan after the first match. Without it, every later
                            ' unplaced team would overwrite this pick in turn.
                            j = 16 'exit loop
                        End If
                    Next j
                Next i
                'remaining teams already ordered
                For i = 17 To 32
                    ' Picks after 16 take no part in the draw and keep the SortTeams order one to
                    ' one.
                    intPickPosition(i) = CShort(sDraftOrder(i))
                Next i

            ' Same steps as the 32-team case with N = 14, so picks 15 to 30 copy sDraftOrder
            ' directly.
            Case 30
                'lottery picks
                For i = 1 To iNumLottery  'select lottery picks 1-4
                    bOK = False
                    Do While bOK = False
                        x = RandomRange(1, 1000)
                        bOK = True
                        For j = 1 To 14
                            If intPickPosition(j) = intLottoBall(x) Then
                                bOK = False
                            End If
                        Next j
                    Loop
                    intPickPosition(i) = intLottoBall(x)
                Next i
                'playoff teams ordered by record
                For i = iNumLottery + 1 To 14  'select playoff picks 5-14
                    For j = 1 To 14
                        bOK = True
                        For x = 1 To i - 1
                            If CDbl(sDraftOrder(j)) = intPickPosition(x) Then
                                bOK = False
                            End If
                        Next x
                        If bOK = True Then
                            intPickPosition(i) = CShort(sDraftOrder(j))
                            j = 14 'exit loop
                        End If
                    Next j
                Next i
                'remaining teams already ordered
                For i = 15 To 30
                    intPickPosition(i) = CShort(sDraftOrder(i))
                Next i

            ' N = 13; slots 14 to 29 copy straight through.
            Case 29
                'lottery picks
                For i = 1 To iNumLottery  'select lottery picks 1-4
                    bOK = False
                    Do While bOK = False
                        x = RandomRange(1, 1000)
                        bOK = True
                        For j = 1 To 13
                            If intPickPosition(j) = intLottoBall(x) Then
                                bOK = False
                            End If
                        Next j
                    Loop
                    intPickPosition(i) = intLottoBall(x)
                Next i
                'playoff teams ordered by record
                For i = iNumLottery + 1 To 13  'select playoff picks 5-13
                    For j = 1 To 13
                        bOK = True
                        For x = 1 To i - 1
                            If CDbl(sDraftOrder(j)) = intPickPosition(x) Then
                                bOK = False
                            End If
                        Next x
                        If bOK = True Then
                            intPickPosition(i) = CShort(sDraftOrder(j))
                            j = 13 'exit loop
                        End If
                    Next j
                Next i
                'remaining teams already ordered
                For i = 14 To 29
                    intPickPosition(i) = CShort(sDraftOrder(i))
                Next i

            ' N = 11; slots 12 to 27 copy straight through.
            Case 27
                'lottery picks
                For i = 1 To iNumLottery  'select lottery picks 1-3
                    bOK = False
                    Do While bOK = False
                        x = RandomRange(1, 1000)
                        bOK = True
                        For j = 1 To 11
                            If intPickPosition(j) = intLottoBall(x) Then
                                bOK = False
                            End If
                        Next j
                    Loop
                    intPickPosition(i) = intLottoBall(x)
                Next i
                'playoff teams ordered by record
                For i = iNumLottery + 1 To 11  'select playoff picks 4-11
                    For j = 1 To 11
                        bOK = True
                        For x = 1 To i - 1
                            If CDbl(sDraftOrder(j)) = intPickPosition(x) Then
                                bOK = False
                            End If
                        Next x
                        If bOK = True Then
                            intPickPosition(i) = CShort(sDraftOrder(j))
                            j = 11 'exit loop
                        End If
                    Next j
                Next i
                'remaining teams already ordered
                For i = 12 To 27
                    intPickPosition(i) = CShort(sDraftOrder(i))
                Next i

            ' N = 9; slots 10 to 25 copy straight through.
            Case 25
                'lottery picks
                For i = 1 To iNumLottery  'select lottery picks 1-3
                    bOK = False
                    Do While bOK = False
                        x = RandomRange(1, 1000)
                        bOK = True
                        For j = 1 To 9
                            If intPickPosition(j) = intLottoBall(x) Then
                                bOK = False
                            End If
                        Next j
                    Loop
                    intPickPosition(i) = intLottoBall(x)
                Next i
                'playoff teams ordered by record
                For i = iNumLottery + 1 To 9  'select playoff picks 4-9
                    For j = 1 To 9
                        bOK = True
                        For x = 1 To i - 1
                            If CDbl(sDraftOrder(j)) = intPickPosition(x) Then
                                bOK = False
                            End If
                        Next x
                        If bOK = True Then
                            intPickPosition(i) = CShort(sDraftOrder(j))
                            j = 9 'exit loop
                        End If
                    Next j
                Next i
                'remaining teams already ordered
                For i = 10 To 25
                    intPickPosition(i) = CShort(sDraftOrder(i))
                Next i

            ' N = 7; slots 8 to 23 copy straight through.
            Case 23
                'lottery picks
                For i = 1 To iNumLottery  'select lottery picks 1-3
                    bOK = False
                    Do While bOK = False
                        x = RandomRange(1, 1000)
                        bOK = True
                        For j = 1 To 7
                            If intPickPosition(j) = intLottoBall(x) Then
                                bOK = False
                            End If
                        Next j
                    Loop
                    intPickPosition(i) = intLottoBall(x)
                Next i
                'playoff teams ordered by record
                For i = iNumLottery + 1 To 7  'select playoff picks 4-7
                    For j = 1 To 7
                        bOK = True
                        For x = 1 To i - 1
                            If CDbl(sDraftOrder(j)) = intPickPosition(x) Then
                                bOK = False
                            End If
                        Next x
                        If bOK = True Then
                            intPickPosition(i) = CShort(sDraftOrder(j))
                            j = 7 'exit loop
                        End If
                    Next j
                Next i
                'remaining teams already ordered
                For i = 8 To 23
                    intPickPosition(i) = CShort(sDraftOrder(i))
                Next i

            ' N = 6; slots 7 to 22 copy straight through.
            Case 22
                'lottery picks
                For i = 1 To iNumLottery  'select lottery picks 1-3
                    bOK = False
                    Do While bOK = False
                        x = RandomRange(1, 1000)
                        bOK = True
                        For j = 1 To 6
                            If intPickPosition(j) = intLottoBall(x) Then
                                bOK = False
                            End If
                        Next j
                    Loop
                    intPickPosition(i) = intLottoBall(x)
                Next i
                'playoff teams ordered by record
                For i = iNumLottery + 1 To 6  'select playoff picks 4-6
                    For j = 1 To 6
                        bOK = True
                        For x = 1 To i - 1
                            If CDbl(sDraftOrder(j)) = intPickPosition(x) Then
                                bOK = False
                            End If
                        Next x
                        If bOK = True Then
                            intPickPosition(i) = CShort(sDraftOrder(j))
                            j = 6 'exit loop
                        End If
                    Next j
                Next i
                'remaining teams already ordered
                For i = 7 To 22
                    intPickPosition(i) = CShort(sDraftOrder(i))
                Next i

            ' N = 8, so half the league takes part and slots 9 to 16 copy straight through.
            Case 16
                'lottery picks
                For i = 1 To iNumLottery  'select lottery picks 1-3
                    bOK = False
                    Do While bOK = False
                        x = RandomRange(1, 1000)
                        bOK = True
                        For j = 1 To 8
                            If intPickPosition(j) = intLottoBall(x) Then
                                bOK = False
                            End If
                        Next j
                    Loop
                    intPickPosition(i) = intLottoBall(x)
                Next i
                'playoff teams ordered by record
                For i = iNumLottery + 1 To 8  'select playoff picks 4-8
                    For j = 1 To 8
                        bOK = True
                        For x = 1 To i - 1
                            If CDbl(sDraftOrder(j)) = intPickPosition(x) Then
                                bOK = False
                            End If
                        Next x
                        If bOK = True Then
                            intPickPosition(i) = CShort(sDraftOrder(j))
                            j = 8 'exit loop
                        End If
                    Next j
                Next i
                'remaining teams already ordered
                For i = 9 To 16
                    intPickPosition(i) = CShort(sDraftOrder(i))
                Next i

            ' N = 8, as for 16 teams; only slots 9 to 12 copy straight through.
            Case 12
                'lottery picks
                For i = 1 To iNumLottery  'select lottery picks 1-3
                    bOK = False
                    Do While bOK = False
                        x = RandomRange(1, 1000)
                        bOK = True
                        For j = 1 To 8
                            If intPickPosition(j) = intLottoBall(x) Then
                                bOK = False
                            End If
                        Next j
                    Loop
                    intPickPosition(i) = intLottoBall(x)
                Next i
                'playoff teams ordered by record
                For i = iNumLottery + 1 To 8  'select playoff picks 4-8
                    For j = 1 To 8
                        bOK = True
                        For x = 1 To i - 1
                            If CDbl(sDraftOrder(j)) = intPickPosition(x) Then
                                bOK = False
                            End If
                        Next x
                        If bOK = True Then
                            intPickPosition(i) = CShort(sDraftOrder(j))
                            j = 8 'exit loop
                        End If
                    Next j
                Next i
                'remaining teams already ordered
                For i = 9 To 12
                    intPickPosition(i) = CShort(sDraftOrder(i))
                Next i

            ' N = 6; slots 7 to 10 copy straight through.
            Case 10
                'lottery picks
                For i = 1 To iNumLottery  'select lottery picks 1-3
                    bOK = False
                    Do While bOK = False
                        x = RandomRange(1, 1000)
                        bOK = True
                        For j = 1 To 6
                            If intPickPosition(j) = intLottoBall(x) Then
                                bOK = False
                            End If
                        Next j
                    Loop
                    intPickPosition(i) = intLottoBall(x)
                Next i
                'playoff teams ordered by record
                For i = iNumLottery + 1 To 6  'select playoff picks 4-6
                    For j = 1 To 6
                        bOK = True
                        For x = 1 To i - 1
                            If CDbl(sDraftOrder(j)) = intPickPosition(x) Then
                                bOK = False
                            End If
                        Next x
                        If bOK = True Then
                            intPickPosition(i) = CShort(sDraftOrder(j))
                            j = 6 'exit loop
                        End If
                    Next j
                Next i
                'remaining teams already ordered
                For i = 7 To 10
                    intPickPosition(i) = CShort(sDraftOrder(i))
                Next i

            ' N = 4. With LotteryType 1 all four picks are drawn and the loop over picks
            ' iNumLottery+1 to 4 runs zero times. With three drawn, pick 4 goes to the one
            ' remaining team.
            Case 8
                'lottery picks
                For i = 1 To iNumLottery  'select lottery picks 1-3
                    bOK = False
                    Do While bOK = False
                        x = RandomRange(1, 1000)
                        bOK = True
                        For j = 1 To 4
                            If intPickPosition(j) = intLottoBall(x) Then
                                bOK = False
                            End If
                        Next j
                    Loop
                    intPickPosition(i) = intLottoBall(x)
                Next i
                'playoff teams ordered by record
                For i = iNumLottery + 1 To 4  'select playoff pick 4
                    For j = 1 To 4
                        bOK = True
                        For x = 1 To i - 1
                            If CDbl(sDraftOrder(j)) = intPickPosition(x) Then
                                bOK = False
                            End If
                        Next x
                        If bOK = True Then
                            intPickPosition(i) = CShort(sDraftOrder(j))
                            j = 4 'exit loop
                        End If
                    Next j
                Next i
                'remaining teams already ordered
                For i = 5 To 8
                    intPickPosition(i) = CShort(sDraftOrder(i))
                Next i

        End Select

    End Sub

    ''' <summary>
    ''' Reveals one pick on the page and returns a dictionary whose "proceed" entry says whether
    ''' more remain. Images sit on a 4-by-4 grid: (pick - 1) Mod 4 picks left 76, 232, 388 or 544,
    ''' and (pick - 1) \ 4 picks top 272, 472, 672 or 872. So pick 7 lands at top 472, left 388, and
    ''' picks above 16 add no image. jsonObj is not read.
    ''' </summary>
    Public Function loadShowPick(ByVal webui As WebUI, jsonObj As Object)

        Dim returnValue = New Dictionary(Of String, Object)()
        Dim iDraftPick As Integer
        Dim sHTML As String
        Dim i As Integer

        ' GetDraftPicks(1) of the team holding the current pick is used as a TeamList index, and
        ' that team's logo is drawn over the envelope.
        iDraftPick = TeamList.Item(intPickPosition(intCurrentPick)).GetDraftPicks(1)
        sHTML = ""
        ' Each branch places an envelope image and, at the same corner, a 100-pixel-wide logo.
        If intCurrentPick = 1 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 272px; left: 76px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 272px; left: 76px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 2 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 272px; left: 232px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 272px; left: 232px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 3 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 272px; left: 388px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 272px; left: 388px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 4 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 272px; left: 544px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 272px; left: 544px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 5 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 472px; left: 76px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 472px; left: 76px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 6 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 472px; left: 232px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 472px; left: 232px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 7 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 472px; left: 388px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 472px; left: 388px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 8 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 472px; left: 544px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 472px; left: 544px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 9 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 672px; left: 76px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 672px; left: 76px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 10 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 672px; left: 232px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 672px; left: 232px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 11 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 672px; left: 388px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 672px; left: 388px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 12 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 672px; left: 544px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 672px; left: 544px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 13 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 872px; left: 76px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 872px; left: 76px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 14 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 872px; left: 232px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 872px; left: 232px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 15 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 872px; left: 388px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 872px; left: 388px; width:100px; height 100px'>"
        ElseIf intCurrentPick = 16 Then
            sHTML = sHTML & "<img src=app://html/images/lottery/pickedenvelope.png style='position: fixed; top: 872px; left: 544px'>"
            sHTML = sHTML & "<img src=disk://graphics/logos/" & TeamList.Item(iDraftPick).GetLogoPath & " style='position: fixed; top: 872px; left: 544px; width:100px; height 100px'>"
        End If
        ' If(sHTML, "") only replaces Nothing; after the branches above, sHTML is at worst the
        ' empty string.
        webui.html("#podiums", If(sHTML, ""), True)

        ' Finds the pre-lottery slot of the team that won this pick and rewrites that slot's
        ' label. Only slots 1 to 16 are searched, so a team in a later slot gets no label update.
        For i = 1 To 16
            If intPickPosition(intCurrentPick) = CShort(sDraftOrder(i)) Then
                sHTML = "<div class='ui label' style='width:225px; color:#333333; background-color:#999999'>"
                sHTML = sHTML & "<img src='disk://graphics/logos/" & TeamList.Item(sDraftOrder(i)).GetLogoPath & "'>"
                ' When sUpdatedOrder names the same team as sDraftOrder for this slot, the plain
                ' label is shown; otherwise the receiving team's abbreviation is appended.
                If sDraftOrder(i) = sUpdatedOrder(i) Then
                    sHTML = sHTML & sTeamLabel(i)
                Else
                    sHTML = sHTML & sTeamLabel(i) & " [To " & TeamList.Item(sUpdatedOrder(i)).GetTeamAbbrev & "]"
                End If
                sHTML = sHTML & "</div>"

                ' The element id is built from the slot index, for example #picklabel5 for slot 5.
                webui.html("#picklabel" & i, If(sHTML, ""), False)
            End If
        Next

        ' Counting down means picks are revealed from the highest toward pick 1. The call that
        ' reveals pick 1 returns "N" to end the reveal.
        intCurrentPick = intCurrentPick - 1
        If intCurrentPick = 0 Then
            returnValue.Add("proceed", "N")
        Else
            returnValue.Add("proceed", "Y")
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' Commits the lottery result and leaves the lottery page. Returns Nothing; jsonObj is not
    ''' read.
    ''' </summary>
    Public Function loadEndLottery(ByVal webui As WebUI, jsonObj As Object)
        Dim i As Integer

        For i = 1 To League.NumTeams
            ' Each team's DraftRank becomes the pick it holds, so the team in intPickPosition(1)
            ' gets rank 1. This runs to League.NumTeams, so every slot must hold a valid team ID,
            ' which RunLotto writes only for the listed league sizes.
            TeamList.Item(intPickPosition(i)).DraftRank = i
        Next

        ' The date is advanced only after all ranks are written.
        AdvanceDate(10)

        EmptyBackStack = True
        ' A positive UserLoaded whose NonPlayerList entry has a TeamID above 0 goes to
        ' dashboard.html, and a positive one without such a TeamID goes to office.html. A
        ' UserLoaded of 0 goes to commishoffice.html, and a negative value navigates nowhere.
        If UserLoaded > 0 Then
            If NonPlayerList.Item(UserLoaded).TeamID > 0 Then
                webui.GoToPage("dashboard.html", True)
            Else
                webui.GoToPage("office.html", True)
            End If
        ElseIf UserLoaded = 0 Then
            webui.GoToPage("commishoffice.html", True)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Builds sDraftOrder in two groups: teams with PlayoffSeed 0 fill slots 1 to k, then seeded
    ''' teams fill slots k+1 onward, where k is the count of unseeded teams. Each group is added to
    ''' a clsSortedList with its team ID and a two-digit loss count, sorted, and read back from its
    ''' last item to its first.
    ''' </summary>
    Sub SortTeams()

        Dim i As Integer, j As Integer
        Dim key As Integer
        Dim TempSortList As New clsSortedList
        Dim iFirstIndex As Integer

        ' sDraftOrder must already be allocated; reading Length on an unallocated array throws
        ' before anything is sorted.
        Array.Clear(sDraftOrder, 0, sDraftOrder.Length)
        TempSortList.Clear()

        i = 1 'sort non-playoff teams by record
        For j = 1 To League.NumTeams
            If TeamList.Item(j).PlayoffSeed = 0 Then
                ' Format with "00" pads losses to two digits, so 7 becomes "07" and text
                ' comparison of counts 0 to 99 agrees with numeric order. A count of 100 or more
                ' has three digits.
                Call TempSortList.Add(TeamList.Item(j).TeamID, Format(TeamList.Item(j).Losses, "00"))
                i = i + 1
            End If
        Next j
        ' Application.DoEvents lets pending window messages run before the sort.
        Application.DoEvents()
        TempSortList.Sort()

        For j = 1 To League.NumTeams
            ' Every slot up to NumTeams gets "0", so any slot not overwritten below still converts
            ' to a number in RunLotto.
            sDraftOrder(j) = "0"
        Next j
        ' Reading from Count down to 1 reverses the list's sorted order into slots 1 to Count.
        ' With 14 unseeded teams, slot 1 gets item 14 and slot 14 gets item 1.
        key = TempSortList.Count
        ' Keeps the number of unseeded teams placed so that the seeded group starts right after
        ' them.
        iFirstIndex = TempSortList.Count
        For j = 1 To TempSortList.Count
            sDraftOrder(j) = TempSortList.Item(key)
            key = key - 1
        Next j
        ' Cleared so the seeded teams are sorted on their own rather than mixed with the unseeded
        ' ones.
        TempSortList.Clear()

        i = 1 'sort playoff teams by record
        For j = 1 To League.NumTeams
            ' Only teams with a positive PlayoffSeed are taken here, so each team lands in exactly
            ' one of the two groups.
            If TeamList.Item(j).PlayoffSeed > 0 Then
                Call TempSortList.Add(TeamList.Item(j).TeamID, Format(TeamList.Item(j).Losses, "00"))
                i = i + 1
            End If
        Next j
        Application.DoEvents()
        TempSortList.Sort()

        key = TempSortList.Count
        For j = 1 To TempSortList.Count
            ' Offsetting by iFirstIndex continues after the unseeded group. With 14 unseeded
            ' teams, the seeded item read first, item Count, lands in slot 15.
            sDraftOrder(CInt(iFirstIndex + j)) = TempSortList.Item(key)
            key = key - 1
        Next j

    End Sub

End Class
