' Fills one row of a team's substitution matrix with a player. MinToPlay turns the player's
' Credits into a value. That value selects a set of columns between 1 and 24, and the player's
' index is written into every column in the set on row intSpot that still holds 0. Row 20 is
' folded onto row 2 with a reduced value first, and because the parameters are ByRef the caller
' sees intSpot changed to 2. Teams numbered 64 or below and teams above 64 use separate column
' tables. For values 30 to 38 in the first table, a random roll together with the player's PG/SF
' standing picks between two column sets. Only zero cells are written, so repeated calls for
' different players on the same row share out the columns in call order, and earlier players keep
' what they took.
Imports ElectricUI

Partial Public Class CRosterSetup

#Region "V5"
    ''' <summary>
    ''' All work is done through side effects on TeamList.Item(intTeam), and nothing is returned. In
    ''' every table the number of candidate columns is half the value being matched: 48 gives all 24
    ''' columns, 30 gives 15 and 4 gives 2. At most that many cells are written, and fewer when some
    ''' are already taken. A value that matches no Case, such as 16 or any odd number, leaves the
    ''' matrix untouched.
    ''' </summary>
    Private Sub AssignTime(ByRef intTeam As Integer, ByRef intPlayer As Integer, ByRef intSpot As Integer)

        ' i is the column index from 1 to 24, and every loop below reuses it.
        Dim i As Integer
        ' intRoll is only set in the 30 to 38 cases of the first table.
        Dim intRoll As Integer
        ' MinToPlay receives the Credits and the team and player indices but not intSpot, so the
        ' same value applies whatever row is being filled, except for the reduction made for row
        ' 20 below.
        Dim abilities As Integer = MinToPlay(PlayerList.Item(intPlayer).Credits, intTeam, intPlayer)

        ' Row 20 is redirected to row 2 with a smaller value. The rewritten intSpot is used by
        ' every GetSubMatrix and SetSubMatrix call below and, being ByRef, is also handed back to
        ' the caller.
        If intSpot = 20 Then
            intSpot = 2
            ' The thresholds are checked from the top down. A value of 40 becomes 26 (13 columns),
            ' 28 becomes 22 (11 columns), and anything under 26, including values like 16 that
            ' have no Case of their own, becomes 18 (9 columns).
            If abilities >= 32 Then
                abilities = 26
            ElseIf abilities >= 26 Then
                abilities = 22
            Else
                abilities = 18
            End If
        End If

        ' Team index 64 is the boundary: indices up to and including 64, zero and negatives
        ' included, use the first table, and all others use the second.
        Select Case intTeam
            Case Is <= 64
                ' Every branch follows one pattern. It scans columns 1 to 24, skips the excluded
                ' columns (or keeps only the listed ones), and writes the player into each
                ' remaining column of row intSpot whose cell is 0. VB's And does not
                ' short-circuit, so GetSubMatrix is called for every column, excluded ones
                ' included.
                Select Case abilities
                    Case Is = 48
                        ' With 48 nothing is excluded, so the player takes every empty cell in the
                        ' row.
                        For i = 1 To 24
                            If TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                ' A cell counts as free only while GetSubMatrix returns 0.
                                ' SetSubMatrix takes the value first, then the same row and column
                                ' that GetSubMatrix reads.
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 44 leaves out two columns, giving 22 candidates.
                    Case Is = 44
                        For i = 1 To 24
                            If Not i = 8 And Not i = 20 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 42 leaves out three columns, giving 21 candidates.
                    Case Is = 42
                        For i = 1 To 24
                            If Not i = 6 And Not i = 12 And Not i = 18 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 40 leaves out four columns, giving 20 candidates.
                    Case Is = 40
                        For i = 1 To 24
                            If Not i = 7 And Not i = 8 And Not i = 19 And Not i = 20 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' Values 38 down to 30 choose between two exclusion sets with a roll. Players
                    ' whose Position is PG or SF, or who hold the team's PG or SF depth-chart
                    ' slot, get the first set on rolls of 95 or less and the second otherwise.
                    ' Every other player gets them the other way round. Both sets remove the same
                    ' number of columns, so the roll changes which columns are filled, not how
                    ' many.
                    Case 38
                        ' A fresh roll is drawn on each call, so calling again for the same player
                        ' can use the other set. A second call only adds cells that are still 0.
                        intRoll = ModGlobals.RandomRange(1, 100)
                        ' The depth-chart checks let a player listed at PG or SF take this path
                        ' even when Position says otherwise. Or evaluates all four tests.
                        If PlayerList.Item(intPlayer).Position = DDS_Enum.POSN.PG Or PlayerList.Item(intPlayer).Position = DDS_Enum.POSN.SF Or TeamList.Item(intTeam).GetDepthChart(DDS_Enum.POSN.PG) = intPlayer Or TeamList.Item(intTeam).GetDepthChart(DDS_Enum.POSN.SF) = intPlayer Then
                            If intRoll <= 95 Then
                                For i = 1 To 24
                                    ' For a PG with a value of 38 and a roll of 40, this writes
                                    ' every empty column except 5, 6, 12, 17 and 18, which is 19
                                    ' candidates.
                                    If Not i = 5 And Not i = 6 And Not i = 12 And Not i = 17 And Not i = 18 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            Else
                                ' Rolls above 95 switch to the set that non-PG/SF players normally
                                ' get.
                                For i = 1 To 24
                                    If Not i = 7 And Not i = 8 And Not i = 9 And Not i = 19 And Not i = 20 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            End If
                        Else
                            ' Players outside PG and SF take the 7, 8, 9, 19, 20 set on most
                            ' rolls, which mirrors the branch above.
                            If intRoll <= 95 Then
                                For i = 1 To 24
                                    If Not i = 7 And Not i = 8 And Not i = 9 And Not i = 19 And Not i = 20 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            Else
                                For i = 1 To 24
                                    If Not i = 5 And Not i = 6 And Not i = 12 And Not i = 17 And Not i = 18 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            End If
                        End If
                    ' 36 drops six columns with either set, leaving 18 candidates.
                    Case Is = 36
                        intRoll = ModGlobals.RandomRange(1, 100)
                        If PlayerList.Item(intPlayer).Position = DDS_Enum.POSN.PG Or PlayerList.Item(intPlayer).Position = DDS_Enum.POSN.SF Or TeamList.Item(intTeam).GetDepthChart(DDS_Enum.POSN.PG) = intPlayer Or TeamList.Item(intTeam).GetDepthChart(DDS_Enum.POSN.SF) = intPlayer Then
                            If intRoll <= 95 Then
                                For i = 1 To 24
                                    If Not i = 5 And Not i = 6 And Not i = 7 And Not i = 17 And Not i = 18 And Not i = 19 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            Else
                                For i = 1 To 24
                                    If Not i = 7 And Not i = 8 And Not i = 9 And Not i = 16 And Not i = 20 And Not i = 21 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            End If
                        Else
                            If intRoll <= 95 Then
                                For i = 1 To 24
                                    If Not i = 7 And Not i = 8 And Not i = 9 And Not i = 16 And Not i = 20 And Not i = 21 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            Else
                                For i = 1 To 24
                                    If Not i = 5 And Not i = 6 And Not i = 7 And Not i = 17 And Not i = 18 And Not i = 19 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            End If
                        End If
                    ' 34 drops seven columns with either set, leaving 17 candidates. The two sets
                    ' share columns 18, 19 and 20.
                    Case Is = 34
                        intRoll = ModGlobals.RandomRange(1, 100)
                        If PlayerList.Item(intPlayer).Position = DDS_Enum.POSN.PG Or PlayerList.Item(intPlayer).Position = DDS_Enum.POSN.SF Or TeamList.Item(intTeam).GetDepthChart(DDS_Enum.POSN.PG) = intPlayer Or TeamList.Item(intTeam).GetDepthChart(DDS_Enum.POSN.SF) = intPlayer Then
                            If intRoll <= 95 Then
                                For i = 1 To 24
                                    If Not i = 5 And Not i = 6 And Not i = 12 And Not i = 17 And Not i = 18 And Not i = 19 And Not i = 20 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            Else
                                For i = 1 To 24
                                    If Not i = 7 And Not i = 8 And Not i = 9 And Not i = 18 And Not i = 19 And Not i = 20 And Not i = 21 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            End If
                        Else
                            If intRoll <= 95 Then
                                For i = 1 To 24
                                    If Not i = 7 And Not i = 8 And Not i = 9 And Not i = 18 And Not i = 19 And Not i = 20 And Not i = 21 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            Else
                                For i = 1 To 24
                                    If Not i = 5 And Not i = 6 And Not i = 12 And Not i = 17 And Not i = 18 And Not i = 19 And Not i = 20 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            End If
                        End If
                    ' 32 drops eight columns with either set, leaving 16. The PG/SF set removes
                    ' the pairs 6-7, 11-12, 16-17 and 21-22, while the other set removes 6 to 9
                    ' and 18 to 21.
                    Case Is = 32
                        intRoll = ModGlobals.RandomRange(1, 100)
                        If PlayerList.Item(intPlayer).Position = DDS_Enum.POSN.PG Or PlayerList.Item(intPlayer).Position = DDS_Enum.POSN.SF Or TeamList.Item(intTeam).GetDepthChart(DDS_Enum.POSN.PG) = intPlayer Or TeamList.Item(intTeam).GetDepthChart(DDS_Enum.POSN.SF) = intPlayer Then
                            If intRoll <= 95 Then
                                For i = 1 To 24
                                    If Not i = 6 And Not i = 7 And Not i = 11 And Not i = 12 And Not i = 16 And Not i = 17 And Not i = 21 And Not i = 22 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            Else
                                For i = 1 To 24
                                    If Not i = 6 And Not i = 7 And Not i = 8 And Not i = 9 And Not i = 18 And Not i = 19 And Not i = 20 And Not i = 21 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            End If
                        Else
                            If intRoll <= 95 Then
                                For i = 1 To 24
                                    If Not i = 6 And Not i = 7 And Not i = 8 And Not i = 9 And Not i = 18 And Not i = 19 And Not i = 20 And Not i = 21 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            Else
                                For i = 1 To 24
                                    If Not i = 6 And Not i = 7 And Not i = 11 And Not i = 12 And Not i = 16 And Not i = 17 And Not i = 21 And Not i = 22 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            End If
                        End If
                    ' 30 drops nine columns with either set, leaving 15 candidates.
                    Case Is = 30
                        intRoll = ModGlobals.RandomRange(1, 100)
                        If PlayerList.Item(intPlayer).Position = DDS_Enum.POSN.PG Or PlayerList.Item(intPlayer).Position = DDS_Enum.POSN.SF Or TeamList.Item(intTeam).GetDepthChart(DDS_Enum.POSN.PG) = intPlayer Or TeamList.Item(intTeam).GetDepthChart(DDS_Enum.POSN.SF) = intPlayer Then
                            If intRoll <= 95 Then
                                For i = 1 To 24
                                    If Not i = 4 And Not i = 5 And Not i = 6 And Not i = 11 And Not i = 12 And Not i = 17 And Not i = 18 And Not i = 19 And Not i = 20 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            Else
                                For i = 1 To 24
                                    If Not i = 5 And Not i = 6 And Not i = 7 And Not i = 8 And Not i = 9 And Not i = 16 And Not i = 17 And Not i = 20 And Not i = 21 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            End If
                        Else
                            If intRoll <= 95 Then
                                For i = 1 To 24
                                    If Not i = 5 And Not i = 6 And Not i = 7 And Not i = 8 And Not i = 9 And Not i = 16 And Not i = 17 And Not i = 20 And Not i = 21 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            Else
                                For i = 1 To 24
                                    If Not i = 4 And Not i = 5 And Not i = 6 And Not i = 11 And Not i = 12 And Not i = 17 And Not i = 18 And Not i = 19 And Not i = 20 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                                    End If
                                Next
                            End If
                        End If
                    ' From 28 down there is no roll, and one exclusion set applies whatever the
                    ' position. 28 drops ten columns, leaving 14.
                    Case Is = 28
                        For i = 1 To 24
                            If Not i = 5 And Not i = 6 And Not i = 7 And Not i = 10 And Not i = 11 And Not i = 12 And Not i = 16 And Not i = 17 And Not i = 21 And Not i = 22 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 26 drops eleven columns, leaving 13. A row-20 call lands here when MinToPlay
                    ' returned 32 or more.
                    Case Is = 26
                        For i = 1 To 24
                            If Not i = 6 And Not i = 7 And Not i = 8 And Not i = 9 And Not i = 10 And Not i = 16 And Not i = 17 And Not i = 18 And Not i = 22 And Not i = 23 And Not i = 24 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 24 drops twelve columns, leaving 12.
                    Case Is = 24
                        For i = 1 To 24
                            If Not i = 4 And Not i = 5 And Not i = 6 And Not i = 7 And Not i = 8 And Not i = 9 And Not i = 16 And Not i = 17 And Not i = 18 And Not i = 19 And Not i = 20 And Not i = 21 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 22 drops thirteen columns, leaving 11. A row-20 call lands here when the
                    ' value was 26 to 31.
                    Case Is = 22
                        For i = 1 To 24
                            If Not i = 5 And Not i = 6 And Not i = 7 And Not i = 8 And Not i = 9 And Not i = 10 And Not i = 16 And Not i = 17 And Not i = 18 And Not i = 21 And Not i = 22 And Not i = 23 And Not i = 24 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 20 drops fourteen columns, leaving 10.
                    Case Is = 20
                        For i = 1 To 24
                            If Not i = 5 And Not i = 6 And Not i = 7 And Not i = 8 And Not i = 9 And Not i = 10 And Not i = 11 And Not i = 15 And Not i = 16 And Not i = 17 And Not i = 18 And Not i = 19 And Not i = 20 And Not i = 21 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 18 drops fifteen columns, leaving 9. Every row-20 call with a value under 26
                    ' lands here.
                    Case Is = 18
                        For i = 1 To 24
                            If Not i = 4 And Not i = 5 And Not i = 6 And Not i = 7 And Not i = 8 And Not i = 9 And Not i = 10 And Not i = 15 And Not i = 16 And Not i = 17 And Not i = 18 And Not i = 21 And Not i = 22 And Not i = 23 And Not i = 24 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' From 14 down the test becomes an allow-list, so only the named columns are
                    ' candidates. 14 allows seven columns.
                    Case Is = 14
                        For i = 1 To 24
                            If (i = 1 Or i = 2 Or i = 7 Or i = 13 Or i = 14 Or i = 23 Or i = 24) And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 8 keeps only the two columns at each end of the 1 to 24 range.
                    Case Is = 8
                        For i = 1 To 24
                            If (i = 1 Or i = 2 Or i = 23 Or i = 24) And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 4 keeps only the first and last columns.
                    Case Is = 4
                        For i = 1 To 24
                            If (i = 1 Or i = 24) And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                End Select

            ' Teams above 64 use a second table. Its exclusion sets always include columns 6, 12,
            ' 18 and 24, and its allow-lists never name them, so this branch never writes those
            ' four columns. Its largest listed value is 40.
            Case Else
                ' Only 40, 38, 36, 34, 32, 30, 28, 24, 20, 14, 8 and 4 have a Case here, and any
                ' other value assigns nothing. This table has no roll and no position check.
                Select Case abilities
                    ' 40 removes just the four fixed columns, leaving 20 candidates.
                    Case Is = 40
                        For i = 1 To 24
                            If Not i = 6 And Not i = 12 And Not i = 18 And Not i = 24 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 38 removes one column on top of the fixed four, leaving 19.
                    Case Is = 38
                        For i = 1 To 24
                            If Not i = 6 And Not i = 12 And Not i = 18 And Not i = 24 And Not i = 7 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 36 removes two columns on top of the fixed four, leaving 18.
                    Case Is = 36
                        For i = 1 To 24
                            If Not i = 6 And Not i = 12 And Not i = 18 And Not i = 24 And Not i = 8 And Not i = 19 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' Each step down adds exclusions on top of the fixed four and keeps the
                    ' candidate count at half the value: 34 gives 17, 32 gives 16, 30 gives 15 and
                    ' 28 gives 14.
                    Case Is = 34
                        For i = 1 To 24
                            If Not i = 6 And Not i = 12 And Not i = 18 And Not i = 24 And Not i = 5 And Not i = 7 And Not i = 17 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    Case Is = 32
                        For i = 1 To 24
                            If Not i = 6 And Not i = 12 And Not i = 18 And Not i = 24 And Not i = 7 And Not i = 8 And Not i = 17 And Not i = 19 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    Case Is = 30
                        For i = 1 To 24
                            If Not i = 6 And Not i = 12 And Not i = 18 And Not i = 24 And Not i = 4 And Not i = 5 And Not i = 11 And Not i = 19 And Not i = 20 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    Case Is = 28
                        For i = 1 To 24
                            If Not i = 6 And Not i = 12 And Not i = 18 And Not i = 24 And Not i = 7 And Not i = 8 And Not i = 9 And Not i = 17 And Not i = 19 And Not i = 20 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 24 excludes twelve columns in all, leaving 12 candidates.
                    Case Is = 24
                        For i = 1 To 24
                            If Not i = 6 And Not i = 12 And Not i = 18 And Not i = 24 And Not i = 4 And Not i = 5 And Not i = 10 And Not i = 11 And Not i = 16 And Not i = 17 And Not i = 19 And Not i = 20 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 20 excludes fourteen columns in all, leaving 10 candidates.
                    Case Is = 20
                        For i = 1 To 24
                            If Not i = 6 And Not i = 12 And Not i = 18 And Not i = 24 And Not i = 4 And Not i = 5 And Not i = 7 And Not i = 8 And Not i = 9 And Not i = 16 And Not i = 17 And Not i = 19 And Not i = 20 And Not i = 21 And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' From 14 down this table also switches to allow-lists, built around column 23
                    ' instead of 24 since 24 is never written here. 14 allows seven columns.
                    Case Is = 14
                        For i = 1 To 24
                            If (i = 1 Or i = 2 Or i = 3 Or i = 13 Or i = 14 Or i = 22 Or i = 23) And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 8 keeps two columns from each end of the span 1 to 23.
                    Case Is = 8
                        For i = 1 To 24
                            If (i = 1 Or i = 2 Or i = 22 Or i = 23) And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                    ' 4 keeps column 1 and column 23, the last column this table writes.
                    Case Is = 4
                        For i = 1 To 24
                            If (i = 1 Or i = 23) And TeamList.Item(intTeam).GetSubMatrix(intSpot, i) = 0 Then
                                TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, i)
                            End If
                        Next
                End Select
        End Select

    End Sub

#End Region


End Class
