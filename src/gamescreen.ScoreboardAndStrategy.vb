' Keeps the web game screen in step with a running basketball game and passes coaching settings
' between the screen and the game data. UpdateScoreboard writes the clock, score, period, fouls,
' possession and on-court jersey numbers. It also builds each team's box-score totals and
' recomputes team offense and defense averages from the five players on court. The loadUpdateTo
' functions push both teams' stored offense, defense and matchup settings into page JavaScript,
' and the loadUpdateFrom functions copy the page's values back, but only for a side whose control
' flag is 1. Team index 0 is home and 1 is away, and player slots start at 1.
Imports ElectricUI
Imports Steamworks
Imports System.Text
Imports System.Data.SQLite

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ElectricUI.ICustomPageBackground
    ''' <summary>
    ''' On-court players per team: first index is the team (0 home, 1 away), second is the court
    ''' slot 1 to 5.
    ''' </summary>
    Private mInGame(,) As typPlayer
    ''' <summary>
    ''' Live stats for on-court players, indexed by the same team and court slot as mInGame rather
    ''' than by roster slot.
    ''' </summary>
    Private mInGameStats(,) As typStats
    Private mTeam() As typTeam
    ''' <summary>
    ''' Team roster, indexed by team and roster slot 1 to 12; players are matched to mInGame by
    ''' PlayerID, not by position.
    ''' </summary>
    Private mPlayers(,) As typPlayer
    Private mCoach() As typCoach
    Private mWorking As typGame
    ''' <summary>
    ''' Stats per roster slot, read for players who are not currently on court.
    ''' </summary>
    Private mStats(,) As typStats

    ''' <summary>
    ''' When 1, the home side's strategy is taken from the page and its timeout control can be
    ''' enabled; VisitorControl does the same for the away side.
    ''' </summary>
    Public HomeControl As Integer
    Public VisitorControl As Integer
    ''' <summary>
    ''' Filled with one ValueDescriptionPair per home court slot by the matchup loader, which clears
    ''' it first, so it must already be created before that loader runs.
    ''' </summary>
    Dim HomeDefenders_Array As ArrayList
    Dim AwayDefenders_Array As ArrayList
    Public Sub UpdateScoreboard()

        g_webUI.html("#awayscore", mWorking.ScoreAway & "")
        g_webUI.html("#homescore", mWorking.ScoreHome & "")
        g_webUI.html("#gameclock", mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"))
        ' A negative shot clock is written back into mWorking as 0, so the game state itself
        ' changes, not just the display.
        If mWorking.ShotClock < 0 Then mWorking.ShotClock = 0
        g_webUI.html("#shotclock", mWorking.ShotClock & "")

        g_webUI.html("#awaytimeouts", "TO : " & mWorking.AwayTimeOuts)
        g_webUI.html("#hometimeouts", "TO : " & mWorking.HomeTimeOuts)
        ' Quarter values 1 to 4 get their own label, and any other value, including 5 and above,
        ' shows OVERTIME.
        If mWorking.Quarter = 1 Then
            g_webUI.html("#quarter", "1ST QUARTER")
        ElseIf mWorking.Quarter = 2 Then
            g_webUI.html("#quarter", "2ND QUARTER")
        ElseIf mWorking.Quarter = 3 Then
            g_webUI.html("#quarter", "3RD QUARTER")
        ElseIf mWorking.Quarter = 4 Then
            g_webUI.html("#quarter", "4TH QUARTER")
        Else
            g_webUI.html("#quarter", "OVERTIME")
        End If
        ' The away fouls label is driven by BonusHome and the home label by BonusAway; when the
        ' flag is set, PENALTY replaces the foul count.
        If mWorking.BonusHome = True Then
            g_webUI.html("#awayfouls", "FOULS : PENALTY")
        Else
            g_webUI.html("#awayfouls", "FOULS : " & mWorking.TeamFoulsAway)
        End If
        If mWorking.BonusAway = True Then
            g_webUI.html("#homefouls", "FOULS : PENALTY")
        Else
            g_webUI.html("#homefouls", "FOULS : " & mWorking.TeamFoulsHome)
        End If
        ' PossessionArrow 0 marks home, and every other value marks away.
        If mWorking.PossessionArrow = 0 Then
            g_webUI.html("#homeposs", "POSS")
            g_webUI.html("#awayposs", "")
        Else
            g_webUI.html("#awayposs", "POSS")
            g_webUI.html("#homeposs", "")
        End If
        ' Refreshes the per-player stat display before the jersey labels and team totals below are
        ' written.
        Call UpdateGameScreenStats()
        Dim T As Integer
        Dim tp As Integer
        ' For each court slot T, finds the roster player with the same PlayerID and shows that
        ' player's jersey in label T; a slot with no roster match keeps its old label.
        For z = 1 To 12
            For T = 1 To 5
                If mPlayers(0, z).PlayerID = mInGame(0, T).PlayerID Then
                    g_webUI.html("#labHomeNumber" & T, mPlayers(0, z).JerseyNumber & "")
                End If
            Next
        Next
        For z = 1 To 12
            For T = 1 To 5
                If mPlayers(1, z).PlayerID = mInGame(1, T).PlayerID Then
                    g_webUI.html("#labAwayNumber" & T, mPlayers(1, z).JerseyNumber & "")
                End If
            Next
        Next
        'create team defense and offense
        Dim l As Integer
        Dim i As Integer
        Dim found As Boolean
        l = 0
        ' Team defense is the truncated mean of the five on-court defender ratings, for example
        ' 70+72+75+80+81=378, 378/5=75.6, giving 75; the same pattern then gives team offense from
        ' scoring ratings.
        For T = 1 To 5
            l = l + mInGame(0, T).Rating_Defender
        Next
        mTeam(0).TeamDefense = Int(l / 5)
        l = 0
        For T = 1 To 5
            l = l + mInGame(1, T).Rating_Defender
        Next
        mTeam(1).TeamDefense = Int(l / 5)

        l = 0
        For T = 1 To 5
            l = l + mInGame(0, T).Rating_Scoring
        Next
        mTeam(0).TeamOffense = Int(l / 5)
        l = 0
        For T = 1 To 5
            l = l + mInGame(1, T).Rating_Scoring
        Next
        mTeam(1).TeamOffense = Int(l / 5)
        ' Each team total walks all 12 roster players. A player found on court adds the live
        ' figure from mInGameStats at their court slot, and any other player adds mStats at their
        ' roster slot, so each player's figure is taken from only one of the two sources.
        For T = 0 To 1
            'everyone - current assist
            l = 0
            For g = 1 To 12
                found = False
                For h = 1 To 5
                    ' The inner loop does not stop at the first match, so found only records
                    ' whether any of the five slots shares this PlayerID.
                    If mPlayers(T, g).PlayerID = mInGame(T, h).PlayerID Then
                        found = True
                        l = l + mInGameStats(T, h).Assists
                    End If
                Next
                If found = False Then l = l + mStats(T, g).Assists
            Next
            g_webUI.html("#labassists" & T, "Assists : " & l)
        Next
        For T = 0 To 1
            'ingame offensive rebounds
            l = 0
            For g = 1 To 12
                found = False
                For h = 1 To 5
                    If mPlayers(T, g).PlayerID = mInGame(T, h).PlayerID Then
                        found = True
                        l = l + mInGameStats(T, h).ORebs
                    End If
                Next
                If found = False Then l = l + mStats(T, g).ORebs
            Next
            g_webUI.html("#laboffrebs" & T, "Off Rebounds : " & l)
        Next
        For T = 0 To 1
            'ingame total rebounds
            l = 0
            For g = 1 To 12
                found = False
                For h = 1 To 5
                    If mPlayers(T, g).PlayerID = mInGame(T, h).PlayerID Then
                        found = True
                        ' Total rebounds are defensive plus offensive, taken from whichever source
                        ' applies to the player.
                        l = l + mInGameStats(T, h).DRebs + mInGameStats(T, h).ORebs
                    End If
                Next
                If found = False Then l = l + mStats(T, g).DRebs + mStats(T, g).ORebs
            Next
            g_webUI.html("#labrebs" & T, "Total Rebounds : " & l)
        Next
        For T = 0 To 1
            'ingame total blocks
            l = 0
            For g = 1 To 12
                found = False
                For h = 1 To 5
                    If mPlayers(T, g).PlayerID = mInGame(T, h).PlayerID Then
                        found = True
                        l = l + mInGameStats(T, h).Blocks
                    End If
                Next
                If found = False Then l = l + mStats(T, g).Blocks
            Next
            g_webUI.html("#labblocks" & T, "Blocks : " & l)
        Next
        For T = 0 To 1
            'ingame total steals
            l = 0
            For g = 1 To 12
                found = False
                For h = 1 To 5
                    If mPlayers(T, g).PlayerID = mInGame(T, h).PlayerID Then
                        found = True
                        l = l + mInGameStats(T, h).Steals
                    End If
                Next
                If found = False Then l = l + mStats(T, g).Steals
            Next
            g_webUI.html("#labsteals" & T, "Steals : " & l)
        Next
        For T = 0 To 1
            'ingame total turnover
            l = 0
            For g = 1 To 12
                found = False
                For h = 1 To 5
                    If mPlayers(T, g).PlayerID = mInGame(T, h).PlayerID Then
                        found = True
                        l = l + mInGameStats(T, h).Turnovers
                    End If
                Next
                If found = False Then l = l + mStats(T, g).Turnovers
            Next
            g_webUI.html("#labturnovers" & T, "Turnovers : " & l)
        Next
        Dim tm As Integer
        ' tp collects attempts and tm collects makes, both reset per team; the label shows
        ' makes-attempts.
        For T = 0 To 1
            tp = 0
            tm = 0
            For g = 1 To 12
                found = False
                For h = 1 To 5
                    If mPlayers(T, g).PlayerID = mInGame(T, h).PlayerID Then
                        found = True
                        tp = tp + mInGameStats(T, h).FGA
                        tm = tm + mInGameStats(T, h).FGM
                    End If
                Next
                If found = False Then
                    tp = tp + mStats(T, g).FGA
                    tm = tm + mStats(T, g).FGM
                End If
            Next
            g_webUI.html("#labfg" & T, "Field Goals : " & tm & "-" & tp)
            ' The percentage is computed only when there are attempts, so zero attempts show .000
            ' instead of dividing by zero; for example 27 made of 60 gives 0.45, formatted as
            ' .450.
            If tp > 0 Then
                g_webUI.html("#labfgpct" & T, "Field Goal Pct : " & Format(tm / tp, ".000"))
            Else
                g_webUI.html("#labfgpct" & T, "Field Goal Pct : .000")
            End If
        Next
        ' Free throws use the same made/attempted pattern and zero-attempt guard as field goals.
        For T = 0 To 1
            tp = 0
            tm = 0
            For g = 1 To 12
                found = False
                For h = 1 To 5
                    If mPlayers(T, g).PlayerID = mInGame(T, h).PlayerID Then
                        found = True
                        tp = tp + mInGameStats(T, h).FTA
                        tm = tm + mInGameStats(T, h).FTM
                    End If
                Next
                If found = False Then
                    tp = tp + mStats(T, g).FTA
                    tm = tm + mStats(T, g).FTM
                End If
            Next
            g_webUI.html("#labft" & T, "Free Throws : " & tm & "-" & tp)
            If tp > 0 Then
                g_webUI.html("#labftpct" & T, "Free Throw Pct : " & Format(tm / tp, ".000"))
            Else
                g_webUI.html("#labftpct" & T, "Free Throw Pct : .000")
            End If

        Next
        ' Three-pointers follow the same pattern with FGA3 and FGM3.
        For T = 0 To 1
            tp = 0
            tm = 0
            For g = 1 To 12
                found = False
                For h = 1 To 5
                    If mPlayers(T, g).PlayerID = mInGame(T, h).PlayerID Then
                        found = True
                        tp = tp + mInGameStats(T, h).FGA3
                        tm = tm + mInGameStats(T, h).FGM3
                    End If
                Next
                If found = False Then
                    tp = tp + mStats(T, g).FGA3
                    tm = tm + mStats(T, g).FGM3
                End If
            Next
            g_webUI.html("#lab3p" & T, "3 Pointers : " & tm & "-" & tp)
            If tp > 0 Then
                g_webUI.html("#lab3ppct" & T, "3 Point Pct : " & Format(tm / tp, ".000"))
            Else
                g_webUI.html("#lab3ppct" & T, "3 Point Pct : .000")
            End If
        Next

        ' The timeout flags start as N and become Y only for a side that is user-controlled, has
        ' possession (0 home, 1 away) and has at least one timeout left.
        Dim hTO As String
        Dim aTO As String
        hTO = "N"
        aTO = "N"
        If HomeControl = 1 Then
            If mWorking.Possession = 0 Then
                If mWorking.HomeTimeOuts > 0 Then
                    hTO = "Y"
                Else
                    hTO = "N"
                End If
            Else
                hTO = "N"
            End If
        End If
        If VisitorControl = 1 Then
            If mWorking.Possession = 1 Then
                If mWorking.AwayTimeOuts > 0 Then
                    aTO = "Y"
                Else
                    aTO = "N"
                End If
            Else
                aTO = "N"
            End If
        End If
        ' Both flags are passed as quoted strings, home first, to the page's vbUpdateTimeout
        ' function.
        g_webUI.executeJavaScript("vbUpdateTimeout('" & hTO & "', '" & aTO & "')")
    End Sub

    ''' <summary>
    ''' Sends home then away offense settings as twelve quoted arguments in a fixed order (strategy,
    ''' pace, crash boards, threes, two-for-one, last shot), which must match vbUpdateOffStrat's
    ''' parameter order. Some values come from mTeam and some from mCoach.
    ''' </summary>
    Public Function loadUpdateToStrategyOffPage(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        g_webUI.executeJavaScript("vbUpdateOffStrat('" & mTeam(0).OffStrat & "', '" & mCoach(0).OffPace & "', '" & mCoach(0).CrashOffReb & "', '" & mTeam(0).ShootThrees & "', '" & mTeam(0).TwoForOne & "', '" & mTeam(0).LastShot & "', '" & mTeam(1).OffStrat & "', '" & mCoach(1).OffPace & "', '" & mCoach(1).CrashOffReb & "', '" & mTeam(1).ShootThrees & "', '" & mTeam(1).TwoForOne & "', '" & mTeam(1).LastShot & "')")
        Return Nothing
    End Function
    ''' <summary>
    ''' Sends home then away defense settings as twelve quoted arguments (man-to-man, zone, crash
    ''' boards, full court, intensity, intentional foul) in the order vbUpdateDefStrat expects.
    ''' </summary>
    Public Function loadUpdateToStrategyDefPage(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        g_webUI.executeJavaScript("vbUpdateDefStrat('" & mTeam(0).M2MStrat & "', '" & mCoach(0).ZoneD & "', '" & mCoach(0).CrashDefReb & "', '" & mCoach(0).FullCtD & "', '" & mCoach(0).DefIntensity & "', '" & mTeam(0).IntFoul & "', '" & mTeam(1).M2MStrat & "', '" & mCoach(1).ZoneD & "', '" & mCoach(1).CrashDefReb & "', '" & mCoach(1).FullCtD & "', '" & mCoach(1).DefIntensity & "', '" & mTeam(1).IntFoul & "')")
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the defender dropdowns and sends the current matchup choices for both teams to the
    ''' page.
    ''' </summary>
    Public Function loadUpdateToStrategyMatchupPage(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim sb As New StringBuilder
        Dim sb2 As New StringBuilder

        ' These arrays are sized 0 to 5 and only indices 1 to 5 are used, one per opponent court
        ' slot; a slot whose defender is not found stays 0.
        Dim h(5) As Integer
        Dim hdb(5) As Integer
        Dim a(5) As Integer
        Dim adb(5) As Integer

        Dim cp As Integer
        Dim cp2 As Integer

        HomeDefenders_Array.Clear()
        AwayDefenders_Array.Clear()
        Dim p As Integer
        For p = 1 To 5
            ' Entry p-1 of each list holds the player in court slot p, so list position and slot
            ' number line up.
            HomeDefenders_Array.Add(New ValueDescriptionPair(mInGame(0, p).PlayerID, mInGame(0, p).PlayerName))
            AwayDefenders_Array.Add(New ValueDescriptionPair(mInGame(1, p).PlayerID, mInGame(1, p).PlayerName))
        Next
        For p = 1 To 5
            ' Each dropdown item's data-value is the defender's court slot number, not the
            ' PlayerID; the same five-item list is written into all five dropdowns of a team.
            sb.Append("<div Class='item' data-value='" & p & "'>" & mInGame(0, p).PlayerName & "</div>")
            sb2.Append("<div Class='item' data-value='" & p & "'>" & mInGame(1, p).PlayerName & "</div>")
        Next

        For p = 1 To 5
            webui.html("#ddselecthomedefender" & p, sb.ToString, False)
            webui.html("#ddselectawaydefender" & p, sb2.ToString, False)
        Next

        For p = 1 To 5

            For cp = 1 To 5
                ' For away player p, DefendedByOrig names the home court slot guarding them. The
                ' matching PlayerID's position cp in the home list becomes h(p), and that player's
                ' Doubled value becomes hdb(p). For example, if away slot 2 has DefendedByOrig 4,
                ' the match is found at cp 4, so h(2)=4.
                If HomeDefenders_Array(cp - 1).value = mInGame(0, mInGame(1, p).DefendedByOrig).PlayerID Then
                    h(p) = cp
                    hdb(p) = mInGame(1, p).Doubled
                    ' Setting the counter to 5 ends the For loop after this pass, so the first
                    ' match wins.
                    cp = 5
                End If
            Next

            For cp = 1 To 5
                ' The same lookup mirrored: home player p's assigned away defender slot becomes
                ' a(p), with that home player's Doubled value in adb(p).
                If AwayDefenders_Array(cp - 1).value = mInGame(1, mInGame(0, p).DefendedByOrig).PlayerID Then
                    a(p) = cp
                    adb(p) = mInGame(0, p).Doubled
                    cp = 5
                End If
            Next

        Next

        For p = 1 To 5
            ' Labels 1 to 5 show the away on-court names and labels 6 to 10 the home names,
            ' matching the opponents each side's dropdowns assign defenders to.
            webui.html("#laboppplayer" & p, mInGame(1, p).PlayerName & "")
            webui.html("#laboppplayer" & p + 5, mInGame(0, p).PlayerName & "")
        Next

        ' Twenty quoted arguments: five home pairs of (defender slot, doubled), then five away
        ' pairs, in opponent slot order.
        g_webUI.executeJavaScript("vbUpdateMatchupStrat('" & h(1) & "', '" & hdb(1) & "', '" & h(2) & "', '" & hdb(2) & "', '" & h(3) & "', '" & hdb(3) & "', '" & h(4) & "', '" & hdb(4) & "', '" & h(5) & "', '" & hdb(5) & "', '" & a(1) & "', '" & adb(1) & "', '" & a(2) & "', '" & adb(2) & "', '" & a(3) & "', '" & adb(3) & "', '" & a(4) & "', '" & adb(4) & "', '" & a(5) & "', '" & adb(5) & "')")
        Return Nothing

    End Function

    ''' <summary>
    ''' Reads offense settings from the page's data object with h-prefixed keys for home and
    ''' v-prefixed keys for away. A side whose control flag is not 1 keeps its current values even
    ''' if the page sends some.
    ''' </summary>
    Public Function loadUpdateFromStrategyOffPage(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        If HomeControl = 1 Then
            With mTeam(0)
                .OffStrat = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hOffStrat")
                ' Although inside the With block for mTeam, pace and crash settings are stored on
                ' the coach record of the same team index.
                mCoach(0).OffPace = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hPace")
                mCoach(0).CrashOffReb = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hCrash")
                .ShootThrees = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "h3s")
                .TwoForOne = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "h2for1")
                .LastShot = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hLastShot")
            End With
        End If
        If VisitorControl = 1 Then
            With mTeam(1)
                .OffStrat = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vOffStrat")
                mCoach(1).OffPace = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vPace")
                mCoach(1).CrashOffReb = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vCrash")
                .ShootThrees = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "v3s")
                .TwoForOne = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "v2for1")
                .LastShot = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vLastShot")
            End With
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Reads defense settings with the same control-flag rule; the crash keys are the same names
    ''' used by the offense page but are stored here in CrashDefReb instead of CrashOffReb.
    ''' </summary>
    Public Function loadUpdateFromStrategyDefPage(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        If HomeControl = 1 Then
            With mTeam(0)
                .M2MStrat = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hM2MStrat")
                ' Zone, crash, full-court and intensity settings go to the coach record, while the
                ' man-to-man and intentional-foul settings stay on the team.
                mCoach(0).ZoneD = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hZone")
                mCoach(0).CrashDefReb = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hCrash")
                mCoach(0).FullCtD = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hFullCt")
                mCoach(0).DefIntensity = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hIntensity")
                .IntFoul = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "hIntFoul")
            End With
        End If
        If VisitorControl = 1 Then
            With mTeam(1)
                .M2MStrat = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vM2MStrat")
                mCoach(1).ZoneD = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vZone")
                mCoach(1).CrashDefReb = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vCrash")
                mCoach(1).FullCtD = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vFullCt")
                mCoach(1).DefIntensity = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vIntensity")
                .IntFoul = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "vIntFoul")
            End With
        End If
        Return Nothing
    End Function


End Class
