Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Only row 1 is read here. 0 means the fixed spot and a positive value is a spot number from 1
    ''' to 16.
    ''' </summary>
    Private PlayLocation(,) As Integer

    ''' <summary>
    ''' Sets every player and the ball for an inbound from the end line. The attackers' spots never
    ''' depend on DefenseSet. Only the defenders change with it.
    ''' </summary>
    Private Sub DisplayInboundFull()
        'Display starting locations of players (guarding or guarded by) - Full court
        If mWorking.Quarter >= 3 Then
            ' Possession 0 is the home team on offense in both halves. Only the screen end
            ' changes. So second-half Possession 0 uses the same coordinates that first-half
            ' Possession 1 uses, with the Home and Away arrays swapped.
            If mWorking.Possession = 0 Then
                'Offense Home

                'First Home (index 1)
                LocationHome_L(1) = 137
                LocationHome_T(1) = 435

                'Second Home (index 2)
                LocationHome_L(2) = 157
                LocationHome_T(2) = 298

                'Third Home (index 3)
                LocationHome_L(3) = 39
                LocationHome_T(3) = 381

                'Fourth Home (index 4)
                LocationHome_L(4) = 425
                LocationHome_T(4) = 516

                'Fifth Home (index 5)
                LocationHome_L(5) = 425
                LocationHome_T(5) = 100

                'Defense Away
                If mPossession.DefenseSet <= 2 Then
                    'First Away (index 1)
                    LocationAway_L(1) = 711
                    LocationAway_T(1) = 367

                    'Second Away (index 2)
                    LocationAway_L(2) = 706
                    LocationAway_T(2) = 231

                    'Third Away (index 3)
                    LocationAway_L(3) = 840
                    LocationAway_T(3) = 394

                    'Fourth Away (index 4)
                    LocationAway_L(4) = 843
                    LocationAway_T(4) = 218

                    'Fifth Away (index 5)
                    LocationAway_L(5) = 794
                    LocationAway_T(5) = 297
                ElseIf mPossession.DefenseSet = 3 Then
                    'First Away (index 1)
                    LocationAway_L(mInGame(mWorking.Possession, 1).DefendedBy) = 177
                    ' DefenseSet 2 or less places each defender by his own slot. DefenseSet 3
                    ' places him through the attacker he guards, so the marks follow DefendedBy,
                    ' e.g. attacker 1 at 137,435 puts his marker at 177,429. Any other DefenseSet
                    ' value leaves the defenders where they were. DefendedBy must be a valid index
                    ' into the defending team's arrays.
                    LocationAway_T(mInGame(mWorking.Possession, 1).DefendedBy) = 429

                    'Second Away (index 2)
                    LocationAway_L(mInGame(mWorking.Possession, 2).DefendedBy) = 191
                    LocationAway_T(mInGame(mWorking.Possession, 2).DefendedBy) = 289

                    'Third Away (index 3)
                    LocationAway_L(mInGame(mWorking.Possession, 3).DefendedBy) = 92
                    LocationAway_T(mInGame(mWorking.Possession, 3).DefendedBy) = 366

                    'Fourth Away (index 4)
                    LocationAway_L(mInGame(mWorking.Possession, 4).DefendedBy) = 487
                    LocationAway_T(mInGame(mWorking.Possession, 4).DefendedBy) = 477

                    'Fifth Away (index 5)
                    LocationAway_L(mInGame(mWorking.Possession, 5).DefendedBy) = 550
                    LocationAway_T(mInGame(mWorking.Possession, 5).DefendedBy) = 156
                End If

                'The Ball
                LocationBall_L = 33
                LocationBall_T = 389
            Else
                'Offense Away

                'First Away (index 1)
                LocationAway_L(1) = 862
                ' The away-attack spots are the home-attack spots turned half a turn: left becomes
                ' 999 minus left and top becomes 604 minus top, e.g. 137,435 becomes 862,169. The
                ' fifth attacker's left value is the one that does not follow this rule.
                LocationAway_T(1) = 169

                'Second Away (index 2)
                LocationAway_L(2) = 842
                LocationAway_T(2) = 306

                'Third Away (index 3)
                LocationAway_L(3) = 960
                LocationAway_T(3) = 223

                'Fourth Away (index 4)
                LocationAway_L(4) = 574
                LocationAway_T(4) = 88

                'Fifth Away (index 5)
                LocationAway_L(5) = 531
                LocationAway_T(5) = 504

                'Defense Home
                If mPossession.DefenseSet <= 2 Then
                    'First Home (index 1)
                    LocationHome_L(1) = 288
                    LocationHome_T(1) = 237

                    'Second Home (index 2)
                    LocationHome_L(2) = 293
                    LocationHome_T(2) = 373

                    'Third Home (index 3)
                    LocationHome_L(3) = 159
                    LocationHome_T(3) = 210

                    'Fourth Home (index 4)
                    LocationHome_L(4) = 156
                    LocationHome_T(4) = 386

                    'Fifth Home (index 5)
                    LocationHome_L(5) = 205
                    LocationHome_T(5) = 307
                ElseIf mPossession.DefenseSet = 3 Then
                    'First Home (index 1)
                    LocationHome_L(mInGame(mWorking.Possession, 1).DefendedBy) = 822
                    ' Row mWorking.Possession of mInGame is the attacking team, so row 1 here is
                    ' the away side and DefendedBy picks the home marker. 177,429 becomes 822,175
                    ' under the same 999 and 604 rule.
                    LocationHome_T(mInGame(mWorking.Possession, 1).DefendedBy) = 175

                    'Second Home (index 2)
                    LocationHome_L(mInGame(mWorking.Possession, 2).DefendedBy) = 808
                    LocationHome_T(mInGame(mWorking.Possession, 2).DefendedBy) = 315

                    'Third Home (index 3)
                    LocationHome_L(mInGame(mWorking.Possession, 3).DefendedBy) = 907
                    LocationHome_T(mInGame(mWorking.Possession, 3).DefendedBy) = 238

                    'Fourth Home (index 4)
                    LocationHome_L(mInGame(mWorking.Possession, 4).DefendedBy) = 512
                    LocationHome_T(mInGame(mWorking.Possession, 4).DefendedBy) = 127

                    'Fifth Home (index 5)
                    LocationHome_L(mInGame(mWorking.Possession, 5).DefendedBy) = 449
                    LocationHome_T(mInGame(mWorking.Possession, 5).DefendedBy) = 448
                End If

                'The Ball
                LocationBall_L = 990
                ' The ball mirrors about different sums: 1023 minus left and 620 minus top, so
                ' 33,389 becomes 990,231.
                LocationBall_T = 231
            End If
        Else
            'First Second HalfQuarters
            If mWorking.Possession = 1 Then
                'Offense Home

                'First Home (index 1)
                LocationAway_L(1) = 137
                ' Possession 1 still means the away team attacks. In the first half its players
                ' take the spots the home team takes after halftime.
                LocationAway_T(1) = 435

                'Second Home (index 2)
                LocationAway_L(2) = 157
                LocationAway_T(2) = 298

                'Third Home (index 3)
                LocationAway_L(3) = 39
                LocationAway_T(3) = 381

                'Fourth Home (index 4)
                LocationAway_L(4) = 425
                LocationAway_T(4) = 516

                'Fifth Home (index 5)
                LocationAway_L(5) = 425
                LocationAway_T(5) = 100

                'Defense Away
                If mPossession.DefenseSet <= 2 Then
                    'First Away (index 1)
                    LocationHome_L(1) = 711
                    LocationHome_T(1) = 367

                    'Second Away (index 2)
                    LocationHome_L(2) = 706
                    LocationHome_T(2) = 231

                    'Third Away (index 3)
                    LocationHome_L(3) = 840
                    LocationHome_T(3) = 394

                    'Fourth Away (index 4)
                    LocationHome_L(4) = 843
                    LocationHome_T(4) = 218

                    'Fifth Away (index 5)
                    LocationHome_L(5) = 794
                    LocationHome_T(5) = 297
                ElseIf mPossession.DefenseSet = 3 Then
                    'First Away (index 1)
                    LocationHome_L(mInGame(mWorking.Possession, 1).DefendedBy) = 177
                    LocationHome_T(mInGame(mWorking.Possession, 1).DefendedBy) = 429

                    'Second Away (index 2)
                    LocationHome_L(mInGame(mWorking.Possession, 2).DefendedBy) = 191
                    LocationHome_T(mInGame(mWorking.Possession, 2).DefendedBy) = 289

                    'Third Away (index 3)
                    LocationHome_L(mInGame(mWorking.Possession, 3).DefendedBy) = 92
                    LocationHome_T(mInGame(mWorking.Possession, 3).DefendedBy) = 366

                    'Fourth Away (index 4)
                    LocationHome_L(mInGame(mWorking.Possession, 4).DefendedBy) = 487
                    LocationHome_T(mInGame(mWorking.Possession, 4).DefendedBy) = 477

                    'Fifth Away (index 5)
                    LocationHome_L(mInGame(mWorking.Possession, 5).DefendedBy) = 550
                    LocationHome_T(mInGame(mWorking.Possession, 5).DefendedBy) = 156
                End If

                'The Ball
                LocationBall_L = 33
                LocationBall_T = 389
            Else
                'Offense Away

                'First Away (index 1)
                LocationHome_L(1) = 862
                LocationHome_T(1) = 169

                'Second Away (index 2)
                LocationHome_L(2) = 842
                LocationHome_T(2) = 306

                'Third Away (index 3)
                LocationHome_L(3) = 960
                LocationHome_T(3) = 223

                'Fourth Away (index 4)
                LocationHome_L(4) = 574
                LocationHome_T(4) = 88

                'Fifth Away (index 5)
                LocationHome_L(5) = 531
                LocationHome_T(5) = 504

                'Defense Home
                If mPossession.DefenseSet <= 2 Then
                    'First Home (index 1)
                    LocationAway_L(1) = 288
                    LocationAway_T(1) = 237

                    'Second Home (index 2)
                    LocationAway_L(2) = 293
                    LocationAway_T(2) = 373

                    'Third Home (index 3)
                    LocationAway_L(3) = 159
                    LocationAway_T(3) = 210

                    'Fourth Home (index 4)
                    LocationAway_L(4) = 156
                    LocationAway_T(4) = 386

                    'Fifth Home (index 5)
                    LocationAway_L(5) = 205
                    LocationAway_T(5) = 307
                ElseIf mPossession.DefenseSet = 3 Then
                    'First Home (index 1)
                    LocationAway_L(mInGame(mWorking.Possession, 1).DefendedBy) = 822
                    LocationAway_T(mInGame(mWorking.Possession, 1).DefendedBy) = 175

                    'Second Home (index 2)
                    LocationAway_L(mInGame(mWorking.Possession, 2).DefendedBy) = 808
                    LocationAway_T(mInGame(mWorking.Possession, 2).DefendedBy) = 315

                    'Third Home (index 3)
                    LocationAway_L(mInGame(mWorking.Possession, 3).DefendedBy) = 907
                    LocationAway_T(mInGame(mWorking.Possession, 3).DefendedBy) = 238

                    'Fourth Home (index 4)
                    LocationAway_L(mInGame(mWorking.Possession, 4).DefendedBy) = 512
                    LocationAway_T(mInGame(mWorking.Possession, 4).DefendedBy) = 127

                    'Fifth Home (index 5)
                    LocationAway_L(mInGame(mWorking.Possession, 5).DefendedBy) = 449
                    LocationAway_T(mInGame(mWorking.Possession, 5).DefendedBy) = 448
                End If

                'The Ball
                LocationBall_L = 990
                LocationBall_T = 231
            End If
        End If
        ' Positions are stored even when FastForward is set. Only the redraw and the vbShowBall
        ' script call are skipped, so the next shown frame starts from these values.
        If Not FastForward Then
            UpdateAnimation()
            g_webUI.executeJavaScript("vbShowBall()")
        End If
    End Sub

    ''' <summary>
    ''' Sets players for a half-court inbound. With OffenseSet 99 the spots come from PlayLocation.
    ''' Otherwise they come from a fixed side-court layout ordered by the ball handler.
    ''' </summary>
    Private Sub DisplayInboundHalf()
        'Display starting locations of players (guarding or guarded by) - Half court
        Dim PlayersSideCourt(5) As Integer

        If mPossession.OffenseSet = 99 Then
            ' Spots 1 to 16 are cleared so no spot keeps a player index from the previous play.
            ' Index 0 is not touched.
            For Position As Integer = 1 To 16
                mWorking.OffenseLocation(Position) = 0
                mWorking.DefenseLocation(Position) = 0
                mWorking.DefenseLocation2(Position) = 0
            Next

            For Position As Integer = 1 To 5
                ' A PlayLocation of 0 sends every such player of a team to one shared spot, so
                ' they overlap. The ball is set to the same value on each pass. Negative values
                ' match neither branch and leave the player where he was.
                If PlayLocation(1, Position) = 0 Then
                    If mWorking.Quarter >= 3 Then
                        If mWorking.Possession = 0 Then
                            ' Offense Home (Half Court Quarters at home)
                            'Defense Away - Doesn't Move, we will just use the values from the previous set of code below...
                            LocationHome_L(Position) = 554 : LocationHome_T(Position) = 587
                            LocationAway_L(Position) = 610 : LocationAway_T(Position) = 504
                            LocationBall_L = 548 : LocationBall_T = 595
                        Else
                            ' Offense Away (Half Court Quarters away at home)
                            'Defense Home - Doesn't move, we will just use the values from the previous set of code below...
                            LocationAway_L(Position) = 456 : LocationAway_T(Position) = 587
                            ' Home and away swap here with left becoming 1010 minus left and the
                            ' same top, e.g. 554 and 456, 610 and 400.
                            LocationHome_L(Position) = 400 : LocationHome_T(Position) = 504
                            LocationBall_L = 486 : LocationBall_T = 595
                        End If
                    Else
                        If mWorking.Possession = 1 Then
                            ' Offense Home (Half Court Second/Third away in a quarter)
                            'Defense Away - Doesn't Move, we will just use the values from the previous set of code below...
                            LocationAway_L(Position) = 554 : LocationAway_T(Position) = 587
                            LocationHome_L(Position) = 610 : LocationHome_T(Position) = 504
                            LocationBall_L = 548 : LocationBall_T = 595
                        Else
                            ' Offense Away (Half Court 2nd/3rd away in quarters - away unit offense home)
                            'Defense Home - Doesn't move, we will just use the values from the previous set of code below...
                            LocationHome_L(Position) = 456 : LocationHome_T(Position) = 587
                            LocationAway_L(Position) = 400 : LocationAway_T(Position) = 504
                            LocationBall_L = 486 : LocationBall_T = 595
                        End If
                    End If
                ElseIf PlayLocation(1, Position) > 0 Then
                    ' PlayLocation holds a spot number from 1 to 16. If two positions name the
                    ' same spot, the later one owns it. The earlier player keeps the coordinates
                    ' he was given when placed.
                    mWorking.OffenseLocation(PlayLocation(1, Position)) = Position
                    ' The marking defender comes from row mWorking.Defenders of mInGame, and his
                    ' index is stored against the same spot as his man.
                    mWorking.DefenseLocation(PlayLocation(1, Position)) = mInGame(mWorking.Defenders, Position).DefendedBy
                    'Half Court Display - Based On Possession

                    If mWorking.Quarter <= 2 Then
                        ' With Possession 1 the Away arrays take the offense spots. With
                        ' Possession 0 the Home arrays do. Each loop walks every spot filled so
                        ' far, so players already placed are set again with the same values on
                        ' each outer pass.
                        If mWorking.Possession = 1 Then
                            'Offense Away
                            For Spot As Integer = 1 To 16
                                If mWorking.OffenseLocation(Spot) > 0 Then
                                    ' The first argument is 1 for quarters up to 2 and 2 after.
                                    ' The third is 0 when filling the Away arrays and 1 for the
                                    ' Home arrays. The fourth matches Possession. CInt turns the
                                    ' result into the Integer arrays.
                                    LocationAway_L(mWorking.OffenseLocation(Spot)) = CInt(GetLeftCord(1, Spot, 0, 0))
                                    LocationAway_T(mWorking.OffenseLocation(Spot)) = CInt(GetTopCord(1, Spot, 0, 0))
                                End If
                            Next
                            'Defense Home
                            For Spot As Integer = 1 To 16
                                If mWorking.DefenseLocation(Spot) > 0 Then
                                    LocationHome_L(mWorking.DefenseLocation(Spot)) = CInt(GetLeftCord(1, Spot, 1, 0))
                                    LocationHome_T(mWorking.DefenseLocation(Spot)) = CInt(GetTopCord(1, Spot, 1, 0))
                                End If
                            Next
                        Else
                            'Offense Away
                            For Spot As Integer = 1 To 16
                                If mWorking.DefenseLocation(Spot) > 0 Then
                                    LocationAway_L(mWorking.DefenseLocation(Spot)) = CInt(GetLeftCord(1, Spot, 0, 1))
                                    LocationAway_T(mWorking.DefenseLocation(Spot)) = CInt(GetTopCord(1, Spot, 0, 1))
                                End If
                            Next
                            'Defense Away
                            For Spot As Integer = 1 To 16
                                If mWorking.OffenseLocation(Spot) > 0 Then
                                    LocationHome_L(mWorking.OffenseLocation(Spot)) = CInt(GetLeftCord(1, Spot, 1, 1))
                                    LocationHome_T(mWorking.OffenseLocation(Spot)) = CInt(GetTopCord(1, Spot, 1, 1))
                                End If
                            Next
                        End If
                    Else
                        If mWorking.Possession = 1 Then
                            'Offense Away
                            For Spot As Integer = 1 To 16
                                If mWorking.OffenseLocation(Spot) > 0 Then
                                    ' Quarters 3 and up pass 2 as the first argument. The array
                                    ' pairing by Possession is the same as in the first half.
                                    LocationAway_L(mWorking.OffenseLocation(Spot)) = CInt(GetLeftCord(2, Spot, 0, 0))
                                    LocationAway_T(mWorking.OffenseLocation(Spot)) = CInt(GetTopCord(2, Spot, 0, 0))
                                End If
                            Next
                            'Defense Home
                            For Spot As Integer = 1 To 16
                                If mWorking.DefenseLocation(Spot) > 0 Then
                                    LocationHome_L(mWorking.DefenseLocation(Spot)) = CInt(GetLeftCord(2, Spot, 1, 0))
                                    LocationHome_T(mWorking.DefenseLocation(Spot)) = CInt(GetTopCord(2, Spot, 1, 0))
                                End If
                            Next
                        Else
                            'Offense Away
                            For Spot As Integer = 1 To 16
                                If mWorking.DefenseLocation(Spot) > 0 Then
                                    LocationAway_L(mWorking.DefenseLocation(Spot)) = CInt(GetLeftCord(2, Spot, 0, 1))
                                    LocationAway_T(mWorking.DefenseLocation(Spot)) = CInt(GetTopCord(2, Spot, 0, 1))
                                End If
                            Next
                            'Defense Away
                            For Spot As Integer = 1 To 16
                                If mWorking.OffenseLocation(Spot) > 0 Then
                                    LocationHome_L(mWorking.OffenseLocation(Spot)) = CInt(GetLeftCord(2, Spot, 1, 1))
                                    LocationHome_T(mWorking.OffenseLocation(Spot)) = CInt(GetTopCord(2, Spot, 1, 1))
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        Else
            'Display players between the 3pt arc and mid court line
            PlayersSideCourt(1) = mWorking.PlayerWithBall
            ' PlayersSideCourt lists the attackers in the order they take the side-court spots.
            ' The ball handler comes first, then 3 or 1, then 2 or 1, then 4 or 1 and 5 or 1. Handler 1
            ' gives 1,3,2,4,5, handler 2 gives 2,3,1,4,5 and handler 3 gives 3,1,2,4,5.
            If PlayersSideCourt(1) = 3 Then
                PlayersSideCourt(2) = 1
            Else
                PlayersSideCourt(2) = 3
            End If
            If PlayersSideCourt(1) = 2 Then
                PlayersSideCourt(3) = 1
            Else
                PlayersSideCourt(3) = 2
            End If
            If PlayersSideCourt(1) = 4 Then
                PlayersSideCourt(4) = 1
            Else
                PlayersSideCourt(4) = 4
            End If
            If PlayersSideCourt(1) = 5 Then
                PlayersSideCourt(5) = 1
            Else
                PlayersSideCourt(5) = 5
            End If

            If mWorking.Quarter >= 3 Then
                ' The list position, not the player number, picks the spot, so whoever holds the
                ' ball always starts at the first spot.
                If mWorking.Possession = 0 Then
                    'Offense Home (From 3pt area to center court (for away team possesion)) - Player with ball
                    LocationHome_L(PlayersSideCourt(1)) = 470 : LocationHome_T(PlayersSideCourt(1)) = 468
                    'Offense Home (From 3pt area to center court (for away team possesion)) - Player 2nd in offense
                    LocationHome_L(PlayersSideCourt(2)) = 557 : LocationHome_T(PlayersSideCourt(2)) = 194
                    'Offense Home (From 3pt area to center court (for away team possesion)) - Player 3rd in offense
                    LocationHome_L(PlayersSideCourt(3)) = 554 : LocationHome_T(PlayersSideCourt(3)) = 587
                    'Offense Home (From 3pt area to center court (for away team possesion)) - Player 4th in offense
                    LocationHome_L(PlayersSideCourt(4)) = 790 : LocationHome_T(PlayersSideCourt(4)) = 493
                    'Offense Home (From 3pt area to center court (for away team possesion)) - Player 5th in offense
                    LocationHome_L(PlayersSideCourt(5)) = 698 : LocationHome_T(PlayersSideCourt(5)) = 316
                    'Defense Away (From 3pt area to center court (for away team possesion))
                    LocationAway_L(mInGame(0, PlayersSideCourt(1)).DefendedBy) = 529 : LocationAway_T(mInGame(0, PlayersSideCourt(1)).DefendedBy) = 428 'Player with ball defense
                    ' Defenders are reached through mInGame row 0, the home team, because the home
                    ' team attacks here. Each marker sits near his man, e.g. the handler at
                    ' 470,468 and his marker at 529,428.
                    LocationAway_L(mInGame(0, PlayersSideCourt(2)).DefendedBy) = 591 : LocationAway_T(mInGame(0, PlayersSideCourt(2)).DefendedBy) = 212 '2nd in offense defense
                    LocationAway_L(mInGame(0, PlayersSideCourt(3)).DefendedBy) = 610 : LocationAway_T(mInGame(0, PlayersSideCourt(3)).DefendedBy) = 504 '3rd in offense defense
                    LocationAway_L(mInGame(0, PlayersSideCourt(4)).DefendedBy) = 838 : LocationAway_T(mInGame(0, PlayersSideCourt(4)).DefendedBy) = 421 '4th in offense defense
                    LocationAway_L(mInGame(0, PlayersSideCourt(5)).DefendedBy) = 839 : LocationAway_T(mInGame(0, PlayersSideCourt(5)).DefendedBy) = 294 '5th in offense defense
                    'The Ball
                    LocationBall_L = 548 : LocationBall_T = 595
                Else
                    'Offense Away (From 3pt area to center court (home team possesion AT HOME)) - Player with ball
                    LocationAway_L(PlayersSideCourt(1)) = 540 : LocationAway_T(PlayersSideCourt(1)) = 468
                    'Offense Away (From 3pt area to center court (home team possesion AT HOME)) - Player 2nd in offense
                    LocationAway_L(PlayersSideCourt(2)) = 453 : LocationAway_T(PlayersSideCourt(2)) = 194
                    'Offense Away (From 3pt area to center court (home team possesion AT HOME)) - Player 3rd in offense
                    LocationAway_L(PlayersSideCourt(3)) = 456 : LocationAway_T(PlayersSideCourt(3)) = 587
                    'Offense Away (From 3pt area to center court (home team possesion AT HOME)) - Player 4th in offense
                    LocationAway_L(PlayersSideCourt(4)) = 220 : LocationAway_T(PlayersSideCourt(4)) = 493
                    'Offense Away (From 3pt area to center court (home team possesion AT HOME)) - Player 5th in offense
                    LocationAway_L(PlayersSideCourt(5)) = 312 : LocationAway_T(PlayersSideCourt(5)) = 316
                    'Defense Home (From 3pt area to center court (home team possesion AT HOME))
                    LocationHome_L(mInGame(1, PlayersSideCourt(1)).DefendedBy) = 481 : LocationHome_T(mInGame(1, PlayersSideCourt(1)).DefendedBy) = 428 'Player with ball defense
                    ' Every player here mirrors the Possession 0 layout above, with left becoming
                    ' 1010 minus left and the same top, e.g. 470 and 540, 529 and 481. The ball
                    ' does not follow this: 548 and 486.
                    LocationHome_L(mInGame(1, PlayersSideCourt(2)).DefendedBy) = 419 : LocationHome_T(mInGame(1, PlayersSideCourt(2)).DefendedBy) = 212 '2nd in offense defense
                    LocationHome_L(mInGame(1, PlayersSideCourt(3)).DefendedBy) = 400 : LocationHome_T(mInGame(1, PlayersSideCourt(3)).DefendedBy) = 504 '3rd in offense defense
                    LocationHome_L(mInGame(1, PlayersSideCourt(4)).DefendedBy) = 172 : LocationHome_T(mInGame(1, PlayersSideCourt(4)).DefendedBy) = 421 '4th in offense defense
                    LocationHome_L(mInGame(1, PlayersSideCourt(5)).DefendedBy) = 171 : LocationHome_T(mInGame(1, PlayersSideCourt(5)).DefendedBy) = 294 '5th in offense defense
                    'The Ball
                    LocationBall_L = 486 : LocationBall_T = 595
                End If
            Else
                ' Quarters 1 and 2 reuse the second-half coordinates with the team arrays swapped.
                ' Row 1 of mInGame is the away team, which attacks here.
                If mWorking.Possession = 1 Then
                    'Offense Home (From 3pt area to center court (for home team possesion)) - Player with ball
                    LocationAway_L(PlayersSideCourt(1)) = 470 : LocationAway_T(PlayersSideCourt(1)) = 468
                    'Offense Home (From 3pt area to center court (for home team possesion)) - Player 2nd in offense
                    LocationAway_L(PlayersSideCourt(2)) = 557 : LocationAway_T(PlayersSideCourt(2)) = 194
                    'Offense Home (From 3pt area to center court (for home team possesion)) - Player 3rd in offense
                    LocationAway_L(PlayersSideCourt(3)) = 554 : LocationAway_T(PlayersSideCourt(3)) = 587
                    'Offense Home (From 3pt area to center court (for home team possesion)) - Player 4th in offense
                    LocationAway_L(PlayersSideCourt(4)) = 790 : LocationAway_T(PlayersSideCourt(4)) = 493
                    'Offense Home (From 3pt area to center court (for for home team possesion))) - Player 5th in offense
                    LocationAway_L(PlayersSideCourt(5)) = 698 : LocationAway_T(PlayersSideCourt(5)) = 316
                    'Defense Away (From 3pt area to center court (for home team possesion)))
                    LocationHome_L(mInGame(1, PlayersSideCourt(1)).DefendedBy) = 529 : LocationHome_T(mInGame(1, PlayersSideCourt(1)).DefendedBy) = 428 'Player with ball defense
                    LocationHome_L(mInGame(1, PlayersSideCourt(2)).DefendedBy) = 591 : LocationHome_T(mInGame(1, PlayersSideCourt(2)).DefendedBy) = 212 '2nd in offense defense
                    LocationHome_L(mInGame(1, PlayersSideCourt(3)).DefendedBy) = 610 : LocationHome_T(mInGame(1, PlayersSideCourt(3)).DefendedBy) = 504 '3rd in offense defense
                    LocationHome_L(mInGame(1, PlayersSideCourt(4)).DefendedBy) = 838 : LocationHome_T(mInGame(1, PlayersSideCourt(4)).DefendedBy) = 421 '4th in offense defense
                    LocationHome_L(mInGame(1, PlayersSideCourt(5)).DefendedBy) = 839 : LocationHome_T(mInGame(1, PlayersSideCourt(5)).DefendedBy) = 294 '5th in offense defense
                    'The Ball
                    LocationBall_L = 548 : LocationBall_T = 595
                Else
                    'Offense Away (From 3pt area to center court (for away team possesion)) - Player with ball
                    LocationHome_L(PlayersSideCourt(1)) = 540 : LocationHome_T(PlayersSideCourt(1)) = 468
                    'Offense Away (From 3pt area to center court (for away team possesion)) - Player 2nd in offense
                    LocationHome_L(PlayersSideCourt(2)) = 453 : LocationHome_T(PlayersSideCourt(2)) = 194
                    'Offense Away (From 3pt area to center court (for away team possesion)) - Player 3rd in offense
                    LocationHome_L(PlayersSideCourt(3)) = 456 : LocationHome_T(PlayersSideCourt(3)) = 587
                    'Offense Away (From 3pt area to center court (for away team possesion)) - Player 4th in offense
                    LocationHome_L(PlayersSideCourt(4)) = 220 : LocationHome_T(PlayersSideCourt(4)) = 493
                    'Offense Away (From 3pt area to center court (for away team possesion)) - Player 5th in offense
                    LocationHome_L(PlayersSideCourt(5)) = 312 : LocationHome_T(PlayersSideCourt(5)) = 316
                    'Defense Home (From 3pt area to center court (for away team possesion))
                    LocationAway_L(mInGame(0, PlayersSideCourt(1)).DefendedBy) = 481 : LocationAway_T(mInGame(0, PlayersSideCourt(1)).DefendedBy) = 428 'Player with ball defense
                    LocationAway_L(mInGame(0, PlayersSideCourt(2)).DefendedBy) = 419 : LocationAway_T(mInGame(0, PlayersSideCourt(2)).DefendedBy) = 212 '2nd in offense defense
                    LocationAway_L(mInGame(0, PlayersSideCourt(3)).DefendedBy) = 400 : LocationAway_T(mInGame(0, PlayersSideCourt(3)).DefendedBy) = 504 '3rd in offense defense
                    LocationAway_L(mInGame(0, PlayersSideCourt(4)).DefendedBy) = 172 : LocationAway_T(mInGame(0, PlayersSideCourt(4)).DefendedBy) = 421 '4th in offense defense
                    LocationAway_L(mInGame(0, PlayersSideCourt(5)).DefendedBy) = 171 : LocationAway_T(mInGame(0, PlayersSideCourt(5)).DefendedBy) = 294 '5th in offense defense
                    'The Ball
                    LocationBall_L = 486 : LocationBall_T = 595
                End If
            End If
        End If
        If Not FastForward Then
            UpdateAnimation()
            g_webUI.executeJavaScript("vbShowBall()")
        End If
    End Sub

    Private Sub DisplayFT()
        'Display starting locations of players (guarding or guarded by) free throws
        Dim OpenPos1, OpenPos2, OpenPos3, OpenPos4 As Integer
        'First find players without ball
        If mWorking.PlayerWithBall = 1 Then
            ' OpenPos1 to OpenPos4 list the four players without the ball. The first two take the
            ' inner spots and the last two the outer ones. Players 5 and 4 take the outer spots
            ' unless one of them shoots, in which case 3 fills in. Any PlayerWithBall outside 1 to
            ' 5 leaves all four at 0, so those writes land on index 0.
            OpenPos1 = 2 : OpenPos2 = 3 : OpenPos3 = 5 : OpenPos4 = 4
        ElseIf mWorking.PlayerWithBall = 2 Then
            OpenPos1 = 1 : OpenPos2 = 3 : OpenPos3 = 5 : OpenPos4 = 4
        ElseIf mWorking.PlayerWithBall = 3 Then
            OpenPos1 = 1 : OpenPos2 = 2 : OpenPos3 = 5 : OpenPos4 = 4
        ElseIf mWorking.PlayerWithBall = 4 Then
            OpenPos1 = 1 : OpenPos2 = 2 : OpenPos3 = 5 : OpenPos4 = 3
        ElseIf mWorking.PlayerWithBall = 5 Then
            OpenPos1 = 1 : OpenPos2 = 2 : OpenPos3 = 4 : OpenPos4 = 3
        End If

        ' Free-throw defenders are placed by their own slot. DefenseSet and DefendedBy are not
        ' used here.
        If mWorking.Quarter >= 3 Then
            If mWorking.Possession = 0 Then
                'Player with Ball
                LocationHome_L(mWorking.PlayerWithBall) = 736 : LocationHome_T(mWorking.PlayerWithBall) = 302
                'Player [OpenPos1]
                LocationHome_L(OpenPos1) = 523 : LocationHome_T(OpenPos1) = 351
                'Player [OpenPos2]
                LocationHome_L(OpenPos2) = 560 : LocationHome_T(OpenPos2) = 243
                'Player [OpenPos3]
                LocationHome_L(OpenPos3) = 856 : LocationHome_T(OpenPos3) = 402
                'Player [OpenPos4]
                LocationHome_L(OpenPos4) = 855 : LocationHome_T(OpenPos4) = 203

                'Defense Set 1
                LocationAway_L(1) = 603 : LocationAway_T(1) = 293
                ' Slot 1 stands alone near the line and slots 2 to 5 take the four lane spots.
                LocationAway_L(2) = 817 : LocationAway_T(2) = 402
                LocationAway_L(3) = 816 : LocationAway_T(3) = 203
                LocationAway_L(4) = 886 : LocationAway_T(4) = 203
                LocationAway_L(5) = 885 : LocationAway_T(5) = 402

                'The Ball
                LocationBall_L = 730 : LocationBall_T = 310

            Else
                'Player with Ball
                LocationAway_L(mWorking.PlayerWithBall) = 263 : LocationAway_T(mWorking.PlayerWithBall) = 302
                'Player [OpenPos1]
                LocationAway_L(OpenPos1) = 476 : LocationAway_T(OpenPos1) = 253
                'Player [OpenPos2]
                LocationAway_L(OpenPos2) = 439 : LocationAway_T(OpenPos2) = 361
                'Player [OpenPos3]
                LocationAway_L(OpenPos3) = 143 : LocationAway_T(OpenPos3) = 202
                'Player [OpenPos4]
                LocationAway_L(OpenPos4) = 144 : LocationAway_T(OpenPos4) = 401

                'Defense Set 0
                LocationHome_L(1) = 396 : LocationHome_T(1) = 311
                ' The other end is the first one turned half a turn: left becomes 999 minus left
                ' and top becomes 604 minus top, e.g. 736,302 and 263,302, 603,293 and 396,311.
                ' The ball follows 1023 and 620 as in the full-court inbound: 730,310 and 293,310.
                LocationHome_L(2) = 182 : LocationHome_T(2) = 202
                LocationHome_L(3) = 183 : LocationHome_T(3) = 401
                LocationHome_L(4) = 113 : LocationHome_T(4) = 401
                LocationHome_L(5) = 114 : LocationHome_T(5) = 202

                'The Ball
                LocationBall_L = 293 : LocationBall_T = 310
            End If
        Else
            ' Quarters 1 and 2 reuse the second-half spots with Home and Away swapped. Possession
            ' 1 is still the away team shooting.
            If mWorking.Possession = 1 Then
                'Player with Ball
                LocationAway_L(mWorking.PlayerWithBall) = 736 : LocationAway_T(mWorking.PlayerWithBall) = 302
                'Player [OpenPos1]
                LocationAway_L(OpenPos1) = 523 : LocationAway_T(OpenPos1) = 351
                'Player [OpenPos2]
                LocationAway_L(OpenPos2) = 560 : LocationAway_T(OpenPos2) = 243
                'Player [OpenPos3]
                LocationAway_L(OpenPos3) = 856 : LocationAway_T(OpenPos3) = 402
                'Player [OpenPos4]
                LocationAway_L(OpenPos4) = 855 : LocationAway_T(OpenPos4) = 203

                'Defense Set 1
                LocationHome_L(1) = 603 : LocationHome_T(1) = 293
                LocationHome_L(2) = 817 : LocationHome_T(2) = 402
                LocationHome_L(3) = 816 : LocationHome_T(3) = 203
                LocationHome_L(4) = 886 : LocationHome_T(4) = 203
                LocationHome_L(5) = 885 : LocationHome_T(5) = 402

                'The Ball
                LocationBall_L = 730 : LocationBall_T = 310
            Else
                'Player with Ball
                LocationHome_L(mWorking.PlayerWithBall) = 263 : LocationHome_T(mWorking.PlayerWithBall) = 302
                'Player [OpenPos1]
                LocationHome_L(OpenPos1) = 476 : LocationHome_T(OpenPos1) = 253
                'Player [OpenPos2]
                LocationHome_L(OpenPos2) = 439 : LocationHome_T(OpenPos2) = 361
                'Player [OpenPos3]
                LocationHome_L(OpenPos3) = 143 : LocationHome_T(OpenPos3) = 202
                'Player [OpenPos4]
                LocationHome_L(OpenPos4) = 144 : LocationHome_T(OpenPos4) = 401

                'Defense Set 0
                LocationAway_L(1) = 396 : LocationAway_T(1) = 311
                LocationAway_L(2) = 182 : LocationAway_T(2) = 202
                LocationAway_L(3) = 183 : LocationAway_T(3) = 401
                LocationAway_L(4) = 113 : LocationAway_T(4) = 401
                LocationAway_L(5) = 114 : LocationAway_T(5) = 202

                'The Ball
                LocationBall_L = 293 : LocationBall_T = 310
            End If
        End If
        ' Here vbShowBall runs before UpdateAnimation, the reverse order of the two inbound
        ' routines. FastForward skips both, but the positions are still stored.
        If Not FastForward Then
            g_webUI.executeJavaScript("vbShowBall()")
            UpdateAnimation()
        End If
    End Sub
End Class
