' Works out how many minutes a player should get in a game from the player's credits, the team's
' slot in TeamList and the head coach's rotation setting. Human-run teams first have credits
' forced into a band set by the player's SubOut value. Base minutes then come from one of three
' credit tables: team indexes up to 32, 33 to 64, and the rest. A late-season bonus, a random
' coach adjustment, caps for early season and centers, and an injury cut-off follow. The result is
' finally snapped onto a fixed set of minute values.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class CRosterSetup

    ''' <summary>
    ''' Per-player record holding identity, position, one eligibility flag for each of the five
    ''' positions, morale, credit and injury values, plus Inactive and Used flags.
    ''' </summary>
    Private Structure typPlayer
        Dim PlayerID As Integer
        Dim Position As Integer
        Dim DepthPG As Boolean
        Dim DepthSG As Boolean
        Dim DepthSF As Boolean
        Dim DepthPF As Boolean
        Dim DepthC As Boolean
        Dim Attitude As Integer
        Dim Rhythm As Integer
        Dim Credits As Integer
        Dim InjurySeverity As Integer
        Dim InjuryID As Integer
        Dim Inactive As Boolean
        Dim Used As Boolean
    End Structure

    ''' <summary>
    ''' lCredits is passed ByVal, so the band clamping below changes only this local copy. intTeam
    ''' and intPlayer index TeamList and PlayerList and are only read here.
    ''' </summary>
    Private Function MinToPlay(ByVal lCredits As Integer, ByRef intTeam As Integer, ByRef intPlayer As Integer) As Integer
        '+ Purpose: Compute Minutes to Play


        Dim intMinToPlay As Integer : intMinToPlay = 0
        Dim intCoachID As Integer
        Dim intDepthChart As Integer
        Dim blnInStartingLineup As Boolean
        Dim blnWithCoach As Boolean
        Dim intIndex As Integer
        Dim blnHumanTeam As Boolean : blnHumanTeam = False

        '- Determine Team Managment
        If (TeamList.Item(intTeam).GMID > 0) Then 'Online Team
            ' In online mode the team counts as human when its GM entry in NonPlayerList is human.
            If (League.LocalMode = False) And (NonPlayerList.Item(TeamList.Item(intTeam).GMID).IsHuman = True) Then
                blnHumanTeam = True
            End If
        End If
        ' In local mode the head coach (slot 1) decides instead. Either check alone is enough to
        ' mark the team human.
        If (TeamList.Item(intTeam).GetCoachID(1) > 0) Then 'Local Team
            If (League.LocalMode = True) And (NonPlayerList.Item(TeamList.Item(intTeam).GetCoachID(1)).IsHuman = True) Then
                blnHumanTeam = True
            End If
        End If

        '- Adjust Credits from Human Teams
        If (blnHumanTeam = True) Then
            ' Lower SubOut values force higher credits. For example, SubOut 82 with 1200 credits
            ' is raised to 1500, while SubOut 92 with 1800 is cut to 1000. Below 70 only a floor
            ' of 3000 applies.
            With PlayerList.Item(intPlayer)
                If (.SubOut >= 90) Then 'Part Time Crap
                    If (lCredits > 1000) Then
                        lCredits = 1000
                    End If
                ElseIf (.SubOut >= 85) Then
                    If (lCredits < 1000) Then
                        lCredits = 1000
                    ElseIf (lCredits > 1499) Then
                        lCredits = 1499
                    End If
                ElseIf (.SubOut >= 80) Then
                    If (lCredits < 1500) Then
                        lCredits = 1500
                    ElseIf (lCredits > 1999) Then
                        lCredits = 1999
                    End If
                ElseIf (.SubOut >= 75) Then
                    If (lCredits < 2000) Then
                        lCredits = 2000
                    ElseIf (lCredits > 2499) Then
                        lCredits = 2499
                    End If
                ElseIf (.SubOut >= 70) Then
                    If (lCredits < 2500) Then
                        lCredits = 2500
                    ElseIf (lCredits > 2999) Then
                        lCredits = 2999
                    End If
                Else
                    If (lCredits < 3000) Then
                        lCredits = 3000
                    End If
                End If
            End With
        End If

        '- Get Coaching Staff ID
        intCoachID = TeamList.Item(intTeam).GetCoachID(1)

        '- Minutes Play Based On Credits
        If (intTeam <= 32) Then 'Regular Teams
            '- Determine Starting Lineup
            blnInStartingLineup = False
            ' Starters are the players in the first five depth-chart slots. Starter status only
            ' matters in the first table, and only up to 1600 credits.
            For intIndex = 1 To 5
                If (TeamList.Item(intTeam).GetDepthChart(intIndex) = intPlayer) Then
                    blnInStartingLineup = True
                End If
            Next intIndex

            '- Determine Minutes To Play
            If (lCredits <= 370) Then
                If (blnInStartingLineup = True) Then
                    intMinToPlay = 8
                Else
                    intMinToPlay = 0
                End If
            ElseIf (lCredits <= 630) Then
                If (blnInStartingLineup = True) Then
                    intMinToPlay = 20
                Else
                    intMinToPlay = 18
                End If
            ElseIf (lCredits <= 930) Then
                If (blnInStartingLineup = True) Then
                    intMinToPlay = 24
                Else
                    intMinToPlay = 20
                End If
            ElseIf (lCredits <= 1085) Then
                If (blnInStartingLineup = True) Then
                    intMinToPlay = 28
                Else
                    intMinToPlay = 24
                End If
            ElseIf (lCredits <= 1250) Then
                If (blnInStartingLineup = True) Then
                    intMinToPlay = 30
                Else
                    intMinToPlay = 26
                End If
            ElseIf (lCredits <= 1420) Then
                If (blnInStartingLineup = True) Then
                    intMinToPlay = 30
                Else
                    intMinToPlay = 28
                End If
            ElseIf (lCredits <= 1600) Then
                If (blnInStartingLineup = True) Then
                    intMinToPlay = 32
                Else
                    intMinToPlay = 30
                End If
            ElseIf (lCredits <= 1770) Then
                intMinToPlay = 34
            ElseIf (lCredits <= 2340) Then
                intMinToPlay = 36
            Else
                If (lCredits > 2340) Then
                    intMinToPlay = 38
                End If
            End If

            '- More Minutes Late In The Season For Top Players
            If (League.GameDate > 296) And (lCredits >= 1600) Then
                intMinToPlay = intMinToPlay + 6
            End If

        ElseIf (intTeam <= 64) Then 'Minor League Call-ups

            ' Team indexes 33 to 64 use lower credit thresholds than the first table, and the
            ' scale rises from 14 to 40.
            If (lCredits <= 100) Then
                intMinToPlay = 14
            ElseIf (lCredits <= 150) Then
                intMinToPlay = 20
            ElseIf (lCredits <= 225) Then
                intMinToPlay = 24
            ElseIf (lCredits <= 300) Then
                intMinToPlay = 28
            ElseIf (lCredits <= 400) Then
                intMinToPlay = 30
            ElseIf (lCredits <= 500) Then
                intMinToPlay = 32
            ElseIf (lCredits <= 600) Then
                intMinToPlay = 34
            ElseIf (lCredits <= 700) Then
                intMinToPlay = 36
            ElseIf (lCredits <= 850) Then
                intMinToPlay = 38
            Else
                If (lCredits > 850) Then
                    intMinToPlay = 40
                End If
            End If

        Else 'Minor Leaguers

            ' The remaining teams use a similar 14 to 40 scale with different thresholds. For
            ' example, 500 credits gives 32 here but 34 on a 33 to 64 team.
            If (lCredits <= 45) Then
                intMinToPlay = 14
            ElseIf (lCredits <= 100) Then
                intMinToPlay = 20
            ElseIf (lCredits <= 150) Then
                intMinToPlay = 24
            ElseIf (lCredits <= 200) Then
                intMinToPlay = 28
            ElseIf (lCredits <= 400) Then
                intMinToPlay = 30
            ElseIf (lCredits <= 650) Then
                intMinToPlay = 32
            ElseIf (lCredits <= 900) Then
                intMinToPlay = 34
            ElseIf (lCredits <= 1100) Then
                intMinToPlay = 36
            ElseIf (lCredits <= 1300) Then
                intMinToPlay = 38
            Else
                intMinToPlay = 40
            End If
        End If

        '- Adjust Minutes According to Rotation
        If (intTeam < 500) And (intCoachID > 0) And (League.GameDate >= 119) Then 'Not All-Stars
            blnWithCoach = False

            ' Every roster slot is walked, but only slots 1 to 7 can set the flag, so the player
            ' must be in the top seven.
            For intDepthChart = 1 To TeamList.Item(intTeam).NumPlayers
                If (intDepthChart <= 7) And (TeamList.Item(intTeam).GetDepthChart(intDepthChart) = intPlayer) Then
                    blnWithCoach = True
                End If
            Next intDepthChart

            ' Only players with credits at or below 1600 are adjusted. Higher-credit players keep
            ' their table minutes.
            If (blnWithCoach = True) And (lCredits <= 1600) Then 'Top Players and Coach Works with Somebody
                ' Rotations 1 to 4 add minutes and 7 to 10 remove them. Any other value leaves
                ' minutes unchanged. Each branch makes one RandomRange draw from 1 to 100.
                If (NonPlayerList.Item(intCoachID).Rotation = 1) Then '+ Uptempo - Pressure

                    If (RandomRange(1, 100) <= 50) Then
                        intMinToPlay = intMinToPlay + 6
                    Else
                        intMinToPlay = intMinToPlay + 4
                    End If

                ElseIf (NonPlayerList.Item(intCoachID).Rotation = 2) Then '+ Uptempo - Deny

                    ' A draw of 75 or less gives +4, so +4 comes about three times in four and +2
                    ' otherwise.
                    If (RandomRange(1, 100) <= 75) Then
                        intMinToPlay = intMinToPlay + 4
                    Else
                        intMinToPlay = intMinToPlay + 2
                    End If

                ElseIf (NonPlayerList.Item(intCoachID).Rotation = 3) Then '+ Uptempo - Trap

                    If (RandomRange(1, 100) <= 50) Then
                        intMinToPlay = intMinToPlay + 4
                    Else
                        intMinToPlay = intMinToPlay + 2
                    End If

                ElseIf (NonPlayerList.Item(intCoachID).Rotation = 4) Then '+ Uptempo - Zone

                    If (RandomRange(1, 100) <= 50) Then
                        intMinToPlay = intMinToPlay + 2
                    Else
                        intMinToPlay = intMinToPlay + 0
                    End If
                ElseIf (NonPlayerList.Item(intCoachID).Rotation = 7) Then
                    If (RandomRange(1, 100) <= 50) Then
                        intMinToPlay = intMinToPlay - 0
                    Else
                        intMinToPlay = intMinToPlay - 2
                    End If

                ElseIf (NonPlayerList.Item(intCoachID).Rotation = 8) Then
                    If (RandomRange(1, 100) <= 50) Then
                        intMinToPlay = intMinToPlay - 2
                    Else
                        intMinToPlay = intMinToPlay - 4
                    End If

                ElseIf (NonPlayerList.Item(intCoachID).Rotation = 9) Then
                    ' A draw of 25 or less gives the smaller cut of 2, so the cut of 4 comes about
                    ' three times in four.
                    If (RandomRange(1, 100) <= 25) Then
                        intMinToPlay = intMinToPlay - 2
                    Else
                        intMinToPlay = intMinToPlay - 4
                    End If

                ElseIf (NonPlayerList.Item(intCoachID).Rotation = 10) Then
                    If (RandomRange(1, 100) <= 50) Then
                        intMinToPlay = intMinToPlay - 4
                    Else
                        intMinToPlay = intMinToPlay - 6
                    End If
                End If
            End If

        End If 'Not All Stars

        '- Minutes Played Is Capped for Pre July 19th
        If (League.GameDate < 296) Then
            If (intMinToPlay > 38) Then
                intMinToPlay = 38
            End If
        End If

        '- Centers Minutes Shortened When Greater than 34
        If (intMinToPlay >= 34) And (PlayerList.Item(intPlayer).Position = 5) Then
            intMinToPlay = intMinToPlay - 2
        End If

        '- Injured Players Do Not Play
        If (PlayerList.Item(intPlayer).InjuryID > 0) Then 'Injured
            If (InjuryList.Item(PlayerList.Item(intPlayer).InjuryID).InjuryCode > 2) Then 'Resistant
                intMinToPlay = 0
            End If
        End If

        '- Error Check Minutes
        If (intMinToPlay > 48) Then
            intMinToPlay = 48
        ElseIf (intMinToPlay > 44) And (intMinToPlay < 48) Then
            intMinToPlay = 44
        ElseIf (intMinToPlay > 24) And (intMinToPlay < 28) Then
            intMinToPlay = 24
        ElseIf (intMinToPlay > 20) And (intMinToPlay < 24) Then
            intMinToPlay = 20
        ElseIf (intMinToPlay > 14) And (intMinToPlay < 20) Then
            intMinToPlay = 14
        ElseIf (intMinToPlay > 8) And (intMinToPlay < 14) Then
            intMinToPlay = 8
        ElseIf (intMinToPlay > 4) And (intMinToPlay < 8) Then
            intMinToPlay = 4
        ElseIf (intMinToPlay < 0) Then
            ' Negative totals can only come from rotation cuts on low base minutes, such as 0
            ' minus 4.
            intMinToPlay = 0
        End If

        '- Return Minutes To Play
        MinToPlay = intMinToPlay

    End Function

End Class
