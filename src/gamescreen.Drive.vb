' Simulates one dribble drive by the ball carrier, using the possession state shared across the
' gamescreen class. It first asks the class's helpers whether the dribble is stolen or the offense
' makes a mistake. On a clean play it runs a one-on-one contest on the perimeter or in the post,
' then moves the carrier between numbered court spots in mWorking.OffenseLocation, and help
' defenders may slide into DefenseLocation or DefenseLocation2. The result goes into
' mPossession.PlayerDecision, PassTarget and PlayFlag, which the caller reads to carry out a pass
' or shot, start a fast break, continue the possession or shoot free throws. Unless FastForward is
' set, MoveLoop runs with sMoveType "HC" before the sub leaves on a pass or shot.
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    'ball coords

    Private Sub Drive()
        ' msg holds the verdict string from CheckOneonOnePerim or CheckOneonOnePost. It stays
        ' empty when the perimeter path skips the contest because DefenseSet is 2, so the later
        ' "Defense" test fails and the shot-or-kick roll decides the action.
        Dim msg As String = ""

        Dim Chance As Integer
        Dim Success As Boolean
        ' UsePress becomes True only when a help defender leaves his spot to meet the drive.
        ' Together with intBlocker it lets the kick-out pass go to the offensive player at the
        ' spot that help defender left.
        Dim UsePress As Boolean = False
        ' bPostDrive is False on the perimeter path and True on the post path. Only post drives
        ' that lose their contest can take the PrefRA pass-or-shoot roll further down.
        Dim bPostDrive As Boolean

        Dim intPlayer As Integer
        ' intBlocker stores the spot index the committed help defender came from (8, 9, 12, 13, 15
        ' or 16). It is read only when UsePress is True.
        Dim intBlocker As Integer
        Dim bFoul As Boolean

        bFoul = False

        'Drive and Cut to basket go in paint unless opponent is 1 on 1 in paint

        Dim bHTP As Boolean = False   'offensive mistake, ball lost

        Chance = RandomRange(1, 100)

        ' The result of CheckForStolenDribble is kept in bFoul. True sends control to the
        ' stolen-dribble branch below, where the ball changes hands and a fast break may start.
        bFoul = CheckForStolenDribble()

        'get out of bounds
        If bFoul = False And mWorking.FoulOnPlay = False Then
            ' The offense-mistake roll only runs when the dribble was not stolen and no foul is
            ' already pending. At most one of the two turnover flags can be True, and a True
            ' result here leads to the out-of-bounds branch at the end.
            bHTP = CheckForOffenseMistake()
        End If

        ' A pending foul or offensive mistake skips the drive and goes to the final branch. A foul
        ' already pending at this point takes that branch even when the dribble was also stolen.
        If mWorking.FoulOnPlay = False And bHTP = False Then
            'check for open player and see if we want to drive to basket
            'if getting pressured see if we can step back
            If bFoul = False Then
                ' Spots below 12 and spot 14 take the perimeter drive. Every other spot, including
                ' 12, 13, 15 and 16, takes the post drive in the Else branch.
                If mWorking.BallPosition < 12 Or mWorking.BallPosition = 14 Then
                    'decide whether to drive or stepback
                    bPostDrive = False
                    'if space is available check for picks

                    'get one on one coverage at the perimeter

                    If mPossession.DefenseSet <> 2 Then
                        ' The perimeter one-on-one contest runs only when DefenseSet is not 2.
                        ' With DefenseSet 2 the carrier moves freely in the Else branch, with no
                        ' contest and no defender moving.
                        msg = CheckOneonOnePerim()

                        ' The carrier reaches the rim only when he wins the contest and no
                        ' offensive player already stands at spot 16. If either condition fails,
                        ' the carrier is pushed to a nearby spot instead.
                        If msg = "Offense" And mWorking.OffenseLocation(16) = 0 Then
                            'driving to the basket for easy shot
                            'if post defender is covering underneath the rim they will be able to easily block the shot

                            'remove ball carrier from perimeter
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0

                            'add address to paint
                            mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
                            ' The old perimeter spot is cleared before spot 16 is filled, so the
                            ' carrier occupies one spot in OffenseLocation. The defender at the
                            ' old spot is not moved in this branch.
                            mWorking.BallPosition = 16

                            'added coz didn't seem to check for help defense down the lane in jumpshot actions
                            'Check for defenders waiting for the drive to the basket
                            'Center mostly provides help but if you don't have a center the small forward will do the job or power forward


                            If mPossession.PassedOffDrive = False Then
                                ' Help comes from the first of spots 15, 12 and 13 whose defender
                                ' has Rating_Block of at least 60 or Rating_Defender of at least
                                ' 70. For example, a defender at 15 with block 55 and defender 72
                                ' qualifies, and 12 and 13 are then not checked. No help is sent
                                ' once PassedOffDrive is True for this possession.
                                If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 70) Then
                                    ' The helper is written into the primary DefenseLocation(16)
                                    ' and his old spot is emptied. The offensive player there is
                                    ' left unguarded, and the kick-out pass later targets him
                                    ' through intBlocker.
                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(15)
                                    mWorking.DefenseLocation(15) = 0
                                    UsePress = True
                                    intBlocker = 15
                                ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 70) Then
                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(12)
                                    mWorking.DefenseLocation(12) = 0
                                    UsePress = True
                                    intBlocker = 12
                                ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 70) Then
                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(13)
                                    mWorking.DefenseLocation(13) = 0
                                    UsePress = True
                                    intBlocker = 13
                                End If

                                'NOTE Check for defender set when driving to the basket
                                If UsePress = True Then
                                    ' On a winning drive, an offensive foul is rolled only when a
                                    ' help defender committed. A True result is picked up after
                                    ' the drive logic and turns the ball over.
                                    mWorking.FoulOnPlay = CheckForOffFoul()
                                End If
                            End If
                        Else 'defense wins in determining how long it takes to get down to the paint and if driguy is blocked they have to go back to the basket
                            ' A lost contest, or an occupied spot 16, always rolls for an
                            ' offensive foul before the carrier is pushed off his spot.
                            mWorking.FoulOnPlay = CheckForOffFoul()

                            'Clear defense from perimeter
                            Success = False
                            ' Odd spots count as the left side and can move the carrier to 15, 13,
                            ' 9, 7 or 11. Even spots, spot 14 among them, use the right-side set:
                            ' 15, 12, 8, 6 or 10.
                            If mWorking.BallPosition Mod 2 = 1 Then 'on left perimeter
                                'randomly shift position to a new spot on the perimeter or go inside
                                mWorking.OffenseLocation(mWorking.BallPosition) = 0
                                ' The carrier and his defender both leave the old spot. The chosen
                                ' spot receives the carrier and the player stored in his
                                ' DefendedBy, so the defender follows the ball.
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                                Do Until Success = True
                                    ' Of the 15 equally likely values, spots 15 and 13 take 6 each
                                    ' (40%), and 9, 7 and 11 take one each (about 6.7%). A roll
                                    ' that lands on an occupied spot is redrawn, so the loop ends
                                    ' only when it draws a free spot and needs at least one of the
                                    ' five to be empty.
                                    Chance = RandomRange(1, 15)

                                    If Chance <= 6 Then
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 15
                                            Success = True
                                        End If
                                    ElseIf Chance <= 12 Then
                                        If mWorking.OffenseLocation(13) = 0 Then
                                            mWorking.OffenseLocation(13) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(13) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 13
                                            Success = True
                                        End If
                                    ElseIf Chance = 13 Then
                                        If mWorking.OffenseLocation(9) = 0 Then
                                            mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(9) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 9
                                            Success = True
                                        End If

                                    ElseIf Chance = 14 Then
                                        If mWorking.OffenseLocation(7) = 0 Then
                                            mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(7) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 7
                                            Success = True
                                        End If

                                    ElseIf Chance = 15 Then
                                        If mWorking.OffenseLocation(11) = 0 Then
                                            mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(11) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 11
                                            Success = True
                                        End If
                                    End If
                                Loop
                            Else
                                'cant drive
                                mWorking.OffenseLocation(mWorking.BallPosition) = 0
                                ' This is the right-side counterpart of the move above. The
                                ' carrier and his defender both leave the old spot, and the
                                ' defender follows to the new one.
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                                Do Until Success = True
                                    ' The weights match the left side: 15 and 12 take 6 of the 15
                                    ' values each, and 8, 6 and 10 take one each. Occupied spots
                                    ' are redrawn.
                                    Chance = RandomRange(1, 15)

                                    If Chance <= 6 Then 'corner, perimeter, or paint
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 15
                                            Success = True
                                        End If
                                    ElseIf Chance <= 12 Then
                                        If mWorking.OffenseLocation(12) = 0 Then
                                            mWorking.OffenseLocation(12) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(12) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 12
                                            Success = True
                                        End If
                                    ElseIf Chance = 13 Then
                                        If mWorking.OffenseLocation(8) = 0 Then
                                            mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(8) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 8
                                            Success = True
                                        End If
                                    ElseIf Chance = 14 Then
                                        If mWorking.OffenseLocation(6) = 0 Then
                                            mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(6) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 6
                                            Success = True
                                        End If
                                    ElseIf Chance = 15 Then
                                        If mWorking.OffenseLocation(10) = 0 Then
                                            mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(10) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 10
                                            Success = True
                                        End If
                                    End If
                                Loop
                            End If

                            'NOTE Check for defender set when driving to the basket
                            '#IF passed off drive = False
                            '#IF DefenseLocation(12 or 13 or 15) > 1
                            '#IF Players stay in center of key, left or right blocker can block the shot
                            If mPossession.PassedOffDrive = False Then
                                ' After the carrier moves, a qualifying defender near his new spot
                                ' may help, using the same 60 block or 70 defender thresholds. The
                                ' search order is 15, 12, 13 for spot 16; 16, 12, 13 for spot 15;
                                ' 15, 8, 13 for spot 12; and 15, 9, 12 for spot 13. Landings at 6
                                ' through 11 get no help check.
                                If mWorking.BallPosition = 16 Then
                                    If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 70) Then
                                        ' Here the helper goes into DefenseLocation2, a second
                                        ' defender slot at the ball's spot, so the primary
                                        ' defender who followed the carrier stays in place. The
                                        ' helper's own spot is emptied.
                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(15)
                                        mWorking.DefenseLocation(15) = 0
                                        UsePress = True
                                        intBlocker = 15
                                    ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(12)
                                        mWorking.DefenseLocation(12) = 0
                                        UsePress = True
                                        intBlocker = 12
                                    ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(13)
                                        mWorking.DefenseLocation(13) = 0
                                        UsePress = True
                                        intBlocker = 13
                                    End If
                                ElseIf mWorking.BallPosition = 15 Then
                                    ' When the carrier lands at 15, spot 16 is the first place
                                    ' help can come from.
                                    If mWorking.DefenseLocation(16) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(16)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(16)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(16)
                                        mWorking.DefenseLocation(16) = 0
                                        UsePress = True
                                        intBlocker = 16
                                    ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(12)
                                        mWorking.DefenseLocation(12) = 0
                                        UsePress = True
                                        intBlocker = 12
                                    ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(13)
                                        mWorking.DefenseLocation(13) = 0
                                        UsePress = True
                                        intBlocker = 13
                                    End If
                                ElseIf mWorking.BallPosition = 12 Then
                                    If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(15)
                                        mWorking.DefenseLocation(15) = 0
                                        UsePress = True
                                        intBlocker = 15
                                    ElseIf mWorking.DefenseLocation(8) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(8)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(8)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(8)
                                        mWorking.DefenseLocation(8) = 0
                                        UsePress = True
                                        intBlocker = 8
                                    ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(13)
                                        mWorking.DefenseLocation(13) = 0
                                        UsePress = True
                                        intBlocker = 13
                                    End If
                                ElseIf mWorking.BallPosition = 13 Then
                                    If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(15)
                                        mWorking.DefenseLocation(15) = 0
                                        UsePress = True
                                        intBlocker = 15
                                    ElseIf mWorking.DefenseLocation(9) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(9)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(9)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(9)
                                        mWorking.DefenseLocation(9) = 0
                                        UsePress = True
                                        intBlocker = 9
                                    ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(12)
                                        mWorking.DefenseLocation(12) = 0
                                        UsePress = True
                                        intBlocker = 12
                                    End If
                                End If
                            End If
                        End If
                    Else
                        'driving to the basket with no defense or weak defense

                        Success = False

                        ' With DefenseSet 2 there is no contest and defenders never move. Spot 1
                        ' has its own table of 17 values: 15, 12 and 13 take five each (about
                        ' 29%), and 10 and 11 take one each.
                        If mWorking.BallPosition = 1 Then 'base line go corner, paint, high perimeter
                            ' Only the offensive spot is cleared. DefenseLocation keeps the
                            ' defender at the old spot, unlike the contested branch.
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0
                            Do Until Success = True
                                Chance = RandomRange(1, 17)

                                If Chance <= 5 Then 'corner, perimeter, or paint
                                    If mWorking.OffenseLocation(15) = 0 Then
                                        mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 15
                                        Success = True
                                    End If
                                ElseIf Chance <= 10 Then
                                    If mWorking.OffenseLocation(12) = 0 Then
                                        mWorking.OffenseLocation(12) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 12
                                        Success = True
                                    End If
                                ElseIf Chance <= 15 Then
                                    If mWorking.OffenseLocation(13) = 0 Then
                                        mWorking.OffenseLocation(13) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 13
                                        Success = True
                                    End If
                                ElseIf Chance = 16 Then
                                    If mWorking.OffenseLocation(10) = 0 Then
                                        mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 10
                                        Success = True
                                    End If

                                ElseIf Chance = 17 Then
                                    If mWorking.OffenseLocation(11) = 0 Then
                                        mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 11
                                        Success = True
                                    End If

                                End If
                            Loop
                        ElseIf mWorking.BallPosition Mod 2 = 1 Then 'on left perimeter
                            'remove position from perimeter
                            'randomly shift position to a new spot on the perimeter or go inside
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0

                            ' Odd spots other than 1 use the same 6/6/1/1/1-of-15 weighting as the
                            ' contested case, over spots 15, 13, 9, 7 and 11, and redraw when a
                            ' spot is occupied.
                            Do Until Success = True
                                Chance = RandomRange(1, 15)

                                If Chance <= 6 Then 'corner, perimeter, or paint
                                    If mWorking.OffenseLocation(15) = 0 Then
                                        mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 15
                                        Success = True
                                    End If
                                ElseIf Chance <= 12 Then
                                    If mWorking.OffenseLocation(13) = 0 Then
                                        mWorking.OffenseLocation(13) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 13
                                        Success = True
                                    End If
                                ElseIf Chance = 13 Then
                                    If mWorking.OffenseLocation(9) = 0 Then
                                        mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 9
                                        Success = True
                                    End If
                                ElseIf Chance = 14 Then
                                    If mWorking.OffenseLocation(7) = 0 Then
                                        mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 7
                                        Success = True
                                    End If
                                ElseIf Chance = 15 Then
                                    If mWorking.OffenseLocation(11) = 0 Then
                                        mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 11
                                        Success = True
                                    End If

                                End If
                            Loop
                        Else
                            ' Even spots and 14 use the right-side set 15, 12, 8, 6 and 10 with
                            ' the same weights. DefenseLocation is again left untouched.
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0

                            Do Until Success = True
                                Chance = RandomRange(1, 15)

                                If Chance <= 6 Then 'corner, perimeter, or paint
                                    If mWorking.OffenseLocation(15) = 0 Then
                                        mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 15
                                        Success = True
                                    End If
                                ElseIf Chance <= 12 Then
                                    If mWorking.OffenseLocation(12) = 0 Then
                                        mWorking.OffenseLocation(12) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 12
                                        Success = True
                                    End If
                                ElseIf Chance = 13 Then
                                    If mWorking.OffenseLocation(8) = 0 Then
                                        mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 8
                                        Success = True
                                    End If
                                ElseIf Chance = 14 Then
                                    If mWorking.OffenseLocation(6) = 0 Then
                                        mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 6
                                        Success = True
                                    End If
                                ElseIf Chance = 15 Then
                                    If mWorking.OffenseLocation(10) = 0 Then
                                        mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 10
                                        Success = True
                                    End If

                                End If
                            Loop
                        End If
                    End If
                    '#If dribleguy is a guard in the backcourt, always drive or stepback
                Else
                    ' #If dribleguy  is a guard in the front court only drive if notheing open at top of key.
                    'My logic for driving to the basket is if the center, small forward and power forward can cover the front court and have players stay in the paint, a guard will not drive.
                    'Therefore front court guards the only time they will drive is if they don't have an open pass to move the ball to the post or corners.
                    bPostDrive = True

                    'get one on one coverage in the post
                    msg = CheckOneonOnePost()

                    ' A post drive happens only when the carrier wins the post contest and spot 16
                    ' is empty. Otherwise the carrier stays put, msg keeps the verdict, and the
                    ' decision logic below picks the action.
                    If msg = "Offense" And mWorking.OffenseLocation(16) = 0 Then
                        'driving to the basket for easy shot
                        'if post defender is covering underneath the rim they will be able to easily block the shot

                        If mPossession.DefenseSet <> 2 Then
                            ' intDefender is a class-level value. The on-ball defender can react
                            ' only when intDefender is positive and DefenseSet is not 2. Otherwise
                            ' the carrier still moves to 16 and no defender shifts.
                            If intDefender > 0 Then
                                Chance = RandomRange(1, 100)
                                ' The on-ball defender keeps pace with probability Rating_Defender
                                ' minus 10 percent. For example, a rating of 75 succeeds on rolls
                                ' 1 to 65, and a rating of 10 or lower never succeeds.
                                If Chance <= mInGame(mWorking.Defenders, intDefender).Rating_Defender - 10 Then
                                    ' When he keeps pace, he leaves the old spot and becomes the
                                    ' primary defender at 16. Any help defender is then added as
                                    ' the second defender in DefenseLocation2(16).
                                    mWorking.DefenseLocation(mWorking.BallPosition) = 0

                                    mWorking.DefenseLocation(16) = intDefender
                                    If mPossession.PassedOffDrive = False Then
                                        ' The help order is again 15, 12, 13, with the same rating
                                        ' thresholds, and it is skipped once PassedOffDrive is
                                        ' True.
                                        If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 70) Then
                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(15)
                                            mWorking.DefenseLocation(15) = 0
                                            UsePress = True
                                            intBlocker = 15
                                        ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 70) Then
                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(12)
                                            mWorking.DefenseLocation(12) = 0
                                            UsePress = True
                                            intBlocker = 12
                                        ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 70) Then
                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(13)
                                            mWorking.DefenseLocation(13) = 0
                                            UsePress = True
                                            intBlocker = 13
                                        End If
                                    End If
                                ElseIf mPossession.PassedOffDrive = False Then
                                    'don't block if passing to that position from the perimeter to the post
                                    If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 70) And Not (mWorking.BallPosition = 15) Then
                                        ' When the on-ball defender is beaten, he stays at the old
                                        ' spot, and a qualifying helper from 15, 12 or 13 takes
                                        ' the primary slot at 16 instead. A help spot equal to the
                                        ' carrier's current spot is never used.
                                        mWorking.DefenseLocation(16) = mWorking.DefenseLocation(15)
                                        mWorking.DefenseLocation(15) = 0
                                        UsePress = True
                                        intBlocker = 15
                                    ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 70) And Not (mWorking.BallPosition = 12) Then
                                        mWorking.DefenseLocation(16) = mWorking.DefenseLocation(12)
                                        mWorking.DefenseLocation(12) = 0
                                        UsePress = True
                                        intBlocker = 12
                                    ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 70) And Not (mWorking.BallPosition = 13) Then
                                        mWorking.DefenseLocation(16) = mWorking.DefenseLocation(13)
                                        mWorking.DefenseLocation(13) = 0
                                        UsePress = True
                                        intBlocker = 13
                                    End If
                                End If
                            End If
                        End If

                        'remove ball carrier from post and move to the paint
                        mWorking.OffenseLocation(mWorking.BallPosition) = 0
                        ' This move happens whenever the post contest is won with 16 empty,
                        ' whatever DefenseSet or the defensive rolls above produced. The old spot
                        ' is cleared first so the carrier appears only once.
                        mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
                        mWorking.BallPosition = 16

                    End If
                End If


                ' A FoulOnPlay set by CheckForOffFoul during the drive skips the pass-or-shot
                ' decision and turns the ball over in the Else branch.
                If mWorking.FoulOnPlay = False Then
                    ' Only a post drive that lost its contest, with more than 5 on the shot clock,
                    ' uses the PrefRA roll. Every other case goes to the shot-or-kick roll,
                    ' including perimeter drives and a won post contest blocked by an occupied
                    ' spot 16.
                    If msg = "Defense" And mWorking.ShotClock > 5 And bPostDrive Then

                        Chance = RandomRange(1, 100)
                        ' Rating_PrefRA works as a percent chance to pass. A value of 30 passes on
                        ' rolls 1 to 30 and shoots otherwise, 0 always shoots, and 100 or more
                        ' always passes.
                        If Chance <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefRA Then
                            'NOTE Drive Pass Action
                            mPossession.PassTarget = GetPassOption()

                            mPossession.PlayerDecision = "Pass"
                            mPossession.PlayFlag = "CarryOutAction"

                            ' In FastForward mode MoveLoop is skipped and control falls through to
                            ' the end of the sub. PlayFlag "CarryOutAction" is left for the caller
                            ' to act on.
                            If Not FastForward Then
                                sMoveType = "HC"
                                MoveLoop()
                                Exit Sub
                            End If
                        Else
                            ' CheckAssistTakeaway(1) runs before each shot decision in this sub,
                            ' both here and in the shot-or-kick path.
                            CheckAssistTakeaway(1)

                            'shoot
                            mPossession.PlayerDecision = "Shot"
                            mPossession.PlayFlag = "CarryOutAction"
                            If Not FastForward Then
                                sMoveType = "HC"
                                MoveLoop()
                                Exit Sub
                            End If
                        End If
                    Else
                        Dim ProbOfBlock As Integer

                        ' Testing the sum first avoids dividing by zero when both drive
                        ' preferences are 0.
                        If (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveKick + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot) > 0 Then
                            ' ProbOfBlock is PrefDriveShot's share of the two drive preferences,
                            ' as a percent truncated by Int. For example, shot 60 with kick 40
                            ' gives 60/100*100 = 60, and shot 1 with kick 2 gives 33.
                            ProbOfBlock = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot / (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveKick + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot) * 100)
                        Else
                            ' With both preferences at 0, the roll below never picks a shot unless
                            ' the shot clock is under 5.
                            ProbOfBlock = 0
                        End If

                        Chance = RandomRange(1, 100)

                        ' With under 5 seconds on the shot clock the carrier always shoots. At
                        ' exactly 5 the normal roll still applies, and the PrefRA branch above was
                        ' also not eligible.
                        If Chance <= ProbOfBlock Or mWorking.ShotClock < 5 Then
                            'shoot
                            CheckAssistTakeaway(1)

                            'shoot
                            mPossession.PlayerDecision = "Shot"
                            mPossession.PlayFlag = "CarryOutAction"
                            If Not FastForward Then
                                sMoveType = "HC"
                                MoveLoop()
                                Exit Sub
                            End If
                        Else

                            'pass
                            'NOTE Drive Pass Action
                            mPossession.PassedOffDrive = True
                            ' PassedOffDrive, set just above, turns off help-defense checks for
                            ' later drives in this possession. The pass goes to the player at the
                            ' spot a help defender left, if someone stands there. Otherwise
                            ' GetPassOption picks the target.
                            If UsePress = True And mWorking.OffenseLocation(intBlocker) > 0 Then
                                mPossession.PassTarget = mWorking.OffenseLocation(intBlocker)
                            Else
                                mPossession.PassTarget = GetPassOption()
                            End If

                            mPossession.PlayerDecision = "Pass"
                            mPossession.PlayFlag = "CarryOutAction"


                            ' A carrier at 16 steps back to 15, or to 14 if 15 is taken, before
                            ' the pass. When both spots are occupied he passes from 16.
                            If mWorking.BallPosition = 16 Then
                                If mWorking.OffenseLocation(15) = 0 Then
                                    mWorking.OffenseLocation(16) = 0
                                    mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                    mWorking.BallPosition = 15
                                ElseIf mWorking.OffenseLocation(14) = 0 Then
                                    mWorking.OffenseLocation(16) = 0
                                    mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                                    mWorking.BallPosition = 14
                                End If
                            End If

                            If Not FastForward Then
                                sMoveType = "HC"
                                MoveLoop()
                                Exit Sub
                            End If

                        End If
                    End If
                Else
                    'foul on play
                    TurnoverBall()
                    ' An offensive foul from CheckForOffFoul counts as a turnover. The ball goes
                    ' over and play continues without free throws.
                    NewPossession()

                    CheckForSubs()

                    mPossession.PlayFlag = "ContinuePossession"
                    Exit Sub

                End If
            Else
                '#========================================
                '#========Dribble is stolen========
                '#========================================

                TurnoverBall()
                ' The stolen ball is drawn next to the player recorded in PlayerWithBall after
                ' TurnoverBall. Which team's location arrays and offsets are used depends on
                ' Possession and flips after quarter 2.
                If mWorking.Quarter <= 2 Then
                    If mWorking.Possession = 0 Then 'home winds up on left hand side
                        intPlayer = mWorking.PlayerWithBall
                        LocationBall_L = LocationHome_L(intPlayer) + 2
                        LocationBall_T = LocationHome_T(intPlayer) + 8
                    Else
                        intPlayer = mWorking.PlayerWithBall
                        LocationBall_L = LocationAway_L(intPlayer) + 30
                        LocationBall_T = LocationAway_T(intPlayer) + 8
                    End If
                Else
                    If mWorking.Possession = 1 Then 'home winds up on left hand side
                        intPlayer = mWorking.PlayerWithBall
                        LocationBall_L = LocationAway_L(intPlayer) - 18
                        LocationBall_T = LocationAway_T(intPlayer) + 8
                    Else
                        intPlayer = mWorking.PlayerWithBall
                        LocationBall_L = LocationHome_L(intPlayer) + 30
                        LocationBall_T = LocationHome_T(intPlayer) + 8
                    End If
                End If

                ' The ball sprite is redrawn only outside FastForward, while NewPossession runs
                ' either way.
                If Not FastForward Then
                    UpdateBallAnimation()
                End If
                NewPossession()

                Chance = RandomRange(1, 100)

                ' After NewPossession, a roll of 20 or more (81 of the 100 values) starts a fast
                ' break, but only when the ball sits at spot 3 or lower, or at 6 or 7. Otherwise
                ' play resets to spot 1 as a normal possession.
                If Chance >= 20 And (mWorking.BallPosition <= 3 Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7) Then

                    'go into fast break
                    mPossession.PlayFlag = "FastBreak"
                    Exit Sub
                Else
                    mWorking.BallPosition = 1
                    mPossession.PlayFlag = "ContinuePossession"
                    Exit Sub

                End If
            End If
        Else
            '#========================================
            '#========Offensive player loses the ball out of bounds or fouls ========
            '#========================================

            If mWorking.FoulOnPlay = False And bHTP = True Then


                ' An offensive mistake hands the ball over. IsInbounds is set False and
                ' BallPosition 0 before the possession continues.
                TurnoverBall()
                NewPossession()
                mWorking.IsInbounds = False
                mWorking.BallPosition = 0
                CheckForSubs()
                mPossession.PlayFlag = "ContinuePossession"
                Exit Sub

            End If

            'turnover with foul on play
            If mWorking.FoulOnPlay = True And bHTP = False Then
                ' This block handles a foul that was already pending when the drive was checked.
                ' If FoulOnPlay and bHTP are both True, neither this block nor the previous one
                ' runs, and PlayFlag is left unchanged.
                mWorking.IsDeadball = True

                CheckForSubs()

                ' Defenders 0 is checked against TeamFoulsHome and Defenders 1 against
                ' TeamFoulsAway. Five or more team fouls give two free throws; fewer only continue
                ' the possession. For example, Defenders 0 with TeamFoulsHome at 5 sets
                ' FoulShotsLeft to 2 and PlayFlag to ShootFreeThrow.
                If mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 5 Then
                    mPossession.IsShootingFoul = True
                    mPossession.FoulShotsLeft = 2
                    mPossession.PlayFlag = "ShootFreeThrow"
                ElseIf mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 5 Then
                    mPossession.PlayFlag = "ContinuePossession"
                End If

                ' The two Defenders tests cannot both match. A Defenders value other than 0 or 1
                ' leaves PlayFlag as it was.
                If mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 5 Then
                    mPossession.IsShootingFoul = True
                    mPossession.FoulShotsLeft = 2
                    mPossession.PlayFlag = "ShootFreeThrow"
                    Exit Sub
                ElseIf mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 5 Then
                    mPossession.PlayFlag = "ContinuePossession"
                End If

                Exit Sub
            End If
        End If
    End Sub

End Class
