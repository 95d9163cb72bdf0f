' Advances one animation frame of a basketball court display. Depending on the shared move-type
' string, it computes target screen positions for the ten players and the ball, then moves each
' current position a fraction of the way toward its target. Possession, quarter, ball holder,
' court spots and matchups come from the shared game state in mWorking and mInGame. Half-court
' targets come from the GetLeftCord, GetTopCord, GetLeftBallCord and GetTopBallCord lookups.
' Current positions live in the class's LocationHome, LocationAway and LocationBall fields, so
' successive calls build on each other, and a caller raises iStep up to the speed limit to finish
' a move. Some move types also run page scripts to hide or pulse the ball, and every call ends by
' calling UpdateAnimation.
Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Each moving piece travels iStep / iMaxPlayerSpeed of its remaining gap, measured from where
    ''' it stands now rather than from where the move began. Because of that, a call with iStep
    ''' equal to the limit lands every moving piece exactly on its target, whatever the earlier
    ''' steps did. iStep is ByRef, so the clamp below is visible to the caller. A move type matching
    ''' no branch changes no position but still reaches UpdateAnimation.
    ''' </summary>
    Public Sub MovePlayers(ByRef iStep As Integer)
        Dim i As Integer
        ' Target arrays are indexed by player slot; the move loops read only indexes 1 to 5.
        Dim HomeLocation_L(5) As Integer
        Dim HomeLocation_T(5) As Integer
        Dim AwayLocation_L(5) As Integer
        Dim AwayLocation_T(5) As Integer
        Dim l As Integer
        Dim t As Integer
        Dim x As Integer
        Dim y As Integer

        ' Example: a GameSimSpeed of 6 gives (11 - 6) * 2 = 10, so iStep is measured against a
        ' limit of 10. A higher sim speed gives a smaller limit and larger fractions per step.
        Dim iMaxPlayerSpeed As Integer = (11 - GameSimSpeed) * 2

        ' The clamp keeps the fraction at or below 1 so no piece steps past its target. With iStep
        ' 14 and a limit of 10, the step becomes 10 and every mover lands on its target.
        If iStep > iMaxPlayerSpeed Then
            iStep = iMaxPlayerSpeed
        End If

        'special for steal (just adjustments slight adjustments to locations on half court offense
        'in other words, this wasn't part of the half court offense (the subs weren't just subbed in)
        'just part of normal movement
        Dim bAdjust As Boolean
        ' "HCFB" runs the half-court placement but snaps the ball to its holder instead of sliding
        ' it. sMoveType is a shared field, so rewriting it to "HC" means later calls for the same
        ' move run as a plain half-court move.
        If sMoveType = "HCFB" Then
            bAdjust = True
            sMoveType = "HC"
        Else
            bAdjust = False
        End If

        'Clear the target arrays
        'Offense = home (0)
        'Defense = away (0)
        'Offense = away (1)
        'Defense = home (1)
        For i = 1 To 5
            ' The arrays start zeroed anyway. Any slot that no branch assigns keeps 0, and in the
            ' branches that move it, that slot slides toward left 0, top 0.
            HomeLocation_L(i) = 0
            HomeLocation_T(i) = 0
            AwayLocation_L(i) = 0
            AwayLocation_T(i) = 0
        Next i
        ' l and t hold the ball target; in the half-court branch they stay 0 if no spot holds the
        ' ball carrier.
        l = 0
        t = 0

        'Move the players
        If sMoveType = "JumpBall" Then
            'home/away start
            If mWorking.Possession = 0 Then
                y = 312
                ' Only the ball moves for a jump ball. Its top is set straight to 312, while its
                ' left slides toward 673 when Possession is 0 and toward 361 otherwise. Example
                ' with limit 10, iStep 5 and ball left 517: 517 + Int(156 * 0.5) = 595.
                x = LocationBall_L + Int((673 - LocationBall_L) * (iStep / iMaxPlayerSpeed))
            Else
                y = 312
                x = LocationBall_L - Int((LocationBall_L - 361) * (iStep / iMaxPlayerSpeed))
            End If
            'Grab Location (Ball movement only)
            LocationBall_L = x
            LocationBall_T = y
        ElseIf sMoveType = "HC" Then
            'Determine movement directions
            If mWorking.Quarter <= 2 Then
                ' Possession 1 puts away on offense and home on defense; Possession 0 is the
                ' reverse. The first coordinate argument is 1 for quarters 1 and 2 and 2
                ' afterwards. The third is 0 for away players and 1 for home players, and the
                ' fourth is 0 when Possession is 1 and 1 when it is 0.
                If mWorking.Possession = 1 Then
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) > 0 Then
                            ' OffenseLocation is indexed by court spot 1 to 16 and holds the
                            ' player slot standing there, with 0 meaning empty. The spot number
                            ' picks the coordinate and the slot picks which player receives it.
                            AwayLocation_L(mWorking.OffenseLocation(i)) = GetLeftCord(1, i, 0, 0)
                            AwayLocation_T(mWorking.OffenseLocation(i)) = GetTopCord(1, i, 0, 0)
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) > 0 Then
                            HomeLocation_L(mWorking.DefenseLocation(i)) = GetLeftCord(1, i, 1, 0)
                            HomeLocation_T(mWorking.DefenseLocation(i)) = GetTopCord(1, i, 1, 0)
                        End If
                    Next i
                    ' DefenseLocation2 marks a second defender on a spot. This loop runs after the
                    ' single-defender loop so it can split the pair: the second defender gets the
                    ' spot's top minus 12 and the first gets top plus 12, 24 apart instead of
                    ' stacked.
                    For i = 1 To 16
                        If mWorking.DefenseLocation2(i) > 0 Then
                            HomeLocation_L(mWorking.DefenseLocation2(i)) = GetLeftCord(1, i, 1, 0)
                            HomeLocation_T(mWorking.DefenseLocation2(i)) = GetTopCord(1, i, 1, 0) - 12
                            If mWorking.DefenseLocation(i) > 0 Then
                                HomeLocation_T(mWorking.DefenseLocation(i)) = GetTopCord(1, i, 1, 0) + 12
                            End If
                        End If
                    Next i
                Else
                    ' Mirror of the branch above with home on offense. The same three loops fill
                    ' the away arrays from the defense tables and the home arrays from the offense
                    ' table, with the fourth coordinate argument set to 1.
                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) > 0 Then
                            AwayLocation_L(mWorking.DefenseLocation(i)) = GetLeftCord(1, i, 0, 1)
                            AwayLocation_T(mWorking.DefenseLocation(i)) = GetTopCord(1, i, 0, 1)
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.DefenseLocation2(i) > 0 Then
                            AwayLocation_L(mWorking.DefenseLocation2(i)) = GetLeftCord(1, i, 0, 1)
                            AwayLocation_T(mWorking.DefenseLocation2(i)) = GetTopCord(1, i, 0, 1) - 12
                            If mWorking.DefenseLocation(i) > 0 Then
                                AwayLocation_T(mWorking.DefenseLocation(i)) = GetTopCord(1, i, 0, 1) + 12
                            End If
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) > 0 Then
                            HomeLocation_L(mWorking.OffenseLocation(i)) = GetLeftCord(1, i, 1, 1)
                            HomeLocation_T(mWorking.OffenseLocation(i)) = GetTopCord(1, i, 1, 1)
                        End If
                    Next i
                End If
                'ball
                For i = 1 To 16
                    ' Finds the spot whose occupant is the ball carrier and looks up the ball
                    ' position for that spot. If several spots match, the last one checked wins.
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then
                        l = GetLeftBallCord(1, i, mWorking.Possession)
                        t = GetTopBallCord(1, i, mWorking.Possession)
                    End If
                Next i
            Else
                ' Quarters 3 and later repeat the logic above with 2 as the first coordinate
                ' argument, so the lookups can return different positions from the first two
                ' quarters.
                If mWorking.Possession = 1 Then
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) > 0 Then
                            AwayLocation_L(mWorking.OffenseLocation(i)) = GetLeftCord(2, i, 0, 0)
                            AwayLocation_T(mWorking.OffenseLocation(i)) = GetTopCord(2, i, 0, 0)
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) > 0 Then
                            HomeLocation_L(mWorking.DefenseLocation(i)) = GetLeftCord(2, i, 1, 0)
                            HomeLocation_T(mWorking.DefenseLocation(i)) = GetTopCord(2, i, 1, 0)
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.DefenseLocation2(i) > 0 Then
                            HomeLocation_L(mWorking.DefenseLocation2(i)) = GetLeftCord(2, i, 1, 0)
                            HomeLocation_T(mWorking.DefenseLocation2(i)) = GetTopCord(2, i, 1, 0) - 12
                            If mWorking.DefenseLocation(i) > 0 Then
                                HomeLocation_T(mWorking.DefenseLocation(i)) = GetTopCord(2, i, 1, 0) + 12
                            End If
                        End If
                    Next i
                Else
                    For i = 1 To 16
                        If mWorking.DefenseLocation(i) > 0 Then
                            AwayLocation_L(mWorking.DefenseLocation(i)) = GetLeftCord(2, i, 0, 1)
                            AwayLocation_T(mWorking.DefenseLocation(i)) = GetTopCord(2, i, 0, 1)
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.DefenseLocation2(i) > 0 Then
                            AwayLocation_L(mWorking.DefenseLocation2(i)) = GetLeftCord(2, i, 0, 1)
                            AwayLocation_T(mWorking.DefenseLocation2(i)) = GetTopCord(2, i, 0, 1) - 12
                            If mWorking.DefenseLocation(i) > 0 Then
                                AwayLocation_T(mWorking.DefenseLocation(i)) = GetTopCord(2, i, 0, 1) + 12
                            End If
                        End If
                    Next i
                    For i = 1 To 16
                        If mWorking.OffenseLocation(i) > 0 Then
                            HomeLocation_L(mWorking.OffenseLocation(i)) = GetLeftCord(2, i, 1, 1)
                            HomeLocation_T(mWorking.OffenseLocation(i)) = GetTopCord(2, i, 1, 1)
                        End If
                    Next i
                End If
                'ball
                For i = 1 To 16
                    If mWorking.PlayerWithBall = mWorking.OffenseLocation(i) Then
                        l = GetLeftBallCord(2, i, mWorking.Possession)
                        t = GetTopBallCord(2, i, mWorking.Possession)
                    End If
                Next i
            End If

            'Do the move
            For i = 1 To 5
                'away
                x = LocationAway_L(i)
                If AwayLocation_L(i) > x Then
                    ' Int floors the product, so each piece moves a whole number of units and
                    ' stops short of the target until iStep reaches the limit. Example: left 100,
                    ' target 200, iStep 3, limit 10 gives 100 + Int(30) = 130. A later call with
                    ' iStep 10 gives 130 + Int(70) = 200.
                    x = x + Int((AwayLocation_L(i) - x) * (iStep / iMaxPlayerSpeed))
                Else
                    ' The subtract form keeps the floored amount non-negative, so rounding leaves
                    ' the piece on its current side of the target. Example: left 200, target 100,
                    ' iStep 3 of 10 gives 200 - Int(30) = 170.
                    x = x - Int((x - AwayLocation_L(i)) * (iStep / iMaxPlayerSpeed))
                End If

                ' Tops follow the same rule as lefts, each axis stepping on its own, so a diagonal
                ' move covers the same fraction of both gaps.
                y = LocationAway_T(i)
                If AwayLocation_T(i) > y Then
                    y = y + Int((AwayLocation_T(i) - y) * (iStep / iMaxPlayerSpeed))
                Else
                    y = y - Int((y - AwayLocation_T(i)) * (iStep / iMaxPlayerSpeed))
                End If

                'Grab Location
                LocationAway_L(i) = x
                LocationAway_T(i) = y

                'home
                x = LocationHome_L(i)
                ' Home slot i moves in the same pass as away slot i, using the same
                ' floor-toward-current rule.
                If HomeLocation_L(i) > x Then
                    x = x + Int((HomeLocation_L(i) - x) * (iStep / iMaxPlayerSpeed))
                Else
                    x = x - Int((x - HomeLocation_L(i)) * (iStep / iMaxPlayerSpeed))
                End If

                y = LocationHome_T(i)
                If HomeLocation_T(i) > y Then
                    y = y + Int((HomeLocation_T(i) - y) * (iStep / iMaxPlayerSpeed))
                Else
                    y = y - Int((y - HomeLocation_T(i)) * (iStep / iMaxPlayerSpeed))
                End If

                'Grab Location
                LocationHome_L(i) = x
                LocationHome_T(i) = y
            Next i

            'ball
            If bAdjust = False Then
                ' A normal half-court frame slides the ball toward the spot from the ball lookup,
                ' by the same fraction as the players.
                x = LocationBall_L
                If l > x Then
                    x = x + Int((l - x) * (iStep / iMaxPlayerSpeed))
                Else
                    x = x - Int((x - l) * (iStep / iMaxPlayerSpeed))
                End If

                y = LocationBall_T
                If t > y Then
                    y = y + Int((t - y) * (iStep / iMaxPlayerSpeed))
                Else
                    y = y - Int((y - t) * (iStep / iMaxPlayerSpeed))
                End If

                'Grab Location
                LocationBall_L = x
                LocationBall_T = y
            Else
                ' In the adjusted case the ball is placed directly on its holder's freshly moved
                ' position, so it travels with the player rather than on its own path. It sits 30
                ' right of a home holder's left in quarters 1 and 2 and 2 right later, the reverse
                ' for an away holder, and 8 below the holder's top.
                If mWorking.Possession = 0 Then
                    If mWorking.Quarter <= 2 Then
                        l = LocationHome_L(mWorking.PlayerWithBall) + 30
                        t = LocationHome_T(mWorking.PlayerWithBall) + 8
                    Else
                        l = LocationHome_L(mWorking.PlayerWithBall) + 2
                        t = LocationHome_T(mWorking.PlayerWithBall) + 8
                    End If
                Else
                    If mWorking.Quarter <= 2 Then
                        l = LocationAway_L(mWorking.PlayerWithBall) + 2
                        t = LocationAway_T(mWorking.PlayerWithBall) + 8
                    Else
                        l = LocationAway_L(mWorking.PlayerWithBall) + 30
                        t = LocationAway_T(mWorking.PlayerWithBall) + 8
                    End If
                End If
                ' l and t were read after the player loop updated the holder, so the ball matches
                ' the holder's new position in this same frame.
                LocationBall_L = l
                LocationBall_T = t
            End If

        ElseIf sMoveType = "Pass" Then
            ' A pass sends the ball toward the player in PlayerWithBall on the team in possession.
            ' It uses the same offsets as elsewhere: +30 for home in quarters 1 and 2 and for away
            ' afterwards, +2 in the other case, and +8 on top.
            If mWorking.Quarter <= 2 Then
                If mWorking.Possession = 1 Then
                    l = LocationAway_L(mWorking.PlayerWithBall) + 2
                    t = LocationAway_T(mWorking.PlayerWithBall) + 8
                Else
                    l = LocationHome_L(mWorking.PlayerWithBall) + 30
                    t = LocationHome_T(mWorking.PlayerWithBall) + 8
                End If
            Else
                If mWorking.Possession = 0 Then
                    l = LocationHome_L(mWorking.PlayerWithBall) + 2
                    t = LocationHome_T(mWorking.PlayerWithBall) + 8
                Else
                    l = LocationAway_L(mWorking.PlayerWithBall) + 30
                    t = LocationAway_T(mWorking.PlayerWithBall) + 8
                End If
            End If
            ' The target is rebuilt from the holder's current position on every call, and no
            ' players move in this branch.
            x = LocationBall_L
            If l > x Then
                x = x + Int((l - x) * (iStep / iMaxPlayerSpeed))
            Else
                x = x - Int((x - l) * (iStep / iMaxPlayerSpeed))
            End If

            y = LocationBall_T
            If t > y Then
                y = y + Int((t - y) * (iStep / iMaxPlayerSpeed))
            Else
                y = y - Int((y - t) * (iStep / iMaxPlayerSpeed))
            End If

            'Grab Location
            LocationBall_L = x
            LocationBall_T = y

            'ender move type is passob, hide it
        ElseIf sMoveType = "PassOB" Then
            'move ball offscreen
            If mWorking.Quarter <= 2 Then
                ' For an out-of-bounds pass in quarters 1 and 2, Possession 0 sends the ball to 12
                ' left of the away player in PlayerWithBall and 3 below that player's top.
                ' Otherwise it goes 16 right of the home player. In later quarters the teams swap
                ' for each Possession value.
                If mWorking.Possession = 0 Then
                    l = LocationAway_L(mWorking.PlayerWithBall) - 12
                    t = LocationAway_T(mWorking.PlayerWithBall) + 3
                Else
                    l = LocationHome_L(mWorking.PlayerWithBall) + 16
                    t = LocationHome_T(mWorking.PlayerWithBall) + 3
                End If
            Else
                If mWorking.Possession = 1 Then
                    l = LocationHome_L(mWorking.PlayerWithBall) - 12
                    t = LocationHome_T(mWorking.PlayerWithBall) + 3
                Else
                    l = LocationAway_L(mWorking.PlayerWithBall) + 16
                    t = LocationAway_T(mWorking.PlayerWithBall) + 3
                End If
            End If
            ' The ball slides with the same floored fraction as a pass, so only the final step
            ' reaches the exact point beside the player.
            x = LocationBall_L
            If l > x Then
                x = x + Int((l - x) * (iStep / iMaxPlayerSpeed))
            Else
                x = x - Int((x - l) * (iStep / iMaxPlayerSpeed))
            End If

            y = LocationBall_T
            If t > y Then
                y = y + Int((t - y) * (iStep / iMaxPlayerSpeed))
            Else
                y = y - Int((y - t) * (iStep / iMaxPlayerSpeed))
            End If

            'Grab Location
            LocationBall_L = x
            LocationBall_T = y

            ' Hiding is tied to the final step, when the ball has reached its target; earlier
            ' frames only slide it.
            If iStep = iMaxPlayerSpeed Then
                'hide it
                g_webUI.executeJavaScript("vbHideBall()")
            End If

        ElseIf sMoveType = "ShotOB" Then
            'hide it
            g_webUI.executeJavaScript("vbHideBall()")

        ElseIf sMoveType = "ShotMiss" Then
            ' A missed shot sends the ball to one of two fixed points on top 312, left 79 or left
            ' 923. In quarters 1 and 2 Possession 0 aims at 79, and in later quarters Possession 1
            ' does, so the mapping swaps after quarter 2.
            If mWorking.Quarter <= 2 Then
                If mWorking.Possession = 0 Then
                    'home scoring always goes to 79 because the basket is always "east"
                    l = 79
                    t = 312
                Else
                    'away scoring always goes to 923 because the basket is always "west"
                    l = 923
                    t = 312
                End If
            Else
                If mWorking.Possession = 1 Then
                    l = 79
                    t = 312
                Else
                    l = 923
                    t = 312
                End If
            End If
            x = LocationBall_L
            If l > x Then
                x = x + Int((l - x) * (iStep / iMaxPlayerSpeed))
            Else
                x = x - Int((x - l) * (iStep / iMaxPlayerSpeed))
            End If

            y = LocationBall_T
            If t > y Then
                y = y + Int((t - y) * (iStep / iMaxPlayerSpeed))
            Else
                y = y - Int((y - t) * (iStep / iMaxPlayerSpeed))
            End If

            'Grab Location
            LocationBall_L = x
            LocationBall_T = y

            ' On the last step a page script pulses the ball and MessagePumpSet is called with
            ' 100.
            If iStep = iMaxPlayerSpeed Then
                g_webUI.executeJavaScript("vbPulseBall()")
                MessagePumpSet(100)
            End If

        ElseIf sMoveType = "ShotMiss2" Then
            ' The "2" variant uses the opposite mapping: in quarters 1 and 2 Possession 1 aims at
            ' 79, and in later quarters Possession 0 does. Apart from that it matches ShotMiss,
            ' pulse included.
            If mWorking.Quarter <= 2 Then
                If mWorking.Possession = 1 Then
                    l = 79
                    t = 312
                Else
                    l = 923
                    t = 312
                End If
            Else
                If mWorking.Possession = 0 Then
                    l = 79
                    t = 312
                Else
                    l = 923
                    t = 312
                End If
            End If
            x = LocationBall_L
            If l > x Then
                x = x + Int((l - x) * (iStep / iMaxPlayerSpeed))
            Else
                x = x - Int((x - l) * (iStep / iMaxPlayerSpeed))
            End If

            y = LocationBall_T
            If t > y Then
                y = y + Int((t - y) * (iStep / iMaxPlayerSpeed))
            Else
                y = y - Int((y - t) * (iStep / iMaxPlayerSpeed))
            End If

            'Grab Location
            LocationBall_L = x
            LocationBall_T = y

            ' As in ShotMiss, the pulse and MessagePumpSet(100) happen once, on the call whose
            ' iStep equals the limit.
            If iStep = iMaxPlayerSpeed Then
                g_webUI.executeJavaScript("vbPulseBall()")
                MessagePumpSet(100)
            End If

        ElseIf sMoveType = "ShotMake" Then
            ' A made shot uses the ShotMiss2 mapping and the same slide, but hides the ball on the
            ' last step instead of pulsing it.
            If mWorking.Quarter <= 2 Then
                If mWorking.Possession = 1 Then
                    l = 79
                    t = 312
                Else
                    l = 923
                    t = 312
                End If
            Else
                If mWorking.Possession = 0 Then
                    l = 79
                    t = 312
                Else
                    l = 923
                    t = 312
                End If
            End If
            x = LocationBall_L
            If l > x Then
                x = x + Int((l - x) * (iStep / iMaxPlayerSpeed))
            Else
                x = x - Int((x - l) * (iStep / iMaxPlayerSpeed))
            End If

            y = LocationBall_T
            If t > y Then
                y = y + Int((t - y) * (iStep / iMaxPlayerSpeed))
            Else
                y = y - Int((y - t) * (iStep / iMaxPlayerSpeed))
            End If

            'Grab Location
            LocationBall_L = x
            LocationBall_T = y

            ' The hide runs only on the final step, after the ball has reached left 79 or 923 at
            ' top 312.
            If iStep = iMaxPlayerSpeed Then
                'hide it
                g_webUI.executeJavaScript("vbHideBall()")
            End If

        ElseIf sMoveType = "ShotMake2" Then
            ' ShotMake2 pairs the ShotMiss mapping with the ShotMake ending, so the four shot
            ' types cover both mappings with either a pulse or a hide.
            If mWorking.Quarter <= 2 Then
                If mWorking.Possession = 0 Then
                    'home scoring always goes to 79 because the basket is always "east"
                    l = 79
                    t = 312
                Else
                    'away scoring always goes to 923 because the basket is always "west"
                    l = 923
                    t = 312
                End If
            Else
                If mWorking.Possession = 1 Then
                    l = 79
                    t = 312
                Else
                    l = 923
                    t = 312
                End If
            End If
            x = LocationBall_L
            If l > x Then
                x = x + Int((l - x) * (iStep / iMaxPlayerSpeed))
            Else
                x = x - Int((x - l) * (iStep / iMaxPlayerSpeed))
            End If

            y = LocationBall_T
            If t > y Then
                y = y + Int((t - y) * (iStep / iMaxPlayerSpeed))
            Else
                y = y - Int((y - t) * (iStep / iMaxPlayerSpeed))
            End If

            'Grab Location
            LocationBall_L = x
            LocationBall_T = y

            If iStep = iMaxPlayerSpeed Then
                'hide it
                g_webUI.executeJavaScript("vbHideBall()")
            End If

        ElseIf sMoveType = "DefReb" Then
            ' A defensive rebound moves the ball to PlayerWithBall with the same offsets as a
            ' pass; no players move here.
            If mWorking.Quarter <= 2 Then
                If mWorking.Possession = 1 Then
                    l = LocationAway_L(mWorking.PlayerWithBall) + 2
                    t = LocationAway_T(mWorking.PlayerWithBall) + 8
                Else
                    l = LocationHome_L(mWorking.PlayerWithBall) + 30
                    t = LocationHome_T(mWorking.PlayerWithBall) + 8
                End If
            Else
                If mWorking.Possession = 0 Then
                    l = LocationHome_L(mWorking.PlayerWithBall) + 2
                    t = LocationHome_T(mWorking.PlayerWithBall) + 8
                Else
                    l = LocationAway_L(mWorking.PlayerWithBall) + 30
                    t = LocationAway_T(mWorking.PlayerWithBall) + 8
                End If
            End If
            x = LocationBall_L
            If l > x Then
                x = x + Int((l - x) * (iStep / iMaxPlayerSpeed))
            Else
                x = x - Int((x - l) * (iStep / iMaxPlayerSpeed))
            End If

            y = LocationBall_T
            If t > y Then
                y = y + Int((t - y) * (iStep / iMaxPlayerSpeed))
            Else
                y = y - Int((y - t) * (iStep / iMaxPlayerSpeed))
            End If

            'Grab Location
            LocationBall_L = x
            LocationBall_T = y

        ElseIf sMoveType = "BallUp" Then

            'same defense
            If mWorking.Quarter <= 2 Then
                ' Bringing the ball up sets fixed targets for the offense only. The first-half
                ' home set and the later away set share coordinates, as do the first-half away set
                ' and the later home set, so the set a team receives swaps after quarter 2.
                If mWorking.Possession = 0 Then
                    'offense already up
                    HomeLocation_L(1) = 308
                    HomeLocation_T(1) = 152
                    HomeLocation_L(2) = 211
                    HomeLocation_T(2) = 61
                    HomeLocation_L(3) = 223
                    HomeLocation_T(3) = 223
                    HomeLocation_L(4) = 89
                    HomeLocation_T(4) = 76
                    HomeLocation_L(5) = 94
                    HomeLocation_T(5) = 216
                Else
                    'offense already up
                    AwayLocation_L(1) = 350
                    AwayLocation_T(1) = 153
                    AwayLocation_L(2) = 450
                    AwayLocation_T(2) = 242
                    AwayLocation_L(3) = 394
                    AwayLocation_T(3) = 61
                    AwayLocation_L(4) = 570
                    AwayLocation_T(4) = 214
                    AwayLocation_L(5) = 577
                    AwayLocation_T(5) = 72
                End If
            Else
                If mWorking.Possession = 1 Then
                    'offense already up
                    AwayLocation_L(1) = 308
                    AwayLocation_T(1) = 152
                    AwayLocation_L(2) = 211
                    AwayLocation_T(2) = 61
                    AwayLocation_L(3) = 223
                    AwayLocation_T(3) = 223
                    AwayLocation_L(4) = 89
                    AwayLocation_T(4) = 76
                    AwayLocation_L(5) = 94
                    AwayLocation_T(5) = 216
                Else
                    'offense already up
                    HomeLocation_L(1) = 350
                    HomeLocation_T(1) = 153
                    HomeLocation_L(2) = 450
                    HomeLocation_T(2) = 242
                    HomeLocation_L(3) = 394
                    HomeLocation_T(3) = 61
                    HomeLocation_L(4) = 570
                    HomeLocation_T(4) = 214
                    HomeLocation_L(5) = 577
                    HomeLocation_T(5) = 72
                End If
            End If
            ' With Possession 0, home is on offense. Defender targets are built first, then home
            ' moves with the ball placed on its holder, then the away defense moves.
            If mWorking.Possession = 0 Then
                'Move the defensive set up for need be
                If bDefReady = False Then
                    ' With bDefReady true, the defenders' targets stay 0 and their move below is
                    ' skipped, so the defense holds its place. The two checks must stay paired, or
                    ' the defense would slide toward 0.
                    For i = 1 To 5
                        If mWorking.Quarter <= 2 Then
                            ' mInGame(0, i).DefendedBy is the away slot guarding home slot i. That
                            ' defender is aimed 25 left of the offense target in quarters 1 and 2
                            ' and 25 right later, at the same top. Example: home slot 1 targeted
                            ' at 308,152 in the first half gives its defender 283,152.
                            AwayLocation_L(mInGame(0, i).DefendedBy) = HomeLocation_L(i) - 25
                        Else
                            AwayLocation_L(mInGame(0, i).DefendedBy) = HomeLocation_L(i) + 25
                        End If
                        AwayLocation_T(mInGame(0, i).DefendedBy) = HomeLocation_T(i)
                    Next i
                End If

                'Move home team to current location
                For i = 1 To 5
                    'home
                    x = LocationHome_L(i)
                    ' Home offense moves toward its fixed set. With limit 10 and iStep 4, a slot
                    ' at left 408 heading for 308 moves to 408 - Int(100 * 0.4) = 368.
                    If HomeLocation_L(i) > x Then
                        x = x + Int((HomeLocation_L(i) - x) * (iStep / iMaxPlayerSpeed))
                    Else
                        x = x - Int((x - HomeLocation_L(i)) * (iStep / iMaxPlayerSpeed))
                    End If

                    y = LocationHome_T(i)
                    If HomeLocation_T(i) > y Then
                        y = y + Int((HomeLocation_T(i) - y) * (iStep / iMaxPlayerSpeed))
                    Else
                        y = y - Int((y - HomeLocation_T(i)) * (iStep / iMaxPlayerSpeed))
                    End If

                    'Grab Location
                    LocationHome_L(i) = x
                    LocationHome_T(i) = y

                    'ball
                    If mWorking.PlayerWithBall = i Then
                        ' The ball is placed directly at the holder's just-updated position, not
                        ' slid, and only when PlayerWithBall is a slot from 1 to 5; any other
                        ' value leaves the ball where it was.
                        If mWorking.Quarter <= 2 Then
                            l = LocationHome_L(mWorking.PlayerWithBall) + 30
                            t = LocationHome_T(mWorking.PlayerWithBall) + 8
                        Else
                            l = LocationHome_L(mWorking.PlayerWithBall) + 2
                            t = LocationHome_T(mWorking.PlayerWithBall) + 8
                        End If

                        LocationBall_L = l
                        LocationBall_T = t
                    End If
                Next i

                'player may be going after the ball, if so, don't move the d set up
                If bDefReady = False Then
                    For i = 1 To 5
                        x = LocationAway_L(i)
                        If AwayLocation_L(i) > x Then
                            x = x + Int((AwayLocation_L(i) - x) * (iStep / iMaxPlayerSpeed))
                        Else
                            x = x - Int((x - AwayLocation_L(i)) * (iStep / iMaxPlayerSpeed))
                        End If

                        y = LocationAway_T(i)
                        If AwayLocation_T(i) > y Then
                            y = y + Int((AwayLocation_T(i) - y) * (iStep / iMaxPlayerSpeed))
                        Else
                            y = y - Int((y - AwayLocation_T(i)) * (iStep / iMaxPlayerSpeed))
                        End If

                        'Grab Location
                        LocationAway_L(i) = x
                        LocationAway_T(i) = y
                    Next i
                End If
            Else
                'Move the defensive set up for need be
                If bDefReady = False Then
                    ' Mirror for away offense: mInGame(1, i).DefendedBy is the home slot guarding
                    ' away slot i. That defender is aimed 25 right in quarters 1 and 2 and 25 left
                    ' later.
                    For i = 1 To 5
                        If mWorking.Quarter <= 2 Then
                            HomeLocation_L(mInGame(1, i).DefendedBy) = AwayLocation_L(i) + 25
                        Else
                            HomeLocation_L(mInGame(1, i).DefendedBy) = AwayLocation_L(i) - 25
                        End If
                        HomeLocation_T(mInGame(1, i).DefendedBy) = AwayLocation_T(i)
                    Next i
                End If

                'Move away team to current location
                For i = 1 To 5
                    'away
                    x = LocationAway_L(i)
                    If AwayLocation_L(i) > x Then
                        x = x + Int((AwayLocation_L(i) - x) * (iStep / iMaxPlayerSpeed))
                    Else
                        x = x - Int((x - AwayLocation_L(i)) * (iStep / iMaxPlayerSpeed))
                    End If

                    y = LocationAway_T(i)
                    If AwayLocation_T(i) > y Then
                        y = y + Int((AwayLocation_T(i) - y) * (iStep / iMaxPlayerSpeed))
                    Else
                        y = y - Int((y - AwayLocation_T(i)) * (iStep / iMaxPlayerSpeed))
                    End If

                    'Grab Location
                    LocationAway_L(i) = x
                    LocationAway_T(i) = y

                    'ball
                    If mWorking.PlayerWithBall = i Then
                        ' Away holder offsets are +2 in quarters 1 and 2 and +30 later, the
                        ' reverse of a home holder, with +8 on top.
                        If mWorking.Quarter <= 2 Then
                            l = LocationAway_L(mWorking.PlayerWithBall) + 2
                            t = LocationAway_T(mWorking.PlayerWithBall) + 8
                        Else
                            l = LocationAway_L(mWorking.PlayerWithBall) + 30
                            t = LocationAway_T(mWorking.PlayerWithBall) + 8
                        End If

                        LocationBall_L = l
                        LocationBall_T = t
                    End If
                Next i

                'player may be going after the ball, if so, don't move the d set up
                If bDefReady = False Then
                    ' Home defenders slide toward their matchup targets last, after the away
                    ' offense and the ball are placed.
                    For i = 1 To 5
                        x = LocationHome_L(i)
                        If HomeLocation_L(i) > x Then
                            x = x + Int((HomeLocation_L(i) - x) * (iStep / iMaxPlayerSpeed))
                        Else
                            x = x - Int((x - HomeLocation_L(i)) * (iStep / iMaxPlayerSpeed))
                        End If

                        y = LocationHome_T(i)
                        If HomeLocation_T(i) > y Then
                            y = y + Int((HomeLocation_T(i) - y) * (iStep / iMaxPlayerSpeed))
                        Else
                            y = y - Int((y - HomeLocation_T(i)) * (iStep / iMaxPlayerSpeed))
                        End If

                        'Grab Location
                        LocationHome_L(i) = x
                        LocationHome_T(i) = y
                    Next i
                End If
            End If


        ElseIf sMoveType = "HalfUp" Then
            'Load up new locations
            'Change the positions of the current offense
            If mWorking.Quarter <= 2 Then
                ' Half-up nudges the offense relative to where it stands. Home on offense in
                ' quarters 1 and 2 aims 11 left of its current left, away aims 11 right, and the
                ' signs swap after quarter 2. Tops above 152 get 2 subtracted and the rest get 2
                ' added, so 152 itself gets +2.
                If mWorking.Possession = 0 Then
                    For i = 1 To 5
                        'Home team
                        HomeLocation_L(i) = LocationHome_L(i) - 11
                        ' Because the target is rebuilt from the current position on each call,
                        ' the offense keeps advancing every frame. With a limit of 10 and iStep 5,
                        ' each call moves a player Int(11 * 0.5) = 5 units, and the step-10 call
                        ' moves the full 11.
                        If LocationHome_T(i) > 152 Then
                            'left shift
                            HomeLocation_T(i) = LocationHome_T(i) - 2
                        Else
                            'right shift
                            HomeLocation_T(i) = LocationHome_T(i) + 2
                        End If
                    Next i
                Else
                    For i = 1 To 5
                        'Away
                        AwayLocation_L(i) = LocationAway_L(i) + 11
                        If LocationAway_T(i) > 152 Then
                            'left shift
                            AwayLocation_T(i) = LocationAway_T(i) - 2
                        Else
                            'right shift
                            AwayLocation_T(i) = LocationAway_T(i) + 2
                        End If
                    Next i
                End If
            Else
                If mWorking.Possession = 1 Then
                    For i = 1 To 5
                        'Away
                        AwayLocation_L(i) = LocationAway_L(i) - 11
                        If LocationAway_T(i) > 152 Then
                            'left shift
                            AwayLocation_T(i) = LocationAway_T(i) - 2
                        Else
                            'right shift
                            AwayLocation_T(i) = LocationAway_T(i) + 2
                        End If
                    Next i
                Else
                    For i = 1 To 5
                        'Home team
                        HomeLocation_L(i) = LocationHome_L(i) + 11
                        If LocationHome_T(i) > 152 Then
                            'left shift
                            HomeLocation_T(i) = LocationHome_T(i) - 2
                        Else
                            'right shift
                            HomeLocation_T(i) = LocationHome_T(i) + 2
                        End If
                    Next i
                End If
            End If

            ' Unlike BallUp, defenders here are re-aimed and moved on every call with no bDefReady
            ' check, placed 25 from the offense player they guard.
            If mWorking.Possession = 0 Then
                'Move the defensive set up for need be
                For i = 1 To 5
                    ' Defender targets are built from the offense targets just computed, so each
                    ' defender's target follows the nudged offense player.
                    If mWorking.Quarter <= 2 Then
                        AwayLocation_L(mInGame(0, i).DefendedBy) = HomeLocation_L(i) - 25
                    Else
                        AwayLocation_L(mInGame(0, i).DefendedBy) = HomeLocation_L(i) + 25
                    End If
                    AwayLocation_T(mInGame(0, i).DefendedBy) = HomeLocation_T(i)
                Next i

                'Move home team to current location
                For i = 1 To 5
                    'home
                    x = LocationHome_L(i)
                    If HomeLocation_L(i) > x Then
                        x = x + Int((HomeLocation_L(i) - x) * (iStep / iMaxPlayerSpeed))
                    Else
                        x = x - Int((x - HomeLocation_L(i)) * (iStep / iMaxPlayerSpeed))
                    End If

                    y = LocationHome_T(i)
                    If HomeLocation_T(i) > y Then
                        y = y + Int((HomeLocation_T(i) - y) * (iStep / iMaxPlayerSpeed))
                    Else
                        y = y - Int((y - HomeLocation_T(i)) * (iStep / iMaxPlayerSpeed))
                    End If

                    'Grab Location
                    LocationHome_L(i) = x
                    LocationHome_T(i) = y

                    'ball
                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Quarter <= 2 Then
                            l = LocationHome_L(mWorking.PlayerWithBall) + 30
                            t = LocationHome_T(mWorking.PlayerWithBall) + 8
                        Else
                            l = LocationHome_L(mWorking.PlayerWithBall) + 2
                            t = LocationHome_T(mWorking.PlayerWithBall) + 8
                        End If

                        LocationBall_L = l
                        LocationBall_T = t
                    End If
                Next i

                ' The away defense moves after the home offense, but its targets were fixed
                ' beforehand, so this order does not change where anyone ends up.
                For i = 1 To 5
                    'away
                    x = LocationAway_L(i)
                    If AwayLocation_L(i) > x Then
                        x = x + Int((AwayLocation_L(i) - x) * (iStep / iMaxPlayerSpeed))
                    Else
                        x = x - Int((x - AwayLocation_L(i)) * (iStep / iMaxPlayerSpeed))
                    End If

                    y = LocationAway_T(i)
                    If AwayLocation_T(i) > y Then
                        y = y + Int((AwayLocation_T(i) - y) * (iStep / iMaxPlayerSpeed))
                    Else
                        y = y - Int((y - AwayLocation_T(i)) * (iStep / iMaxPlayerSpeed))
                    End If

                    'Grab Location
                    LocationAway_L(i) = x
                    LocationAway_T(i) = y
                Next i
            Else
                'Move the defensive set up for need be
                For i = 1 To 5
                    ' Mirror for away offense: home defenders are aimed 25 right of their away
                    ' player in quarters 1 and 2 and 25 left later.
                    If mWorking.Quarter <= 2 Then
                        HomeLocation_L(mInGame(1, i).DefendedBy) = AwayLocation_L(i) + 25
                    Else
                        HomeLocation_L(mInGame(1, i).DefendedBy) = AwayLocation_L(i) - 25
                    End If
                    HomeLocation_T(mInGame(1, i).DefendedBy) = AwayLocation_T(i)
                Next i

                'Move away team to current location
                For i = 1 To 5
                    'away
                    x = LocationAway_L(i)
                    If AwayLocation_L(i) > x Then
                        x = x + Int((AwayLocation_L(i) - x) * (iStep / iMaxPlayerSpeed))
                    Else
                        x = x - Int((x - AwayLocation_L(i)) * (iStep / iMaxPlayerSpeed))
                    End If

                    y = LocationAway_T(i)
                    If AwayLocation_T(i) > y Then
                        y = y + Int((AwayLocation_T(i) - y) * (iStep / iMaxPlayerSpeed))
                    Else
                        y = y - Int((y - AwayLocation_T(i)) * (iStep / iMaxPlayerSpeed))
                    End If

                    'Grab Location
                    LocationAway_L(i) = x
                    LocationAway_T(i) = y

                    'ball
                    If mWorking.PlayerWithBall = i Then
                        If mWorking.Quarter <= 2 Then
                            l = LocationAway_L(mWorking.PlayerWithBall) + 2
                            t = LocationAway_T(mWorking.PlayerWithBall) + 8
                        Else
                            l = LocationAway_L(mWorking.PlayerWithBall) + 30
                            t = LocationAway_T(mWorking.PlayerWithBall) + 8
                        End If

                        LocationBall_L = l
                        LocationBall_T = t
                    End If
                Next i

                ' Home defenders move last toward the targets built before the away offense moved.
                For i = 1 To 5
                    'home
                    x = LocationHome_L(i)
                    If HomeLocation_L(i) > x Then
                        x = x + Int((HomeLocation_L(i) - x) * (iStep / iMaxPlayerSpeed))
                    Else
                        x = x - Int((x - HomeLocation_L(i)) * (iStep / iMaxPlayerSpeed))
                    End If

                    y = LocationHome_T(i)
                    If HomeLocation_T(i) > y Then
                        y = y + Int((HomeLocation_T(i) - y) * (iStep / iMaxPlayerSpeed))
                    Else
                        y = y - Int((y - HomeLocation_T(i)) * (iStep / iMaxPlayerSpeed))
                    End If

                    'Grab Location
                    LocationHome_L(i) = x
                    LocationHome_T(i) = y
                Next i
            End If
        End If

        'Do the moving now
        UpdateAnimation()
    End Sub

End Class
