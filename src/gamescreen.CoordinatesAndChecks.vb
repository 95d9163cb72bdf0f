' Holds the court layout and the rule checks for a game page. Three lookup functions take a half,
' a spot number from 1 to 16, a team and a possession flag, and return offsets for player markers
' and the ball. Four predicates scan the lineup and roster arrays to decide whether a player is
' already on the floor, in foul trouble, tired, or able to fill a position. ContinueGame is the
' step routine: it halts on a foul-out, otherwise runs one possession and records in ContinueOn
' whether play may go on. The game-over path needs two calls, the first setting sGameOver and the
' second showing the post view.
Option Strict Off
Option Explicit On

Imports ElectricUI
Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground


    ''' <summary>
    ''' Set only by ContinueGame here. It is True when another step may follow, and False after a
    ''' foul-out, after a dead ball with PauseAtStops on, or at the end of the game. Declared with
    ''' Dim at class level, so it is private to gamescreen.
    ''' </summary>
    Dim ContinueOn As Boolean

    ''' <summary>
    ''' Returns the ball's vertical offset for a spot. With Half = 2, Possession 0 picks the top
    ''' table and anything else the bottom table; for every other Half the choice is reversed.
    ''' Example: Half 1, Possession 0, spot 5 gives 550, while Half 2, Possession 0, spot 5 gives
    ''' 70. Each top value equals GetTopCord's Half 1, Team 0, Possession 0 entry plus 8 (292 + 8 =
    ''' 300 for spot 1). Each bottom value equals its Half 1, Team 1, Possession 1 entry plus 8, so
    ''' edits must be kept in step.
    ''' </summary>
    Public Function GetTopBallCord(ByRef Half As Integer, ByRef spot As Integer, ByRef Possession As Integer)
        Dim newSpot As Object
        ' Starts at 0, so a spot outside 1 to 16 returns 0 rather than Nothing; with no As clause
        ' the function's result is an Object.
        newSpot = 0

        If Half = 2 Then
            ' Only exactly 0 selects the top table here; 1 or any other value falls through to the
            ' bottom table.
            If Possession = 0 Then
                'top ball positions
                If spot = 1 Then
                    newSpot = 300 'C Guy 1
                ElseIf spot = 2 Then
                    newSpot = 484 'PF 1
                ElseIf spot = 3 Then
                    newSpot = 136 'PF 2
                ElseIf spot = 4 Then
                    newSpot = 544 'sg 1
                ElseIf spot = 5 Then
                    newSpot = 70 'sg 2
                ElseIf spot = 6 Then
                    newSpot = 460 'sf 1
                ElseIf spot = 7 Then
                    newSpot = 148 ' sf 2
                ElseIf spot = 8 Then
                    newSpot = 462 'pg 1
                ElseIf spot = 9 Then
                    newSpot = 142 'pg 2
                ElseIf spot = 10 Then
                    newSpot = 380 'c 1
                ElseIf spot = 11 Then
                    newSpot = 224 'c 2
                ElseIf spot = 12 Then
                    newSpot = 398 'c 3
                ElseIf spot = 13 Then
                    newSpot = 208 'c 4
                ElseIf spot = 14 Then
                    newSpot = 310
                ElseIf spot = 15 Then
                    newSpot = 308
                ElseIf spot = 16 Then
                    newSpot = 310
                End If
            Else
                'bottom ball positions
                If spot = 1 Then
                    newSpot = 320 'C Guy 1
                ElseIf spot = 2 Then
                    newSpot = 136 'PF 1
                ElseIf spot = 3 Then
                    newSpot = 484 'PF 2
                ElseIf spot = 4 Then
                    newSpot = 76 'SG 1
                ElseIf spot = 5 Then
                    newSpot = 550 ' SG 2
                ElseIf spot = 6 Then
                    newSpot = 160 'sf 1
                ElseIf spot = 7 Then
                    newSpot = 472 'sf 2
                ElseIf spot = 8 Then
                    newSpot = 158 'pg 1
                ElseIf spot = 9 Then
                    newSpot = 478 'pg 2
                ElseIf spot = 10 Then
                    newSpot = 240
                ElseIf spot = 11 Then
                    newSpot = 396
                ElseIf spot = 12 Then
                    newSpot = 222
                ElseIf spot = 13 Then
                    newSpot = 412
                ElseIf spot = 14 Then
                    newSpot = 310
                ElseIf spot = 15 Then
                    newSpot = 312
                ElseIf spot = 16 Then
                    newSpot = 310
                End If
            End If

            Return newSpot
        Else
            ' Any Half other than 2, including 0 or 3, takes this branch, which uses the same two
            ' tables as above with the Possession test reversed.
            If Possession = 0 Then
                'bottom ball positions
                If spot = 1 Then
                    newSpot = 320 'C Guy 1
                ElseIf spot = 2 Then
                    newSpot = 136 'PF 1
                ElseIf spot = 3 Then
                    newSpot = 484 'PF 2
                ElseIf spot = 4 Then
                    newSpot = 76 'SG 1
                ElseIf spot = 5 Then
                    newSpot = 550 ' SG 2
                ElseIf spot = 6 Then
                    newSpot = 160 'sf 1
                ElseIf spot = 7 Then
                    newSpot = 472 'sf 2
                ElseIf spot = 8 Then
                    newSpot = 158 'pg 1
                ElseIf spot = 9 Then
                    newSpot = 478 'pg 2
                ElseIf spot = 10 Then
                    newSpot = 240
                ElseIf spot = 11 Then
                    newSpot = 396
                ElseIf spot = 12 Then
                    newSpot = 222
                ElseIf spot = 13 Then
                    newSpot = 412
                ElseIf spot = 14 Then
                    newSpot = 310
                ElseIf spot = 15 Then
                    newSpot = 312
                ElseIf spot = 16 Then
                    newSpot = 310
                End If
            Else
                'top ball positions
                If spot = 1 Then
                    newSpot = 300 'C Guy 1
                ElseIf spot = 2 Then
                    newSpot = 484 'PF 1
                ElseIf spot = 3 Then
                    newSpot = 136 'PF 2
                ElseIf spot = 4 Then
                    newSpot = 544 'sg 1
                ElseIf spot = 5 Then
                    newSpot = 70 'sg 2
                ElseIf spot = 6 Then
                    newSpot = 460 'sf 1
                ElseIf spot = 7 Then
                    newSpot = 148 ' sf 2
                ElseIf spot = 8 Then
                    newSpot = 462 'pg 1
                ElseIf spot = 9 Then
                    newSpot = 142 'pg 2
                ElseIf spot = 10 Then
                    newSpot = 380 'c 1
                ElseIf spot = 11 Then
                    newSpot = 224 'c 2
                ElseIf spot = 12 Then
                    newSpot = 398 'c 3
                ElseIf spot = 13 Then
                    newSpot = 208 'c 4
                ElseIf spot = 14 Then
                    newSpot = 310
                ElseIf spot = 15 Then
                    newSpot = 308
                ElseIf spot = 16 Then
                    newSpot = 310
                End If
            End If
        End If

        Return newSpot
    End Function
    ''' <summary>
    ''' Returns a player marker's horizontal offset from four 16-entry tables. In the first half,
    ''' Possession 0 gives the high-value tables (630 to 910) for both teams and Possession 1 the
    ''' low-value ones (89 to 369). In the second half Team and Possession are both swapped, so Half
    ''' 2, Team 1, Possession 1, spot 4 returns 860, the same as Half 1, Team 0, Possession 0, spot
    ''' 4. A spot outside 1 to 16 returns 0.
    ''' </summary>
    Public Function GetLeftCord(ByRef Half As Integer, ByRef spot As Integer, ByRef Team As Integer, ByRef Possession As Integer)
        Dim newSpot As Object
        newSpot = 0

        ' Only Half = 1 counts as the first half; every other value, including 0, is handled by
        ' the second-half branch below.
        If Half = 1 Then
            ' Team is compared with 0 only, so any nonzero team number takes the Else branch.
            If Team = 0 Then
                'the home team is shooting on the left in the 1st half

                If Possession = 0 Then
                    ' Team 0 with Possession 0 uses this table; the later tables keep the same
                    ' spot order, so spot n always means the same role across all four.
                    If spot = 1 Then
                        newSpot = 630 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 672 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 669 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 860 'sg 1
                    ElseIf spot = 5 Then
                        newSpot = 844 'sg 2
                    ElseIf spot = 6 Then
                        newSpot = 786 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 776 ' sf 2
                    ElseIf spot = 8 Then
                        newSpot = 898 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 892 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 750 'c 1
                    ElseIf spot = 11 Then
                        newSpot = 754 'c 2
                    ElseIf spot = 12 Then
                        newSpot = 864 'c 3
                    ElseIf spot = 13 Then
                        newSpot = 860 'c 4
                    ElseIf spot = 14 Then
                        newSpot = 736
                    ElseIf spot = 15 Then
                        newSpot = 813
                    ElseIf spot = 16 Then
                        newSpot = 884
                    End If
                Else
                    ' Team 0 with any Possession other than 0 lands here and gets a low-value
                    ' table.
                    If spot = 1 Then
                        newSpot = 339 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 293 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 301 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 133 'SG 1
                    ElseIf spot = 5 Then
                        newSpot = 163 ' SG 2
                    ElseIf spot = 6 Then
                        newSpot = 183 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 197 'sf 2
                    ElseIf spot = 8 Then
                        newSpot = 97 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 107 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 221
                    ElseIf spot = 11 Then
                        newSpot = 217
                    ElseIf spot = 12 Then
                        newSpot = 115
                    ElseIf spot = 13 Then
                        newSpot = 115
                    ElseIf spot = 14 Then
                        newSpot = 233
                    ElseIf spot = 15 Then
                        newSpot = 157
                    ElseIf spot = 16 Then
                        newSpot = 89
                    End If
                End If
            Else
                ' For a nonzero Team the test is Possession = 1, whereas Team 0 tested Possession
                ' = 0. For teams 0 and 1, the first table is chosen when Possession equals Team,
                ' and any other Possession uses the high-value table further down.
                If Possession = 1 Then
                    'the Away team is shooting on the left in the 1st half
                    If spot = 1 Then
                        newSpot = 369 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 327 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 330 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 139 'SG 1
                    ElseIf spot = 5 Then
                        newSpot = 155 ' SG 2
                    ElseIf spot = 6 Then
                        newSpot = 213 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 223 'sf 2
                    ElseIf spot = 8 Then
                        newSpot = 101 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 107 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 249
                    ElseIf spot = 11 Then
                        newSpot = 245
                    ElseIf spot = 12 Then
                        newSpot = 135
                    ElseIf spot = 13 Then
                        newSpot = 139
                    ElseIf spot = 14 Then
                        newSpot = 263
                    ElseIf spot = 15 Then
                        newSpot = 186
                    ElseIf spot = 16 Then
                        newSpot = 115
                    End If
                Else
                    If spot = 1 Then
                        newSpot = 660 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 706 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 698 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 866 'sg 1
                    ElseIf spot = 5 Then
                        newSpot = 836 'sg 2
                    ElseIf spot = 6 Then
                        newSpot = 816 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 802 ' sf 2
                    ElseIf spot = 8 Then
                        newSpot = 902 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 892 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 778 'c 1
                    ElseIf spot = 11 Then
                        newSpot = 782 'c 2
                    ElseIf spot = 12 Then
                        newSpot = 884 'c 3
                    ElseIf spot = 13 Then
                        newSpot = 884 'c 4
                    ElseIf spot = 14 Then
                        newSpot = 766
                    ElseIf spot = 15 Then
                        newSpot = 842
                    ElseIf spot = 16 Then
                        newSpot = 910
                    End If
                End If
            End If
        Else
            'second Half
            If Team = 1 Then

                ' The second half flips the team test to Team = 1 and reuses the first-half
                ' tables. This one equals the Half 1, Team 0, Possession 0 table, and its Else
                ' equals the Half 1, Team 0 table for other Possession values.
                If Possession = 1 Then
                    'the Away team is shooting on the left in the 2nd half
                    If spot = 1 Then
                        newSpot = 630 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 672 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 669 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 860 'sg 1
                    ElseIf spot = 5 Then
                        newSpot = 844 'sg 2
                    ElseIf spot = 6 Then
                        newSpot = 786 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 776 ' sf 2
                    ElseIf spot = 8 Then
                        newSpot = 898 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 892 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 750 'c 1
                    ElseIf spot = 11 Then
                        newSpot = 754 'c 2
                    ElseIf spot = 12 Then
                        newSpot = 864 'c 3
                    ElseIf spot = 13 Then
                        newSpot = 860 'c 4
                    ElseIf spot = 14 Then
                        newSpot = 736
                    ElseIf spot = 15 Then
                        newSpot = 813
                    ElseIf spot = 16 Then
                        newSpot = 884
                    End If
                Else
                    If spot = 1 Then
                        newSpot = 339 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 293 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 301 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 133 'SG 1
                    ElseIf spot = 5 Then
                        newSpot = 163 ' SG 2
                    ElseIf spot = 6 Then
                        newSpot = 183 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 197 'sf 2
                    ElseIf spot = 8 Then
                        newSpot = 97 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 107 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 221
                    ElseIf spot = 11 Then
                        newSpot = 217
                    ElseIf spot = 12 Then
                        newSpot = 115
                    ElseIf spot = 13 Then
                        newSpot = 115
                    ElseIf spot = 14 Then
                        newSpot = 233
                    ElseIf spot = 15 Then
                        newSpot = 157
                    ElseIf spot = 16 Then
                        newSpot = 89
                    End If
                End If

            Else
                'the Home team is shooting on the left in the 2nd half
                If Possession = 0 Then
                    ' Team 0 with Possession 0 in the second half gets the first-half Team 1,
                    ' Possession 1 table. Any other Possession gets the first-half Team 1 table
                    ' used when Possession is not 1.
                    If spot = 1 Then
                        newSpot = 369 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 327 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 330 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 139 'SG 1
                    ElseIf spot = 5 Then
                        newSpot = 155 ' SG 2
                    ElseIf spot = 6 Then
                        newSpot = 213 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 223 'sf 2
                    ElseIf spot = 8 Then
                        newSpot = 101 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 107 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 249
                    ElseIf spot = 11 Then
                        newSpot = 245
                    ElseIf spot = 12 Then
                        newSpot = 135
                    ElseIf spot = 13 Then
                        newSpot = 139
                    ElseIf spot = 14 Then
                        newSpot = 263
                    ElseIf spot = 15 Then
                        newSpot = 186
                    ElseIf spot = 16 Then
                        newSpot = 115
                    End If
                Else
                    If spot = 1 Then
                        newSpot = 660 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 706 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 698 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 866 'sg 1
                    ElseIf spot = 5 Then
                        newSpot = 836 'sg 2
                    ElseIf spot = 6 Then
                        newSpot = 816 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 802 ' sf 2
                    ElseIf spot = 8 Then
                        newSpot = 902 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 892 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 778 'c 1
                    ElseIf spot = 11 Then
                        newSpot = 782 'c 2
                    ElseIf spot = 12 Then
                        newSpot = 884 'c 3
                    ElseIf spot = 13 Then
                        newSpot = 884 'c 4
                    ElseIf spot = 14 Then
                        newSpot = 766
                    ElseIf spot = 15 Then
                        newSpot = 842
                    ElseIf spot = 16 Then
                        newSpot = 910
                    End If
                End If
            End If
        End If

        ' Every branch ends here, returning 0 when spot matched none of the sixteen entries.
        Return newSpot
    End Function

    ''' <summary>
    ''' Returns a player marker's vertical offset and picks its tables exactly as GetLeftCord does:
    ''' Half 1 chooses by Team and Possession, and any other Half reuses those tables with Team and
    ''' Possession both swapped. Example: Half 1, Team 1, Possession 1, spot 2 gives 128, and Half
    ''' 2, Team 0, Possession 0, spot 2 gives the same 128. Spots 14 and 16 hold 302 in all four
    ''' tables, and a spot outside 1 to 16 returns 0.
    ''' </summary>
    Public Function GetTopCord(ByRef Half As Integer, ByRef spot As Integer, ByRef Team As Integer, ByRef Possession As Integer)
        Dim newSpot As Object
        newSpot = 0

        If Half = 1 Then
            If Team = 0 Then
                'the home team is shooting on the left in the 1st half

                If Possession = 0 Then
                    If spot = 1 Then
                        newSpot = 292 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 476 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 128 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 536 'sg 1
                    ElseIf spot = 5 Then
                        newSpot = 62 'sg 2
                    ElseIf spot = 6 Then
                        newSpot = 452 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 140 ' sf 2
                    ElseIf spot = 8 Then
                        newSpot = 454 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 134 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 372 'c 1
                    ElseIf spot = 11 Then
                        newSpot = 216 'c 2
                    ElseIf spot = 12 Then
                        newSpot = 390 'c 3
                    ElseIf spot = 13 Then
                        newSpot = 200 'c 4
                    ElseIf spot = 14 Then
                        newSpot = 302
                    ElseIf spot = 15 Then
                        newSpot = 300
                    ElseIf spot = 16 Then
                        newSpot = 302
                    End If
                Else
                    If spot = 1 Then
                        newSpot = 304 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 148 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 454 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 106 'SG 1
                    ElseIf spot = 5 Then
                        newSpot = 504 ' SG 2
                    ElseIf spot = 6 Then
                        newSpot = 170 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 442 'sf 2
                    ElseIf spot = 8 Then
                        newSpot = 190 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 434 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 238
                    ElseIf spot = 11 Then
                        newSpot = 378
                    ElseIf spot = 12 Then
                        newSpot = 236
                    ElseIf spot = 13 Then
                        newSpot = 382
                    ElseIf spot = 14 Then
                        newSpot = 302
                    ElseIf spot = 15 Then
                        newSpot = 306
                    ElseIf spot = 16 Then
                        newSpot = 302
                    End If
                End If
            Else
                ' As in GetLeftCord, a nonzero Team is tested for Possession = 1, so each of teams
                ' 0 and 1 gets its first table when Possession matches its own number.
                If Possession = 1 Then
                    'the Away team is shooting on the left in the 1st half
                    If spot = 1 Then
                        newSpot = 312 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 128 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 476 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 68 'SG 1
                    ElseIf spot = 5 Then
                        newSpot = 542 ' SG 2
                    ElseIf spot = 6 Then
                        newSpot = 152 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 464 'sf 2
                    ElseIf spot = 8 Then
                        newSpot = 150 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 470 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 232
                    ElseIf spot = 11 Then
                        newSpot = 388
                    ElseIf spot = 12 Then
                        newSpot = 214
                    ElseIf spot = 13 Then
                        newSpot = 404
                    ElseIf spot = 14 Then
                        newSpot = 302
                    ElseIf spot = 15 Then
                        newSpot = 304
                    ElseIf spot = 16 Then
                        newSpot = 302
                    End If
                Else
                    If spot = 1 Then
                        newSpot = 300 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 456 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 150 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 498 'sg 1
                    ElseIf spot = 5 Then
                        newSpot = 100 'sg 2
                    ElseIf spot = 6 Then
                        newSpot = 434 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 162 ' sf 2
                    ElseIf spot = 8 Then
                        newSpot = 414 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 170 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 366 'c 1
                    ElseIf spot = 11 Then
                        newSpot = 226 'c 2
                    ElseIf spot = 12 Then
                        newSpot = 368 'c 3
                    ElseIf spot = 13 Then
                        newSpot = 222 'c 4
                    ElseIf spot = 14 Then
                        newSpot = 302
                    ElseIf spot = 15 Then
                        newSpot = 298
                    ElseIf spot = 16 Then
                        newSpot = 302
                    End If
                End If
            End If

        Else
            'second Half
            If Team = 1 Then

                ' These second-half tables repeat the first-half ones. This is the Half 1, Team 0,
                ' Possession 0 table, and its Else is the Half 1, Team 0 table for other
                ' Possession values.
                If Possession = 1 Then
                    'the Away team is shooting on the left in the 2nd half
                    If spot = 1 Then
                        newSpot = 292 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 476 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 128 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 536 'sg 1
                    ElseIf spot = 5 Then
                        newSpot = 62 'sg 2
                    ElseIf spot = 6 Then
                        newSpot = 452 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 140 ' sf 2
                    ElseIf spot = 8 Then
                        newSpot = 454 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 134 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 372 'c 1
                    ElseIf spot = 11 Then
                        newSpot = 216 'c 2
                    ElseIf spot = 12 Then
                        newSpot = 390 'c 3
                    ElseIf spot = 13 Then
                        newSpot = 200 'c 4
                    ElseIf spot = 14 Then
                        newSpot = 302
                    ElseIf spot = 15 Then
                        newSpot = 300
                    ElseIf spot = 16 Then
                        newSpot = 302
                    End If
                Else
                    If spot = 1 Then
                        newSpot = 304 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 148 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 454 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 106 'SG 1
                    ElseIf spot = 5 Then
                        newSpot = 504 ' SG 2
                    ElseIf spot = 6 Then
                        newSpot = 170 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 442 'sf 2
                    ElseIf spot = 8 Then
                        newSpot = 190 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 434 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 238
                    ElseIf spot = 11 Then
                        newSpot = 378
                    ElseIf spot = 12 Then
                        newSpot = 236
                    ElseIf spot = 13 Then
                        newSpot = 382
                    ElseIf spot = 14 Then
                        newSpot = 302
                    ElseIf spot = 15 Then
                        newSpot = 306
                    ElseIf spot = 16 Then
                        newSpot = 302
                    End If
                End If

            Else
                'the Home team is shooting on the left in the 2nd half
                If Possession = 0 Then
                    ' Team 0 with Possession 0 reuses the first-half Team 1, Possession 1 table;
                    ' its Else reuses the first-half Team 1 table for Possession other than 1.
                    If spot = 1 Then
                        newSpot = 312 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 128 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 476 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 68 'SG 1
                    ElseIf spot = 5 Then
                        newSpot = 542 ' SG 2
                    ElseIf spot = 6 Then
                        newSpot = 152 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 464 'sf 2
                    ElseIf spot = 8 Then
                        newSpot = 150 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 470 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 232
                    ElseIf spot = 11 Then
                        newSpot = 388
                    ElseIf spot = 12 Then
                        newSpot = 214
                    ElseIf spot = 13 Then
                        newSpot = 404
                    ElseIf spot = 14 Then
                        newSpot = 302
                    ElseIf spot = 15 Then
                        newSpot = 304
                    ElseIf spot = 16 Then
                        newSpot = 302
                    End If
                Else
                    If spot = 1 Then
                        newSpot = 300 'C Guy 1
                    ElseIf spot = 2 Then
                        newSpot = 456 'PF 1
                    ElseIf spot = 3 Then
                        newSpot = 150 'PF 2
                    ElseIf spot = 4 Then
                        newSpot = 498 'sg 1
                    ElseIf spot = 5 Then
                        newSpot = 100 'sg 2
                    ElseIf spot = 6 Then
                        newSpot = 434 'sf 1
                    ElseIf spot = 7 Then
                        newSpot = 162 ' sf 2
                    ElseIf spot = 8 Then
                        newSpot = 414 'pg 1
                    ElseIf spot = 9 Then
                        newSpot = 170 'pg 2
                    ElseIf spot = 10 Then
                        newSpot = 366 'c 1
                    ElseIf spot = 11 Then
                        newSpot = 226 'c 2
                    ElseIf spot = 12 Then
                        newSpot = 368 'c 3
                    ElseIf spot = 13 Then
                        newSpot = 222 'c 4
                    ElseIf spot = 14 Then
                        newSpot = 302
                    ElseIf spot = 15 Then
                        newSpot = 298
                    ElseIf spot = 16 Then
                        newSpot = 302
                    End If
                End If
            End If
        End If

        Return newSpot
    End Function

    'make sure player isnt already in the game
    Public Function IsInGameAlready(ByRef intTeam As Object, ByRef intPlayer As Integer) As Boolean
        ' Scans lineup slots 1 to 5 of intLineup for the team and returns True if any slot holds
        ' intPlayer. The loop runs all five slots even after a match, and a player found in none
        ' of them gives False.
        Dim part As Integer
        IsInGameAlready = False
        For part = 1 To 5
            ' intTeam is an Object, so under Option Strict Off it is converted to an array index
            ' at run time.
            If intPlayer = intLineup(intTeam, part) Then
                IsInGameAlready = True
            End If
        Next
    End Function

    'check if player is in foul trouble
    Public Function IsInFoulTrouble(ByRef intTeam As Object, ByRef intPlayer As Integer) As Boolean
        ' Finds the player's roster slot among 1 to 12 of mPlayers and reads fouls from mStats at
        ' the same team and slot, so the two arrays must stay aligned by index. If no slot holds
        ' intPlayer, fouls stays 0 and the result is False; if several do, the last slot scanned
        ' decides.
        Dim part As Integer
        Dim fouls As Integer
        IsInFoulTrouble = False

        For part = 1 To 12
            If mPlayers(intTeam, part).PlayerID = intPlayer Then
                fouls = mStats(intTeam, part).Fouls
                ' A player already marked out of the game is treated as having 6 fouls, which
                ' makes the result True in any quarter.
                If mPlayers(intTeam, part).IsOutOfGame = True Then
                    fouls = 6
                End If
            End If
        Next

        ' The limit rises by quarter: 6 or more is always trouble, otherwise 2 in the first
        ' quarter, 3 in the second and 4 in the third. Example: 3 fouls gives True in quarter 2
        ' and False in quarter 3. A Quarter above 4 is checked only against the 6-foul rule.
        If fouls >= 6 Then
            IsInFoulTrouble = True
        ElseIf mWorking.Quarter = 1 Then
            If fouls >= 2 Then
                IsInFoulTrouble = True
            End If
        ElseIf mWorking.Quarter = 2 Then
            If fouls >= 3 Then
                IsInFoulTrouble = True
            End If
        ElseIf mWorking.Quarter = 3 Then
            If fouls >= 4 Then
                IsInFoulTrouble = True
            End If
        ElseIf mWorking.Quarter = 4 Then
            ' In the fourth quarter 5 fouls count only while Minutes is above 6. At 6 or fewer
            ' only the 6-foul rule applies, so a player with 5 fouls then returns False.
            If mWorking.Minutes > 6 Then
                If fouls >= 5 Then
                    IsInFoulTrouble = True
                End If
            End If
        End If
    End Function

    'check if player is too tired to play or needs the next lowest rating player
    Public Function IsPlayerTired(ByRef intTeam As Object, ByRef intPlayer As Integer) As Boolean
        ' Looks up the player's slot among 1 to 12 and compares current energy with that player's
        ' own SubOut threshold. A player not on the roster returns False, and any matching slot
        ' below the threshold makes the result True.
        Dim part As Integer
        IsPlayerTired = False

        For part = 1 To 12
            If mPlayers(intTeam, part).PlayerID = intPlayer Then
                ' Equality counts as tired: energy exactly equal to SubOut returns True.
                If mPlayers(intTeam, part).Rating_CurrentEnergy <= mPlayers(intTeam, part).SubOut Then
                    IsPlayerTired = True
                End If
            End If
        Next
    End Function

    'check if player can play that position
    Public Function CanPlayPosition(ByRef intTeam As Object, ByRef intPlayer As Integer, ByRef intPositionNeeded As Object) As Boolean
        ' Returns True when the player's Position equals the needed one, or when the depth flag
        ' for that position is set. The numbers 1 to 5 map to the DepthPG, DepthSG, DepthSF,
        ' DepthPF and DepthC flags in that order. Example: a player with Position 3 and DepthPG
        ' set passes for 3 and for 1, but fails for 2 unless DepthSG is set. A player not on the
        ' roster returns False.
        Dim part As Integer
        CanPlayPosition = False
        For part = 1 To 12
            If mPlayers(intTeam, part).PlayerID = intPlayer Then
                If mPlayers(intTeam, part).Position = intPositionNeeded Then
                    CanPlayPosition = True
                ElseIf mPlayers(intTeam, part).DepthPG And intPositionNeeded = 1 Then
                    CanPlayPosition = True
                ElseIf mPlayers(intTeam, part).DepthSG And intPositionNeeded = 2 Then
                    CanPlayPosition = True
                ElseIf mPlayers(intTeam, part).DepthSF And intPositionNeeded = 3 Then
                    CanPlayPosition = True
                ElseIf mPlayers(intTeam, part).DepthPF And intPositionNeeded = 4 Then
                    CanPlayPosition = True
                ElseIf mPlayers(intTeam, part).DepthC And intPositionNeeded = 5 Then
                    CanPlayPosition = True
                End If
            End If
        Next

    End Function


    'will stop the game at a deadball
    Public Sub ContinueGame()
        ' Runs one step of the game loop and leaves its verdict in ContinueOn. Foul-outs are
        ' checked before any possession is played, so a player with 6 fouls is dealt with before
        ' RunPossession runs again. Once the game has ended, no possession runs at all.
        Dim a As Integer
        Dim blnFouledOut As Boolean

        blnFouledOut = False

        ' Everything in this branch runs only while the game is live; the end of the game is
        ' handled in the Else branch.
        If mWorking.IsEndOfGame = False Then
            'Check for foul outs
            For a = 1 To 5
                ' Checks only the five lineup slots of mInGameStats for teams 0 and 1. Only an
                ' exact count of 6 triggers the stop; a higher count does not.
                If mInGameStats(0, a).Fouls = 6 Then
                    blnFouledOut = True
                End If
                If mInGameStats(1, a).Fouls = 6 Then
                    blnFouledOut = True
                End If
            Next

            ' Stops before the possession: sounds are silenced, ContinueOn goes False so play does
            ' not resume, the page shows a warning toast, and then CheckForSubs runs.
            If blnFouledOut Then
                'Add substitutions
                StopAllLoopSounds()
                StopAllSounds()
                ContinueOn = False
                ' The text is placed inside a single-quoted JavaScript string, so it must not
                ' contain an apostrophe.
                Dim sDetailMessage As String = "ATTENTION: A player has fouled out and must be replaced before continuing."
                g_webUI.executeJavaScript("showToastbad('" & sDetailMessage & "')")
                CheckForSubs()

                ' Returns without running a possession. The next call repeats the foul-out check,
                ' so play goes on only once no lineup slot shows exactly 6 fouls.
                Return
            End If

            'will continue to run possessions until the first deadball
            RunPossession()

            ' IsDeadball is read after RunPossession, so it reflects the possession just played.
            If (mWorking.IsDeadball) Then

                DeadballItems()


                ' Called after DeadballItems so the page sees the dead-ball updates, and before
                ' the pause check so it runs whether or not play stops here.
                g_webUI.executeJavaScript("vbUpdatePlay('Y')")
                ' With PauseAtStops set, each dead ball halts play: sounds stop and ContinueOn
                ' goes False. Without it the dead ball passes and play continues.
                If PauseAtStops Then
                    StopAllLoopSounds()
                    StopAllSounds()
                    ContinueOn = False
                    Return
                End If
                ContinueOn = True

            ElseIf mWorking.IsDeadball = False Then
                ' A live ball after the possession always lets play continue.
                ContinueOn = True

            End If
        Else
            ' After the end of the game ContinueOn is False on every call. The first call only
            ' stops sounds and sets sGameOver to Yes; that call and later ones find Yes and ask
            ' the page for the post view with 'P'.
            ContinueOn = False
            If sGameOver = "Yes" Then
                StopAllLoopSounds()
                StopAllSounds()
                g_webUI.executeJavaScript("vbShowHalfPost('" & "P" & "')")
            Else
                StopAllLoopSounds()
                StopAllSounds()
                ' Marks the game over so the next call takes the branch above and shows the post
                ' view.
                sGameOver = "Yes"
            End If
        End If

    End Sub
End Class
