' Builds the day schedule page for one league and one day. loadDisplayDay reads the day and league
' from the page's JSON data, picks which of that day's scheduled games belong to the loaded
' league, and writes one HTML card per game into the elements gamegrid1 to gamegrid16 through
' webui.html. A first pass stores the chosen GameNo values in iGames. A second pass over the same
' schedule list draws a card each time it reaches the next stored GameNo, so both passes must walk
' the games in the same order. The same league filter is applied again to the previous day for the
' Yesterday's Scores strip. When the viewed day is the current playable day and no game on it has
' a zero score, the method calls CheckEndSimDay and reloads the page.
Imports ElectricUI

Partial Public Class dayschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Reads iLG and iDate into the shared fields iLgLoaded and intDay4Sim, which every later step
    ''' reads, so the page must send both values. The returned Dictionary carries only the playsim
    ''' flag; all markup goes to the page through webui.html instead of through the return value.
    ''' </summary>
    Public Function loadDisplayDay(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim dICT As New Dictionary(Of String, Object)

        ' iLgLoaded selects the league filter: 1 and 2 pick home TeamID ranges 1-32 and 33-64
        ' below, and any other value takes the branch keyed on League.TeamLoaded.
        iLgLoaded = HelperLib.getValueFromJSDataObject(jsonObj, "iLG", Nothing)
        ' intDay4Sim is used directly as the index into ScheduleList; the Yesterday's Scores
        ' section later uses the day before it.
        intDay4Sim = HelperLib.getValueFromJSDataObject(jsonObj, "iDate", Nothing)

        Dim blPlayIt As Boolean
        ' Play controls are offered only when the viewed day equals intCurrentDay and lies in
        ' 14-26 or 120-352. For example, day 100 with intCurrentDay 100 falls in the 27-119 gap
        ' and gets False, while day 20 with intCurrentDay 20 gets True.
        If intDay4Sim <> intCurrentDay Or intDay4Sim > 352 Or intDay4Sim < 14 Or (intDay4Sim > 26 And intDay4Sim < 120) Then
            blPlayIt = False
        Else
            blPlayIt = True
        End If
        ' In a league where League.IsMPLeague is True, any UserLoaded above zero turns play
        ' controls off whatever the day.
        If League.IsMPLeague = True And UserLoaded > 0 Then
            blPlayIt = False
        End If

        ' FixChances is reset to 0 on every day load, before any card is built.
        FixChances = 0

        Dim blLoadedIt As Boolean = False
        ' intCount first counts qualifying games in the first pass, then is reused as the iGames
        ' slot and grid number in the second pass.
        Dim intCount As Integer = 0
        Dim intg As Integer
        Dim gx As Integer
        Dim i As Integer
        Dim j As Integer
        Dim dow As Integer
        Dim intWeek As Integer
        Dim intCount2 As Integer

        ' iGames holds the GameNo of each game to show, in display order, with slot n matching
        ' gamegrid n. Clearing slots 1-16 keeps a previously viewed day's numbers out of the
        ' second pass's match.
        For intg = 1 To 16
            iGames(intg) = 0
        Next

        ' First pass, days 1-352 only. A game qualifies when both team indexes are within TeamList
        ' and the home team passes the league test, or when both indexes are past TeamList.Count
        ' and league 1 is loaded. Qualifying GameNo values fill iGames from slot 1 in schedule
        ' order.
        If intDay4Sim >= 1 And intDay4Sim <= 352 Then
            For i = 1 To ScheduleList(intDay4Sim).Count
                If ScheduleList(intDay4Sim).Item(i).Home > 0 And ScheduleList(intDay4Sim).Item(i).Visitor > 0 And _
                    ScheduleList(intDay4Sim).Item(i).Home <= TeamList.Count And ScheduleList(intDay4Sim).Item(i).Visitor <= TeamList.Count Then
                    ' League 1 tests only the home team's TeamID; the visitor's TeamID is not
                    ' checked.
                    If iLgLoaded = 1 Then
                        If TeamList.Item(ScheduleList(intDay4Sim).Item(i).Home).TeamID <= 32 Then
                            intCount = intCount + 1
                            iGames(intCount) = ScheduleList(intDay4Sim).Item(i).GameNo
                        End If
                    ElseIf iLgLoaded = 2 Then
                        ' League 2 keeps games whose home TeamID is 33 to 64.
                        If TeamList.Item(ScheduleList(intDay4Sim).Item(i).Home).TeamID > 32 And TeamList.Item(ScheduleList(intDay4Sim).Item(i).Home).TeamID <= 64 Then
                            intCount = intCount + 1
                            iGames(intCount) = ScheduleList(intDay4Sim).Item(i).GameNo
                        End If
                    Else
                        ' intCount2 is a group number derived from League.TeamLoaded in blocks of
                        ' 8. TeamLoaded 65 to 72 gives 1, and 73 gives Int(8 / 8) + 1 = 2. A game
                        ' is kept only when both teams' GetEuroDivision value minus 12 equals
                        ' intCount2.
                        intCount2 = Int((League.TeamLoaded - 65) / 8) + 1
                        If TeamList.Item(ScheduleList(intDay4Sim).Item(i).Home).TeamID > 64 Then
                            ' j is the day modulo 7, so before day 335 only remainders 5 and 6
                            ' pass. Day 19 gives intWeek 2 and j 5 and passes; day 18 gives j 4
                            ' and is skipped.
                            intWeek = Int(intDay4Sim / 7)
                            j = intDay4Sim - (7 * intWeek)
                            If GetEuroDivision(ScheduleList(intDay4Sim).Item(i).Home) - 12 = intCount2 And GetEuroDivision(ScheduleList(intDay4Sim).Item(i).Visitor) - 12 = intCount2 Then
                                If j >= 5 Or intDay4Sim >= 335 Then
                                    intCount = intCount + 1
                                    iGames(intCount) = ScheduleList(intDay4Sim).Item(i).GameNo
                                End If
                            End If
                        End If
                    End If
                ElseIf ScheduleList(intDay4Sim).Item(i).Home > TeamList.Count And ScheduleList(intDay4Sim).Item(i).Visitor > TeamList.Count Then
                    ' When both team indexes lie past TeamList.Count, the game is listed for
                    ' league 1 with no further team test, and it is never listed for any other
                    ' league.
                    If iLgLoaded = 1 Then
                        intCount = intCount + 1
                        iGames(intCount) = ScheduleList(intDay4Sim).Item(i).GameNo
                    End If
                End If
            Next
        End If

        ' g_iPageLoad is left at 1 on every call, whichever path follows.
        g_iPageLoad = 0
        g_iPageLoad = 1
        ' Second pass, over the same day range as the first. blLoadedIt starts True and is cleared
        ' by any unplayed game. intCount walks iGames and names the target grid, and gx counts the
        ' filled grids plus one, so the clearing loop starts after the last card.
        If intDay4Sim >= 1 And intDay4Sim <= 352 Then
            blLoadedIt = True
            intCount = 1
            gx = 1

                    ' On day 242, league 1 shows the two All-Star contest cards in grids 1 and 2
                    ' instead of games, and gx = 3 leaves grids 3 to 16 to be cleared below. The
                    ' Results buttons are enabled only once GameDate has passed 242.
                    If iLgLoaded = 1 And League.GameDate > 242 And intDay4Sim = 242 Then
                        'HAPPY FEB BREAK
                        Dim strGameDisp2 As String = ""

                        ' This card and the one for #gamegrid2 differ from the waiting branch
                        ' below only in that their Results buttons lack the disabled class. The
                        ' button ids btnshowaswdunk and btnshowaswthree are the same in both
                        ' branches.
                        strGameDisp2 = "<table class='ui compact inverted table' style='width: 100%;'>"
                        strGameDisp2 = strGameDisp2 + "<thead>"
                        strGameDisp2 = strGameDisp2 + "<tr><th width='25%'></th><th width='60%'></th><th width='15%'><h5></h5></th></tr>"
                        strGameDisp2 = strGameDisp2 + "</thead>"
                        strGameDisp2 = strGameDisp2 + "<tbody>"
                        strGameDisp2 = strGameDisp2 + "<tr><td><img height=40 width=40 src=disk://graphics/logos/" + League.GetLeagueLogoPath(1) + "></td><td><label><b>All-Star Weekend</b></label><br /><label style='font-size:11px'>Slam Dunk Contest</label></td><td></td></tr>"
                        strGameDisp2 = strGameDisp2 + "<tr><td></td><td><button class='ui ddspb-orange button' id='btnshowaswdunk'>Results</button></td><td></td></tr>"
                        strGameDisp2 = strGameDisp2 + "</table><p></p>"
                        webui.html("#gamegrid1", If(strGameDisp2, ""), False)

                        strGameDisp2 = ""
                        strGameDisp2 = "<table class='ui compact inverted table' style='width: 100%;'>"
                        strGameDisp2 = strGameDisp2 + "<thead>"
                        strGameDisp2 = strGameDisp2 + "<tr><th width='25%'></th><th width='60%'></th><th width='15%'><h5></h5></th></tr>"
                        strGameDisp2 = strGameDisp2 + "</thead>"
                        strGameDisp2 = strGameDisp2 + "<tbody>"
                        strGameDisp2 = strGameDisp2 + "<tr><td><img height=40 width=40 src=disk://graphics/logos/" + League.GetLeagueLogoPath(1) + "></td><td><label><b>All-Star Weekend</b></label><br /><label style='font-size:11px'> 3-Point Contest</label></td><td></td></tr>"
                        strGameDisp2 = strGameDisp2 + "<tr><td></td><td><button class='ui ddspb-orange button' id='btnshowaswthree'>Results</button></td><td></td></tr>"
                        strGameDisp2 = strGameDisp2 + "</table><p></p>"
                        webui.html("#gamegrid2", If(strGameDisp2, ""), False)
                        gx = 3
                    ElseIf iLgLoaded = 1 And League.GameDate <= 242 And intDay4Sim = 242 Then
                        'WAITING FOR THE BREAK!!
                        Dim strGameDisp2 As String = ""
                        strGameDisp2 = "<table class='ui compact inverted table' style='width: 100%;'>"
                        strGameDisp2 = strGameDisp2 + "<thead>"
                        strGameDisp2 = strGameDisp2 + "<tr><th width='25%'></th><th width='60%'></th><th width='15%'><h5></h5></th></tr>"
                        strGameDisp2 = strGameDisp2 + "</thead>"
                        strGameDisp2 = strGameDisp2 + "<tbody>"
                        strGameDisp2 = strGameDisp2 + "<tr><td><img height=40 width=40 src=disk://graphics/logos/" + League.GetLeagueLogoPath(1) + "></td><td><label><b>All-Star Weekend</b></label><br /><label style='font-size:11px'>Slam Dunk Contest</label></td><td></td></tr>"
                        strGameDisp2 = strGameDisp2 + "<tr><td></td><td><button class='ui ddspb-orange disabled button' id='btnshowaswdunk'>Results</button></td><td></td></tr>"
                        strGameDisp2 = strGameDisp2 + "</table><p></p>"
                        webui.html("#gamegrid1", If(strGameDisp2, ""), False)

                        strGameDisp2 = ""
                        strGameDisp2 = "<table class='ui compact inverted table' style='width: 100%;'>"
                        strGameDisp2 = strGameDisp2 + "<thead>"
                        strGameDisp2 = strGameDisp2 + "<tr><th width='25%'></th><th width='60%'></th><th width='15%'><h5></h5></th></tr>"
                        strGameDisp2 = strGameDisp2 + "</thead>"
                        strGameDisp2 = strGameDisp2 + "<tbody>"
                        strGameDisp2 = strGameDisp2 + "<tr><td><img height=40 width=40 src=disk://graphics/logos/" + League.GetLeagueLogoPath(1) + "></td><td><label><b>All-Star Weekend</b></label><br /><label style='font-size:11px'> 3-Point Contest</label></td><td></td></tr>"
                        strGameDisp2 = strGameDisp2 + "<tr><td></td><td><button class='ui ddspb-orange disabled button' id='btnshowaswthree'>Results</button></td><td></td></tr>"
                        strGameDisp2 = strGameDisp2 + "</table><p></p>"
                        webui.html("#gamegrid2", If(strGameDisp2, ""), False)
                        gx = 3
                    Else
                        ' Walks every game of the day, not only the filtered ones. The PlayWatch
                        ' and blLoadedIt steps therefore see games of all leagues, while cards are
                        ' drawn only for GameNo values found in iGames.
                        For i = 1 To ScheduleList(intDay4Sim).Count
                        With ScheduleList(intDay4Sim).Item(i)
                        If .Home > 0 And .Visitor > 0 Then
                            ' A zero in either score counts the game as unplayed. That keeps
                            ' blLoadedIt False, which stops the end-of-day call at the bottom of
                            ' the method.
                            If .HomeScore = 0 Or .VisitorScore = 0 Then
                                blLoadedIt = False
                                ' With AutoSim on, PlayWatch keeps the value it already had.
                                ' Otherwise it is switched on for a game whose home or visitor
                                ' index in 1-136 is a HumanOwned team, and it is never switched
                                ' off here.
                                If League.AutoSim = True Then
                                    If .PlayWatch = True Then
                                        .PlayWatch = True
                                    Else
                                        .PlayWatch = False
                                    End If
                                Else
                                    If .Home > 0 And .Home <= 136 Then
                                        If TeamList.Item(.Home).HumanOwned = True Then
                                            .PlayWatch = True
                                        End If
                                    End If
                                    If .Visitor > 0 And .Visitor <= 136 Then
                                        If TeamList.Item(.Visitor).HumanOwned = True Then
                                            .PlayWatch = True
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        Dim blSkipCheck As Boolean
                        Dim blHighGame As Boolean

                        ' blSkipCheck decides whether an unplayed card shows the Game Preview
                        ' icon. It is False for any team index above 500 or while League.GameDate
                        ' is below 120, and True otherwise; for example, GameDate 150 with indexes
                        ' 3 and 7 gives True.
                        If .Home > 500 Or .Visitor > 500 Then
                            blSkipCheck = False
                        ElseIf League.GameDate < 120 Then
                            blSkipCheck = False
                        Else
                            blSkipCheck = True
                        End If

                        ' A card is drawn only when this game's GameNo is the next one in iGames,
                        ' so cards appear in first-pass order. Games that failed the league filter
                        ' fall through without advancing intCount.
                        If .GameNo = iGames(intCount) Then
                            ' blHighGame marks a game with a HumanOwned team and turns the header
                            ' ball icon orange. A Home index below 500 reads TeamList directly;
                            ' otherwise both indexes are shifted down by 468 into SummerTeamList.
                            If .Home < 500 Then
                                If TeamList.Item(.Visitor).HumanOwned = True Or TeamList.Item(.Home).HumanOwned = True Then
                                    blHighGame = True
                                Else
                                    blHighGame = False
                                End If
                            Else
                                If SummerTeamList.Item(.Visitor - 468).HumanOwned = True Or SummerTeamList.Item(.Home - 468).HumanOwned = True Then
                                    blHighGame = True
                                Else
                                    blHighGame = False
                                End If
                            End If

                            'GID IT UP!!
                            Dim strGameDisp As String = ""

                            ' Both scores zero selects the unplayed layout: a header with the ball
                            ' icon, an optional Play/Watch checkbox and preview icon, then the two
                            ' teams' records. Any other score pair, including a single zero, takes
                            ' the FINAL layout.
                            If .VisitorScore = 0 And .HomeScore = 0 Then
                                strGameDisp = "<table class='ui inverted compact table' style='width: 100%;'>"
                                strGameDisp = strGameDisp + "<thead>"
                                ' The checkbox appears only when blPlayIt is True. The ids
                                ' chk-play and preview end in intCount, so each control names its
                                ' grid slot; for example, chk-play3 sits in gamegrid3.
                                If blPlayIt = True Then
                                    ' With blSkipCheck True the third column holds the Game
                                    ' Preview icon. The four variants under it differ only in the
                                    ' orange class from blHighGame and the checked state from
                                    ' PlayWatch.
                                    If blSkipCheck = True Then
                                        If blHighGame = True Then
                                            If .PlayWatch = True Then
                                                strGameDisp = strGameDisp + "<tr><th width='25%'><i class='orange basketball ball icon'></i></th><th width='60%'><div class='ui checked checkbox playsimgame' id='chk-play" & intCount & "'><input type='checkbox' checked=''><label style='color:#F3F4F4'>Play/Watch</label></th><th width='15%'><div data-tooltip='Game Preview' data-position='top left' data-inverted=''><i class='file alternate outline icon' id='preview" & intCount & "'></i></div></th></tr>"
                                            Else
                                                strGameDisp = strGameDisp + "<tr><th width='25%'><i class='orange basketball ball icon'></i></th><th width='60%'><div class='ui checkbox playsimgame' id='chk-play" & intCount & "'><input type='checkbox'><label style='color:#F3F4F4'>Play/Watch</label></th><th width='15%'><div data-tooltip='Game Preview' data-position='top left' data-inverted=''><i class='file alternate outline icon' id='preview" & intCount & "'></i></div></th></tr>"
                                            End If
                                        Else
                                            If .PlayWatch = True Then
                                                strGameDisp = strGameDisp + "<tr><th width='25%'><i class='basketball ball icon'></i></th><th width='60%'><div class='ui checked checkbox playsimgame' id='chk-play" & intCount & "'><input type='checkbox' checked=''><label style='color:#F3F4F4'>Play/Watch</label></th><th width='15%'><div data-tooltip='Game Preview' data-position='top left' data-inverted=''><i class='file alternate outline icon' id='preview" & intCount & "'></i></div></th></tr>"
                                            Else
                                                strGameDisp = strGameDisp + "<tr><th width='25%'><i class='basketball ball icon'></i></th><th width='60%'><div class='ui checkbox playsimgame' id='chk-play" & intCount & "'><input type='checkbox'><label style='color:#F3F4F4'>Play/Watch</label></th><th width='15%'><div data-tooltip='Game Preview' data-position='top left' data-inverted=''><i class='file alternate outline icon' id='preview" & intCount & "'></i></div></th></tr>"
                                            End If
                                        End If
                                    Else
                                        ' These are the same four variants, with an empty third
                                        ' column instead of the preview icon.
                                        If blHighGame = True Then
                                            If .PlayWatch = True Then
                                                strGameDisp = strGameDisp + "<tr><th width='25%'><i class='orange basketball ball icon'></i></th><th width='60%'><div class='ui checked checkbox playsimgame' id='chk-play" & intCount & "'><input type='checkbox' checked=''><label style='color:#F3F4F4'>Play/Watch</label></th><th width='15%'></th></tr>"
                                            Else
                                                strGameDisp = strGameDisp + "<tr><th width='25%'><i class='orange basketball ball icon'></i></th><th width='60%'><div class='ui checkbox playsimgame' id='chk-play" & intCount & "'><input type='checkbox'><label style='color:#F3F4F4'>Play/Watch</label></th><th width='15%'></th></tr>"
                                            End If
                                        Else
                                            If .PlayWatch = True Then
                                                strGameDisp = strGameDisp + "<tr><th width='25%'><i class='basketball ball icon'></i></th><th width='60%'><div class='ui checked checkbox playsimgame' id='chk-play" & intCount & "'><input type='checkbox' checked=''><label style='color:#F3F4F4'>Play/Watch</label></th><th width='15%'></th></tr>"
                                            Else
                                                strGameDisp = strGameDisp + "<tr><th width='25%'><i class='basketball ball icon'></i></th><th width='60%'><div class='ui checkbox playsimgame' id='chk-play" & intCount & "'><input type='checkbox'><label style='color:#F3F4F4'>Play/Watch</label></th><th width='15%'></th></tr>"
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Without play controls the header keeps only the ball icon,
                                    ' orange when blHighGame is True.
                                    If blHighGame = True Then
                                        strGameDisp = strGameDisp + "<tr><th width='25%'><i class='orange basketball ball icon'></i></th><th width='60%'></th><th width='15%'></th></tr>"
                                    Else
                                        strGameDisp = strGameDisp + "<tr><th width='25%'><i class='basketball ball icon'></i></th><th width='60%'></th><th width='15%'></th></tr>"
                                    End If
                                End If
                                strGameDisp = strGameDisp + "</thead>"
                                strGameDisp = strGameDisp + "<tbody>"

                                ' Leagues 1 and 2 show a record chosen by the viewed day. Below
                                ' day 120 it reads Wins and Losses from SummerTeamList at the same
                                ' index as TeamList, with no 468 shift. Below day 299 it shows the
                                ' overall record with the away or home split, and from day 299 it
                                ' shows PlayoffWins.
                                If iLgLoaded <= 2 Then
                                    If .Home < 500 Then
                                        If intDay4Sim < 120 Then
                                            strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Visitor).GetTeamName & "</b></label><br /><label style='font-size:11px'>(" & SummerTeamList.Item(.Visitor).Wins & "-" & SummerTeamList.Item(.Visitor).Losses & ")</label></td><td></td></tr>"
                                            strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Home).GetTeamName & "</b></label><br /><label style='font-size:11px'>(" & SummerTeamList.Item(.Home).Wins & "-" & SummerTeamList.Item(.Home).Losses & ")</label></td><td></td></tr>"
                                        ElseIf intDay4Sim < 299 Then
                                            strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Visitor).GetTeamName & "</b></label><br /><label style='font-size:11px'>(" & TeamList.Item(.Visitor).Wins & "-" & TeamList.Item(.Visitor).Losses & ", " & TeamList.Item(.Visitor).AwayWins & "-" & TeamList.Item(.Visitor).AwayLosses & " Away)</label></td><td></td></tr>"
                                            strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Home).GetTeamName & "</b></label><br /><label style='font-size:11px'>(" & TeamList.Item(.Home).Wins & "-" & TeamList.Item(.Home).Losses & ", " & TeamList.Item(.Home).HomeWins & "-" & TeamList.Item(.Home).HomeLosses & " Home)</label></td><td></td></tr>"
                                        Else
                                            strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Visitor).GetTeamName & "</b></label><br /><label style='font-size:11px'>(" & TeamList.Item(.Visitor).PlayoffWins & ")</label></td><td></td></tr>"
                                            strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Home).GetTeamName & "</b></label><br /><label style='font-size:11px'>(" & TeamList.Item(.Home).PlayoffWins & ")</label></td><td></td></tr>"
                                        End If
                                    Else
                                        ' A Home index of 500 or more reads names and logos from
                                        ' SummerTeamList at index minus 468, so index 470 reads
                                        ' item 2. The record label is left empty.
                                        strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & SummerTeamList.Item(.Visitor - 468).GetLogoPath() & "'></td><td><label><b>" & SummerTeamList.Item(.Visitor - 468).GetTeamName & "</b></label><br /><label style='font-size:11px'>" & "</label></td><td></td></tr>"
                                        strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & SummerTeamList.Item(.Home - 468).GetLogoPath() & "'></td><td><label><b>" & SummerTeamList.Item(.Home - 468).GetTeamName & "</b></label><br /><label style='font-size:11px'>" & "</label></td><td></td></tr>"
                                    End If
                                Else
                                    ' Other leagues show city names. Here j is the day modulo 7
                                    ' plus 2, so j > 5 holds for remainders 4 to 6. Day 18 gives
                                    ' dow 2 and j 6 and shows DivWins-DivLosses; day 17 gives j 5
                                    ' and shows ConfWins-ConfLosses. From day 335 on, PlayoffWins
                                    ' replaces both.
                                    dow = Int(intDay4Sim / 7)
                                    j = intDay4Sim - (7 * dow) + 2

                                    If j > 5 Or intDay4Sim >= 335 Then
                                        If intDay4Sim < 335 Then
                                            strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Visitor).GetCityName & "</b></label><br /><label style='font-size:11px'>(" & TeamList.Item(.Visitor).DivWins & "-" & TeamList.Item(.Visitor).DivLosses & ")</label></td><td></td></tr>"
                                            strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Home).GetCityName & "</b></label><br /><label style='font-size:11px'>(" & TeamList.Item(.Home).DivWins & "-" & TeamList.Item(.Home).DivLosses & ")</label></td><td></td></tr>"
                                        Else
                                            strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Visitor).GetCityName & "</b></label><br /><label style='font-size:11px'>(" & TeamList.Item(.Visitor).PlayoffWins & ")</label></td><td></td></tr>"
                                            strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Home).GetCityName & "</b></label><br /><label style='font-size:11px'>(" & TeamList.Item(.Home).PlayoffWins & ")</label></td><td></td></tr>"
                                        End If
                                    Else
                                        strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Visitor).GetCityName & "</b></label><br /><label style='font-size:11px'>(" & TeamList.Item(.Visitor).ConfWins & "-" & TeamList.Item(.Visitor).ConfLosses & ")</label></td><td></td></tr>"
                                        strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Home).GetCityName & "</b></label><br /><label style='font-size:11px'>(" & TeamList.Item(.Home).ConfWins & "-" & TeamList.Item(.Home).ConfLosses & ")</label></td><td></td></tr>"
                                    End If
                                End If
                                strGameDisp = strGameDisp + "</tbody>"
                            Else
                                ' A played game gets a header reading FINAL, or FINAL (OT) with a
                                ' wider first column when HomeQOT or VisitorQOT is above zero. The
                                ' header also holds a Boxscore link whose boxscoreID attribute
                                ' carries the GameNo.
                                strGameDisp = "<table class='ui compact inverted table' style='width: 100%;'>"
                                strGameDisp = strGameDisp + "<thead>"
                                If .HomeQOT > 0 Or .VisitorQOT > 0 Then
                                    strGameDisp = strGameDisp + "<tr><th width='35%'>FINAL (OT)</th><th width='50%'></th><th width='15%'><h5><a boxscoreID = " & .GameNo & " class='boxscore-link'>Boxscore</a></h5></th></tr>"
                                Else
                                    strGameDisp = strGameDisp + "<tr><th width='25%'>FINAL</th><th width='60%'></th><th width='15%'><h5><a boxscoreID = " & .GameNo & " class='boxscore-link'>Boxscore</a></h5></th></tr>"
                                End If
                                strGameDisp = strGameDisp + "</thead>"
                                strGameDisp = strGameDisp + "<tbody>"

                                ' Final scores are shown beside city and team names. The team
                                ' lookup again switches to SummerTeamList at index minus 468 when
                                ' Home is 500 or more.
                                If .Home < 500 Then
                                    strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Visitor).GetCityName & "</b></label><br /><label style='font-size:11px'>" & TeamList.Item(.Visitor).GetTeamName & "</label></td><td><h2>" & .VisitorScore & "</h2></td></tr>"
                                    strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath() & "'></td><td><label><b>" & TeamList.Item(.Home).GetCityName & "</b></label><br /><label style='font-size:11px'>" & TeamList.Item(.Home).GetTeamName & "</label></td><td><h2>" & .HomeScore & "</h2></td></tr>"
                                Else
                                    strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & SummerTeamList.Item(.Visitor - 468).GetLogoPath() & "'></td><td><label><b>" & SummerTeamList.Item(.Visitor - 468).GetCityName & "</b></label><br /><label style='font-size:11px'>" & SummerTeamList.Item(.Visitor - 468).GetTeamName & "</label></td><td><h2>" & .VisitorScore & "</h2></td></tr>"
                                    strGameDisp = strGameDisp + "<tr><td><img height=40 width=40 src='disk://graphics/logos/" & SummerTeamList.Item(.Home - 468).GetLogoPath() & "'></td><td><label><b>" & SummerTeamList.Item(.Home - 468).GetCityName & "</b></label><br /><label style='font-size:11px'>" & SummerTeamList.Item(.Home - 468).GetTeamName & "</label></td><td><h2>" & .HomeScore & "</h2></td></tr>"
                                End If
                                strGameDisp = strGameDisp + "</tbody>"
                            End If
                            strGameDisp = strGameDisp + "</table><p></p>"

                            ' Each card replaces the whole content of its gamegrid element.
                            ' intCount then moves on to the next iGames slot, and gx counts the
                            ' filled grid.
                            Dim strGameID As String = "gamegrid" & intCount
                            webui.html("#" & strGameID, If(strGameDisp, ""), False)
                            intCount = intCount + 1
                            gx = gx + 1
                            ' The cap holds intCount at 16, so it never reads an iGames slot or
                            ' names a grid beyond 16.
                            If intCount >= 17 Then
                                intCount = 16
                            End If
                        End If
                        End With
                        Next
                    End If
            ' Grids from gx to 16 are emptied, so slots with no card for this day show nothing.
            intCount = gx
            For intg = intCount To 16
                Dim strGameID As String = "gamegrid" & intg
                webui.html("#" & strGameID, "", False)
            Next
        Else
            ' Days outside 1-352 show no cards at all, and all 16 grids are emptied.
            For intg = 1 To 16
                Dim strGameID As String = "gamegrid" & intg
                webui.html("#" & strGameID, "", False)
            Next
        End If

        ' Yesterday's Scores is built only when League.ShowPriorSimDay is True; otherwise
        ' #yesterdaysscores is emptied.
        If League.ShowPriorSimDay = True Then
            Dim intDaySim As Integer = intDay4Sim - 1
            Dim strRecap As String = "<div class='ui divider'></div>"
            strRecap = strRecap + "<h4 style='color:#F3F4F4'>Yesterday's Scores</h4>"
            strRecap = strRecap + "<div class='ui eight column grid'>"
            Dim blProceed As Boolean = True

            ' The scores are skipped when the previous day is below 14, when the viewed day is
            ' past League.GameDate, or for league 1 when the previous day is 242 to 244. In those
            ' cases the divider, heading and an empty grid are still written.
            If intDaySim < 14 Or intDay4Sim > League.GameDate Then
                blProceed = False
            ElseIf iLgLoaded = 1 And (intDaySim = 242 Or intDaySim = 243 Or intDaySim = 244) Then
                blProceed = False
            End If

            If blProceed = True Then
                Dim blCheck As Boolean
                ' This filter repeats the first pass's league rules on intDaySim. A change to one
                ' must be made to both, or today's cards and yesterday's scores will show
                ' different leagues.
                For i = 1 To ScheduleList(intDaySim).Count
                    With ScheduleList(intDaySim).Item(i)
                        blCheck = False
                        If .Home > 0 And .Visitor > 0 And .Home <= TeamList.Count And .Visitor <= TeamList.Count Then
                            If iLgLoaded = 1 Then
                                If TeamList.Item(ScheduleList(intDaySim).Item(i).Home).TeamID <= 32 Then
                                    blCheck = True
                                End If
                            ElseIf iLgLoaded = 2 Then
                                If TeamList.Item(ScheduleList(intDaySim).Item(i).Home).TeamID > 32 And TeamList.Item(ScheduleList(intDaySim).Item(i).Home).TeamID <= 64 Then
                                    blCheck = True
                                End If
                            Else
                                intCount2 = Int((League.TeamLoaded - 65) / 8) + 1
                                If TeamList.Item(ScheduleList(intDaySim).Item(i).Home).TeamID > 64 Then
                                    intWeek = Int(intDaySim / 7)
                                    j = intDaySim - (7 * intWeek)
                                    If GetEuroDivision(ScheduleList(intDaySim).Item(i).Home) - 12 = intCount2 And GetEuroDivision(ScheduleList(intDaySim).Item(i).Visitor) - 12 = intCount2 Then
                                        If j >= 5 Or intDaySim >= 335 Then
                                            blCheck = True
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf .Home > TeamList.Count And .Visitor > TeamList.Count Then
                            If iLgLoaded = 1 Then
                                blCheck = True
                            End If
                        End If
                        If blCheck = True Then

                            ' Each game is one cell of the eight-column grid and holds a
                            ' three-column grid: visitor logo and score, home logo and score, then
                            ' a Box link. Scores are printed as stored, with no check that the
                            ' game was played.
                            strRecap = strRecap + "<div class='ui column'>"
                            strRecap = strRecap + "<div class='ui three column grid'>"
                            ' As on the cards, a Home index below 500 reads TeamList, and
                            ' otherwise SummerTeamList at index minus 468.
                            If .Home < 500 Then 'Regular Season
                                strRecap = strRecap + "<div class='ui column'>"
                                strRecap = strRecap + "<div class='ui two column grid'>"
                                strRecap = strRecap + "<div class='ui column'>"
                                strRecap = strRecap + "<img height=20 width=20 src='disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath() & "'>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "<div class='ui column'>"
                                strRecap = strRecap + "<font size='2' style='color:#F3F4F4'>" & .VisitorScore & "</font>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "<div class='ui column'>"
                                strRecap = strRecap + "<div class='ui two column grid'>"
                                strRecap = strRecap + "<div class='ui column'>"
                                strRecap = strRecap + "<img height=20 width=20 src='disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath() & "'>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "<div class='ui column'>"
                                strRecap = strRecap + "<font size='2' style='color:#F3F4F4'>" & .HomeScore & "</font>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "</div>"
                            Else 'Summer League
                                strRecap = strRecap + "<div class='ui column'>"
                                strRecap = strRecap + "<div class='ui two column grid'>"
                                strRecap = strRecap + "<div class='ui column'>"
                                strRecap = strRecap + "<img height=20 width=20 src='disk://graphics/logos/" & SummerTeamList.Item(.Visitor - 468).GetLogoPath() & "'>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "<div class='ui column'>"
                                strRecap = strRecap + "<font size='2' style='color:#F3F4F4'>" & .VisitorScore & "</font>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "<div class='ui column'>"
                                strRecap = strRecap + "<div class='ui two column grid'>"
                                strRecap = strRecap + "<div class='ui column'>"
                                strRecap = strRecap + "<img height=20 width=20 src='disk://graphics/logos/" & SummerTeamList.Item(.Home - 468).GetLogoPath() & "'>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "<div class='ui column'>"
                                strRecap = strRecap + "<font size='2' style='color:#F3F4F4'>" & .HomeScore & "</font>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "</div>"
                                strRecap = strRecap + "</div>"
                            End If

                            strRecap = strRecap + "<div class='ui column'>"
                            ' The Box link uses the same boxscore-link class and boxscoreID
                            ' attribute as the card's Boxscore link, so both carry the GameNo in
                            ' the same way.
                            strRecap = strRecap + "&nbsp;&nbsp;<a boxscoreID = " & .GameNo & " class='boxscore-link'>Box</a>"
                            strRecap = strRecap + "</div>"
                            strRecap = strRecap + "</div>"
                            strRecap = strRecap + "</div>"
                        End If
                    End With
                Next
            End If

            ' This closing tag matches the eight-column grid opened with the heading, so the strip
            ' stays well formed even when no game was added.
            strRecap = strRecap + "</div>"
            webui.html("#yesterdaysscores", If(strRecap, ""), False)
        Else
            webui.html("#yesterdaysscores", "", False)
        End If

        ' ShowPlayoffs runs on every call, after the grids and the scores strip have been written.
        ShowPlayoffs(webui)

        ' When the viewed day is playable today and no game on it has a zero score, CheckEndSimDay
        ' runs and the page reloads through g_webUI. Day 242 is excluded because, for league 1,
        ' its branch skips the schedule loop and leaves blLoadedIt True without any score being
        ' checked.
        If blPlayIt = True And blLoadedIt = True And intDay4Sim <> 242 Then
            CheckEndSimDay()
            g_webUI.GoToPage("dayschedule.html", True)
        End If

        ' playsim reports blPlayIt to the page, including any change made by the multiplayer
        ' check.
        dICT.Add("playsim", blPlayIt)
        Return dICT
    End Function

End Class
