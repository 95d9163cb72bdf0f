Option Strict Off
Option Explicit On

Imports ElectricUI
Partial Public Class dayschedule : Inherits BasePageHandler : Implements ICustomPageBackground

    Dim iLastToFix As Integer
    Dim bRosterOK As Boolean
    Dim sMessage As String
    Dim FixChances As Integer


    ''' <summary>
    ''' Returns True when both rosters pass, either at once or after computer-run teams are repaired
    ''' through FixupRoster. On failure, sMessage holds the problem text for human managers.
    ''' </summary>
    Private Function CheckForValidRosters(intGameChosen As Integer) As Boolean
        'Check for valid Rosters

        Dim i, k, iReturn, GameDateTemp, LoseG As Integer
        Dim FixResult As Boolean
        Dim bCanHumanFix As Boolean
        Dim tTeamID As Integer

        GameDateTemp = League.GameDate
        sMessage = "Invalid Roster Settings - "
        ' iReturn is overwritten by every failing test, so only the last failure in check order is
        ' reported or repaired in one pass. Earlier failures surface on the next pass, once the
        ' later one is gone.
        iReturn = 0
        FixResult = False
        ' FixChances is a class field rather than a local so that it counts nested calls. The
        ' early exit and the end of the function both reset it to zero.
        FixChances += 1
        iLastToFix += 1


        ' A visitor ID above 500 skips every roster check and reports the game as valid.
        If ScheduleList(GameDateTemp).Item(intGameChosen).Visitor > 500 Then
            CheckForValidRosters = True
            FixChances = 0
            Exit Function
        End If

        bRosterOK = True

        ' When GameDate is 26 or less, the checks use SummerTeamList and look only at the sub
        ' matrix. The depth chart, roster size, inactive players and injured starters are not
        ' tested on those dates.
        If League.GameDate > 26 Then
            'Check for Visiting Team
            For i = 1 To 12
                If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).GetDepthChart(i) <= 0 Then
                    bRosterOK = False
                    iReturn = 1
                End If
            Next i
            For i = 1 To 5
                For k = 1 To 26
                    If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).GetSubMatrix(i, k) <= 0 Then
                        bRosterOK = False
                        iReturn = 2
                    End If
                Next k
            Next i

            'Check for human players unable to play in the game
            If ScheduleList(GameDateTemp).Item(intGameChosen).Visitor <= 32 Then
                For i = 1 To 12
                    If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).GetDepthChart(i) > 0 Then
                        If PlayerList.Item(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).GetDepthChart(i)).Inactive Then
                            'Player has not been put on the disabled list
                            bRosterOK = False
                            iReturn = 9
                        End If
                    End If
                Next i
            End If

            'Check for Home Team
            For i = 1 To 12
                If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).GetDepthChart(i) <= 0 Then
                    bRosterOK = False
                    iReturn = 3
                End If
            Next i
            For i = 1 To 5
                For k = 1 To 26
                    If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).GetSubMatrix(i, k) <= 0 Then
                        bRosterOK = False
                        iReturn = 4
                    End If
                Next k
            Next i

            'Check for human players unable to play in the game
            If ScheduleList(GameDateTemp).Item(intGameChosen).Home <= 32 Then
                For i = 1 To 12
                    If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).GetDepthChart(i) > 0 Then
                        If PlayerList.Item(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).GetDepthChart(i)).Inactive Then
                            bRosterOK = False
                            iReturn = 10
                        End If
                    End If
                Next i
            End If

            ' More than 15 players fails the check; exactly 15 is allowed.
            If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).NumPlayers > 15 Then
                bRosterOK = False
                iReturn = 5
            End If
            If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).NumPlayers > 15 Then
                bRosterOK = False
                iReturn = 6
            End If

            ' Only the five starters, depth chart slots 1 to 5, are tested for injury. This
            ' applies only to human-owned teams outside MP leagues, with an injury code above 2.
            For LoseG = 1 To 5
                If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).GetDepthChart(LoseG) > 0 Then
                    ' InjuryID must be greater than zero before InjuryList is indexed; AndAlso
                    ' stops the chain there.
                    If PlayerList.Item(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).GetDepthChart(LoseG)).InjuryID > 0 _
                            AndAlso (InjuryList.Item(PlayerList.Item(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).GetDepthChart(LoseG)).InjuryID).InjuryCode > 2 _
                            And League.IsMPLeague = False) AndAlso TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).HumanOwned Then
                        bRosterOK = False
                        iReturn = 7
                    End If
                End If
            Next LoseG

            For LoseG = 1 To 5
                If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).GetDepthChart(LoseG) > 0 Then
                    If PlayerList.Item(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).GetDepthChart(LoseG)).InjuryID > 0 _
                            AndAlso (InjuryList.Item(PlayerList.Item(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).GetDepthChart(LoseG)).InjuryID).InjuryCode > 2 _
                            And League.IsMPLeague = False) AndAlso TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).HumanOwned Then
                        bRosterOK = False
                        iReturn = 8
                    End If
                End If
            Next LoseG
        Else
            'Check for Visiting Team
            '2008/04/12 Bypass Test to the Summer Games fixes a bug where one team has 2 more substitutions after a injury than the other has
            'that is unaccounted for and unfixable.
            For i = 1 To 5
                For k = 1 To 26
                    If SummerTeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).GetSubMatrix(i, k) <= 0 Then
                        bRosterOK = False
                        iReturn = 2
                    End If
                Next k
            Next i

            'Check for HOme Team
            '2008/04/12 Bypass Test to the Summer Games fixes a bug where one team has 2 more substitutions after a injury than the other has
            'that is unaccounted for and unfixable.
            For i = 1 To 5
                For k = 1 To 26
                    If SummerTeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).GetSubMatrix(i, k) <= 0 Then
                        bRosterOK = False
                        iReturn = 4
                    End If
                Next k
            Next i

        End If

        'Fix the problem
        If iReturn = 1 Then
            bCanHumanFix = False
            If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).HumanOwned = True Then bCanHumanFix = True

            'Check if a bminor league team and see if a subordinate human owned minor league team can fix the problem
            If ScheduleList(GameDateTemp).Item(intGameChosen).Visitor > 32 And ScheduleList(GameDateTemp).Item(intGameChosen).Visitor <= 64 Then
                For i = 1 To League.NumTeams
                    'say 65 (DDSCU) is the parent team & 66-34 (DDSl & UL) are the subordinate leagues
                    'find out which team is subordinate to the parent team
                    If TeamList.Item(i).AffilID = ScheduleList(GameDateTemp).Item(intGameChosen).Visitor Then
                        tTeamID = i
                        ' Setting the loop variable to NumTeams ends the For loop after this pass,
                        ' so the first matching affiliate wins.
                        i = League.NumTeams
                    End If
                Next i
                'if a human owned team is found and he can manage the DL roster and lineup allow him to fix the problem
                If tTeamID > 0 Then
                    If TeamList.Item(tTeamID).HumanOwned And (TeamList.Item(tTeamID).ManageDLRoster Or TeamList.Item(tTeamID).ManageDLLineup) Then
                        bCanHumanFix = True
                    End If
                End If
            End If

            ' Human-managed problems are only described in sMessage. They are not repaired, and no
            ' second pass is made.
            If bCanHumanFix Then
                sMessage = sMessage & " " & TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).GetCityName & " is missing a player on their depth chart."
            Else
                FixupRoster(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).TeamID)
                FixResult = True
            End If
        ElseIf iReturn = 2 Then
            bCanHumanFix = False
            If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).HumanOwned = True Then bCanHumanFix = True

            'Check if a bminor league team and see if a subordinate human owned minor league team can fix the problem
            If ScheduleList(GameDateTemp).Item(intGameChosen).Visitor > 32 And ScheduleList(GameDateTemp).Item(intGameChosen).Visitor <= 64 Then
                For i = 1 To League.NumTeams
                    'say 65 (DDSCU) is the parent team & 66-34 (DDSl & UL) are the subordinate leagues
                    'find out which team is subordinate to the parent team
                    If TeamList.Item(i).AffilID = ScheduleList(GameDateTemp).Item(intGameChosen).Visitor Then
                        tTeamID = i
                        i = League.NumTeams
                    End If
                Next i
                'if a human owned team is found and he can manage the DL roster and lineup allow him to fix the problem
                If tTeamID > 0 Then
                    If TeamList.Item(tTeamID).HumanOwned And (TeamList.Item(tTeamID).ManageDLRoster Or TeamList.Item(tTeamID).ManageDLLineup) Then
                        bCanHumanFix = True
                    End If
                End If
            End If

            If bCanHumanFix Then
                sMessage = sMessage & " " & TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).GetCityName & " is missing a player in their sub matrix."
            Else
                FixupRoster(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).TeamID)
                FixResult = True
            End If
        ElseIf iReturn = 3 Then
            bCanHumanFix = False
            If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).HumanOwned = True Then bCanHumanFix = True

            'Check if a bminor league team and see if a subordinate human owned minor league team can fix the problem
            If ScheduleList(GameDateTemp).Item(intGameChosen).Home > 32 And ScheduleList(GameDateTemp).Item(intGameChosen).Home <= 64 Then
                For i = 1 To League.NumTeams
                    'say 65 (DDSCU) is the parent team & 66-34 (DDSl & UL) are the subordinate leagues
                    'find out which team is subordinate to the parent team
                    If TeamList.Item(i).AffilID = ScheduleList(GameDateTemp).Item(intGameChosen).Home Then
                        tTeamID = i
                        i = League.NumTeams
                    End If
                Next i
                'if a human owned team is found and he can manage the DL roster and lineup allow him to fix the problem
                If tTeamID > 0 Then
                    If TeamList.Item(tTeamID).HumanOwned And (TeamList.Item(tTeamID).ManageDLRoster Or TeamList.Item(tTeamID).ManageDLLineup) Then
                        bCanHumanFix = True
                    End If
                End If
            End If

            If bCanHumanFix Then
                sMessage = sMessage & " " & TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).GetCityName & " is missing a player on their depth chart."
            Else
                'Fixup Home Roster
                FixupRoster(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).TeamID)
                FixResult = True
            End If
        ElseIf iReturn = 4 Then
            bCanHumanFix = False
            If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).HumanOwned = True Then bCanHumanFix = True

            'Check if a bminor league team and see if a subordinate human owned minor league team can fix the problem
            If ScheduleList(GameDateTemp).Item(intGameChosen).Home > 32 And ScheduleList(GameDateTemp).Item(intGameChosen).Home <= 64 Then
                For i = 1 To League.NumTeams
                    'say 65 (DDSCU) is the parent team & 66-34 (DDSl & UL) are the subordinate leagues
                    'find out which team is subordinate to the parent team
                    If TeamList.Item(i).AffilID = ScheduleList(GameDateTemp).Item(intGameChosen).Home Then
                        tTeamID = i
                        i = League.NumTeams
                    End If
                Next i
                'if a human owned team is found and he can manage the DL roster and lineup allow him to fix the problem
                If tTeamID > 0 Then
                    If TeamList.Item(tTeamID).HumanOwned And (TeamList.Item(tTeamID).ManageDLRoster Or TeamList.Item(tTeamID).ManageDLLineup) Then
                        bCanHumanFix = True
                    End If
                End If
            End If

            If bCanHumanFix Then
                sMessage = sMessage & " " & TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).GetCityName & " is missing a player in their sub matrix."
            Else
                'Fixup Home Roster
                FixupRoster(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).TeamID)
                FixResult = True
            End If
        ElseIf iReturn = 5 Then
            'visitor has too many players
            bCanHumanFix = False
            If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).HumanOwned = True Then bCanHumanFix = True

            'Check if a bminor league team and see if a subordinate human owned minor league team can fix the problem
            If ScheduleList(GameDateTemp).Item(intGameChosen).Visitor > 32 And ScheduleList(GameDateTemp).Item(intGameChosen).Visitor <= 64 Then
                For i = 1 To League.NumTeams
                    'say 65 (DDSCU) is the parent team & 66-34 (DDSl & UL) are the subordinate leagues
                    'find out which team is subordinate to the parent team
                    If TeamList.Item(i).AffilID = ScheduleList(GameDateTemp).Item(intGameChosen).Visitor Then
                        tTeamID = i
                        i = League.NumTeams
                    End If
                Next i
                'if a human owned team is found and he can manage the DL roster and lineup allow him to fix the problem
                If tTeamID > 0 Then
                    If TeamList.Item(tTeamID).HumanOwned And (TeamList.Item(tTeamID).ManageDLRoster Or TeamList.Item(tTeamID).ManageDLLineup) Then
                        bCanHumanFix = True
                    End If
                End If
            End If

            If bCanHumanFix Then
                sMessage = sMessage & " " & TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).GetCityName & " has more than 15 players on their roster."
            Else
                FixupRoster(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).TeamID)
                FixResult = True
            End If
        ElseIf iReturn = 6 Then
            'Home has too many players
            bCanHumanFix = False
            If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).HumanOwned = True Then bCanHumanFix = True

            'Check if a bminor league team and see if a subordinate human owned minor league team can fix the problem
            If ScheduleList(GameDateTemp).Item(intGameChosen).Home > 32 And ScheduleList(GameDateTemp).Item(intGameChosen).Home <= 64 Then
                For i = 1 To League.NumTeams
                    'say 65 (DDSCU) is the parent team & 66-34 (DDSl & UL) are the subordinate leagues
                    'find out which team is subordinate to the parent team
                    If TeamList.Item(i).AffilID = ScheduleList(GameDateTemp).Item(intGameChosen).Home Then
                        tTeamID = i
                        i = League.NumTeams
                    End If
                Next i
                'if a human owned team is found and he can manage the DL roster and lineup allow him to fix the problem
                If tTeamID > 0 Then
                    If TeamList.Item(tTeamID).HumanOwned And (TeamList.Item(tTeamID).ManageDLRoster Or TeamList.Item(tTeamID).ManageDLLineup) Then
                        bCanHumanFix = True
                    End If
                End If
            End If

            If bCanHumanFix Then
                sMessage = sMessage & " " & TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).GetCityName & " has more than 15 players on their roster."
            Else
                'Fixup Home Roster
                FixupRoster(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).TeamID)
                FixResult = True
            End If
        ElseIf iReturn = 7 Then
            'Visitor Has players unable to play in the game
            bCanHumanFix = False
            If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).HumanOwned = True Then bCanHumanFix = True

            'Check if a bminor league team and see if a subordinate human owned minor league team can fix the problem
            If ScheduleList(GameDateTemp).Item(intGameChosen).Visitor > 32 And ScheduleList(GameDateTemp).Item(intGameChosen).Visitor <= 64 Then
                For i = 1 To League.NumTeams
                    'say 65 (DDSCU) is the parent team & 66-34 (DDSl & UL) are the subordinate leagues
                    'find out which team is subordinate to the parent team
                    If TeamList.Item(i).AffilID = ScheduleList(GameDateTemp).Item(intGameChosen).Visitor Then
                        tTeamID = i
                        i = League.NumTeams
                    End If
                Next i
                'if a human owned team is found and he can manage the DL roster and lineup allow him to fix the problem
                If tTeamID > 0 Then
                    If TeamList.Item(tTeamID).HumanOwned And (TeamList.Item(tTeamID).ManageDLRoster Or TeamList.Item(tTeamID).ManageDLLineup) Then
                        bCanHumanFix = True
                    End If
                End If
            End If

            If bCanHumanFix Then
                sMessage = sMessage & " " & TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).GetCityName & " has a player unable to play in their starting lineup."
            Else
                FixupRoster(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).TeamID)
                FixResult = True
            End If
        ElseIf iReturn = 8 Then
            'Home Has players unable to play in the game
            bCanHumanFix = False
            If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).HumanOwned = True Then bCanHumanFix = True

            'Check if a bminor league team and see if a subordinate human owned minor league team can fix the problem
            If ScheduleList(GameDateTemp).Item(intGameChosen).Home > 32 And ScheduleList(GameDateTemp).Item(intGameChosen).Home <= 64 Then
                For i = 1 To League.NumTeams
                    'say 65 (DDSCU) is the parent team & 66-34 (DDSl & UL) are the subordinate leagues
                    'find out which team is subordinate to the parent team
                    If TeamList.Item(i).AffilID = ScheduleList(GameDateTemp).Item(intGameChosen).Home Then
                        tTeamID = i
                        i = League.NumTeams
                    End If
                Next i
                'if a human owned team is found and he can manage the DL roster and lineup allow him to fix the problem
                If tTeamID > 0 Then
                    If TeamList.Item(tTeamID).HumanOwned And (TeamList.Item(tTeamID).ManageDLRoster Or TeamList.Item(tTeamID).ManageDLLineup) Then
                        bCanHumanFix = True
                    End If
                End If
            End If

            If bCanHumanFix Then
                sMessage = sMessage & " " & TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).GetCityName & " has a player unable to play in their starting lineup."
            Else
                FixupRoster(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).TeamID)
                FixResult = True
            End If

            '*** allthough the last ADC fixed games put the players on the DL as a last resort
            '*** it is causing problems when a team uses their big three only until they get hurt
            '*** this requires more testing to find out how to handle this as some main lineups are not playable
            '*** when the only substitutes on the bench are injured and on the DL
        ElseIf iReturn = 9 Then
            'Visitor does not have 12 active players
            bCanHumanFix = False
            If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).HumanOwned = True Then bCanHumanFix = True

            '8/19/2004 no minor league check here since it should not happen for minor league teams & will screw up this pre-game logic

            If bCanHumanFix Then
                sMessage = sMessage & " " & TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).GetCityName & " does not have 12 active players on their depth chart."
            Else
                FixupRoster(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Visitor).TeamID)
                FixResult = True
            End If
        ElseIf iReturn = 10 Then
            'Home does not have 12 active players
            bCanHumanFix = False
            If TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).HumanOwned = True Then bCanHumanFix = True

            If bCanHumanFix Then
                sMessage = sMessage & " " & TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).GetCityName & " does not have 12 active players on their depth chart."
            Else
                FixupRoster(TeamList.Item(ScheduleList(GameDateTemp).Item(intGameChosen).Home).TeamID)
                FixResult = True
            End If
        End If

        ' Only a computer-side repair sets FixResult, so only those cases re-run the check. The
        ' nested call rebuilds sMessage and overwrites the bRosterOK field, and this call then
        ' returns that field. The recursive call's own return value is discarded.
        If bRosterOK = False And FixResult = True Then
            ' The FixChances cap limits the passes. The first call sets it to 1 and each nested
            ' call adds one, so the eleventh call sees 11, stops recursing and returns whatever
            ' that pass found.
            If FixChances <= 10 Then CheckForValidRosters(intGameChosen)
        End If
        CheckForValidRosters = bRosterOK

        ' The counter is reset on every return, including the nested ones, so the next game
        ' checked starts again from 1.
        FixChances = 0

    End Function

    ''' <summary>
    ''' Every automatic repair goes through here, whatever the failing check was, so the same
    ''' ComputerMoves call handles depth chart, sub matrix, roster size and injury problems.
    ''' </summary>
    Private Sub FixupRoster(iTeam As Integer)
        ComputerMoves(iTeam)
    End Sub

    ''' <summary>
    ''' Fills round one with every DunkContestant, round two with the two best round-one scores, and
    ''' the champion panel with the higher round-two score.
    ''' </summary>
    Public Sub ShowDunkInfo(webui As WebUI) 'dunk
        Dim i, ChampIndex As Integer
        ' Slots 1 and 2 hold the top two; slot 0 is never used.
        Dim player(2), playerScore(2) As Integer
        Dim output As String
        Dim sPhoto As String
        Dim Cnt As Integer

        player(1) = 0
        player(2) = 0

        playerScore(1) = 0
        playerScore(2) = 0

        Cnt = 0
        For i = 1 To PlayerList.Count
            If PlayerList.Item(i).DunkContestant Then

                Cnt += 1
                output = ""

                output = "<div class='image' style='max-width:69px; max-height:95px;'>"
                output += "<div class='parent'>"
                output += "<div class='imgPhoto'>"
                output += "<image src='disk://graphics/players/" + PlayerList.Item(i).GetPhoto + "' style='max-width:69px; max-height:95px;'>"
                output += "</div>"
                output += "<div class='imgJersey'>"
                ' The jersey overlay is drawn only for photos under "fac/" or the default image. A
                ' player with no team gets FA.png. Substring(0, 4) requires the photo path to be
                ' at least four characters long.
                If PlayerList.Item(i).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList.Item(i).GetPhoto = "default.png" Then
                    If PlayerList.Item(i).TeamID > 0 Then
                        sPhoto = "disk://graphics/players/jerseys/" + TeamList.Item(PlayerList.Item(i).TeamID).GetLogoPath
                    Else
                        sPhoto = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    ' With no overlay, sPhoto is Nothing, and the concatenation below then leaves
                    ' the image source empty.
                    sPhoto = Nothing
                End If
                output = output + "<image src='" + sPhoto + "' style='max-width:69px; max-height:95px;'>"
                output += "</div>"
                output += "</div>"
                output += "</div>"
                webui.html("#DunkRnd1Img_" & Cnt, output, False)


                output = "<h4>" + PlayerList.Item(i).GetFirstName + " " + PlayerList.Item(i).GetLastName + " - " + ConvertPosition(PlayerList.Item(i).Position) + "</h4>"
                output = output & "<h3>Score : " & PlayerList.Item(i).DunkScore1 & "</h3>"
                If (PlayerList.Item(i).TeamID > 0) Then
                    ' The four round-one logo positions step 430 pixels apart (left 415, 845,
                    ' 1275, 1705). A fifth contestant gets a panel number but no logo.
                    If Cnt = 1 Then
                        output = output + "<image src='disk://graphics/logos/" + TeamList.Item(PlayerList.Item(i).TeamID).GetLogoPath + "' style='position:fixed; top:358px; left:415px; height:200px; width:200px; opacity:0.1'>"
                    ElseIf Cnt = 2 Then
                        output = output + "<image src='disk://graphics/logos/" + TeamList.Item(PlayerList.Item(i).TeamID).GetLogoPath + "' style='position:fixed; top:358px; left:845px; height:200px; width:200px; opacity:0.1'>"
                    ElseIf Cnt = 3 Then
                        output = output + "<image src='disk://graphics/logos/" + TeamList.Item(PlayerList.Item(i).TeamID).GetLogoPath + "' style='position:fixed; top:358px; left:1275px; height:200px; width:200px; opacity:0.1'>"
                    ElseIf Cnt = 4 Then
                        output = output + "<image src='disk://graphics/logos/" + TeamList.Item(PlayerList.Item(i).TeamID).GetLogoPath + "' style='position:fixed; top:358px; left:1705px; height:200px; width:200px; opacity:0.1'>"
                    End If
                End If
                webui.html("#DunkRnd1_" & Cnt, output, False)

                ' Keeps the two highest DunkScore1 values using strict comparisons, so on a tie
                ' the earlier player in PlayerList keeps the place. For example, scores 40, 45, 45
                ' in list order give 45 (second player) first and 45 (third player) second, and
                ' the 40 drops out.
                If PlayerList.Item(i).DunkScore1 > playerScore(1) Then
                    playerScore(2) = playerScore(1)
                    player(2) = player(1)
                    playerScore(1) = PlayerList.Item(i).DunkScore1
                    ' A score of zero or less never beats the starting value of 0, so such a
                    ' contestant cannot reach round two.
                    player(1) = PlayerList.Item(i).PlayerID
                ElseIf PlayerList.Item(i).DunkScore1 > playerScore(2) Then
                    playerScore(2) = PlayerList.Item(i).DunkScore1
                    player(2) = PlayerList.Item(i).PlayerID
                End If
            End If
        Next i


        Cnt = 0
        ' i runs from 4 to 5 only so that i - 3 selects player(1) and then player(2). Cnt numbers
        ' the round-two panels 1 and 2.
        For i = 4 To 5
            Cnt += 1
            output = ""

            output = "<div class='image' style='max-width:69px; max-height:95px;'>"
            output += "<div class='parent'>"
            output += "<div class='imgPhoto'>"
            output += "<image src='disk://graphics/players/" + PlayerList.Item(player(i - 3)).GetPhoto + "' style='max-width:69px; max-height:95px;'>"
            output += "</div>"
            output += "<div class='imgJersey'>"
            If PlayerList.Item(player(i - 3)).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList.Item(player(i - 3)).GetPhoto = "default.png" Then
                If PlayerList.Item(player(i - 3)).TeamID > 0 Then
                    sPhoto = "disk://graphics/players/jerseys/" + TeamList.Item(PlayerList.Item(player(i - 3)).TeamID).GetLogoPath
                Else
                    sPhoto = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sPhoto = Nothing
            End If
            output = output + "<image src='" + sPhoto + "' style='max-width:69px; max-height:95px;'>"
            output += "</div>"
            output += "</div>"
            output += "</div>"
            webui.html("#DunkRnd2Img_" & Cnt, output, False)


            output = "<h4>" + PlayerList.Item(player(i - 3)).GetFirstName + " " + PlayerList.Item(player(i - 3)).GetLastName + "</h4>"
            output = output & "<h3>Score : " & PlayerList.Item(player(i - 3)).DunkScore2 & "</h3>"
            If (PlayerList.Item(player(i - 3)).TeamID > 0) Then
                ' The round-two logos reuse the second and fourth round-one columns (left 845 and
                ' 1705), one row lower at top 608.
                If Cnt = 1 Then
                    output = output + "<image src='disk://graphics/logos/" + TeamList.Item(PlayerList.Item(player(i - 3)).TeamID).GetLogoPath + "' style='position:fixed; top:608px; left:845px; height:200px; width:200px; opacity:0.1'>"
                ElseIf Cnt = 2 Then
                    output = output + "<image src='disk://graphics/logos/" + TeamList.Item(PlayerList.Item(player(i - 3)).TeamID).GetLogoPath + "' style='position:fixed; top:608px; left:1705px; height:200px; width:200px; opacity:0.1'>"
                End If
            End If
            webui.html("#DunkRnd2_" & Cnt, output, False)
        Next i

        ' A tie in DunkScore2 goes to player(2), the lower round-one scorer.
        If PlayerList.Item(player(1)).DunkScore2 > PlayerList.Item(player(2)).DunkScore2 Then
            ChampIndex = 1
        Else
            ChampIndex = 2
        End If

        output = ""

        output = "<div Class='image' style='max-width:69px; max-height:95px;'>"
        output += "<div class='parent'>"
        output += "<div class='imgPhoto'>"
        output += "<image src='disk://graphics/players/" + PlayerList.Item(player(ChampIndex)).GetPhoto + "' style='max-width:69px; max-height:95px;'>"
        output += "</div>"
        output += "<div class='imgJersey'>"
        If PlayerList.Item(player(ChampIndex)).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList.Item(player(ChampIndex)).GetPhoto = "default.png" Then
            If PlayerList.Item(player(ChampIndex)).TeamID > 0 Then
                sPhoto = "disk://graphics/players/jerseys/" + TeamList.Item(PlayerList.Item(player(ChampIndex)).TeamID).GetLogoPath
            Else
                sPhoto = "disk://graphics/players/jerseys/FA.png"
            End If
        Else
            sPhoto = Nothing
        End If
        output = output + "<image src='" + sPhoto + "' style='max-width:69px; max-height:95px;'>"

        output += "</div>"
        output += "</div>"
        output += "</div>"
        webui.html("#DunkChampImg", output, False)

        output = "<h3>" + PlayerList.Item(player(ChampIndex)).GetFirstName + " " + PlayerList.Item(player(ChampIndex)).GetLastName + "</h4>"
        If (PlayerList.Item(player(ChampIndex)).TeamID > 0) Then output = output + "<image src='disk://graphics/logos/" + TeamList.Item(PlayerList.Item(player(ChampIndex)).TeamID).GetLogoPath + "' style='position:fixed; top:900px; left:1715px; height:160px; width:160px; opacity:1.0'>"
        output = output + "<img src='exe://dayschedule/slamdunk.png' style='position:fixed; top:900px; left:260px'></center>"
        webui.html("#DunkChamp", output, False)
        ' The panels are filled before vbShowDunk runs, so the script sees the finished content.
        webui.executeJavaScript("vbShowDunk()")

        MessagePumpSet(2500)


    End Sub


End Class
